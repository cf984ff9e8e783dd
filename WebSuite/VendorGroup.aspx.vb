Option Strict Off
Option Explicit On
Imports System.Web.UI.WebControls

''' <summary>
''' Web page that links one record, whose id sits in txtEmpGrp, to the active vendor groups listed
''' in a paged grid with a checkbox per row. Every routine reaches a row's checkbox by its generated
''' unique id, and every query runs on the connection held in Session("cnGlobal").
''' </summary>
Public Class VendorGroup
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Web Form Designer Generated Code"

    ''' <summary>
    ''' Typed access to the request's profile, cast to the default profile class.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Typed access to the running application object, cast to the site's global class.
    ''' </summary>
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    'Required by the Web Form Designer
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Init fires before Load, so any designer setup is done before Page_Load reads controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Column 1 of each row holds the group id (EGID) that the load, refresh and save routines
    ''' compare and store. Each row also carries a CheckBox whose unique id ends in "$chkSel".
    ''' </summary>
    Protected WithEvents gridGroup As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Its text is the EmployeeID used by the name lookup, the saved-group refresh and the save.
    ''' </summary>
    Protected WithEvents txtEmpGrp As System.Web.UI.WebControls.TextBox
    Protected WithEvents listlink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblEmpId As System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpName As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpName As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgList As System.Web.UI.WebControls.Image
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Client flag set to 1 by the list link and reset to 0 by TextChanged. While it is 1, focusing
    ''' txtEmpGrp posts the page back.
    ''' </summary>
    Protected WithEvents hiddenTest As System.Web.UI.WebControls.HiddenField
    Protected WithEvents lnkClearAll As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClearAll As System.Web.UI.WebControls.ImageButton
    Protected WithEvents LnkReturn As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdReturn As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdHelp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNew As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents lblNoGroup As System.Web.UI.WebControls.Label
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm


    ''' <summary>
    ''' A new page instance serves each request, so these fields carry nothing between postbacks.
    ''' fp_GridRecords uses all three, while the other methods declare locals with the same names.
    ''' </summary>
    Dim dt As New DataTable
    Dim l_Cmd As System.Data.OleDb.OleDbCommand
    Dim sSQL As String
    ''' <summary>
    ''' On the first request this sets up captions, client handlers and the grid. Later requests
    ''' rebind only when the FrmGroups session flag asks for it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        'Check for session expired
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Setup that only the first request needs. Postbacks skip it.
        If Not Page.IsPostBack Then
            fp_ControlAttributes()
            fp_DisplayEmployeeCustomLabel()
            fp_PopulateCombos()
            fp_MacSettings()
            fp_GridRecords()
            ' Empties the page list that fp_LoadGroups checks before it trusts per-page cached
            ' settings.
            Session("EmpGroupPageList") = ""
            ' Seeds the id and name boxes from session. The lblEmpId PreRender then loads the name
            ' and saved groups for this id.
            txtEmpGrp.Text = Session("txtVenID")
            txtEmpName.Text = Session("txtVenFName")

        End If
        ' Checked on every request, postbacks included. Clearing the flag means each "yes"
        ' triggers one reload only.
        If Session("FrmGroups") = "yes" Then
            fp_GridRecords()
            Session("FrmGroups") = ""
        End If

    End Sub
    ''' <summary>
    ''' For example, a session label of "Supplier" gives "Supplier ID:" and "Supplier Name:". Any
    ''' error is swallowed, and the captions keep their markup text.
    ''' </summary>
    Private Sub fp_DisplayEmployeeCustomLabel()

        Try
            lblEmpId.Text = Session("VNDRCustonLabel") & " ID" & ":"
            lblEmpName.Text = Session("VNDRCustonLabel") & " Name" & ":"
        Catch
        End Try
    End Sub
    Private Sub fp_MacSettings()
        txtEmpGrp.Style.Add("width", "245")
        txtEmpName.Style.Add("width", "244")
    End Sub
    ''' <summary>
    ''' Loads one page of active vendor groups into the grid and ticks the ones the user's group
    ''' settings allow. With no groups it switches the page to a read-only state.
    ''' </summary>
    Private Sub fp_GridRecords()
        Dim intRowCount As Integer
        l_Cmd = New System.Data.OleDb.OleDbCommand("SELECT COUNT(EGID) FROM EmployeeGroup WHERE IsVendorGroup =-1 AND IsInActive <>-1;", Session("cnGlobal"))

        ' ExecuteScalar runs twice, once for the null test and once for the value. A null result
        ' falls back to 1, so the pager has at least one item.
        If Not IsDBNull(l_Cmd.ExecuteScalar) Then
            intRowCount = l_Cmd.ExecuteScalar
        Else
            intRowCount = 1
        End If

        l_Cmd.Dispose()
        l_Cmd = Nothing
        ' VirtualItemCount gives a DataGrid its total item count when custom paging is on. The
        ' grid itself only holds the rows fetched below.
        gridGroup.VirtualItemCount = intRowCount

        sSQL = "SELECT EGID,EGName FROM EmployeeGroup WHERE IsVendorGroup =-1 AND IsInActive <>-1   ORDER BY EGID;"
        ' Passes the grid's current page index and page size, so page changes only need
        ' CurrentPageIndex set before calling here.
        dt = gf_GetDataTable(Session("cnGlobal"), sSQL, gridGroup.CurrentPageIndex, gridGroup.PageSize, Session("MaximumRecords"))

        If dt.Rows.Count > 0 Then
            gridGroup.DataSource = dt
            gridGroup.DataBind()

            ' Called without arguments, so the checks always come from the user's group settings
            ' and never from a per-page session copy.
            fp_LoadGroups()
        Else
            ' With no groups, only Return stays usable, so nothing can be saved or cleared.
            lblNoGroup.Visible = True
            lblNoGroup.Text = "No Group Exist! Please create Vendor Groups."
            cmdReturn.Enabled = True
            LnkReturn.Enabled = True
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdClearAll.Enabled = False
            lnkClearAll.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Return closes the popup on the client. New opens the Groups page in its own window, and
    ''' "return false" stops the click from posting back. Page_PreRender assigns the same handlers
    ''' again on every request.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        cmdReturn.Attributes.Add("onclick", "javascript:window.close();")
        LnkReturn.Attributes.Add("onclick", "javascript:window.close();")

        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Vendor','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Vendor','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")

    End Sub
    ''' <summary>
    ''' Ticks grid checkboxes whose group id appears in an access string. That string comes from
    ''' gf_GetGroupSettings, or from Session("EmpGroup_" &amp; PageNumber) when IsSession is True
    ''' and PageNumber occurs in Session("EmpGroupPageList"). It only ever checks boxes, never
    ''' clears them.
    ''' </summary>
    Private Sub fp_LoadGroups(Optional ByVal IsSession As Boolean = False, Optional ByVal PageNumber As String = "")
        '==================================================================================
        'Function         : fp_Loadgroups
        'Date of Creation : May 24, 2007
        'Date of Updation : NIL
        '==================================================================================
        Dim bLoad As Boolean = True
        Dim TxtId As String = String.Empty
        Dim intRowCount As Integer
        Dim strAllowAccess As String
        Dim i As Integer
        Dim id As String
        Dim chk As CheckBox
        Try

            ' bLoad ends False only when IsSession is True, the page list is not empty and
            ' PageNumber is found anywhere in its text. Every other path reloads from the
            ' database.
            If IsSession = True Then
                If Session("EmpGroupPageList") <> "" Then
                    If Session("EmpGroupPageList").IndexOf(PageNumber) >= 0 Then
                        bLoad = False
                    Else
                        bLoad = True
                    End If
                Else
                    bLoad = True
                End If
            Else
                bLoad = True
            End If

            intRowCount = gridGroup.Items.Count
            If bLoad = True Then
                ' The user id is upper-cased before the settings lookup. "EMP_GROUP" selects the
                ' group-access setting.
                strAllowAccess = gf_GetGroupSettings(Session("cnGlobal"), UCase(Session("gs_UserID")), "EMP_GROUP", "")
            Else
                strAllowAccess = Session("EmpGroup_" & PageNumber)
            End If

            If strAllowAccess <> "" Then
                For i = 0 To intRowCount - 1
                    ' Row i's checkbox lives under "ctl" plus i+2, padded to two digits. For
                    ' example, i=0 gives ctl02, i=7 gives ctl09 and i=8 gives ctl10.
                    If i + 2 <= 9 Then
                        TxtId = ("0" & i + 2)
                    Else
                        TxtId = i + 2
                    End If
                    id = gridGroup.Items(i).Cells(1).Text & ""
                    If id <> "" Then
                        ' A row is ticked when its id text occurs anywhere inside the access
                        ' string.
                        If strAllowAccess.IndexOf(id) >= 0 Then
                            chk = FindControl("gridGroup$ctl" & TxtId & "$chkSel")

                            If Not chk Is Nothing Then
                                chk.Checked = True
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        Finally
            intRowCount = 0
            i = 0
            id = Nothing
            strAllowAccess = Nothing
            chk = Nothing
            bLoad = False

        End Try
    End Sub

    ''' <summary>
    ''' Picks the records the current user may work with and keeps the table in
    ''' Session("VendGroupData"). A null Status counts as active.
    ''' </summary>
    Private Sub fp_PopulateCombos()
        '===================================================================================
        'Function         : fp_PopulateCombos
        'Parameters       : NIL
        'Returns          : NIL
        'Date of Creation : 30th August 2006
        '===================================================================================
        Dim l_sSQL As String

        ' Users without the broad permission get only their own record. Single quotes are doubled
        ' so the id stays one SQL literal, e.g. O'Neil becomes O''Neil.
        If Session("AllowReadUpdateDel_For_Emp") = False Then
            l_sSQL = "SELECT EmployeeID, EmployeeID as ID "
            l_sSQL += " FROM Employee WHERE Employee.EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "' AND (Status IS NULL OR Status='Active') ORDER BY EmployeeID;"
        Else
            l_sSQL = "SELECT EmployeeID, EmployeeID as ID "
            l_sSQL &= " FROM Employee WHERE ((Status IS NULL OR Status='Active') AND (IsSub=-1)) ORDER BY EmployeeID;"
        End If

        ' Fetched as page 1 of size 10, with the extra True flag passed through to
        ' gf_GetDataTable.
        Session("VendGroupData") = gf_GetDataTable(Session("cnGlobal"), l_sSQL, 1, 10, Session("MaximumRecords"), True)
    End Sub
    ''' <summary>
    ''' The image button and its link both save through the same routine.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveGroup()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveGroup()
    End Sub
    ''' <summary>
    ''' Runs from lblEmpId's PreRender on every request. It fills txtEmpName for the id in txtEmpGrp
    ''' and then hands the id to fp_RefreshGrid.
    ''' </summary>
    Private Sub fp_DisplaySelectedGroupValues()
        Dim sSQL As String = String.Empty
        Dim l_DR As System.Data.OleDb.OleDbDataReader = Nothing
        Dim l_Cmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim sCount As Int16 = gridGroup.Items.Count - 1
        Dim strCtl As String = String.Empty
        Dim strTempStr As String = txtEmpGrp.Text
        ' OleDb binds "?" placeholders by position, so the parameter name is only a label.
        sSQL = "SELECT EmpFName, EmployeeID FROM Employee WHERE EmployeeID = ?;"
        Dim intCount As Int16
        Dim chk As CheckBox
        Try
            l_Cmd = New System.Data.OleDb.OleDbCommand(sSQL, Session("cnGlobal"))
            l_Cmd.Parameters.AddWithValue("@EmployeeID", strTempStr)
            l_DR = l_Cmd.ExecuteReader
            ' Each matching row overwrites the name. When no row matches, txtEmpName keeps
            ' whatever it already held.
            Do While l_DR.Read
                If l_DR("EmpFName") <> "" Then
                    txtEmpName.Text = l_DR("EmpFName")
                Else
                    txtEmpName.Text = ""
                End If
                For intCount = 0 To sCount
                    If intCount + 2 <= 9 Then
                        strCtl = "0" & intCount + 2
                    Else
                        strCtl = intCount + 2
                    End If
                    chk = FindControl("gridGroup$ctl" & strCtl & "$chkSel")
                    If Not chk Is Nothing Then
                        If chk.Checked = True Then
                        End If
                    End If
                Next
            Loop
        Catch ex As Exception
        Finally
            If Not l_DR Is Nothing Then l_DR.Close()
            l_DR = Nothing
            sSQL = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd.Dispose()
            l_Cmd = Nothing
            intCount = Nothing
            sCount = Nothing
            chk = Nothing
            ' Inside Finally, so the grid checks are refreshed even when the name lookup throws.
            fp_RefreshGrid(strTempStr)
            strTempStr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sets the grid checkboxes from the saved EmployeeGroupDetail rows for pID. Because it runs
    ''' during PreRender, after postback handlers such as the save, the page shows the stored state.
    ''' </summary>
    Private Sub fp_RefreshGrid(ByVal pID As String)
        Dim sSQL As String = String.Empty
        Dim l_Cmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim l_DR As System.Data.OleDb.OleDbDataReader = Nothing
        Dim sCount As Int16 = gridGroup.Items.Count - 1
        Dim strCtl As String = String.Empty
        sSQL = "Select EGID FROM EmployeeGroupDetail WHERE EmployeeID = ?;"
        Dim intCount As Int16
        Dim chk As CheckBox
        Try
            l_Cmd = New System.Data.OleDb.OleDbCommand(sSQL, Session("cnGlobal"))
            l_Cmd.Parameters.AddWithValue("@EmployeeID", pID)
            l_DR = l_Cmd.ExecuteReader

            ' With saved rows, each EGID is compared with every grid row, and matches are ticked.
            ' Rows without a match keep their current state.
            If l_DR.HasRows = True Then
                Do While l_DR.Read
                    For intCount = 0 To sCount
                        If intCount + 2 <= 9 Then
                            strCtl = "0" & intCount + 2
                        Else
                            strCtl = intCount + 2
                        End If
                        chk = FindControl("gridGroup$ctl" & strCtl & "$chkSel")
                        If Not chk Is Nothing Then
                            If l_DR("EGID") = gridGroup.Items(intCount).Cells(1).Text Then
                                chk.Checked = True
                            End If
                        End If
                    Next
                Loop
            Else
                ' With no saved rows, every checkbox on the page is unticked, including the one
                ' ItemDataBound ticked and disabled.
                For intCount = 0 To sCount
                    If intCount + 2 <= 9 Then
                        strCtl = "0" & intCount + 2
                    Else
                        strCtl = intCount + 2
                    End If
                    chk = FindControl("gridGroup$ctl" & strCtl & "$chkSel")
                    If Not chk Is Nothing Then
                        chk.Checked = False
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            If Not l_DR Is Nothing Then l_DR.Close()
            l_DR = Nothing
            If Not l_Cmd Is Nothing Then l_Cmd.Dispose()
            l_Cmd = Nothing
            sSQL = Nothing
            chk = Nothing
            intCount = Nothing
            sCount = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Reads the ticked and unticked rows of the current page, then deletes the unticked links and
    ''' inserts the missing ticked links for the id in txtEmpGrp. Groups on other grid pages are not
    ''' touched.
    ''' </summary>
    Private Sub fp_SaveGroup()

        '===================================================================================
        'Form             : VendorGroup
        'Module           : none
        'Function         : fp_SaveGroup 
        'Description      : Save the records of Employee Groups
        'Parameters       : Nil
        'Returns          : NIL
        'Date of Creation : 4th March  2007
        '===================================================================================

        Dim cGrpSel As String = String.Empty
        Dim cGrpUnSel As String = String.Empty
        Dim sSql As String = String.Empty
        Dim strEditId As String = String.Empty
        Dim TxtId As String = String.Empty
        Dim intRowCount As Integer = gridGroup.Items.Count
        strEditId = txtEmpGrp.Text
        Dim intRecCount As Integer
        Dim chk As CheckBox
        Dim l_Cmd As System.Data.OleDb.OleDbCommand
        Dim strNewId As System.Guid

        Try
            ' read the value. get the value (selected and deselected )in a string
            For intRecCount = 0 To intRowCount - 1
                If intRecCount + 2 <= 9 Then
                    TxtId = ("0" & intRecCount + 2)
                Else
                    TxtId = intRecCount + 2
                End If
                chk = FindControl("gridGroup$ctl" & TxtId & "$chkSel")
                If Not chk Is Nothing Then
                    If chk.Checked = True Then
                        ' Each id is followed by a comma, so a list such as "3,7," always ends
                        ' with an empty piece after Split.
                        cGrpSel = cGrpSel & gridGroup.Items(intRecCount).Cells(1).Text & ","
                    Else
                        cGrpUnSel = cGrpUnSel & gridGroup.Items(intRecCount).Cells(1).Text & ","
                    End If
                End If
            Next

            Dim Grparray() As String
            Dim GrpUnarray() As String
            ' For example, "3,7," splits into {"3","7",""} with length 3. The loops below
            ' therefore stop at length-2, and an empty list (length 1) is skipped.
            Grparray = Split(cGrpSel, ",")
            GrpUnarray = Split(cGrpUnSel, ",")
            Dim intcnt As Int32

            intcnt = GrpUnarray.Length
            ' Deletes run before inserts. Each statement executes on its own, so a failure part
            ' way leaves the earlier changes in place.
            If intcnt > 1 Then
                For intRecCount = 0 To intcnt - 2
                    sSql = "DELETE FROM EmployeeGroupDetail WHERE (EmployeeID = ? AND EGID = ?);"
                    l_Cmd = New System.Data.OleDb.OleDbCommand(sSql, Session("cnGlobal"))
                    l_Cmd.Parameters.AddWithValue("@EmployeeID", strEditId)
                    l_Cmd.Parameters.AddWithValue("@EGID", GrpUnarray(intRecCount))
                    l_Cmd.ExecuteNonQuery()
                    l_Cmd.Dispose()
                Next
            End If
            intcnt = Grparray.Length
            If intcnt > 1 Then
                For intRecCount = 0 To intcnt - 2
                    ' Skips pairs that already exist, so saving the same selection twice adds no
                    ' duplicate rows.
                    If ff_ChechDupe(strEditId, Grparray(intRecCount)) = False Then
                        ' Each new link row gets a fresh GUID, stored as text, as its key.
                        strNewId = System.Guid.NewGuid
                        sSql = "INSERT INTO EmployeeGroupDetail(EGDetailID, EmployeeID, EGID) VALUES(? , ?, ?);"
                        l_Cmd = New System.Data.OleDb.OleDbCommand(sSql, Session("cnGlobal"))
                        l_Cmd.Parameters.AddWithValue("@EGDetailID", strNewId.ToString)
                        l_Cmd.Parameters.AddWithValue("@EmployeeID", strEditId)
                        l_Cmd.Parameters.AddWithValue("@EGID", Grparray(intRecCount))
                        l_Cmd.ExecuteNonQuery()
                        l_Cmd.Dispose()
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any error ends the remaining statements and queues a browser alert for the rendered
            ' page.
            Page.ClientScript.RegisterClientScriptBlock(GetType(VendorGroup), "Save Error", "<script language=Javascript> alert('The vendor groups could not be saved completely.'); </script>")
        Finally
            l_Cmd = Nothing
            intRowCount = 0
            intRecCount = 0
            cGrpSel = Nothing
            cGrpUnSel = Nothing
            sSql = Nothing
            strEditId = Nothing
            chk = Nothing
            strNewId = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when at least one EmployeeGroupDetail row already pairs this EmployeeID with
    ''' this EGID.
    ''' </summary>
    Private Function ff_ChechDupe(ByVal val1 As String, ByVal val2 As String) As Boolean
        Dim l_Cmd As New System.Data.OleDb.OleDbCommand("SELECT Count(*) FROM EmployeeGroupDetail WHERE EmployeeID=? AND EGID=?", Session("cnGlobal"))
        l_Cmd.Parameters.AddWithValue("@EmployeeID", val1)
        l_Cmd.Parameters.AddWithValue("@EGID", val2)

        If l_Cmd.ExecuteScalar > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub cmdClearAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClearAll.Click
        fp_clearAll()
    End Sub

    Private Sub lnkClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClearAll.Click
        fp_clearAll()
    End Sub
    ''' <summary>
    ''' Rebinds the grid from fresh data, so the new checkboxes start unticked. fp_RefreshGrid, run
    ''' later in the same request from PreRender, then re-ticks any links saved for the current id.
    ''' </summary>
    Private Sub fp_clearAll()

        Dim dt As New DataTable
        Dim sSQL As String = "SELECT EGID,EGName FROM EmployeeGroup WHERE IsVendorGroup =-1 AND IsInActive <>-1  ORDER BY EGID;"
        ' Always fetches page 0 with 100 rows, whatever the grid's current page and page size.
        dt = gf_GetDataTable(Session("cnGlobal"), sSQL, 0, 100, Session("MaximumRecords"))
        gridGroup.DataSource = dt
        gridGroup.DataBind()
    End Sub
    ''' <summary>
    ''' Ticks and disables the checkbox of the row whose id text is "ALL V", and replaces that row's
    ''' column-2 text with "ALL " plus the custom label plus "s".
    ''' </summary>
    Protected Sub gridGroup_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridGroup.ItemDataBound
        If e.Item.Cells(1).Text.Trim = "ALL V" Then
            Dim TxtId As String = String.Empty
            Dim intRecCount As Int16 = e.Item.ItemIndex

            ' The checkbox is found with the same ctl(index+2) naming. For example, ItemIndex 0
            ' gives ctl02 and ItemIndex 9 gives ctl11. The two branches differ only in the zero
            ' padding.
            If intRecCount + 2 <= 9 Then
                TxtId = ("0" & intRecCount + 2)
                Dim chk As CheckBox = FindControl("gridGroup$ctl" & TxtId & "$chkSel")
                If Not chk Is Nothing Then
                    chk.Checked = True
                    chk.Enabled = False
                End If
            Else
                Dim chk As CheckBox = FindControl("gridGroup$ctl" & intRecCount + 2 & "$chkSel")
                If Not chk Is Nothing Then
                    chk.Checked = True
                    chk.Enabled = False
                End If
            End If
            ' For example, a custom label of "Supplier" gives "ALL&nbsp;Suppliers". The
            ' non-breaking space keeps the text on one line.
            e.Item.Cells(2).Text = "ALL&nbsp;" & Session("VNDRCustonLabel") & "s"
        End If
    End Sub
    ''' <summary>
    ''' fp_GridRecords already calls fp_LoadGroups once. The second call passes the new page index,
    ''' converted to text, so a cached per-page setting can be used when the page list names that
    ''' page.
    ''' </summary>
    Private Sub gridGroup_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridGroup.PageIndexChanged
        gridGroup.CurrentPageIndex = e.NewPageIndex
        fp_GridRecords()
        fp_LoadGroups(True, gridGroup.CurrentPageIndex)

    End Sub

    Private Sub gridGroup_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
        Handles gridGroup.SortCommand
        Dim sSortOrder As String
        ' Clicking the same column again flips ASC and DESC. A new column always starts ascending.
        If Session("fs_EmpLastSortField") = e.SortExpression.ToString Then
            If Session("fs_EmpLastSortOrder") = "ASC" Then
                sSortOrder = e.SortExpression.ToString & " DESC"
                Session("fs_EmpLastSortOrder") = "DESC"
            Else
                sSortOrder = e.SortExpression.ToString & " ASC"
                Session("fs_EmpLastSortOrder") = "ASC"
            End If
        Else
            sSortOrder = e.SortExpression.ToString & " ASC"
            Session("fs_EmpLastSortOrder") = "ASC"
        End If

        Session("fs_EmpLastSortField") = e.SortExpression.ToString
        Dim dt As New DataTable

        ' The sort expression is placed straight into ORDER BY. fp_GridRecords, which paging uses,
        ' orders by EGID again, so this order does not carry over to other pages.
        Dim sSQL As String = "SELECT EGID,EGName FROM EmployeeGroup WHERE IsVendorGroup =-1 AND IsInActive <>-1 ORDER BY " & sSortOrder & ";"

        ' Always fetches the first 10 rows, even if the grid shows a later page.
        dt = gf_GetDataTable(Session("cnGlobal"), sSQL, 0, 10, Session("MaximumRecords"), True)

        gridGroup.DataSource = dt

        gridGroup.DataBind()

        fp_LoadGroups()
        ' Emptied after loading, so later page changes read group settings from the database.
        Session("EmpGroupPageList") = ""

    End Sub
    Private Sub cmdReturn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click

    End Sub
    Private Sub LnkReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LnkReturn.Click

    End Sub

    ''' <summary>
    ''' Client handlers are assigned on every request, so they exist whether or not setup ran on
    ''' this request.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles MyBase.PreRender
        listlink.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=2&CRul=False&reqtextbxName=txtEmpGrp&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        imgList.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=2&CRul=False&reqtextbxName=txtEmpGrp&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        ' The list flow works like this. The link sets hiddenTest to 1 and opens the list window
        ' for txtEmpGrp. When focus returns to txtEmpGrp, the page posts back, and TextChanged
        ' resets the flag so the next focus does not post again.
        listlink.Attributes.Add("onclick", "document.getElementById('hiddenTest').value=1;")
        txtEmpGrp.Attributes.Add("onfocus", "if( document.getElementById('hiddenTest').value == 1) __doPostBack('txtEmpGrp','');")
        ' Any value containing "[" is wiped before GetItems runs with the key event. Browser
        ' autocomplete is turned off below.
        txtEmpGrp.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtEmpGrp.Attributes.Add("autocomplete", "off")

        ' Leaving the box calls gf_HideListBox for the lstMatch list, passing this page's name and
        ' "||".
        txtEmpGrp.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'VendorGroup.aspx','||')")

        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/Vendor_Group.htm',false);return false;")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/Vendor_Group.htm',false);")
        cmdReturn.Attributes.Add("onclick", "javascript:window.close();")
        LnkReturn.Attributes.Add("onclick", "javascript:window.close();")

        ' New opens the Groups page for vendors in a popup and cancels the postback by returning
        ' false.
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Vendor','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Vendor','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
    End Sub

    '---- Code to load the appropriate Records based on selected Group 
    Protected Sub Label1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmpId.PreRender
        ' Runs on every request, the first one included, so the name and ticked groups always
        ' follow the current txtEmpGrp text.
        fp_DisplaySelectedGroupValues()
    End Sub

    Protected Sub txtEmpGrp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpGrp.TextChanged
        ' Clears the flag once the changed id has been posted, so focusing the box does not post
        ' back again.
        hiddenTest.Value = 0
    End Sub
End Class
