' Prepares the expense-log page's employee and project selectors before rendering, and answers
' client callbacks about expenses. On each PreRender it may lock a non-supervisor's own ID into
' the employee box and re-run the text-changed handler to reload lookup tables. It then rebuilds
' the popup-list links, whose query strings carry the current IDs and session flags. The
' text-changed handler maps the two boxes to employee and project according to cmbViewBy, applies
' session filters to obj_GetDataTable and stores the loaded tables in session. In a callback,
' RaiseCallbackEvent fills fs_callBackResponse, which GetCallbackResult then returns.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.UI.ICallbackEventHandler

    ''' <summary>
    ''' PreRender runs after postback control events, so any TextChanged handling for this request
    ''' has already happened. Anything set here, such as the forced user ID and the rebuilt links,
    ''' is what the browser finally receives.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender

        ' Under VB late-bound comparison a missing session user ID compares equal to "", so an
        ' absent or empty user skips this block. So does the SUPERVISOR account, matched
        ' case-insensitively through ToUpper.
        If Session("gs_UserID") <> "" AndAlso Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
            ' Users limited to their own data who lack the employee-manager right get the employee
            ' box pinned to their own ID. Users with that right fall through with both boxes
            ' editable.
            If Session("giELReadAllEmpData") = False Then 'view self only
                If Session("gi_ELAllow_RUD_EmpMNGR") = True Then 'allow to read delete update emp manager
                Else
                    ' Indexes 0 and 2 put the employee (or vendor) in txtEmpProj and the project
                    ' in txtEmpProj2, while index 1 swaps them. The box holding the employee is
                    ' the one filled and locked.
                    If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                        txtEmpProj.Text = Session("gs_UserID")
                        txtEmpProj.ReadOnly = True
                        txtEmpProj2.ReadOnly = False
                    Else
                        txtEmpProj2.Text = Session("gs_UserID")
                        txtEmpProj2.ReadOnly = True
                        txtEmpProj.ReadOnly = False
                    End If
                End If
            End If


            ' The reload runs after the ID is pinned, so the tables are fetched for the forced
            ' user rather than for whatever was typed. The sender passed is txtEmpProj, so the
            ' handler also sets the focus target to txtEmpProj2.
            If Not (Session("UseProjectCtrl") Is Nothing) Then
                If Session("UseProjectCtrl") = "True" Then
                    'call to get initial project's employees
                    'using current employee id and current session user
                    '(done by setting current employee id and project id)
                    Call txtEmpProj_TextChanged(txtEmpProj, Nothing)

                End If
            End If

        End If

        'set employee/project key info for popup windows
        Dim ls_EmpID As String = String.Empty
        ' Both IDs are resolved once and shared by every link below. For example, at index 1 with
        ' txtEmpProj = "P100" and txtEmpProj2 = "E7", cEID comes from "E7" and cPID from "P100".
        Dim ls_ProjID As String = String.Empty

        ' Each value is URL-encoded and then JavaScript-escaped, because it lands inside a
        ' single-quoted JS string that is itself a query string.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            ls_EmpID = fs_ScriptQueryValue(txtEmpProj.Text)
            ls_ProjID = fs_ScriptQueryValue(txtEmpProj2.Text)
        Else
            ls_EmpID = fs_ScriptQueryValue(txtEmpProj2.Text)
            ls_ProjID = fs_ScriptQueryValue(txtEmpProj.Text)
        End If

        ' Each view index relabels the two boxes from session custom labels and rewires both popup
        ' buttons. txtBx tells the list page which box (1 or 2) to fill, and reqtextbxName names
        ' that box.
        If cmbViewBy.SelectedIndex = 0 Then
            'refresh fields key values w/ custome labels when user selects a dif org
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"

            ' In this view, only the second button's link carries SkipEmployeeControl, since the
            ' second box holds the project here.
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=1&ReqObj=" & _
                                                cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                                Session("gi_ELAllow_RUD_EmpMNGR") & _
                                                "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                                "&cEID=" & ls_EmpID & _
                                                "&CRul=True" & _
                                                "&cPID=" & ls_ProjID & _
                                                "&PC=" & Session("UseProjectCtrl") & _
                                                "&reqtextbxName=txtEmpProj" & _
                                                "&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=2&ReqObj=" & _
                                                cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                                Session("gi_ELAllow_RUD_EmpMNGR") & _
                                                "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                                "&cEID=" & ls_EmpID & _
                                                "&CRul=True" & _
                                                "&cPID=" & ls_ProjID & _
                                                "&PC=" & Session("UseProjectCtrl") & _
                                                "&reqtextbxName=txtEmpProj2" & _
                                                "&flts=" & chkFilters.Checked & _
                                                "&SkipEmployeeControl=" & Session("giEL_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

        ElseIf cmbViewBy.SelectedIndex = 1 Then
            'refresh fields key values w/ custome labels when user selects a dif org
            lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
            ' At index 1 the second box takes either an employee or a vendor, so its label joins
            ' both custom labels with "/".
            lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"

            ' In this view the first box holds the project, and both links carry
            ' SkipEmployeeControl except the second one.
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=1&ReqObj=" & _
                                                cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                                Session("gi_ELAllow_RUD_EmpMNGR") & _
                                                "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                                "&cEID=" & ls_EmpID & _
                                                "&CRul=True" & _
                                                "&cPID=" & ls_ProjID & _
                                                "&PC=" & Session("UseProjectCtrl") & _
                                                "&reqtextbxName=txtEmpProj" & _
                                                "&flts=" & chkFilters.Checked & _
                                                "&SkipEmployeeControl=" & Session("giEL_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

            ' This link omits SkipEmployeeControl even though it serves the employee/vendor box in
            ' this view.
            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=2&ReqObj=" & _
                                                cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                                Session("gi_ELAllow_RUD_EmpMNGR") & _
                                                "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                                "&cEID=" & ls_EmpID & _
                                                "&CRul=True" & _
                                                "&cPID=" & ls_ProjID & _
                                                "&PC=" & Session("UseProjectCtrl") & _
                                                "&reqtextbxName=txtEmpProj2" & _
                                                "&flts=" & chkFilters.Checked & _
                                                "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            'refresh fields key values w/ custome labels when user selects a dif org
            lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
            ' At index 2 the first box is labelled for vendors, while the IDs are still read with
            ' the same mapping as index 0.
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"

            ' As at index 0, the first-box link omits SkipEmployeeControl and the second-box link
            ' includes it.
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=1&ReqObj=" & _
                                                cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                                Session("gi_ELAllow_RUD_EmpMNGR") & _
                                                "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                                "&cEID=" & ls_EmpID & _
                                                "&CRul=True" & _
                                                "&cPID=" & ls_ProjID & _
                                                "&PC=" & Session("UseProjectCtrl") & _
                                                "&reqtextbxName=txtEmpProj" & _
                                                "&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=2&ReqObj=" & _
                                                cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                                Session("gi_ELAllow_RUD_EmpMNGR") & _
                                                "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                                "&cEID=" & ls_EmpID & _
                                                "&CRul=True" & _
                                                "&cPID=" & ls_ProjID & _
                                                "&PC=" & Session("UseProjectCtrl") & _
                                                "&reqtextbxName=txtEmpProj2" & _
                                                "&flts=" & chkFilters.Checked & _
                                                 "&SkipEmployeeControl=" & Session("giEL_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

        End If

        ' The href version of the expense link carries fewer parameters than the onclick version
        ' below: it has no PC, reqtextbxName or flts.
        lstExpense.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=4&ReqObj=" & _
                                    cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                    Session("gi_ELAllow_RUD_EmpMNGR") & _
                                    "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                    "&cEID=" & ls_EmpID & _
                                    "&cPID=" & ls_ProjID & _
                                    "&SkipEmployeeControl=" & Session("giEL_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

        ' txtBx=4 with reqtextbxName=txtExpense makes the list page target the expense box.
        ' Neither expense link carries CRul.
        lstExpense.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=4&ReqObj=" & _
                                    cmbViewBy.SelectedIndex & "&EmpMNGR=" & _
                                    Session("gi_ELAllow_RUD_EmpMNGR") & _
                                    "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & _
                                    "&cEID=" & ls_EmpID & _
                                    "&cPID=" & ls_ProjID & _
                                    "&PC=" & Session("UseProjectCtrl") & _
                                    "&reqtextbxName=txtExpense" & _
                                    "&flts=" & chkFilters.Checked & _
                                    "&SkipEmployeeControl=" & Session("giEL_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
    End Sub

    ''' <summary>
    ''' This handles txtEmpProj and txtEmpProj2 changes and is also called from Page_PreRender. It sets every
    ''' filter on obj_GetDataTable first, then reloads all lookup tables.
    ''' </summary>
    Protected Sub txtEmpProj_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmpProj.TextChanged, txtEmpProj2.TextChanged
        'Set other control Empl//Project based on previous Empl//Project
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            ' Same box-to-role mapping as in Page_PreRender, so the data source's employee and
            ' project always match what the popup links send.
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text

            ' A Nothing sender marks a call from code, so the focus target is left unchanged.
            If sender Is Nothing Then
                'dont care - ie programmatic call
            Else
                'set the focus on the other field
                If CType(sender, TextBox).ID = "txtEmpProj" Then
                    ' Focus moves forward one field: from the first box to the second, and from
                    ' the second box to the expense box. The target is kept in session for later
                    ' use.
                    Session("gs_ELFocusID") = "txtEmpProj2"
                Else
                    Session("gs_ELFocusID") = "txtExpense"
                End If
            End If

        Else
            ' Here the sender is cast without a Nothing check, so this branch depends on being
            ' reached from a real TextBox event or from Page_PreRender's call, which passes
            ' txtEmpProj.
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            If CType(sender, TextBox).ID = "txtEmpProj" Then
                Session("gs_ELFocusID") = "txtEmpProj2"
            Else
                Session("gs_ELFocusID") = "txtExpense"
            End If
        End If

        ' Every remaining filter comes from session or the filters checkbox, so a programmatic
        ' call from PreRender and a user edit produce the same filter set.
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        ' This is an expression string that joins ProjectID and ProjectName with ";." between
        ' them.
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

        'Added next line of code as JS function had a WRONG length limit of 20000
        'limit MaximumRecords per increase in JS character limit
        If Not (Session("MaximumRecords") Is Nothing) Then
            ' When the session has no value, the row cap falls back to 1000.
            obj_GetDataTable.MaximumRecords = Session("MaximumRecords")
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If

        'Control the selection of project based on the sessionvariable "UseProjectCtrl"
        If Not (Session("UseProjectCtrl") Is Nothing) Then
            ' A missing UseProjectCtrl value turns project control off rather than leaving the
            ' previous setting.
            obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")
        Else
            obj_GetDataTable.ProjectControl = False
        End If

        'Control the pulling down set of employees
        obj_GetDataTable.SkipEmployeeControl = Session("giEL_SkipEmployeeControl")
        'Control event driven pulldown of employees and projects through control value
        obj_GetDataTable.GetAllEmployeeData = Session("giELReadAllEmpData")

        'Employee Manager Filters
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_ELAllow_RUD_EmpMNGR")

        ' Each call overwrites its session key with a freshly loaded active-record table for the
        ' expense-log page, so the session always holds tables built with the filters just set.
        Session("ExpEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)
        Session("ExpEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)
        Session("ExpVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)
        Session("ExpProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)

        ' The expense table is loaded last, after the employee, vendor and project tables, under
        ' the same filters.
        Session("ExpenseTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Expenses, _
                                                                    BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)

        'save selections
        fp_SaveDisplaySettings()

    End Sub

    ''' <summary>
    ''' ASP.NET calls this after RaiseCallbackEvent in the same callback, so it returns whatever
    ''' that method left in fs_callBackResponse.
    ''' </summary>
    Function GetCallbackResult() As String Implements System.Web.UI.ICallbackEventHandler.GetCallbackResult
        GetCallbackResult = fs_callBackResponse
    End Function

    ''' <summary>
    ''' eventArgument is treated as an expense ID. The answer is "true" only when that expense has a
    ''' non-empty memo.
    ''' </summary>
    Sub RaiseCallbackEvent(ByVal eventArgument As String) Implements System.Web.UI.ICallbackEventHandler.RaiseCallbackEvent
        'simulate callback event to call server based functions and Get callback result

        If Session("PreviousEID") <> eventArgument.ToUpper Then
            ' When the upper-cased argument equals Session("PreviousEID"), no query runs and
            ' fs_callBackResponse keeps its existing value.
            Dim ls_sql As String
            Dim ls_Status As String
            ' Single quotes are doubled so the ID stays inside the SQL string literal. The query
            ' uses the argument's original casing, while the comparison above used upper case.
            ls_sql = "SELECT Exp_Memo FROM Expense WHERE ExpID = '" & eventArgument.Replace("'", "''") & "';"
            ls_Status = gf_ExecuteQueryScalar(ls_sql, Session("cnGlobal"))
            ' A Nothing result compares equal to "" in VB string comparison, so a missing expense
            ' and an empty memo both give "false".
            If ls_Status <> "" Then
                fs_callBackResponse = "true"
            Else
                fs_callBackResponse = "false"
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the first column whose header text equals headerText exactly, or Nothing when there
    ''' is no match.
    ''' </summary>
    Function GetColumnByHeaderText( _
                  ByRef dg As System.Web.UI.WebControls.DataGrid, _
                  ByVal headerText As String) As System.Web.UI.WebControls.DataGridColumn

        ' A null grid, column collection or header text gives Nothing instead of an exception.
        If dg Is Nothing OrElse dg.Columns Is Nothing OrElse headerText Is Nothing Then
            Return Nothing
        Else
            For Each dc As DataGridColumn In dg.Columns
                If dc.HeaderText = headerText Then
                    Return dc
                End If
            Next
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' URL encoding makes the value safe as a query parameter. The JavaScript encoding then escapes
    ''' any remaining quote or backslash so it can't end the enclosing JS string. For example, "A
    ''' B&amp;C" becomes "A+B%26C".
    ''' </summary>
    Private Shared Function fs_ScriptQueryValue(ByVal value As String) As String
        Return HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(value))
    End Function

End Class
