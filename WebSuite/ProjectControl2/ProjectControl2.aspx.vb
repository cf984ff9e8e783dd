Imports System.Web.UI.WebControls
Imports WebSuite.AJAXEngine
Imports WebSuite.BQENUMS
Namespace ProjectControl2
Partial Class Project_ProjectControl2
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the data object for the current request only, because a new page instance serves each
    ''' request. Page_Load creates it so the click handlers can use it. Page_PreRender then replaces
    ''' it with a fresh one, which it uses to reload the grid after any insert, update or delete.
    ''' </summary>
    Dim Obj_ProjCtrl2 As GALNOREX_EmployeeProjectData.EmployeeProjectData


    ''' <summary>
    ''' Typed view of Context.Profile, hiding the base page member of the same name.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Handler for the image button. Its validation, field copy and message match lnkSave_Click,
    ''' but it also checks InsertRecord's result so that it can disable saving.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' A blank box passes and a filled box must be numeric. With hours "" and units "abc", the
        ' alert is shown and nothing is saved. With hours "7.5" and units "", the check passes and
        ' only ControlHours is set below.
        If (Not txtControlHours.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlHours.Text)) OrElse (Not txtControlUnits.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlUnits.Text)) Then
            Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('Please enter a numeric value.') </script>")
            Exit Sub
        End If
        Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Obj_ProjCtrl2.ExpenseID = txtExpense.Text
        Obj_ProjCtrl2.ActivityID = txtActivity.Text
        ' A blank box leaves the property as the data object already has it rather than writing
        ' zero, unlike the update handlers, which send 0.0.
        If Not txtControlHours.Text.Trim.Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlHours = CType(txtControlHours.Text, Double)
        End If
        If Not txtControlUnits.Text.Trim.Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlUnits = CType(txtControlUnits.Text, Double)
        End If

        ' The success branch turns off both save controls. When security is on, Page_PreRender
        ' runs after this handler and sets them again from the add right.
        If Not Obj_ProjCtrl2.InsertRecord Then
        Else
            btnSave.Enabled = False
            lnkSave.Enabled = False

        End If
        ' Shows ConfirmationMessage whether the insert succeeded or not. It uses the same script
        ' key as the numeric alert, so only one such alert is registered per request.
        Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & Obj_ProjCtrl2.ConfirmationMessage & "') </script>")


    End Sub
    ''' <summary>
    ''' Link version of the save. It calls InsertRecord without looking at the result, so the save
    ''' controls stay as they were.
    ''' </summary>
    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        If (Not txtControlHours.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlHours.Text)) OrElse (Not txtControlUnits.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlUnits.Text)) Then
            Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('Please enter a numeric value.') </script>")
            Exit Sub
        End If
        Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Obj_ProjCtrl2.ExpenseID = txtExpense.Text
        Obj_ProjCtrl2.ActivityID = txtActivity.Text
        If Not txtControlHours.Text.Trim.Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlHours = CType(txtControlHours.Text, Double)
        End If
        If Not txtControlUnits.Text.Trim.Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlUnits = CType(txtControlUnits.Text, Double)
        End If
        Obj_ProjCtrl2.InsertRecord()
        Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & Obj_ProjCtrl2.ConfirmationMessage & "') </script>")
    End Sub

    ''' <summary>
    ''' Drops the four lookup tables that fp_FillDataTable and txtProject_TextChanged store in
    ''' session, then leaves for the project control list. Redirect with True ends the request, so
    ''' no later events or PreRender run.
    ''' </summary>
    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClose.Click
        Session.Remove("ProjCtrl2Proj")
        Session.Remove("ProjCtrl2EV")
        Session.Remove("ProjCtrl2Act")
        Session.Remove("ProjCtrl2Exp")

        If Not Obj_ProjCtrl2 Is Nothing Then
            Obj_ProjCtrl2 = Nothing
        End If
        Me.Page.Dispose()
        Response.Redirect("projectcontrol.aspx", True)
    End Sub

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Session.Remove("ProjCtrl2Proj")
        Session.Remove("ProjCtrl2EV")
        Session.Remove("ProjCtrl2Act")
        Session.Remove("ProjCtrl2Exp")

        If Not Obj_ProjCtrl2 Is Nothing Then
            Obj_ProjCtrl2 = Nothing
        End If
        Me.Page.Dispose()
        Response.Redirect("projectcontrol.aspx", True)

    End Sub

    ''' <summary>
    ''' Runs before any click handler. It enforces access, builds the data object the handlers use,
    ''' and on the first request loads rights, lookup tables and client attributes.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A False main flag writes the refusal text and ends the response, so nothing after this
        ' runs.
        If Session("MainSecurity_PROJECTCONTROL") = False Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        ' Only checked on postback, because on the first request PCSecurity is not written until
        ' fp_GetPCSecurity below. Index 0 is the view right.
        If Page.IsPostBack AndAlso Session.Item("gb_SecurityOn") = True Then
            If Session.Item("PCSecurity")(0) = 0 Then
                Response.Write("<left><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
        End If
        If Obj_ProjCtrl2 Is Nothing Then
            ' Any casing of "JET" picks the Access type, and every other provider string picks
            ' SQL. The same test appears in fp_FillDataTable, Page_PreRender and
            ' txtProject_TextChanged.
            If Session.Item("gs_DataProvider").ToUpper = "JET" Then
                Obj_ProjCtrl2 = New GALNOREX_EmployeeProjectData.EmployeeProjectData(Session.Item("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
            Else
                Obj_ProjCtrl2 = New GALNOREX_EmployeeProjectData.EmployeeProjectData(Session.Item("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
            End If
        End If
        mdlGProc.gp_AddGlobalClientVar(Me.Page)
        ' First-request setup. The rights, the session lookup tables, the hover attributes and the
        ' grid style are kept across postbacks, so they are not rebuilt here.
        If Not Page.IsPostBack Then
            fp_GetPCSecurity(Session("gs_UserID").ToUpper)
            fp_FillDataTable()
            ControlAttributes()
            mdlGProc.gp_SetCSSGrid(gridEmpControlData)
        End If
        ''Change lables by COnfiguration
        lblActivity.Text = Session.Item("Activity_CustomLabel") & " ID"
        lblEmployeeID.Text = Session.Item("gs_Employee_CusLabels_0") & " ID"
        lblProjectID.Text = Session.Item("gs_Project_CusLabels_0") & " ID"
        lblExpense.Text = Session.Item("EC_CustomLabel") & " ID"
        With gridEmpControlData
            .Columns(2).HeaderText = Session.Item("gs_Employee_CusLabels_0") & " ID"
            .Columns(3).HeaderText = Session.Item("gs_Project_CusLabels_0") & " ID"
            .Columns(4).HeaderText = "ID"
            .Columns(5).HeaderText = "Units"
            .Columns(6).HeaderText = "Is " & Session.Item("EC_CustomLabel")
        End With


        ' Prefills the ID chosen on the previous page. Viewby decides whether that ID is a project
        ' or an employee by matching it against the custom project and employee labels. When
        ' Viewby matches neither label, neither box is filled.
        If Not Page.IsPostBack AndAlso Session.Item("ProjIdSelecte") <> "" Then
            If Session.Item("Viewby") = Session.Item("gs_Project_CusLabels_0") Then
                txtProject.Text = CType(Session.Item("ProjIdSelecte"), String)
            ElseIf Session.Item("Viewby") = Session.Item("gs_Employee_CusLabels_0") Then
                txtEmployee.Text = CType(Session.Item("ProjIdSelecte"), String)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Session("PCSecurity"): the view, modify/delete and add rights that PreRender reads, as the payment
    ''' page sets its own: all for the supervisor or with security off, else the employee's project
    ''' control flags (an empty flag counts as 1).
    ''' </summary>
    Private Sub fp_GetPCSecurity(ByVal UID As String)
        ' Starts from full rights, so the supervisor, a session with security off, or a flag
        ' string shorter than three parts leaves the missing rights at 1.
        Dim rights() As Byte = {1, 1, 1}
        If UID <> "SUPERVISOR" AndAlso Session("gb_SecurityOn") = True Then
            Dim flags() As String = Split(gf_GetSecuritySettings(ToolbarButtons.PROJECTCONTROL, UID, Session("cnGlobal"), True), "|")
            ' Stops at the shorter of three flags or the flags returned. "1|0" gives {1,0,1}, and
            ' "0|1|1|0" gives {0,1,1}, with the fourth part ignored. Only an exact "0" clears a
            ' right.
            For k As Integer = 0 To Math.Min(2, flags.Length - 1)
                If flags(k) = "0" Then rights(k) = 0
            Next
        End If
        Session("PCSecurity") = rights
    End Sub

    ''' <summary>
    ''' Image-swap handlers for the toolbar buttons and the help link. These are set only on the
    ''' first request because control attributes are kept in view state.
    ''' </summary>
    Private Sub ControlAttributes()
        btnClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        btnClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")

        btnSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
        btnSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")

        btnNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/Newglow.gif')")
        btnNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/New.gif')")

        cmddelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/deleteglow.gif')")
        cmddelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/delete.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/update.gif')")

        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/control_hours.htm','false')")
    End Sub


    ''' <summary>
    ''' Copies the selected row back into the edit boxes and stores its line id in the hidden field.
    ''' Update and delete require that id on a later postback.
    ''' </summary>
    Protected Sub grdEmployeeProjectData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridEmpControlData.SelectedIndexChanged
        lineid.Value = gridEmpControlData.SelectedItem.Cells(1).Text
        txtEmployee.Text = gridEmpControlData.SelectedItem.Cells(2).Text
        txtProject.Text = gridEmpControlData.SelectedItem.Cells(3).Text
        ' The IsExpense checkbox decides what cells 4 and 5 mean. A checked row puts cell 4 in
        ' Expense and cell 5 in Units, and locks Activity and Hours. An unchecked row does the
        ' reverse. When the checkbox is not found, the four boxes keep their previous contents.
        Dim Obj As CheckBox = CType(gridEmpControlData.SelectedItem.FindControl("chkIsExpense"), CheckBox)

        If Not Obj Is Nothing Then
            If Obj.Checked Then
                txtExpense.Text = gridEmpControlData.SelectedItem.Cells(4).Text
                txtControlUnits.Text = gridEmpControlData.SelectedItem.Cells(5).Text
                txtActivity.Text = ""
                txtControlHours.Text = ""
                txtActivity.ReadOnly = True
                txtControlHours.ReadOnly = True
                txtExpense.ReadOnly = False
                txtControlUnits.ReadOnly = False
            Else
                txtActivity.Text = gridEmpControlData.SelectedItem.Cells(4).Text
                txtControlHours.Text = gridEmpControlData.SelectedItem.Cells(5).Text
                txtExpense.Text = ""
                txtControlUnits.Text = ""
                txtActivity.ReadOnly = False
                txtControlHours.ReadOnly = False
                txtExpense.ReadOnly = True
                txtControlUnits.ReadOnly = True
            End If
        End If
        ' A selected row can be updated or deleted but not saved as new until New is pressed.
        ' Page_PreRender may still override these states from the rights when security is on.
        btnSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = True
        lnkUpdate.Enabled = True
        cmddelete.Enabled = True
        lnkDelete.Enabled = True

    End Sub
    ''' <summary>
    ''' Builds the four lookup tables that the type-ahead boxes read by session key. It also clears
    ''' the edit boxes and enables saving.
    ''' </summary>
    Private Sub fp_FillDataTable()
        Dim Obj_GetData As GetDataTables = Nothing
        If Session.Item("gs_DataProvider").ToUpper = "JET" Then
            Obj_GetData = New GetDataTables(Session.Item("cnGlobal"), DORVEDOR_DataBaseType.MSAccess)
        Else
            Obj_GetData = New GetDataTables(Session.Item("cnGlobal"), DORVEDOR_DataBaseType.SQL)
        End If

        ' The project list is fetched before CurrentProjectID, ProjectControl and
        ' GetAllEmployeeData are set, so only the employee, activity and expense calls below see
        ' those settings.
        Obj_GetData.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
        Session.Item("ProjCtrl2Proj") = Obj_GetData.GetDataTable(DORVEDOR_TableName.Projects, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        ' ToString on the session value requires the "ProjIdSelecte" key to be present.
        Obj_GetData.CurrentProjectID = Session.Item("ProjIdSelecte").ToString.Trim
        Obj_GetData.ProjectControl = Session.Item("UseProjectCtrl")
        Obj_GetData.GetAllEmployeeData = True
        'Clear text boxes
        txtExpense.Text = String.Empty
        txtActivity.Text = String.Empty
        txtEmployee.Text = String.Empty
        txtControlUnits.Text = String.Empty
        txtControlHours.Text = String.Empty
        btnSave.Enabled = True
        lnkSave.Enabled = True

        ' These three session keys must match the names passed to GetItems in Page_PreRender and
        ' removed by the close handlers.
        Session.Item("ProjCtrl2EV") = Obj_GetData.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session.Item("ProjCtrl2Act") = Obj_GetData.GetDataTable(DORVEDOR_TableName.Activities, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session.Item("ProjCtrl2Exp") = Obj_GetData.GetDataTable(DORVEDOR_TableName.Expenses, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
    End Sub

    ''' <summary>
    ''' Runs after every click handler, so the grid always shows the data as it stands once this
    ''' request's changes are made. Rights are then applied last and take precedence over the button
    ''' states the handlers set.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender


        ' Each lookup box calls GetItems with the session key of its own table. Browser
        ' autocomplete is turned off so that it does not hide the match list, which is hidden
        ' again on blur.
        txtEmployee.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'ProjCtrl2EV',true)")
        txtEmployee.Attributes.Add("autocomplete", "off")
        txtEmployee.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmployee')")

        txtExpense.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'ProjCtrl2Exp',true)")
        txtExpense.Attributes.Add("autocomplete", "off")
        txtExpense.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtExpense')")
        txtProject.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'ProjCtrl2Proj',true)")
        txtProject.Attributes.Add("autocomplete", "off")
        txtProject.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtProject')")
        txtActivity.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'ProjCtrl2Act',true)")
        txtActivity.Attributes.Add("autocomplete", "off")
        txtActivity.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtActivity')")

        ' Client-side check only. The save and update handlers repeat the numeric test on the
        ' server.
        txtControlHours.Attributes.Add("onblur", "javascript:IsNumeric2(this)")
        txtControlUnits.Attributes.Add("onblur", "javascript:IsNumeric2(this)")

        If Session.Item("gs_DataProvider").ToUpper = "JET" Then
            Obj_ProjCtrl2 = New GALNOREX_EmployeeProjectData.EmployeeProjectData(Session.Item("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            Obj_ProjCtrl2 = New GALNOREX_EmployeeProjectData.EmployeeProjectData(Session.Item("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If


        ' Filters the grid by whatever is now in the project box, including an ID prefilled in
        ' Page_Load or one changed by txtProject_TextChanged.
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Dim tbl As DataTable = Obj_ProjCtrl2.GetEmployeeProjectData


        ' Makes one page hold every row, so with 12 rows PageSize becomes 12. With no rows,
        ' PageSize keeps its previous value.
        If tbl.Rows.Count <> 0 Then
            gridEmpControlData.PageSize = tbl.Rows.Count
        End If

        ' Sorting defaults to the ID column until a header click stores another expression through
        ' gridEmpControlData_SortCommand.
        If Session.Item("SortStr") = Nothing Then
            Session.Item("SortStr") = "ID"
        End If
        Obj_ProjCtrl2.SortString = Session.Item("SortStr").ToString
        Dim StrSort As String = Obj_ProjCtrl2.SortString
        Dim dataview1 As New DataView(tbl)
        ' A sort naming a column the table lacks makes the DataView throw. The catch shows a
        ' generic alert and leaves the grid unbound for this request.
        Try
            dataview1.Sort = Obj_ProjCtrl2.SortString
            gridEmpControlData.DataSource = dataview1
            gridEmpControlData.DataBind()
        Catch ex As Exception
            Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "GridErrorMessage", "<script language=Javascript>alert('Unable to display the data.') </script>")
        End Try

        Dim UserManager As New UserManagement

        ' The start offset is CurrentPageIndex times PageSize. Because all rows fit on one page,
        ' the index stays 0 and the offset is 0.
        UserManager.fp_BindGridCheckBox(dataview1.ToTable(), gridEmpControlData, "chkIsExpense", "IsExpense", (CType(gridEmpControlData.CurrentPageIndex * gridEmpControlData.PageSize, Int16)), Page, 3, -1)

        ' Applies the three rights from fp_GetPCSecurity. View 0 ends the response, the
        ' modify/delete flag drives update and delete, and the add flag drives new and save. With
        ' security off, the states set earlier in the request are kept.
        If Session.Item("gb_SecurityOn") = True Then
            If Session.Item("PCSecurity")(0) = 0 Then
                Response.Write("<left><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
            If Session.Item("PCSecurity")(1) = 0 Then
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmddelete.Enabled = False
                lnkDelete.Enabled = False
            Else
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
                cmddelete.Enabled = True
                lnkDelete.Enabled = True
            End If

            If Session.Item("PCSecurity")(2) = 0 Then
                btnNew.Enabled = False
                lnkNew.Enabled = False
                btnSave.Enabled = False
                lnkSave.Enabled = False
            Else
                btnNew.Enabled = True
                lnkNew.Enabled = True
                btnSave.Enabled = True
                lnkSave.Enabled = True
            End If
        End If

        ' Moves the employee and project boxes, labels and list icons into place for
        ' employee-based control.
        If Session.Item("ControlType") = "EmployeeControl" Then
            txtEmployee.Style.Add("left", "28px")
            txtEmployee.Style.Add("top", "24px")
            lblEmployeeID.Style.Add("left", "13px")
            lblEmployeeID.Style.Add("top", "7px")
            imglstEmp.Style.Add("left", "251px")
            txtProject.Style.Add("left", "415px")
            lblProjectID.Style.Add("left", "408px")
            lblProjectID.Style.Add("top", "7px")
            imgList.Style.Add("left", "638px")
        End If

        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        ' Opens the list window targeting the project box. The employee, activity and expense
        ' lists below also send the project currently typed, read on the client through
        ' returnValue, plus returnPCVal.
        imgList.Attributes.Add("OnClick", "javascript: var win1=window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProject&EmpMNGR=True&status=1&CRul=False&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');win1.focus();return false;")

        imglstEmp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imglstEmp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        imglstEmp.Attributes.Add("OnClick", "javascript: var win1=window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtEmployee&CRul=False&flts=True&cPID='+returnValue('txtProject') + '&PC='+returnPCVal(),'List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');win1.focus();return false;")

        imgLstAct.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgLstAct.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        imgLstAct.Attributes.Add("OnClick", "javascript: var win1=window.open('../TimeExpense/frmList.aspx?txtBx=3&ReqObj=&reqtextbxName=txtActivity&CRul=False&flts=True&cPID='+ returnValue('txtProject') + '&PC='+returnPCVal(),'List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');win1.focus();return false;")

        imgLstExp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgLstExp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        imgLstExp.Attributes.Add("OnClick", "javascript: var win1=window.open('../TimeExpense/frmList.aspx?txtBx=4&ReqObj=&reqtextbxName=txtExpense&CRul=False&flts=True&cPID='+returnValue('txtProject') + '&PC='+returnPCVal(),'List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');win1.focus();return false;")

    End Sub

    ''' <summary>
    ''' Image-button update, identical to lnkUpdate_Click. It needs numeric or blank amounts, a line
    ''' id from a grid selection, and a non-blank employee and project. It silently exits when
    ''' either of the last two is missing.
    ''' </summary>
    Protected Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        If (Not txtControlHours.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlHours.Text)) OrElse (Not txtControlUnits.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlUnits.Text)) Then
            Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('Please enter a numeric value.') </script>")
            Exit Sub
        End If
        If lineid.Value.Length = 0 Then
            Exit Sub
        End If
        If txtEmployee.Text.Trim.Equals(String.Empty) Or txtProject.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        End If
        Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Obj_ProjCtrl2.ExpenseID = txtExpense.Text
        Obj_ProjCtrl2.ActivityID = txtActivity.Text
        Obj_ProjCtrl2.LineID = lineid.Value
        ' Unlike insert, a blank amount is sent as 0.0. Hours "" with units "5" sends hours 0 and
        ' units 5.
        Obj_ProjCtrl2.ControlHours = IIf(txtControlHours.Text <> "", txtControlHours.Text, 0.0)
        Obj_ProjCtrl2.ControlUnits = IIf(txtControlUnits.Text <> "", txtControlUnits.Text, 0.0)


        ' On success, the hours, units, employee and expense boxes are cleared. The project and
        ' activity boxes are kept, so the grid filter in Page_PreRender stays on the same project.
        If Obj_ProjCtrl2.UpdateRecord Then
            txtControlHours.Text = String.Empty
            txtControlUnits.Text = String.Empty
            txtEmployee.Text = String.Empty
            txtExpense.Text = String.Empty
        End If
        Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & Obj_ProjCtrl2.ConfirmationMessage & "') </script>")


    End Sub


    ''' <summary>
    ''' Link version of cmdUpdate_Click, with the same checks and the same result.
    ''' </summary>
    Protected Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        If (Not txtControlHours.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlHours.Text)) OrElse (Not txtControlUnits.Text.Trim.Equals(String.Empty) AndAlso Not IsNumeric(txtControlUnits.Text)) Then
            Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('Please enter a numeric value.') </script>")
            Exit Sub
        End If
        If lineid.Value.Length = 0 Then
            Exit Sub
        End If
        If txtEmployee.Text.Trim.Equals(String.Empty) Or txtProject.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        End If
        Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Obj_ProjCtrl2.ExpenseID = txtExpense.Text
        Obj_ProjCtrl2.ActivityID = txtActivity.Text
        Obj_ProjCtrl2.LineID = lineid.Value
        Obj_ProjCtrl2.ControlHours = IIf(txtControlHours.Text <> "", txtControlHours.Text, 0.0)
        Obj_ProjCtrl2.ControlUnits = IIf(txtControlUnits.Text <> "", txtControlUnits.Text, 0.0)


        If Obj_ProjCtrl2.UpdateRecord Then
            txtControlHours.Text = String.Empty
            txtControlUnits.Text = String.Empty
            txtEmployee.Text = String.Empty
            txtExpense.Text = String.Empty
        End If
        Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & Obj_ProjCtrl2.ConfirmationMessage & "') </script>")


    End Sub

    ''' <summary>
    ''' Resets the form for a new entry. All amount and ID boxes become editable and update and
    ''' delete are turned off. This handler also clears the project box, which lnkNew_Click leaves
    ''' in place, so the grid then reloads with an empty project filter.
    ''' </summary>
    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        btnSave.Enabled = True
        lnkSave.Enabled = True
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        txtActivity.ReadOnly = False
        txtControlHours.ReadOnly = False
        txtExpense.ReadOnly = False
        txtControlUnits.ReadOnly = False
        cmddelete.Enabled = False
        lnkDelete.Enabled = False

        txtActivity.Text = String.Empty
        txtControlHours.Text = String.Empty
        txtControlUnits.Text = String.Empty
        txtEmployee.Text = String.Empty
        txtExpense.Text = String.Empty
        txtProject.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Same reset as btnNew_Click, except that txtProject keeps its value.
    ''' </summary>
    Protected Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        btnSave.Enabled = True
        lnkSave.Enabled = True
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        txtActivity.ReadOnly = False
        txtControlHours.ReadOnly = False
        txtExpense.ReadOnly = False
        txtControlUnits.ReadOnly = False
        cmddelete.Enabled = False
        lnkDelete.Enabled = False


        txtActivity.Text = String.Empty
        txtControlHours.Text = String.Empty
        txtControlUnits.Text = String.Empty
        txtEmployee.Text = String.Empty
        txtExpense.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Needs only the line id from a grid selection, so the edit boxes do not have to hold valid
    ''' values to delete.
    ''' </summary>
    Protected Sub cmddelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmddelete.Click
        If lineid.Value.Length = 0 Then
            Exit Sub
        End If
        Obj_ProjCtrl2.LineID = lineid.Value
        ' After a successful delete the line id stays in the hidden field, but update is turned
        ' off so the removed line cannot be edited.
        If Obj_ProjCtrl2.DeleteRecord Then
            txtActivity.Text = String.Empty
            txtControlHours.Text = String.Empty
            txtControlUnits.Text = String.Empty
            txtEmployee.Text = String.Empty
            txtExpense.Text = String.Empty
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If
        Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & Obj_ProjCtrl2.ConfirmationMessage & "') </script>")

    End Sub

    ''' <summary>
    ''' Link version of cmddelete_Click, with the same behaviour.
    ''' </summary>
    Protected Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        If lineid.Value.Length = 0 Then
            Exit Sub
        End If
        Obj_ProjCtrl2.LineID = lineid.Value
        If Obj_ProjCtrl2.DeleteRecord Then
            txtActivity.Text = String.Empty
            txtControlHours.Text = String.Empty
            txtControlUnits.Text = String.Empty
            txtEmployee.Text = String.Empty
            txtExpense.Text = String.Empty
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If
        Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & Obj_ProjCtrl2.ConfirmationMessage & "') </script>")
    End Sub

    ''' <summary>
    ''' Fires on the postback after the project text changes, before any click handler. It reloads
    ''' only the employee, activity and expense lookups for the typed project, and the project list
    ''' stays as loaded. It also clears the other edit boxes, so a click in the same postback sees
    ''' them empty.
    ''' </summary>
    Protected Sub txtProject_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProject.TextChanged
        Dim Obj_GetData As GetDataTables = Nothing
        If Session.Item("gs_DataProvider").ToUpper = "JET" Then
            Obj_GetData = New GetDataTables(Session.Item("cnGlobal"), DORVEDOR_DataBaseType.MSAccess)
        Else
            Obj_GetData = New GetDataTables(Session.Item("cnGlobal"), DORVEDOR_DataBaseType.SQL)
        End If
        Obj_GetData.CurrentProjectID = txtProject.Text.Trim

        Obj_GetData.ProjectControl = Session.Item("UseProjectCtrl")
        Obj_GetData.GetAllEmployeeData = True
        'Clear text boxes
        txtExpense.Text = String.Empty
        txtActivity.Text = String.Empty
        txtEmployee.Text = String.Empty
        txtControlUnits.Text = String.Empty
        txtControlHours.Text = String.Empty
        btnSave.Enabled = True
        lnkSave.Enabled = True

        Session.Item("ProjCtrl2EV") = Obj_GetData.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session.Item("ProjCtrl2Act") = Obj_GetData.GetDataTable(DORVEDOR_TableName.Activities, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session.Item("ProjCtrl2Exp") = Obj_GetData.GetDataTable(DORVEDOR_TableName.Expenses, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
    End Sub

    ''' <summary>
    ''' Only stores the expression. Page_PreRender runs later in the same request and applies it, so
    ''' the new order shows at once and persists in session.
    ''' </summary>
    Protected Sub gridEmpControlData_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridEmpControlData.SortCommand
        Session.Item("SortStr") = e.SortExpression.ToString
    End Sub
End Class
End Namespace
