Imports System
Imports Microsoft.VisualBasic
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.HtmlControls.HtmlControl
Imports System.Web.HttpServerUtility
Imports System.Data.OleDb
Imports CrystalDecisions.Web
Imports System.Web.HttpContext
Imports VB = Microsoft.VisualBasic
Imports System.Web.SessionState

Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Saves the edit form to its Project row. It checks the entry, applies client-dependent
    ''' defaults and looks up the term and currency IDs. It then works out a phase's contract
    ''' amount, builds one UPDATE statement from the controls, runs it against Session("cnGlobal")
    ''' and logs the change. Warnings go to the browser as alert scripts and never stop the save,
    ''' and failures are shown as an alert rather than raised. Session("pClientID") holds the client
    ''' as last saved and is the baseline for spotting a client change.
    ''' </summary>
    Private Sub fp_Update()
        Dim lsClientID As String
        Dim lsStatus As String
        Dim lsSQL As String
        Dim lsDDDate As Date
        Dim lsStartDate As Date
        Dim lsProjTermID As Guid
        Dim lo_CurrCmd As OleDbCommand
        Dim lsProjCurrID As Guid

        ' These Session values are set before any check, so they change even when the entry is
        ' rejected below. Session("ProjectID") is also the value the final UPDATE binds to its
        ' WHERE clause, so it must be assigned before that command runs.
        Session("ProjectID") = lblID.Text
        Session("ProjectName") = txtName.Text : Session("PMGR") = txtMangr.Text

        ' When the client in the box matches the one last saved, the onclick handlers are stripped
        ' from both update controls, so the rendered buttons post back without running any
        ' client-side script.
        If Session("pClientID").ToString = txtClientAjax.Text.Trim Then
            cmdUpdate.Attributes.Remove("onclick")
            lnkUpdate.Attributes.Remove("onclick")
        End If
        Try
            ' A rejected partial entry leaves the method at once: nothing is saved, nothing is
            ' logged and Session("pClientID") keeps its old value.
            If ff_IsPartialEntry() = True Then
                Exit Sub
            End If
            lsClientID = Session("pClientID")
                lsStatus = cmbStatus.SelectedValue

                ' fp_UseClientAddress runs before the client-change step below, so at that point
                ' Session still holds the client as it was last saved.
                If ChkSameasClient.Checked = True Then
                    fp_UseClientAddress()
                End If
            ' A changed client triggers fp_UpdatedClientID and fp_UseClientTaxExp before the
            ' UPDATE text is built, so whatever they set on the form is picked up by the column
            ' values below.
            If txtClientAjax.Text.Trim <> Session("pClientID").ToString Then
                fp_UpdatedClientID()
                fp_UseClientTaxExp()
            End If
            ' Unlike the conditional removal above, this one happens on every save that gets past
            ' the partial-entry check, whatever the client.
            cmdUpdate.Attributes.Remove("onclick")

            'Warn user when using Main status and recurring contract
            If cmbStatus.SelectedValue = "Main" And cmbContractType.SelectedValue = "Recurring" Then
                Dim lsWarning0 As String
                lsWarning0 = "If you assign the status Main to a " & Session("gs_Project_CusLabels_0") & ", you will"
                lsWarning0 = lsWarning0 & " not be able to record time and expenses against this " & Session("gs_Project_CusLabels_0") & " ID."
                lsWarning0 = lsWarning0 & " When the contract type is specified recurring, you will need to specify the frequency at which you like to bill on the billing tab."
                lsWarning0 = lsWarning0 & " See help file for more information for phased " & Session("gs_Project_CusLabels_0") & "s and "
                ' The key "Alert Message" is also used by the outer Catch. The page's
                ' ClientScriptManager keeps only the first block registered per type and key, so
                ' once this warning is registered that later error alert is not added.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('" & lsWarning0 & "'); </script>")
            End If
            If lsStatus = "Main" Then

            ElseIf cmbStatus.SelectedValue = "Main" Then

                Dim lsWarning As String
                lsWarning = "If you assign the status Main to a " & Session("gs_Project_CusLabels_0") & ", you will"
                lsWarning = lsWarning & " not be able to record time and expenses against this " & Session("gs_Project_CusLabels_0") & " ID."
                lsWarning = lsWarning & " See help file for more information for phased " & Session("gs_Project_CusLabels_0") & "s."
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message Main", "<script language=Javascript> alert('" & lsWarning & "'); </script>")
            End If
            ' Val reads the leading number and yields 0 for empty or non-numeric text, so "" and
            ' "abc" both count as no amount. For example, "250" with a frequency chosen passes,
            ' while "250" with no frequency still warns. The alert is only advice and the save
            ' goes on.
            If (cmbContractType.SelectedValue = "Recurring" Or cmbContractType.SelectedValue = "Recurring With Cap" Or cmbContractType.SelectedValue = "Recurring + Expense") And (Val(mskRecurring.Text) <= 0.0 Or cmbFreq.SelectedValue = "") Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message Recurring", "<script language=Javascript> alert('The contract type selected is Recurring type. " _
                                       & "Please select the recurring amount and frequency at which you like to bill on the billing tab.' ); </script>")
            End If
            ' The term is chosen by name and turned into its TermID here. The result is only
            ' written out when a term is selected, which is the same test used when the TermID
            ' column is added below.
            If ddProjectTerm.SelectedValue.ToString <> "" Then
                lsSQL = "Select TermID from TermsTable where Name = ?"
                Dim lo_TermCmd As New OleDbCommand(lsSQL, Session("cnGlobal"))
                lo_TermCmd.Parameters.AddWithValue("Name", ddProjectTerm.SelectedValue)
                lsProjTermID = lo_TermCmd.ExecuteScalar
            End If

            ' Same pattern as the term: the country shown in the list is turned into a CurrencyID,
            ' which is used only when a currency is selected.
            If Not ddProjectCurrency.SelectedValue = "" Then
                lsSQL = "Select CurrencyID from CurrencyMultiplier where Country = ?"
                lo_CurrCmd = New OleDbCommand(lsSQL, Session("cnGlobal"))
                lo_CurrCmd.Parameters.AddWithValue("Country", ddProjectCurrency.SelectedValue)
                lsProjCurrID = lo_CurrCmd.ExecuteScalar
            End If

            ' For a phase, the contract amount is derived from the parent project's ProjectConAmt
            ' and written back into txtContractAmt, which is the box the ProjectConAmt column
            ' below reads. Without a parent ID or a percent, the typed amount stays.
            If chkProjectIsPhase.Checked = True Then
                If txtProjPhase.Text <> "" And txtPhasePercent.Text.Trim <> "" Then
                    ' CDbl throws on non-numeric text, which lands in the outer Catch: an error
                    ' alert and no save. A percent of 0 skips the recalculation.
                    If CDbl(txtPhasePercent.Text.Trim) <> 0.0# Then
                        Dim lo_PhaseCmd As New OleDbCommand("SELECT ProjectConAmt FROM Project WHERE ProjectID = ?", Session("cnGlobal"))
                        lo_PhaseCmd.Parameters.AddWithValue("ProjectID", txtProjPhase.Text)
                        Dim lo_PhaseAmt As Object = lo_PhaseCmd.ExecuteScalar
                        lo_PhaseCmd.Dispose()
                        ' Amount = percent × parent amount / 100, rounded to two places: 25 and
                        ' 10000 give 2500, and 33.333 and 1000 give 333.33. A missing or NULL
                        ' parent amount leaves the box unchanged.
                        If lo_PhaseAmt IsNot Nothing AndAlso Not IsDBNull(lo_PhaseAmt) Then txtContractAmt.Text = CStr(Decimal.Round(CDec(Val(txtPhasePercent.Text.Trim) * CDbl(lo_PhaseAmt) / 100.0#), 2))
                    End If
                End If
            End If
            ' Each column is appended as an assignment followed by a comma. The last column goes
            ' in without one so the list ends cleanly before WHERE, so a new column must be added,
            ' with its trailing comma, before that last line.
            lsSQL = "UPDATE Project SET "

            ' A date with any part still at its placeholder (MM, DD or YYYY) is sent as an empty
            ' value. Only a fully chosen day, month and year is converted and formatted through
            ' MakeUSDATE.
            If cmbStartMonth.SelectedValue = "MM" Or cmbStartDay.SelectedValue = "DD" _
            Or cmbStartYear.SelectedValue = "YYYY" Then
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectStartDate", "", "Date", "JET") & ",")
            Else
                lsStartDate = gf_ConvertDateToString(cmbStartDay.SelectedValue, cmbStartMonth.SelectedValue, cmbStartYear.SelectedValue)
                ' A real date is passed with Session("gs_DataProvider") as the provider, while
                ' empty dates and the text and number columns below pass "JET".
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectStartDate", MakeUSDATE(lsStartDate, False), "Date", Session("gs_DataProvider")) & ",")
            End If
            lsSQL = lsSQL + (gf_AppendSQLUpdateString("LastUpdated", "", "Date", Session("gs_DataProvider")) & ",")

            ' The due date follows the same rule as the start date above.
            If cmbDDMonth.SelectedValue = "MM" Or cmbDDDay.SelectedValue = "DD" _
            Or cmbDDYear.SelectedValue = "YYYY" Then
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("DueDate", "", "Date", "JET") & ",")
            Else
                lsDDDate = gf_ConvertDateToString(cmbDDDay.SelectedValue, cmbDDMonth.SelectedValue, cmbDDYear.SelectedValue)
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("DueDate", MakeUSDATE(lsDDDate, False), "Date", Session("gs_DataProvider")) & ",")
            End If

            lsSQL = lsSQL + (gf_AppendSQLUpdateString("ProjectCode", txtCode.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (gf_AppendSQLUpdateString("ProjectPhase", txtPhase.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectName", txtName.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectPONum", txtPONumber.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectStreet", txtStreet.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectStreet2", txtStreet2.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectCity", txtCity.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectState", txtState.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectZip", txtZip.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectCountry", txtCountry.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectOther1", txtOther1.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectOther2", txtOther2.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectOther3", txtOther3.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectOther4", txtOther4.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectMemo", txtMemo.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ClientID", txtClientAjax.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("EmployeeID", txtMangr.Text, "String", "JET") & ",")
            ' Text over 255 characters is cut to its first 255 before saving, and the cut text is
            ' put back in the box so the page shows what was stored; 300 characters become 255.
            If txtMenoOnInvoice.Text.Length > 255 Then
                Dim lsMemoOnInvText As String = txtMenoOnInvoice.Text
                txtMenoOnInvoice.Text = lsMemoOnInvText.Substring(0, 255)
            End If
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("MessageOnInvoice", txtMenoOnInvoice.Text, "String", "JET") & ",")
            ' The position of the chosen trigger type is stored, not its value, so reordering the
            ' list items changes what saved numbers mean. With nothing selected, the index is -1.
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("DelayFSTriggerType", ddlTriggerType.SelectedIndex, "String", "JET") & ",")
            ' An empty trigger value is replaced with 0 so the numeric column gets a number, and
            ' the box shows 0 afterwards.
            If txtTriggerValue.Text = "" Then txtTriggerValue.Text = 0

            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("DelayFSTriggerValue", txtTriggerValue.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("PercentComplete", txtProjPercentComplete.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectConType", cmbContractType.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectConAmt", txtContractAmt.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectConSettlementPercent", txtProjectSettelementAmt.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ContractLaborAmount", txtLaborAmt.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ContractExpAmount", txtExpAmt.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectStatus", cmbStatus.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectInvoiceType", ddInvType.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectInvoiceFile", txtInvFile.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectJointInvType", ddJointType.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectJointInvFile", txtJointFile.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectStatementType", ddStatType.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectStatementFile", txtStatFile.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectMIType", ddMIType.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectMIFile", txtMIFile.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectBillSchedRecurrAmt", mskRecurring.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectBillSchedFreq", cmbFreq.SelectedValue, "String", "JET") & ",")
            ' With no term selected, an explicit NULL is written, clearing any term saved before.
            ' The literal carries its own comma.
            If ddProjectTerm.SelectedValue = "" Then
                lsSQL = lsSQL + "TermID = NULL , "
            Else
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("TermID", lsProjTermID.ToString, "guid", Session("gs_DataProvider")) & ",")
            End If
            If ddProjectCurrency.SelectedValue = "" Then
                lsSQL = lsSQL + "CurrencyID = NULL , "
            Else
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("CurrencyID", lsProjCurrID.ToString, "guid", Session("gs_DataProvider")) & ",")
            End If
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("BudgetID", cmbBudget.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("FSID", cmbFS2.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("FSExpID", cmbFSExp2.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("FSID2", cmbDFS2.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("EstimateID", ddlEstimate.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProfileCode", txtProfileCode.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("CliConID", cmbContact2.SelectedValue, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectConRetainer", mskRetainerAmt.Text, "Number", "JET") & ",")
            ' CType of a Boolean to Integer gives -1 for True and 0 for False, so every checkbox
            ' column below is stored as -1 or 0.
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectIsPhase", CType(chkProjectIsPhase.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ParentProjectID", txtProjPhase.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("PhaseDescription", txtPhaseDescription.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("PhasePercent", txtPhasePercent.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("SendInvToContact", CType(SendInvoiceToContacts.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("SkipTEEval", CType(chkSkipTEEval.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("SkipELEval", CType(chkSkipELEval.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("StopatLimit", CType(chkStopatLimit.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("PreventTEEL", CType(chkUnPostTEEL.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ACRateSwitch", CType(chkACRateSwitch.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("Use_ACfromBudgetOnly", CType(chkUse_ACfromBudgetOnly.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("Use_ECfromBudgetOnly", CType(chkUse_ECfromBudgetOnly.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("Use_EmpfromBudgetOnly", CType(chkUseEmpfromBudg.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("Email_Invoice", CType(chkEmail_Invoice.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("Joint_Invoice", CType(chkJoint_Invoice.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("AutoApproveTE", CType(chkautoappTE.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("AutoApproveEL", CType(chkautoappEL.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("UseProjectMemoOnInv", CType(chkProjectMemo.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("AlwaysInBR", CType(chkAlwaysShowBR.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("StopatCtrlHrs", CType(chkCtrlHrs.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("StopatCtrlExp", CType(chkCtrlUnits.Checked, Integer), "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("NoTax", CType(chkTaxExempted.Checked, Integer), "Number", "JET") & ",")
            ' Empty interest fields are written as a literal 0 instead of being passed to the
            ' helper.
            If (txtInterestDays.Text & "") = "" Then
                lsSQL = lsSQL & "ProjectIRateDays = 0,"
            Else
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectIRateDays", txtInterestDays.Text, "Number", "JET") & ",")
            End If
            If (txtInterestMonthly.Text & "") = "" Then
                lsSQL = lsSQL & "ProjectIRate = 0,"
            Else
                lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectIRate", txtInterestMonthly.Text, "Number", "JET") & ",")
            End If
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("MainServiceTax", MainServiceTax.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("MainExpenseTax", MainExpenseTax.Text, "Number", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectOther5", txtOther5.Text, "String", "JET") & ",")
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectOther6", txtOther6.Text, "String", "JET") & ",")
            ' The last assignment is appended with no comma, which closes the column list.
            lsSQL = lsSQL + (mdlGProc.gf_AppendSQLUpdateString("ProjectOther7", txtOther7.Text, "String", "JET") & "")
            ' OleDb matches parameters by position, not by name, so the single value added when
            ' the command runs binds to the first ? in this text.
            lsSQL = lsSQL + (" WHERE ProjectID = ?;")

            ' Session("ls_ConType") holds the contract type the project had before this edit.
            ' Moving away from Marketing or Overhead to any other type marks its time entries
            ' billable. This block and the one below run before the UPDATE is executed.
            If Session("ls_ConType") <> cmbContractType.SelectedValue _
                And (Session("ls_ConType") = "Marketing" Or Session("ls_ConType") = "Overhead") Then
                Dim lswarning As String
                lswarning = "Change detected to a marketing / overhead type " & Session("gs_Project_CusLabels_0") & ". "
                lswarning = lswarning & " Time entries will automatically marked as Billable for this " & Session("gs_Project_CusLabels_0") & ""
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message Type", "<script language=Javascript>alert('" & lswarning & "' ); </script>")
                fp_MarkTEasBillable(True)
            End If

            ' Only a change from Fixed to Overhead or Marketing marks entries non-billable. For
            ' example, Fixed to Overhead gives False, Overhead to Fixed is caught by the block
            ' above and gives True, and Fixed to any other type hits neither. The two conditions
            ' need different old types, so at most one runs and their shared script key is
            ' registered once.
            If Session("ls_ConType") <> cmbContractType.SelectedValue _
                And (Session("ls_ConType") = "Fixed" And (cmbContractType.SelectedValue = "Overhead" Or cmbContractType.SelectedValue = "Marketing")) Then
                Dim lswarning As String
                lswarning = "Change detected to a marketing / overhead type " & Session("gs_Project_CusLabels_0") & ". "
                lswarning = lswarning & " Time entries will automatically marked as NonBillable for this " & Session("gs_Project_CusLabels_0") & ""
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message Type", "<script language=Javascript>alert('" & lswarning & "' ); </script>")
                fp_MarkTEasBillable(False)
            End If

            Try

                ' Session("cnGlobal") is the same connection used for the lookups above, and it
                ' must already be open.
                Dim lo_Cmd2 As New OleDbCommand(lsSQL, Session("cnGlobal"))
                lo_Cmd2.Parameters.AddWithValue("ProjectID", CStr(Session("ProjectID")))
                lo_Cmd2.ExecuteNonQuery()

            Catch Exp As Exception
                ' A failed UPDATE shows an alert and leaves the method. This skips the event log
                ' and the Session("pClientID") update, so the next save still treats the client as
                ' changed.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Save Error", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
                Exit Sub
            End Try

            Try

                ' Logging failures are swallowed, so they never turn a completed save into an
                ' error alert.
                Call WriteToEventLogFile(Session("gs_UserID").ToString, "Project", "Modify", lblID.Text.Trim + " ")

            Catch ex As Exception

            End Try

        Catch Exp As Exception
            ' Any other exception ends here, whether from the lookups, the conversions or the
            ' helpers. The method then still runs the line below, so Session("pClientID") takes
            ' the new client even though nothing was saved.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try
        ' Records the client as saved, which becomes the baseline for the client comparisons near
        ' the top on the next update.
        Session("pClientID") = txtClientAjax.Text.Trim
    End Sub
End Class
