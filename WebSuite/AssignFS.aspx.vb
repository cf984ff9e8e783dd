#Region "Imports"

Imports System.Data.OleDb
Imports System.Math
Imports System.Web.UI.WebControls

#End Region

Partial Public Class Project_Assign
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page-level table that the paging, sort and Find handlers fill before handing it to
    ''' fp_UpdateDtableFields; fp_PopulateGrid uses its own local table instead. A new page instance
    ''' is built on each request, so nothing in it survives a postback.
    ''' </summary>
    Dim dt As New DataTable
#Region "Declarations"

    ''' <summary>
    ''' Filled once in Page_Load from the MAX_RECORDS setting; it is an instance field and is gone
    ''' after that request, and every data fetch below reads Session("MaximumRecords") instead.
    ''' </summary>
    Private fs_MaxRecords As Integer

#End Region

#Region "Page Level Code"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A session that never stored its ID, or stored a different one, fails this test;
        ' Response.End stops the request here, so neither initialisation nor any event handler
        ' runs.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Setup runs on the first request only; postbacks depend on view state and on the Session
        ' keys written here and by the handlers below.
        If Page.IsPostBack = False Then
            ' Clearing prevpage makes Close go home unless fp_HandleParentPageClick sets it again
            ' for a page opened from a fee schedule, budget or estimate screen.
            Session("prevpage") = Nothing

            ' Must come before fp_ImplementSecurity, which reads the AllowUpdate flag this call
            ' writes; it can also end the response if access is denied.
            fp_GetProjectSecurity(Session("gs_UserID").ToString)
            fp_ImplementSecurity()
            Session("ScheduleID") = ""
            Session("fs_AssignFSWhere") = ""

            ' The per-user sort setting defaults to projectID and gets an ORDER BY prefix, so a
            ' saved value of "ProjectName DESC" becomes "ORDER BY ProjectName DESC" for
            ' fp_PopulateGrid and FindID.
            fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", CType(Session("MaximumRecords"), String), False, "")
            Session("fs_AssignFSOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AssgnFS_GRID_SORTFLD", "projectID", True, Session("gs_UserID").ToUpper)
            ' The combo has to be filled first, because fp_FillSFSAjaxTable picks which lookup
            ' table to load from the combo's selected index.
            fp_FillViewByCombo()
            fp_FillSFSAjaxTable()
            fp_SetControlSizes()
            ' Nothing here is caught, so a missing custom-label session value stops the first load
            ' with an exception.
            fp_ImplementCustomLabels()
            ' The grid starts empty and disabled until a schedule ID is chosen; a disabled grid
            ' also makes fp_SaveFS and FindID return early.
            gridAssignFS.DataSource = ""
            gridAssignFS.DataBind()
            gridAssignFS.Enabled = False
            Try
                ' A VWBY query value comes from a parent page and preselects the view and the
                ' schedule ID, which fills the grid at once.
                If Not Request.QueryString("VWBY") Is Nothing Then
                    fp_HandleParentPageClick()
                End If


                If Not Page.PreviousPage Is Nothing Then
                End If
            Catch ex As Exception

            End Try


            ' Attributes are added once; controls keep them across postbacks through view state.
            fp_SetControlAttributes()
        End If
    End Sub
#End Region

#Region "Get Project Security"


    ''' <summary>
    ''' Starts with every permission granted and narrows them only when security is on, parsing a
    ''' pipe-separated string of single-digit flags into 16 slots, of which slots 0, 1 and 11 are
    ''' read.
    ''' </summary>
    Private Sub fp_GetProjectSecurity(ByVal UID As String)

        Dim arrSecSettings(16 - 1) As Byte
        Session("AllowToUse_ProjThruAssign") = True
        Session("AllowUpdate_ProjThruAssign") = True
        Session("AccessToDetailTab_ProjThruAssign") = True


        Dim i As Int16
        For i = 0 To 16 - 1
            ' Each slot defaults to 1 (allowed), so flags missing from a short settings string
            ' count as granted.
            arrSecSettings(i) = CType("1", Byte)
        Next

        Dim strSettings As String
        If Session("gb_SecurityOn") = True Then
            strSettings = gf_GetSecuritySettings(16, UID, CType(Session("cnGlobal"), OleDbConnection), True)

            ' Empty entries become 1. Replace does not catch overlapping matches, so runs of pipes
            ' take more than one pass: "|0|||1|" becomes "|0|1||1|" and then "|0|1|1|1|".
            strSettings = strSettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            ' Mid drops both the first and the last character: "|0|1|1|" (length 7) becomes
            ' "0|1|1", leaving the digits at even positions.
            If Left(strSettings, 1) = "|" Then
                strSettings = Mid(strSettings, 2, strSettings.Length - 2)
            End If

            Dim intArrayCount As Int16

            ' Stepping by 2 assumes one-character flags with single pipes between them; for
            ' "0|1|1" it reads positions 0, 2 and 4, giving slots 0, 1 and 2 the values 0, 1 and
            ' 1.
            For i = 0 To Len(Trim(strSettings)) - 1 Step 2
                Try
                    ' Presetting 1 means a character that fails Byte conversion leaves that slot
                    ' allowed; once the count passes 15, both assignments throw and are caught, so
                    ' extra flags are dropped.
                    arrSecSettings(intArrayCount) = CType("1", Byte)
                Catch
                End Try
                Try
                    arrSecSettings(intArrayCount) = CType(strSettings.Substring(i, 1), Byte)
                Catch

                End Try
                intArrayCount += 1
            Next

            ' Slot 0 controls access to the page; when it is 0 the message is written and
            ' Response.End stops the request.
            If arrSecSettings(0) = 0 Then
                Session("AllowToUse_ProjThruAssign") = False
            End If
            If Session("AllowToUse_ProjThruAssign") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            ' Slot 1 controls saving assignments, which fp_ImplementSecurity applies to both Save
            ' controls.
            If arrSecSettings(1) = 0 Then
                Session("AllowUpdate_ProjThruAssign") = False
            End If
            ' Slot 11 sets a session flag that nothing in this page reads.
            If arrSecSettings(11) = 0 Then
                Session("AccessToDetailTab_ProjThruAssign") = False
            End If
        End If

    End Sub

