''' <summary>Settings, users, logs, management and report pages (issues 8 and 9).</summary>
Public Class AdminTests
    Implements IClassFixture(Of Site)

    Private ReadOnly _site As Site

    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    <Fact>
    Public Sub Global_settings_refuse_a_request_without_a_login()
        Dim b As Browser = _site.Browser()
        Dim html As String = b.Get("GlobalSettings.aspx")
        Assert.Contains("Session has been expired", html)
        Assert.DoesNotContain("lnkSave", html)
    End Sub

    <Fact>
    Public Sub The_report_viewer_shows_the_error_screen_when_the_report_cannot_be_opened()
        Dim b As Browser = _site.Browser()
        Dim html As String = b.Get("WebiReports/Report_View.aspx")
        Assert.Contains("Page Error", html)
        Assert.DoesNotContain("<th>Selection formula</th>", html)
    End Sub
End Class
