' Lets a user copy an existing client contact record under a new ID. On first load the page checks
' the session, applies the add permission to the inputs, caches an "ID || company || last name ||
' first name" list in session for the type-ahead box, and preselects the contact held in session.
' Both save controls call fp_CreateClone. It validates the new ID and rejects duplicates. It then
' reads the source row, copies all its columns into a new row with the new ID, the current client
' and a cleared main flag, and inserts it. On success the window closes and calls its opener;
' cancelling drops the cached list.
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Configuration

Partial Class ClientContactClone
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Form Property Setting "
    Private Sub fp_MacSettings()
        txtCloneID.Style.Add("width", "228")
        txtcClientConID.Style.Add("width", "228")
    End Sub
#End Region

    ''' <summary>
    ''' Called on every request, including postbacks, after the first-load setup.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        'Restricting the user from saving unwanted character in the database.
        txtCloneID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        cmbCancel.Attributes.Add("onclick", "javascript:window.close()")
        lnkCancel.Attributes.Add("onclick", "javascript:window.close()")

        ' The returned script result can stop the postback when the source box is empty.
        cmbSave.Attributes.Add("onclick", "javascript:return chkEmptyTxt('txtcClientConID')")
        lnkSave.Attributes.Add("onclick", "javascript:return chkEmptyTxt('txtcClientConID')")


        ' Any '[' empties the box before GetItems looks up matches; browser autocomplete is turned
        ' off so its suggestions do not cover the match list.
        txtcClientConID.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")

        txtcClientConID.Attributes.Add("autocomplete", "off")
        txtcClientConID.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcClientConID')")
        ' Opens a separate list window and passes it the name of the box to fill.
        imgListCli.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=12&ReqObj=&CRul=True&reqtextbxName=txtcClientConID&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        imgListCli.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListCli.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
    End Sub

    Private Sub fp_FillClientConID()
        Try
            Dim SQL As String

            ' In SQL Server, + yields NULL if any part is NULL, so coalesce keeps those rows; ID
            ' C1 with no company gives "C1 ||  || Smith || Ann".
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                SQL = "SELECT  CliConID + ' || ' + coalesce(CliConCompany,'')  + ' || ' + coalesce(CliConLName,'')  + ' || ' + coalesce(CliConFName,'') as ID "
            Else
                SQL = "SELECT  CliConID & ' || ' & CliConCompany  & ' || ' & CliConLName  & ' || ' & CliConFName as ID "
            End If
            SQL += " FROM ClientContact ORDER BY CliConID;"

            ' The cached table is removed by the cancel handlers and RemoveAjaxTable; errors are
            ' swallowed, leaving any earlier value in place.
            Dim dtClientCon As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SQL, 1, 10, Session("MaximumRecords"), True)
            Session("cClientConTableAjax") = dtClientCon

        Catch Err As Exception

        Finally

        End Try
    End Sub

    Private Sub fp_CreateClone()
        Dim SQL As String = String.Empty
        Dim dt2 As DataTable
        Dim da2 As OleDbDataAdapter
        Dim dr2 As DataRow
        Dim cb2 As OleDbCommandBuilder

        ' Repeats the permission that Page_Load uses to disable the inputs; a missing session
        ' value converts to False.
        If Not CType(Session("AllowAddNew_ClientCon"), Boolean) Then
            Exit Sub
        End If

        Try
            ' The untrimmed text is tested for apostrophes and periods; a rejected ID only regains
            ' focus, with no message.
            If InStr(txtCloneID.Text, "'") > 0 Or InStr(txtCloneID.Text, ".") > 0 Or txtCloneID.Text.Trim = "" Then
                txtCloneID.Focus()
                Exit Sub
            End If

            ' The duplicate check registers its own alert before this exit.
            If (ff_IsDuplicateClientConID(txtCloneID.Text.Trim)) Then
                txtCloneID.Focus()
                Exit Sub
            End If

            SQL = "SELECT ClientContact.* FROM ClientContact WHERE CliConID=?;"
            da2 = New OleDbDataAdapter(SQL, CType(Session("cnGlobal"), OleDbConnection))
            da2.SelectCommand.Parameters.AddWithValue("?", txtcClientConID.Text)
            dt2 = New DataTable()
            ' The builder derives the INSERT that Update runs from the select's schema, so it must
            ' exist before Update.
            cb2 = New OleDbCommandBuilder(da2)
            da2.Fill(dt2)
            dr2 = dt2.NewRow
            ' When no row matches the source ID, Rows(0) throws IndexOutOfRangeException, which
            ' the handler below reports as a missing record.
            dr2.ItemArray = dt2.Rows(0).ItemArray 'clone
            dr2("ClientID") = Session("mClientID")
            ' The trimmed text is stored, matching the value used by the duplicate check above.
            dr2("CliConID") = txtCloneID.Text.Trim
            ' The copy is never saved as the main contact.
            dr2("CliConMain") = 0
            dt2.Rows.Add(dr2)
            ' Only the added row is inserted; the filled source row is unchanged.
            da2.Update(dt2)

            dt2 = Nothing

            Page.ClientScript.RegisterClientScriptBlock(GetType(ClientContactClone), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            Session("NewCCloneConID") = txtCloneID.Text.Trim 'to refresh the opener page
        Catch ex As Exception
            If TypeOf ex Is IndexOutOfRangeException Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ClientContactClone), "Alert Message", "<script language=Javascript> alert('Status: Record used for Cloning is not available in the BillQuick Database. It may be deleted by another user.') </script>")
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(ClientContactClone), "Alert Message", "<script language=Javascript> alert('Status: The record could not be saved.') </script>")
            End If
        Finally
            ' Runs on every path inside the Try, including the validation exits, so the new-ID box
            ' is always cleared.
            txtCloneID.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Counts rows with the trimmed ID. A count above zero registers an alert that uses the custom
    ''' label. Query errors reach fp_CreateClone's generic "could not be saved" alert.
    ''' </summary>
    Private Function ff_IsDuplicateClientConID(ByVal NewCliConID As String) As Boolean
        Dim Cmd As New OleDbCommand("SELECT Count(*) FROM ClientContact WHERE CliConID=?", CType(Session("cnGlobal"), OleDbConnection))
        Cmd.Parameters.AddWithValue("?", Trim(NewCliConID))
        Try
            ' A failed query is rethrown to the caller, so the ID is not treated as unique.
            If Cmd.ExecuteScalar() > 0 Then
                Page.ClientScript.RegisterStartupScript(GetType(ClientContactClone), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate " & Session("ClientCon_CustomLabel") & " ID." & Session("ClientCon_CustomLabel") & " ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch Err As Exception
            Throw
        Finally
            Cmd.Dispose()
        End Try
    End Function

    '*****************
    '*** Functions ***
    '*****************
    Private Sub cmbSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbSave.Click
        fp_CreateClone()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_CreateClone()
    End Sub

    Protected Sub cmbCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbCancel.Click
        Session.Remove("cClientConTableAjax")
    End Sub

    Protected Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        Session.Remove("cClientConTableAjax")
    End Sub

    ''' <summary>
    ''' Drops the cached list, then writes a close script straight into the response.
    ''' </summary>
    Protected Sub RemoveAjaxTable()
        'This function is use to Prevent browser hang
        Session.Remove("cClientConTableAjax")
        Response.Write("<script>window.close();</script>")
    End Sub


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A mismatch writes an expiry message and ends the response, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Defaults the label to "Client Contact"; appending "" turns a stored value into a string.
        Session("ClientCon_CustomLabel") = IIf(IsNothing(Session("ClientCon_CustomLabel")), "Client Contact", Session("ClientCon_CustomLabel") & "")
        Page.Title = Session("ClientCon_CustomLabel")

        If Not Page.IsPostBack Then
            txtCloneID.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmbSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            fp_MacSettings()
            fp_FillClientConID()
            txtcClientConID.Focus()
            Try
                ' In Visual Basic a missing session value compares equal to "", so the box stays
                ' empty.
                If Session("CliConID") <> "" Then
                    txtcClientConID.Text = Session("CliConID")
                End If
            Catch ex As Exception

            End Try
        End If


        fp_ControlAttributes()


    End Sub
End Class
