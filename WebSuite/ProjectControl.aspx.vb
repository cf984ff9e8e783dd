''' <summary>
''' Project control: view by project or by employee, tick the employees (or projects), activities and
''' expenses it may use, save them as ProjectControl or EmployeeControl rows through BL_ProjectControl,
''' copy them to a project or employee group through ProjectControl_Clone, and go on to ProjectControl2.
''' </summary>
Partial Class Project_ProjectControl
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("MainSecurity_PROJECTCONTROL") = False Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        If Not Page.IsPostBack Then
            ' ProjectControl2 compares Session("Viewby") with these two labels.
            cmbViewBy.Items.Add(Session("gs_Project_CusLabels_0"))
            cmbViewBy.Items.Add(Session("gs_Employee_CusLabels_0"))
            fp_FillIDs()
        End If
    End Sub

    ''' <summary>True when the page controls a project, False when it controls an employee.</summary>
    Private ReadOnly Property ByProject() As Boolean
        Get
            Return cmbViewBy.SelectedIndex = 0
        End Get
    End Property

    Private Function fp_DatabaseType() As BQENUMS.DORVEDOR_DataBaseType
        If Session.Item("gs_DataProvider").ToUpper = "JET" Then
            Return BQENUMS.DORVEDOR_DataBaseType.MSAccess
        End If
        Return BQENUMS.DORVEDOR_DataBaseType.SQL
    End Function

    ''' <summary>The active projects or employees to choose from, and the groups to clone to.</summary>
    Private Sub fp_FillIDs()
        If ByProject Then
            cmbID.DataSource = gf_GetDataTable2(Session("cnGlobal"), "SELECT ProjectID AS ID FROM Project WHERE ProjectStatus='Active' ORDER BY ProjectID")
            cmbGroup.DataSource = gf_GetDataTable2(Session("cnGlobal"), "SELECT PGID AS ID FROM ProjectGroup ORDER BY PGID")
        Else
            cmbID.DataSource = gf_GetDataTable2(Session("cnGlobal"), "SELECT EmployeeID AS ID FROM Employee WHERE Status='Active' ORDER BY EmployeeID")
            cmbGroup.DataSource = gf_GetDataTable2(Session("cnGlobal"), "SELECT EGID AS ID FROM EmployeeGroup ORDER BY EGID")
        End If
        cmbID.DataBind()
        cmbGroup.DataBind()
        fp_FillGrids()
    End Sub

    ''' <summary>A layer object set to the chosen project or employee, reading all rows at once.</summary>
    Private Function fp_BL() As BQWebSuite_ProjectControl.BL_ProjectControl
        Dim objBL As New BQWebSuite_ProjectControl.BL_ProjectControl(fp_DatabaseType())
        objBL.ConnectionString = Session("gs_ConnectString")
        objBL.GetAllRows = True
        If ByProject Then
            objBL.ControlStatus = "Project"
            objBL.ProjectID = cmbID.SelectedValue
        Else
            objBL.ControlStatus = "Employee"
            objBL.EmployeeID = cmbID.SelectedValue
        End If
        Return objBL
    End Function

    Private Sub fp_FillGrids()
        gridItems.Columns(1).HeaderText = IIf(ByProject, Session("gs_Employee_CusLabels_0"), Session("gs_Project_CusLabels_0"))
        If cmbID.SelectedIndex < 0 Then
            ' Nothing chosen: nothing is listed, so a save writes nothing.
            fp_BindGrid(gridItems, Nothing)
            fp_BindGrid(gridActivity, Nothing)
            fp_BindGrid(gridExpense, Nothing)
            Exit Sub
        End If
        Dim objBL As BQWebSuite_ProjectControl.BL_ProjectControl = fp_BL()
        If ByProject Then
            fp_BindGrid(gridItems, objBL.FillGrid(BQENUMS.DORVEDOR_FillGridAS.Employee))
        Else
            fp_BindGrid(gridItems, objBL.FillGrid(BQENUMS.DORVEDOR_FillGridAS.Project))
        End If
        fp_BindGrid(gridActivity, objBL.FillGrid(BQENUMS.DORVEDOR_FillGridAS.Activity))
        fp_BindGrid(gridExpense, objBL.FillGrid(BQENUMS.DORVEDOR_FillGridAS.Expense))
    End Sub

    ''' <summary>Binds a grid (ItemID, Item1, checkbox) and ticks the rows whose IsAssigned is -1.</summary>
    Private Sub fp_BindGrid(ByVal grid As DataGrid, ByVal tbl As DataTable)
        grid.DataSource = tbl
        grid.DataBind()
        For i As Integer = 0 To grid.Items.Count - 1
            CType(grid.Items(i).Cells(2).Controls(1), CheckBox).Checked = Not IsDBNull(tbl.Rows(i)("IsAssigned")) AndAlso tbl.Rows(i)("IsAssigned") <> 0
        Next
    End Sub

    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        fp_FillIDs()
    End Sub

    Private Sub cmbID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbID.SelectedIndexChanged
        fp_FillGrids()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        Dim objBL As BQWebSuite_ProjectControl.BL_ProjectControl = fp_BL()
        If ByProject Then
            objBL.SaveProjectControl(gridItems, BQENUMS.DORVEDOR_ProjectControlType.Employee)
            objBL.SaveProjectControl(gridActivity, BQENUMS.DORVEDOR_ProjectControlType.Activity)
            objBL.SaveProjectControl(gridExpense, BQENUMS.DORVEDOR_ProjectControlType.Expense)
        Else
            objBL.SaveEmployeeControl(gridItems, BQENUMS.DORVEDOR_EmployeeControlType.Project)
            objBL.SaveEmployeeControl(gridActivity, BQENUMS.DORVEDOR_EmployeeControlType.Activity)
            objBL.SaveEmployeeControl(gridExpense, BQENUMS.DORVEDOR_EmployeeControlType.Expense)
        End If
        fp_FillGrids()
    End Sub

    ''' <summary>Copies the saved control rows of the chosen project or employee to every member of the chosen group.</summary>
    Private Sub cmdClone_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClone.Click
        Dim objClone As New BQWebSuite_ProjectControl.ProjectControl_Clone(Session("gs_ConnectString"), fp_DatabaseType())
        If ByProject Then
            objClone.ProjectID = cmbID.SelectedValue
            objClone.ProjectGroupID = cmbGroup.SelectedValue
            objClone.Clone()
        Else
            objClone.EmployeeID = cmbID.SelectedValue
            objClone.EmployeeGroupID = cmbGroup.SelectedValue
            objClone.EClone()
        End If
    End Sub

    ''' <summary>On to the control hours and units of ProjectControl2, with the Session values it reads.</summary>
    Private Sub lnkProjectControl2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkProjectControl2.Click
        Session("ProjIdSelecte") = cmbID.SelectedValue
        Session("Viewby") = cmbViewBy.SelectedItem.Text
        Session("ControlType") = IIf(ByProject, "ProjectControl", "EmployeeControl")
        Response.Redirect("ProjectControl2.aspx", True)
    End Sub
End Class