#End Region

#Region "Implement Security"

    ''' <summary>
    ''' Called again from fp_Set_Grid and txtAssignFS_TextChanged, so the Save controls follow the
    ''' session flag after those postbacks.
    ''' </summary>
    Private Sub fp_ImplementSecurity()
        cmdSaveFS.Enabled = CType(Session("AllowUpdate_ProjThruAssign"), Boolean)
        lnkSaveFS.Enabled = CType(Session("AllowUpdate_ProjThruAssign"), Boolean)
    End Sub

#End Region

#Region "Handle Parent Page Click"

    ''' <summary>
    ''' Maps the VWBY values SFS, EFS, Budget and Estimate to combo indexes 0 to 3. The grid is
    ''' filled before the lookup list and label are rebuilt, and prevpage is set so Close shuts the
    ''' window. Any other value changes nothing.
    ''' </summary>
    Public Sub fp_HandleParentPageClick()
        Try
            Dim vb As String

            vb = Request.QueryString("VWBY")
            If vb = "SFS" Then
                Set_ComboSelectedItems(Request.QueryString("SchdlID"), 0)

                fp_Handle_List()
                Session("prevpage") = "../FeeSchedule/servicefeeschedule.aspx"
            ElseIf vb = "EFS" Then
                Set_ComboSelectedItems(Request.QueryString("SchdlID"), 1)

                fp_Handle_List()
                Session("prevpage") = "../FeeSchedule/expensefeeschedule.aspx"
            ElseIf vb = "Budget" Then
                Set_ComboSelectedItems(Request.QueryString("SchdlID"), 2)

                fp_Handle_List()
                Session("prevpage") = "../Budget/Budget.aspx"
            ElseIf vb = "Estimate" Then
                Set_ComboSelectedItems(Request.QueryString("SchdlID"), 3)

                fp_Handle_List()
                Session("prevpage") = "../Estimate/Estimate.aspx"
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Handle List"

    ''' <summary>
    ''' Rebuilds the lookup list and the label for the current view; failures are dropped without a
    ''' message.
    ''' </summary>
    Public Sub fp_Handle_List()

        Try
            fp_FillAjaxList()
            fp_ToggleLabels()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Set Combo Selected Items"

    ''' <summary>
    ''' Selects the view, puts the schedule ID into the text box and fills the grid. Budget and
    ''' estimate IDs may carry status text after a pipe, so only the trimmed first part is kept:
    ''' "B100 || Open" gives "B100".
    ''' </summary>
    Public Sub Set_ComboSelectedItems(ByVal SCHDLID As String, ByVal Index As Int16)
        Try
            cmbViewBy.SelectedIndex = Index
            Select Case Index
                Case 0
                    txtAssignFS.Text = SCHDLID
                Case 1
                    txtAssignFS.Text = SCHDLID
                Case 2
                    txtAssignFS.Text = SCHDLID.Trim.Split("|")(0).Trim
                Case 3
                    txtAssignFS.Text = SCHDLID.Trim.Split("|")(0).Trim

            End Select

            ' Sorting on Assign descending lists the projects already tied to this schedule first;
            ' fp_UpdateDtableFields applies this to the data view.
            Session("dvSortFld") = "Assign DESC"
            ' fp_SaveSettings reads the ID from Session("ScheduleID"), not from the text box.
            Session("ScheduleID") = txtAssignFS.Text
            fp_PopulateGrid(gridAssignFS.CurrentPageIndex)

        Catch ex As Exception

        End Try


    End Sub

#End Region

#Region "Set Control Client side Attributes"

    ''' <summary>
    ''' Adds client-side behaviour: rollover images, help links and the schedule lookup box.
    ''' </summary>
    Public Sub fp_SetControlAttributes()

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

        cmdSaveFS.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSaveFS.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/management/assign.htm',false)")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/management/assign.htm',false)")

        ' Typing clears the box when it holds a '[' and then calls the client GetItems function;
        ' browser autocomplete is turned off.
        txtAssignFS.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtAssignFS.Attributes.Add("autocomplete", "off")
        txtAssignFS.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtAssignFS')")

        ' Hidden2 is set to 1 by the list image's click script; the next focus on the box then
        ' posts back with the box as event target.
        txtAssignFS.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtAssignFS','');")
        imgListSchdlID.Attributes.Add("onclick", "javascript:SetList('txtAssignFS','cmbViewBy');document.getElementById('Hidden2').value=1;")
        imgListSchdlID.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListSchdlID.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
    End Sub

#End Region

#Region "fp_FillSFSAjaxTable"

    ''' <summary>
    ''' Same lookup-list build as fp_FillAjaxList, called under this name from Page_Load.
    ''' </summary>
    Public Sub fp_FillSFSAjaxTable()
        fp_FillAjaxList()
    End Sub

#End Region

