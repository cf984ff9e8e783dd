Imports System.Web.UI.WebControls

Public Class ClientGroup
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level table that fp_GridRecords fills with the current grid page. fp_clearAll and
    ''' gridGroup_SortCommand declare their own local dt, so they leave this field untouched.
    ''' </summary>
    Dim dt As New DataTable

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#Region "Page Buttons code, like Return,Save,ClearAll,New etc"
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page counts as logged in only while the stored Session("ID") matches the live
        ' SessionID. On a mismatch, Response.End stops the request, so none of the code below runs
        ' and only the expiry message is sent.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()

        End If
        ' When a custom client label is set, it replaces the captions. For example, a label of
        ' "Customer" makes the title "Customer Group" and the ID caption "Customer ID:".
        If Session("Client_CustomLabel") & "" <> "" Then
            Label1.Text = Session("Client_CustomLabel") & " ID:"
            Label2.Text = Session("Client_CustomLabel") & " " & Session("CompanyCustomLabel") & ":"
            Label4.Text = Session("Client_CustomLabel") & " Manager:"
            lblTitle.Text = Session("Client_CustomLabel") & " Group"
        End If


        ' On the first request the grid is bound before any client is preselected.
        ' fp_DisplaySelectedGroupValues finds its checkboxes in the bound grid rows, so the
        ' binding must come first.
        If Not Page.IsPostBack Then
            ' Clears any pending reload flag so the check further down does not bind the grid a
            ' second time on the first request.
            Session("FrmGroups") = Nothing
            fp_ImplementClientSecurity()
            fp_GridRecords()
            ' An empty page list means fp_LoadGroups treats every grid page as not yet visited and
            ' reads the saved group settings from the database.
            Session("ClieGroupPageList") = ""
            txtcClientIDGr.Focus()

            Try 'For Old Clients page refresh, uses only Session(his belongs to Client List page)
                ' If the session already holds a client ID, it is copied into the textbox and that
                ' client's name, manager and group ticks are shown. Any failure here is ignored,
                ' so the page still opens with an empty selection.
                If Session("cClientID") <> "" Then
                    txtcClientIDGr.Text = Session("cClientID")
                    fp_DisplaySelectedGroupValues()

                End If
            Catch ex As Exception
            End Try

        End If

        ' When this session flag equals "yes", the grid is rebound once on this request and the
        ' flag is then cleared. This lets changes made in the separately opened Groups window show
        ' up here.
        If Session("FrmGroups") = "yes" Then
            fp_GridRecords()
            Session("FrmGroups") = ""
        End If

        'AJAX AutoComplete
        Dim tblCliId As DataTable = fp_FillClientID()
        ' The ID list is rebuilt on every request, postbacks included, and kept in the session for
        ' the autocomplete lookup. The Return handlers remove it from the session when the user
        ' leaves the page.
        Session("cClientIDGroupTableAjax") = tblCliId

        ' Client-side handlers are attached on every request, so they are present whatever path
        ' the request took above.
        fp_ControlAttributes()
    End Sub

    ''' <summary>
    ''' Enables the ClearAll and Save buttons and links from session permission flags.
    ''' fp_GridRecords may disable Save and ClearAll again when no groups exist, because it runs
    ''' after this call.
    ''' </summary>
    Private Sub fp_ImplementClientSecurity()
        cmdClearAll.Enabled = Session("AllowGroupDelete_Client")
        lnkClearAll.Enabled = Session("AllowGroupDelete_Client")

        cmdSave.Enabled = Session("AllowGroupUpdate_Client")
        lnkSave.Enabled = Session("AllowGroupUpdate_Client")

    End Sub
    Private Function fp_FillClientID() As DataTable
        Dim tblCliId As DataTable = Nothing, strSQLID As String

        Try
            strSQLID = "SELECT Client.ClientID AS ID "
            strSQLID += " FROM Client "

            ' The client list is narrowed only when all three hold: employee control is not
            ' skipped, security is on, and the user ID is not SUPERVISOR. In that case only
            ' clients that own a project listed for the user in EmployeeControl with ControlType 1
            ' are returned.
            If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                strSQLID += " INNER JOIN (SELECT DISTINCT Project.CLIENTID " _
                    & "FROM Project INNER JOIN "
                strSQLID += "(SELECT ControlID " _
                    & "FROM EmployeeControl " _
                    & "WHERE ControlType =1 AND "
                ' The user ID is placed into the SQL text with each single quote doubled. For
                ' example, O'Neil becomes O''Neil, so the quote stays inside the string literal.
                strSQLID += "EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') EC2 "
                strSQLID += "ON Project.ProjectID = EC2.ControlID) EC "
                strSQLID += "ON Client.ClientID = EC.ClientID "
            End If
            strSQLID += " ORDER BY Client.ClientID;"

            ' Passes page index 0 and page size 10 to gf_GetDataTable together with the session's
            ' maximum record setting.
            tblCliId = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQLID, 0, 10, Session("MaximumRecords"), True)

            Return tblCliId
        Catch ex As Exception
            ' On any error the function returns whatever tblCliId held, which is Nothing if the
            ' query had not completed. The autocomplete table in the session then holds no rows.
            Return tblCliId
        End Try
    End Function


    ''' <summary>
    ''' Binds one page of active groups (IsInActive not equal to -1) to gridGroup and then ticks the
    ''' user's saved groups through fp_LoadGroups. If there are no rows, it shows a message and
    ''' leaves only Return usable.
    ''' </summary>
    Private Sub fp_GridRecords()

        Dim cmdCount As New OleDb.OleDbCommand("Select COUNT(CGID) FROM ClientGroup where IsInActive<>-1;", Session("cnGlobal"))
        Dim CGroupCount As Integer, Sql As String

        Try
            ' The total count drives VirtualItemCount, so the grid's pager reflects every active
            ' group while only the current page's rows are fetched. A DBNull count falls back to
            ' 1.
            If Not IsDBNull(cmdCount.ExecuteScalar) Then
                CGroupCount = cmdCount.ExecuteScalar
            Else
                CGroupCount = 1
            End If
            cmdCount.Dispose()
            gridGroup.VirtualItemCount = CGroupCount

            Sql = "SELECT CGID,CGName,IsInActive FROM ClientGroup where IsInActive<>-1 ORDER BY CGID;"

            ' Fetches only the rows of gridGroup.CurrentPageIndex at the grid's PageSize. The page
            ' index must already be set, as the PageIndexChanged handler does, before this method
            ' is called.
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), Sql, gridGroup.CurrentPageIndex, gridGroup.PageSize, Session("MaximumRecords"), False)

            If dt.Rows.Count > 0 Then
                gridGroup.DataSource = dt
                gridGroup.DataBind()
                fp_LoadGroups()
            Else
                lblNoGroup.Visible = True
                lblNoGroup.Text = "No Group Exists., Please create " & Session("Client_CustomLabel") & " Group(s) using BillQuick."
                cmdReturn.Enabled = True
                LnkReturn.Enabled = True
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdClearAll.Enabled = False
                lnkClearAll.Enabled = False
            End If

        Catch ex As Exception
            lblNoGroup.Visible = True
            lblNoGroup.Text = "Unable to load " & Session("Client_CustomLabel") & " Group(s)."
        Finally
            Sql = Nothing
            CGroupCount = Nothing
            cmdCount = Nothing
        End Try
    End Sub
    Private Sub fp_ControlAttributes()

        ' Sets Hidden1 to 1 before the window closes. txtcClientIDGr_TextChanged checks this flag
        ' and skips reloading the client when the postback comes from a button click.
        cmdReturn.Attributes.Add("onclick", "document.getElementById('Hidden1').value=1;javascript:window.close();")
        LnkReturn.Attributes.Add("onclick", "document.getElementById('Hidden1').value=1;javascript:window.close();")
        ' Typing a value that contains "[" clears the box. Any other keystroke passes the text to
        ' GetItems for the autocomplete list.
        txtcClientIDGr.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtcClientIDGr.Attributes.Add("autocomplete", "off") 'to disable autocomplete in Firefox, AutoComplete attribute is set to false in IE
        txtcClientIDGr.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcClientIDGr')") 'to Hide listbox

        ' Hidden2 is set to 1 when the list window is opened from imgListCli. When focus returns
        ' to the textbox afterwards, a postback is forced so the ID chosen in that window is
        ' processed by the server.
        txtcClientIDGr.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtcClientIDGr','');")

        ' Setting Hidden1 on Save stops the TextChanged handler from reloading checkbox states
        ' from the database. Without this, the ticks the user just changed would be replaced
        ' before fp_SaveGroup reads them.
        cmdSave.Attributes.Add("onclick", "document.getElementById('Hidden1').value=1;")
        lnkSave.Attributes.Add("onclick", "document.getElementById('Hidden1').value=1;")
        imgListCli.Attributes.Add("onclick", "javascript:var Nwnd=window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&CRul=True&reqtextbxName=txtcClientIDGr&flts=False&SkipEmployeeControl=" & Session("giClient_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        imgListCli.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListCli.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        cmdNewHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/client_group.htm',false);return false;")
        lnkNewHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/client_group.htm',false);")

        ' Opens the Groups window with VWBY=Client. Returning false stops the button from also
        ' posting this page back.
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Client','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Client','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")

    End Sub
    ''' <summary>
    ''' Rebinds the grid from the database with page 0 and a size of 100, without calling
    ''' fp_LoadGroups. The saved ticks are therefore not reapplied, and only ItemDataBound's
    ''' handling of the ALL row sets a checkbox. No database rows are changed.
    ''' </summary>
    Private Sub fp_clearAll()

        Dim dt As New DataTable, strSQL As String

        strSQL = "SELECT CGID,CGName,IsInActive FROM ClientGroup where IsInActive<>-1 ORDER BY CGID;"

        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL, 0, 100, Session("MaximumRecords"), False)
        gridGroup.DataSource = dt
        gridGroup.DataBind()

    End Sub
    'This Event is used to change ALL to entityName like Employees,Client, etc.
    Protected Sub gridGroup_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridGroup.ItemDataBound
        ' A row whose ID cell reads "ALL" is always shown as selected and disabled. Its name cell
        ' becomes "ALL" followed by the plural client label, for example "ALL Clients" when the
        ' label is Client.
        If e.Item.Cells(1).Text.Trim = "ALL" Then
            DirectCast(e.Item.FindControl("chkSel"), CheckBox).Checked = True
            DirectCast(e.Item.FindControl("ChkGSel"), CheckBox).Checked = False
            e.Item.Enabled = False
            e.Item.Cells(2).Text = "ALL&nbsp;" & Session("Client_CustomLabel") & "s"
        End If
    End Sub
    Private Sub gridGroup_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridGroup.PageIndexChanged
        ' The new page index is set first because fp_GridRecords reads it to choose which rows to
        ' fetch.
        gridGroup.CurrentPageIndex = e.NewPageIndex
        fp_GridRecords()
        ' After the plain rebind, the groups are applied again in page mode, so a page number
        ' found in the session page list can use its per-page stored value instead.
        fp_LoadGroups(True, gridGroup.CurrentPageIndex)
    End Sub
    ''' <summary>
    ''' Ticks chkSel for every grid row whose ID cell appears in a comma-separated list of group
    ''' IDs. In page mode, if PageNumber occurs in Session("ClieGroupPageList"), the list comes from
    ''' Session("CliGroup_" &amp; PageNumber). Otherwise it comes from the user's saved CLI_GROUP
    ''' setting.
    ''' </summary>
    Private Sub fp_LoadGroups(Optional ByVal IsSession As Boolean = False, Optional ByVal PageNumber As String = "")

        Dim blnPageNumb As Boolean = True
        Dim ctlName As String = String.Empty
        Dim j As Integer
        Dim strSql As String, Data As String
        Dim i As Integer, chk As CheckBox
        Try
            If IsSession Then

                If Session("ClieGroupPageList") <> "" Then
                    ' This is a substring test on the stored page list. For example, page "1" also
                    ' matches a list that contains "10".
                    If Session("ClieGroupPageList").IndexOf(PageNumber) >= 0 Then
                        blnPageNumb = False
                    Else
                        blnPageNumb = True
                    End If
                Else
                    blnPageNumb = True
                End If
            Else
                blnPageNumb = True
            End If

            ' Row counting covers only the items of the current grid page.
            j = gridGroup.Items.Count

            If blnPageNumb Then
                strSql = gf_GetGroupSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), UCase(Session("gs_UserID")), "CLI_GROUP", "")
            Else
                strSql = Session("CliGroup_" & PageNumber)
            End If

            If strSql <> "" Then
                For i = 0 To j - 1

                    Data = gridGroup.Items(i).Cells(1).Text & ""
                    If Data <> "" Then
                        ' Both the list and the ID are wrapped in commas so only whole IDs match.
                        ' For example, with the list "3,12", the search text ",3,12," contains
                        ' ",12," but not ",2,".
                        If ("," & strSql & ",").IndexOf("," & Data & ",") >= 0 Then
                            ' The checkbox is located by its generated unique name, using row
                            ' index plus two. Rows 0 to 6 are padded with a leading zero, so row 0
                            ' gives gridGroup$ctl02$chkSel and row 6 gives gridGroup$ctl08$chkSel.
                            If i < 7 Then
                                ctlName = 0 & i + 2
                                chk = FindControl("gridGroup$ctl" & ctlName & "$chkSel")
                            Else
                                chk = FindControl("gridGroup$ctl" & i + 2 & "$chkSel")
                            End If
                            ' Rows whose checkbox is not found are skipped. The method only sets
                            ' checkboxes to true and never clears them.
                            If Not chk Is Nothing Then
                                chk.Checked = True
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        Finally
            j = Nothing
            i = Nothing
            Data = Nothing
            strSql = Nothing
            chk = Nothing
        End Try

    End Sub

    Private Sub gridGroup_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridGroup.SortCommand
        ' save grid display settings
        Dim sSort As String

        ' Clicking the same column again flips the direction, and a new column always starts
        ' ascending. For example, clicking CGName twice gives "CGName ASC" and then "CGName DESC".
        If Session("fs_ClieLastSortField") = e.SortExpression.ToString() Then
            If Session("fs_ClieLastSortOrder") = "ASC" Then
                sSort = e.SortExpression.ToString() & " DESC"
                Session("fs_ClieLastSortOrder") = "DESC"
            Else
                sSort = e.SortExpression.ToString() & " ASC"
                Session("fs_ClieLastSortOrder") = "ASC"
            End If
        Else
            sSort = e.SortExpression.ToString() & " ASC"
            Session("fs_ClieLastSortOrder") = "ASC"
        End If
        Session("fs_ClieLastSortField") = e.SortExpression.ToString()

        Dim dt As New DataTable, strSQL As String

        ' The sort expression comes from the grid's own column definition and is added directly to
        ' the ORDER BY clause.
        strSQL = "SELECT CGID, CGName,IsInActive FROM ClientGroup where IsInActive<>-1 " _
        & " ORDER BY " & sSort & ";"

        ' Sorting always reloads page 0 with a size of 10.
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL, 0, 10, Session("MaximumRecords"), True)
        gridGroup.DataSource = dt
        gridGroup.DataBind()
        fp_LoadGroups()

        ' Clearing the page list makes the next page change read the saved settings again rather
        ' than any per-page session value.
        Session("ClieGroupPageList") = ""
    End Sub
    ''' <summary>
    ''' Ticks the checkbox of every grid row whose ID matches a ClientGroupDetail row for the given
    ''' client. When the client has no detail rows, it clears every checkbox on the page instead.
    ''' </summary>
    Private Sub fp_RefreshGrid(ByVal pID As String)

        Dim strSql As String = String.Empty, cmd As OleDb.OleDbCommand = Nothing, dr As OleDb.OleDbDataReader = Nothing
        Dim j As Int16, i As Int16, chk As CheckBox, ctlName As String = String.Empty
        j = gridGroup.Items.Count - 1

        strSql = "Select CGID FROM ClientGroupDetail WHERE ClientID =?;"
        Try
            cmd = New OleDb.OleDbCommand(strSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@ClientID", pID & "")
            dr = cmd.ExecuteReader

            ' When rows exist, nothing is unchecked here. fp_DisplaySelectedGroupValues clears the
            ' boxes beforehand so that ticks from a previous client do not carry over.
            If dr.HasRows Then

                While dr.Read

                    For i = 0 To j
                        If i < 7 Then
                            ctlName = 0 & i + 2
                            chk = FindControl("gridGroup$ctl" & ctlName & "$chkSel")
                        Else
                            chk = FindControl("gridGroup$ctl" & i + 2 & "$chkSel")
                        End If
                        If Not chk Is Nothing Then
                            ' Each stored CGID is compared with every row's ID cell. A detail row
                            ' costs one pass over the page, so the work grows with detail rows
                            ' multiplied by grid rows.
                            If dr("CGID") = gridGroup.Items(i).Cells(1).Text Then
                                chk.Checked = True
                            End If
                        End If
                    Next i
                End While
            Else
                For i = 0 To j
                    If i < 7 Then
                        ctlName = 0 & i + 2
                        chk = FindControl("gridGroup$ctl" & ctlName & "$chkSel")
                    Else
                        chk = FindControl("gridGroup$ctl" & i + 2 & "$chkSel")
                    End If
                    If Not chk Is Nothing Then
                        chk.Checked = False
                    End If
                Next i
            End If
        Catch ex As Exception

        Finally
            strSql = Nothing
            cmd = Nothing
            ' The reader is closed even when the query fails, so the shared session connection can
            ' run the next command.
            If Not dr Is Nothing Then dr.Close()
            dr = Nothing
            i = Nothing
            j = Nothing
        End Try
    End Sub
#End Region

#Region "Selecting ID and getting Group values"
    ''' <summary>
    ''' Shows the company and manager for the client ID in the textbox, clears the current page's
    ''' ticks, and then marks that client's groups through fp_RefreshGrid.
    ''' </summary>
    Private Sub fp_DisplaySelectedGroupValues()

        Dim strsql As String = String.Empty, dr As OleDb.OleDbDataReader = Nothing, cmd As OleDb.OleDbCommand = Nothing
        Dim j As Int16, i As Int16, chk As CheckBox, ctlName As String = String.Empty
        Dim cID As String = String.Empty

        j = gridGroup.Items.Count - 1
        cID = txtcClientIDGr.Text

        strsql = "SELECT ClientCompany, EmployeeID FROM Client WHERE ClientId = ?;"

        Try
            cmd = New OleDb.OleDbCommand(strsql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@ClientId", cID & "")
            dr = cmd.ExecuteReader

            ' If no client matches, the loop body never runs. The labels then keep their previous
            ' text and the boxes are not cleared here.
            While dr.Read
                ' A null company or manager leaves the matching label unchanged rather than
                ' blanking it.
                If IsDBNull(dr("ClientCompany")) Then
                Else
                    lblCliName.Text = dr("ClientCompany")
                End If

                If IsDBNull(dr("EmployeeID")) Then
                Else
                    lblCliManager.Text = dr("EmployeeID")
                End If

                'unCheck all the prev selected checkboxes
                For i = 0 To j
                    If i < 7 Then
                        ctlName = 0 & i + 2
                        chk = FindControl("gridGroup$ctl" & ctlName & "$chkSel")
                    Else
                        chk = FindControl("gridGroup$ctl" & i + 2 & "$chkSel")
                    End If
                    If Not chk Is Nothing Then
                        If chk.Checked = True Then
                            chk.Checked = False
                        End If
                    End If
                Next i
            End While

        Catch ex As Exception

        Finally
            strsql = Nothing
            If Not dr Is Nothing Then dr.Close()
            dr = Nothing
            If Not cmd Is Nothing Then cmd.Dispose()
            cmd = Nothing
            i = Nothing
            j = Nothing
            chk = Nothing

            ' Placed in Finally, so the group ticks are refreshed even when the client lookup
            ' fails. The reader is closed first, before the second command runs on the same
            ' connection.
            Call fp_RefreshGrid(cID)
            cID = Nothing

        End Try
    End Sub
#End Region

#Region "Save Button Code"
    ''' <summary>
    ''' Stores the current page's ticks for the client posted in txtcClientIDGr. Unticked groups are
    ''' deleted from ClientGroupDetail, newly ticked ones are inserted, and the ticked list is saved
    ''' as the user's CLI_GROUP setting that fp_LoadGroups reads back.
    ''' </summary>
    Private Sub fp_SaveGroup()
        Dim Slcted_GroupIDs As String = String.Empty
        Dim UnSlcted_GroupIDs As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim cotrolid As String = String.Empty     'for client id from control
        Dim ctlName As String = String.Empty
        Dim j As Integer = gridGroup.Items.Count  'Number of rows in grid
        ' The client ID is read from the raw posted form value of the textbox.
        cotrolid = Request.Form("txtcClientIDGr")
        Dim i As Integer, chk As CheckBox
        Dim SlctedGroup() As String, UnSlctedGroup() As String
        Dim LastIndex As Integer
        Dim guidID As Guid

        Try
            'To convert into a " , " format to use in Insert query   
            For i = 0 To j - 1
                If i < 7 Then
                    ctlName = 0 & i + 2
                    chk = FindControl("gridGroup$ctl" & ctlName & "$chkSel")
                Else
                    chk = FindControl("gridGroup$ctl" & i + 2 & "$chkSel")
                End If
                If Not chk Is Nothing Then
                    If chk.Checked = True Then
                        ' Each ID is followed by a comma, so the list always ends with a comma.
                        ' For example, ticked rows 3 and 7 give "3,7,".
                        Slcted_GroupIDs = Slcted_GroupIDs & gridGroup.Items(i).Cells(1).Text & ","
                    ElseIf chk.Checked = False Then
                        UnSlcted_GroupIDs = UnSlcted_GroupIDs & gridGroup.Items(i).Cells(1).Text & ","
                    End If
                End If
            Next

            ' Because of the trailing comma, Split adds an empty last element. "3,7," becomes
            ' {"3","7",""}, so the loops stop one short of the last index. An empty list splits to
            ' {""} with LastIndex 0, and the loop is skipped.
            SlctedGroup = Split(Slcted_GroupIDs, ",")
            UnSlctedGroup = Split(UnSlcted_GroupIDs, ",")

            'Delete part if any group is Unselected
            LastIndex = UnSlctedGroup.Length - 1
            ' Only groups shown on the current grid page are touched. Links to groups on other
            ' pages stay as stored.
            If LastIndex >= 1 Then
                For i = 0 To LastIndex - 1
                    strSQL = "DELETE FROM ClientGroupDetail WHERE (ClientID =? AND CGID = ?);"
                    Dim cmd As New OleDb.OleDbCommand(strSQL, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("@ClientID", cotrolid & "")
                    cmd.Parameters.AddWithValue("@CGID", UnSlctedGroup(i))
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next i
            End If

            'Insert part if any group is Selected
            LastIndex = SlctedGroup.Length - 1
            If LastIndex >= 1 Then
                For i = 0 To LastIndex - 1
                    ' The existence check stops a second detail row for the same client and group
                    ' pair when a group that is already linked stays ticked.
                    Dim cmdChk As New OleDb.OleDbCommand("SELECT COUNT(*) FROM ClientGroupDetail WHERE (ClientID =? AND CGID = ?);", Session("cnGlobal"))
                    cmdChk.Parameters.AddWithValue("@ClientID", cotrolid & "")
                    cmdChk.Parameters.AddWithValue("@CGID", SlctedGroup(i))
                    Dim existing As Integer = CInt(cmdChk.ExecuteScalar())
                    cmdChk.Dispose()
                    If existing = 0 Then
                        ' Each new link gets a fresh GUID as its CGDetailID, stored as text.
                        guidID = Guid.NewGuid()
                        strSQL = "INSERT INTO ClientGroupDetail(CGDetailID, ClientID, CGID) VALUES(? , ?,?);"

                        Dim cmd As New OleDb.OleDbCommand(strSQL, Session("cnGlobal"))
                        cmd.Parameters.AddWithValue("@CGDetailID", guidID.ToString)
                        cmd.Parameters.AddWithValue("@ClientID", cotrolid & "")
                        cmd.Parameters.AddWithValue("@CGID", SlctedGroup(i))
                        cmd.ExecuteNonQuery()
                        cmd.Dispose()
                    End If
                Next i
            End If

            'Logic to save the Show only Selected Radio button state in AppSettings' table
            gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "CLI_GROUP", Slcted_GroupIDs, True, UCase(Session("gs_UserID")))

        Catch ex As Exception

        Finally
            j = Nothing
            i = Nothing
            Slcted_GroupIDs = Nothing
            UnSlcted_GroupIDs = Nothing
            strSQL = Nothing
            cotrolid = Nothing
            chk = Nothing
            guidID = Nothing
        End Try
    End Sub
#End Region

#Region "All button Click Events"
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        ' Nothing is saved while the client ID box is blank or holds only spaces.
        If txtcClientIDGr.Text.Trim <> "" Then
            Call fp_SaveGroup()
            Session("FrmGroups") = Nothing
        End If
    End Sub
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        If txtcClientIDGr.Text.Trim <> "" Then
            Call fp_SaveGroup()
            Session("FrmGroups") = Nothing
        End If
    End Sub
    ''' <summary>
    ''' ClearAll only resets what the grid shows. Stored links change only when Save runs
    ''' afterwards.
    ''' </summary>
    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClearAll.Click
        Call fp_clearAll()
    End Sub
    Private Sub lnkClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClearAll.Click
        Call fp_clearAll()
    End Sub

    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Me.MaintainScrollPositionOnPostBack = False
        ' Removes the autocomplete table that Page_Load stored, so it is not held in the session
        ' after leaving.
        Session.Remove("cClientIDGroupTableAjax")
        Response.Redirect("Client.aspx")
    End Sub
    Private Sub LnkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkReturn.Click
        Me.MaintainScrollPositionOnPostBack = False
        Session.Remove("cClientIDGroupTableAjax")
        Response.Redirect("Client.aspx")
    End Sub
#End Region

    ''' <summary>
    ''' This change event is raised before the button click handlers in the same postback. The
    ''' Hidden1 check therefore decides whether a click also reloads the client.
    ''' </summary>
    Protected Sub txtcClientIDGr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcClientIDGr.TextChanged
        'if control ID is not changed using ajax call then only do postback
        If Request.Form("Hidden1") = 0 Then
            fp_DisplaySelectedGroupValues()
        End If

    End Sub

    Private Sub fp_Save()

        Try
            Dim strGrpIDs As String = String.Empty
            Dim delGrpIDs As String = String.Empty
            Dim j As Integer = gridGroup.Items.Count, i As Integer
            Dim ctlName As String = String.Empty, chk As CheckBox

            For i = 0 To j - 1
                chk = gridGroup.Items(i).FindControl("ChkGSel")
                If Not chk Is Nothing Then
                    If chk.Checked = True Then
                        If gridGroup.Items(i).Cells(1).Text <> "ALL" Then
                            strGrpIDs = strGrpIDs & gridGroup.Items(i).Cells(1).Text & ","
                        End If
                    Else
                        If gridGroup.Items(i).Cells(1).Text <> "ALL" Then
                            delGrpIDs = delGrpIDs & gridGroup.Items(i).Cells(1).Text & ","
                        End If
                    End If

                End If
            Next

            If strGrpIDs <> "" Then
                strGrpIDs = strGrpIDs.TrimEnd(",")
            End If

            If delGrpIDs <> "" Then
                delGrpIDs = delGrpIDs.TrimEnd(",")
            End If

            Call fp_SaveSettings(strGrpIDs, delGrpIDs)

        Catch ex As Exception

        End Try

    End Sub
    Private Sub fp_SaveSettings(ByVal Slcted_GroupIDs As String, ByVal UnSlcted_GroupIDs As String)

        Dim cmd As New OleDb.OleDbCommand
        cmd.Connection = Session("cnGlobal")
        Dim strSQL As String = ""

        Try
            If UnSlcted_GroupIDs.Length > 1 Then
                strSQL = "update ClientGroup"
                strSQL = strSQL & " SET IsInActive=0 WHERE CGID <> 'All' AND CGID in('" & UnSlcted_GroupIDs & "')"
                cmd.CommandText = strSQL
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception

        End Try

        Try
            If Slcted_GroupIDs.Length > 1 Then
                strSQL = "update ClientGroup"
                strSQL = strSQL & " SET IsInActive=-1 WHERE CGID IN(" & Slcted_GroupIDs & ")"
                cmd.CommandText = strSQL
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception

        Finally
            cmd = Nothing
        End Try
    End Sub
End Class
