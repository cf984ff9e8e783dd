Imports System.Data.OleDb

''' <summary>
''' Code-behind page that links one activity ID to any number of activity groups. The grid lists the
''' groups, and each row has a chkSel checkbox. Entering or picking an ID ticks the groups stored
''' for it in ActivityGroupDetail, and saving writes the ticked and unticked state back in one
''' transaction on the session connection Session("cnGlobal").
''' </summary>
Public Class ActivityGroup
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblNoGroup As System.Web.UI.WebControls.Label
    Protected WithEvents gridActGrp As System.Web.UI.WebControls.DataGrid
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
    Protected WithEvents txtExpDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents chkShowActiveOnly As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtcActivityIDGr As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgListActID As System.Web.UI.WebControls.Image
    Protected WithEvents lblActCode As System.Web.UI.WebControls.Label
    Protected WithEvents lblActSub As System.Web.UI.WebControls.Label
    Protected WithEvents lblSub As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblNewGroupID As System.Web.UI.WebControls.Label
    Protected WithEvents txtActivityDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlNewScheduleID As System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on every request before Page_Load; it only calls the designer stub.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Page_Load event "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Session("ID") must equal the current session ID; otherwise a plain expiry message is
        ' written and Response.End stops the request, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Both captions use the configurable activity label, so they are rebuilt on every request
        ' and postback.
        lblTitle.Text = Session("Activity_CustomLabel") & " Groups"
        Label1.Text = Session("Activity_CustomLabel") & " ID:"

        ' First load only. The grid must be bound by fp_FloodGrid before
        ' fp_DisplaySelectedGroupValues runs, because that routine walks the grid items to tick
        ' checkboxes. Any error while prefilling from Session("ActivityID") is swallowed and
        ' leaves the page blank.
        If Not Page.IsPostBack Then
            txtcActivityIDGr.Focus()
            Call fp_ImplementSecurities()
            Call fp_setBrowserCompSettings()
            Call fp_FloodGrid()
            Try
                If Session("ActivityID") <> "" Then
                    txtcActivityIDGr.Text = Session("ActivityID")
                    Call fp_DisplaySelectedGroupValues()
                End If
            Catch ex As Exception
            End Try
        End If
        'If coming from Forms.ActivityGroup  which is launched from Activity Codes we reflect the changes 
        If Session("FrmGroups") = "yes" Then
            ' Rebinding replaces the grid items with fresh rows from ActivityGroup. The flag is
            ' then cleared so the refresh happens once per return from the groups window.
            Call fp_FloodGrid()
            Session("FrmGroups") = ""
        End If

        ' Rebuilt on every load, postbacks included. A change to chkShowActiveOnly therefore
        ' reaches the autocomplete list without any code in its CheckedChanged handler. The value
        ' may be Nothing when the query fails.
        Dim dt As DataTable = fp_FillActivityID()
        Session("cActivityIDGroupTableAjax") = dt

        Call fp_ControlAttributes()
    End Sub

#End Region

