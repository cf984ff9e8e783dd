' The Budget page's lists, budget details, service and expense grids, and the handlers of its
' budget list, grids and update and close buttons.
Partial Public Class Budget
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the query into the class-level dt field, then inserts a new row at position 0 whose
    ''' first column is an empty string. A list bound to this table therefore starts with a blank
    ''' choice, and the save code reads that blank choice as "no group chosen". The same table is
    ''' also left in dt and dr for later code that uses those fields.
    ''' </summary>
    Private Function fp_ListTable(ByVal sSelect As String) As DataTable
        dt = gf_GetDataTable(Session("cnGlobal"), sSelect, 1, 10, 1000, True)
        dr = dt.NewRow()
        dr(0) = ""
        dt.Rows.InsertAt(dr, 0)
        Return dt
    End Function

    ''' <summary>
    ''' Both the value and the text come from the column named ID, so every query passed in must
    ''' alias its key column as ID. The blank first row from fp_ListTable makes "" a valid selected
    ''' value.
    ''' </summary>
    Private Sub fp_BindList(ByVal dd As DropDownList, ByVal sSelect As String)
        dd.DataValueField = "ID"
        dd.DataTextField = "ID"
        dd.DataSource = fp_ListTable(sSelect)
        dd.DataBind()
    End Sub

    ''' <summary>
    ''' Builds one text per active employee from the ID, last name, first name and title, joined by
    ''' "||". The SQL provider uses + with coalesce, and other providers use &amp;. The table is not
    ''' bound here; it is kept in Session under BudgEmployeeTableAJAX, which fp_NavigateToHome
    ''' removes.
    ''' </summary>
    Private Sub fp_FillEmpCombo()
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select EmployeeID,  EmployeeID + '||' + coalesce(EmpLName,'') + '||' + coalesce(EmpFName,'') + ' || ' +  coalesce(EmpTitle,'') as ID  "
        Else
            sSql = "SELECT EmployeeID, EmployeeID & ""||"" & EmpLName & ""||"" & EmpFName & ""||"" & EmpTitle as ID  "
        End If
        sSql = sSql & " from Employee WHERE Status ='Active'"
        ' When the vendor box is unchecked, only rows with IsSub=0 are listed.
        If chkShowVendors.Checked = False Then sSql = sSql & " AND IsSub=0"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 1, 10, 1000, True)
        Session("BudgEmployeeTableAJAX") = dt
    End Sub

    ''' <summary>
    ''' The budget list shows "ID || description" but posts back only BudgetID. It leaves out rows
    ''' with IsEstimate other than 0. The group and fee schedule lists below each get a blank first
    ''' entry from fp_BindList.
    ''' </summary>
    Private Sub fp_FillCombos()
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select BudgetID,  BudgetID + ' || ' + coalesce(BudgetGroupDesc,'') as myText  "
        Else
            sSql = "SELECT BudgetID, BudgetID & "" || "" & BudgetGroupDesc  as myText  "
        End If
        ddBudgetId.DataValueField = "BudgetID"
        ddBudgetId.DataTextField = "myText"
        ddBudgetId.DataSource = gf_GetDataTable(Session("cnGlobal"), sSql & " from Budget WHERE IsEstimate = 0 ORDER BY BudgetID", 1, 10, 1000, True)
        ddBudgetId.DataBind()

        fp_FillEmpCombo()
        ' Rows whose IsInActive equals -1 are left out of each group list; fee schedules are
        ' filtered on their Status text instead.
        fp_BindList(ddEmpGroupId, "SELECT EGID AS ID FROM EmployeeGroup WHERE IsInActive <> -1 ORDER BY EGID")
        fp_BindList(ddAGID, "SELECT AGID AS ID FROM ActivityGroup WHERE IsInActive <> -1 ORDER BY AGID")
        fp_BindList(ddXGID, "SELECT XGID AS ID FROM ExpenseGroup WHERE IsInActive <> -1 ORDER BY XGID")
        fp_BindList(ddSFS, "SELECT FSID AS ID FROM FeeSchedule WHERE Status <> 'InActive' ORDER BY FSID")
        fp_BindList(ddEFS, "SELECT FSExpID AS ID FROM FeeScheduleExp WHERE Status <> 'InActive' ORDER BY FSExpID")
    End Sub

    ' The group list of the shown grid is visible: activity groups with services, expense groups
    ' with expenses.
    Private Sub HideShowCombos()
        lblAGID.Visible = gridService.Visible
        ddAGID.Visible = gridService.Visible
        lblXGID.Visible = Not gridService.Visible
        ddXGID.Visible = Not gridService.Visible
    End Sub

    ''' <summary>
    ''' Chooses between the service fields (activity, hours, rate) and the expense fields (expense,
    ''' units, cost, markup, three taxes) only from gridService.Visible. Callers must set the grids'
    ''' visibility before calling this.
    ''' </summary>
    Private Sub fp_ShowHideControls()
        Dim bService As Boolean = gridService.Visible
        lblAC.Visible = bService : txtact.Visible = bService : lnkactList.Visible = bService
        lblHrs.Visible = bService : txtHrs.Visible = bService
        lblRate.Visible = bService : txtRate.Visible = bService
        lblEC.Visible = Not bService : txtExp.Visible = Not bService : lnkExpList.Visible = Not bService
        lblUnit.Visible = Not bService : txtUnit.Visible = Not bService
        lblCost.Visible = Not bService : txtCost.Visible = Not bService
        lblMU.Visible = Not bService : txtMU.Visible = Not bService
        lblTax1.Visible = Not bService : txtTax1.Visible = Not bService
        lblTax2.Visible = Not bService : txtTax2.Visible = Not bService
        lblTax3.Visible = Not bService : txtTax3.Visible = Not bService
    End Sub

    ''' <summary>
    ''' Setting SelectedValue to a value the list does not hold throws, so the value is applied only
    ''' when an item with it exists. A missing or unknown value leaves the current selection as it
    ''' was.
    ''' </summary>
    Private Sub fp_SelectList(ByVal dd As DropDownList, ByVal sValue As String)
        If dd.Items.FindByValue(sValue) IsNot Nothing Then dd.SelectedValue = sValue
    End Sub

    ''' <summary>
    ''' Loads the chosen budget's header, sets the edit rights and refills both grids. It always
    ''' returns the page to the service view: btnService disabled, btnExpense enabled, gridService
    ''' shown. The fields are cleared first, so a BudgetID with no row leaves them blank.
    ''' </summary>
    Private Sub fp_SelectBudgetDetails()
        btnService.Enabled = False
        btnExpense.Enabled = True
        sSql = "Select * from Budget where BudgetID = ?"
        cmd = New OleDbCommand(sSql, Session("cnGlobal"))
        cmd.Parameters.AddWithValue("?", ddBudgetId.SelectedValue)
        Try
            txtBudgetDesc.Text = "" : txtCreatedby.Text = "" : txtMiscAmt.Text = "" : chkApprove.Checked = False
            dreader = cmd.ExecuteReader()
            ' If more than one row matched, the last row read wins.
            While dreader.Read
                txtBudgetDesc.Text = dreader("BudgetGroupDesc") & ""
                txtCreatedby.Text = Trim(dreader("EmployeeID") & "")
                fp_SelectList(ddStatus, dreader("Status") & "")
                fp_SelectList(ddSFS, dreader("FSID") & "")
                fp_SelectList(ddEFS, dreader("FSExpID") & "")
                ' Val then CBool, so any nonzero number (for example -1 or 1) checks Approve,
                ' while blank or 0 leaves it unchecked.
                chkApprove.Checked = CBool(Val(dreader("IsLocked") & ""))
                txtMiscAmt.Text = dreader("BudgetMiscAmt") & ""
            End While
            dreader.Close()
            dreader = Nothing
            ' A budget counts as locked only when it is approved and the user lacks
            ' AllowUpdateApproved_Budget. Each action then also needs its own session right. For
            ' example, an approved budget with AllowUpdateApproved_Budget false disables update,
            ' delete, row delete, the misc amount, the approve box and both grids, whatever the
            ' other rights are.
            Dim bLocked As Boolean = chkApprove.Checked And CBool(Session("AllowUpdateApproved_Budget")) = False
            cmdUpdate.Enabled = Not bLocked And CBool(Session("AllowUpdate_Budget"))
            lnkUpdate.Enabled = cmdUpdate.Enabled
            cmdDeleteBudget.Enabled = Not bLocked And CBool(Session("AllowDelete_Budget"))
            lnkDeleteBudget.Enabled = cmdDeleteBudget.Enabled
            cmdDelete.Enabled = Not bLocked And CBool(Session("DeleteRow_Budget"))
            lnkDelete.Enabled = cmdDelete.Enabled
            txtMiscAmt.Enabled = Not bLocked
            chkApprove.Enabled = Not bLocked
            gridService.Enabled = Not bLocked
            GridExpense.Enabled = Not bLocked
            GridExpense.Visible = False
            gridService.Visible = True
            ' Both fills must run here because they set totalLab and totalExp, which the grand
            ' total below reads.
            fp_FillServiceGrid()
            fp_FillExpenseGrid()
            ' A blank misc amount becomes 0 so that it converts as a number. The total is labour
            ' plus misc plus expenses: for example, 1300 labour, 50 misc and 117.7 expenses give
            ' 1467.7, formatted as currency.
            If txtMiscAmt.Text = "" Then txtMiscAmt.Text = 0
            txtTotal.Text = Format(totalLab + fp_ToUSDecimal(txtMiscAmt.Text) + totalExp, "currency")
            ' The misc box is reformatted only after the total is computed, because the total
            ' needs its unformatted value.
            txtMiscAmt.Text = Format(fp_ToUSDecimal(txtMiscAmt.Text), "currency")
        Catch ex As Exception
        Finally
            ' Closes the reader here when an exception skipped the close above.
            If Not dreader Is Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
        End Try
    End Sub

    ' Binds one page of the budget's lines and returns all of them, for the totals.
    Private Function fp_FillGrid(ByVal grid As DataGrid, ByVal sTable As String, ByVal sColumns As String, ByVal sSqlKey As String, ByVal sOrderKey As String, ByVal sTableKey As String) As DataTable
        ' The budget ID is quote-doubled and placed in one FROM/WHERE tail. The count, the page
        ' query and the all-lines query all share this tail, so they always cover the same rows.
        Dim sWhere As String = " from " & sTable & " where BudgetID ='" & ddBudgetId.SelectedValue.Replace("'", "''") & "'"
        Dim rCount As New OleDbCommand("Select COUNT(*)" & sWhere, Session("cnGlobal"))
        ' The row count gives the grid the total number of lines for its pager, while only one
        ' page of rows is bound.
        grid.VirtualItemCount = CInt(rCount.ExecuteScalar())
        rCount.Dispose()
        sSql = "Select " & sColumns & sWhere
        ' The query is stored under sSqlKey before any ORDER BY is added. Any order text kept
        ' under sOrderKey is then appended; without it, lines are shown newest first by
        ' LastUpdated.
        Session(sSqlKey) = sSql
        If Session(sOrderKey) & "" <> "" Then
            sSql = sSql & " " & Session(sOrderKey)
        Else
            sSql = sSql & " ORDER BY LastUpdated DESC"
        End If
        ' Fetches the page at the grid's CurrentPageIndex. The table is kept under sTableKey so
        ' that fp_FillAmtGridColumn can match its rows to the grid items.
        Dim dtGrid As DataTable = gf_GetDataTable(Session("cnGlobal"), sSql, grid.CurrentPageIndex, 10, Session("MaximumRecords"), False)
        Session(sTableKey) = dtGrid
        BindGrid(grid, dtGrid)
        ' Returns every column of every line of the budget, not only the shown page, so the
        ' callers' totals cover all pages.
        Return gf_GetDataTable(Session("cnGlobal"), "Select *" & sWhere, 0, 10, Session("MaximumRecords"), True)
    End Function

    ''' <summary>
    ''' The amount is units times cost, raised by the markup percent, then raised by the sum of the
    ''' three tax percents. For example, 4 units at 25 give 100; a markup of 10 gives 110; taxes of
    ''' 5 and 2 give 110 × 1.07 = 117.7. Blank fields count as 0, so blank units give 0, while a
    ''' blank markup or tax adds nothing.
    ''' </summary>
    Private Function fp_ExpenseAmount(ByVal row As DataRow) As Double
        Dim dValue As Double = Val(row("BEUnits") & "") * Val(row("BEAmt") & "")
        dValue = dValue * (1 + Val(row("BEMarkup") & "") / 100)
        Return dValue * (1 + (Val(row("BETax1_Rate") & "") + Val(row("BETax2_Rate") & "") + Val(row("BETax3_Rate") & "")) / 100)
    End Function

    Private Sub fp_FillServiceGrid()
        Try
            ' totalLab is reset, then summed as hours times rate over all lines of the budget. For
            ' example, 10 h at 80 plus 5 h at 100 gives 1300.
            totalLab = 0
            For Each row As DataRow In fp_FillGrid(gridService, "BudgetActivity", "BAID,EmployeeID,EGID,ActivityID,AGID,BADescription,BAHours,BARate,PercentComplete", "ls_BudgServSql", "fs_BudgServOrderBy", "BudgetServTb").Rows
                totalLab = totalLab + Val(row("BAHours") & "") * Val(row("BARate") & "")
            Next
            txtLabTotal.Text = Format(totalLab, "currency")
            fp_FillAmtGridColumn("Services")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub fp_FillExpenseGrid()
        Try
            ' totalExp is reset, then summed with fp_ExpenseAmount over all lines of the budget,
            ' not just the shown page.
            totalExp = 0
            For Each row As DataRow In fp_FillGrid(GridExpense, "BudgetExpense", "BEID,EmployeeID,EGID,ExpID,XGID,BEDescription,BEUnits,BEAmt,BEMarkup,BETax1_Rate,BETax2_Rate,BETax3_Rate,PercentComplete", "ls_BudgExpSql", "fs_BudgExpOrderBy", "BudgetExpTb").Rows
                totalExp = totalExp + fp_ExpenseAmount(row)
            Next
            txtExpTotal.Text = Format(totalExp, "currency")
            fp_FillAmtGridColumn("Expenses")
        Catch ex As Exception
        End Try
    End Sub

    ' Writes each shown row's amount into the grid's txtAmtSer / txtAmtExp template box.
    Private Sub fp_FillAmtGridColumn(ByVal gridtype As String)
        ' Any gridtype other than "Services" is treated as expenses.
        Dim bService As Boolean = (gridtype = "Services")
        Dim grid As DataGrid = gridService
        If Not bService Then grid = GridExpense
        Dim dtData As DataTable = CType(Session(If(bService, "BudgetServTb", "BudgetExpTb")), DataTable)
        If dtData Is Nothing Then Exit Sub
        ' Each shown item is matched to its data row by comparing the item's first cell text with
        ' the row's ID as a string. This relies on the grid's first column showing BAID or BEID
        ' exactly.
        For Each item As DataGridItem In grid.Items
            For Each row As DataRow In dtData.Rows
                If row(If(bService, "BAID", "BEID")).ToString = item.Cells(0).Text Then
                    Dim tbx As TextBox = CType(item.FindControl(If(bService, "txtAmtSer", "txtAmtExp")), TextBox)
                    Dim dValue As Double = If(bService, Val(row("BAHours") & "") * Val(row("BARate") & ""), fp_ExpenseAmount(row))
                    ' The number of decimals comes from Session No_Decimals, and a blank value
                    ' gives 0 decimals. An item without the template box is skipped.
                    If tbx IsNot Nothing Then tbx.Text = FormatCurrency(dValue, CInt(Val(Session("No_Decimals") & "")))
                End If
            Next
        Next
    End Sub

    Private Sub ddBudgetId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddBudgetId.SelectedIndexChanged
        ' Both grids go back to the first page before loading, because the old page index may be
        ' past the end of the new budget's lines.
        gridService.CurrentPageIndex = 0
        GridExpense.CurrentPageIndex = 0
        fp_SelectBudgetDetails()
        fp_CancelBud()
        fp_AddActivity()
    End Sub

    Protected Sub gridService_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridService.PageIndexChanged
        gridService.CurrentPageIndex = e.NewPageIndex
        ' The selection is cleared so that an old selected index does not mark a row on the new
        ' page.
        gridService.SelectedIndex = -1
        fp_FillServiceGrid()
    End Sub

    Protected Sub GridExpense_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles GridExpense.PageIndexChanged
        GridExpense.CurrentPageIndex = e.NewPageIndex
        GridExpense.SelectedIndex = -1
        fp_FillExpenseGrid()
    End Sub

    ' Opens the chosen line for editing; the update and delete code match it by "{" & ID & "}".
    Private Function fp_ReadLine(ByVal sTable As String, ByVal sKey As String, ByVal sID As String) As DataRow
        ' Looks up the line by the key wrapped in braces, the same "{...}" form that the insert
        ' code writes into BAID and BEID. Only the first matching row is returned, and Nothing is
        ' returned when no row matches.
        cmd = New OleDbCommand("Select * from " & sTable & " where " & sKey & " = ?", Session("cnGlobal"))
        cmd.Parameters.AddWithValue("?", "{" & sID & "}")
        Dim da As New OleDbDataAdapter(cmd)
        Dim dtLine As New DataTable
        da.Fill(dtLine)
        cmd.Dispose()
        cmd = Nothing
        If dtLine.Rows.Count = 0 Then Return Nothing
        Return dtLine.Rows(0)
    End Function

    Private Sub fp_EditLine()
        ' Puts the form in edit state: save is off and cancel is on. The field and group-list
        ' visibility then follow whichever grid is visible.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        fp_ShowHideControls()
        HideShowCombos()
    End Sub

    Private Sub gridService_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridService.SelectedIndexChanged
        fp_EditLine()
        ' The mode is set before the lookup, so it stays "Edit Activity" even if the line is not
        ' found and the fields are left unchanged.
        Session("BudgetMode") = "Edit Activity"
        Dim row As DataRow = fp_ReadLine("BudgetActivity", "BAID", gridService.SelectedItem.Cells(0).Text)
        If row Is Nothing Then Exit Sub
        txtEmp.Text = Trim(row("EmployeeID") & "")
        fp_SelectList(ddEmpGroupId, Trim(row("EGID") & ""))
        txtact.Text = Trim(row("ActivityID") & "")
        fp_SelectList(ddAGID, Trim(row("AGID") & ""))
        txtDesc.Text = row("BADescription") & ""
        txtHrs.Text = row("BAHours") & ""
        txtRate.Text = row("BARate") & ""
        txtDone.Text = row("PercentComplete") & ""
        ' The add-new controls follow the AllowUpdate_Budget right.
        imgaddAct.Enabled = CBool(Session("AllowUpdate_Budget"))
        lnkAddNewAct.Enabled = CBool(Session("AllowUpdate_Budget"))
    End Sub

    Private Sub GridExpense_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridExpense.SelectedIndexChanged
        fp_EditLine()
        ' Same steps as the service handler, but for expense fields; the first cell holds the
        ' BEID.
        Session("BudgetMode") = "Edit Expense"
        Dim row As DataRow = fp_ReadLine("BudgetExpense", "BEID", GridExpense.SelectedItem.Cells(0).Text)
        If row Is Nothing Then Exit Sub
        txtEmp.Text = Trim(row("EmployeeID") & "")
        fp_SelectList(ddEmpGroupId, Trim(row("EGID") & ""))
        txtExp.Text = Trim(row("ExpID") & "")
        fp_SelectList(ddXGID, Trim(row("XGID") & ""))
        txtDesc.Text = row("BEDescription") & ""
        txtUnit.Text = row("BEUnits") & ""
        txtCost.Text = row("BEAmt") & ""
        txtMU.Text = row("BEMarkup") & ""
        txtTax1.Text = row("BETax1_Rate") & ""
        txtTax2.Text = row("BETax2_Rate") & ""
        txtTax3.Text = row("BETax3_Rate") & ""
        txtDone.Text = row("PercentComplete") & ""
        imgaddExp.Enabled = CBool(Session("AllowUpdate_Budget"))
        lnkAddNewExp.Enabled = CBool(Session("AllowUpdate_Budget"))
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        ' The image button and the link both run the same update routine.
        fp_UpdateBudget()
    End Sub

    Private Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_UpdateBudget()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    ''' <summary>
    ''' Removes every Session key the page used for sort order, saved queries, mode, grid tables and
    ''' the employee list, so that the next visit starts without them. It then registers a client
    ''' script that calls LogoutNavigator.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        For Each sKey As String In New String() {"fs_BudgExpOrderBy", "fs_BudgServOrderBy", "ls_BudgServSql", "ls_BudgExpSql", "BudgetMode", "BudgetServTb", "BudgetExpTb", "BudgEmployeeTableAJAX", "BudgGridExp_LastSortField", "BudgGridExp_LastSortOrder", "BudgGridServ_LastSortField", "BudgGridServ_LastSortOrder"}
            Session.Remove(sKey)
        Next
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
End Class