#Region "fp_Set_Grid"

    ''' <summary>
    ''' Used when the view changes. The old schedule ID belongs to a different ID column, so the
    ''' text box and grid are cleared, VirtualItemCount is set to zero, and the list and label are
    ''' rebuilt for the new view.
    ''' </summary>
    Public Sub fp_Set_Grid()
        fp_ImplementSecurity()
        txtAssignFS.Text = ""
        gridAssignFS.VirtualItemCount = 0
        gridAssignFS.DataSource = Nothing
        gridAssignFS.DataBind()
        fp_Handle_List()
    End Sub

#End Region

#Region " Change Grid to Show selected number of rows per page "

    ''' <summary>
    ''' Any change of page size returns to the first page. The grid is refetched only if it already
    ''' shows rows, so an empty grid stays empty until a schedule is chosen.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        Try
            gridAssignFS.CurrentPageIndex = 0
            gridAssignFS.PageSize = CInt(ddRows.SelectedValue)
            If gridAssignFS.Items.Count > 0 Then
                fp_PopulateGrid(gridAssignFS.CurrentPageIndex)
                gridAssignFS.SelectedIndex = -1
            Else
                Exit Sub
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "GridAssignFS Page Index Changed"

    ''' <summary>
    ''' Reuses the SQL saved by the latest populate, sort or Find, so a page change keeps the filter
    ''' and order and fetches just the new page at the size set in ddRows.
    ''' </summary>
    Protected Sub gridAssignFS_PageIndexChanged(ByVal source As System.Object, _
            ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridAssignFS.PageIndexChanged
        Try
            gridAssignFS.CurrentPageIndex = e.NewPageIndex
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CType(Session("fs_AssignFS_SQL"), String), CType(e.NewPageIndex, Int16), CShort(ddRows.SelectedValue), CType(Session("MaximumRecords"), Integer), False)

            fp_UpdateDtableFields(dt)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Sort Grid"

    ''' <summary>
    ''' Clicking the same column again switches the direction, and a new column starts ascending.
    ''' For ProjectName: the first click gives "ProjectName ASC", fp_UpdateDtableFields records ASC,
    ''' and the second click gives "ProjectName DESC".
    ''' </summary>
    Private Sub gridAssignFS_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridAssignFS.SortCommand
        Try
            Dim sorting As String
            If Session("fs_AssignFSLastSortField") = e.SortExpression.ToString Then
                If Session("fs_AssignFSLastSortOrder") = "ASC" Then
                    sorting = e.SortExpression.ToString & " DESC"
                    Session("fs_AssignFSLastSortOrder") = "DESC"
                Else
                    sorting = e.SortExpression.ToString & " ASC"
                    Session("fs_AssignFSLastSortOrder") = "ASC"
                End If
            Else
                sorting = e.SortExpression.ToString & " ASC"
            End If
            Session("AssignFSSortField") = e.SortExpression.ToString()
            Session("ProjSortField") = e.SortExpression.ToString()
            ' The Find button caption names the field FindID will search, which is ProjSortField;
            ' other columns leave the caption as it was.
            Select Case CType(Session("ProjSortField"), String)
                Case ("ProjectID")
                    cmdFind.Text = "Find ID"
                Case ("ProjectName")
                    cmdFind.Text = "Find ProjectName"
                Case ("ClientID")
                    cmdFind.Text = "Find ClientID"
                Case ("ProjectConType")
                    cmdFind.Text = "Find ContractType"
            End Select
            ' FindID uses fs_projOrderBy ahead of the ORDER BY loaded in Page_Load, so a search
            ' keeps the last column clicked.
            Session("fs_projOrderBy") = " ORDER BY " & sorting
            Session("dvSortFld") = sorting
            ' The SQL is rebuilt from the saved select and any Find filter, and the current page
            ' index is kept.
            Session("fs_AssignFS_SQL") = Session("fs_AssignFSSelect") & Session("fs_AssignFSWhere") & Session("fs_projOrderBy") & ";"

            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CType(Session("fs_AssignFS_SQL"), String), CType(gridAssignFS.CurrentPageIndex, Int16), CShort(ddRows.SelectedValue), CType(Session("MaximumRecords"), Integer), False)

            ' Stored after the fetch so the next click can tell whether the same column was
            ' clicked again.
            Session("fs_AssignFSLastSortField") = e.SortExpression.ToString
            gridAssignFS.SelectedIndex = -1
            'Save last sort field.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AssgnFS_GRID_SORTFLD", sorting, True, Session("gs_UserID").ToUpper)

            ' dvSortFld was set to the same sort text, so the data view orders the fetched page
            ' the way the SQL did.
            fp_UpdateDtableFields(dt)
        Catch

        End Try
    End Sub

#End Region

#Region "Update dt fields"

    ''' <summary>
    ''' Adds an Assign column set to 1 where the row's ID column for the current view (FSID,
    ''' FSExpID, BudgetID or EstimateID) matches the text box and 0 otherwise, then sorts the view
    ''' and binds the grid.
    ''' </summary>
    Public Sub fp_UpdateDtableFields(ByRef dt As DataTable)

        Try
            ' The check keeps repeated calls on the same table from adding the column twice, which
            ' DataColumnCollection.Add rejects.
            If Not dt.Columns.Contains("Assign") Then
                dt.Columns.Add("Assign", System.Type.GetType("System.Int32"))
            End If
            For I As Integer = 0 To dt.Rows.Count - 1
                Select Case cmbViewBy.SelectedIndex
                    Case 0
                        ' Both sides are trimmed, and a DBNull cell turns into an empty string, so
                        ' while the box is empty, projects with no ID get 1.
                        If dt.Rows(I).Item("FSID").ToString.Trim = txtAssignFS.Text.Trim Then
                            dt.Rows(I).Item("Assign") = 1
                        Else
                            dt.Rows(I).Item("Assign") = 0
                        End If
                    Case 1
                        If dt.Rows(I).Item("FSExpID").ToString.Trim = txtAssignFS.Text.Trim Then
                            dt.Rows(I).Item("Assign") = 1
                        Else
                            dt.Rows(I).Item("Assign") = 0
                        End If
                    Case 2
                        If dt.Rows(I).Item("BudgetID").ToString.Trim = txtAssignFS.Text.Trim Then
                            dt.Rows(I).Item("Assign") = 1
                        Else
                            dt.Rows(I).Item("Assign") = 0
                        End If
                    Case 3
                        If dt.Rows(I).Item("EstimateID").ToString.Trim = txtAssignFS.Text.Trim Then
                            dt.Rows(I).Item("Assign") = 1
                        Else
                            dt.Rows(I).Item("Assign") = 0
                        End If

                End Select

            Next

            With dt
                Dim dv As DataView = .DefaultView

                ' IIf evaluates both arguments, so the settings lookup runs even when the session
                ' already has a sort value.
                Session("dvSortFld") = IIf(IsNothing(Session("dvSortFld")), gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AssgnFS_GRID_SORTFLD", "projectID", True, Session("gs_UserID").ToUpper), Session("dvSortFld"))

                ' A sort text with no direction gets DESC: "ProjectID" becomes "ProjectID DESC".
                ' The direction word is copied to LastSortOrder, and the sort handler toggles from
                ' it.
                If Session("dvSortFld").ToString.Split(" ").Length > 1 Then
                    Session("fs_AssignFSLastSortOrder") = Session("dvSortFld").ToString.Split(" ")(1)
                Else
                    If Session("dvSortFld").ToString.Split(" ").Length <= 1 Then
                        Session("dvSortFld") = Session("dvSortFld") & " DESC"
                        Session("fs_AssignFSLastSortOrder") = Session("dvSortFld").ToString.Split(" ")(1)
                    End If
                End If
                ' DataView.Sort reorders only the rows of the page already fetched.
                dv.Sort = Session("dvSortFld")
                BindGrid_FS(gridAssignFS, dv)
            End With
        Catch ex As Exception

        Finally
        End Try

    End Sub


#End Region

#Region "BindGrid"

    ''' <summary>
    ''' Resets DataSource before setting it to the view, then binds.
    ''' </summary>
    Public Sub BindGrid_FS(ByRef grid As System.Web.UI.WebControls.DataGrid, ByRef dv As DataView)

        grid.DataSource = Nothing
        grid.DataSource = dv
        grid.DataBind()

    End Sub

#End Region

#Region "Close_Image Click"

    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        ' prevpage is set only when a parent page opened this one, so closing shuts the browser
        ' window; otherwise the client is sent home.
        If Not Session("prevpage") Is Nothing Then

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project_Assign), "Alert Message", "<script language=Javascript> window.close(); </script>")


        Else
            fp_NavigateToHome()
        End If
    End Sub

#End Region

#Region "Close_Link Click"

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        If Not Session("prevpage") Is Nothing Then

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project_Assign), "Alert Message", "<script language=Javascript> window.close(); </script>")

        Else
            fp_NavigateToHome()
        End If
    End Sub

#End Region

#Region "SaveFS_Image (Button) Click"

    Protected Sub cmdSaveFS_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSaveFS.Click


        ' With no schedule ID there is nothing to assign to, so the click is ignored.
        If Not txtAssignFS.Text = "" Then

            fp_SaveFS()
        End If

    End Sub

#End Region

#Region "Open_Link_Client Click"

    ''' <summary>
    ''' Link form of the Save button with the same empty-ID guard.
    ''' </summary>
    Protected Sub lnkSaveFS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveFS.Click
        If Not txtAssignFS.Text = "" Then
            fp_SaveFS()
        End If
    End Sub

#End Region

#Region "View by ComboBox SelectedIndexChanged"

    ''' <summary>
    ''' The view decides which project column is matched, so any change resets the grid and lookup
    ''' list.
    ''' </summary>
    Protected Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        fp_Set_Grid()

    End Sub

#End Region

#Region "ScheduleID TextBox TextChanged"

    ''' <summary>
    ''' Raised on a postback when the box text changed, including one started by the focus script.
    ''' Blank text leaves the grid as it was.
    ''' </summary>
    Protected Sub txtAssignFS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAssignFS.TextChanged
        Try
            fp_ImplementSecurity()
            If Not txtAssignFS.Text.Trim = "" Then
                ' This ID is saved as the schedule that fp_SaveSettings writes.
                Session("ScheduleID") = txtAssignFS.Text


                fp_PopulateGrid(gridAssignFS.CurrentPageIndex)

            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "Navigate To Home"

    ''' <summary>
    ''' On Error Resume Next lets the script registration go ahead even if clearing the session key
    ''' fails.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        On Error Resume Next
        Session("ScheduleID") = Nothing
        Session.Remove("ScheduleID")

        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project_Assign), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

#End Region

#Region "Toggle Labels"

    ''' <summary>
    ''' Label text follows the combo items, with indexes 2 and 3 using the budget and estimate
    ''' custom labels.
    ''' </summary>
    Private Sub fp_ToggleLabels()

        Try
            Select Case cmbViewBy.SelectedIndex
                Case 0
                    lblSFS.Text = "SFS"

                Case 1
                    lblSFS.Text = "EFS"
                Case 2
                    lblSFS.Text = CType(Session("Budget_CustomLabel"), String)
                Case 3
                    lblSFS.Text = CType(Session("Estimate_CustomLabel"), String)

            End Select
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Impement Cutom Labels"


    Private Sub fp_ImplementCustomLabels()
        ' Columns 0 to 2 get project and client custom labels; rebinding applies the new header
        ' text.
        gridAssignFS.Columns.Item(0).HeaderText = (Session("gs_Project_CusLabels_0").ToString)
        gridAssignFS.Columns.Item(1).HeaderText = (Session("gs_Project_CusLabels_0").ToString & " Name")
        gridAssignFS.Columns.Item(2).HeaderText = (Session("Client_CustomLabel").ToString & " Name")
        gridAssignFS.DataBind()
    End Sub


#End Region

#Region "Populate Grid"

    ''' <summary>
    ''' Sets the page and page size, counts the matching projects for custom paging, picks the
    ''' select for the "show assigned" box, saves the select and the full SQL in session for paging,
    ''' sorting and Find, then fetches one page and binds it through fp_UpdateDtableFields.
    ''' </summary>
    Public Sub fp_PopulateGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal NotAllRows As Boolean = False)

        Try
            ' Both branches set CurrentPageIndex to PageNumber.
            If PageNumber = 0 Then
                gridAssignFS.CurrentPageIndex = 0
            Else
                gridAssignFS.CurrentPageIndex = PageNumber
            End If
            gridAssignFS.PageSize = CInt(ddRows.SelectedValue)

            ' The count covers all projects, or with the checkbox ticked only those tied to the
            ' current schedule ID.
            Dim cmdScheduleIDCount As New OleDbCommand(fp_ScheduleID_Count(True, False), CType(Session("cnGlobal"), OleDbConnection))


            Dim liScheduleIDCount As Integer

            ' A DBNull count is treated as 1 so the grid stays enabled.
            If Not IsDBNull(cmdScheduleIDCount.ExecuteScalar()) Then
                liScheduleIDCount = CType(cmdScheduleIDCount.ExecuteScalar(), Integer)
            Else
                liScheduleIDCount = 1
            End If
            cmdScheduleIDCount.Dispose()

            ' With custom paging the pager uses this total: 45 projects at 10 rows per page give 5
            ' pages.
            gridAssignFS.VirtualItemCount = liScheduleIDCount

            Session("liTotalRows") = liScheduleIDCount

            ' With zero rows the grid is shown but disabled, which also makes fp_SaveFS return
            ' early.
            If liScheduleIDCount > 0 Then

                gridAssignFS.Visible = True
                gridAssignFS.Enabled = True
            Else
                gridAssignFS.Visible = True
                gridAssignFS.Enabled = False
            End If

            Dim strSelect As String

            If chkShowAssigned.Checked Then

                strSelect = fp_ScheduleID_Count(False, True)
            Else
                ' "where 1=1" lets FindID append " AND ..." clauses to this select without
                ' checking for an existing WHERE.
                strSelect = "SELECT ProjectID, ProjectName, ClientID,ProjectConType,FSID ,FSExpID,BudgetID,EstimateID FROM Project where 1=1"
            End If
            Dim dt As New DataTable
            Dim OrderBy As String
            Try

                ' The sort and Find handlers rebuild their SQL from this saved select.
                Session("fs_AssignFSSelect") = strSelect

                If Session("fs_AssignFSOrderBy") <> "" Then
                    OrderBy = CType(Session("fs_AssignFSOrderBy"), String)
                Else
                    OrderBy = "  ORDER BY projectID ASC"
                End If

                ' This SQL has no Find filter; the sort handler adds back whatever
                ' Session("fs_AssignFSWhere") still holds.
                Session("fs_AssignFS_SQL") = strSelect & " " & OrderBy & ";"

                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CType(Session("fs_AssignFS_SQL"), String), CType(PageNumber, Int16), CShort(ddRows.SelectedValue), CType(Session("MaximumRecords"), Integer), False)

                fp_UpdateDtableFields(dt)
            Catch ex As Exception
            Finally
                OrderBy = Nothing
                strSelect = Nothing

                liScheduleIDCount = 0
            End Try

        Catch
        End Try
    End Sub

