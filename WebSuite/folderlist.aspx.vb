''' <summary>
''' The file/folder browser window that the browse buttons open (folderlist.aspx at the site root and
''' Admin/folderlist.aspx): lists the folders (and with SelMode=File the files of FileType) under RootFolder
''' (the web root's RootFolder, or the file system with IsAbsolutePath=True), and hands the chosen path
''' to the opener's txtBox (relative to RootFolder, or absolute) with backslashes, then closes.
''' </summary>
Partial Public Class folderlist
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lb_Abs As Boolean = (Request.QueryString("IsAbsolutePath") = "True")
        Dim ls_Box As String = Request.QueryString("txtBox")
        Dim ls_Root As String = IIf(lb_Abs, IO.Path.GetPathRoot(Server.MapPath(".")), Server.MapPath("~/" & Request.QueryString("RootFolder")))
        Dim ls_Query As String = Request.Url.Query
        If ls_Query.IndexOf("&Dir=") >= 0 Then ls_Query = ls_Query.Substring(0, ls_Query.IndexOf("&Dir="))
        If lb_Abs And Request.QueryString("Dir") Is Nothing Then
            'start at the folder of the path already in the opener's box
            ClientScript.RegisterStartupScript(Me.GetType(), "start", "var v=window.opener?window.opener.document.getElementById('" & ls_Box & "').value:'';if(v!='')location.replace(location.href+'&Dir='+encodeURIComponent(v));", True)
        End If
        Dim ls_Dir As String = IO.Path.Combine(ls_Root, (Request.QueryString("Dir") & "").Replace("\", IO.Path.DirectorySeparatorChar))
        Do While Not IO.Directory.Exists(ls_Dir) And ls_Dir.Length > ls_Root.Length
            ls_Dir = IO.Path.GetDirectoryName(ls_Dir)
        Loop
        lblPath.Text = ShownPath(ls_Dir, ls_Root, lb_Abs)
        If Not IO.Directory.Exists(ls_Dir) Then Exit Sub
        If ls_Dir.TrimEnd(IO.Path.DirectorySeparatorChar).Length > ls_Root.TrimEnd(IO.Path.DirectorySeparatorChar).Length Then
            AddLink("..", "folderlist.aspx" & ls_Query & "&Dir=" & Server.UrlEncode(ShownPath(IO.Path.GetDirectoryName(ls_Dir), ls_Root, lb_Abs)))
        End If
        If Request.QueryString("SelMode") = "Folder" Then
            'the chosen folder takes the file name already in the box
            AddLink("[Select this folder]", "javascript:var t=window.opener.document.getElementById('" & ls_Box & "');t.value='" & ScriptText(lblPath.Text.TrimEnd("\"c) & "\") & "'+t.value.substring(t.value.lastIndexOf('\\')+1);window.close();")
        End If
        Dim ls_Entry As String
        For Each ls_Entry In IO.Directory.GetDirectories(ls_Dir)
            AddLink("[" & IO.Path.GetFileName(ls_Entry) & "]", "folderlist.aspx" & ls_Query & "&Dir=" & Server.UrlEncode(ShownPath(ls_Entry, ls_Root, lb_Abs)))
        Next
        If Request.QueryString("SelMode") = "File" Then
            For Each ls_Entry In IO.Directory.GetFiles(ls_Dir, "*." & Request.QueryString("FileType"))
                AddLink(IO.Path.GetFileName(ls_Entry), "javascript:window.opener.document.getElementById('" & ls_Box & "').value='" & ScriptText(ShownPath(ls_Entry, ls_Root, lb_Abs)) & "';window.close();")
            Next
        End If
    End Sub

    'the path in the form the callers keep it: absolute, or relative to RootFolder, with backslashes
    Private Function ShownPath(ByVal as_Path As String, ByVal as_Root As String, ByVal ab_Abs As Boolean) As String
        If Not ab_Abs Then as_Path = as_Path.Substring(Math.Min(as_Root.Length, as_Path.Length)).TrimStart(IO.Path.DirectorySeparatorChar)
        Return as_Path.Replace(IO.Path.DirectorySeparatorChar, "\"c)
    End Function

    Private Function ScriptText(ByVal as_Text As String) As String
        Return as_Text.Replace("\", "\\").Replace("'", "\'")
    End Function

    Private Sub AddLink(ByVal as_Text As String, ByVal as_Url As String)
        Dim lo_Link As New HyperLink
        lo_Link.Text = as_Text
        lo_Link.NavigateUrl = as_Url
        phList.Controls.Add(lo_Link)
        phList.Controls.Add(New LiteralControl("<br />"))
    End Sub
End Class
