' Lets a user pick one expense ID from a drop-down and link it to any of the active expense groups
' listed in a paged, sortable grid of checkboxes, with the links stored in ExpenseGroupDetail. All
' database calls use the OleDbConnection kept in session under cnGlobal. Labels and permissions
' also come from session values, so the page depends on a login having filled them. On first load
' the page binds the drop-down and the grid, restores the expense chosen earlier, fills its detail
' boxes and re-checks its linked groups. Saving deletes the links for unchecked rows and inserts
' links for checked rows, one statement per group, for the grid page currently shown.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Web


''' <summary>
''' Code-behind class for the page. A new instance serves each request, so its working state lives
''' in the session and in the grid's controls rather than in instance fields.
''' </summary>
Public Class ExpenseGroup
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shows both the empty-list notice set by fp_GridRecords and the error text set by
    ''' fp_SaveGroup.
    ''' </summary>
    Protected WithEvents lblNoGroup As System.Web.UI.WebControls.Label
    Protected WithEvents gridGroup As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents cmdNewHelp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNewHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClearAll As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkClearAll As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdReturn As System.Web.UI.WebControls.ImageButton
    Protected WithEvents LnkReturn As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtExpCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExpDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNewGroupID As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtExpSub As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddExpID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents pnlExpense As System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Instance fields used by fp_GridRecords. They hold nothing across postbacks, because each
    ''' request creates a new page object.
    ''' </summary>
    Dim dt As New DataTable
    Dim l_Cmd As OleDbCommand
    Dim sSQL As String

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A mismatch between the stored ID and the current session ID means the login state is
        ' gone. The message is written, and Response.End stops the request before any control or
        ' database code runs.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Both labels are rebuilt on every request, postback or not, from the custom label held in
        ' session.
        lblTitle.Text = Session("EC_CustomLabel") & " Groups"
        Label1.Text = Session("EC_CustomLabel") & " ID:"
        ' First request only. The grid must be bound before fp_DisplaySelectedGroupValues runs,
        ' because that method finds each row's checkbox by its generated name.
        If Not Page.IsPostBack = True Then
            fp_ImplementExpenseSecurity()
            fp_ControlAttributes()
            fp_MacSettings()
            fp_PopulateCombos()
            fp_GridRecords()
            Try
                ' Restores the expense chosen earlier. If that ID is no longer in the list, the
                ' assignment throws and the empty Catch leaves the drop-down's current selection
                ' in place.
                If Session("ExpSelectedID") <> "" Then
                    ddExpID.SelectedValue = CStr(Session("ExpSelectedID"))
                End If
            Catch ex As Exception
            End Try
            fp_DisplaySelectedGroupValues()
            ' Empties the list of grid pages whose selections are cached. fp_LoadGroups then reads
            ' the saved settings instead of session entries.
            Session("ExpGroupPageList") = ""
        End If
        ' Runs on any request, postback included, when the FrmGroups flag is "yes". Clearing the
        ' flag right after means the grid is rebound and the selection redisplayed once per
        ' setting.
        If Session("FrmGroups") = "yes" Then
            fp_GridRecords()
            Session("FrmGroups") = ""
            fp_DisplaySelectedGroupValues()
        End If
    End Sub

    Private Sub fp_ImplementExpenseSecurity()
        ' CBool of a missing session entry yields False, so an absent permission disables both the
        ' image button and the link for that action.
        cmdClearAll.Enabled = CBool(Session("AllowGroupDelete_Exp"))
        lnkClearAll.Enabled = CBool(Session("AllowGroupDelete_Exp"))
        cmdSave.Enabled = CBool(Session("AllowGroupUpdate_Exp"))
        lnkSave.Enabled = CBool(Session("AllowGroupUpdate_Exp"))
        cmdNew.Enabled = CBool(Session("AllowGroupAddNew_Exp"))
        lnkNew.Enabled = CBool(Session("AllowGroupAddNew_Exp"))
    End Sub

    Private Sub fp_MacSettings()
        ddExpID.Style.Add("width", "248")
        txtExpCode.Style.Add("width", "100")
        txtExpSub.Style.Add("width", "100")
        txtExpDesc.Style.Add("width", "246")
    End Sub

    Private Sub fp_GridRecords()
        Dim RecCount As Integer
        ' The total count of ExpenseGroupDetail rows sets VirtualItemCount. The scalar query runs
        ' a second time to read the value, and a DBNull result falls back to 1.
        l_Cmd = New OleDbCommand("Select COUNT(XGID) FROM ExpenseGroupDetail;", CType(Session("cnGlobal"), OleDbConnection))
        If Not IsDBNull(l_Cmd.ExecuteScalar()) Then
            RecCount = CInt(l_Cmd.ExecuteScalar())
        Else
            RecCount = 1
        End If
        l_Cmd.Dispose()
        l_Cmd = Nothing

        gridGroup.VirtualItemCount = RecCount

        ' Lists only groups whose IsInActive is not -1, in XGID order.
        sSQL = "SELECT XGID,XGName " & _
             "FROM ExpenseGroup WHERE IsInActive<>-1 ORDER BY XGID;"
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSQL, 0, 100, CInt(Session("MaximumRecords")), False)
        ' With rows, the grid is bound and the user's saved group settings are checked through
        ' fp_LoadGroups(False). With none, the notice is shown and Return is enabled, while Save
        ' and Clear All are disabled whatever fp_ImplementExpenseSecurity allowed.
        If dt.Rows.Count > 0 Then
            gridGroup.DataSource = dt
            gridGroup.DataBind()
            fp_LoadGroups(False)
        Else
            lblNoGroup.Visible = True
            lblNoGroup.Text = "No Group Exists., Please create " & Session("EC_CustomLabel") & " Group(s) using BillQuick."
            cmdReturn.Enabled = True
            LnkReturn.Enabled = True
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdClearAll.Enabled = False
            lnkClearAll.Enabled = False
        End If
    End Sub

    Private Sub fp_ControlAttributes()
        ' Return and Help act only in the browser, through script added as onclick or href.
        cmdReturn.Attributes.Add("onclick", "javascript:window.close();")
        LnkReturn.Attributes.Add("href", "javascript:window.close();")
        ddExpID.Height = Unit.Pixel(21)
        cmdNewHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/expense_group.htm',true)")
        lnkNewHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/expense_group.htm',true)")
        ' Both New controls open Groups.aspx with VWBY=Expense in a named popup window. They end
        ' with return false, so the click does not post back to this page.
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('Groups.aspx?VWBY=Expense','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('Groups.aspx?VWBY=Expense','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
    End Sub

    ''' <summary>
    ''' Checks the grid rows whose group IDs appear in a settings string. When IsSession is True and
    ''' PageNumber occurs in Session("ExpGroupPageList"), the string comes from Session("ExpGroup_"
    ''' &amp; PageNumber). Otherwise it is read through mdlGProc.gf_GetGroupSettings for the
    ''' upper-cased user and the EXP_GROUP key.
    ''' </summary>
    Private Sub fp_LoadGroups(Optional ByVal IsSession As Boolean = False, Optional ByVal PageNumber As String = "")
        Dim hasPageInSession As Boolean = True
        Dim l_ID As String = String.Empty
        Dim l_NumRecs As Integer
        Dim result As String
        Dim l_x As Integer
        Dim l_Temp As String
        Dim l_Grid2 As CheckBox
        Try
            If IsSession Then
                If Session("ExpGroupPageList") <> "" Then
                    If Session("ExpGroupPageList").IndexOf(PageNumber) >= 0 Then
                        hasPageInSession = False
                    Else
                        hasPageInSession = True
                    End If
                Else
                    hasPageInSession = True
                End If
            Else
                hasPageInSession = True
            End If
            ' Items holds only the rows of the current grid page, so only their checkboxes can be
            ' set.
            l_NumRecs = gridGroup.Items.Count
            If hasPageInSession Then
                result = mdlGProc.gf_GetGroupSettings(CType(Session("cnGlobal"), OleDbConnection), _
                         UCase(Session("gs_UserID")), "EXP_GROUP", "")
            Else
                result = CStr(Session("ExpGroup_" & PageNumber))
            End If
            If result <> "" Then
                For l_x = 0 To l_NumRecs - 1
                    ' Cell 1 holds the row's XGID. A match anywhere in the settings string checks
                    ' that row's chkSel box, and rows that do not match keep their state.
                    l_Temp = gridGroup.Items(l_x).Cells(1).Text & ""
                    If l_Temp <> "" Then
                        If (result.IndexOf(l_Temp) >= 0) Then
                            ' A row index maps to the checkbox name gridGroup$ctlNN$chkSel, with
                            ' NN being the index plus 2, zero-padded below index 7. For example,
                            ' index 0 looks up ctl02 and index 10 looks up ctl12. A name that is
                            ' not found gives Nothing, and that row is skipped.
                            If l_x < 7 Then
                                l_ID = CStr(0) & CStr(l_x + 2)
                                l_Grid2 = CType(FindControl("gridGroup$ctl" & l_ID & "$chkSel"), CheckBox)
                            Else
                                l_Grid2 = CType(FindControl("gridGroup$ctl" & CStr(l_x + 2) & "$chkSel"), CheckBox)
                            End If
                            If Not l_Grid2 Is Nothing Then l_Grid2.Checked = True
                        End If
                    End If
                Next l_x
            End If
        Catch ex As Exception

        Finally
            l_NumRecs = Nothing
            l_x = Nothing
            l_Temp = Nothing
            result = Nothing
            l_Grid2 = Nothing
        End Try
    End Sub

    Private Sub fp_PopulateCombos()
        Dim strSQL As String
        ' ExpID serves as both the value and the text, so the list shows the IDs themselves.
        strSQL = "SELECT ExpID, ExpID as myText "
        strSQL &= "FROM Expense ORDER BY ExpID;"
        ddExpID.DataValueField = "ExpID"
        ddExpID.DataTextField = "myText"
        ddExpID.DataSource = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 1, 10, CType(Session("MaximumRecords"), Integer), True)
        ddExpID.DataBind()
    End Sub

    ''' <summary>
    ''' The image and link forms of each button call the same routine.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveGroup()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveGroup()
    End Sub

    ''' <summary>
    ''' Changing the expense refills the detail boxes and recomputes which groups are checked.
    ''' </summary>
    Private Sub ddExpID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddExpID.SelectedIndexChanged
        fp_DisplaySelectedGroupValues()
    End Sub

    ''' <summary>
    ''' Fills the text boxes for the selected ExpID, then re-checks that expense's groups. For each
    ''' Expense row read, every grid checkbox is cleared first. This is needed because
    ''' fp_RefreshGrid only sets boxes when links exist, and would otherwise leave the previous
    ''' expense's checks in place.
    ''' </summary>
    Private Sub fp_DisplaySelectedGroupValues()
        Try
            Dim strSQL As String = String.Empty
            Dim Sage_Reader As OleDbDataReader = Nothing
            Dim Sage_Read As OleDbCommand = Nothing
            Dim l_GridTotalsCount As Int16 = gridGroup.Items.Count - 1
            Dim l_ID As String = String.Empty
            Dim l_ExpID As String = String.Empty
            l_ExpID = ddExpID.SelectedValue
            Dim i As Int16
            Dim l_Grid As CheckBox

            Try
                strSQL = "SELECT ExpID, ExpCode, ExpSub, ExpDescription" & _
                " FROM Expense" & _
                " WHERE ExpID = ?;"
                Sage_Read = New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
                Sage_Read.Parameters.AddWithValue("?", l_ExpID)
                Sage_Reader = Sage_Read.ExecuteReader
                While Sage_Reader.Read
                    ' ExpCode and ExpDescription become empty on DBNull or an empty string, while
                    ' ExpSub is tested only for DBNull.
                    If Not IsDBNull(Sage_Reader("ExpCode")) AndAlso Sage_Reader("ExpCode") <> "" Then
                        txtExpCode.Text = CStr(Sage_Reader("ExpCode"))
                    Else
                        txtExpCode.Text = ""
                    End If

                    If Not IsDBNull(Sage_Reader("ExpSub")) Then
                        txtExpSub.Text = CStr(Sage_Reader("ExpSub"))
                    Else
                        txtExpSub.Text = ""
                    End If
                    If Not IsDBNull(Sage_Reader("ExpDescription")) AndAlso Sage_Reader("ExpDescription") <> "" Then
                        txtExpDesc.Text = CStr(Sage_Reader("ExpDescription"))
                    Else
                        txtExpDesc.Text = ""
                    End If
                    For i = 0 To l_GridTotalsCount
                        If i < 7 Then
                            l_ID = CStr(0) & CStr(i + 2)
                            l_Grid = CType(FindControl("gridGroup$ctl" & l_ID & "$chkSel"), CheckBox)
                        Else
                            l_Grid = CType(FindControl("gridGroup$ctl" & CStr(i + 2) & "$chkSel"), CheckBox)
                        End If
                        If Not l_Grid Is Nothing Then
                            If l_Grid.Checked Then
                                l_Grid.Checked = False
                            End If
                        End If
                    Next
                End While
            Catch ex As Exception
            Finally
                strSQL = Nothing
                Sage_Read.Dispose()
                Sage_Read = Nothing
                i = Nothing
                l_GridTotalsCount = Nothing
                l_Grid = Nothing
                If Not Sage_Reader Is Nothing Then Sage_Reader.Close()
                Sage_Reader = Nothing
                ' Called from Finally, so the grid is refreshed even when the Expense query throws
                ' or finds no row. In that case the boxes were not cleared above, and
                ' fp_RefreshGrid's own branches decide their state.
                fp_RefreshGrid(l_ExpID)
                l_ExpID = Nothing
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sets the checkboxes from the ExpenseGroupDetail links of expense pID. Each linked XGID is
    ''' compared with cell 1 of every row on the page, so the work is links times rows. A match
    ''' checks the box, and nothing is unchecked in that branch. With no links at all, every box on
    ''' the page is unchecked.
    ''' </summary>
    Private Sub fp_RefreshGrid(ByVal pID As String)
        Dim strSQL As String = String.Empty
        Dim Sage_Read As OleDbCommand = Nothing
        Dim Sage_Reader As OleDbDataReader = Nothing
        Dim l_ID As String = String.Empty

        Dim l_GridTotalsCount As Int16 = gridGroup.Items.Count - 1

        strSQL = "Select XGID FROM ExpenseGroupDetail WHERE ExpID =?;"
        Dim i As Int16
        Try
            Sage_Read = New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
            Sage_Read.Parameters.AddWithValue("?", pID)
            Sage_Reader = Sage_Read.ExecuteReader
            If Sage_Reader.HasRows Then
                Do While Sage_Reader.Read
                    For i = 0 To l_GridTotalsCount
                        Dim l_Grid As CheckBox
                        If i < 7 Then
                            l_ID = CStr(0) & CStr(i + 2)
                            l_Grid = CType(FindControl("gridGroup$ctl" & l_ID & "$chkSel"), CheckBox)
                        Else
                            l_Grid = CType(FindControl("gridGroup$ctl" & CStr(i + 2) & "$chkSel"), CheckBox)
                        End If
                        If Not l_Grid Is Nothing Then
                            ' Compares the reader value with the cell text late-bound. For
                            ' example, a link with XGID "G1" checks the row whose cell reads "G1".
                            If Sage_Reader("XGID") = gridGroup.Items(CInt(i)).Cells(1).Text Then
                                l_Grid.Checked = True
                            End If
                        End If
                    Next i
                Loop
            Else
                For i = 0 To l_GridTotalsCount
                    Dim l_Grid As CheckBox
                    If i < 7 Then
                        l_ID = CStr(0) & CStr(i + 2)
                        l_Grid = CType(FindControl("gridGroup$ctl" & l_ID & "$chkSel"), CheckBox)
                    Else
                        l_Grid = CType(FindControl("gridGroup$ctl" & CStr(i + 2) & "$chkSel"), CheckBox)
                    End If
                    If Not l_Grid Is Nothing Then
                        l_Grid.Checked = False
                    End If
                Next i
            End If
        Catch ex As Exception
        Finally
            If Not Sage_Reader Is Nothing Then Sage_Reader.Close()
            Sage_Reader = Nothing
            strSQL = Nothing
            Sage_Read.Dispose()
            Sage_Read = Nothing
            i = Nothing
            l_GridTotalsCount = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes the checkbox state of the current grid page to ExpenseGroupDetail for the selected
    ''' ExpID. Rows on other pages are not read, so their links stay as they are.
    ''' </summary>
    Private Sub fp_SaveGroup()
        Dim l_X, l_NumRecs As Integer
        Dim strSQL As String = String.Empty
        Dim l_Temp As String = String.Empty
        Dim l_Temp2 As String = String.Empty
        Dim l_ExpID As String = String.Empty
        Dim l_ID As String = String.Empty

        l_NumRecs = gridGroup.Items.Count
        l_ExpID = ddExpID.SelectedValue
        Dim l_Grid As CheckBox
        Dim newid As Guid
        Try
            Dim nNotSelected As Integer

            ' Builds two strings, one of checked and one of unchecked XGIDs, with each item
            ' followed by a comma.
            For l_X = 0 To l_NumRecs - 1
                If l_X < 7 Then
                    l_ID = CStr(0) & CStr(l_X + 2)
                    l_Grid = CType(FindControl("gridGroup$ctl" & l_ID & "$chkSel"), CheckBox)
                Else
                    l_Grid = CType(FindControl("gridGroup$ctl" & CStr(l_X + 2) & "$chkSel"), CheckBox)
                End If
                If Not l_Grid Is Nothing Then
                    If l_Grid.Checked Then
                        l_Temp = l_Temp & gridGroup.Items(l_X).Cells(1).Text & ","
                    ElseIf l_Grid.Checked = False Then
                        l_Temp2 = l_Temp2 & gridGroup.Items(l_X).Cells(1).Text & ","
                    End If
                End If
            Next l_X

            Dim l_Temp_Array As String()
            Dim l_Temp_Arraynot As String()
            l_Temp_Array = Split(l_Temp, ",")
            l_Temp_Arraynot = Split(l_Temp2, ",")

            ' Splitting a comma-terminated string yields one trailing empty element, so Length - 1
            ' is the item count. For example, "A,B," splits into "A", "B" and "" and gives 2. An
            ' empty string splits into one element and gives 0, which skips the loop.
            nNotSelected = l_Temp_Arraynot.Length - 1
            If nNotSelected >= 1 Then
                For l_X = 0 To nNotSelected - 1
                    ' Each unchecked group is removed for this expense with its own parameterised
                    ' DELETE. A pair that has no link simply deletes nothing.
                    strSQL = "DELETE FROM ExpenseGroupDetail WHERE (ExpID =?" & _
                    " AND XGID = ?);"
                    Dim Sage_Cmd As New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
                    Sage_Cmd.Parameters.AddWithValue("?", l_ExpID)
                    Sage_Cmd.Parameters.AddWithValue("?", l_Temp_Arraynot(l_X))
                    Sage_Cmd.ExecuteNonQuery()
                    Sage_Cmd.Dispose()
                Next l_X
            End If

            Dim Total_Array As Integer = l_Temp_Array.Length - 1
            If Total_Array >= 1 Then
                For l_X = 0 To Total_Array - 1
                    ' Inserts only pairs not already linked, each with a fresh GUID as XGDetailID,
                    ' so saving twice does not add duplicate rows.
                    If fp_CheckDuplicate(l_ExpID, l_Temp_Array(l_X)) = False Then
                        newid = Guid.NewGuid

                        strSQL = "INSERT INTO ExpenseGroupDetail(XGDetailID, ExpID, XGID) " & _
                        "VALUES('" & newid.ToString() & "' , ?,?);"


                        Dim Sage_Cmd As New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
                        Sage_Cmd.Parameters.AddWithValue("?", l_ExpID)
                        Sage_Cmd.Parameters.AddWithValue("?", l_Temp_Array(l_X))
                        Sage_Cmd.ExecuteNonQuery()
                        Sage_Cmd.Dispose()
                    End If
                Next l_X
            End If
        Catch ex As Exception
            ' Any failure stops the remaining deletes and inserts but keeps those already
            ' executed. The message is shown in lblNoGroup.
            lblNoGroup.Visible = True
            lblNoGroup.Text = "Unable to save " & Session("EC_CustomLabel") & " Group(s): " & ex.Message
        Finally
            l_NumRecs = Nothing
            l_X = Nothing
            l_Temp = Nothing
            l_Temp2 = Nothing
            strSQL = Nothing
            l_ExpID = Nothing
            l_Grid = Nothing
            newid = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one link row exists for the expense and the group. If the query
    ''' throws, the empty Catch lets the function end without a Return, so it yields False and the
    ''' caller goes on to insert.
    ''' </summary>
    Private Function fp_CheckDuplicate(ByVal id As String, ByVal group As String) As Boolean
        Dim strSQL As String = "Select count(*) from ExpenseGroupDetail where ExpID =? and XGID =?"
        Dim cmd As OleDbCommand
        Try
            cmd = New OleDbCommand(strSQL, CType(Session("CnGlobal"), OleDbConnection))
            cmd.Parameters.AddWithValue("?", id)
            cmd.Parameters.AddWithValue("?", group)
            ' ExecuteScalar returns an Object, so this comparison with 0 is late-bound.
            If cmd.ExecuteScalar > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function

    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClearAll.Click
        fp_clearAll()
    End Sub

    Private Sub lnkClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClearAll.Click
        fp_clearAll()
    End Sub
    ''' <summary>
    ''' Rebinds the grid from ExpenseGroup without calling fp_LoadGroups or fp_RefreshGrid, so no
    ''' saved or linked selections are reapplied. Nothing is written to the database; the links
    ''' change only if Save follows.
    ''' </summary>
    Private Sub fp_clearAll()

        Dim dtb As New DataTable
        Dim strSQL As String = "SELECT XGID,XGName " & _
             "FROM ExpenseGroup WHERE IsInActive<>-1 ORDER BY XGID;"
        dtb = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 100, CInt(Session("MaximumRecords")), False)
        gridGroup.DataSource = dtb
        gridGroup.DataBind()
    End Sub

    ''' <summary>
    ''' The row whose XGID is ALL gets a checked, disabled checkbox, found by the same index-to-name
    ''' mapping as in fp_LoadGroups. Its name cell is replaced with ALL, the custom label and Codes,
    ''' joined by non-breaking spaces.
    ''' </summary>
    Protected Sub gridGroup_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles gridGroup.ItemDataBound
        If e.Item.Cells(1).Text.Trim = "ALL" Then
            Dim l_Grid1 As CheckBox
            Dim l_ID As String = String.Empty
            Dim ncount As Int16 = CType(e.Item.ItemIndex, Int16)
            If ncount < 7 Then
                l_ID = CStr(0) & CStr(ncount + 2)
                l_Grid1 = CType(FindControl("gridGroup$ctl" & l_ID & "$chkSel"), CheckBox)
            Else
                l_Grid1 = CType(FindControl("gridGroup$ctl" & CStr(ncount + 2) & "$chkSel"), CheckBox)
            End If
            If Not l_Grid1 Is Nothing Then
                l_Grid1.Checked = True
                l_Grid1.Enabled = False
            End If
            e.Item.Cells(2).Text = "ALL&nbsp;" & Session("EC_CustomLabel") & "&nbsp;Codes"
        End If
    End Sub

    ''' <summary>
    ''' Binds the new page, which already applies the saved settings once through fp_GridRecords.
    ''' The second call, with IsSession True and the page index as text, lets a page listed in
    ''' ExpGroupPageList take its checks from the session cache.
    ''' </summary>
    Private Sub gridGroup_PageIndexChanged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles gridGroup.PageIndexChanged
        gridGroup.CurrentPageIndex = e.NewPageIndex
        fp_GridRecords()
        fp_LoadGroups(True, CStr(gridGroup.CurrentPageIndex))
    End Sub

    Private Sub gridGroup_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridGroup.SortCommand
        Dim strSQL As String
        ' Repeating the same field flips the stored order. A new field always sorts ascending and
        ' stores ASC in fs_ExpLastSortOrder. For example, after sorting by XGID DESC, a click
        ' on XGName gives ASC, and the next click on XGName gives DESC.
        If Session("fs_LastSortField") = e.SortExpression.ToString() Then
            If Session("fs_ExpLastSortOrder") = "ASC" Then
                strSQL = e.SortExpression.ToString() + " DESC"
                Session("fs_ExpLastSortOrder") = "DESC"
            Else
                strSQL = e.SortExpression.ToString() + " ASC"
                Session("fs_ExpLastSortOrder") = "ASC"
            End If
        Else
            strSQL = e.SortExpression.ToString() + " ASC"
            Session("fs_ExpLastSortOrder") = "ASC"
        End If
        Session("fs_LastSortField") = e.SortExpression.ToString()
        ' The chosen column and direction are joined into ORDER BY. After binding, the checks are
        ' recomputed from the selected expense's links, and the page cache list is emptied so
        ' later paging reads the saved settings again.
        Dim dta As New DataTable
        Dim SQLstmt As String = "SELECT XGID,XGName " & _
        "FROM ExpenseGroup WHERE IsInActive<>-1 ORDER BY " & strSQL & ";"
        dta = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SQLstmt, 0, 10, CInt(Session("MaximumRecords")), True)
        gridGroup.DataSource = dta
        gridGroup.DataBind()
        fp_RefreshGrid(ddExpID.SelectedValue)
        Session("ExpGroupPageList") = ""
    End Sub

    ''' <summary>
    ''' On the server, Return redirects to ExpenseCode.aspx, while the client onclick set in
    ''' fp_ControlAttributes closes the window.
    ''' </summary>
    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Me.MaintainScrollPositionOnPostBack = False
        Response.Redirect("ExpenseCode.aspx")
    End Sub

    Private Sub LnkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkReturn.Click
        Me.MaintainScrollPositionOnPostBack = False
        Response.Redirect("ExpenseCode.aspx")
    End Sub

End Class