#End Region

#Region "Create ChkList String based on Schedule Id"

    ''' <summary>
    ''' With count set it returns a COUNT query, either over every project or only over those whose
    ''' ID column for the view equals the text box; with Query set it returns the select of those
    ''' assigned projects. Single quotes in the ID are doubled. Otherwise the integer 1 is returned,
    ''' converted to the string "1".
    ''' </summary>
    Private Function fp_ScheduleID_Count(ByVal count As Boolean, ByVal Query As Boolean) As String
        Dim strScheduleID As String = txtAssignFS.Text.Replace("'", "''")

        Select Case cmbViewBy.SelectedIndex

            Case 0
                If count Then
                    Return IIf(chkShowAssigned.Checked = True, "Select COUNT(*) FROM Project where FSID='" & strScheduleID & "'", "Select COUNT(*) FROM Project")
                ElseIf Query = True Then
                    Return "SELECT ProjectID, ProjectName, ClientID,ProjectConType,FSID ,FSExpID,BudgetID,EstimateID FROM Project where FSID='" & strScheduleID & "'"
                End If

            Case 1
                If count Then
                    Return IIf(chkShowAssigned.Checked = True, "Select COUNT(*) FROM Project where FSExpID='" & strScheduleID & "'", "Select COUNT(*) FROM Project")
                ElseIf Query = True Then
                    Return "SELECT ProjectID, ProjectName, ClientID,ProjectConType,FSID ,FSExpID,BudgetID,EstimateID FROM Project where FSExpID='" & strScheduleID & "'"
                End If
            Case 2
                If count Then
                    Return IIf(chkShowAssigned.Checked = True, "Select COUNT(*) FROM Project where BudgetID='" & strScheduleID & "'", "Select COUNT(*) FROM Project")
                ElseIf Query = True Then
                    Return "SELECT ProjectID, ProjectName, ClientID,ProjectConType,FSID ,FSExpID,BudgetID,EstimateID FROM Project where BudgetID='" & strScheduleID & "'"
                End If
            Case 3
                If count Then
                    Return IIf(chkShowAssigned.Checked = True, "Select COUNT(*) FROM Project where EstimateID='" & strScheduleID & "'", "Select COUNT(*) FROM Project")
                ElseIf Query = True Then
                    Return "SELECT ProjectID, ProjectName, ClientID,ProjectConType,FSID ,FSExpID,BudgetID,EstimateID FROM Project where EstimateID='" & strScheduleID & "'"

                End If

        End Select

        Return 1

    End Function