#Region "Set the Browser nad Component Settings."
    ''' <summary>
    ''' Fixed inline widths for the two activity labels and the description box.
    ''' </summary>
    Private Sub fp_setBrowserCompSettings()
        Me.lblActCode.Style.Add("width", "100")
        Me.lblActSub.Style.Add("width", "100")
        Me.txtActivityDesc.Style.Add("width", "246")
    End Sub
#End Region

#Region "fp_ControlAttributes "
    'Section to add attributes to the controls.
    Private Sub fp_ControlAttributes()
        ' Both return controls close the browser window on the client. The server Click handlers
        ' below redirect instead, if a postback does reach them.
        cmdReturn.Attributes.Add("onclick", "javascript:window.close();")
        LnkReturn.Attributes.Add("href", "javascript:window.close();")

        ' Any value containing '[' is wiped on each key release before GetItems runs. Autocomplete
        ' is switched off so the browser's own suggestions do not cover the custom list.
        txtcActivityIDGr.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtcActivityIDGr.Attributes.Add("autocomplete", "off")
        txtcActivityIDGr.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcActivityIDGr')")
        ' Hidden1 is set to 1 by the list picker below. When focus comes back to the textbox after
        ' picking, the page posts back with the textbox as event target, so the server can load
        ' the picked ID through TextChanged.
        txtcActivityIDGr.Attributes.Add("onfocus", "if( document.getElementById('Hidden1').value==1) __doPostBack('txtcActivityIDGr','');")

        'Help
        lnkNewHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/activity_group.htm',false)")
        cmdNewHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/activity_group.htm',false)")

        'List
        imgListActID.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=3&ReqObj=""&CRul=False&reqtextbxName=txtcActivityIDGr&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden1').value=1;")
        imgListActID.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListActID.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        'New Button Section
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Activity','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Activity','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
    End Sub
#End Region

#Region " Implement Securities "
    ''' <summary>
    ''' Reads permission flags from session and disables the matching buttons. It runs only on first
    ''' load, and the disabled state carries across postbacks in view state.
    ''' </summary>
    Private Sub fp_ImplementSecurities()
        'Save
        If Session("giAC_ActivityGroupUpdate") = False Then
            cmdClearAll.Enabled = False
            lnkClearAll.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False
        End If

        'Delete
        If Session("giAC_AllowGroupDelete") = False Then
        End If

        'New
        If Session("giAC_ActivityGroupAddNew") = False Then
            cmdNew.Enabled = False
            lnkNew.Enabled = False
        End If

        'Print
        If Session("giAC_AllowGroupPrint") = False Then
        End If

    End Sub

#End Region

#Region " fp_FillActivityID "

    ''' <summary>
    ''' Builds the ActivityID list for the autocomplete box, filtered to active rows when
    ''' chkShowActiveOnly is ticked. Any exception returns Nothing rather than an empty table.
    ''' </summary>
    Private Function fp_FillActivityID() As DataTable
        Dim dt As DataTable = Nothing   ' For AutoComplete Box For ActivityID
        Try
            Dim strSQL As String
            strSQL = "SELECT ActivityID  AS ID "
            If chkShowActiveOnly.Checked = True Then
                strSQL = strSQL & " FROM Activity  WHERE IsInActive = 0 ORDER BY ActivityID;"
            Else
                strSQL = strSQL & " FROM Activity  ORDER BY ActivityID;"
            End If
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 1, 10, Session("MaximumRecords"), True)
            Return dt

        Catch ex As Exception
            Return dt
        Finally
        End Try
    End Function
#End Region

#Region "fp_FloodGrid"
    ''' <summary>
    ''' Binds every group whose IsInactive is not -1, ordered by AGID. Cell 1 of each grid item then
    ''' holds the AGID, which the save and tick logic compare against.
    ''' </summary>
    Private Sub fp_FloodGrid()
        ' fill the grid with Activity Group ID and description
        Dim strSQL As String
        Dim tDS As DataTable

        strSQL = "SELECT AGID,AGDesc FROM ActivityGroup where IsInactive<>-1 ORDER BY AGID;"
        tDS = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 100, Session("MaximumRecords"), False)

        ' With no groups the grid stays unbound and the page cannot save. Save and Clear All are
        ' disabled, and only Return stays usable.
        If tDS.Rows.Count > 0 Then
            gridActGrp.DataSource = tDS
            gridActGrp.DataBind()
        Else
            lblNoGroup.Visible = True
            lblNoGroup.Text = "No Group Exists., Please create " & Session("Activity_CustomLabel") & " Group(s) using BillQuick."
            cmdReturn.Enabled = True
            LnkReturn.Enabled = True
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdClearAll.Enabled = False
            lnkClearAll.Enabled = False
        End If
    End Sub
#End Region

#Region "fp_Display selected Project,Employee Group(ticked checkbox in Grid) Values"
    ''' <summary>
    ''' Loads the activity named in txtcActivityIDGr into the read-only fields, unticks every grid
    ''' checkbox, then calls fp_RefreshGrid to tick the groups stored for that ID. fp_RefreshGrid
    ''' only sets ticks when detail rows exist, so it depends on this clearing step.
    ''' </summary>
    Private Sub fp_DisplaySelectedGroupValues()
        Dim Tempval As Int16
        Dim ctrl As CheckBox
        Dim varSel As String
        Dim varcID As String
        varcID = txtcActivityIDGr.Text
        Dim strSQL As String
        Dim gCmd As OleDb.OleDbCommand
        Dim gdr As OleDb.OleDbDataReader
        Dim cnLocal As OleDb.OleDbConnection = CType(Session("cnGlobal"), OleDbConnection)

        ' Last grid index. An empty grid gives -1, so the checkbox loops do not run.
        Tempval = gridActGrp.Items.Count - 1
        varSel = String.Empty
        strSQL = "SELECT ActivityID, ActivityCode, ActivitySub, ActivityDescription FROM Activity WHERE ActivityID = ?;"

        gCmd = New OleDbCommand(strSQL, cnLocal)
        ' A Nothing text is replaced with an empty string so the positional OleDb parameter always
        ' has a value.
        gCmd.Parameters.AddWithValue("?", If(varcID, String.Empty))
        gdr = gCmd.ExecuteReader
        Try
        ' When no Activity row matches, the labels keep their previous text and no checkbox is
        ' cleared here. fp_RefreshGrid's no-rows branch then unticks them.
        While gdr.Read
            ' Code and description are only overwritten by non-empty values. The sub-code is taken
            ' whenever it is not null, even when empty.
            If Not IsDBNull(gdr.Item("ActivityCode")) AndAlso gdr.Item("ActivityCode") <> "" Then
                lblActCode.Text = gdr.Item("ActivityCode")
            End If

            If Not IsDBNull(gdr.Item("ActivitySub")) Then
                lblActSub.Text = gdr.Item("ActivitySub")
            End If

            If Not IsDBNull(gdr.Item("ActivityDescription")) AndAlso gdr.Item("ActivityDescription") <> "" Then
                txtActivityDesc.Text = gdr.Item("ActivityDescription")
            End If

            Dim iLoopCtr As Int16
            Dim SelVal As String
            For iLoopCtr = 0 To Tempval
                If iLoopCtr < 8 Then
                    ' Grid checkboxes are found by their unique name, where item i sits in
                    ' container ctl(i+2) padded to two digits. For i=0, "0" & 2 gives "02" and the
                    ' name gridActGrp$ctl02$chkSel. For i=7 it gives ctl09, and from i=8 the
                    ' number is used as is, so i=8 gives ctl10.
                    SelVal = 0 & (iLoopCtr + 2)
                    ctrl = CType(FindControl("gridActGrp$ctl" & SelVal & "$chkSel"), CheckBox)
                Else
                    ctrl = CType(FindControl("gridActGrp$ctl" & (iLoopCtr + 2) & "$chkSel"), CheckBox)
                End If
                If Not ctrl Is Nothing Then
                    If ctrl.Checked = True Then
                        ctrl.Checked = False
                    End If
                End If
            Next iLoopCtr
        End While
        Finally
            gdr.Close()
        End Try
        Call fp_RefreshGrid(varcID)
    End Sub


    ''' <summary>
    ''' Ticks the checkbox of each grid row whose AGID matches a detail row for pID, and unticks all
    ''' boxes when pID has no detail rows. On the matching path it never unticks, so callers must
    ''' clear first.
    ''' </summary>
    Private Sub fp_RefreshGrid(ByVal pID As String)
        Dim Tempval As Int16
        Dim ctrl As CheckBox
        Dim varSel As String
        Dim strSQL As String
        Dim gCmd As OleDb.OleDbCommand
        Dim gdr As OleDb.OleDbDataReader

        Tempval = gridActGrp.Items.Count - 1
        varSel = String.Empty

        strSQL = "Select AGID FROM ActivityGroupDetail WHERE ActivityID =?;"

        gCmd = New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
        gCmd.Parameters.AddWithValue("?", If(pID, String.Empty))
        gdr = gCmd.ExecuteReader
        If gdr.HasRows Then
            While gdr.Read
                Dim iLoopCtr As Int16
                Dim SelVal As String
                For iLoopCtr = 0 To Tempval
                    If iLoopCtr < 8 Then
                        SelVal = 0 & (iLoopCtr + 2)
                        ctrl = CType(FindControl("gridActGrp$ctl" & SelVal & "$chkSel"), CheckBox)
                    Else
                        ctrl = CType(FindControl("gridActGrp$ctl" & (iLoopCtr + 2) & "$chkSel"), CheckBox)
                    End If
                    If Not ctrl Is Nothing Then
                        ' Each detail row is compared with every grid item, so the cost is detail
                        ' rows times grid rows. Groups missing from the grid, such as inactive
                        ' ones, are simply not ticked.
                        If gdr.Item("AGID") = gridActGrp.Items.Item(iLoopCtr).Cells(1).Text Then
                            ctrl.Checked = True
                        End If
                    End If
                Next iLoopCtr
            End While

        Else
            Dim iLoopCtr As Int16
            Dim SelVal As String
            For iLoopCtr = 0 To Tempval
                If iLoopCtr < 8 Then
                    SelVal = 0 & (iLoopCtr + 2)
                    ctrl = CType(FindControl("gridActGrp$ctl" & SelVal & "$chkSel"), CheckBox)
                Else
                    ctrl = CType(FindControl("gridActGrp$ctl" & (iLoopCtr + 2) & "$chkSel"), CheckBox)
                End If
                If Not ctrl Is Nothing Then
                    ctrl.Checked = False
                End If
            Next iLoopCtr
        End If
        gdr.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Drops the cached autocomplete table from session before leaving for ActivityCodes.aspx, so
    ''' it is not kept after the page is left.
    ''' </summary>
    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        MaintainScrollPositionOnPostBack = False
        Session.Remove("cActivityIDGroupTableAjax")
        Response.Redirect("ActivityCodes.aspx")
    End Sub
    Private Sub LnkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkReturn.Click
        MaintainScrollPositionOnPostBack = False
        Session.Remove("cActivityIDGroupTableAjax")
        Response.Redirect("ActivityCodes.aspx")
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        Call fp_SaveGroup()

    End Sub

    ''' <summary>
    ''' Holds the open save transaction for the length of one fp_SaveGroup call. It is a field so
    ''' ff_ChechDupe can attach its query to the same transaction. Commands on a connection with a
    ''' pending OleDb transaction must have it assigned.
    ''' </summary>
    Private moSaveTrans As OleDbTransaction = Nothing

    ''' <summary>
    ''' Saves the checkbox state for the posted activity ID. Unticked groups are deleted first, then
    ''' ticked groups are inserted unless already present, all in one transaction. Any error rolls
    ''' back every change and shows a message.
    ''' </summary>
    Private Sub fp_SaveGroup()
        Dim strChkSel As String = String.Empty
        Dim strChkNotSel As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim ActivityIDSel As String = String.Empty
        Dim varSelectedActivityID As String = String.Empty
        Try
            Dim iRowsCount As Integer
            iRowsCount = gridActGrp.Items.Count
            ' The raw posted form value is read, not the control's Text. A blank value or an ID
            ' absent from Activity stops the save before any transaction begins.
            ActivityIDSel = Request.Form("txtcActivityIDGr") ' This is the selected Activity for which the groups need to be saved.
            If String.IsNullOrEmpty(ActivityIDSel) Then
                lblNoGroup.Visible = True
                lblNoGroup.Text = "Please enter a valid " & Session("Activity_CustomLabel") & " ID."
                Exit Sub
            End If
            Dim loChkCmd As New OleDbCommand("SELECT Count(*) FROM Activity WHERE ActivityID = ?", CType(Session("cnGlobal"), OleDbConnection))
            loChkCmd.Parameters.AddWithValue("?", ActivityIDSel)
            If loChkCmd.ExecuteScalar() = 0 Then
                loChkCmd.Dispose()
                lblNoGroup.Visible = True
                lblNoGroup.Text = "Please enter a valid " & Session("Activity_CustomLabel") & " ID."
                Exit Sub
            End If
            loChkCmd.Dispose()

            Dim iLoopCtr As Int32
            Dim Cnt As Int32
            Dim SelVal As String
            Dim ctrl As CheckBox


            ' Sorts each grid row's AGID into the ticked or unticked list, each entry followed by
            ' a comma. Rows whose checkbox cannot be found are left out of both lists.
            For iLoopCtr = 0 To iRowsCount - 1
                If iLoopCtr < 8 Then
                    SelVal = 0 & (iLoopCtr + 2)
                    ctrl = CType(FindControl("gridActGrp$ctl" & SelVal & "$chkSel"), CheckBox)
                Else
                    ctrl = CType(FindControl("gridActGrp$ctl" & (iLoopCtr + 2) & "$chkSel"), CheckBox)
                End If
                If Not ctrl Is Nothing Then
                    If ctrl.Checked Then
                        strChkSel &= gridActGrp.Items(iLoopCtr).Cells(1).Text & ","
                    ElseIf ctrl.Checked = False Then
                        strChkNotSel &= gridActGrp.Items(iLoopCtr).Cells(1).Text & ","
                    End If
                End If
            Next iLoopCtr

            ' Splitting the Selected and UnSelected values needs to be  Saved.
            Dim strNoSels() As String = Split(strChkSel, ",")
            ' The trailing comma makes Split yield one extra empty element. "A,B," gives three
            ' elements, so iransel is 2 and the loop covers indexes 0 and 1. An empty list splits
            ' to one element, iransel is 0, and the step is skipped.
            Dim strNoUnSels() As String = Split(strChkNotSel, ",")
            Dim iransel As Integer
            ' From here until Commit or Rollback, every command on the session connection,
            ' including ff_ChechDupe, must carry moSaveTrans.
            moSaveTrans = CType(Session("cnGlobal"), OleDbConnection).BeginTransaction()

            ' Use String NotSelected First and the Delete them first
            iransel = strNoUnSels.Length - 1

            If iransel >= 1 Then
                For Cnt = 0 To iransel - 1
                    ' Deleting a pair that was never stored affects no rows and is not an error,
                    ' so every unticked group can be sent.
                    strSQL = "DELETE FROM ActivityGroupDetail WHERE (ActivityID =?" & " AND AGID = ?);"
                    Dim loCmd As New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
                    loCmd.Transaction = moSaveTrans
                    loCmd.Parameters.AddWithValue("?", If(ActivityIDSel, String.Empty))
                    loCmd.Parameters.AddWithValue("?", If(strNoUnSels(Cnt), String.Empty))
                    loCmd.ExecuteNonQuery()
                    loCmd.Dispose()
                Next Cnt
            End If

            ' Using the String Selected then Insert them (except the duplicates)

            iransel = strNoSels.Length - 1

            If iransel >= 1 Then
                For Cnt = 0 To iransel - 1
                    ' The duplicate check runs inside the same transaction. Ticking an
                    ' already-linked group leaves its existing row alone, so saving twice does not
                    ' duplicate rows.
                    If ff_ChechDupe(ActivityIDSel, strNoSels(Cnt)) = False Then
                        Dim guid As System.Guid = System.Guid.NewGuid
                        ' Each new link row gets a fresh GUID string as its AGDetailID.
                        strSQL = "INSERT INTO ActivityGroupDetail(AGDetailID, ActivityID, AGID) VALUES(? , ?,?);"
                        Dim loCmd As New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
                        loCmd.Transaction = moSaveTrans
                        loCmd.Parameters.AddWithValue("?", guid.ToString)
                        loCmd.Parameters.AddWithValue("?", If(ActivityIDSel, String.Empty))
                        loCmd.Parameters.AddWithValue("?", If(strNoSels(Cnt), String.Empty))
                        loCmd.ExecuteNonQuery()
                        loCmd.Dispose()

                    End If
                Next Cnt
            End If

            ' Committing and then clearing the field keeps the Catch block from rolling back a
            ' finished transaction.
            moSaveTrans.Commit()
            moSaveTrans = Nothing
        Catch ex As Exception
            ' The field is Nothing when the failure came before BeginTransaction, for example a
            ' failed existence check, so only a started transaction is rolled back.
            If Not moSaveTrans Is Nothing Then
                moSaveTrans.Rollback()
                moSaveTrans = Nothing
            End If
            lblNoGroup.Visible = True
            lblNoGroup.Text = "The " & Session("Activity_CustomLabel") & " groups could not be saved."
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a link between activity val1 and group val2 already exists. It reads
    ''' through moSaveTrans, so it sees rows deleted or inserted earlier in the same save.
    ''' </summary>
    Private Function ff_ChechDupe(ByVal val1 As String, ByVal val2 As String) As Boolean
        Dim loCmd As New OleDbCommand("Select Count(*) from ActivityGroupDetail where ActivityID=? and AGID=?", CType(Session("cnGlobal"), OleDbConnection))
        loCmd.Transaction = moSaveTrans
        loCmd.Parameters.AddWithValue("?", If(val1, String.Empty))
        loCmd.Parameters.AddWithValue("?", If(val2, String.Empty))
        If loCmd.ExecuteScalar() > 0 Then
            ff_ChechDupe = True
        Else
            ff_ChechDupe = False
        End If
    End Function

    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClearAll.Click

        Call fp_clearAll()
    End Sub

    ''' <summary>
    ''' Rebinds the grid from the same query as fp_FloodGrid. The rebuilt items come back unticked,
    ''' apart from the ALL row that ItemDataBound forces on. Nothing is written to the database
    ''' until Save.
    ''' </summary>
    Private Sub fp_clearAll()
        'fill the grid with Activity Group ID and description
        Dim strSQL As String
        Dim tDS As New DataTable


        strSQL = "SELECT AGID,AGDesc FROM ActivityGroup where IsInactive<>-1 ORDER BY AGID;"
        tDS = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 100, Session("MaximumRecords"), False)

        gridActGrp.DataSource = tDS
        gridActGrp.DataBind()
    End Sub

    Private Sub lnkClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClearAll.Click
        Call fp_clearAll()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        Call fp_SaveGroup()
    End Sub

    Protected Sub chkShowActiveOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowActiveOnly.CheckedChanged

    End Sub

    ''' <summary>
    ''' Raised on postback when the textbox value changed, including after the onfocus postback
    ''' armed by the list picker.
    ''' </summary>
    Protected Sub txtcActivityIDGr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcActivityIDGr.TextChanged
        Call fp_DisplaySelectedGroupValues()
    End Sub

    ''' <summary>
    ''' A group whose AGID is ALL is shown ticked and locked, and its description cell is replaced
    ''' with "ALL &lt;label&gt; Codes". The checkbox is located by the same ctl(index+2) naming rule
    ''' as the other loops.
    ''' </summary>
    Protected Sub gridActGrp_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridActGrp.ItemDataBound
        Dim ctrl As CheckBox
        If e.Item.Cells(1).Text.Trim = "ALL" Then
            Dim varSel As String = String.Empty
            Dim SelVal As String
            Dim iLoopCtr As Int16 = CType(e.Item.ItemIndex, Int16)
            If iLoopCtr < 8 Then
                SelVal = 0 & (iLoopCtr + 2)
                ctrl = CType(FindControl("gridActGrp$ctl" & SelVal & "$chkSel"), CheckBox)
            Else
                ctrl = CType(FindControl("gridActGrp$ctl" & (iLoopCtr + 2) & "$chkSel"), CheckBox)
            End If
            If Not ctrl Is Nothing Then
                ctrl.Checked = True
                ctrl.Enabled = False
            End If
            e.Item.Cells(2).Text = "ALL&nbsp;" & Session("Activity_CustomLabel") & "&nbsp;Codes"
        End If
    End Sub

End Class
