' Inserts a new Project row built from the page's controls, then switches the page from save mode
' to update mode. The steps run in order: check for a partial entry, apply defaults, compose and
' check the new ID, fill blank interest and tax values from settings and the client row, then fill
' a DataRow and insert it through a command builder. After the insert it updates group tables,
' writes the event log and may advance the project code counter. Session state is shared by every
' step: the connection under "cnGlobal", the new "ProjectID", the data provider name and custom
' labels. Any exception not caught by an inner Try ends the save with a generic alert.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each Exit Sub before the insert leaves no row written. Session("ProjectID") is assigned
    ''' before the insert, so it keeps the new ID even when a later step throws into the outer
    ''' Catch.
    ''' </summary>
    Private Sub fp_SaveRecord()
        Dim strSQL As String
        Const strTable As String = "Project"

        Try

            ' On a partial entry the code and phase boxes are shown again in place of the ID
            ' label, and focus goes to the code box so the user can finish them. Nothing is saved
            ' and no session value changes.
            If ff_IsPartialEntry() = True Then
                lblID.Visible = False
                txtCode.Visible = True
                txtPhase.Visible = True
                txtCode.Focus()
                Exit Sub
            Else


                ' Defaults are applied before the ID is composed and before any check below reads
                ' the control values.
                fp_defaultValues()

                ' The ID joins code and phase with a colon, so code "ACME" and phase "01" give
                ' "ACME:01", and an empty phase gives "ACME:".
                Dim strNewProjectID As String = txtCode.Text & ":" & txtPhase.Text

                ' A duplicate stops the save before the session ID, the label or any other control
                ' is changed.
                If ff_IsDuplicateProjectID(strNewProjectID) Then
                    Exit Sub 'If true exit function , do not execute statement below
                End If


                ' The session copy is the one read later by the row's ProjectID column, the group
                ' table update, the event log and the clone ID.
                Session("ProjectID") = strNewProjectID
                lblID.Text = Session("ProjectID")

                'Create address based on the client address

                If ChkSameasClient.Checked = True Then
                    fp_UseClientAddress()
                End If

                ' Only the exact text "0" counts as unset, so "0.00" or a blank keeps its value.
                ' When the setting is also 0, the box stays "0".
                If txtInterestMonthly.Text = "0" Then
                    ' The setting is read with a default of "0" and converted to Decimal.
                    Dim s As Decimal = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_INTEREST_RATE", "0")
                    If Not s = 0 Then
                        txtInterestMonthly.Text = s
                    End If
                End If


                ' The days setting follows the same rule but is held as Int16, so a setting
                ' outside -32768 to 32767 throws and ends in the outer save-error alert.
                If txtInterestDays.Text = "0" Then
                    Dim s As Int16 = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_INTEREST_DAYS", "0")
                    If Not s = 0 Then
                        txtInterestDays.Text = s
                    End If
                End If

                'Default Client Tax Expense if exist
                fp_UseClientTaxExp()

                ' A recurring contract type needs a recurring amount above zero; "0", "0.00" or a
                ' blank blocks the save.
                If (cmbContractType.SelectedValue = "Recurring" Or _
                   cmbContractType.SelectedValue = "Recurring With Cap" Or _
                   cmbContractType.SelectedValue = "Recurring + Expense") And Val(mskRecurring.Text) <= 0.0 Then
                    ' ASP.NET keeps only the first script block registered for a given type and
                    ' key, so this alert and the error alert each have their own key.
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message Recurring", "<script language=Javascript> alert('The contract type selected is Recurring type. Please select the recurring amount and frequency at which you like to bill on the billing tab.' ); </script>")
                    Exit Sub
                End If

                ' The message is built only for the Main status. Unlike the recurring check above,
                ' this alert does not stop the save.
                Dim strMsg As String = String.Empty

                'If client account is set to Main, inform user what that means

                If cmbStatus.SelectedValue = "Main" Then
                    ' The concatenation makes the session key "gs_Project_CusLabels_0", and that
                    ' label is used three times in the text.
                    strMsg = "If you assign the status Main to a " & Session("gs_Project_CusLabels" & "_0") & ", you will"
                    strMsg = strMsg & " not be able to record time and expenses against this " & Session("gs_Project_CusLabels" & "_0") & " ID."
                    strMsg = strMsg & " See help file for more information for phased " & Session("gs_Project_CusLabels" & "_0") & "s."
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Main Status Message", "<script language=Javascript> alert('" & strMsg & "'); </script>")
                End If

                Dim strCmd As String
                Dim objRead As OleDbDataReader = Nothing
                Dim objCmd As OleDbCommand

                Dim ClntMainServiceTax As String
                ' The client's tax defaults are read by the ClientID typed in the client box,
                ' passed as the positional "?" parameter.
                strCmd = "SELECT MainServiceTax, MainExpenseTax FROM Client WHERE ClientID = ?"
                objCmd = New OleDbCommand(strCmd, Session("cnGlobal"))
                objCmd.Parameters.AddWithValue("?", txtClientAjax.Text)
                Try
                    objRead = objCmd.ExecuteReader()
                    ' Only the first row is read. With no matching client, both tax fields keep
                    ' what was entered.
                    If objRead.Read Then
                        ' Appending "" turns a DBNull column into an empty string, and that empty
                        ' string then becomes "0".
                        ClntMainServiceTax = objRead.Item("MainServiceTax") & ""
                        If ClntMainServiceTax = "" Then ClntMainServiceTax = "0"
                        ' A blank form value takes the client value. A form value that converts to
                        ' 0 is replaced only when the client value is above 0. For example, form
                        ' "0" with client "5" gives "5", form "0" with client "0" stays "0", and
                        ' form "3" stays "3".
                        If MainServiceTax.Text.Trim <> "" Then
                            If gf_ConvertUSNumToGlobalDecimal(MainServiceTax.Text) = 0 AndAlso gf_ConvertUSNumToGlobalDecimal(ClntMainServiceTax) > 0 Then
                                MainServiceTax.Text = ClntMainServiceTax
                            End If
                        Else
                            MainServiceTax.Text = ClntMainServiceTax
                        End If
                        ' The same variable is reused for the expense tax, which follows the same
                        ' rule.
                        ClntMainServiceTax = objRead.Item("MainExpenseTax") & ""
                        If ClntMainServiceTax = "" Then ClntMainServiceTax = "0"
                        If MainExpenseTax.Text.Trim <> "" Then
                            If gf_ConvertUSNumToGlobalDecimal(MainExpenseTax.Text) = 0 AndAlso gf_ConvertUSNumToGlobalDecimal(ClntMainServiceTax) > 0 Then
                                MainExpenseTax.Text = ClntMainServiceTax
                            End If
                        Else
                            MainExpenseTax.Text = ClntMainServiceTax
                        End If
                    End If
                Catch
                Finally
                    ' Read errors are swallowed above, so the tax fields keep what was entered.
                    ' The command is always disposed.
                    If Not objRead Is Nothing Then
                        If objRead.IsClosed = False Then
                            objRead.Close()
                        End If
                        objRead = Nothing
                    End If
                    objCmd.Dispose()
                End Try

                Try
                    ' The auto-approve boxes are always overwritten from global settings, whatever
                    ' the user checked, and a missing setting defaults to "0", which is False. If
                    ' one conversion throws, the Catch skips the remaining settings, so the boxes
                    ' after it keep their posted state.
                    Dim strValue As Boolean = CBool(gf_GetSettings(CType(HttpContext.Current.Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_AUTOPOST", "0"))
                    If strValue Then
                        chkautoappTE.Checked = True
                    Else
                        chkautoappTE.Checked = False
                    End If
                    Dim strValueEL As Boolean = CBool(gf_GetSettings(CType(HttpContext.Current.Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_AUTOPOST", "0"))
                    If strValueEL Then
                        chkautoappEL.Checked = True
                    Else
                        chkautoappEL.Checked = False
                    End If
                    ' A single setting drives both skip-evaluation boxes.
                    Dim SkipTEValue As Integer = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_SKIP_EVAL", "0"))
                    If SkipTEValue Then
                        chkSkipTEEval.Checked = True
                        chkSkipELEval.Checked = True

                    Else
                        chkSkipTEEval.Checked = False
                        chkSkipELEval.Checked = False
                    End If
                Catch ex As Exception
                End Try


                ' The condition 1 = 2 matches no rows, so Fill yields an empty table that carries
                ' the Project columns. The command builder derives its INSERT from this SELECT,
                ' and Update then inserts only the new row.
                strSQL = "SELECT Project.* FROM Project" &
                          " WHERE 1 = 2 ;"

                Dim adpTmp As New OleDbDataAdapter(strSQL, CType(Session("CnGlobal"), OleDbConnection))
                Dim dtblTmp As New DataTable
                ' The builder must be attached to the adapter before Update, because that is where
                ' the insert command comes from.
                Dim cmdBuilder As New OleDbCommandBuilder(adpTmp)
                Dim drRecord As DataRow

                adpTmp.Fill(dtblTmp)

                drRecord = dtblTmp.NewRow()
                '*******************************************************************************
                'Date Values
                '*******************************************************************************
                If cmbStartMonth.SelectedValue = "MM" Or cmbStartDay.SelectedValue = "DD" Or cmbStartYear.SelectedValue = "YYYY" Then
                    drRecord("ProjectStartDate") = DBNull.Value
                Else
                    ' The helper takes the day first, then the month, then the year, and its
                    ' result is assigned to a Date.
                    Dim dtmJobStart As Date = gf_ConvertDateToString(cmbStartDay.SelectedValue, cmbStartMonth.SelectedValue, cmbStartYear.SelectedValue)
                    drRecord("ProjectStartDate") = dtmJobStart
                End If

                If cmbDDMonth.SelectedValue = "MM" Or cmbDDDay.SelectedValue = "DD" Or cmbDDYear.SelectedValue = "YYYY" Then
                    drRecord("DueDate") = DBNull.Value
                Else
                    ' The due date follows the same placeholder rule and the same argument order.
                    Dim dtmDueDate As Date = gf_ConvertDateToString(cmbDDDay.SelectedValue, cmbDDMonth.SelectedValue, cmbDDYear.SelectedValue)
                    drRecord("DueDate") = dtmDueDate
                End If

                ' LastUpdated is converted from the server's local time to UTC.
                drRecord("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now())
                drRecord("ProjectID") = Session("ProjectID")
                drRecord("ProjectCode") = txtCode.Text
                drRecord("ProjectPhase") = txtPhase.Text
                drRecord("ProjectName") = txtName.Text
                drRecord("ProjectStreet") = txtStreet.Text
                drRecord("ProjectStreet2") = txtStreet2.Text
                drRecord("ProjectCity") = txtCity.Text
                drRecord("ProjectState") = txtState.Text
                drRecord("ProjectZip") = gf_CleanPhoneNumber(txtZip.Text)
                drRecord("ProjectCountry") = txtCountry.Text
                drRecord("ClientID") = Trim(txtClientAjax.Text)
                drRecord("EmployeeID") = Trim(txtMangr.Text)
                drRecord("ProjectMemo") = txtMemo.Text

                ' An empty invoice message takes the client's MessageOnInvoice. A null value
                ' leaves it empty, and any lookup error is ignored.
                If txtMenoOnInvoice.Text.Trim = String.Empty Then
                    Try
                        strSQL = "SELECT MessageOnInvoice FROM Client WHERE ClientID=?"
                        Dim cmdFill As New OleDbCommand(strSQL, Session("cnGlobal"))
                        cmdFill.Parameters.AddWithValue("?", txtClientAjax.Text)
                        If cmdFill.ExecuteScalar Is DBNull.Value Then
                        Else
                            txtMenoOnInvoice.Text = cmdFill.ExecuteScalar
                        End If
                    Catch ex As Exception

                    End Try
                End If
                Dim strTxtInvoice As String
                ' A message over 255 characters is cut to its first 255, so 300 characters become
                ' 255. One of exactly 255 is kept whole.
                If txtMenoOnInvoice.Text.Length > 255 Then
                    strTxtInvoice = txtMenoOnInvoice.Text
                    txtMenoOnInvoice.Text = strTxtInvoice.Substring(0, 255)

                End If
                drRecord("MessageOnInvoice") = txtMenoOnInvoice.Text
                drRecord("DelayFSTriggerValue") = txtTriggerValue.Text
                ' The trigger type is stored as the selected index, not the value, so no selection
                ' stores -1.
                drRecord("DelayFSTriggerType") = ddlTriggerType.SelectedIndex
                ' The missing-item helper runs before SelectedValue is read into the row.
                If cmbContractType.SelectedValue <> "" Then
                    gf_HandleMissingComboItem(cmbContractType, cmbContractType.SelectedValue)
                End If

                drRecord("ProjectConType") = cmbContractType.SelectedValue
                drRecord("ProjectStatus") = cmbStatus.SelectedValue
                If Not IsDBNull(txtProjPercentComplete.Text) Then
                    drRecord("PercentComplete") = txtProjPercentComplete.Text
                End If

                ' The selected term name is looked up to its TermID, held as a Guid and written as
                ' a braced string. Both provider branches write the same braced form.
                If ddProjectTerm.SelectedValue.ToString <> "" Then
                    strCmd = "Select TermID from TermsTable where Name = ?"
                    Dim Term As New Guid
                    Dim objCurrency As New OleDbCommand(strCmd, Session("cnGlobal"))
                    objCurrency.Parameters.AddWithValue("?", ddProjectTerm.SelectedValue)
                    Term = objCurrency.ExecuteScalar
                    Select Case UCase(Session("gs_DataProvider"))
                        Case "SQL"
                            drRecord("TermID") = "{" & Term.ToString & "}" 'Some fields are required to convert guid field data to string
                        Case Else
                            drRecord("TermID") = "{" & Term.ToString & "}"
                    End Select
                End If
                ' The currency is looked up by the country text of the selected item and stored in
                ' the same braced GUID form.
                If ddProjectCurrency.SelectedValue.ToString <> "" Then
                    strCmd = "Select CurrencyID from CurrencyMultiplier where Country = ?"
                    Dim objCurrency As New OleDbCommand(strCmd, Session("cnGlobal"))
                    objCurrency.Parameters.AddWithValue("?", ddProjectCurrency.SelectedValue)
                    Dim CurrencyID As New Guid
                    CurrencyID = objCurrency.ExecuteScalar
                    Select Case UCase(Session("gs_DataProvider"))
                        Case "SQL"
                            drRecord("CurrencyID") = "{" & CurrencyID.ToString & "}"
                        Case Else
                            drRecord("CurrencyID") = "{" & CurrencyID.ToString & "}"
                    End Select
                End If
                '*******************************************************************************
                'Float values
                '*******************************************************************************
                Try
                    ' When a phase percent above zero is given, the contract amount is derived
                    ' from the parent project named in the phase box. For example, 12.5 percent of
                    ' 1000.50 is 125.0625, which rounds to 125.06. Any failure here leaves the
                    ' contract amount as typed.
                    If Val(txtPhasePercent.Text) > 0 Then
                        strCmd = "SELECT Project.ProjectConAmt FROM Project WHERE ProjectID = ?"
                        Dim objCmd1 As New OleDbCommand(strCmd, Session("cnGlobal"))
                        objCmd1.Parameters.AddWithValue("?", txtProjPhase.Text)
                        Dim dblPhaseAmt As Double = objCmd1.ExecuteScalar
                        txtContractAmt.Text = CStr(Decimal.Round(CDec((CDbl(txtPhasePercent.Text) * dblPhaseAmt) / 100), 2))
                    End If
                Catch ex As Exception
                Finally
                End Try

                ' Val reads only the leading number, so "12abc" becomes 12, "1,200" becomes 1 and
                ' "abc" becomes 0. Any non-empty text is therefore stored as a number, and an
                ' empty box leaves the column unset.
                If txtContractAmt.Text <> "" Then
                    If IsNumeric(Val(txtContractAmt.Text)) Then
                        drRecord("ProjectConAmt") = Val(txtContractAmt.Text)
                    End If
                End If
                'add Project Contract Amount,  Project Contract Settlement Amount, Contract Labor Amount, Contract Expense Amount,

                If txtProjectSettelementAmt.Text <> "" Then
                    ' The settlement, labor, expense and retainer amounts below follow the same
                    ' Val rule.
                    If IsNumeric(Val(txtProjectSettelementAmt.Text)) Then
                        drRecord("ProjectConSettlementPercent") = Val(txtProjectSettelementAmt.Text)
                    End If
                End If
                If txtLaborAmt.Text <> "" Then
                    If IsNumeric(Val(txtLaborAmt.Text)) Then
                        drRecord("ContractLaborAmount") = Val(txtLaborAmt.Text)
                    End If
                End If
                If txtExpAmt.Text <> "" Then
                    If IsNumeric(Val(txtExpAmt.Text)) Then
                        drRecord("ContractExpAmount") = Val(txtExpAmt.Text)
                    End If
                End If
                If mskRetainerAmt.Text <> "" Then
                    If IsNumeric(Val(mskRetainerAmt.Text)) Then
                        drRecord("ProjectConRetainer") = Val(mskRetainerAmt.Text)
                    End If
                End If
                drRecord("ProjectOther1") = txtOther1.Text
                drRecord("ProjectOther2") = txtOther2.Text
                drRecord("ProjectOther3") = txtOther3.Text
                drRecord("ProjectOther4") = txtOther4.Text
                drRecord("ProjectPONum") = txtPONumber.Text
                drRecord("ProfileCode") = txtProfileCode.Text
                If cmbBudget.SelectedValue = "" Then
                    gf_HandleMissingComboItem(cmbBudget, cmbBudget.SelectedValue)
                End If
                drRecord("BudgetID") = cmbBudget.SelectedValue
                drRecord("CliConID") = cmbContact2.SelectedValue
                drRecord("FSID") = cmbFS2.SelectedValue
                drRecord("FSExpID") = cmbFSExp2.SelectedValue
                drRecord("FSID2") = cmbDFS2.SelectedValue
                drRecord("EstimateID") = ddlEstimate.SelectedValue
                drRecord("ProjectBillSchedFreq") = cmbFreq.SelectedValue
                ' The recurring amount is stored as raw text, unlike the amounts above, which pass
                ' through Val.
                drRecord("ProjectBillSchedRecurrAmt") = mskRecurring.Text
                drRecord("MainExpenseTax") = MainExpenseTax.Text
                drRecord("MainServiceTax") = MainServiceTax.Text

                ' CInt of a checked box is -1 and of an unchecked box is 0, and every flag column
                ' below stores these values.
                drRecord("Joint_Invoice") = CInt(chkJoint_Invoice.Checked)
                drRecord("Email_Invoice") = CInt(chkEmail_Invoice.Checked)

                drRecord("ACRateSwitch") = CInt(chkACRateSwitch.Checked)
                drRecord("Use_ACfromBudgetOnly") = CInt(chkUse_ACfromBudgetOnly.Checked)
                drRecord("Use_EmpfromBudgetOnly") = CInt(chkUseEmpfromBudg.Checked)
                drRecord("Use_ECfromBudgetOnly") = CInt(chkUse_ECfromBudgetOnly.Checked)

                drRecord("ProjectOther5") = txtOther5.Text
                drRecord("ProjectOther6") = txtOther6.Text
                drRecord("ProjectOther7") = txtOther7.Text

                drRecord("SendInvToContact") = CInt(SendInvoiceToContacts.Checked)
                drRecord("SkipTEEval") = CInt(chkSkipTEEval.Checked)
                drRecord("SkipELEval") = CInt(chkSkipELEval.Checked)

                drRecord("AutoApproveTE") = CInt(chkautoappTE.Checked)
                drRecord("AutoApproveEL") = CInt(chkautoappEL.Checked)
                drRecord("StopatLimit") = CInt(chkStopatLimit.Checked)
                drRecord("UseProjectMemoOnInv") = CInt(chkProjectMemo.Checked)
                drRecord("AlwaysInBR") = CInt(chkAlwaysShowBR.Checked)
                drRecord("NoTax") = CInt(chkTaxExempted.Checked)

                ' A project cannot be its own parent. When the parent ID equals the new ID, the
                ' parent is cleared and the phase flag is turned off before both are written.
                If Session("ProjectID") = txtProjPhase.Text Then
                    txtProjPhase.Text = ""
                    chkProjectIsPhase.Checked = False
                End If

                drRecord("ParentProjectID") = txtProjPhase.Text
                drRecord("ProjectIsPhase") = CInt(chkProjectIsPhase.Checked)
                drRecord("PhasePercent") = txtPhasePercent.Text
                drRecord("PreventTEEL") = CInt(chkUnPostTEEL.Checked)
                drRecord("PhaseDescription") = txtPhaseDescription.Text
                ' The session value is converted with CInt, so an unset session value stores 0.
                drRecord("SeparatePhaseInvoice") = CInt(Session("SeparatePhaseInvoice"))

                '*******************************************************************************
                'Float values
                '*******************************************************************************

                If lblNetLaborCost.Text <> "" Then
                    If IsNumeric(Val(lblNetLaborCost.Text)) Then
                        drRecord("calc_TotLaborCostWOExtra") = Val(lblNetLaborCost.Text)
                    End If
                End If

                If lblExtraLaborCost.Text <> "" Then
                    If IsNumeric(Val(lblExtraLaborCost.Text)) Then
                        drRecord("calc_TotLaborCostExtra") = Val(lblExtraLaborCost.Text)
                    End If
                End If


                If lblTotLbrCostAmt.Text <> "" Then
                    If IsNumeric(Val(lblTotLbrCostAmt.Text)) Then
                        drRecord("calc_TotalLaborCostAmt") = Val(lblTotLbrCostAmt.Text)
                    End If
                End If

                If lblNetLaborBillAmt.Text <> "" Then
                    If IsNumeric(Val(lblNetLaborBillAmt.Text)) Then
                        drRecord("calc_TotalLaborBillAmtWOExtra") = Val(lblNetLaborBillAmt.Text)
                    End If
                End If

                If lblExtraLaborAmt.Text <> "" Then
                    If IsNumeric(Val(lblExtraLaborAmt.Text)) Then
                        drRecord("calc_TotalExtraLaborBillAmt") = Val(lblExtraLaborAmt.Text)
                    End If
                End If

                If lblTotLbrCostAmt.Text <> "" Then
                    If IsNumeric(Val(lblTotLbrCostAmt.Text)) Then
                        drRecord("calc_TotalLaborBillAmt") = Val(lblTotLbrCostAmt.Text)
                    End If
                End If

                If lblNonReimbExpCost.Text <> "" Then
                    If IsNumeric(Val(lblNonReimbExpCost.Text)) Then
                        drRecord("calc_TotNonReimbExpCost") = Val(lblNonReimbExpCost.Text)
                    End If
                End If


                If lblReimbExpCost.Text <> "" Then
                    If IsNumeric(Val(lblReimbExpCost.Text)) Then
                        drRecord("calc_TotReimbExpCost") = Val(lblReimbExpCost.Text)
                    End If
                End If


                If lblTotExpCostAmt.Text <> "" Then
                    If IsNumeric(Val(lblTotExpCostAmt.Text)) Then
                        drRecord("calc_TotalExpCostAmt") = Val(lblTotExpCostAmt.Text)
                    End If
                End If

                ' The project cost comes from session, not from a control, under the same empty
                ' and Val rules.
                If Session("ProjectCost") <> "" Then
                    If IsNumeric(Val(Session("ProjectCost"))) Then
                        drRecord("ProjectCost") = Val(Session("ProjectCost"))
                    End If
                End If

                If lblTotExpBillAmt.Text <> "" Then
                    If IsNumeric(Val(lblTotExpBillAmt.Text)) Then
                        drRecord("calc_TotalExpBillAmt") = Val(lblTotExpBillAmt.Text)
                    End If
                End If

                If lblTotAmtBillable.Text <> "" Then
                    If IsNumeric(Val(lblTotAmtBillable.Text)) Then
                        drRecord("calc_TotalAmtBillable") = Val(lblTotAmtBillable.Text)
                    End If
                End If

                If lblTotAmtBilled.Text <> "" Then
                    If IsNumeric(Val(lblTotAmtBilled.Text)) Then
                        drRecord("calc_TotalAmtBilled") = Val(lblTotAmtBilled.Text)
                    End If
                End If

                If lblTotAmtPaid.Text <> "" Then
                    If IsNumeric(Val(lblTotAmtPaid.Text)) Then
                        drRecord("calc_TotalAmtPaid") = Val(lblTotAmtPaid.Text)
                    End If
                End If

                If lblTotalAmtOwed.Text <> "" Then
                    If IsNumeric(Val(lblTotalAmtOwed.Text)) Then
                        drRecord("calc_TotalAmtOwed") = Val(lblTotalAmtOwed.Text)
                    End If
                End If

                If lblRetainerPaid.Text <> "" Then
                    If IsNumeric(Val(lblRetainerPaid.Text)) Then
                        drRecord("calc_RetainerPaid") = Val(lblRetainerPaid.Text)
                    End If
                End If


                If LblTotalBHours.Text <> "" Then
                    If IsNumeric(Val(LblTotalBHours.Text)) Then
                        drRecord("calc_Total_bHours") = Val(LblTotalBHours.Text)
                    End If
                End If

                If LblTotalAHours.Text <> "" Then
                    If IsNumeric(Val(LblTotalAHours.Text)) Then
                        drRecord("calc_Total_aHours") = Val(LblTotalAHours.Text)
                    End If
                End If

                ' A non-empty session value replaces the checkbox value written to
                ' SendInvToContact earlier, because the later assignment to the same column wins.
                If Session("SendInvToContact") <> "" Then
                    If IsNumeric(Val(Session("SendInvToContact"))) Then
                        drRecord("SendInvToContact") = Val(Session("SendInvToContact"))
                    End If
                End If

                ' The interest values are written as text, after the setting defaults above have
                ' been applied.
                drRecord("ProjectIRate") = txtInterestMonthly.Text
                drRecord("ProjectIRateDays") = txtInterestDays.Text
                drRecord("StopatCtrlHrs") = CInt(chkCtrlHrs.Checked)
                drRecord("StopatCtrlExp") = CInt(chkCtrlUnits.Checked)
                ' Each layout type and file value passes through gf_CleanString before it is
                ' stored.
                drRecord("ProjectInvoiceType") = gf_CleanString(ddInvType.Text)
                drRecord("ProjectInvoiceFile") = gf_CleanString(txtInvFile.Text)
                drRecord("ProjectJointInvType") = gf_CleanString(ddJointType.Text)
                drRecord("ProjectJointInvFile") = gf_CleanString(txtJointFile.Text)
                drRecord("ProjectStatementType") = gf_CleanString(ddStatType.Text)
                drRecord("ProjectStatementFile") = gf_CleanString(txtStatFile.Text)
                drRecord("ProjectMIType") = gf_CleanString(ddMIType.Text)
                drRecord("ProjectMIFile") = gf_CleanString(txtMIFile.Text)


                ' Adding the row and calling Update issues the INSERT. A database error here
                ' reaches the outer Catch, and none of the follow-up steps below run.
                dtblTmp.Rows.Add(drRecord)
                adpTmp.Update(dtblTmp)
                dtblTmp = Nothing


                ' Group tables are updated only after the insert has succeeded, using the new ID
                ' and the table name "Project".
                gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDbConnection), Session("ProjectID").ToString, strTable, Session("gs_DataProvider"), "")
                ' A logging failure is ignored, so the row already saved is not followed by the
                ' error alert.
                Try
                    WriteToEventLogFile(Session("gs_UserID").ToString, strTable, "New", Session("ProjectID") & " ")
                Catch exp As Exception
                End Try


                ' The counter is advanced only when auto-increment is on and the session holds
                ' IncrProjectCode. Its value is braced and passed under "PROJ", and AutoProjectID
                ' is then cleared.
                If Session("chk_Auto_Inc_Proj_Code") = True Then
                    Dim strProjectCode As String = String.Empty

                    If Not Session("IncrProjectCode") Is Nothing Then
                        strProjectCode = "{" & Session("IncrProjectCode").ToString & "}"

                        gp_UpdateInvoiceNum(Session, "PROJ", strProjectCode)

                        AutoProjectID = False
                    End If
                End If


                ' The new ID is also kept under NewPCloneID.
                Session("NewPCloneID") = Session("ProjectID")


                ' These lines put the page in update mode: save is disabled, update is enabled,
                ' and the ID label replaces the code and phase boxes. fp_ClickNew is called last,
                ' after all of this is set.
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
                lblID.Visible = True
                lblProject.Visible = True
                lblProjCode.Visible = False
                txtPhase.Visible = False
                lblProjPhase.Visible = False
                txtCode.Visible = False
                Call fp_ClickNew()

            End If


        Catch ex As Exception
            ' Every failure not handled inside gives the same generic alert, under its own key,
            ' and the exception detail is not shown.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Save Error", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try

    End Sub

End Class