#End Region

#Region "fp_SaveFS"
    ''' <summary>
    ''' Reads the checkbox in each row of the current page and builds two quoted lists of project
    ''' IDs from cell 0, one ticked and one not: P1 ticked, P2 not and O'Neil ticked give
    ''' "'P1','O''Neil'" and "'P2'".
    ''' </summary>
    Private Sub fp_SaveFS()
        Dim strIds As String = String.Empty
        Dim strUNIds As String = String.Empty
        Try

            ' A disabled grid means no schedule results are shown, so nothing is saved.
            If gridAssignFS.Enabled = False Then
                Exit Sub
            End If

            Dim items As Integer = gridAssignFS.Items.Count
            Dim strNew As String = String.Empty
            For i As Integer = 0 To items - 1


                Dim ChkAsn As CheckBox = CType(gridAssignFS.Items(i).FindControl("ChkAsn"), CheckBox)
                ' Rows with no ChkAsn control are left out of both lists.
                If Not ChkAsn Is Nothing Then
                    If ChkAsn.Checked = True Then
                        strIds &= "'" & gridAssignFS.Items(i).Cells(0).Text.Replace("'", "''") & "',"
                    Else
                        strUNIds &= "'" & gridAssignFS.Items(i).Cells(0).Text.Replace("'", "''") & "',"
                    End If

                End If
            Next

            If strIds <> "" Then
                ' TrimEnd removes the trailing comma so each list fits straight into an IN (...)
                ' clause.
                strIds = strIds.TrimEnd(",")
            End If
            If strUNIds <> "" Then
                strUNIds = strUNIds.TrimEnd(",")
            End If
            fp_SaveSettings(strIds, strUNIds)

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "fp_SaveSettings"

    ''' <summary>
    ''' Runs two updates against the session connection. First it clears the view's ID column for
    ''' unticked projects, but only where it still equals this schedule, so projects tied to another
    ''' schedule are left alone. Then it sets the column to this schedule for ticked projects.
    ''' </summary>
    Private Sub fp_SaveSettings(ByVal selectedPIDS As String, ByVal unSelectedPIDS As String)

        Dim updateCommand As New OleDbCommand

        updateCommand.Connection = CType(Session("cnGlobal"), OleDbConnection)
        Dim strSqlUpdate As String = ""

        Try
            If unSelectedPIDS.Length > 0 Then

                strSqlUpdate = "update Project"

                Select Case cmbViewBy.SelectedIndex

                    ' The integer index is compared with these string labels after VB converts
                    ' them to numbers.
                    Case "0"

                        strSqlUpdate = strSqlUpdate & " " & "SET FSID=NULL WHERE FSID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "' and ProjectID IN(" & unSelectedPIDS & ")"

                    Case "1"
                        strSqlUpdate = strSqlUpdate & " " & "set FSExpID=NULL WHERE FSExpID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "' and ProjectID IN(" & unSelectedPIDS & ")"

                    Case "2"
                        strSqlUpdate = strSqlUpdate & " " & "set BudgetID=NULL WHERE BudgetID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "' and ProjectID IN(" & unSelectedPIDS & ")"

                    Case "3"
                        strSqlUpdate = strSqlUpdate & " " & " set EstimateID=NULL WHERE EstimateID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "' and ProjectID IN(" & unSelectedPIDS & ") "

                End Select

                updateCommand.CommandText = strSqlUpdate
                updateCommand.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ' If clearing fails, the assigning update is skipped so the two steps are not
            ' half-applied, and the user gets an alert.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project_Assign), "Alert Message", "<script language=Javascript> alert('The assignments could not be saved. Please try again.'); </script>")
            Exit Sub
        End Try

        Try


            If selectedPIDS.Length > 0 Then

                strSqlUpdate = "update Project"
                Select Case cmbViewBy.SelectedIndex

                    Case "0"

                        strSqlUpdate = strSqlUpdate & " " & "set FSID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "'"

                    Case "1"
                        strSqlUpdate = strSqlUpdate & " " & "set FSExpID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "'"

                    Case "2"
                        strSqlUpdate = strSqlUpdate & " " & "set BudgetID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "'"

                    Case "3"
                        strSqlUpdate = strSqlUpdate & " " & " set EstimateID='" & Replace(CType(Session("ScheduleID"), String), "'", "''") & "'"

                End Select

                ' Ticked projects get the schedule ID whatever they held before.
                strSqlUpdate = strSqlUpdate & " WHERE ProjectID IN(" & selectedPIDS & ")"

                updateCommand.CommandText = strSqlUpdate
                updateCommand.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project_Assign), "Alert Message", "<script language=Javascript> alert('The assignments could not be saved. Please try again.'); </script>")
        Finally
            updateCommand = Nothing
        End Try
    End Sub

