' Saves edits made on the Budget page. fp_UpdateBudget first writes the budget header row. If
' Session("BudgetMode") names an activity or expense edit, it then updates the selected
' BudgetActivity or BudgetExpense row, refills both grids, recomputes the total and returns the
' form to add-new mode. fp_AddActivity and fp_AddExpense switch the form between the activity grid
' and the expense grid. Session carries the state these methods share: the mode string, the OLE DB
' connection, the provider name, the update permission and the custom labels. Numeric text always
' passes through fp_ToUSDecimal before it becomes a parameter.
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Data.OleDb

Partial Public Class Budget
	Inherits System.Web.UI.Page
	Implements System.Web.SessionState.IRequiresSessionState


    ' ************************************************************************************************
    ' Save the budget header and, when an activity/expense is being edited, the selected
    ' activity/expense information
    ' ************************************************************************************************
    Private Sub fp_UpdateBudget()
        Dim sMsg As String
        ' This holds -1 when the budget is approved and 0 otherwise, which matches the VB True and
        ' False values. It is concatenated into the SQL text instead of being passed as a
        ' parameter, so only these two numbers reach the statement.
        Dim iLocked As Short

        Try

            ' Check to see if a budget ID is chosen
            If ddBudgetId.SelectedValue = "" Then
                sMsg = "No " & Session("Budget_CustomLabel") & " Selected"
                ' The session label makes the message use the site's own name for a budget.
                Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sMsg & "');</script>")
                Exit Sub
            End If

            If chkApprove.Checked = True Then
                iLocked = -1
            Else
                iLocked = 0
            End If

            If txtDone.Text.Trim = "" Then
            End If
            ' A blank misc amount becomes 0, so both the parameter conversion and the later total
            ' get a number that parses.
            If txtMiscAmt.Text.Trim = "" Then
                txtMiscAmt.Text = 0
            End If
            ' Both provider branches build the same statement. OLE DB binds "?" markers by
            ' position, so parameters must be added in the same order as the placeholders.
            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    sSql = "UPDATE Budget SET BudgetGroupDesc=?,EmployeeID =?,Status=?,FSID=?,FSExpID=?,IsLocked =" & iLocked & ",BudgetMiscAmt =? WHERE BudgetID =?"
                Case Else
                    sSql = "UPDATE Budget SET BudgetGroupDesc=?,EmployeeID =?,Status=?,FSID=?,FSExpID=?,IsLocked =" & iLocked & ",BudgetMiscAmt =? WHERE BudgetID =?"
            End Select

            ' The parameters are added in placeholder order: description, employee, status, FSID,
            ' FSExpID, misc amount and, last, the BudgetID for the WHERE clause.
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("?", txtBudgetDesc.Text)
            cmd.Parameters.AddWithValue("?", txtCreatedby.Text.Trim)
            cmd.Parameters.AddWithValue("?", ddStatus.SelectedValue)
            cmd.Parameters.AddWithValue("?", ddSFS.SelectedValue)
            cmd.Parameters.AddWithValue("?", ddEFS.SelectedValue)
            cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtMiscAmt.Text.Trim))
            cmd.Parameters.AddWithValue("?", ddBudgetId.SelectedValue)
            cmd.ExecuteNonQuery()

            ' A logging failure is swallowed, so a header update that already succeeded is not
            ' reported as failed.
            Try
                mdlGProc.WriteToEventLogFile(Session("gs_UserID").ToString(), "Budget", "Modify", ddBudgetId.SelectedValue.Trim & " ")
            Catch ex As Exception

            End Try

            Dim sError As String = ""

            ' The line-item update runs only in the two edit modes. In the "New" modes or an empty
            ' mode, only the header is saved.
            If Session("BudgetMode") = "Edit Activity" Or Session("BudgetMode") = "Edit Expense" Then
                ' Either an employee ID or an employee group is required. The header is already
                ' committed at this point, so returning here skips the grid refresh, the total and
                ' the mode reset.
                If txtEmp.Text = "" And ddEmpGroupId.SelectedValue = "" Then
                    sError = "You must enter a value for either " & Session("gs_Employee_CusLabels_0") & "ID or " & Session("gs_Employee_CusLabels_0") & " GroupID"
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sError & "');</script>")
                    Exit Sub
                End If
                If Session("BudgetMode") = "Edit Activity" Then
                    ' The selected row is read before validation. Any exception in this method
                    ' falls to the Catch at the end, which shows an alert and skips the grid refresh and total.
                    Dim selectedActiviyId As String = gridService.SelectedItem.Cells(0).Text
                    If txtact.Text.Trim = "" And ddAGID.SelectedValue = "" Then
                        sError = "You must enter a value for either " & Session("Activity_CustomLabel") & "ID or " & Session("Activity_CustomLabel") & " GroupID"
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sError & "');</script>")
                        Exit Sub
                    Else

                        ' PercentComplete is written only when txtDone has text, so an empty box
                        ' leaves the stored value unchanged. The statement then has 8 placeholders
                        ' instead of 9, and the parameters below follow the same count.
                        If txtDone.Text.Trim = "" Then
                            sSql = "UPDATE BudgetActivity SET EmployeeID=?,EGID =?,ActivityID=?,AGID=?,BADescription=?,BAHours=?,BARate=? WHERE BAID =?"
                        Else
                            sSql = "UPDATE BudgetActivity SET EmployeeID=?,EGID =?,ActivityID=?,AGID=?,BADescription=?,BAHours=?,BARate=?,PercentComplete=? WHERE BAID =?"
                        End If
                        cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                        cmd.Parameters.AddWithValue("?", txtEmp.Text.Trim)
                        cmd.Parameters.AddWithValue("?", ddEmpGroupId.SelectedValue)
                        cmd.Parameters.AddWithValue("?", txtact.Text)
                        cmd.Parameters.AddWithValue("?", ddAGID.SelectedValue)
                        cmd.Parameters.AddWithValue("?", txtDesc.Text)
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtHrs.Text))
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtRate.Text))
                        If txtDone.Text.Trim <> "" Then
                            cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtDone.Text))
                        End If
                        ' The selected row's first cell supplies BAID, wrapped in braces. For
                        ' example, a cell text of abc is sent as {abc}.
                        cmd.Parameters.AddWithValue("?", "{" & selectedActiviyId & "}")
                        cmd.ExecuteNonQuery()
                    End If
                ElseIf Session("BudgetMode") = "Edit Expense" Then
                    ' As on the activity path, an expense edit with no selected row throws here
                    ' and lands in the outer Catch.
                    Dim selectedExpenseId As String = GridExpense.SelectedItem.Cells(0).Text
                    If txtExp.Text.Trim = "" And ddXGID.SelectedValue = "" Then
                        sError = "You must enter a value for either " & Session("EC_CustomLabel") & "ID or " & Session("EC_CustomLabel") & " GroupID"
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('" & sError & "');</script>")
                        Exit Sub
                    Else
                        ' Only an exactly empty string defaults to 0. A box holding spaces is not
                        ' replaced and goes to the conversion as it is.
                        If txtUnit.Text = "" Then
                            txtUnit.Text = 0
                        End If
                        If txtCost.Text = "" Then
                            txtCost.Text = 0
                        End If
                        If txtMU.Text = "" Then
                            txtMU.Text = 0
                        End If
                        If txtTax1.Text = "" Then
                            txtTax1.Text = 0
                        End If
                        If txtTax2.Text = "" Then
                            txtTax2.Text = 0
                        End If
                        If txtTax3.Text = "" Then
                            txtTax3.Text = 0
                        End If
                        ' As with activities, percent complete is included only when txtDone has
                        ' text. That gives 12 or 13 placeholders.
                        If txtDone.Text.Trim = "" Then
                            sSql = "UPDATE BudgetExpense SET EmployeeID=?, EGID =?,ExpID=?,XGID=?,BEDescription=?,BEUnits=?,BEAmt=?,BEMarkup=?,BETax1_Rate=?,BETax2_Rate=?,BETax3_Rate=? WHERE BEID =?"
                        Else
                            sSql = "UPDATE BudgetExpense SET EmployeeID=?, EGID =?,ExpID=?,XGID=?,BEDescription=?,BEUnits=?,BEAmt=?,BEMarkup=?,BETax1_Rate=?,BETax2_Rate=?,BETax3_Rate=?, PercentComplete=? WHERE BEID =?"
                        End If

                        cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                        ' Parameter order follows the placeholders: employee, group, expense,
                        ' expense group, description, units, amount, markup, three tax rates,
                        ' optional percent complete and, last, the braced BEID.
                        cmd.Parameters.AddWithValue("?", txtEmp.Text)
                        cmd.Parameters.AddWithValue("?", ddEmpGroupId.SelectedValue)
                        cmd.Parameters.AddWithValue("?", txtExp.Text.Trim)
                        cmd.Parameters.AddWithValue("?", ddXGID.SelectedValue)
                        cmd.Parameters.AddWithValue("?", txtDesc.Text)
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtUnit.Text))
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtCost.Text))
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtMU.Text))
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtTax1.Text))
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtTax2.Text))
                        cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtTax3.Text))
                        If txtDone.Text.Trim <> "" Then
                            cmd.Parameters.AddWithValue("?", fp_ToUSDecimal(txtDone.Text))
                        End If
                        cmd.Parameters.AddWithValue("?", "{" & selectedExpenseId & "}")
                        cmd.ExecuteNonQuery()
                    End If
                End If
            End If

            ' Both grids are refilled and deselected, so the next edit starts with no row
            ' selected.
            fp_FillServiceGrid()
            gridService.SelectedIndex = -1

            fp_FillExpenseGrid()
            GridExpense.SelectedIndex = -1

            Dim dblTotal As Double
            ' The total is labour plus misc plus expense. For example, 100 + 25.5 + 40 gives
            ' 165.5, which is shown as currency.
            dblTotal = totalLab + fp_ToUSDecimal(txtMiscAmt.Text) + totalExp

            txtTotal.Text = Format(dblTotal, "currency")
            ' The misc box is reformatted only after its value has been read into the total.
            txtMiscAmt.Text = Format(txtMiscAmt.Text, "currency")

            ' Clearing the mode makes the add method that follows blank the inputs. Whichever grid
            ' is visible decides whether the page returns to New Activity or New Expense.
            Session("BudgetMode") = ""
            If GridExpense.Visible = False Then
                fp_AddActivity()
            Else
                fp_AddExpense()
            End If
        Catch ex As Exception
            ' One generic alert covers every failure, even when the header UPDATE has already been
            ' committed.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert message", "<script language = javascript> alert('The changes could not be saved.');</script>")
        Finally
            ' Finally also runs on each Exit Sub above, so the class-level command is released on
            ' every path.
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The text goes through gf_ConvertNumToUSDecimal and is then parsed with the invariant
    ''' culture, so the server's culture does not change how the decimal separator is read.
    ''' </summary>
    Private Function fp_ToUSDecimal(ByVal sValue As String) As Double
        Return Convert.ToDouble(mdlGProc.gf_ConvertNumToUSDecimal(sValue), System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ' *************************************************************************************
    ' Create session for saving Activity ************************************************** 
    ' *************************************************************************************
    Private Sub fp_AddActivity()
        ' Inputs are cleared only when the mode is empty, as it is after a save. In any other
        ' mode, the values already entered stay in place.
        If Session("BudgetMode") = "" Then
            txtEmp.Text = ""
            ddEmpGroupId.SelectedValue = ""
            txtact.Text = ""
            ddAGID.SelectedValue = ""
            txtDesc.Text = ""
            txtHrs.Text = ""
            txtRate.Text = ""
            txtDone.Text = ""
        End If

        ' In activity view, the activity add controls are disabled. The expense add controls
        ' depend on the AllowUpdate_Budget permission.
        btnService.Enabled = False
        btnExpense.Enabled = True
        lnkAddNewAct.Enabled = False
        imgaddAct.Enabled = False
        lnkAddNewExp.Enabled = CBool(Session("AllowUpdate_Budget"))
        imgaddExp.Enabled = CBool(Session("AllowUpdate_Budget"))
        gridService.Visible = True
        GridExpense.Visible = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        ' From here on, fp_UpdateBudget saves only the header until an edit mode is set again.
        Session("BudgetMode") = "New Activity"
        HideShowCombos()
        cmdSave.Enabled = CBool(Session("AllowUpdate_Budget"))
        lnkSave.Enabled = CBool(Session("AllowUpdate_Budget"))
        fp_ShowHideControls()
        fp_FillServiceGrid()
    End Sub

    ' *************************************************************************************
    ' Create session for saving Expense ************************************************** 
    ' *************************************************************************************
    Private Sub fp_AddExpense()
        ' The expense clear also blanks txtact, but it leaves the hours, rate and percent-complete
        ' boxes and ddAGID untouched.
        If Session("BudgetMode") = "" Then
            txtEmp.Text = ""
            ddEmpGroupId.SelectedValue = ""
            txtExp.Text = ""
            txtact.Text = ""
            ddXGID.SelectedValue = ""
            txtDesc.Text = ""
            txtUnit.Text = ""
            txtCost.Text = ""
            txtMU.Text = ""
            txtTax1.Text = ""
            txtTax2.Text = ""
            txtTax3.Text = ""
        End If

        ' This mirrors fp_AddActivity: the expense add controls are disabled, and the activity add
        ' controls follow AllowUpdate_Budget.
        btnService.Enabled = True
        btnExpense.Enabled = False
        lnkAddNewExp.Enabled = False
        imgaddExp.Enabled = False
        lnkAddNewAct.Enabled = CBool(Session("AllowUpdate_Budget"))
        imgaddAct.Enabled = CBool(Session("AllowUpdate_Budget"))
        gridService.Visible = False
        GridExpense.Visible = True
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        ' Save and Cancel are enabled by the permission flag and by this mode change together.
        Session("BudgetMode") = "New Expense"
        HideShowCombos()
        cmdSave.Enabled = CBool(Session("AllowUpdate_Budget"))
        lnkSave.Enabled = CBool(Session("AllowUpdate_Budget"))
        fp_ShowHideControls()
        fp_FillExpenseGrid()
    End Sub

    ' *************************************************************************************
    ' Save activity information from current form to database  *************************** 
    ' *************************************************************************************
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        ' The image button and the link both route to fp_SaveActivityExpense, so either control
        ' saves in the same way.
        fp_SaveActivityExpense()
    End Sub

    ' *************************************************************************************
    ' Save activity information from current form to database  *************************** 
    ' *************************************************************************************
    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
         fp_SaveActivityExpense()
    End Sub

End Class
