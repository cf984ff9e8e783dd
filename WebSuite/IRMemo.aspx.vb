Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
''' <summary>
''' Shows and saves the two memo fields of the transaction whose ID is held in
''' Session("IR_TransID"), using the OleDb connection kept in Session("cnGlobal"). Page_Load first
''' ends the response when the session ID check or the edit-memo permission check fails. On the
''' first request only, it reads both memos into the text boxes; for a voided invoice it reads them
''' from TransactionArchive and disables saving. Both save controls call fp_UpdateMemo, which writes
''' the trimmed text back, storing NULL for an empty box.
''' </summary>
Public Class IRMemo : Inherits System.Web.UI.Page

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both close controls close the browser window on the client, and each memo box calls the
        ' client function RemoveInvalidChrs on itself when it loses focus.
        LnkClose.Attributes.Add("href", "javascript:window.close()")
        cmdClose.Attributes.Add("onclick", "javascript:window.close()")
        txtMemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtMemo2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtMemo.Style.Add("width", "416px")
        txtMemo2.Style.Add("width", "416px")
        txtMemo.Style.Add("height", "74px")
        txtMemo2.Style.Add("height", "56px")

        ' Response.End stops the request here, so nothing below runs when the stored ID differs
        ' from the current session.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Session("AllowEditMemo_IR") = False Then
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this feature<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        Else
            ' Loading only on the first request keeps the user's edits in the boxes on postback,
            ' which is what fp_UpdateMemo reads.
            If Not Page.IsPostBack Then
                If Session("IR_TransID") Is Nothing Then
                    lblTop.Text = "No Invoice Selected for viewing Memo"
                    lblTop.ForeColor = Drawing.Color.Red
                Else
                    Dim oDataTable As New DataTable
                    Dim sMemo As String = ""
                    Dim sSQL As String = "SELECT TransactionTable.TransactionMemo, TransactionTable.TransactionMemo2 From TransactionTable WHERE "
                    sSQL &= "TransactionTable.TransactionID IN('" & Session("IR_TransID").ToString() & "');"
                    ' The Replace swaps every occurrence of the table name, so the select list,
                    ' FROM and WHERE all point to TransactionArchive. For example, the query
                    ' becomes "SELECT TransactionArchive.TransactionMemo, ... From
                    ' TransactionArchive WHERE TransactionArchive.TransactionID IN(...)".
                    If Session("IsVoidInv") IsNot Nothing Then
                        If Session("IsVoidInv") = True Then
                            sSQL = sSQL.Replace("TransactionTable", "TransactionArchive")
                            cmdSave.Enabled = False : lnkSave.Enabled = False
                        End If
                    End If

                    ' When the connection is closed, Fill opens it and closes it again afterwards.
                    Dim oAdapter As New OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))
                    Try
                        oAdapter.Fill(oDataTable)
                        If oDataTable.Rows.Count > 0 Then
                            ' Only the first row is used. Appending "" turns a DBNull into an
                            ' empty string, so the length check skips the CRTF2Text conversion for
                            ' missing memos.
                            sMemo = oDataTable.Rows(0).Item("TransactionMemo") & ""
                            If sMemo.Length > 0 Then txtMemo.Text = mdlGProc.CRTF2Text(sMemo)
                            sMemo = oDataTable.Rows(0).Item("TransactionMemo2") & ""
                            If sMemo.Length > 0 Then txtMemo2.Text = mdlGProc.CRTF2Text(sMemo)
                        End If
                        ' The hover image swaps are attached only after a successful read.
                        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
                        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
                        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
                        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
                    Catch ex As Exception
                        Response.Write("An Error occured while initializing page. <br>Error Details:<br>" & ex.Message)
                    Finally
                        oAdapter.Dispose()
                        oDataTable.Dispose()
                    End Try
                End If 'Check for Memo
            End If ' IsPostBack
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_UpdateMemo()
    End Sub

    ''' <summary>
    ''' The OleDb "?" placeholders are matched by position, so Memo1 must be added before Memo2. An
    ''' empty box adds no parameter. For example, if the first box is empty and the second holds
    ''' "abc", the query reads "TransactionMemo= NULL ,TransactionMemo2= ?" and carries one
    ''' parameter.
    ''' </summary>
    Private Sub fp_UpdateMemo()
        If Session("IR_TransID") Is Nothing Then
            lblTop.Text = "No Invoice Selected for viewing Memo"
            lblTop.ForeColor = Drawing.Color.Red
            Exit Sub
        End If
        Dim sSQL As String = "UPDATE TransactionTable SET TransactionTable.TransactionMemo="
        Dim oConn As OleDbConnection = CType(Session("cnGlobal"), OleDbConnection)
        Dim oCmd As New OleDbCommand()
        Dim bOpened As Boolean = False
        Try
            Dim sMemo As String = txtMemo.Text.Trim
            If sMemo = "" Then
                sSQL &= " NULL "
            Else
                sSQL &= " ? "
                oCmd.Parameters.Add("@Memo1", OleDbType.LongVarWChar).Value = sMemo
            End If
            sSQL &= " ,TransactionTable.TransactionMemo2= "
            sMemo = txtMemo2.Text.Trim
            If sMemo = "" Then
                sSQL &= " NULL "
            Else
                sSQL &= " ? "
                oCmd.Parameters.Add("@Memo2", OleDbType.LongVarWChar).Value = sMemo
            End If
            ' Here the ID is wrapped in braces inside the quotes.
            sSQL &= " WHERE TransactionTable.TransactionID IN('{" & Session("IR_TransID").ToString() & "}');"
            oCmd.CommandText = sSQL
            oCmd.Connection = oConn
            ' bOpened records whether this method opened the connection, so the Finally block
            ' closes only a connection it opened and leaves an already open session connection as
            ' it was.
            If oConn.State = ConnectionState.Closed Then
                oConn.Open()
                bOpened = True
            End If
            oCmd.ExecuteNonQuery()
        Catch ex As Exception
            ' The error is shown in the label with its message HTML-encoded, and the page stays
            ' open.
            lblTop.Text = "An Error occured while saving Memo. Error Details: " & HttpUtility.HtmlEncode(ex.Message)
            lblTop.ForeColor = Drawing.Color.Red
        Finally
            oCmd.Dispose()
            If bOpened Then oConn.Close()
        End Try
    End Sub


    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_UpdateMemo()
    End Sub
End Class