#End Region

#Region "fp_FillViewByCombo"

    ''' <summary>
    ''' The order here sets indexes 0 to 3, which every Select Case on cmbViewBy in this page
    ''' depends on.
    ''' </summary>
    Private Sub fp_FillViewByCombo()
        cmbViewBy.Items.Clear()
        cmbViewBy.Items.Add("SFS")
        cmbViewBy.Items.Add("EFS")

        cmbViewBy.Items.Add(Session("Budget_CustomLabel"))
        cmbViewBy.Items.Add(Session("Estimate_CustomLabel"))

        If Not Session("index") Is Nothing Then
        End If

    End Sub

#End Region

#Region "fp_FillAjaxList"

    ''' <summary>
    ''' Stores the selected item and reloads Session("AssignTableAjax") with the active IDs for the
    ''' current view. Fee schedules are read from their own tables, and budgets and estimates from
    ''' the Budget table.
    ''' </summary>
    Private Sub fp_FillAjaxList()

        Try
            Session("ViewBy") = cmbViewBy.SelectedItem


            Select Case cmbViewBy.SelectedIndex

                Case 0
                    fp_Build_ddTables("FeeSchedule", True, UCase(Session("gs_UserID")), CType(Session("MaximumRecords"), Integer), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDbConnection))

                Case 1

                    fp_Build_ddTables("FeeScheduleExp", True, UCase(Session("gs_UserID")), CType(Session("MaximumRecords"), Integer), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDbConnection))

                Case 2
                    fp_Build_ddTables("Budget", False, UCase(Session("gs_UserID")), CType(Session("MaximumRecords"), Integer), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDbConnection))

                Case 3
                    fp_Build_ddTables("BudgetEst", False, UCase(Session("gs_UserID")), CType(Session("MaximumRecords"), Integer), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDbConnection))

            End Select
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "fp_Build_ddTables"

    ''' <summary>
    ''' Builds a one-column "ID" table of active records, each row joining the ID, name and status
    ''' with pipes, and stores it in Session("AssignTableAjax"). Budgets and estimates share the
    ''' Budget table and differ by IsEstimate.
    ''' </summary>
    Private Sub fp_Build_ddTables(ByVal pTableName As String, ByVal FiltersOn As Boolean, ByVal pUserID As String, ByVal MaxRecords As Integer, ByVal pDataProvider As String, ByRef CN As OleDbConnection)

        Dim strSelect As String = String.Empty
        Dim dt As New DataTable

        Try

            Select Case pTableName.ToUpper

                Case ("FEESCHEDULE")
                    ' Jet SQL has no two-argument ISNULL, so nulls are replaced with
                    ' IIF(ISNULL(x),'',x); other providers use ISNULL(x,''). A null name or status
                    ' then still yields a row instead of a null ID.
                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strSelect = "SELECT FSID + '||' + IIF(ISNULL(FSNAME),'',FSNAME) + '||' + IIF(ISNULL(Status),'',Status) as ID FROM FeeSchedule where status <> 'InActive' "
                    Else
                        ' Outside Jet the first separator has spaces, "S1 || Std ||Active", which
                        ' is why Set_ComboSelectedItems trims the part before the first pipe.
                        strSelect = "SELECT FSID + ' || ' + ISNULL(FSNAME,'') + '||' + ISNULL(Status,'') as ID FROM FeeSchedule where status <> 'InActive' "
                    End If

                    dt = gf_GetDataTable(CN, strSelect, 0, 10, MaxRecords, True)

                    Session("AssignTableAjax") = dt

                Case ("FEESCHEDULEEXP")
                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strSelect = "SELECT FSExpID + '||' + IIF(ISNULL(FSNAME),'',FSNAME)  + '||' + IIF(ISNULL(Status),'',Status) as ID FROM FeeScheduleExp where status <> 'InActive' "
                    Else
                        strSelect = "SELECT FSExpID + ' || ' + ISNULL(FSNAME,'')  + '||' + ISNULL(Status,'') as ID FROM FeeScheduleExp where status <> 'InActive' "
                    End If

                    dt = gf_GetDataTable(CN, strSelect, 0, 10, MaxRecords, True)
                    Session("AssignTableAjax") = dt

                Case ("BUDGET")
                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strSelect = "SELECT  BudgetID + '||' + IIF(ISNULL(Status),'',Status) as ID FROM Budget where status <> 'InActive' "
                        strSelect = strSelect & " and IsEstimate=0 "
                    Else
                        strSelect = "SELECT BudgetID + ' || ' + ISNULL(Status,'') as ID FROM Budget where status <> 'InActive' "
                        strSelect = strSelect & " and IsEstimate=0 "
                    End If

                    dt = gf_GetDataTable(CN, strSelect, 0, 10, MaxRecords, True)

                    Session("AssignTableAjax") = dt

                Case ("BUDGETEST")
                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strSelect = "SELECT  BudgetID + '||' + IIF(ISNULL(Status),'',Status) as ID FROM Budget where status <> 'InActive' "
                        strSelect = strSelect & " and IsEstimate=-1"
                    Else
                        strSelect = "SELECT BudgetID + ' || ' + ISNULL(Status,'') as ID FROM Budget where status <> 'InActive' "
                        strSelect = strSelect & " and IsEstimate=-1"
                    End If

                    dt = gf_GetDataTable(CN, strSelect, 0, 10, MaxRecords, True)

                    Session("AssignTableAjax") = dt

            End Select

        Catch ex As Exception
        Finally

        End Try

    End Sub

