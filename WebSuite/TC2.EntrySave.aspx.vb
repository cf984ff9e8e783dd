Imports System
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.SessionState

Partial Public Class TC2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These page controls are declared here, and saveTimeEntry reads them: the custom field, the
    ''' submit box, the activity ID, the two hours boxes and the first tax box.
    ''' </summary>
    Protected WithEvents txtTEOther1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkSubmit As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtActivity As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtaHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTEHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTETax1 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Checks the entry date window, the hours, the overtime flag for leave types and budget
    ''' membership, in that order. It then fills a TimeEntry from the form and calls
    ''' InsertTimeEntry. Any rejection returns False before anything is inserted, and the insert
    ''' result is returned otherwise.
    ''' </summary>
    Private Function saveTimeEntry() As Boolean
        Dim strDate As String = gf_ConvertDateToString(ddDay2.SelectedValue, ddMonth2.SelectedValue, ddYear2.SelectedValue)
        Const interval As DateInterval = DateInterval.Day
        Dim LogDate As Date = CDate(strDate)
        ' CDate of the short date string drops the time of day, so whole calendar days are
        ' counted.
        Dim Difference As Integer = DateDiff(interval, LogDate, CDate(Now.ToShortDateString()))
        ' The date limits are enforced only when the session does not allow dates beyond the
        ' system settings.
        If Session("giTEAdjustDateBeyondSystemSettings") = False Then
            ' With DATE_ENT_OLDER of 30, an entry exactly 30 days old passes and one 31 days old
            ' is rejected.
            Dim TEDaysOldAllowed As Integer = Session("DATE_ENT_OLDER")
            Dim TEDaysFutureAllowed As Integer = Session("DATE_ENT_GREATER")
            '[cc] Now Difference is a positive number when the time entry date is less than today/now 
            '[cc] ...and it is a negative number (<0) when the time entry date is GREATER than today/now
            Select Case Difference
                ' A date of today needs no limit check.
                Case 0 'OK Nothing to worry about, the date is equal to today/now
                    'Proceed...
                Case Is > 0
                    '[cc] Means: the time entry date is less than today/now
                    If Difference <= TEDaysOldAllowed Then
                        'its less (uh...meaning in the past) than X Days Allowed, so OK 
                        'Proceed...
                    Else
                        'its MORE than it should be... so say error message and get outta here
                        Dim strMsg As String = "Your securtiy settings restrict you from recording a time entry \n"
                        ' The \n stays inside the JavaScript string literal, so the alert shows a
                        ' line break.
                        strMsg += "that is more than " & TEDaysOldAllowed & " days old."
                        Page.ClientScript.RegisterStartupScript(GetType(TC2), "Alert1Message", "<script language=Javascript>alert('" & strMsg & "') </script>")
                        ' Returns before the hours or any other field are looked at.
                        Return False
                    End If
                ' The negative offset is flipped, so an entry 5 days ahead is compared as 5
                ' against DATE_ENT_GREATER.
                Case Is < 0
                    ' meaning the time entry date is greater than today/now
                    If -Difference <= TEDaysFutureAllowed Then
                        'OK
                        'proceed...
                    Else
                        'its more beyond what is allowed
                        Dim strMsg As String = "Your securtiy settings restrict you from recording a time entry \n"
                        strMsg += "that is more than " & TEDaysFutureAllowed & " days in advance."
                        Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & strMsg & "') </script>")
                        Return False
                    End If
            End Select
        End If

        'Do all the validations here ... and then proceed with transaction if ok...
        'Validation check
        If txtaHours.Text = "" Then txtaHours.Text = txtTEHours.Text
        ' A blank hours box takes the other box's value. If both are blank, both stay blank.
        If txtTEHours.Text = "" Then txtTEHours.Text = txtaHours.Text

        ' Only when negative entries are disallowed, blank or negative hours reject the save
        ' silently, with no message.
        If Session("AllowNegTE") = False Then
            If txtaHours.Text.Trim() = "" Or txtTEHours.Text.Trim() = "" Then
                Return False
            End If
            ' Or evaluates both sides, so both boxes must hold numeric text for CDbl.
            If CDbl(txtaHours.Text.Trim()) < 0 Or CDbl(txtTEHours.Text.Trim()) < 0 Then
                Return False
            End If
        End If
        Dim strActivity As String = txtActivity.Text

        ' The four leave activity IDs are read from settings again on every save, so the
        ' comparison below uses current values.
        Session("gs_DefaultGENVAC") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_COMP", "GEN:COMP", False, "")

        ' The page flag is True only for a leave activity with overtime checked while the session
        ' setting is already True.
        If ((strActivity = Session("gs_DefaultGENVAC") Or strActivity = Session("gs_DefaultGENSICK") Or strActivity = Session("gs_DefaultGENHOL") _
             Or strActivity = Session("gs_DefaultGENCOMP")) And chkOT.Checked) And _
                        Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True Then
            'Do not charge OT rates to comp,vac,sick,or hol activities
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = True
        Else
            ' The page-level flag is cleared for this save only.
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = False
            'The session-wide setting is kept as configured for later entries
        End If

        Dim TE As GALNOREX_TimeEntry.TimeEntry
        ' JET selects the Access backend. Any other provider value selects SQL.
        If Session("gs_DataProvider").ToString().ToUpper() = "JET" Then
            TE = New GALNOREX_TimeEntry.TimeEntry(CType(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            TE = New GALNOREX_TimeEntry.TimeEntry(CType(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        'ok, now set the parameters...

        'This should be set in web.config by default...(08-2006)
        TE.AllowOverTime = Session("gi_TEAllow_OT")

        ' Single quotes are doubled to keep the ID inside the SQL string literal.
        TE.ActivityTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & Replace(txtActivity.Text, "'", "''") & "'", 0, 10, 10, False)
        ' With view index 0 or 2, txtEmpProj holds the employee and txtEmpProj2 the project. Other
        ' views swap them, matching how FillTimeEntryDetails fills the boxes.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            'By Employee or By Activity option
            TE.EmployeeTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & Replace(txtEmpProj.Text, "'", "''") & "'", 0, 10, 10, False)
            TE.ProjectTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & Replace(txtEmpProj2.Text, "'", "''") & "'", 0, 10, 10, False)
        Else
            'By Project
            TE.EmployeeTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & Replace(txtEmpProj2.Text, "'", "''") & "'", 0, 10, 10, False)
            TE.ProjectTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & Replace(txtEmpProj.Text, "'", "''") & "'", 0, 10, 10, False)
        End If


        ' This is copied only after the flag has been computed above.
        TE.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = IGNORE_OTRatesFor_COMP_VAC_SICK_HOL

        'Check budget before attempting to create a time entry
        If cmbViewBy.SelectedIndex = "0" Or cmbViewBy.SelectedIndex = "2" Then

            ' The budget check runs only for views 0 and 2 and expects the project lookup to
            ' return a row. Appending "" turns a null BudgetID into an empty string.
            Dim strBudget As String = TE.ProjectTable.Rows(0)("BudgetID") & ""
            Dim intBudgetSetting As Short = TE.ProjectTable.Rows(0)("Use_EmpfromBudgetOnly") & ""
            ' Membership is checked only when the project limits entry to budget employees and has
            ' a budget.
            If (intBudgetSetting = True And strBudget <> "") Then
                ' OleDb parameters are positional, so the ? markers are filled in the order the
                ' values are added, not by name.
                Dim sSQL As String = "SELECT EmployeeID FROM BudgetActivity WHERE "
                sSQL &= "BudgetID = ? AND "
                sSQL &= "EmployeeID = ?;"

                Dim cmdBudget As New OleDb.OleDbCommand(sSQL, CType(Session("cnGlobal"), OleDbConnection))
                cmdBudget.Parameters.AddWithValue("@BudgetID", strBudget)
                cmdBudget.Parameters.AddWithValue("@EmployeeID", TE.EmployeeID & "")
                Dim rdrBudget As OleDb.OleDbDataReader = cmdBudget.ExecuteReader

                ' Looks first for a direct listing in the budget. If there is none, it looks for
                ' membership through an employee group attached to the budget.
                If Not rdrBudget.Read() Then
                    rdrBudget.Close()
                    sSQL = "SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail "
                    sSQL &= "ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE "
                    sSQL &= "((BudgetActivity.BudgetID = ?) AND (EmployeeGroupDetail.EmployeeID = ?));"
                    cmdBudget.CommandText = sSQL
                    ' Clearing removes the first query's values, so the second query gets exactly
                    ' two parameters in order.
                    cmdBudget.Parameters.Clear()
                    cmdBudget.Parameters.AddWithValue("@BudgetID", strBudget)
                    cmdBudget.Parameters.AddWithValue("@EmployeeID", TE.EmployeeID & "")
                    rdrBudget = cmdBudget.ExecuteReader()

                    If Not rdrBudget.Read() Then
                        If Not rdrBudget.IsClosed Then rdrBudget.Close()
                        rdrBudget = Nothing
                        cmdBudget = Nothing

                        'This user could not be found in the budget
                        Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "BudgetMessage", _
                                                        "<script language=Javascript>alert('" & _
                                                        "You are not allowed to record time against this " & _
                      Session("gs_Project_CusLabels_0") & _
                      ". REASON: The " & Session("gs_Project_CusLabels_0") & " has a " & _
                      Session("Budget_CustomLabel") & _
                      " associated to it. Also, the " & Session("gs_Project_CusLabels_0") & _
                      " settings have been restricted to time entry to those " & _
                      Session("gs_Employee_CusLabels_0") & " who are listed in the budget. Your " & _
                      Session("gs_Employee_CusLabels_0") & " id is not a part of that budget and therfore is restricted." & _
                                                        "') </script>")

                        ' Leaves with the default False after the alert is registered, so the
                        ' entry is not inserted.
                        Exit Function
                    End If

                    ' Reached when the group query found the employee.
                    rdrBudget.Close()
                End If
                ' Covers the path where the first query matched and its reader is still open.
                If Not rdrBudget.IsClosed Then rdrBudget.Close()
                rdrBudget = Nothing
                cmdBudget = Nothing
            End If
        End If

        ' When description edit is off, TE.Description is not set here. The description is cut to
        ' 100 characters.
        If Session("gi_TEAllowDescriptionEdit") = True Then
            If txtTEDescription.Text <> String.Empty Then
                If txtTEDescription.Text.Length > 100 Then txtTEDescription.Text = txtTEDescription.Text.Substring(0, 100)
            End If
            TE.Description = txtTEDescription.Text
        End If
        ' Both helpers share the session connection with the TimeEntry.
        TE.GeneralTimeEntry = New GALNOREX_TimeEntry.GeneralTimeEntry(CType(Session("cnGlobal"), OleDbConnection))
        TE.GetCorrectRates = New GALNOREX_TimeEntry.RatesForTimeEntry(CType(Session("cnGlobal"), OleDbConnection))

        TE.IsOverTime = chkOT.Checked
        TE.ExtraWork = chkXtra.Checked
        ' A disabled billable box means the activity's default billable value is used, which needs
        ' an activity row.
        If Not chkBillable.Enabled Then
            If Not TE.ActivityTable Is Nothing Then
                TE.Billable = TE.ActivityTable.Rows(0)("ActivityBillable")
            End If
        Else
            TE.Billable = chkBillable.Checked
        End If

        ' Blank tax boxes leave the TimeEntry's own tax values untouched.
        If txtTETax1.Text <> "" Then TE.Tax1 = txtTETax1.Text
        If txtTETax2.Text <> "" Then TE.Tax2 = txtTETax2.Text
        If txtTETax3.Text <> "" Then TE.Tax3 = txtTETax3.Text

        ' When the session has no increment, 15 is used.
        TE.SSTimeIncr = IIf(Session("SSTimeIncr") Is Nothing, "15", Session("SSTimeIncr"))

        ' Only the time of day matters. Today's date just makes the dropdown text form a full date
        ' and time string.
        If ddStartTime.Visible = True Then
            TE.StartTime = (Now.ToShortDateString & " " & ddStartTime.SelectedItem.Text).ToString
            TE.StopTime = (Now.ToShortDateString & " " & ddStopTime.SelectedItem.Text).ToString
        Else
            TE.StartTime = Nothing
            TE.StopTime = Nothing
        End If
        If txtTEBillRate.Text <> "" Then TE.BillRate = txtTEBillRate.Text
        If txtTECostRate.Text <> "" Then TE.CostRate = txtTECostRate.Text
        ' Because the boxes were filled from each other above, the Else branches here and below
        ' take effect only when both boxes are blank.
        If txtaHours.Text <> "" Then
            TE.aHours = txtaHours.Text
        Else
            TE.aHours = txtTEHours.Text
        End If
        If txtTEHours.Text <> "" Then
            TE.TEHours = txtTEHours.Text
        Else
            TE.TEHours = txtaHours.Text
        End If
        ' True and 0 are set here, where updateTimeEntry uses -1 and 0 for the same flags.
        If chkFlag1.Checked Then
            TE.Flag1 = True
        Else
            TE.Flag1 = 0
        End If
        If chkFlag2.Checked Then
            TE.Flag2 = True
        Else
            TE.Flag2 = 0
        End If
        If chkFlag3.Checked Then
            TE.Flag3 = True
        Else
            TE.Flag3 = 0
        End If
        ' A blank increment becomes 0.25. The value is kept in US number format and converted
        ' before CDec.
        If Session("MinTimeIncrement") = "" Then Session("MinTimeIncrement") = "0.25"
        TE.MinimumTimeIncrement = CDec(gf_ConvertUSNumToGlobalDecimal((Session("MinTimeIncrement"))))
        TE.IsApproved = chkApproved.Checked
        ' ApprovedBy is set to the current user in upper case on every save, whatever the approval
        ' box shows.
        TE.ApprovedBy = UCase(Session("gs_UserID"))
        ' The date string from the dropdowns is passed wrapped in # marks.
        TE.TEDate = "#" & strDate & "#"
        TE.Memo = txtTEMemo.Text 'Field Memo from Table Time Entry.
        ' The submit box alone decides between Submitted and NotSubmitted.
        TE.ApprovalStatus = IIf(chkSubmit.Checked = True, BQ_APPROVAL_STATUS.Submitted, BQ_APPROVAL_STATUS.NotSubmitted)
        ' The custom field is copied only when the session value is the string "True".
        If Session("HasCustomField1") = "True" Then
            TE.TEOther1 = txtTEOther1.Text
        End If

        Dim result As Boolean = TE.InsertTimeEntry()
        ' ReturnMessage is shown whether the insert succeeded or failed.
        Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript>alert('" & TE.ReturnMessage & "') </script>")

        Return result

    End Function
End Class
