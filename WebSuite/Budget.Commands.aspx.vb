' Handles the budget page's commands: deleting a budget or one of its activity or expense lines,
' opening the estimate conversion window, printing, sorting the two detail grids, and filling an
' expense line's cost, markup and taxes from its expense code and the chosen fee schedule.
' Session("BudgetMode") carries which row is being edited or added across postbacks. The delete,
' cancel and add handlers read it and then reset the form on whichever grid is visible. The
' page-level cmd, dreader, sSql and dt fields are reused by each database step here, so methods
' release them in Finally. Most image buttons have a link twin that runs the same routine.
Imports System.Data.OleDb
Partial Public Class Budget
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills the expense entry fields in two passes. First it copies the defaults from the Expense
    ''' row. Then, if a fee schedule is chosen, it lets a matching schedule row override cost,
    ''' markup and the three tax rates. A blank expense code does nothing.
    ''' </summary>
    Private Sub fp_ExpenseCode()
        If txtExp.Text.Trim <> "" Then
            ' Typing an expense code clears the expense group choice, so the code rather than a
            ' group drives the line.
            ddXGID.SelectedValue = ""
            Try
                sSql = "Select * from Expense where ExpID = ?"
                ' The session connection is passed late-bound as the command's connection, and the
                ' code is sent as a positional parameter.
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                cmd.Parameters.AddWithValue("@ExpID", txtExp.Text.Trim)
                dreader = cmd.ExecuteReader
                While dreader.Read
                    ' Appending "" turns a DBNull column into an empty string instead of throwing.
                    ' If no row matches, the fields keep their previous values.
                    txtDesc.Text = dreader.Item("ExpDescription") & ""
                    txtCost.Text = dreader.Item("ExpCost") & ""
                    txtMU.Text = dreader.Item("ExpMarkup") & ""
                    txtTax1.Text = dreader.Item("Tax1_Rate") & ""
                    txtTax2.Text = dreader.Item("Tax2_Rate") & ""
                    txtTax3.Text = dreader.Item("Tax3_Rate") & ""
                End While
                dreader.Close()
                ' Clearing the field here keeps the Finally block from closing the reader a second
                ' time.
                dreader = Nothing
                If ddEFS.SelectedValue <> "" Then
                    ' Single quotes in the selected schedule ID are doubled so the value stays
                    ' inside one SQL string literal.
                    sSql = "Select ExpID,ExpCost,Amount,EmployeeID,FSExpMarkup,EGID,XGID,Tax1_Rate,Tax2_Rate,Tax3_Rate from FeeScheduleDetailExp where FSExpID = '" & ddEFS.SelectedValue.Replace("'", "''") & "'"
                    dt = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSql, 1, 10, Session("MaximumRecords"), True)
                    Dim mRecordCount As Integer
                    mRecordCount = dt.Rows.Count
                    If mRecordCount > 0 Then
                        Dim RecordCount As Short = 0
                        While RecordCount < mRecordCount
                            ' The column positions 0 to 9 follow the order of the SELECT list
                            ' above, so reordering that list means changing these indexes.
                            Dim sExpenseCode As String = dt.Rows(RecordCount)(0).ToString.Trim
                            Dim sExpenseCost As String = dt.Rows(RecordCount)(1).ToString
                            Dim sExpenseAmount As String = dt.Rows(RecordCount)(2).ToString
                            Dim sEmployeeID As String = dt.Rows(RecordCount)(3).ToString.Trim
                            Dim mFSExpMarkup As String = dt.Rows(RecordCount)(4).ToString
                            Dim mEGID As String = dt.Rows(RecordCount)(5).ToString.Trim
                            Dim mXGID As String = dt.Rows(RecordCount)(6).ToString.Trim
                            Dim mTax1Rate As String = dt.Rows(RecordCount)(7).ToString
                            Dim mTax2Rate As String = dt.Rows(RecordCount)(8).ToString
                            Dim mTax3Rate As String = dt.Rows(RecordCount)(9).ToString
                            RecordCount = RecordCount + 1
                            ' A schedule row applies when its expense code equals the typed code
                            ' and either its employee equals the typed employee or its employee
                            ' group equals the selected group. A blank employee or group on the
                            ' row never matches. Rows are walked in order and each match
                            ' overwrites the fields, so the last matching row wins.
                            If (sEmployeeID = txtEmp.Text.Trim And sEmployeeID <> "" And sExpenseCode = txtExp.Text.Trim) Or (mEGID = ddEmpGroupId.SelectedValue And mEGID <> "" And sExpenseCode = txtExp.Text.Trim) Then
                                txtCost.Text = sExpenseCost
                                txtMU.Text = mFSExpMarkup
                                txtTax1.Text = mTax1Rate
                                txtTax2.Text = mTax2Rate
                                txtTax3.Text = mTax3Rate
                            End If
                        End While
                    End If
                End If
                ' Choosing a code resets the quantity to 1 and clears the done field for a fresh
                ' line.
                txtUnit.Text = 1
                txtDone.Text = ""
                ' A blank cost becomes 0 so the multiplication below always gets a number.
                If txtCost.Text = "" Then
                    txtCost.Text = 0
                End If
                Dim mMU As Double
                Dim mTax1 As Double
                Dim mTax2 As Double
                Dim mTax3 As Double
                Dim mExtension As Double
                If txtMU.Text <> "" Then
                    ' The string is converted to a number implicitly and divided by 100, so a
                    ' markup of "15" gives 0.15. Non-numeric text throws and lands in the Catch.
                    mMU = txtMU.Text / 100
                Else
                    mMU = 0
                End If
                If txtTax1.Text <> "" Then
                    mTax1 = txtTax1.Text / 100
                Else
                    mTax1 = 0
                End If
                If txtTax2.Text <> "" Then
                    mTax2 = txtTax2.Text / 100
                Else
                    mTax2 = 0
                End If
                If txtTax3.Text <> "" Then
                    mTax3 = txtTax3.Text / 100
                Else
                    mTax3 = 0
                End If
                ' Extension = units × cost × (1 + markup) × (1 + sum of the three tax rates). For
                ' example, 1 unit at cost 100 with 10% markup and taxes of 5, blank and blank
                ' gives 100 × 1.10 × 1.05 = 115.5. The taxes add together; they do not compound.
                mExtension = Convert.ToDouble(txtUnit.Text) * Convert.ToDouble(txtCost.Text) * (1 + mMU) * (1 + mTax1 + mTax2 + mTax3)
            Catch ex As Exception
                ' Any lookup or conversion error ends the method quietly, and whatever fields were
                ' already filled stay as they are.
                Exit Sub
            Finally
                ' cmd and dreader are shared fields, so they are disposed and set to Nothing
                ' whether the method succeeds or fails.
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
    End Sub

    ''' <summary>
    ''' After the delete the mode is cleared and the entry form reopens in add mode on the grid that
    ''' is showing.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteActivityExpense()
        Session("BudgetMode") = ""
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteActivityExpense()
        Session("BudgetMode") = ""
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    ''' <summary>
    ''' Uses Session("BudgetMode") to choose which table to delete from. The row ID comes from the
    ''' first cell of the selected grid row and is wrapped in braces to form a GUID literal, for
    ''' example "{…}". Any other mode only shows the select-a-row alert.
    ''' </summary>
    Private Sub fp_DeleteActivityExpense()
        Dim mStrID As String
        Try
            If Session("BudgetMode") = "Edit Expense" Then
                ' With no selected row SelectedItem is Nothing, and the outer Catch ends the
                ' delete with an alert.
                If GridExpense.SelectedItem.Cells(0).Text <> "" Then
                    mStrID = GridExpense.SelectedItem.Cells(0).Text
                    sSql = "Delete from BudgetExpense where BEID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("@BEID", "{" & mStrID.ToString & "}")
                    cmd.ExecuteNonQuery()
                    ' The event log write has its own empty Catch, so a logging failure never
                    ' turns a completed delete into the failure alert.
                    Try
                        Dim mUsernme As String = Session("gs_UserID").ToString
                        Dim mModule As String = "Budget"
                        Dim mEvent As String = "Delete"
                        Dim mEventDesc As String = ddBudgetId.SelectedValue.Trim & " " & txtExp.Text.Trim & " " & ddXGID.SelectedValue.Trim
                        mdlGProc.WriteToEventLogFile(mUsernme, mModule, mEvent, mEventDesc)
                    Catch ex As Exception
                    End Try
                    ' The grid goes back to page 0 with no selection before the refill, so the
                    ' grid doesn't point at the removed row or at a page that may no longer exist.
                    GridExpense.CurrentPageIndex = 0
                    GridExpense.SelectedIndex = -1
                    fp_FillExpenseGrid()
                    HideShowCombos()
                End If
            ElseIf Session("BudgetMode") = "Edit Activity" Then
                ' With no selected row, SelectedItem is Nothing and the outer Catch shows the
                ' failure alert, the same as on the expense side.
                If gridService.SelectedItem.Cells(0).Text <> "" Then
                    mStrID = gridService.SelectedItem.Cells(0).Text
                    sSql = "Delete from BudgetActivity where BAID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("@BAID", "{" & mStrID.ToString & "}")
                    cmd.ExecuteNonQuery()
                    Try
                        Dim mUsernme As String = Session("gs_UserID").ToString
                        Dim mModule As String = "Budget"
                        Dim mEvent As String = "Delete"
                        Dim mEventDesc As String = ddBudgetId.SelectedValue.Trim & " " & txtact.Text.Trim & " " & ddAGID.SelectedValue.Trim
                        mdlGProc.WriteToEventLogFile(mUsernme, mModule, mEvent, mEventDesc)
                    Catch ex As Exception
                    End Try
                    gridService.CurrentPageIndex = 0
                    gridService.SelectedIndex = -1
                    fp_FillServiceGrid()
                    HideShowCombos()
                End If
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", "<script language=Javascript> alert('Please Select a Row to Delete.'); </script>")
            End If
        Catch ex As Exception
            ' RegisterClientScriptBlock ignores a second block with the same type and key in one
            ' request. Every handler here uses the key "Alert Message", so only the first one
            ' registered is sent.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", "<script language=Javascript> alert('The selected row could not be deleted.'); </script>")
            Exit Sub
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
            mStrID = Nothing
        End Try
    End Sub


    Private Sub cmdDeleteBudget_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDeleteBudget.Click
        fp_DeleteBudget()
    End Sub

    Private Sub lnkDeleteBudget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDeleteBudget.Click
        fp_DeleteBudget()
    End Sub

    ''' <summary>
    ''' Deletes the selected budget header, then its activity lines, then its expense lines,
    ''' refreshing the combos and each grid after the matching step. Each statement commits on its
    ''' own, so a failure partway keeps the earlier deletes, which is what the "not fully deleted"
    ''' alert reports.
    ''' </summary>
    Private Sub fp_DeleteBudget()
        ' The ID is read before anything else because fp_FillCombos, called after the first
        ' delete, can change the selection.
        Dim mStrBudgetID As String = ddBudgetId.SelectedValue
        Try
            sSql = "Delete from budget where BudgetID=?"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", mStrBudgetID)
            cmd.ExecuteNonQuery()
            fp_FillCombos()
            Try
                ' The trailing space keeps the log description in the same "id detail" shape used
                ' for line deletes.
                mdlGProc.WriteToEventLogFile(Session("gs_UserID").ToString, "Budget", "Delete", mStrBudgetID & " ")
            Catch ex As Exception
            End Try
            sSql = "Delete from BudgetActivity where BudgetID=?"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", mStrBudgetID)
            cmd.ExecuteNonQuery()
            gridService.CurrentPageIndex = 0
            gridService.SelectedIndex = -1
            fp_FillServiceGrid()
            sSql = "Delete from BudgetExpense where BudgetID=?"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", mStrBudgetID)
            cmd.ExecuteNonQuery()
            GridExpense.CurrentPageIndex = 0
            GridExpense.SelectedIndex = -1
            fp_FillExpenseGrid()
            ' Reloads the header fields for whatever budget is now selected after the combo
            ' refill.
            fp_SelectBudgetDetails()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", "<script language=Javascript> alert('The budget could not be fully deleted.'); </script>")
            Exit Sub
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Opens the budget-to-estimate conversion page in a small popup for the selected budget, or
    ''' alerts when none is selected.
    ''' </summary>
    Private Sub cmdEstimate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdEstimate.Click
        Dim strscript1 As String = ""
        If ddBudgetId.SelectedValue <> "" Then
            ' The ID is URL-encoded for the query string first and then JavaScript-encoded,
            ' because that URL sits inside a quoted JS string. Reversing the order would leave
            ' quotes unescaped.
            strscript1 = "<script language=Javascript>" & _
                                                              "var Nwnd= window.open('../Budget/ConvertBudgettoEstimate.aspx?Budgetid=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(ddBudgetId.SelectedValue)) & "','CreateNewEstimateFromBudget','status=0,top=300,left=250,toolbar=0,height=170,scrollbars=0,resizable=0, width=358')" & _
                                                                   ";Nwnd.focus(); " & _
                                                        "</script>"
        Else
            strscript1 = "<script language=Javascript>" & _
                                                           "alert('No budget to convert'); " & _
                                                        "</script>"
        End If
        Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", strscript1)
    End Sub

    ''' <summary>
    ''' Link twin of cmdEstimate_Click that builds the same popup script.
    ''' </summary>
    Private Sub lnkCreateEst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCreateEst.Click
        Dim strscript1 As String = ""
        If ddBudgetId.SelectedValue <> "" Then
            strscript1 = "<script language=Javascript>" & _
                         " var Nwnd=window.open('../Budget/ConvertBudgettoEstimate.aspx?Budgetid=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(ddBudgetId.SelectedValue)) & "','CreateNewEstimateFromBudget','status=0,top=300,left=250,toolbar=0,height=170,scrollbars=0,resizable=0, width=358')" & _
                         ";Nwnd.focus();" & _
                         "</script>"
        Else
            strscript1 = "<script language=Javascript>" & _
                                                          "alert('No budget to convert'); " & _
                                                       "</script>"
        End If
        Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", strscript1)
    End Sub


    ''' <summary>
    ''' Showing or hiding vendors changes the employee list, so the combo and details are reloaded.
    ''' An add-in-progress form is then reopened because the reload resets it.
    ''' </summary>
    Private Sub chkShowVendors_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowVendors.CheckedChanged
        fp_FillEmpCombo()
        fp_FillEmpCombo()
        fp_SelectBudgetDetails()
        HideShowCombos()
        If Session("BudgetMode") = "New Activity" Then
            fp_AddActivity()
        ElseIf Session("BudgetMode") = "New Expense" Then
            fp_AddExpense()
        End If
    End Sub


    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        ' Both print controls open the "Budget Details" report through gp_OpenReport.
        gp_OpenReport("Budget Details", Session, Page, True, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Budget Details", Session, Page, True, False)
    End Sub

    ''' <summary>
    ''' Clicking the same column header again flips its direction. Clicking a new column starts at
    ''' ASC. For example, Amount gives "Amount ASC", then "Amount DESC", then "Amount ASC" again.
    ''' The grid query is rebuilt from the base SQL saved in the session plus the new ORDER BY.
    ''' </summary>
    Private Sub GridExpense_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles GridExpense.SortCommand
        Try
            Dim LsSortExpression As String
            If Session("BudgGridExp_LastSortField") = e.SortExpression.ToString Then
                If Session("BudgGridExp_LastSortOrder") = "ASC" Then
                    LsSortExpression = e.SortExpression.ToString & " DESC"
                    Session("BudgGridExp_LastSortOrder") = "DESC"
                Else
                    LsSortExpression = e.SortExpression.ToString & " ASC"
                    Session("BudgGridExp_LastSortOrder") = "ASC"
                End If
            Else
                LsSortExpression = e.SortExpression.ToString & " ASC"
                Session("BudgGridExp_LastSortOrder") = "ASC"
            End If
            ' The ORDER BY is kept in the session so later grid refills can reuse the same sort.
            Session("fs_BudgExpOrderBy") = " ORDER BY " & LsSortExpression
            sSql = Session("ls_BudgExpSql") & Session("fs_BudgExpOrderBy") & ";"
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSql, 0, 10, Session("MaximumRecords"), True)
            BindGrid(GridExpense, dt)
            ' The amount column is recomputed after binding because binding replaces the grid's
            ' cells.
            fp_FillAmtGridColumn("Expenses")
            Session("BudgGridExp_LastSortField") = e.SortExpression.ToString
            GridExpense.SelectedIndex = -1
            ' The sort is saved as a per-user setting keyed by the upper-cased user ID, so it is
            ' shared between the user's sessions. Any error in this handler is swallowed and the
            ' grid keeps its last binding.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "BUDGEXP_GRID_SORTFLD", LsSortExpression, True, Session("gs_UserID").ToUpper)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same toggle and save logic as the expense grid, using its own session keys and setting name
    ''' so the two grids sort independently.
    ''' </summary>
    Private Sub gridService_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridService.SortCommand
        Try
            Dim LsSortExpression As String
            If Session("BudgGridServ_LastSortField") = e.SortExpression.ToString Then
                If Session("BudgGridServ_LastSortOrder") = "ASC" Then
                    LsSortExpression = e.SortExpression.ToString & " DESC"
                    Session("BudgGridServ_LastSortOrder") = "DESC"
                Else
                    LsSortExpression = e.SortExpression.ToString & " ASC"
                    Session("BudgGridServ_LastSortOrder") = "ASC"
                End If
            Else
                LsSortExpression = e.SortExpression.ToString & " ASC"
                Session("BudgGridServ_LastSortOrder") = "ASC"
            End If
            Session("fs_BudgServOrderBy") = " ORDER BY " & LsSortExpression
            sSql = Session("ls_BudgServSql") & Session("fs_BudgServOrderBy") & ";"
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSql, 0, 10, Session("MaximumRecords"), True)
            BindGrid(gridService, dt)
            fp_FillAmtGridColumn("Services")
            Session("BudgGridServ_LastSortField") = e.SortExpression.ToString
            gridService.SelectedIndex = -1
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "BUDGSERV_GRID_SORTFLD", LsSortExpression, True, Session("gs_UserID").ToUpper)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Cancels the current edit or add, then reopens an empty add form on the grid that is showing.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_CancelBud()
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_CancelBud()
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    ''' <summary>
    ''' Returns the toolbar to browse state: save and cancel are off, and new, estimate and add-line
    ''' follow the user's permission flags held in the session. Both grid selections are cleared.
    ''' </summary>
    Public Sub fp_CancelBud()
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = Session("AllowAddNew_Budget")
        lnkNew.Enabled = Session("AllowAddNew_Budget")
        cmdEstimate.Enabled = Session("AllowAddNew_Budget")
        lnkCreateEst.Enabled = Session("AllowAddNew_Budget")
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
        lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
        HideShowCombos()
        gridService.SelectedIndex = -1
        GridExpense.SelectedIndex = -1
        ' Re-enables the add control for the kind of line that was being added. BudgetMode is
        ' cleared only after this check because the check reads it.
        If Session("BudgetMode") = "New Expense" Then
            lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
            imgaddExp.Enabled = Session("AllowUpdate_Budget")
        ElseIf Session("BudgetMode") = "New Activity" Then
            lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
            imgaddAct.Enabled = Session("AllowUpdate_Budget")
        End If
        Session("BudgetMode") = ""
    End Sub


    ''' <summary>
    ''' Lets the user add activity and expense lines only when update permission is set.
    ''' </summary>
    Private Sub fp_EnableControls()
        lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
        lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
    End Sub


    ''' <summary>
    ''' Switches the page to the service grid and refills it. An add already in progress is reopened
    ''' on the new layout.
    ''' </summary>
    Private Sub pf_btnserviceClick()
        fp_EnableControls()
        GridExpense.Visible = False
        gridService.Visible = True
        fp_ShowHideControls()
        HideShowCombos()
        fp_FillServiceGrid()
        If Session("BudgetMode") = "New Activity" Then
            fp_AddActivity()
        ElseIf Session("BudgetMode") = "New Expense" Then
            fp_AddExpense()
        End If
    End Sub

    ''' <summary>
    ''' Opens an activity add form. The add-activity link is disabled while that form is open, and
    ''' the tab images are swapped to mark Services as selected.
    ''' </summary>
    Protected Sub btnService_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnService.Click
        fp_CancelBud()
        fp_EnableControls()
        ' Runs after fp_EnableControls so this link stays off even though that call just enabled
        ' it.
        lnkAddNewAct.Enabled = False
        fp_AddActivity()
        pnlService.BackImageUrl = "../images_Navigator/Images2007/TabSelected.gif"
        pnlExpense.BackImageUrl = "../images_Navigator/Images2007/Tabs.gif"
    End Sub

    Protected Sub btnExpense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExpense.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewExp.Enabled = False
        fp_AddExpense()
        pnlService.BackImageUrl = "../images_Navigator/Images2007/Tabs.gif"
        pnlExpense.BackImageUrl = "../images_Navigator/Images2007/TabSelected.gif"
    End Sub


    ''' <summary>
    ''' Same sequence as the Services tab without the tab change, so the link and image-button adds
    ''' behave alike.
    ''' </summary>
    Protected Sub lnkAddNewAct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAddNewAct.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewAct.Enabled = False
        fp_AddActivity()
    End Sub

    Protected Sub lnkAddNewExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAddNewExp.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewExp.Enabled = False
        fp_AddExpense()
    End Sub

    Protected Sub imgaddAct_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgaddAct.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewAct.Enabled = False
        fp_AddActivity()
    End Sub


    Protected Sub imgaddExp_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgaddExp.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewExp.Enabled = False
        fp_AddExpense()

    End Sub

    ''' <summary>
    ''' Choosing an employee clears the employee group so the employee alone drives rates. On the
    ''' service grid it loads the bill rate, resets hours to 0 and reapplies the activity code.
    ''' Otherwise it reruns the expense lookup so fee schedule rows for this employee can override.
    ''' </summary>
    Protected Sub txtEmp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmp.TextChanged
        If txtEmp.Text <> "" Then
            ddEmpGroupId.SelectedValue = ""
            Try
                If gridService.Visible = True Then
                    sSql = "Select * from Employee where EmployeeID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("@EmployeeID", txtEmp.Text.Trim)
                    dreader = cmd.ExecuteReader
                    Do While dreader.Read
                        ' If no employee row matches, the rate keeps its old value. A null rate
                        ' becomes an empty string.
                        txtRate.Text = dreader.Item("EmpBillRate") & ""
                    Loop
                    txtHrs.Text = 0
                    ' The shared command and reader are released before fp_ActivityCode runs its
                    ' own lookup with the same fields.
                    cmd.Dispose()
                    cmd = Nothing
                    dreader.Close()
                    dreader = Nothing
                    fp_ActivityCode()
                Else
                    fp_ExpenseCode()
                End If
            Catch ex As Exception
                ' Errors end the handler quietly. The Finally block still releases whatever
                ' command or reader is left.
                Exit Sub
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
    End Sub

    ''' <summary>
    ''' Editing the activity or expense code refills that line's fields through the lookup routines.
    ''' </summary>
    Protected Sub txtact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtact.TextChanged
        fp_ActivityCode()
    End Sub

    Protected Sub txtExp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExp.TextChanged
        fp_ExpenseCode()
    End Sub


End Class
