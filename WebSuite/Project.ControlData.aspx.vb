' Clears the project edit form, fills it from one row of the Project table, or does both in that
' order. Reset clears the session keys ProjectMode, ProjectID and pClientID and puts every control
' back to a default. Flood reads the row by ID through the OleDbConnection kept in
' Session("CnGlobal") and copies each column into its control. It also runs extra scalar queries
' that turn the stored term and currency IDs into the names their dropdowns list. Combo values
' that may be missing from a list go through gf_HandleMissingComboItem. Session keys written here
' (ProjectMode, ProjectID, pClientID, ls_ConType, CheckSameAsClient) are read by the rest of the
' page.
#Region "Imports"
Imports System
Imports System.Data.OleDb

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region

Partial Public Class Project
    Inherits System.Web.UI.Page

#Region "Declarations"

    ''' <summary>
    ''' Any combination of the flags works. pID matters only to the flood step, which returns at
    ''' once when pID is empty, so a flood call without an ID changes nothing beyond what the reset
    ''' did.
    ''' </summary>
    Private Sub fp_ProcessControlData(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")
        '---------------------------------------------------------------------
        ' Do reset / flood / both  (if both then reset first - doesn't make much sense otherwise)
        '---------------------------------------------------------------------

        Dim lo_name As System.Web.UI.WebControls.DropDownList
        If pDoReset Then
            ' The whole reset shares one Try. The first assignment that throws, for example a
            ' SelectedValue that is not among a dropdown's items, ends the reset there, and every
            ' later control keeps its current value.
            Try
                'Resetting the controls tick
                chkCtrlHrs.Checked = False
                chkCtrlUnits.Checked = False

                ' An empty ProjectMode marks the form as not editing a stored project; only a
                ' successful flood sets it to "Edit".
                Session("ProjectMode") = ""
                Session("ProjectID") = ""
                Session("pClientID") = ""
                lblID.Text = ""
                txtCode.Text = ""
                txtPhase.Text = ""
                txtName.Text = ""
                txtStreet.Text = ""
                txtStreet2.Text = ""
                txtCity.Text = ""
                txtState.Text = ""
                txtZip.Text = ""
                txtCountry.Text = ""
                txtOther1.Text = ""
                txtOther2.Text = ""
                txtOther3.Text = ""
                txtOther4.Text = ""
                txtClientAjax.Text = ""
                cmbContractType.SelectedValue = "Hourly" '"None" is not a possibility
                ' Numbers are assigned to Text through implicit conversion, so 0 and 0D both show
                ' as the string "0".
                txtContractAmt.Text = 0
                txtLaborAmt.Text = 0D
                txtExpAmt.Text = 0D
                txtProjectSettelementAmt.Text = 0D
                txtProjPercentComplete.Text = 0D
                txtMangr.Text = ""
                cmbStatus.SelectedValue = "Active"
                txtPONumber.Text = ""
                ' The start date defaults to today, split across three dropdowns as unpadded
                ' numbers (day 5 is "5", not "05"), so their item values must use that form.
                cmbStartDay.SelectedValue = Today.Day
                cmbStartMonth.SelectedValue = Today.Month

                cmbStartYear.SelectedValue = Today.Year
                ' The due date gets the placeholder items instead, meaning no due date; those
                ' placeholder values must exist in the three lists.
                cmbDDDay.SelectedValue = "DD"
                cmbDDMonth.SelectedValue = "MM"
                cmbDDYear.SelectedValue = "YYYY"
                txtMemo.Text = ""
                ChkSameasClient.Checked = False
                ddInvType.Text = ""
                txtInvFile.Text = ""
                ddJointType.Text = ""
                txtJointFile.Text = ""
                ddStatType.Text = ""
                txtStatFile.Text = ""
                ddMIType.Text = ""
                txtMIFile.Text = ""
                ' Runs before ddProjectTerm and ddProjectCurrency are cleared, so the empty
                ' selections apply to whatever items that routine leaves in those lists.
                fp_TermCurrencyCombo()
                ddProjectTerm.SelectedValue = ""

                ddProjectCurrency.SelectedValue = ""


                mskRecurring.Text = 0D
                ' The control is copied into lo_name, handed to the helper and then assigned back,
                ' so whatever the helper leaves in that variable becomes cmbFreq. Every helper-fed
                ' combo below uses the same round trip. Here it runs only when a frequency is
                ' currently selected.
                If cmbFreq.SelectedValue <> "" Then
                    lo_name = cmbFreq
                    gf_HandleMissingComboItem(lo_name, "")
                    cmbFreq = lo_name
                End If
                cmbBudget.SelectedValue = ""
                cmbFS2.SelectedValue = ""
                cmbFSExp2.SelectedValue = ""
                cmbDFS2.SelectedValue = ""
                ddlEstimate.SelectedValue = ""
                txtTriggerValue.Text = 0.0
                ddlTriggerType.SelectedValue = ""
                txtProfileCode.Text = ""
                cmbContact2.SelectedValue = ""

                mskRetainerAmt.Text = 0D
                ' The integer 0 converts to False.
                chkProjectIsPhase.Checked = 0 'Default is FALSE (zero)

                txtProjPhase.Text = ""
                txtPhaseDescription.Text = ""
                txtPhasePercent.Text = 0

                SendInvoiceToContacts.Checked = False
                chkSkipTEEval.Checked = False
                chkSkipELEval.Checked = False
                chkStopatLimit.Checked = False
                chkUnPostTEEL.Checked = False
                chkProjectMemo.Checked = False
                chkAlwaysShowBR.Checked = False
                chkACRateSwitch.Checked = False
                chkUse_ACfromBudgetOnly.Checked = False
                chkUse_ECfromBudgetOnly.Checked = False
                chkUseEmpfromBudg.Checked = False
                chkEmail_Invoice.Checked = False
                chkJoint_Invoice.Checked = False
                chkautoappTE.Checked = False
                chkautoappEL.Checked = False
                txtInterestDays.Text = 0
                txtInterestMonthly.Text = 0
                MainServiceTax.Text = 0
                MainExpenseTax.Text = 0
                'check box for tax
                chkTaxExempted.Checked = False
                txtOther5.Text = ""
                txtOther6.Text = ""
                txtOther7.Text = ""
                txtMenoOnInvoice.Text = ""
            Catch ex As Exception
                ' Could get an error if controls don't exist on this page (old ASPX file)
                ' So ignore the error (web control only)
            End Try
        End If


        ' Runs after any reset, so values loaded here overwrite the defaults. Columns whose branch
        ' skips assignment keep the reset value, or the earlier state if no reset was asked for.
        If pDoFlood Then
            Dim ls_sql As String = String.Empty
            Dim lcmd_SQL As OleDbCommand = Nothing
            Dim lo_reader As OleDbDataReader = Nothing
            Dim temp As String = String.Empty

            If pID = "" Then Exit Sub

            ' OleDb binds "?" placeholders by position and ignores parameter names, so the single
            ' AddWithValue call below fills this one marker whatever name it uses.
            ls_sql = "SELECT * FROM Project WHERE ProjectID = ?;"

            ' Any exception during the load ends it with an alert, and fields after the failing
            ' one keep their reset or earlier values.
            Try
                ' The shared session connection must already be open, or ExecuteReader throws and
                ' the outer Catch shows the load alert.
                lcmd_SQL = New OleDbCommand(ls_sql, CType(Session("CnGlobal"), OleDbConnection))
                lcmd_SQL.Parameters.AddWithValue("@ProjectID", pID)
                lo_reader = lcmd_SQL.ExecuteReader()

                ' Each matching row overwrites every control. If more than one row had this ID,
                ' the last one read would win. If none matches, the body never runs and the form
                ' keeps its prior state.
                While lo_reader.Read
                    ' Only a found row switches the page into edit mode.
                    Session("ProjectMode") = "Edit"
                    ' Concatenating with "" turns a DBNull column into an empty string instead of
                    ' raising a cast error. Most text fields below rely on this.
                    lblID.Text = lo_reader("ProjectID") & ""
                    txtCode.Text = lo_reader("ProjectCode") & ""
                    txtPhase.Text = lo_reader("ProjectPhase") & ""
                    ' The session project key combines code and phase, not the numeric ID shown in
                    ' lblID. For example, code "P100" and phase "01" give "P100:01".
                    Session("ProjectID") = txtCode.Text & ":" & txtPhase.Text
                    txtName.Text = lo_reader("ProjectName") & ""
                    txtStreet.Text = lo_reader("ProjectStreet") & ""
                    txtStreet2.Text = lo_reader("ProjectStreet2") & ""
                    txtCity.Text = lo_reader("ProjectCity") & ""
                    txtState.Text = lo_reader("ProjectState") & ""
                    ' The raw zip and the session value Pro_Zip go to gf_FormatPhoneNumber2, and
                    ' its result is what the box shows.
                    txtZip.Text = gf_FormatPhoneNumber2(lo_reader("ProjectZip") & "", Session("Pro_Zip"))
                    txtCountry.Text = lo_reader("ProjectCountry") & ""
                    txtOther1.Text = lo_reader("ProjectOther1") & ""
                    txtOther2.Text = lo_reader("ProjectOther2") & ""
                    txtOther3.Text = lo_reader("ProjectOther3") & ""
                    txtOther4.Text = lo_reader("ProjectOther4") & ""
                    txtClientAjax.Text = lo_reader("ClientID") & ""
                    ' The client ID is mirrored into session so other handlers can read it without
                    ' the textbox.
                    Session("pClientID") = txtClientAjax.Text

                    ' A blank contract type leaves both the combo and Session("ls_ConType")
                    ' unchanged, so they keep the reset default or values from an earlier load.
                    If lo_reader("ProjectConType") & "" <> "" Then
                        lo_name = cmbContractType
                        gf_HandleMissingComboItem(lo_name, lo_reader("ProjectConType"))
                        cmbContractType = lo_name
                        Session("ls_ConType") = lo_reader("ProjectConType")
                    End If

                    ' Amounts follow one pattern: an empty or null column shows 0, and anything
                    ' else is converted with CDec and written back as text in the current
                    ' culture's format. A non-numeric value throws and ends the load through the
                    ' outer Catch.
                    If lo_reader("ProjectConAmt") & "" = "" Then
                        txtContractAmt.Text = 0
                    Else
                        txtContractAmt.Text = CDec(lo_reader("ProjectConAmt"))
                    End If
                    If lo_reader("ProjectConSettlementPercent") & "" = "" Then
                        txtProjectSettelementAmt.Text = 0
                    Else
                        txtProjectSettelementAmt.Text = CDec(lo_reader("ProjectConSettlementPercent"))
                    End If
                    If lo_reader("ContractLaborAmount") & "" = "" Then
                        txtLaborAmt.Text = 0
                    Else
                        txtLaborAmt.Text = CDec(lo_reader("ContractLaborAmount"))
                    End If
                    If lo_reader("ContractExpAmount") & "" = "" Then
                        txtExpAmt.Text = 0
                    Else
                        txtExpAmt.Text = CDec(lo_reader("ContractExpAmount"))
                    End If

                    txtMangr.Text = lo_reader("EmployeeID") & ""

                    ' Like the contract type, a blank status keeps the combo's previous selection.
                    If lo_reader("ProjectStatus") & "" <> "" Then
                        lo_name = cmbStatus
                        gf_HandleMissingComboItem(lo_name, lo_reader("ProjectStatus"))
                        cmbStatus = lo_name
                    End If
                    ' Percent complete is copied as raw text with no numeric conversion, so a null
                    ' shows as an empty box, not 0.
                    txtProjPercentComplete.Text = lo_reader("PercentComplete") & ""
                    txtPONumber.Text = lo_reader("ProjectPONum") & ""

                    ' The stored date is split into day, month and year selections. The inner Try
                    ' swallows a failure, so if the year is not in cmbStartYear, the day and month
                    ' stay set while the year keeps its old value.
                    If Not IsDBNull(lo_reader("ProjectStartDate")) Then
                        Dim x As Date
                        x = CDate(lo_reader("ProjectStartDate"))

                        Try
                            cmbStartDay.SelectedValue = x.Day
                            cmbStartMonth.SelectedValue = x.Month

                            cmbStartYear.SelectedValue = x.Year

                        Catch ex As Exception
                        End Try
                    Else
                        ' A null start date replaces the reset's default of today with the
                        ' placeholders.
                        cmbStartDay.SelectedValue = "DD"
                        cmbStartMonth.SelectedValue = "MM"
                        cmbStartYear.SelectedValue = "YYYY"
                    End If

                    ' The due date follows the same split-and-swallow rule as the start date.
                    If Not IsDBNull(lo_reader("DueDate")) Then
                        Dim x As Date
                        x = CDate(lo_reader("DueDate"))

                        Try
                            cmbDDDay.SelectedValue = x.Day
                            cmbDDMonth.SelectedValue = x.Month

                            cmbDDYear.SelectedValue = x.Year

                        Catch ex As Exception
                        End Try
                    Else
                        cmbDDDay.SelectedValue = "DD"
                        cmbDDMonth.SelectedValue = "MM"
                        cmbDDYear.SelectedValue = "YYYY"
                    End If

                    ' Memo text is stored as RTF and converted with CRTF2Text. An empty column
                    ' leaves the box untouched rather than clearing it.
                    temp = lo_reader("ProjectMemo") & ""
                    If temp.Length > 0 Then txtMemo.Text = CRTF2Text(temp)
                    temp = lo_reader("MessageOnInvoice") & ""
                    If temp.Length > 0 Then txtMenoOnInvoice.Text = CRTF2Text(temp)
                    ddInvType.Text = lo_reader("ProjectInvoiceType") & ""
                    txtInvFile.Text = lo_reader("ProjectInvoiceFile") & ""
                    ddJointType.Text = lo_reader("ProjectJointInvType") & ""
                    txtJointFile.Text = lo_reader("ProjectJointInvFile") & ""
                    ddStatType.Text = lo_reader("ProjectStatementType") & ""
                    txtStatFile.Text = lo_reader("ProjectStatementFile") & ""
                    ddMIType.Text = lo_reader("ProjectMIType") & ""
                    txtMIFile.Text = lo_reader("ProjectMIFile") & ""
                    ' A null recurring amount shows an empty box, unlike the "0" the reset writes.
                    If IsDBNull(lo_reader("ProjectBillSchedRecurrAmt")) Then
                        mskRecurring.Text = ""
                    Else
                        mskRecurring.Text = lo_reader("ProjectBillSchedRecurrAmt") & ""
                    End If
                    ' A null frequency is cleared directly. A stored one goes through the
                    ' missing-item helper.
                    If IsDBNull(lo_reader("ProjectBillSchedFreq")) Then
                        cmbFreq.SelectedValue = ""
                    Else
                        lo_name = cmbFreq
                        gf_HandleMissingComboItem(lo_name, lo_reader("ProjectBillSchedFreq"))
                        cmbFreq = lo_name
                    End If
                    ' The term is stored as an ID, but the dropdown is selected by name, so the
                    ' name is looked up first. The ID is written into the query inside braces, and
                    ' the SQL provider also gets quotes around it. When no row matches,
                    ' ExecuteScalar returns Nothing and & "" turns it into an empty selection.
                    If Not IsDBNull(lo_reader("TermID")) Then
                        If UCase(Session("gs_DataProvider")) = "SQL" Then
                            ls_sql = "Select Name from TermsTable where TermID = '{" & lo_reader("TermID").ToString & "}'"
                        Else
                            ls_sql = "Select Name from TermsTable where TermID = {" & lo_reader("TermID").ToString & "}"
                        End If
                        lcmd_SQL = New OleDbCommand(ls_sql, CType(Session("cnGlobal"), OleDbConnection))
                        Dim ls_temp As String
                        ls_temp = lcmd_SQL.ExecuteScalar()
                        ddProjectTerm.SelectedValue = ls_temp & ""
                    Else
                        ddProjectTerm.SelectedValue = ""
                    End If
                    ' The currency is resolved the same way, except that the dropdown is selected
                    ' by the Country column of CurrencyMultiplier.
                    If Not IsDBNull(lo_reader("CurrencyID")) Then
                        If UCase(Session("gs_DataProvider")) = "SQL" Then
                            ls_sql = "Select Country  from CurrencyMultiplier  where CurrencyID= '{" & lo_reader("CurrencyID").ToString & "}'"
                        Else
                            ls_sql = "Select Country  from CurrencyMultiplier  where CurrencyID = {" & lo_reader("CurrencyID").ToString & "}"
                        End If
                        lcmd_SQL = New OleDbCommand(ls_sql, CType(Session("cnGlobal"), OleDbConnection))
                        Dim ls_temp1 As String
                        ls_temp1 = lcmd_SQL.ExecuteScalar()
                        ddProjectCurrency.SelectedValue = ls_temp1.ToString
                    Else
                        ddProjectCurrency.SelectedValue = ""
                    End If
                    ' Each ID-valued combo is cleared on null and otherwise passed through the
                    ' missing-item helper, so a stored ID not in the list can still be shown.
                    If Not IsDBNull(lo_reader("BudgetID")) Then
                        lo_name = cmbBudget
                        gf_HandleMissingComboItem(lo_name, lo_reader("BudgetID"))
                        cmbBudget = lo_name
                    Else
                        cmbBudget.SelectedValue = ""
                    End If
                    If Not IsDBNull(lo_reader("FSID")) Then
                        lo_name = cmbFS2
                        gf_HandleMissingComboItem(lo_name, lo_reader("FSID"))
                        cmbFS2 = lo_name
                    Else
                        cmbFS2.SelectedValue = ""
                    End If
                    If Not IsDBNull(lo_reader("FSExpID")) Then
                        lo_name = cmbFSExp2
                        gf_HandleMissingComboItem(lo_name, lo_reader("FSExpID"))
                        cmbFSExp2 = lo_name
                    Else
                        cmbFSExp2.SelectedValue = ""
                    End If
                    If Not IsDBNull(lo_reader("FSID2")) Then
                        lo_name = cmbDFS2
                        gf_HandleMissingComboItem(lo_name, lo_reader("FSID2"))
                        cmbDFS2 = lo_name
                    Else
                        cmbDFS2.SelectedValue = ""
                    End If
                    If Not IsDBNull(lo_reader("EstimateID")) Then
                        lo_name = ddlEstimate
                        gf_HandleMissingComboItem(lo_name, lo_reader("EstimateID"))
                        ddlEstimate = lo_name
                    Else
                        ddlEstimate.SelectedValue = ""
                    End If
                    txtProfileCode.Text = lo_reader("ProfileCode") & ""
                    If Not IsDBNull(lo_reader("CliConID")) Then
                        lo_name = cmbContact2
                        gf_HandleMissingComboItem(lo_name, lo_reader("CliConID"))
                        cmbContact2 = lo_name
                    Else
                        cmbContact2.SelectedValue = ""
                    End If

                    ' The retainer uses the same empty-to-0, else CDec, pattern as the contract
                    ' amounts.
                    If lo_reader("ProjectConRetainer") & "" = "" Then
                        mskRetainerAmt.Text = 0
                    Else
                        mskRetainerAmt.Text = CDec(lo_reader("ProjectConRetainer"))
                    End If

                    ' The trigger value is converted with CDbl instead of CDec but follows the
                    ' same empty-to-0 rule.
                    If lo_reader("DelayFSTriggerValue") & "" = "" Then
                        txtTriggerValue.Text = 0
                    Else
                        txtTriggerValue.Text = CDbl(lo_reader("DelayFSTriggerValue"))
                    End If

                    ' The stored trigger type is a position in the list, not an item value: 2
                    ' selects the third entry. DBNull.ToString() is empty, so a null skips this
                    ' and keeps the previous selection. An index outside the list throws and ends
                    ' the load.
                    If lo_reader("DelayFSTriggerType").ToString() <> "" Then
                        ddlTriggerType.SelectedIndex = CInt(lo_reader("DelayFSTriggerType"))
                    End If

                    ' Flag columns follow one rule: null means unchecked, and otherwise CBool
                    ' makes any nonzero number checked, so both 1 and -1 give True.
                    If Not IsDBNull(lo_reader("ProjectIsPhase")) Then
                        chkProjectIsPhase.Checked = CBool(lo_reader("ProjectIsPhase"))
                    Else
                        chkProjectIsPhase.Checked = 0
                    End If

                    ' The parent project ID is shown as plain text in the phase box, with null
                    ' showing empty.
                    txtProjPhase.Text = CStr(lo_reader("ParentProjectID") & "")

                    txtPhaseDescription.Text = CStr(lo_reader("PhaseDescription") & "")

                    ' The phase percent is assigned as the raw column object and converted to text
                    ' implicitly.
                    If Not IsDBNull(lo_reader("PhasePercent")) Then
                        txtPhasePercent.Text = lo_reader("PhasePercent")
                    Else
                        txtPhasePercent.Text = 0
                    End If

                    If Not IsDBNull(lo_reader("SendInvToContact")) Then
                        SendInvoiceToContacts.Checked = CBool(lo_reader("SendInvToContact"))
                    Else
                        SendInvoiceToContacts.Checked = 0
                    End If

                    ' The remaining checkboxes each map one nullable flag column with the same
                    ' null-means-False rule. Their column names do not always match the control
                    ' names.
                    If Not IsDBNull(lo_reader("SkipTEEval")) Then
                        chkSkipTEEval.Checked = CBool(lo_reader("SkipTEEval"))
                    Else
                        chkSkipTEEval.Checked = False
                    End If


                    If Not IsDBNull(lo_reader("SkipELEval")) Then
                        chkSkipELEval.Checked = CBool(lo_reader("SkipELEval"))
                    Else
                        chkSkipELEval.Checked = False
                    End If

                    If Not IsDBNull(lo_reader("StopatLimit")) Then
                        chkStopatLimit.Checked = CBool(lo_reader("StopatLimit"))
                    Else
                        chkStopatLimit.Checked = False
                    End If

                    If Not IsDBNull(lo_reader("PreventTEEL")) Then
                        chkUnPostTEEL.Checked = CBool(lo_reader("PreventTEEL"))
                    Else
                        chkUnPostTEEL.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("UseProjectMemoOnInv")) Then
                        chkProjectMemo.Checked = CBool(lo_reader("UseProjectMemoOnInv"))
                    Else
                        chkProjectMemo.Checked = False
                    End If

                    If Not IsDBNull(lo_reader("AlwaysInBR")) Then
                        chkAlwaysShowBR.Checked = CBool(lo_reader("AlwaysInBR"))
                    Else
                        chkAlwaysShowBR.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("ACRateSwitch")) Then
                        chkACRateSwitch.Checked = CBool(lo_reader("ACRateSwitch"))
                    Else
                        chkACRateSwitch.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("Use_ACfromBudgetOnly")) Then
                        chkUse_ACfromBudgetOnly.Checked = CBool(lo_reader("Use_ACfromBudgetOnly"))
                    Else
                        chkUse_ACfromBudgetOnly.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("Use_ECfromBudgetOnly")) Then
                        chkUse_ECfromBudgetOnly.Checked = CBool(lo_reader("Use_ECfromBudgetOnly"))
                    Else
                        chkUse_ECfromBudgetOnly.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("Use_EmpfromBudgetOnly")) Then
                        chkUseEmpfromBudg.Checked = CBool(lo_reader("Use_EmpfromBudgetOnly"))
                    Else
                        chkUseEmpfromBudg.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("Email_Invoice")) Then
                        chkEmail_Invoice.Checked = CBool(lo_reader("Email_Invoice"))
                    Else
                        chkEmail_Invoice.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("Joint_Invoice")) Then
                        chkJoint_Invoice.Checked = CBool(lo_reader("Joint_Invoice"))
                    Else
                        chkJoint_Invoice.Checked = False
                    End If

                    If Not IsDBNull(lo_reader("AutoApproveTE")) Then
                        chkautoappTE.Checked = CBool(lo_reader("AutoApproveTE"))
                    Else
                        chkautoappTE.Checked = False
                    End If

                    If Not IsDBNull(lo_reader("AutoApproveEL")) Then
                        chkautoappEL.Checked = CBool(lo_reader("AutoApproveEL"))
                    Else
                        chkautoappEL.Checked = False
                    End If

                    ' Interest fields are copied as raw text, so null shows empty rather than the
                    ' reset's 0.
                    txtInterestDays.Text = lo_reader("ProjectIRateDays") & ""
                    txtInterestMonthly.Text = lo_reader("ProjectIRate") & ""
                    ' Tax rates use the empty-to-0, else CDbl, pattern.
                    If lo_reader("MainServiceTax") & "" = "" Then
                        MainServiceTax.Text = 0
                    Else
                        MainServiceTax.Text = CDbl(lo_reader("MainServiceTax"))
                    End If
                    If lo_reader("MainExpenseTax") & "" = "" Then
                        MainExpenseTax.Text = 0
                    Else
                        MainExpenseTax.Text = CDbl(lo_reader("MainExpenseTax"))
                    End If
                    txtOther5.Text = lo_reader("ProjectOther5") & ""
                    txtOther6.Text = lo_reader("ProjectOther6") & ""
                    txtOther7.Text = lo_reader("ProjectOther7") & ""
                    ' StopatCtrlHrs drives chkCtrlHrs and StopatCtrlExp drives chkCtrlUnits.
                    If Not IsDBNull(lo_reader("StopatCtrlHrs")) Then
                        chkCtrlHrs.Checked = CBool(lo_reader("StopatCtrlHrs"))
                    Else
                        chkCtrlHrs.Checked = False
                    End If
                    If Not IsDBNull(lo_reader("StopatCtrlExp")) Then
                        chkCtrlUnits.Checked = CBool(lo_reader("StopatCtrlExp"))
                    Else
                        chkCtrlUnits.Checked = False
                    End If
                    ' AndAlso stops the evaluation on a null column, so CBool never sees DBNull,
                    ' which would throw a cast error.
                    chkTaxExempted.Checked = Not IsDBNull(lo_reader("NoTax")) AndAlso CBool(lo_reader("NoTax"))
                    ' Each loaded row resets this session flag to "0", whatever state
                    ' ChkSameasClient is in.
                    Session("CheckSameAsClient") = "0"


                End While

                ' Clearing the reference after Close keeps the Finally block from closing the
                ' reader a second time.
                lo_reader.Close()
                lo_reader = Nothing
            Catch ex As Exception
                ' The alert is registered under a fixed type and key, so it is emitted at most
                ' once per response even if this runs twice. Controls after the failing column
                ' keep their earlier values.
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Load Error", "<script language=Javascript> alert('The record could not be loaded completely.'); </script>")
            Finally
                ' Closes a reader that an exception left open, which frees the shared session
                ' connection for the next command.
                If lo_reader IsNot Nothing Then lo_reader.Close()
                ' Disposes the command lcmd_SQL refers to last, which is the term or currency
                ' lookup when one of those ran.
                lcmd_SQL.Dispose()
                lcmd_SQL = Nothing

                ' Clears the locals before the method ends.
                ls_sql = Nothing
                temp = Nothing

            End Try
        End If

    End Sub

#End Region

End Class

#Region "Structures"

#End Region
