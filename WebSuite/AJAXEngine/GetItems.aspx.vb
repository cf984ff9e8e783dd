' The type-ahead's server half (AJAXEngine/GetItems.aspx). The AJAX engine and the pages keep their look-up lists
' in the Session, one DataTable each whose ID column reads "ID;. description;. ..." (or "ID || description");
' the type-ahead (GetItems in Script/General.js) asks here for the entries of list "key" that begin with the typed
' "text", or hold it anywhere when any=1, and gets at most Session("NOOFAJAXRECORDS") of them, one a line.
Partial Public Class AJAXEngine_GetItems
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dt As DataTable = TryCast(Session(Request.QueryString("key") & ""), DataTable)
        Dim text As String = LCase(Request.QueryString("text") & "")
        Dim found As New List(Of String)
        If dt IsNot Nothing Then
            Dim col As Integer = IIf(dt.Columns.Contains("ID"), dt.Columns.IndexOf("ID"), 0)
            For Each r As DataRow In dt.Rows
                Dim at As Integer = LCase(r(col).ToString).IndexOf(text)
                If at = 0 OrElse (at > 0 And Request.QueryString("any") = "1") Then found.Add(r(col).ToString)
                If found.Count = CInt(Session("NOOFAJAXRECORDS")) Then Exit For
            Next
        End If
        Response.ContentType = "text/plain"
        Response.Write(String.Join(vbLf, found.ToArray))
        Response.End()
    End Sub
End Class
