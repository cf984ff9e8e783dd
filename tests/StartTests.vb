Public Class StartTests
    Implements IClassFixture(Of Site)

    Private ReadOnly _site As Site

    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    <Fact>
    Public Sub A_fresh_install_is_sent_from_the_login_page_to_the_startup_options()
        Dim b As Browser = _site.Browser()
        b.Get("")
        Assert.EndsWith("/Admin/frmStartupOptions.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Sub
End Class
