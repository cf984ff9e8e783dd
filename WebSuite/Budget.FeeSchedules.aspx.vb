' Fills the budget page's rate, markup and tax boxes from fee schedules, and sets up the page's
' browser-side scripts. Dropdown and checkbox handlers call fp_EFSExpGrp for expense groups,
' fp_SFS_ActGrp for activity groups, or fp_ActivityCode and fp_ExpenseCode. Each lookup matches
' fee schedule rows against either the typed employee ID or the selected employee group. All
' methods share the page fields sSql, cmd, dreader and dt, so each lookup disposes cmd and dreader
' and sets them to Nothing before the next one reuses them. Page_PreRender runs on every request
' and rebuilds the popup, autocomplete, postback and confirm scripts from the current selections.
Imports System
Imports System.Data
Imports System.Data.OleDb


Partial Public Class Budget
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

#End Region


    ''' <summary>
    ''' Applies the selected expense fee schedule to the selected expense group. It first loads the
    ''' group name and default values, then overwrites cost, markup and taxes from any fee schedule
    ''' row whose XGID matches and whose employee ID or employee group matches the page.
    ''' </summary>
    Private Sub fp_EFSExpGrp()
        ' With no expense group chosen, nothing is reset and the boxes keep their values.
        If ddXGID.SelectedValue = "" Then Exit Sub
        txtExp.Text = ""
        sSql = "Select * from ExpenseGroup where XGID = ?"
        Try
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("?", ddXGID.SelectedValue)
            dreader = cmd.ExecuteReader
            ' If several rows come back, the last one read decides the description, and appending
            ' "" turns a DBNull name into an empty string.
            While dreader.Read
                txtDesc.Text = dreader.Item("XGName") & ""
            End While
            dreader.Close()
            dreader = Nothing
            ' These defaults stay on screen when no schedule is selected or no row matches, so a
            ' group with no schedule entry shows one unit at zero cost.
            txtUnit.Text = 1
            txtCost.Text = 0
            txtMU.Text = 0
            txtTax1.Text = 0
            txtTax2.Text = 0
            txtTax3.Text = 0
            txtDone.Text = ""

            ' Exit Sub inside Try still runs the Finally block, so the shared command is disposed
            ' on this early exit too.
            If ddEFS.SelectedValue = "" Then Exit Sub
            ' The schedule ID is joined into the SQL text as a quoted literal, so any single quote
            ' in it is doubled first.
            sSql = "Select ExpID,ExpCost,Amount,EmployeeID,FSExpMarkup,EGID,XGID,Tax1_Rate,Tax2_Rate,Tax3_Rate from FeeScheduleDetailExp where FSExpID = '" & ddEFS.SelectedValue.Replace("'", "''") & "'"
            dt = mdlGProc.gf_GetDataTable(CType(Session("CnGlobal"), OleDbConnection), sSql, 1, 10, Session("MaximumRecords"), True)

            Dim iRowCount As Int32 = dt.Rows.Count
            If iRowCount > 0 Then
                Dim ICtr As Int16 = 0
                While ICtr < iRowCount
                    Dim sExpId As String = dt.Rows(ICtr)(0).ToString.Trim
                    Dim dCost As String = dt.Rows(ICtr)(1).ToString
                    Dim dAmount As String = dt.Rows(ICtr)(2).ToString
                    Dim sEmpId As String = dt.Rows(ICtr)(3).ToString.Trim
                    Dim dFSExpMarkup As String = dt.Rows(ICtr)(4).ToString
                    Dim sEGID As String = dt.Rows(ICtr)(5).ToString.Trim
                    Dim sXGID As String = dt.Rows(ICtr)(6).ToString.Trim
                    Dim dTax1_Rate As String = dt.Rows(ICtr)(7).ToString
                    Dim dTax2_Rate As String = dt.Rows(ICtr)(8).ToString
                    Dim dTax3_Rate As String = dt.Rows(ICtr)(9).ToString

                    ICtr = ICtr + 1
                    ' A row matches only if its XGID equals the selected group and either its
                    ' employee ID equals txtEmp or its EGID equals the selected employee group.
                    ' Empty IDs never match, and a later match overwrites an earlier one. Example:
                    ' row 1 has employee E1 and cost 10, row 2 has group G1 and cost 12, both for
                    ' the selected XGID. With E1 typed and G1 selected, txtCost ends as 12.
                    If (sEmpId = txtEmp.Text.Trim And sEmpId <> "" And sXGID = ddXGID.SelectedValue And sXGID <> "") Or (sEGID = ddEmpGroupId.SelectedValue And sEGID <> "" And sXGID = ddXGID.SelectedValue And sXGID <> "") Then
                        txtCost.Text = dCost
                        txtMU.Text = dFSExpMarkup
                        txtTax1.Text = dTax1_Rate
                        txtTax2.Text = dTax2_Rate
                        txtTax3.Text = dTax3_Rate
                    End If
                End While
            End If
            txtUnit.Text = 1
            txtDone.Text = ""
        Catch Exp As Exception
            ' The exception is rethrown unchanged, and the Catch exists only so the Finally
            ' cleanup runs first.
            Throw
        Finally
            ' cmd and dreader are page fields that other handlers reuse, so they are released and
            ' cleared here on every path. dreader is already Nothing on a normal run, which keeps
            ' it from being closed twice.
            If cmd IsNot Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
            If dreader IsNot Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
        End Try
    End Sub


    Protected Sub ddXGID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddXGID.SelectedIndexChanged
        fp_EFSExpGrp()
    End Sub
    ''' <summary>
    ''' Picking an employee group clears the typed employee, so the group becomes the matching key
    ''' for the rate lookups. Which lookup runs depends on whether the service grid or the expense
    ''' side is showing.
    ''' </summary>
    Protected Sub ddEmpGroupId_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddEmpGroupId.SelectedIndexChanged
        If ddEmpGroupId.SelectedValue = "" Then Exit Sub
        txtEmp.Text = ""
        If gridService.Visible Then
            ' Rate and hours are zeroed before fp_ActivityCode, so no value from the previous
            ' selection remains if that lookup sets nothing.
            txtRate.Text = 0
            txtHrs.Text = 0
            fp_ActivityCode()
        Else
            fp_ExpenseCode()
        End If
    End Sub

    ''' <summary>
    ''' Activity counterpart of fp_EFSExpGrp. It loads the activity group description, then copies
    ''' FSBillRate from FeeScheduleDetail rows that match the selected AGID and either the typed
    ''' employee or the selected employee group.
    ''' </summary>
    Private Sub fp_SFS_ActGrp()
        If ddAGID.SelectedValue = "" Then Exit Sub
        txtact.Text = ""
        sSql = "Select * from ActivityGroup where AGID = ?"

        Try
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("?", ddAGID.SelectedValue)
            dreader = cmd.ExecuteReader
            While dreader.Read
                txtDesc.Text = dreader.Item("AGDesc") & ""
            End While
            dreader.Close()
            dreader = Nothing
            ' Unlike the expense lookup, txtRate and txtHrs are not reset before this point, so
            ' without a match they keep their earlier values.
            If ddSFS.SelectedValue = "" Then Exit Sub
            sSql = "Select ActivityID,FSBillRate,EmployeeID,EGID,AGID from FeeScheduleDetail where FSID = '" & ddSFS.SelectedValue.Replace("'", "''") & "'"
            dt = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSql, 1, 10, Session("MaximumRecords"), True)

            Dim iRowCount As Int32 = dt.Rows.Count
            If iRowCount > 0 Then
                Dim ICtr As Int16 = 0
                While ICtr < iRowCount
                    Dim sActId As String = dt.Rows(ICtr)(0).ToString.Trim
                    Dim dBillRate As String = dt.Rows(ICtr)(1).ToString
                    Dim sEmpId As String = dt.Rows(ICtr)(2).ToString.Trim
                    Dim sEGID As String = dt.Rows(ICtr)(3).ToString.Trim
                    Dim sAGID As String = dt.Rows(ICtr)(4).ToString.Trim


                    ICtr = ICtr + 1
                    ' Same matching rule as the expense version, with AGID in place of XGID. The
                    ' last matching row wins, and hours are zeroed only when a row matches.
                    If (sEmpId = txtEmp.Text.Trim And sEmpId <> "" And sAGID = ddAGID.SelectedValue And sAGID <> "") Or (sEGID = ddEmpGroupId.SelectedValue And sEGID <> "" And sAGID = ddAGID.SelectedValue And sAGID <> "") Then
                        txtHrs.Text = 0
                        txtRate.Text = dBillRate
                    End If
                End While
            End If
        Catch Exp As Exception
            Throw
        Finally
            If cmd IsNot Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
            If dreader IsNot Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
        End Try
    End Sub
    Protected Sub ddAGID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddAGID.SelectedIndexChanged
        fp_SFS_ActGrp()
    End Sub

    ''' <summary>
    ''' Runs after all event handlers, so the scripts reflect the final selections of this request.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        '****Javascript Autocomplete Controls
        txtEmp.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        ' Turning off browser autocomplete keeps the browser's own suggestions from covering the
        ' lstMatch list that GetItems fills on each keystroke.
        txtEmp.Attributes.Add("autocomplete", "off")
        txtact.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtact.Attributes.Add("autocomplete", "off")
        txtExp.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtExp.Attributes.Add("autocomplete", "off")
        txtCreatedby.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtCreatedby.Attributes.Add("autocomplete", "off")

        ' hideListbox hides the shared lstMatch list when the field loses focus.
        txtCreatedby.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtCreatedby')")

        ' With vendors shown, the list popup opens with txtBx=2 and ReqObj=1 instead of 1 and 0,
        ' while the target text box stays the same.
        If chkShowVendors.Checked = True Then
            lnkEmpList.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtEmp&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
            lstEmp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtCreatedby&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        Else
            lnkEmpList.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtEmp&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
            lstEmp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtCreatedby&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        End If

        lnkactList.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=3&ReqObj=&CRul=True&reqtextbxName=txtact&flts=True&SkipEmployeeControl=" & Session("giBudget_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        lnkExpList.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=4&ReqObj=&CRul=True&reqtextbxName=txtExp&flts=True&SkipEmployeeControl=" & Session("giBudget_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")

        ' Opening a list popup sets Hidden2 to 1. When focus returns to the text box, this posts
        ' back with that box as the event target, so the server can act on the value picked in the
        ' popup.
        txtact.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtact','');")
        txtExp.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtExp','');")

        txtEmp.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtEmp','');")

        txtEmp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmp')")
        txtact.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtact')")
        txtExp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtExp')")

        lnkNew.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Budget/NewBudget.aspx','AddNewBudget','status=0,top=300,left=250,toolbar=0,height=208,scrollbars=0,resizable=0,width=456');Nwnd.focus();")
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Budget/NewBudget.aspx','AddNewBudget','status=0,top=300,left=250,toolbar=0,height=208,scrollbars=0,resizable=0,width=456');Nwnd.focus();return false;")

        ' Invoice and assign links are enabled and wired only for a budget whose status is exactly
        ' "Active" after trimming.
        Dim Status As String = ddStatus.SelectedValue.Trim
        If Status = "Active" Then

            lnkInvoice.Enabled = True
            cmdInvoice.Enabled = True
            cmdAssign.Enabled = True
            lnkAssign.Enabled = True

            ' The budget ID is URL-encoded for the query string, then JavaScript-string-encoded so
            ' it cannot end the single-quoted window.open argument. This order matches the
            ' nesting: a URL inside a JavaScript string.
            Dim ls_EncodedID As String = HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(ddBudgetId.SelectedValue.Trim))
            lnkInvoice.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Billing/ManualInvoice.aspx?BudgetID=" & ls_EncodedID & "','CreateInvoice','status=0,top=100,left=50,toolbar=0,scrollbars=1,resizable=1,width=900');Nwnd.focus();")
            cmdInvoice.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Billing/ManualInvoice.aspx?BudgetID=" & ls_EncodedID & "','CreateInvoice','status=0,top=100,left=50,toolbar=0,scrollbars=1,resizable=1,width=900');Nwnd.focus();return false;")
            cmdAssign.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=Budget&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=100,left=50,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();return false;")
            lnkAssign.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=Budget&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=100,left=50,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();")
        Else
            lnkInvoice.Enabled = False
            cmdInvoice.Enabled = False
            cmdAssign.Enabled = False
            lnkAssign.Enabled = False

        End If
        lnkbtnshowEst.Attributes.Add("href", "javascript:OpenPage('../Estimate/Estimate.aspx','Estimate')")

        ' The delete confirm is attached only when at least one budget exists. Otherwise it is
        ' removed, because WebControl attributes added on an earlier render persist in view state.
        If ddBudgetId.Items.Count > 0 Then
            cmdDeleteBudget.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete This " & Session("Budget_CustomLabel") & "?');return false;")
            lnkDeleteBudget.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete This " & Session("Budget_CustomLabel") & "?');return false;")
        Else
            cmdDeleteBudget.Attributes.Remove("onclick")
            lnkDeleteBudget.Attributes.Remove("onclick")
        End If

    End Sub

    ''' <summary>
    ''' When an employee is typed, the employee group selection is cleared so the employee takes
    ''' precedence. Setting SelectedValue to "" requires that list to hold an item with an empty
    ''' value. After the employee or group lookups, fp_EFSExpGrp reapplies the new schedule to the
    ''' current expense group.
    ''' </summary>
    Protected Sub ddEFS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddEFS.SelectedIndexChanged
        If txtEmp.Text <> "" Then
            ddEmpGroupId.SelectedValue = ""
            Try
                If gridService.Visible = True Then
                    sSql = "Select * from Employee where EmployeeID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("?", txtEmp.Text.Trim)
                    dreader = cmd.ExecuteReader
                    While dreader.Read
                        ' The employee's own bill rate is the starting rate, which the following
                        ' lookups may replace.
                        txtRate.Text = dreader.Item("EmpBillRate") & ""
                    End While
                    txtHrs.Text = 0
                    ' cmd and dreader are released and cleared before fp_ActivityCode runs, so
                    ' that method can reuse the shared fields.
                    cmd.Dispose()
                    cmd = Nothing
                    dreader.Close()
                    dreader = Nothing


                    fp_ActivityCode()
                Else
                    fp_ExpenseCode()
                End If

            Catch Exp As Exception
                Throw
            Finally
                If cmd IsNot Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
                If dreader IsNot Nothing Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try

        End If
        ' Reached with a group selected only when no employee was typed, because the branch above
        ' clears the group selection.
        If ddEmpGroupId.SelectedValue <> "" Then
            txtEmp.Text = ""
            fp_ExpenseCode()
        End If
        fp_EFSExpGrp()
    End Sub

    ''' <summary>
    ''' Service fee schedule counterpart of ddEFS_SelectedIndexChanged. It ends with fp_SFS_ActGrp,
    ''' so the activity group's schedule rate is applied last.
    ''' </summary>
    Protected Sub ddSFS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddSFS.SelectedIndexChanged
        If txtEmp.Text <> "" Then
            ddEmpGroupId.SelectedValue = ""
            Try
                If gridService.Visible = True Then
                    sSql = "Select * from Employee where EmployeeID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("?", txtEmp.Text.Trim)
                    dreader = cmd.ExecuteReader
                    While dreader.Read
                        txtRate.Text = dreader.Item("EmpBillRate") & ""
                    End While
                    txtHrs.Text = 0
                    cmd.Dispose()
                    cmd = Nothing
                    dreader.Close()
                    dreader = Nothing


                    fp_ActivityCode()
                Else
                    fp_ExpenseCode()
                End If

            Catch Exp As Exception
                Throw
            Finally
                If cmd IsNot Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
                If dreader IsNot Nothing Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try

        End If
        ' In the group-only case, rate and hours are zeroed before the activity lookup, as in
        ' ddEmpGroupId_SelectedIndexChanged.
        If ddEmpGroupId.SelectedValue <> "" Then
            txtEmp.Text = ""
            txtRate.Text = 0
            txtHrs.Text = 0
            fp_ActivityCode()
        End If
        fp_SFS_ActGrp()
    End Sub

    ''' <summary>
    ''' Changing whether rates come from the activity reruns the activity lookup, so the shown rate
    ''' follows the new setting.
    ''' </summary>
    Protected Sub chkGetRatesFromActivity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGetRatesFromActivity.CheckedChanged
        fp_ActivityCode()
    End Sub
End Class
