''' <summary>
''' Starts the site (start.sh, nginx and fastcgi-mono-server4) on a free loopback port from a scratch
''' copy of the built web root, so its settings file and data files start fresh and the checkout stays
''' clean. The copy and the processes go when the fixture is disposed.
''' </summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly BaseUrl As String
    Private ReadOnly _host As Process

    Public Sub New()
        Dim repo As String = RepoRoot()
        Root = Path.Combine(Path.GetTempPath(), "websuite-site-" & Guid.NewGuid().ToString("N"))
        CopyTree(Path.Combine(repo, "001_WebSuite", "src"), Root)
        Dim port As Integer = FreePort()
        BaseUrl = "http://127.0.0.1:" & port & "/"
        Dim info As New ProcessStartInfo("bash", """" & Path.Combine(repo, "start.sh") & """ --no-build " & port & " """ & Root & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        _host = Process.Start(info)
        _host.BeginOutputReadLine()
        _host.BeginErrorReadLine()
        Dim until As Date = Now.AddSeconds(60)
        Do
            Try
                Dim req As HttpWebRequest = CType(WebRequest.Create(BaseUrl & "web.config.missing"), HttpWebRequest)
                req.Timeout = 5000
                Using resp As WebResponse = req.GetResponse()
                End Using
                Exit Do
            Catch ex As WebException When ex.Response IsNot Nothing AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
                Exit Do
            Catch ex As WebException
                If ex.Response IsNot Nothing Then ex.Response.Close()
                If Now > until Then Throw New InvalidOperationException("The site did not start on " & BaseUrl)
                Threading.Thread.Sleep(300)
            End Try
        Loop
    End Sub

    ''' <summary>A new browser session (its own cookies) on this site.</summary>
    Public Function Browser() As Browser
        Return New Browser(BaseUrl)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Process.Start("kill", "-TERM " & _host.Id).WaitForExit()
            _host.WaitForExit(15000)
        Catch
        End Try
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub

    Public Shared Function RepoRoot() As String
        Dim dir As String = Path.GetDirectoryName(GetType(Site).Assembly.Location)
        Do Until File.Exists(Path.Combine(dir, "start.sh"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return dir
    End Function

    Private Shared Sub CopyTree(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(source)
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(source)
            If Path.GetFileName(d) <> "obj" Then CopyTree(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    Private Shared Function FreePort() As Integer
        Dim rnd As New Random()
        Do
            Dim port As Integer = rnd.Next(20000, 40000)
            Dim ok As Boolean = True
            For Each p As Integer In {port, port + 10000}
                Try
                    Dim l As New Sockets.TcpListener(IPAddress.Loopback, p)
                    l.Start()
                    l.Stop()
                Catch
                    ok = False
                End Try
            Next
            If ok Then Return port
        Loop
    End Function
End Class
