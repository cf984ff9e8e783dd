Imports System.Data.OleDb

Partial Public Class Budget
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Inserts one new service or expense line, chosen by Session BudgetMode ("New Activity" or
    ''' "New Expense"). It then refills both grids, recomputes the total, clears the mode and
    ''' reopens the add form. Validation messages are shown as a client alert and exit before any
    ''' refresh.
    ''' </summary>
    Private Sub fp_SaveActivityExpense()
        Dim sMsg As String
        Dim GUID As System.Guid
        Dim sGUID As String
        Dim sModifyDate As String

        ' Either an employee ID or an employee group is required; if both are blank, nothing is
        ' saved.
        If txtEmp.Text = "" And ddEmpGroupId.SelectedValue = "" Then
            sMsg = "You must enter a value for either " & Session("gs_Employee_CusLabels_0") & "ID or " & Session("gs_Employee_CusLabels_0") & " GroupID"
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sMsg & "');</" & "script>")
            Exit Sub
        End If

        ' With no budget chosen, nothing is inserted, but the code still falls through to the grid
        ' refresh below after the alert.
        If ddBudgetId.SelectedValue <> "" Then
            ' The timestamp is the current time converted to UTC and written as US date text. It
            ' is then wrapped in quotes for the SQL provider and in # for the other provider,
            ' because it goes into the SQL text as a literal.
            sModifyDate = mdlGProc.MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now()), True)
            If Session("gs_DataProvider").toUpper = "SQL" Then
                sModifyDate = "'" & sModifyDate & "'"
            Else
                sModifyDate = "#" & sModifyDate & "#"
            End If

            ' A mode other than the two new-line modes inserts nothing, but the refresh below
            ' still runs.
            If Session("BudgetMode") = "New Activity" Then
                If txtact.Text.Trim = "" And ddAGID.SelectedValue = "" Then
                    sMsg = "You must enter a value for either " & Session("Activity_CustomLabel") & "ID or " & Session("Activity_CustomLabel") & " GroupID"
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sMsg & "');</" & "script>")
                    Exit Sub
                End If

                'It IS a New Activity
                GUID = System.Guid.NewGuid()
                ' A new GUID becomes the key and is stored wrapped in braces, which is the form
                ' that fp_ReadLine looks up.
                sGUID = GUID.ToString

                Try
                    ' PercentComplete is added to the insert only when txtDone has text; otherwise
                    ' that column is left out.
                    If txtDone.Text.Trim = "" Then
                        sSql = "INSERT INTO BudgetActivity(BAID,BudgetID,EmployeeID,EGID,ActivityID,AGID,BADescription,BAHours,BARate,LastUpdated) VALUES('{" & _
                            sGUID & "}',?,?,?,?,?,?," & _
                            gf_ConvertNumToUSDecimal(txtHrs.Text) & "," & gf_ConvertNumToUSDecimal(txtRate.Text) & "," & sModifyDate & ")"
                    Else
                        sSql = "INSERT INTO BudgetActivity(BAID,BudgetID,EmployeeID,EGID,ActivityID,AGID,BADescription,BAHours,BARate,LastUpdated,PercentComplete) VALUES('{" & _
                            sGUID & "}',?,?,?,?,?,?," & _
                            gf_ConvertNumToUSDecimal(txtHrs.Text) & "," & gf_ConvertNumToUSDecimal(txtRate.Text) & "," & sModifyDate & "," & _
                            gf_ConvertNumToUSDecimal(txtDone.Text) & ")"
                    End If

                    ' OleDb parameters are matched by position, not by name. The six values must
                    ' be added in the same order as the six ? markers: BudgetID, employee,
                    ' employee group, activity, activity group, description.
                    cmd = New OleDb.OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("BudgetID", ddBudgetId.SelectedValue)
                    cmd.Parameters.AddWithValue("EmployeeID", txtEmp.Text.Trim)
                    cmd.Parameters.AddWithValue("EGID", ddEmpGroupId.SelectedValue)
                    cmd.Parameters.AddWithValue("ActivityID", txtact.Text.Trim)
                    cmd.Parameters.AddWithValue("AGID", ddAGID.SelectedValue)
                    cmd.Parameters.AddWithValue("BADescription", txtDesc.Text)
                    cmd.ExecuteNonQuery()

                    lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
                    'update the event log
                    Try
                        Call WriteToEventLogFile(Session("gs_UserID").ToString, "Budget", "New", ddBudgetId.SelectedValue.Trim & " " & txtact.Text.Trim & " " & ddAGID.SelectedValue.Trim)
                    Catch exErr As Exception
                    End Try

                Catch exErr As Exception
                    ' Any failure in building or running the insert shows the alert and exits. The
                    ' grids are not refreshed and BudgetMode keeps "New Activity", so the entered
                    ' values stay on the form.
                    sMsg = "Unable to save the " & Session("Activity_CustomLabel") & "."
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sMsg & "');</" & "script>")
                    Exit Sub
                Finally
                    ' Finally also runs on the Exit Sub above, so the command is disposed either
                    ' way.
                    If Not cmd Is Nothing Then
                        cmd.Dispose()
                        cmd = Nothing
                    End If
                End Try

            ElseIf Session("BudgetMode") = "New Expense" Then
                If txtExp.Text.Trim = "" And ddXGID.SelectedValue = "" Then
                    sMsg = "You must enter a value for either " & Session("EC_CustomLabel") & "ID or " & Session("EC_CustomLabel") & " GroupID"
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sMsg & "');</" & "script>")
                    Exit Sub
                End If

                'It IS a New Expense
                GUID = System.Guid.NewGuid()
                sGUID = GUID.ToString

                Try
                    ' Blank numeric boxes are set to 0 so that each converted value forms a number
                    ' in the SQL text; the 0 also stays visible in the boxes.
                    If txtUnit.Text = "" Then txtUnit.Text = 0
                    If txtCost.Text = "" Then txtCost.Text = 0
                    If txtMU.Text = "" Then txtMU.Text = 0
                    If txtTax1.Text = "" Then txtTax1.Text = 0
                    If txtTax2.Text = "" Then txtTax2.Text = 0
                    If txtTax3.Text = "" Then txtTax3.Text = 0

                    If txtDone.Text.Trim = "" Then
                        sSql = "INSERT INTO BudgetExpense(BEID,BudgetID,EmployeeID,EGID,ExpID,XGID,BEDescription,BEUnits,BEAmt,BEMarkup,BETax1_Rate,BETax2_Rate,BETax3_Rate,LastUpdated) VALUES('{" & _
                            sGUID & "}',?,?,?,?,?,?," & _
                            gf_ConvertNumToUSDecimal(txtUnit.Text) & "," & gf_ConvertNumToUSDecimal(txtCost.Text) & "," & _
                            gf_ConvertNumToUSDecimal(txtMU.Text) & "," & gf_ConvertNumToUSDecimal(txtTax1.Text) & "," & _
                            gf_ConvertNumToUSDecimal(txtTax2.Text) & "," & gf_ConvertNumToUSDecimal(txtTax3.Text) & "," & sModifyDate & ")"

                    Else
                        sSql = "INSERT INTO BudgetExpense(BEID,BudgetID,EmployeeID,EGID,ExpID,XGID,BEDescription,BEUnits,BEAmt,BEMarkup,BETax1_Rate,BETax2_Rate,BETax3_Rate,LastUpdated,PercentComplete) VALUES('{" & _
                            sGUID & "}',?,?,?,?,?,?," & _
                            gf_ConvertNumToUSDecimal(txtUnit.Text) & "," & gf_ConvertNumToUSDecimal(txtCost.Text) & "," & _
                            gf_ConvertNumToUSDecimal(txtMU.Text) & "," & gf_ConvertNumToUSDecimal(txtTax1.Text) & "," & _
                            gf_ConvertNumToUSDecimal(txtTax2.Text) & "," & gf_ConvertNumToUSDecimal(txtTax3.Text) & "," & sModifyDate & "," & _
                            gf_ConvertNumToUSDecimal(txtDone.Text) & ")"

                    End If
                    cmd = New OleDb.OleDbCommand(sSql, Session("cnGlobal"))
                    ' Same positional order as the ? markers: BudgetID, employee, employee group,
                    ' expense, expense group, description.
                    cmd.Parameters.AddWithValue("BudgetID", ddBudgetId.SelectedValue)
                    cmd.Parameters.AddWithValue("EmployeeID", txtEmp.Text.Trim)
                    cmd.Parameters.AddWithValue("EGID", ddEmpGroupId.SelectedValue)
                    cmd.Parameters.AddWithValue("ExpID", txtExp.Text.Trim)
                    cmd.Parameters.AddWithValue("XGID", ddXGID.SelectedValue)
                    cmd.Parameters.AddWithValue("BEDescription", txtDesc.Text)
                    cmd.ExecuteNonQuery()
                    'update the event log
                    Try
                        Call WriteToEventLogFile(Session("gs_UserID").ToString, "Budget", "New", ddBudgetId.SelectedValue.Trim & " " & txtExp.Text.Trim & " " & ddXGID.SelectedValue.Trim)
                    Catch exErr As Exception
                    End Try

                    lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
                Catch exErr As Exception
                    sMsg = "Unable to save the " & Session("EC_CustomLabel") & "."
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sMsg & "');</" & "script>")
                    Exit Sub
                Finally
                    If Not cmd Is Nothing Then
                        cmd.Dispose()
                        cmd = Nothing
                    End If
                End Try
            End If
        Else
            ' This message uses the activity label even when an expense was being added.
            sMsg = "You can not add " & Session("Activity_CustomLabel") & " without " & Session("Budget_CustomLabel") & "ID"
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sMsg & "');</" & "script>")
        End If

        ' Both grids go back to page 0 with no selection; with the default newest-first order, the
        ' new line appears on the first page.
        gridService.CurrentPageIndex = 0
        gridService.SelectedIndex = -1

        Call fp_FillServiceGrid()

        GridExpense.CurrentPageIndex = 0
        GridExpense.SelectedIndex = -1

        fp_FillExpenseGrid()

        ' Same total as in fp_SelectBudgetDetails: labour plus the converted misc amount plus
        ' expenses, for example 1300 + 50 + 117.7 = 1467.7.
        Dim TT As Double = totalLab + Val(mdlGProc.gf_ConvertNumToUSDecimal(txtMiscAmt.Text)) + totalExp
        txtTotal.Text = Format(TT, "currency")

        cmdSave.Enabled = False
        lnkSave.Enabled = False
        lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
        imgaddAct.Enabled = Session("AllowUpdate_Budget")
        lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
        imgaddExp.Enabled = Session("AllowUpdate_Budget")
        ' The mode is cleared here, so another save needs a new mode set first.
        Session("BudgetMode") = ""

        ' fp_SelectBudgetDetails disables btnService when the service view is shown, so a disabled
        ' btnService reopens the add form for an activity; otherwise it reopens it for an expense.
        If btnService.Enabled = False Then
            Call fp_AddActivity()
        Else
            Call fp_AddExpense()
        End If

        HideShowCombos()
    End Sub

    ''' <summary>
    ''' Fills in the description, hours and rate for the entered activity code, and each later step
    ''' overwrites the earlier ones. The order is: the employee's bill rate; then the activity's
    ''' minimum hours and bill rate when chkGetRatesFromActivity is checked; then a matching fee
    ''' schedule line; and, when a schedule is chosen but no line matches, the employee's rate
    ''' again.
    ''' </summary>
    Private Sub fp_ActivityCode()
        Dim rate As Double
        Dim bActivityFound As Boolean = False

        Try
            If txtact.Text.Trim <> "" Then
                ' Entering an activity code clears the activity group, and an entered employee
                ' clears the employee group.
                ddAGID.SelectedValue = ""
                If txtEmp.Text <> "" Then
                    ddEmpGroupId.SelectedValue = ""
                    Try
                        sSql = "Select * from Employee where EmployeeID = ?"
                        cmd = New OleDb.OleDbCommand(sSql, Session("cnGlobal"))
                        cmd.Parameters.AddWithValue("EmployeeID", txtEmp.Text.Trim)
                        dreader = cmd.ExecuteReader()
                        While dreader.Read
                            txtRate.Text = dreader("EmpBillRate") & ""
                        End While
                        ' Hours are reset to 0 after the employee's rate is read.
                        txtHrs.Text = 0
                        cmd.Dispose()
                        cmd = Nothing
                        dreader.Close()
                        dreader = Nothing
                    Catch Exerr As Exception
                    Finally
                        If Not cmd Is Nothing Then
                            cmd.Dispose()
                            cmd = Nothing
                        End If
                        If Not dreader Is Nothing Then
                            dreader.Close()
                            dreader = Nothing
                        End If
                    End Try
                End If
                sSql = "Select * from Activity where ActivityID = ?"
                cmd = New OleDb.OleDbCommand(sSql, Session("cnGlobal"))
                cmd.Parameters.AddWithValue("ActivityID", txtact.Text.Trim)
                dreader = cmd.ExecuteReader()
                While dreader.Read
                    txtDesc.Text = dreader("ActivityDescription") & ""
                    If chkGetRatesFromActivity.Checked = True Then
                        txtHrs.Text = dreader("AC_MinHours") & ""
                        ' rate is set only from a non-blank AC_BillRate, so otherwise it stays 0.
                        If dreader("AC_BillRate") & "" <> "" Then rate = dreader("AC_BillRate") & ""
                    End If
                End While

                cmd.Dispose()
                cmd = Nothing
                dreader.Close()
                dreader = Nothing
                ' Only a nonzero activity rate replaces the rate already in txtRate. For example,
                ' an employee rate of 90 and an activity rate of 120 give 120, while an activity
                ' rate of 0 keeps 90.
                If IsDBNull(rate) = False Then
                    If Not rate = 0 Then txtRate.Text = rate
                End If
                If ddSFS.SelectedValue <> "" Then
                    ' The fee schedule's lines are read in full and then scanned in code.
                    sSql = "Select ActivityID,FSBillRate,EmployeeID,EGID,AGID,FSMinHours from FeeScheduleDetail where FSID = '" & Replace(ddSFS.SelectedValue, "'", "''") & "'"
                    dt = gf_GetDataTable(Session("cnGlobal"), sSql, 1, 10, Session("MaximumRecords"), True)
                    Dim iMaxVal As Integer = dt.Rows.Count
                    If iMaxVal > 0 Then
                        Dim inx As Short = 0
                        While inx < iMaxVal
                            Dim ActivityID As String = dt.Rows(inx).Item(0).ToString.Trim
                            Dim BillRate As String = dt.Rows(inx).Item(1).ToString
                            Dim EmployeeID As String = dt.Rows(inx).Item(2).ToString.Trim
                            Dim EGID As String = dt.Rows(inx).Item(3).ToString.Trim
                            Dim AGID As String = dt.Rows(inx).Item(4).ToString.Trim
                            Dim FSMinHours As String = dt.Rows(inx).Item(5).ToString
                            inx = (inx + 1)
                            ' A line matches when its employee equals the entered employee, or its
                            ' group equals the selected group, and its activity equals the entered
                            ' code. Because the group was cleared when an employee was entered,
                            ' group matches apply only when no employee is given. If several lines
                            ' match, the last one read wins, and a blank FSMinHours gives 0 hours.
                            If ((EmployeeID = txtEmp.Text.Trim And EmployeeID <> "" And ActivityID = txtact.Text.Trim) Or (EGID = ddEmpGroupId.SelectedValue And EGID <> "" And ActivityID = txtact.Text.Trim)) Then
                                bActivityFound = True
                                If FSMinHours = "" Then
                                    txtHrs.Text = 0
                                Else
                                    txtHrs.Text = FSMinHours
                                End If
                                txtRate.Text = BillRate
                            End If
                        End While
                    End If
                    ' When a schedule is chosen but no line matches, the rate goes back to the
                    ' employee's bill rate and the hours to 0, replacing any rate taken from the
                    ' activity.
                    If Not bActivityFound Then
                        sSql = "Select * from Employee where EmployeeID = ?"
                        cmd = New OleDb.OleDbCommand(sSql, Session("cnGlobal"))
                        cmd.Parameters.AddWithValue("EmployeeID", txtEmp.Text.Trim)
                        dreader = cmd.ExecuteReader()
                        While dreader.Read
                            txtRate.Text = dreader("EmpBillRate") & ""
                        End While
                        txtHrs.Text = 0
                    End If
                End If
            End If
        Catch EXERR As Exception
        Finally
            ' Closes any reader or command left open, including the one opened in the no-match
            ' branch above.
            If Not dreader Is Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
    End Sub
End Class
