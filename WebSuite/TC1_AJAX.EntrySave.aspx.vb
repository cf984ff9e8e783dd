Imports System.Data.OleDb

Partial Public Class TC1_AJAX
    Inherits System.Web.UI.Page

#Region "Declarations"

#End Region


#Region "Procedures"

    ''' <summary>
    ''' Deletes the entry whose ID is in txtTEID, alerts the message returned by DeleteTimeEntry,
    ''' then clears the entry fields and rebuilds the grid on its current page. If that page is now
    ''' empty, the cancel-all handler runs, which resets the buttons and may open a new-entry form.
    ''' </summary>
    Private Sub fp_DeleteTE()

        Dim objTimeEntry As GALNOREX_TimeEntry.TimeEntry

        ' A provider of "JET" selects the MSAccess database type, and any other provider value
        ' selects SQL. saveTimeEntry makes the same choice.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        objTimeEntry.DeleteTimeEntry(txtTEID.Text) ' Delete Record

        ' The return message is placed inside a JavaScript alert under the key "Alert Message".
        ' saveTimeEntry registers its insert message under the same type and key.
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript>alert('" & objTimeEntry.ReturnMessage & "') </script>")

        ' In view-by indexes 0 and 2, txtEmpProj2 holds the project, so both the project ID and
        ' its name are cleared. In other views txtEmpProj2 holds the employee, and only that box
        ' is cleared. In either case the value in txtEmpProj stays for the next entry.
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            Me.txtProjectName.Text = String.Empty
            Me.txtEmpProj2.Text = String.Empty
        Else
            Me.txtEmpProj2.Text = String.Empty
        End If

        Me.txtTEBillRate.Text = String.Empty
        Me.txtTECostRate.Text = String.Empty
        Me.txtTEDescription.Text = String.Empty
        Me.txtTEMemo.Text = String.Empty
        Me.txtTETax1.Text = String.Empty
        Me.txtTETax2.Text = String.Empty
        Me.txtTETax3.Text = String.Empty
        Me.txtActivity.Text = String.Empty

        'Clear Text Boxes and refresh grid
        fp_Refresh(Me.gridTE.CurrentPageIndex)

        ' When the delete left the current grid page empty, the cancel-all handler is reused with
        ' no event args. It disables Update, Delete and Save, re-applies security and may call
        ' cmdNew_Click.
        If Me.gridTE.Items.Count = 0 Then
            cmdCancelAll_Click(cmdCancelAll, Nothing)
        End If

        Me.gridTE.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Maps the session permission flags onto the page's buttons, checkboxes and text boxes. When
    ''' gb_SecurityOn is not True, only Print, Submit and Approved are enabled and every other
    ''' control keeps its current state. The cancel-all handlers enable New before calling this, so
    ''' a False giTEAllowAddNew disables it again.
    ''' </summary>
    Private Sub setSecurity()

        If Session("gb_SecurityOn") = True Then
            'Permissions to Access TC
            If Session("giAllowToUseTC") = False Then
                ' A user without giAllowToUseTC gets a refusal page. Response.End stops the
                ' request, so no later step of this request runs.
                Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            'Permissions to Update
            If Session("giTEAllowUpdate") = True Then
                ' The update permission also controls the Submit button and link.
                Me.cmdUpdate.Enabled = True
                Me.lnkUpdate.Enabled = True
                Me.cmdSubmit.Enabled = True
                Me.lnkSubmit.Enabled = True
            Else
                Me.cmdUpdate.Enabled = False
                Me.lnkUpdate.Enabled = False
                Me.cmdSubmit.Enabled = False
                Me.lnkSubmit.Enabled = False
            End If

            'Permissions to Delete
            If Session("giTEAllowDelete") = True Then
                Me.cmdDelete.Enabled = True
                Me.lnkDelete.Enabled = True
            Else
                Me.cmdDelete.Enabled = False
                Me.lnkDelete.Enabled = False
            End If

            'Permissions to Add New
            If Session("giTEAllowAddNew") = True Then
                ' The add-new permission controls both Save and New. The cancel-all handlers read
                ' cmdNew.Enabled after this call to decide whether to open a new entry.
                Me.cmdSave.Enabled = True
                Me.lnkSave.Enabled = True
                Me.cmdNew.Enabled = True
                Me.lnkNew.Enabled = True
            Else
                Me.cmdSave.Enabled = False
                Me.lnkSave.Enabled = False
                Me.cmdNew.Enabled = False
                Me.lnkNew.Enabled = False
            End If

            'Permission to see only TEs from his RUD levels: Session("giTERUDNUrTEs")
            If Session("giTERUDNUrTEs") = True Then
            End If

            'Aprove Time entries ?
            If Session("giAllowToApproveTEs") = True Then
                Me.chkApproved.Enabled = True
            Else
                Me.chkApproved.Enabled = False
            End If

            'Permission to Bill Time?informational only 
            If Session("giAllowBN_NB") = True Then
                ' The checkbox's enabled state is read again in saveTimeEntry. When it is
                ' disabled, the entry takes its billable value from the activity row instead of
                ' from the user.
                Me.chkBillable.Enabled = True
            Else
                Me.chkBillable.Enabled = False
            End If

            'Permissions to Print
            If Session("giTEAllowPrint") = True Then
                Me.cmdPrint.Enabled = True
                Me.lnkPrint.Enabled = True
            Else
                Me.cmdPrint.Enabled = False
                Me.lnkPrint.Enabled = False
            End If

            'Permission to Modify Date?
            'Permission to change the User/activity for that TE?
            If Session("giTEAdjustDateBeyondSystemSettings") = True Then
            End If

            'Permission to Modify HRS billed? 
            If Session("gi_TEAllowBilledEdit") = True Then
            End If

            'Permission to Edit Memo?
            If Session("giTEAllowMemo") = True Then
                Me.txtTEMemo.Enabled = True
            Else
                Me.txtTEMemo.Enabled = False
            End If

            'Permission to see bill rates/Cost?
            If Session("gi_TEShowBill_CostRates") = True Then
                ' The rate boxes and their labels are shown or hidden together.
                Me.txtTEBillRate.Visible = True
                Me.txtTECostRate.Visible = True
                Me.lblTECostRate.Visible = True
                Me.lblTEBillRate.Visible = True
            Else
                Me.txtTEBillRate.Visible = False
                Me.txtTECostRate.Visible = False
                Me.lblTECostRate.Visible = False
                Me.lblTEBillRate.Visible = False
            End If

            'Permission to edit posted TEs?
            If Session("gi_TEAllowPostedEdit") = True Then
            End If

            'Permission to Edit Time Entry Description
            If Session("gi_TEAllowDescriptionEdit") = True Then
                Me.txtTEDescription.Enabled = True
            Else
                Me.txtTEDescription.Enabled = False
            End If

            'Permission to modify the record if TE RUD under his Employee Manager?
            If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                'not implemented yet
            End If

            'Permission to modify Noted Over Time?
            If Session("gi_TEAllow_OT") = True Then
                Me.chkOT.Enabled = True
            Else
                Me.chkOT.Enabled = False
            End If

            'giTEAccesTopEval (Top false allow show only 1000 TE on view by activity/empolyee/project)
            If Session("giTEAccesTopEval") = True Then
                'not implemented 

            End If

        Else
            'Security OFF
            Me.cmdPrint.Enabled = True
            ' With security off, the branch enables only Print, Submit and Approved. Update,
            ' Delete, Save, New and the remaining controls keep their markup or prior state.
            Me.lnkPrint.Enabled = True
            Me.cmdSubmit.Enabled = True
            Me.lnkSubmit.Enabled = True
            Me.chkApproved.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Validates the date on the form and builds a TimeEntry from the form fields, then inserts it.
    ''' It returns False when the date is outside the allowed range or negative hours are refused.
    ''' It also returns False when the budget check blocks the employee, since Exit Function leaves
    ''' the Boolean at its default. Otherwise it returns the result of InsertTimeEntry. The
    ''' employee/project lookup and the budget check follow the same view-by mapping as
    ''' txtEmpProj_TextChanged.
    ''' </summary>
    Private Function saveTimeEntry() As Boolean

        Dim strDate As String = gf_ConvertDateToString(Me.ddDay2.SelectedValue, Me.ddMonth2.SelectedValue, Me.ddYear2.SelectedValue)

        'Verify Date according to security settings
        Dim inouts As DateInterval = DateInterval.Day 'Check one day

        Dim leftDate As Date = CDate(strDate)
        Dim rightDate As Date = Now()

        ' Counts days from the entry date to today. Today is turned back into a date from its
        ' short-date string, so the time of day drops out. The result is positive for past dates
        ' and negative for future ones: an entry dated three days ago gives 3, one dated tomorrow
        ' gives -1.
        Dim DiffFoun As Integer = DateDiff(inouts, leftDate, CDate(rightDate.ToShortDateString), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

        If Session("giTEAdjustDateBeyondSystemSettings") = False Then
            'Verify
            Dim DaysBackPostOK As Integer = Session("DATE_ENT_OLDER")
            Dim DaysAheadPostOK As Integer = Session("DATE_ENT_GREATER")

            Select Case DiffFoun
                Case 0
                    'You can post one time entry to today's date
                Case Is > 0
                    'You can post one time entry Ndaysago to today's date
                    If DiffFoun <= DaysBackPostOK Then
                        'OK
                    Else
                        'Not Allowed 
                        Dim strMessage As String = "Your securtiy settings restrict you from recording a time entry \n"
                        strMessage = strMessage & "that is more than " & CStr(DaysBackPostOK) & " days old."
                        ' The "\n" in the message becomes a line break inside the JavaScript
                        ' string. Returning False here skips the insert entirely.
                        Me.Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & strMessage & "') </script>")
                        Return False
                    End If
                ' A future date gives a negative count, so it is negated before the comparison.
                ' For example, 2 days ahead gives DiffFoun = -2, which becomes 2 and is checked
                ' against DATE_ENT_GREATER.
                Case Is < 0
                    'You can post one time entry Ndaysahead to today's date
                    If (0 - DiffFoun) <= DaysAheadPostOK Then
                        'OK
                    Else
                        'Not Allowed 
                        Dim strMessage As String = "Your securtiy settings restrict you from recording a time entry \n"
                        strMessage = strMessage & "that is more than " & CStr(DaysAheadPostOK) & " days in advance."
                        Me.Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & strMessage & "') </script>")
                        Return False
                    End If
            End Select


        Else
            'No Need to validate
        End If

        ' Add time entry
        If Me.txtaHours.Text.Trim = "" Then
            ' Blank hour boxes become 0 so that the negative-hours check below can convert both
            ' texts to numbers.
            Me.txtaHours.Text = 0
        End If

        If Me.txtTEHours.Text.Trim = "" Then
            Me.txtTEHours.Text = 0
        End If

        ' When negative entries are not allowed, either hours value below zero ends the save with
        ' False and no message. VB converts each text to a number for this comparison, so
        ' non-numeric text raises a conversion error here.
        If Session("AllowNegTE") = False And (Me.txtaHours.Text.Trim < 0 Or Me.txtTEHours.Text.Trim < 0) Then
            Return False
        End If

        If Me.txtaHours.Text = "" Then
            Me.txtaHours.Text = Me.txtTEHours.Text
        End If

        If Me.txtTEHours.Text = "" Then
            Me.txtTEHours.Text = Me.txtaHours.Text
        End If

        ' Chk if IGNORE_OTRateFor_COMP_V_S_P

        Dim strSelectedAct As String = Me.txtActivity.Text
        ' Reads the IDs of the vacation, sick, holiday and comp activities from settings, with the
        ' GEN: values as defaults, and caches them in session on every save.
        Session("gs_DefaultGENVAC") = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_COMP", "GEN:COMP", False, "")

        ' The overtime-rate exception applies only when all three conditions hold: the activity is
        ' one of those four, overtime is checked, and the session setting is already True. In any
        ' other case the page field is reset to False before it is passed to the time entry
        ' object.
        If (strSelectedAct = Session("gs_DefaultGENVAC") Or strSelectedAct = Session("gs_DefaultGENSICK") Or strSelectedAct = Session("gs_DefaultGENHOL") Or strSelectedAct = Session("gs_DefaultGENCOMP")) And Me.chkOT.Checked And Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True Then
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = True
        Else

            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = False
        End If

        Dim objTimeEntry As GALNOREX_TimeEntry.TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        objTimeEntry.AllowOverTime = Session("gi_TEAllow_OT")
        ' Single quotes in the typed ID are doubled so that the value stays inside the SQL string
        ' literal.
        objTimeEntry.ActivityTable = gf_GetDataTable(Session("cnGlobal"), "Select * FROM Activity WHERE ActivityID='" & Me.txtActivity.Text.Replace("'", "''") & "'", 0, 10, 10, False)

        ' Indexes 0 and 2 keep the employee in txtEmpProj and the project in txtEmpProj2. Other
        ' views swap the two boxes.
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            'load employee table
            objTimeEntry.EmployeeTable = gf_GetDataTable(Session("cnGlobal"), "Select * FROM Employee WHERE EmployeeID='" & Me.txtEmpProj.Text.Replace("'", "''") & "'", 0, 10, 10, False)
            objTimeEntry.ProjectTable = gf_GetDataTable(Session("cnGlobal"), "Select * FROM Project WHERE ProjectID='" & Me.txtEmpProj2.Text.Replace("'", "''") & "'", 0, 10, 10, False)
        Else
            'load project table
            objTimeEntry.EmployeeTable = gf_GetDataTable(Session("cnGlobal"), "Select * FROM Employee WHERE EmployeeID='" & Me.txtEmpProj2.Text.Replace("'", "''") & "'", 0, 10, 10, False)
            objTimeEntry.ProjectTable = gf_GetDataTable(Session("cnGlobal"), "Select * FROM Project WHERE ProjectID='" & Me.txtEmpProj.Text.Replace("'", "''") & "'", 0, 10, 10, False)
        End If
        objTimeEntry.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = IGNORE_OTRatesFor_COMP_VAC_SICK_HOL

        'Get ProjectID for budget case
        Dim strBudgetID As String
        Dim intUse_EmpfromBudgetOnly As Short
        Dim strSQLcheck As String
        Dim cmdP As OleDbCommand
        Dim drP As OleDbDataReader

        ' The budget restriction is checked only in the employee views. Reading Rows(0) requires
        ' the project lookup above to have returned a row.
        If cmbViewBy.SelectedIndex = "0" Or cmbViewBy.SelectedIndex = "2" Then
            ' By EMployee
            strBudgetID = objTimeEntry.ProjectTable.Rows(0).Item("BudgetID") & ""
            intUse_EmpfromBudgetOnly = objTimeEntry.ProjectTable.Rows(0).Item("Use_EmpfromBudgetOnly") & ""
            ' A Use_EmpfromBudgetOnly value of -1 (VB's True as an integer) together with a
            ' non-empty BudgetID limits time entry to the employees tied to that budget.
            If intUse_EmpfromBudgetOnly = -1 And strBudgetID <> "" Then
                ' Budget Validation Check only selected employee
                strSQLcheck = "SELECT EmployeeID FROM BudgetActivity WHERE "
                strSQLcheck = strSQLcheck & "BudgetID = ? AND "
                strSQLcheck = strSQLcheck & "EmployeeID = ?;"
                ' OLE DB parameters are positional. The order of the AddWithValue calls must
                ' therefore match the order of the ? markers, and the names only serve as labels.
                cmdP = New OleDbCommand(strSQLcheck, Session("cnGlobal"))
                cmdP.Parameters.AddWithValue("BudgetID", strBudgetID)
                cmdP.Parameters.AddWithValue("EmployeeID", objTimeEntry.EmployeeID & "")
                drP = cmdP.ExecuteReader

                ' An employee not listed directly on the budget may still qualify through an
                ' employee group. The first reader is closed before the same command is re-run
                ' with fresh parameters.
                If drP.Read() = False Then
                    ' GROUP
                    drP.Close()
                    strSQLcheck = "SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail "
                    strSQLcheck = strSQLcheck & "ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE "
                    strSQLcheck = strSQLcheck & "((BudgetActivity.BudgetID = ?) AND (EmployeeGroupDetail.EmployeeID = ?));"
                    cmdP.CommandText = strSQLcheck
                    cmdP.Parameters.Clear()
                    cmdP.Parameters.AddWithValue("BudgetID", strBudgetID)
                    cmdP.Parameters.AddWithValue("EmployeeID", objTimeEntry.EmployeeID & "")
                    drP = cmdP.ExecuteReader
                    ' The employee is in neither the budget nor a group on it. The alert text is
                    ' built from the session's custom labels for project, employee and budget, and
                    ' the function exits before anything is inserted.
                    If drP.Read() = False Then
                        If drP.IsClosed = False Then
                            drP.Close()
                        End If
                        drP = Nothing
                        cmdP = Nothing

                        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "BudgetMessage", _
                                                                                "<script language=Javascript>alert('You are not allowed to record time against this " & Session("gs_Project_CusLabels_0") & _
                                                                                ". REASON: The " & Session("gs_Project_CusLabels_0") & " has a " & _
                                                                                Session("Budget_CustomLabel") & " associated to it. Also, the " & _
                                                                                Session("gs_Project_CusLabels_0") & " settings have been " & _
                                                                                "restricted to time entry to those " & Session("gs_Employee_CusLabels_0") & _
                                                                                " who are listed in the budget. Your " & Session("gs_Employee_CusLabels_0") & " id is not a part of that budget and therfore is restricted." & "') </script>")
                        Exit Function

                    Else
                        ' Allowed
                        drP.Close()
                    End If
                End If
                ' Both allowed paths reach this point. The group path has already closed its
                ' reader, so the reader is closed only if it is still open.
                If drP.IsClosed = False Then
                    drP.Close()
                End If
                drP = Nothing
                cmdP = Nothing
            End If
        End If

        ' The description is taken only with edit permission, and it is cut to its first 100
        ' characters.
        If Session("gi_TEAllowDescriptionEdit") = True Then
            If Me.txtTEDescription.Text <> String.Empty Then
                If Me.txtTEDescription.Text.Length > 100 Then
                    Me.txtTEDescription.Text = Me.txtTEDescription.Text.Substring(0, 100)
                End If
            End If
            objTimeEntry.Description = Me.txtTEDescription.Text
        End If

        ' The helper objects share the session connection with the time entry object itself.
        objTimeEntry.GeneralTimeEntry = New GALNOREX_TimeEntry.GeneralTimeEntry(Session("cnGlobal"))
        objTimeEntry.GetCorrectRates = New GALNOREX_TimeEntry.RatesForTimeEntry(Session("cnGlobal"))
        objTimeEntry.IsOverTime = Me.chkOT.Checked
        objTimeEntry.ExtraWork = CInt(Me.chkXtra.Checked)

        ' CInt of a Boolean gives -1 for checked and 0 otherwise. When setSecurity has disabled
        ' the checkbox, the ActivityBillable value from the activity row loaded above is used
        ' instead.
        If Me.chkBillable.Enabled = False Then
            'Yes just inherit the activity attribute
            If Not (objTimeEntry.ActivityTable Is Nothing) Then objTimeEntry.Billable = CInt(objTimeEntry.ActivityTable.Rows(0).Item("ActivityBillable"))
        Else
            'OK let the user decided what to do with this TE
            objTimeEntry.Billable = CInt(Me.chkBillable.Checked)
        End If
        If Me.txtTETax1.Text <> "" Then
            objTimeEntry.Tax1 = Me.txtTETax1.Text
        End If
        If Me.txtTETax2.Text <> "" Then
            objTimeEntry.Tax2 = Me.txtTETax2.Text
        End If
        If Me.txtTETax3.Text <> "" Then
            objTimeEntry.Tax3 = Me.txtTETax3.Text
        End If
        ' Without a session value the time increment defaults to "15".
        objTimeEntry.SSTimeIncr = IIf(Session("SSTimeIncr") Is Nothing, "15", Session("SSTimeIncr"))

        ' When the time dropdowns are visible, start and stop are combined with today's date
        ' rather than with the entry date. When they are hidden, both times are set to midnight.
        If Me.ddStartTime.Visible = True Then
            objTimeEntry.StartTime = (Now.ToShortDateString() & " " & Me.ddStartTime.SelectedItem.Text).ToString
            objTimeEntry.StopTime = (Now.ToShortDateString() & " " & Me.ddStopTime.SelectedItem.Text).ToString
        Else
            objTimeEntry.StartTime = #12:00:00 AM#
            objTimeEntry.StopTime = #12:00:00 AM#
        End If

        If Me.txtTEBillRate.Text <> "" Then
            objTimeEntry.BillRate = Me.txtTEBillRate.Text
        End If
        If Me.txtTECostRate.Text <> "" Then
            objTimeEntry.CostRate = Me.txtTECostRate.Text
        End If

        ' Each hours field falls back to the other one when its own text is empty.
        If Me.txtaHours.Text <> "" Then
            objTimeEntry.aHours = Me.txtaHours.Text
        Else
            objTimeEntry.aHours = Me.txtTEHours.Text
        End If
        If Me.txtTEHours.Text <> "" Then
            objTimeEntry.TEHours = Me.txtTEHours.Text
        Else
            objTimeEntry.TEHours = Me.txtaHours.Text
        End If

        ' The flags are stored as -1 or 0, matching VB's integer value of True and False.
        If Me.chkFlag1.Checked = True Then
            objTimeEntry.Flag1 = -1
        Else
            objTimeEntry.Flag1 = 0
        End If

        If Me.chkFlag2.Checked = True Then
            objTimeEntry.Flag2 = -1
        Else
            objTimeEntry.Flag2 = 0
        End If

        If Me.chkFlag3.Checked = True Then
            objTimeEntry.Flag3 = -1
        Else
            objTimeEntry.Flag3 = 0
        End If

        ' A missing session value also compares equal to "", so it too gets the default "0.25".
        ' The value goes through gf_ConvertUSNumToGlobalDecimal before CDec and CDbl.
        If Session("MinTimeIncrement") = "" Then
            Session("MinTimeIncrement") = "0.25"
        End If

        objTimeEntry.MinimumTimeIncrement = CDbl(CDec(gf_ConvertUSNumToGlobalDecimal(Session("MinTimeIncrement"))))

        ' ApprovedBy is always set to the upper-cased current user, whether or not the Approved
        ' box is checked.
        objTimeEntry.IsApproved = CInt(Me.chkApproved.Checked)
        objTimeEntry.ApprovedBy = UCase(Session("gs_UserID"))

        ' strDate is wrapped in # delimiters before CDate parses it.
        objTimeEntry.TEDate = CDate("#" & strDate & "#")
        objTimeEntry.Memo = Me.txtTEMemo.Text

        ' A checked Submit box marks the entry Submited, and anything else leaves it Unsubmited.
        objTimeEntry.ApprovalStatus = IIf(Me.chkSubmit.Checked = True, ApprovalStatusTimeEntry.Submited, ApprovalStatusTimeEntry.Unsubmited)

        'TimeEntry object
        If Session("HasCustomField1") = "True" Then
            objTimeEntry.TEOther1 = txtTEOther1.Text
        End If

        ' The insert's return message is alerted whether the insert succeeded or failed, and the
        ' insert's result is what the function returns.
        Dim Ans As Boolean = objTimeEntry.InsertTimeEntry
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript>alert('" & objTimeEntry.ReturnMessage & "') </script>")


        Return Ans

    End Function
#End Region
End Class
