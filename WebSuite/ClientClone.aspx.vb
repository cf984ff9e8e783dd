Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ClientClone
    Inherits System.Web.UI.Page

    '**************************************************************
    '*  The following procedures used for general purposes
    '**************************************************************

#Region " Web Form Designer Generated Code "

    'The Web Form Designer requires this call.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The Web Form Designer requires this method call
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Private Routines "

    ''' <summary>
    ''' Stops with a message unless the session is still valid. On the first request only, it sets
    ''' save permissions, sizes the text boxes, loads the client list and pre-fills the source ID.
    ''' Script wiring is applied on every request, postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The session counts as valid only while the stored "ID" value equals the current
        ' SessionID. Otherwise the message is written and Response.End halts the request, so
        ' nothing below runs and no event handler fires.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' The title joins the configurable client label and the word Clone with a non-breaking
        ' space, so a label "Customer" gives "Customer&nbsp;Clone".
        Page.Title = CStr(Session("Client_CustomLabel") & "&nbsp;Clone")
        If Page.IsPostBack = False Then
            ' The new ID box and both save controls depend on the same AllowAddNew_Client session
            ' flag, so a user without add rights can view the page but cannot submit a clone.
            txtCloneID.Enabled = CBool(Session("AllowAddNew_Client"))
            cmbSave.Enabled = CBool(Session("AllowAddNew_Client"))
            lnkSave.Enabled = CBool(Session("AllowAddNew_Client"))
            fp_MacSettings()
            ' The list built here is kept in session under cClientTableAjax until a cancel handler
            ' removes it.
            fp_FillClientID()
            txtcClientID.Focus()
            Try
                ' Any exception from comparing or converting the session value is ignored, leaving
                ' the source box empty.
                If Session("cClientID") <> "" Then txtcClientID.Text = CStr(Session("cClientID"))
            Catch ex As Exception
            End Try
        End If
        fp_ControlAttributes()
    End Sub

    Private Sub fp_MacSettings()
        txtCloneID.Style.Add("width", "228")
        txtcClientID.Style.Add("width", "228")
    End Sub


    ''' <summary>
    ''' The save controls return the result of chkEmptyTxt on the source box, so a false result
    ''' cancels the postback before the server is reached.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        txtCloneID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        cmbCancel.Attributes.Add("onclick", "javascript:window.close()")
        lnkCancel.Attributes.Add("onclick", "javascript:window.close()")
        cmbSave.Attributes.Add("onclick", "javascript:return chkEmptyTxt('txtcClientID')")
        lnkSave.Attributes.Add("onclick", "javascript:return chkEmptyTxt('txtcClientID')")
        ' Typing a '[' anywhere clears the whole source box before GetItems runs with the key
        ' event.
        txtcClientID.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtcClientID.Attributes.Add("autocomplete", "off")
        txtcClientID.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcClientID')")
        ' The list popup receives the source box name and the current SkipEmployeeControl session
        ' value in its query string.
        imgListCli.Attributes.Add("onclick", "javascript:var Nwnd= window.open" & _
                                         "('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&CRul=True&" & _
                                         "reqtextbxName=txtcClientID&flts=False&SkipEmployeeControl=" & Session("giClient_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        imgListCli.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListCli.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

    End Sub

    '-------------------------------------
    Private Sub fp_FillClientID()
        '-------------------------------------
        Dim strClientSQL As String
        Try
            ' On SQL, coalesce turns null name columns into empty strings so the concatenation
            ' never yields null. For example C1, Acme, null, Ann gives "C1 || Acme ||  || Ann".
            ' The other branch joins with & and no coalesce.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                strClientSQL = "SELECT  Client.ClientID + ' || ' + coalesce(ClientCompany,'')  + ' || ' + coalesce(ClientLName,'')  + ' || ' + coalesce(ClientFName,'') as ID "
            Else
                strClientSQL = "SELECT  Client.ClientID & ' || ' & ClientCompany  & ' || ' & ClientLName  & ' || ' & ClientFName as ID "
            End If

            strClientSQL &= " FROM CLIENT "

            ' Rows are limited to clients reached through a Project whose ID is a ControlType 1
            ' EmployeeControl entry for the user. This applies only when employee control is not
            ' skipped, security is on, and the user is not SUPERVISOR in any letter case. Quotes
            ' in the user ID are doubled before it is embedded.
            If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                strClientSQL &= " INNER JOIN (SELECT DISTINCT Project.CLIENTID FROM Project INNER JOIN "
                strClientSQL &= "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                strClientSQL &= "EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC2 "
                strClientSQL &= "ON Project.ProjectID = EC2.ControlID) EC "
                strClientSQL &= "ON Client.ClientID = EC.ClientID "
            End If

            strClientSQL &= " ORDER BY Client.ClientID;"

            ' The catch is empty, so a failed query leaves whatever table was already in session
            ' untouched.
            Session("cClientTableAjax") = gf_GetDataTable(CType(Session("CnGlobal"), OleDbConnection), strClientSQL, 1, 10, Session("MaximumRecords"), True)
        Catch ex As Exception
        Finally
        End Try
    End Sub

    '**************************************************************
    '*     The following procedures used to save Clone ID
    '**************************************************************

    Private Sub fp_CreateClone()
        Dim strSQL As String = String.Empty
        Try
            ' An ID containing an apostrophe or a period, or blank after trimming, is refused
            ' silently by refocusing the box. Exit Sub inside Try still runs the Finally, so the
            ' box is cleared even then.
            If InStr((txtCloneID.Text), "'") > 0 Or InStr((txtCloneID.Text), ".") > 0 Or txtCloneID.Text.Trim = "" Then txtCloneID.Focus() : Exit Sub
            ' The duplicate check shows its own alert before returning True.
            If ff_IsDuplicateClientID(txtCloneID.Text.Trim) Then
                txtCloneID.Focus()
                Exit Sub
            End If

            ' OleDb binds ? placeholders by position, so the parameter name is not used. The
            ' source ID is passed untrimmed, unlike the new ID.
            strSQL = "SELECT Client.* FROM Client WHERE ClientID=?;"

            Dim DadCClone As New OleDbDataAdapter(strSQL, CType(Session("cnGlobal"), OleDbConnection))
            DadCClone.SelectCommand.Parameters.AddWithValue("@ClientID", txtcClientID.Text)
            Dim DstCClone As New DataTable
            Dim objCloneSQLCmdBuilder As New OleDbCommandBuilder(DadCClone)
            ' When no client has the source ID, Fill returns no rows and the Rows(0) access below
            ' throws IndexOutOfRangeException, which the first catch branch reports.
            DadCClone.Fill(DstCClone)
            'Create a New row
            Dim drCloneRowNew As DataRow = DstCClone.NewRow

            'Duplicate old values in new row
            drCloneRowNew.ItemArray = DstCClone.Rows(0).ItemArray

            'Over-write new ID in new row
            drCloneRowNew.Item("ClientID") = txtCloneID.Text.Trim

            'Add new row in the DataTable
            DstCClone.Rows.Add(drCloneRowNew)
            ' Only the added row is pending, so Update issues a single INSERT built by the command
            ' builder. The copied source row stays unchanged and is not written back.
            DadCClone.Update(DstCClone)
            DstCClone = Nothing

            ' The close-and-refresh script is registered after the insert has already been
            ' committed, and before the group tables are updated.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ClientClone), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            Session("NewCCloneID") = txtCloneID.Text.Trim
            mdlGProc.gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDb.OleDbConnection), txtCloneID.Text.Trim, "Client", CStr(Session("gs_DataProvider")), "")

        Catch ex As Exception

            ' A missing source row gets a specific alert; every other failure, including one
            ' rethrown by the duplicate check, gets the generic save alert.
            If TypeOf ex Is IndexOutOfRangeException Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ClientClone), "Alert Message", "<script language=Javascript> alert('Status: Record used for Cloning is not available in the BillQuick Database. It may be deleted by another user.') </script>")
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(ClientClone), "Alert Message", "<script language=Javascript> alert('Status: The record could not be saved.') </script>")
            End If

        Finally
            ' Clearing here covers success, every early exit and every failure alike.
            txtCloneID.Text = ""
        End Try
    End Sub

    Private Function ff_IsDuplicateClientID(ByVal NewClientID As String) As Boolean

        ' Checks the database to see if the client ID supplied is already
        ' in the Client table. If so, let them know that it is a duplicate.
        ' Function accepts a Client ID to be verified. Returns True for duplicate
        ' exists, False for no duplicate.
        Dim cmd_Check_Client As New OleDbCommand("SELECT Count(*) FROM Client WHERE ClientID=?", CType(Session("cnGlobal"), OleDbConnection))
        ' The ID is trimmed again here, so untrimmed callers are compared the same way.
        cmd_Check_Client.Parameters.AddWithValue("@ClientID", Trim(NewClientID))
        Try
            ' ExecuteScalar returns an Object whose late-bound comparison with 0 treats any
            ' positive count as a duplicate.
            If cmd_Check_Client.ExecuteScalar() > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ClientClone), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate " & Session("Client_CustomLabel") & " ID." & Session("Client_CustomLabel") & " ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Rethrowing lets fp_CreateClone report a failed check as an unsaved record instead of
            ' treating it as no duplicate.
            Throw
        Finally
            cmd_Check_Client.Dispose()
        End Try
    End Function

#End Region

#Region " Button Click Events "

    Private Sub cmbSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbSave.Click
        fp_CreateClone()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        ' Unlike the image button, the link also checks on the server that a source ID was
        ' entered.
        If txtcClientID.Text.Trim <> "" Then fp_CreateClone()
    End Sub

    ''' <summary>
    ''' The window itself is closed by the client-side onclick script; this only drops the cached
    ''' client list from session.
    ''' </summary>
    Protected Sub cmbCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbCancel.Click
        Session.Remove("cClientTableAjax")
    End Sub

    Protected Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        Session.Remove("cClientTableAjax")
    End Sub

    ''' <summary>
    ''' This removes the same cached list and then closes the window by writing a script to the
    ''' response.
    ''' </summary>
    Protected Sub RemoveAjaxTable()
        Session.Remove("cClientTableAjax")
        Response.Write("<script>window.close();</script>")
    End Sub

#End Region

End Class
