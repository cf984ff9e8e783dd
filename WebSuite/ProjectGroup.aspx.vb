Imports System.Data.OleDb
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Class ProjectGroup
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level table filled by fp_GridRecords with the active project groups. fp_PopulateCombos,
    ''' gridProject_SortCommand and fp_clearAll declare their own local dt, so they do not change
    ''' this field.
    ''' </summary>
    Dim dt As New DataTable

#Region "   Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' InitializeComponent is empty, so this handler does no work of its own at page init.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The session check runs on every request, first load or postback. On the first load, the
    ''' setup calls run in a fixed order: fp_ImplementProjectSecurity sets the Save and Clear
    ''' buttons from permissions, and fp_GridRecords runs later so it can disable them again when no
    ''' groups exist. The project ID, name and manager then come from session, and the ID in
    ''' txtProjGrp drives fp_DisplaySelectedGroupValues at render time.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Response.End stops the page here, so nothing below runs when the stored ID does not
            ' match the current session ID.
            Response.End()
        End If
        If Not Page.IsPostBack Then
            fp_ImplementProjectSecurity() 'Implements Project level security if any sub-menu is not granted.
            fp_ControlAttributes() 'Control's attribute added here
            fp_DisplayCustomLabels() 'Display Labels.
            fp_PopulateCombos() 'Populate default combos available in this form
            fp_MacSettings()
            fp_GridRecords()
            ' An empty page list makes every later fp_LoadGroups(True, page) call read the
            ' settings from the database rather than from the per-page session copy.
            Session("ProjGroupPageList") = ""
            txtProjGrp.Focus()
            txtProjGrp.Text = Session("ProjectID")
            lblProjName.Text = Session("ProjectName")
            lblProjMan.Text = Session("PMGR")
        End If

        ' When this session flag is "yes", the grid reloads once on this request. The flag is then
        ' cleared so later postbacks do not reload the grid again.
        If Session("FrmGroups") = "yes" Then
            fp_GridRecords()
            Session("FrmGroups") = ""
        End If

    End Sub

    ''' <summary>
    ''' Builds the three captions from the custom project label. For example, a label of "Job" gives
    ''' "Job ID", "Job Name" and "Job Manager". Any exception is swallowed, so the labels keep their
    ''' markup text.
    ''' </summary>
    Private Sub fp_DisplayCustomLabels()
        Try
            lblProjId.Text = Session("gs_Project_CusLabels_0") & " ID"
            lblProjectName.Text = Session("gs_Project_CusLabels_0") & " Name"
            lblProjManager.Text = Session("gs_Project_CusLabels_0") & " Manager"
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each image button and its link twin get the same session permission flag. The flag object is
    ''' converted to Boolean on assignment. fp_GridRecords may later set Save and Clear back to
    ''' disabled when there are no groups.
    ''' </summary>
    Private Sub fp_ImplementProjectSecurity()
        ''''''''''''''''clear group check box'''''''''''
        'based on this value
        cmdClearAll.Enabled = Session("AllowGroupDelete_Proj")
        lnkClearAll.Enabled = Session("AllowGroupDelete_Proj")
        ''updates the check box
        cmdSave.Enabled = Session("AllowGroupUpdate_Proj")
        lnkSave.Enabled = Session("AllowGroupUpdate_Proj")

    End Sub

    ''' <summary>
    ''' Loads the active project groups into gridProject. VirtualItemCount is set from COUNT(PGID);
    ''' for example, 250 active groups give 250. A DBNull count falls back to 1. When rows come
    ''' back, they are bound and fp_LoadGroups(False) checks the boxes from the user's stored
    ''' settings. When no rows come back, a message appears and only Return stays usable.
    ''' </summary>
    Private Sub fp_GridRecords()
        Dim intNoOfProjectGroup As Integer
        Dim cmdCountorders As New OleDbCommand("Select COUNT(PGID) FROM ProjectGroup where IsInActive=0;", Session("cnGlobal"))
        If Not IsDBNull(cmdCountorders.ExecuteScalar()) Then
            intNoOfProjectGroup = cmdCountorders.ExecuteScalar()
        Else
            intNoOfProjectGroup = 1
        End If
        cmdCountorders.Dispose()
        gridProject.VirtualItemCount = intNoOfProjectGroup


        Dim strment As String
        strment = "SELECT PGID,PGName FROM ProjectGroup where IsInActive=0 ORDER BY PGID;"
        ' Result goes into the page field dt, filtered to IsInActive=0 and ordered by PGID.
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strment, 0, 100, Session("MaximumRecords"), False)

        If dt.Rows.Count > 0 Then
            gridProject.DataSource = dt
            gridProject.DataBind()
            fp_LoadGroups(False, "")
        Else
            lblNoGroup.Visible = True
            lblNoGroup.Text = "No Group Exist. Please create new Project groups using BillQuick application."
            cmdReturn.Enabled = True
            lnkReturn.Enabled = True
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdClearAll.Enabled = False
            lnkClearAll.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Fixed widths keep the project name and manager labels at 260px.
    ''' </summary>
    Private Sub fp_MacSettings()
        lblProjMan.Style.Add("width", "260px")
        lblProjName.Style.Add("width", "260px")
    End Sub

    ''' <summary>
    ''' All of these handlers run only in the browser. Return closes the popup window. Help opens
    ''' the help page. New opens Groups.aspx with VWBY=Project in a sized popup, and "return false"
    ''' stops the click from posting back.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        cmdReturn.Attributes.Add("onclick", "javascript:window.close();")
        lnkReturn.Attributes.Add("onclick", "javascript:window.close();")
        cmdNewHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/project_group.htm',false);return false;")
        lnkNewHelp.Attributes.Add("href", "javascript:DisplayHelp('/project_group.htm',false);")
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Project','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Project','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
    End Sub

    ''' <summary>
    ''' Builds the list of selectable project IDs, limited to status NULL, 'Active' or 'Main'. The
    ''' result is stored in Session("ProjGroupData") rather than bound here.
    ''' </summary>
    Private Sub fp_PopulateCombos()
        ''''''''''''''''''''''''populating ProjectIDGroup'''''''''''''''''''''''
        Dim strSQLString As String
        strSQLString = "SELECT ProjectID AS ID  "
        strSQLString = strSQLString + " FROM Project "
        ' The EmployeeControl join is added only when all three hold: employee control is not
        ' skipped, security is on, and the user is not SUPERVISOR in any letter case. With the
        ' join, only projects whose ID appears as a ControlType 1 entry for this user remain.
        If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
            ' Single quotes in the user ID are doubled, so a value like O'Neil stays inside the
            ' SQL string literal.
            strSQLString = strSQLString + " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID"), "'", "''") & "') EC "
            strSQLString = strSQLString + " ON Project.ProjectID = EC.ControlID  "
        End If
        strSQLString = strSQLString + " WHERE (ProjectStatus IS NULL OR ProjectStatus ='Active' OR ProjectStatus = 'Main') ORDER BY ProjectID ;"
        Dim dt As DataTable
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQLString, 0, 10, 1000, True)

        ' The table is kept in session for later reads by other requests.
        Session("ProjGroupData") = dt
    End Sub

    ''' <summary>
    ''' Runs once per bound item. A row whose PGID cell is "ALL" gets its checkbox checked and
    ''' disabled, so it cannot be unselected. Its name cell is rewritten; for a label of "Project",
    ''' it shows "ALL Projects".
    ''' </summary>
    Protected Sub gridProject_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridProject.ItemDataBound
        If e.Item.Cells(1).Text.Trim = "ALL" Then
            Dim intNum As String = String.Empty
            Dim intNum1 As Int16 = e.Item.ItemIndex
            Dim ChkAll As CheckBox
            'Create CheckBox Object 
            If intNum1 < 7 Then
                intNum = 0 & CStr(intNum1 + 2)
                ChkAll = CType(e.Item.FindControl("chkSel"), CheckBox)
            Else
                ChkAll = CType(e.Item.FindControl("chkSel"), CheckBox)
            End If
            If ChkAll IsNot Nothing Then
                ChkAll.Checked = True
                ChkAll.Enabled = False
            End If
            e.Item.Cells(2).Text = "ALL&nbsp;" & Session("gs_Project_CusLabels_0") & "s"
        End If
    End Sub

    ''' <summary>
    ''' fp_GridRecords rebinds the new page and already applies the stored settings. The second
    ''' fp_LoadGroups call passes the page index, which becomes a string, and may take the settings
    ''' from session instead.
    ''' </summary>
    Private Sub gridProject_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridProject.PageIndexChanged
        gridProject.CurrentPageIndex = e.NewPageIndex
        fp_GridRecords()
        fp_LoadGroups(True, gridProject.CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Checks grid rows whose PGID occurs in a group settings string. IsLoad is False only when
    ''' IsSession is True and the page list contains PageNumber as a substring. In that case the
    ''' string comes from Session("ProjGroup_" &amp; page); otherwise it comes from
    ''' gf_GetGroupSettings for the upper-cased user and "PROJ_GROUP". Boxes are only ever set to
    ''' checked here, never cleared.
    ''' </summary>
    Private Sub fp_LoadGroups(Optional ByVal IsSession As Boolean = False, Optional ByVal PageNumber As String = "")
        Dim IsLoad As Boolean = True
        Dim intNum As String = String.Empty
        If IsSession = True Then
            If Session("ProjGroupPageList") <> "" Then
                If Session("ProjGroupPageList").IndexOf(PageNumber) >= 0 Then
                    IsLoad = False
                Else
                    IsLoad = True
                End If
            Else
                IsLoad = True
            End If
        Else
            IsLoad = True
        End If
        ' Equals -1 for an empty grid, so the loop below does not run.
        Dim intLastItem As Integer = gridProject.Items.Count - 1
        Dim intCount As Integer
        Dim strGroupstring As String
        If IsLoad Then
            strGroupstring = gf_GetGroupSettings(CType(Session("cnGlobal"), OleDbConnection), UCase(Session("gs_UserID")), "PROJ_GROUP", "")
        Else
            strGroupstring = Session("ProjGroup_" & PageNumber)
        End If

        If strGroupstring <> "" Then
            For intCount = 0 To intLastItem
                If intCount < 7 Then
                    intNum = 0 & CStr(intCount + 2)
                Else
                    intNum = CStr(intCount + 2)
                End If
                ''' Retrieve Group's content     
                Dim strGroupContent As String
                ' Cell 1 holds the PGID. Appending "" turns a Nothing text into an empty string,
                ' and an empty cell is skipped.
                strGroupContent = gridProject.Items(intCount).Cells(1).Text & ""
                ''' Checks the group is available for the project or not.
                If strGroupContent <> "" Then
                    ' This is a plain substring search, so it is true for any PGID that occurs
                    ' anywhere inside the settings string.
                    If strGroupstring.IndexOf(strGroupContent) >= 0 Then
                        Dim chkAllocated As CheckBox
                        'Create CheckBox Object 
                        chkAllocated = CType(gridProject.Items(intCount).FindControl("chkSel"), CheckBox)
                        If chkAllocated IsNot Nothing Then
                            chkAllocated.Checked = True
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Accepts PGID or PGName in any case, or any grid column's SortExpression with an exact,
    ''' case-sensitive match. Anything else, including null or empty, returns False.
    ''' </summary>
    Private Function fp_IsKnownSortExpression(ByVal strExpression As String) As Boolean
        If String.IsNullOrEmpty(strExpression) Then Return False
        If String.Equals(strExpression, "PGID", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strExpression, "PGName", StringComparison.OrdinalIgnoreCase) Then Return True
        For Each col As DataGridColumn In gridProject.Columns
            If String.Equals(col.SortExpression, strExpression, StringComparison.Ordinal) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Toggles the sort direction per field. Clicking PGName gives "PGName ASC", clicking it again
    ''' gives "PGName DESC", and then clicking PGID gives "PGID ASC". Unknown expressions leave the
    ''' grid unchanged. The last field and order live in session between postbacks.
    ''' </summary>
    Private Sub gridProject_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridProject.SortCommand
        Dim strDirection As String
        If Not fp_IsKnownSortExpression(e.SortExpression.ToString) Then Exit Sub
        If Session("fs_LastSortField") = e.SortExpression.ToString Then
            If Session("fs_LastSortOrder") = "ASC" Then
                strDirection = e.SortExpression.ToString + " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                strDirection = e.SortExpression.ToString + " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If
        Else
            strDirection = e.SortExpression.ToString + " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If
        Session("fs_LastSortField") = e.SortExpression.ToString

        Dim dt As New DataTable
        Dim strment As String
        ' The sort text is placed into ORDER BY only after fp_IsKnownSortExpression accepted it.
        ' This query filters on IsInActive <> -1, not IsInActive = 0.
        strment = "SELECT PGID, PGName FROM ProjectGroup where IsInActive <>-1  ORDER BY " & strDirection & ";"
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strment, 0, 10, Session("MaximumRecords"), True)
        gridProject.DataSource = dt
        gridProject.DataBind()
        ' The rebind recreates the items unchecked, so the stored settings are reapplied. The page
        ' list is then reset.
        fp_LoadGroups()
        Session("ProjGroupPageList") = ""
    End Sub

    ''' <summary>
    ''' Marks the groups stored in ProjectGroupDetail for project pID. For each returned PGID, every
    ''' grid row with an equal PGID cell is checked, and other boxes are left as they are. When the
    ''' project has no detail rows, every box is unchecked instead.
    ''' </summary>
    Private Sub fp_RefreshGrid(ByVal pID As String)
        Dim strQuery As String = String.Empty
        Dim intLastItem As Int16 = gridProject.Items.Count() - 1
        Dim intNum As String = String.Empty
        strQuery = "Select PGID FROM ProjectGroupDetail WHERE ProjectID = ?;"
        Dim SelectCommand As OleDbCommand
        SelectCommand = New OleDbCommand(strQuery, Session("cnGlobal"))
        SelectCommand.Parameters.AddWithValue("@ProjectID", pID)
        Dim rdoData As OleDbDataReader = Nothing
        Try
        ' The Finally block closes the reader and disposes the command even when reading or
        ' matching throws.
        rdoData = SelectCommand.ExecuteReader
        Dim chkGroups As CheckBox
        Dim i As Int16
        If rdoData.HasRows = True Then
            Do While rdoData.Read 'Read Database values 
                For i = 0 To intLastItem
                    If i < 7 Then
                        intNum = 0 & CStr(i + 2)
                    Else
                        intNum = CStr(i + 2)
                    End If
                    chkGroups = CType(gridProject.Items(i).FindControl("chkSel"), CheckBox)
                    If chkGroups IsNot Nothing Then
                        If rdoData("PGID") = gridProject.Items(i).Cells(1).Text Then
                            chkGroups.Checked = True
                        End If
                    End If
                Next
            Loop
        Else
            For i = 0 To intLastItem
                If i < 7 Then
                    intNum = 0 & CStr(i + 2)
                Else
                    intNum = CStr(i + 2)
                End If
                chkGroups = CType(gridProject.Items(i).FindControl("chkSel"), CheckBox)
                If chkGroups IsNot Nothing Then
                    chkGroups.Checked = False
                End If
            Next
        End If
        Finally
            If rdoData IsNot Nothing Then rdoData.Close()
            SelectCommand.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the grid from the database, which recreates the rows with unchecked boxes;
    ''' ItemDataBound checks the ALL row again. Nothing is written to the database here.
    ''' </summary>
    Private Sub fp_clearAll()
        Dim dt As New DataTable
        Dim strment As String
        strment = "SELECT PGID,PGName FROM ProjectGroup where IsInActive <>-1 ORDER BY PGID;"
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strment, 0, 10, Session("MaximumRecords"), False)
        gridProject.DataSource = dt
        gridProject.DataBind()
    End Sub

    ''' <summary>
    ''' The image button and the link share one action, so both paths stay identical. The same holds
    ''' for the Save pair below.
    ''' </summary>
    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClearAll.Click
        fp_clearAll()
    End Sub

    Private Sub lnkClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClearAll.Click
        fp_clearAll()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveGroup()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveGroup()
    End Sub

    ''' <summary>
    ''' Looks up the project named in txtProjGrp and shows its name and manager. Null columns leave
    ''' the current label text in place. For each project row found, all boxes are unchecked; then
    ''' fp_RefreshGrid checks the groups stored for that project. If no project matches, the boxes
    ''' are not cleared first.
    ''' </summary>
    Public Sub fp_DisplaySelectedGroupValues()
        ''' Load the values for highlighted Project Group
        Dim intLastItem As Int16 = gridProject.Items.Count() - 1
        Dim intNum As String = String.Empty
        Dim ProjID As String = txtProjGrp.Text
        Dim strQuery As String = "SELECT ProjectName, EmployeeID FROM Project WHERE ProjectId = ?;"
        Dim SelectCommand As OleDbCommand
        SelectCommand = New OleDbCommand(strQuery, Session("cnGlobal"))
        SelectCommand.Parameters.AddWithValue("@ProjectId", ProjID)
        Dim rdoData As OleDbDataReader = Nothing
        Try
        rdoData = SelectCommand.ExecuteReader
        While rdoData.Read
            'Find the 2nd and 3rd lables
            If rdoData("ProjectName") Is DBNull.Value Then

            Else
                lblProjName.Text = rdoData("ProjectName")
            End If
            If rdoData("EmployeeID") Is DBNull.Value Then

            Else
                lblProjMan.Text = rdoData("EmployeeID")
            End If
            'Uncheck the selected checkboxes
            For i As Int16 = 0 To intLastItem
                If i < 7 Then
                    intNum = 0 & CStr(i + 2)
                Else
                    intNum = CStr(i + 2)
                End If
                Dim chkGroups As CheckBox
                chkGroups = CType(gridProject.Items(i).FindControl("chkSel"), CheckBox)
                If chkGroups IsNot Nothing Then
                    If chkGroups.Checked = True Then
                        chkGroups.Checked = False
                    End If
                End If
            Next
        End While
        Finally
            If rdoData IsNot Nothing Then rdoData.Close()
            SelectCommand.Dispose()
        End Try
        ' Runs even when no project row was read, so the boxes still reflect ProjectGroupDetail
        ' for the typed ID.
        fp_RefreshGrid(ProjID)
    End Sub

    ''' <summary>
    ''' Replaces the stored group links for the project in txtProjGrp with the grid's checked rows.
    ''' For example, with P1 checked, P2 unchecked and P3 checked, strCheck is "P1,P3," and
    ''' strUncheck is "P2,". P2, P1 and P3 are deleted, then P1 and P3 are inserted again. Rows
    ''' without a chkSel control are ignored.
    ''' </summary>
    Private Sub fp_SaveGroup()
        ''''''Check Checked list checkbox
        Dim strCheck As String = String.Empty
        Dim strUncheck As String = String.Empty
        Dim strQuery As String = String.Empty
        Dim strProjectID As String = String.Empty
        Dim strFinalSuffix As String = String.Empty
        Dim intLastItem As Integer = gridProject.Items.Count
        strProjectID = txtProjGrp.Text

        For i As Integer = 0 To intLastItem - 1
            If i < 7 Then
                strFinalSuffix = 0 & CStr(i + 2)
            Else
                strFinalSuffix = CStr(i + 2)
            End If
            Dim chkGroups As CheckBox
            chkGroups = CType(gridProject.Items(i).FindControl("chkSel"), CheckBox)
            If chkGroups IsNot Nothing Then
                If chkGroups.Checked = True Then
                    strCheck = strCheck + gridProject.Items(i).Cells(1).Text + ","
                ElseIf chkGroups.Checked = False Then
                    strUncheck = strUncheck + gridProject.Items(i).Cells(1).Text + ","
                End If
            End If
        Next

        Dim myArray As String()
        Dim myArray1 As String()
        myArray = Split(strCheck, ",")
        ' Split leaves a trailing empty element after the final comma. For example, "P2,P1,P3,"
        ' gives four elements, and the loops stop one short so that empty entry is skipped.
        ' Deleting every shown PGID before inserting the checked ones keeps one detail row per
        ' checked group.
        myArray1 = Split(strUncheck & strCheck, ",")

        Dim intUpperBound As Integer = myArray1.Length() - 1
        ' With nothing checked, Split returns a single empty element, the bound is 0, and no
        ' statement runs.
        If intUpperBound >= 1 Then
            For i As Integer = 0 To intUpperBound - 1
                strQuery = "DELETE FROM ProjectGroupDetail WHERE (ProjectID = ? AND PGID = ?);"
                Dim cmdDelRecord As OleDbCommand = New OleDbCommand(strQuery, Session("cnGlobal"))
                cmdDelRecord.Parameters.AddWithValue("@ProjectID", strProjectID)
                cmdDelRecord.Parameters.AddWithValue("@PGID", myArray1(i))
                cmdDelRecord.ExecuteNonQuery()
                cmdDelRecord.Dispose()
            Next
        End If

        ''' Insert Value
        intUpperBound = myArray.Length() - 1
        If intUpperBound >= 1 Then
            For i As Integer = 0 To intUpperBound - 1
                ' Each inserted link gets a fresh GUID string as its PGDetailID.
                Dim GuID_PGIDet As Guid = Guid.NewGuid
                strQuery = "INSERT INTO ProjectGroupDetail(PGDetailID,ProjectID, PGID) VALUES(?, ?, ?);"
                Dim cmdinsertIntoGroup As OleDbCommand = New OleDbCommand(strQuery, Session("cnGlobal"))
                cmdinsertIntoGroup.Parameters.AddWithValue("@PGDetailID", GuID_PGIDet.ToString)
                cmdinsertIntoGroup.Parameters.AddWithValue("@ProjectID", strProjectID)
                cmdinsertIntoGroup.Parameters.AddWithValue("@PGID", myArray(i))
                cmdinsertIntoGroup.ExecuteNonQuery()
                cmdinsertIntoGroup.Dispose()
            Next
        End If

    End Sub

    ''' <summary>
    ''' The server-side redirect is reached only if the client-side window.close does not end the
    ''' page first.
    ''' </summary>
    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub lnkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkReturn.Click
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("Project.aspx")
    End Sub

    ''' <summary>
    ''' Client script is attached on every render. The list popup writes its choice into txtProjGrp
    ''' and carries the skip flag. Typing '[' empties the box before GetItems runs. HiddenField1 is
    ''' reset to 0 on each render and set to 1 by a Save click, and focusing the textbox posts back
    ''' only while it holds 1.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        imgList.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&CRul=True&reqtextbxName=txtProjGrp&flts=True&SkipEmployeeControl=" & Session("giProject_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        txtProjGrp.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtProjGrp.Attributes.Add("autocomplete", "off")
        txtProjGrp.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'ProjectGroup.aspx','||')")
        txtProjGrp.Attributes.Add("onfocus", "if( document.getElementById('HiddenField1').value==1) __doPostBack('txtProjGrp','');")
        cmdSave.Attributes.Add("onclick", "document.getElementById('HiddenField1').value=1;")
        lnkSave.Attributes.Add("onclick", "document.getElementById('HiddenField1').value=1;")
        HiddenField1.Value = 0
        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
    End Sub

    Protected Sub lblProjName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblProjName.Load

    End Sub

    ''' <summary>
    ''' Runs on every request during rendering, after click handlers such as Save. The labels and
    ''' checkboxes on screen therefore come from the database for the project in txtProjGrp.
    ''' </summary>
    Protected Sub lblProjName_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblProjName.PreRender
        fp_DisplaySelectedGroupValues()
    End Sub
End Class
