''' <summary>
''' The report file picker that the report list's browse button opens (ReportList/Resources.aspx):
''' lists the .rpt files under the site's Reports folder (shown relative to Reports); a file's link puts
''' its bare file name, as ReportList.ReportFileName keeps it, into the opener's reqtextbxName box and
''' closes.
''' </summary>
Partial Public Class Resources
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ls_Root As String = IO.Path.Combine(Request.PhysicalApplicationPath, "Reports")
        If Not IO.Directory.Exists(ls_Root) Then Exit Sub
        For Each ls_File As String In IO.Directory.GetFiles(ls_Root, "*.rpt", IO.SearchOption.AllDirectories)
            Dim ls_Name As String = ls_File.Substring(ls_Root.Length).TrimStart(IO.Path.DirectorySeparatorChar).Replace(IO.Path.DirectorySeparatorChar, "\"c)
            Dim lo_Link As New HyperLink
            lo_Link.Text = ls_Name
            lo_Link.NavigateUrl = "javascript:window.opener.document.getElementById('" & Request.QueryString("reqtextbxName") & "').value='" & IO.Path.GetFileName(ls_File).Replace("'", "\'") & "';window.close();"
            phList.Controls.Add(lo_Link)
            phList.Controls.Add(New LiteralControl("<br />"))
        Next
    End Sub
End Class
