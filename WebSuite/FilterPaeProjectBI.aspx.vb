Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls
Partial Class FilterPaeProjectBI
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the page of project rows bound to gridProject. It is reassigned by Page_Load and by
    ''' the page-change handler. The sort handler declares its own local table instead.
    ''' </summary>
    Dim dt As New DataTable

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page runs only when the stored session ID matches the current session. Otherwise it
        ' writes a message and Response.End stops all further processing, including the first-load
        ' setup below.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            ' Security runs before any query because it sets giProject_SkipEmployeeControl, which
            ' decides below whether the project list is narrowed to the user's controlled
            ' projects.
            fp_GetProjectSecurity(Session("gs_UserID").ToString)
            cmdSaveProjFilters.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/saveglow.gif')")
            cmdSaveProjFilters.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/save.gif')")
            cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/closeglow.gif')")
            cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/close.gif')")
            Dim lscmdString As String
            Dim lscmd As OleDbCommand
            Dim lsValue As Integer
            lscmdString = "SELECT COUNT(*) FROM Project "

            ' The same employee-control join is built in three handlers, and the count, first-page
            ' and paging queries must stay identical. Otherwise VirtualItemCount and the rows
            ' shown would disagree. Single quotes in the user ID are doubled so that the ID stays
            ' one SQL string literal.
            If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                lscmdString += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID").ToString().Replace("'", "''") & "') EC "
                lscmdString += "ON Project.ProjectID = EC.ControlID "
            End If
            lscmdString += "WHERE ProjectStatus = 'Active';"

            lscmd = New OleDbCommand(lscmdString, Session("cnGlobal"))

            ' A DBNull result falls back to 1, so the grid's virtual count is never built from a
            ' null.
            If IsDBNull(lscmd.ExecuteScalar) = False Then
                lsValue = CType(lscmd.ExecuteScalar, Integer)
            Else
                lsValue = 1
            End If
            lscmd.Dispose()
            ' With custom paging the grid takes its pager size from VirtualItemCount rather than
            ' from the rows bound. For example, 250 active projects at 100 per page give three
            ' pages.
            gridProject.VirtualItemCount = lsValue

            lscmdString = "SELECT ProjectID, ProjectName FROM Project "

            If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                lscmdString += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID").ToString().Replace("'", "''") & "') EC "
                lscmdString += "ON Project.ProjectID = EC.ControlID "
            End If

            lscmdString += "WHERE ProjectStatus = 'Active' ORDER BY ProjectID;"

            dt.BeginLoadData()
            ' Loads page 0 with 100 rows, capped by the session's MaximumRecords setting.
            dt = gf_GetDataTable(Session("cnGlobal"), lscmdString, 0, 100, Session("MaximumRecords"), True)
            dt.EndLoadData()
            gridProject.DataSource = dt
            gridProject.DataBind()
            ' Clearing the visited-page list before fp_LoadFilters makes the first page read its
            ' checkboxes from the stored settings rather than from session copies left by an
            ' earlier visit.
            Session("FilterPageList") = ""
            fp_LoadFilters()
            ' The heading uses the customer-defined project label held in session, for example
            ' "Job Filters" when that label is "Job".
            Label1.Text = Session("gs_Project_CusLabels_0").ToString() + " Filters"
        End If


    End Sub

    Private Sub LinkReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkReturn.Click
        Try
            Me.MaintainScrollPositionOnPostBack = False

            ' When the filter window was opened from the navigator, it is closed in place and its
            ' opener's status bar shows the last save result. Any other caller is sent back to
            ' ReturnURL. The flag is cleared so a later visit is not treated as a navigator popup.
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPaeProjectBI), "1", "<script language=Javascript>window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "'; window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPaeProjectBI), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub

    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Try
            Me.MaintainScrollPositionOnPostBack = False
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPaeProjectBI), "1", "<script language=Javascript>window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "';window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPaeProjectBI), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub

    ''' <summary>
    ''' Makes text fit inside a single-quoted JavaScript string. Backslashes are escaped first so
    ''' the backslashes added by later replacements are not doubled. For example, O'Neil becomes
    ''' O\'Neil, and "&lt;" becomes \x3c so the text cannot close the surrounding script block.
    ''' </summary>
    Private Function fp_JsEncode(ByVal sText As String) As String
        Return sText.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("<", "\x3c")
    End Function


#Region "PROJECT FILTER"
    ' Reads the stored Project filters and sets respective Checkboxes to checked state
    Private Sub fp_LoadFilters(Optional ByVal IsSession As Boolean = False, Optional ByVal PageNumber As String = "")
        ' A page's checkbox states come from its session copy only when IsSession is set and that
        ' page number is already in FilterPageList. Every other case reads the user's saved
        ' PROJ_FILTERS setting from the database.
        Dim lbNewPage As Boolean = True
        Dim lsChkBoxSuffix As String = String.Empty
        If IsSession Then
            If Session("FilterPageList") <> "" Then
                ' Wrapping both list and page in semicolons matches whole entries only. With list
                ' "1;10", page "1" finds ";1;" in ";1;10;", while page "0" finds nothing.
                If (";" & Session("FilterPageList") & ";").IndexOf(";" & PageNumber & ";") >= 0 Then
                    lbNewPage = False
                Else
                    lbNewPage = True
                End If
            Else
                lbNewPage = True
            End If
        Else
            lbNewPage = True
        End If

        Dim li_Count As Integer = gridProject.Items.Count
        Dim rsDB As OleDbConnection
        Dim lsModule As String
        Dim lsSettings As String

        If lbNewPage Then
            rsDB = Session("cnGlobal")
            lsModule = "PROJ_FILTERS"
            lsSettings = gf_GetSettings(rsDB, lsModule, "", True, UCase(Session("gs_UserID")))
        Else
            ' This session value was written by fp_SaveFilters as a comma list of quoted project
            ' IDs, such as 'P1','P7'.
            lsSettings = Session("ProjFilter_" + PageNumber)
        End If

        If lsSettings <> "" Then

            'load the filters
            For li_Loop As Integer = 0 To li_Count - 1
                Dim lsprojectID As String = gridProject.Items(li_Loop).Cells(1).Text & ""
                ' The IDs are looked up with their quotes, so ID 12 does not match inside '112'.
                If lsprojectID <> "" AndAlso lsSettings.IndexOf("'" & lsprojectID & "'") >= 0 Then
                    Dim lschkSelect As CheckBox
                    ' Row checkboxes are found by their generated unique IDs, which here are the
                    ' row index plus 2, zero-padded to two digits. Row 0 gives ctl02, row 7 gives
                    ' ctl09 and row 8 gives ctl10. fp_SaveFilters uses the same mapping.
                    If li_Loop < 8 Then
                        lsChkBoxSuffix = 0 & CType(li_Loop + 2, String)
                        lschkSelect = Me.FindControl("gridProject$ctl" & lsChkBoxSuffix & "$chkProj")
                    Else
                        lschkSelect = Me.FindControl("gridProject$ctl" & CType(li_Loop + 2, String) & "$chkProj")
                    End If
                    If lschkSelect IsNot Nothing Then
                        lschkSelect.Checked = True
                    End If
                End If

            Next
        End If

    End Sub

    Private Sub lnkSaveProjFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSaveProjFilters.Click
        fp_SaveFilters()
    End Sub

    Private Sub cmdSaveProjFilters_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSaveProjFilters.Click
        fp_SaveFilters()
    End Sub

    ''' <summary>
    ''' With IsSession set, only the current page's selections are kept in session, as when paging
    ''' away. Otherwise all visited pages are merged with stored selections and written back to
    ''' PROJ_FILTERS.
    ''' </summary>
    Private Sub fp_SaveFilters(Optional ByVal IsSession As Boolean = False, Optional ByVal PageNumber As String = "")
        Try
            Dim lsFilterStr As String = String.Empty
            Dim lsShownStr As String = String.Empty
            Dim lsChkBoxSuffix As String = String.Empty
            Dim li_Count As Integer = gridProject.Items.Count
            For li_Loop As Integer = 0 To li_Count - 1
                Dim lschkSelect As CheckBox
                If li_Loop < 8 Then
                    lsChkBoxSuffix = 0 & CType(li_Loop + 2, String)
                    lschkSelect = Me.FindControl("gridProject$ctl" & lsChkBoxSuffix & "$chkProj")
                Else
                    lschkSelect = Me.FindControl("gridProject$ctl" & CType(li_Loop + 2, String) & "$chkProj")
                End If
                If lschkSelect IsNot Nothing AndAlso lschkSelect.Checked Then
                    ' Checked IDs form the page's filter list, while every ID on the page, checked
                    ' or not, goes into the shown list. That shown list later tells which stored
                    ' selections this visit has overruled.
                    lsFilterStr &= "'" & gridProject.Items(li_Loop).Cells(1).Text & "',"
                End If
                lsShownStr &= "'" & gridProject.Items(li_Loop).Cells(1).Text & "',"
            Next
            If lsFilterStr <> "" Then
                ' Only the filter list loses its trailing comma. The shown list keeps it, because
                ' the lookup below searches for each ID followed by a comma.
                lsFilterStr = lsFilterStr.TrimEnd(",")
            End If

            If PageNumber = "" Then
                ' The page index is converted to text here, so it becomes the key suffix, for
                ' example ProjFilter_0 and ProjShown_0.
                PageNumber = gridProject.CurrentPageIndex
            End If
            Session("ProjFilter_" + PageNumber) = lsFilterStr
            Session("ProjShown_" + PageNumber) = lsShownStr
            ' The page number is appended only once, so the list reads like "0;2;1" in the order
            ' pages were first visited.
            If Session("FilterPageList") <> "" Then
                If (";" & Session("FilterPageList") & ";").IndexOf(";" & PageNumber & ";") >= 0 Then
                Else
                    Session("FilterPageList") += ";" + PageNumber
                End If
            Else
                Session("FilterPageList") += PageNumber
            End If

            If IsSession = False Then
                Dim lsFilterResult As String = String.Empty
                Dim lsShown As String = String.Empty
                ' The session filter lists of all visited pages are concatenated, each followed by
                ' a comma, and empty pages are skipped. For example, pages "0;1" holding 'A','B'
                ' and 'C' give 'A','B','C',.
                Dim lsPageList() As String = Split(Session("FilterPageList"), ";")
                For ls_Index As Int16 = 0 To UBound(lsPageList)
                    If lsFilterResult IsNot Nothing Then
                        If Session("ProjFilter_" + lsPageList(ls_Index)) <> "" Then
                            lsFilterResult += Session("ProjFilter_" + lsPageList(ls_Index)) & ","
                        End If
                    Else
                        If Session("ProjFilter_" + lsPageList(ls_Index)) IsNot Nothing Then
                            lsFilterResult += Session("ProjFilter_" + lsPageList(ls_Index))
                        End If
                    End If
                    lsShown &= Session("ProjShown_" + lsPageList(ls_Index))
                Next
                ' Stored selections of projects on pages not shown in this visit are kept.
                For Each lsStored As String In Split(gf_GetSettings(Session("cnGlobal"), "PROJ_FILTERS", "", True, UCase(Session("gs_UserID"))), ",")
                    ' A stored ID is kept only if no visited page showed it. For example, if 'D'
                    ' is stored and was never on a page seen now, it survives. If 'A' was shown
                    ' but left unchecked, it is dropped.
                    If lsStored <> "" AndAlso lsShown.IndexOf(lsStored & ",") < 0 Then
                        lsFilterResult += lsStored & ","
                    End If
                Next
                ' Drops the trailing comma so the saved setting has the same form as each page
                ' list.
                lsFilterResult = lsFilterResult.TrimEnd(",")

                Dim rsDB As OleDbConnection
                rsDB = Session("cnGlobal")
                ' Writes the merged list as the user's PROJ_FILTERS setting, keyed by the
                ' upper-cased user ID as in the reads.
                gf_WriteSettings(rsDB, "PROJ_FILTERS", lsFilterResult, True, Session("gs_UserID").ToUpper)
            End If


            Label2.Visible = True
            ' Random.Next() is non-negative, so the remainder is 0 to 9 and the last component
            ' falls between 255 and 165 in steps of 10. It is seeded from the page's hash code.
            Label2.ForeColor = Color.FromArgb(0, 0, 0, 255 - (New Random(Me.GetHashCode()).Next() Mod 10) * 10)
            Label2.Text = " Changes Applied Successfully"

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPaeProjectBI), "Alert Message", "<script language=Javascript> window.status= 'Changes Applied Successfully.'; </script>")
        Catch ex As Exception
            Label2.Visible = True
            Label2.Text = " Error Saving Data!"

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPaeProjectBI), "Alert Message", "<script language=Javascript> window.status= 'Error Saving Data!'; </script>")
        End Try
        ' Set after both success and failure, so the return handlers pass the latest result to the
        ' opener's status bar.
        Session("showStatus") = "Project Filters:- " + Label2.Text
    End Sub

    Private Sub gridProject_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridProject.PageIndexChanged
        'we will set the datagrid currentpage index
        fp_SaveFilters(True, gridProject.CurrentPageIndex)
        ' The page being left is saved to session before the index changes, because fp_SaveFilters
        ' keys its entries by CurrentPageIndex.
        gridProject.CurrentPageIndex = e.NewPageIndex
        Dim lscmdString As String
        lscmdString = "SELECT ProjectID, ProjectName FROM Project "
        If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
            lscmdString += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID").ToString().Replace("'", "''") & "') EC "
            lscmdString += "ON Project.ProjectID = EC.ControlID "
        End If
        lscmdString += "WHERE ProjectStatus = 'Active' ORDER BY ProjectID;"

        ' Fetches only the requested page of 100 rows. The first load passes True as the last
        ' argument, and this passes False.
        dt = gf_GetDataTable(Session("cnGlobal"), lscmdString, e.NewPageIndex, 100, Session("MaximumRecords"), False)

        BindGrid(gridProject, dt)
        gridProject.SelectedIndex = -1

        ' The new page takes its session copy if it was visited before, so unsaved ticks survive
        ' paging back and forth. Otherwise it takes the stored settings.
        fp_LoadFilters(True, gridProject.CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' Clicking the same column again flips its direction, while a new column starts ascending. For
    ''' example, two clicks on ProjectName give "ProjectName ASC" and then "ProjectName DESC".
    ''' </summary>
    Private Sub gridProject_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridProject.SortCommand
        Dim lsDirection As String

        If Session("fs_LastSortField") = e.SortExpression.ToString Then
            If Session("fs_LastSortOrder") = "ASC" Then
                lsDirection = e.SortExpression.ToString & " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                lsDirection = e.SortExpression.ToString & " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If
        Else
            lsDirection = e.SortExpression.ToString & " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If

        Session("fs_LastSortField") = e.SortExpression.ToString
        Dim dt As New System.Data.DataTable
        Dim lscmdString As String

        lscmdString = "SELECT ProjectID, ProjectName FROM Project "
        If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
            lscmdString += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID").ToString().Replace("'", "''") & "') EC "
            lscmdString += "ON Project.ProjectID = EC.ControlID "
        End If
        lscmdString += "WHERE ProjectStatus = 'Active' ORDER BY " + lsDirection + ";"

        ' Rebinds from page 0 with a page size of 10. The paging handler and the first load use
        ' 100.
        dt = gf_GetDataTable(Session("cnGlobal"), lscmdString, 0, 10, Session("MaximumRecords"), True)
        gridProject.DataSource = dt
        gridProject.DataBind()
        fp_LoadFilters()
        ' The list is cleared after the load, so checkboxes come from stored settings. Session
        ' copies from earlier pages are then no longer merged by a later save.
        Session("FilterPageList") = ""
    End Sub

    Private Sub gridProject_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridProject.ItemDataBound
        Select Case CType(e.Item.ItemType, ListItemType)
            Case ListItemType.Header
                Dim chkHeader As CheckBox
                If e.Item.FindControl("chkHeader") IsNot Nothing Then
                    chkHeader = e.Item.FindControl("chkHeader")
                    ' The header checkbox calls the client-side selectAllChk with its own client
                    ' ID, the row checkbox ID, the grid ID and 2.
                    chkHeader.Attributes.Add("onclick", "javascript: selectAllChk('" + chkHeader.ClientID + "','chkProj','gridProject',2);")
                End If

        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Builds project permission flags in session from a 16-entry array whose entries default to 1.
    ''' All flags start as allowed, and they are narrowed only when security is on and the user is
    ''' not SUPERVISOR.
    ''' </summary>
    Private Sub fp_GetProjectSecurity(ByVal UID As String)
        Dim lsBinary(15) As Byte
        Dim lsBinaryPerm As String
        Dim liLoop As Int16
        Dim liBPLoop As Int16

        For liLoop = 0 To lsBinary.Length - 1
            lsBinary(liLoop) = "1"
        Next liLoop

        'Default all to true
        Session("AllowToUse_Proj") = True
        Session("AllowUpdate_Proj") = True
        Session("AllowDelete_Proj") = True
        Session("AllowAddNew_Proj") = True
        Session("AllowReadUpdateDeleteAll_Proj") = True
        Session("AllowGroupToUse_Proj") = True
        Session("AllowGroupUpdate_Proj") = True
        Session("AllowGroupDelete_Proj") = True
        Session("AccessToAccTab_Proj") = True
        Session("AllowSetBillingInfo_Proj") = True
        Session("AccessToDetailTab_Proj") = True
        Session("Show_Proj_History") = True
        'Default
        Session("giProject_SkipEmployeeControl") = True

        Try
            If Session("gb_SecurityOn") = True And Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
                'lsBinaryPerm as a string =   10|1|111
                lsBinaryPerm = gf_GetSecuritySettings(16, UID, Session("cnGlobal"), True)

                ' Each empty slot between bars becomes 1. A single Replace pass handles only every
                ' other empty slot in a run, so "|||" gives "|1||" on the first pass and "|1|1|"
                ' on the second.
                lsBinaryPerm = lsBinaryPerm.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|") 'change all empty values to 1 (permitted).

                If Left(lsBinaryPerm, 1) = "|" Then
                    ' Mid drops both the first and last characters, so "|1|0|1|" becomes "1|0|1".
                    lsBinaryPerm = Mid(lsBinaryPerm, 2, lsBinaryPerm.Length - 2)
                End If
                liBPLoop = 0

                ' Stepping by 2 reads the character before each separator, so each permission must
                ' be one character. For "1|0|1" the entries become 1, 0 and 1, and unread entries
                ' keep the default 1.
                For liLoop = 0 To Len(Trim(lsBinaryPerm)) - 1 Step 2
                    Try 'set allowtouse
                        lsBinary(liBPLoop) = CByte("1")
                    Catch 'set allowtouse
                    End Try

                    Try 'set record edit
                        ' Assigning the character converts it to a byte. A character that does not
                        ' convert raises an error that is swallowed, leaving the 1 set just above.
                        lsBinary(liBPLoop) = lsBinaryPerm.Substring(liLoop, 1)
                    Catch 'set record edit
                    End Try
                    liBPLoop += 1
                Next liLoop

                'lsBinary(0)  AllowToUse
                'lsBinary(1)  AllowUpdate
                'lsBinary(2)  AllowDelete
                'lsBinary(3)  AllowAddNew
                'lsBinary(4)  AllowReadUpdateDeleteAll
                'lsBinary(5)  AllowGroupToUse
                'lsBinary(6)  AllowGroupUpdate
                'lsBinary(7)  AllowGroupDelete
                'lsBinary(9)  AccessToAccTab
                'lsBinary(10)  AllowSetBilling
                'lsBinary(11)  AccessToDetailTab
                'lsBinary(13)  Show_Proj_History
                'lsBinary(14)  SkipEmployeeControl
                If lsBinary(0) = 0 Then
                    Session("AllowToUse_Proj") = False
                End If

                ' Without use permission the response ends here, so no later flags are set and
                ' Page_Load's queries never run.
                If Session("AllowToUse_Proj") = False Then
                    Me.MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                    Response.End()
                End If
                If lsBinary(1) = 0 Then
                    Session("AllowUpdate_Proj") = False
                End If

                If lsBinary(2) = 0 Then
                    Session("AllowDelete_Proj") = False
                End If

                If lsBinary(3) = 0 Then
                    Session("AllowAddNew_Proj") = False
                End If
                If lsBinary(4) = 0 Then
                    Session("AllowReadUpdateDeleteAll_Proj") = False
                End If
                If lsBinary(5) = 0 Then
                    Session("AllowGroupToUse_Proj") = False
                End If
                If lsBinary(6) = 0 Then
                    Session("AllowGroupUpdate_Proj") = False
                End If
                If lsBinary(7) = 0 Then
                    Session("AllowGroupDelete_Proj") = False
                End If

                If lsBinary(9) = 0 Then
                    Session("AccessToAccTab_Proj") = False
                End If
                If lsBinary(10) = 0 Then
                    Session("AllowSetBillingInfo_Proj") = False
                End If
                If lsBinary(11) = 0 Then
                    Session("AccessToDetailTab_Proj") = False
                End If

                If lsBinary(13) = 0 Then
                    Session("Show_Proj_History") = False
                End If
                ' Below 5 paid users, employee control is always skipped. Otherwise entry 14
                ' decides it, where any nonzero value means skip.
                If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                    Session("giProject_SkipEmployeeControl") = True
                Else
                    Session("giProject_SkipEmployeeControl") = CBool(lsBinary(14))
                End If
            End If
        Catch ex As Exception
            ' Rethrows to Page_Load, so a failure loading permissions stops the first load.
            Throw
        End Try

    End Sub
End Class