#End Region

#Region "fp_SetControlSizes"

    Private Sub fp_SetControlSizes()


    End Sub

#End Region

    ''' <summary>
    ''' Ticking or clearing the box refetches from the first page, but only when a schedule ID is
    ''' chosen.
    ''' </summary>
    Protected Sub chkShowAssigned_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowAssigned.CheckedChanged
        If Not txtAssignFS.Text = "" Then
            fp_PopulateGrid()
        End If
    End Sub

    ''' <summary>
    ''' Joins the "assigned only" filter with any saved Find filter: view 0, box ticked, ID S1 and a
    ''' search for abc on ProjectName give " AND FSID='S1' AND (ProjectName Like '%abc%')". For an
    ''' index outside 0 to 3 it returns "0".
    ''' </summary>
    Private Function fp_GetPartOfSearchString() As String
        Dim strScheduleID As String = txtAssignFS.Text.Replace("'", "''")
        Select Case cmbViewBy.SelectedIndex
            Case 0
                Return IIf(chkShowAssigned.Checked = True, " AND FSID='" & strScheduleID & "'" & Session("fs_AssignFSWhere"), Session("fs_AssignFSWhere"))
            Case 1
                Return IIf(chkShowAssigned.Checked = True, " AND FSExpID='" & strScheduleID & "'" & Session("fs_AssignFSWhere"), Session("fs_AssignFSWhere"))
            Case 2
                Return IIf(chkShowAssigned.Checked = True, " AND BudgetID='" & strScheduleID & "'" & Session("fs_AssignFSWhere"), Session("fs_AssignFSWhere"))
            Case 3
                Return IIf(chkShowAssigned.Checked = True, " AND EstimateID='" & strScheduleID & "'" & Session("fs_AssignFSWhere"), Session("fs_AssignFSWhere"))
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' A search needs a chosen schedule; the search box is cleared either way.
    ''' </summary>
    Protected Sub cmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        If Not txtAssignFS.Text = "" Then
            FindID()
            txtFind.Text = ""
        End If

        txtFind.Text = ""

    End Sub

    ''' <summary>
    ''' Filters on the column sorted last (projectID by default) with a LIKE on the search text. It
    ''' counts the matches together with the "assigned only" filter, alerts and stops when there are
    ''' none, and otherwise fetches the first page with the same ORDER BY.
    ''' </summary>
    Private Sub FindID()

        Try

            Dim strSearchID As String
            Dim iRowCount As Integer
            If Session("ProjSortField") = "" Then
                Session("ProjSortField") = "projectID"
            End If
            'Do count and get sorted records
            If Not txtFind.Text = "" Then

                ' A disabled grid blocks a search with text, but an empty search still clears the
                ' saved filter.
                If gridAssignFS.Enabled = False Then
                    Exit Sub
                End If
                Session("fs_AssignFSWhere") = " AND (" & Session("ProjSortField") & " Like '%" & txtFind.Text.Replace("'", "''") & "%')"
            Else
                ' An empty search removes the filter, so the next fetch lists every project again.
                Session("fs_AssignFSWhere") = ""
            End If

            'Get count
            strSearchID = fp_GetPartOfSearchString()

            ' "Where 1 = 1" allows the " AND ..." parts from fp_GetPartOfSearchString to be
            ' appended unchanged.
            Dim CmdCount As New OleDbCommand("SELECT COUNT(*) FROM project Where 1 = 1 " & strSearchID, CType(Session("cnGlobal"), OleDbConnection))

            Dim liVoucherNoCount As Integer
            If Not IsDBNull(CmdCount.ExecuteScalar()) Then
                liVoucherNoCount = CType(CmdCount.ExecuteScalar(), Integer)
                If liVoucherNoCount = 0 Then
                    ' Disposed here because Exit Sub skips the Dispose at the end.
                    CmdCount.Dispose()
                    Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project_Assign), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
                    Exit Sub
                Else
                    gridAssignFS.VirtualItemCount = liVoucherNoCount
                    ' Prefers the ORDER BY from the last column click and falls back to the one
                    ' from Page_Load, with a space added before it.
                    Session("fs_AssignFS_SQL") = Session("fs_AssignFSSelect") & Session("fs_AssignFSWhere") & IIf(Session("fs_projOrderBy") <> "", Session("fs_projOrderBy"), " " & Session("fs_AssignFSOrderBy")) & ";"
                    gridAssignFS.CurrentPageIndex = 0
                    dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CType(Session("fs_AssignFS_SQL"), String), CType(0, Int16), CShort(ddRows.SelectedValue), CType(Session("MaximumRecords"), Integer), False)

                    fp_UpdateDtableFields(dt)

                End If
            Else
                ' A DBNull count sets the pager to one row and shows the no-data alert without
                ' refetching.
                iRowCount = 1
                gridAssignFS.VirtualItemCount = iRowCount
                gridAssignFS.SelectedIndex = -1
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project_Assign), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
            End If

            CmdCount.Dispose()
        Catch ex As Exception
        End Try

    End Sub


End Class
