''' <summary>
''' Starts the site (start.sh, nginx and fastcgi-mono-server4) on a free loopback port from a scratch
''' copy of the built web root, so its settings file and data files start fresh and the checkout stays
''' clean. The copy and the processes go when the fixture is disposed.
''' It also makes data files through the startup options, logs in, and reads and writes the data file straight.
''' </summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly BaseUrl As String
    Private ReadOnly _host As Process

    Public Sub New()
        Dim repo As String = RepoRoot()
        Root = Path.Combine(Path.GetTempPath(), "websuite-site-" & Guid.NewGuid().ToString("N"))
        CopyTree(Path.Combine(repo, "WebSuite"), Root)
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

    ''' <summary>The data file the site uses: the one made last by NewDataFile (path with forward slashes).</summary>
    Public DataFile As String

    ''' <summary>A data file path in a folder of its own inside the scratch copy, written as the code expects it.</summary>
    Public Function DataPath(ByVal name As String) As String
        Return (Root & "/data/" & name & "/" & name & ".mdb").Replace("/", "\")
    End Function

    ''' <summary>Startup options (openAs NEW, OPEN or SAMPLE) reached as the login page sends a fresh install there.</summary>
    Public Function StartupOptions(ByVal openAs As String) As Browser
        Dim b As Browser = Browser()
        b.Get("")
        b.Get("Admin/frmStartupOptions.aspx?ReturnURL=" & BaseUrl & "default.aspx&ReturnPath=" & Root & "&OpenAs=" & openAs)
        Return b
    End Function

    ''' <summary>Creates a new JET data file through the startup options; the browser ends on the login page.</summary>
    Public Function NewDataFile(Optional ByVal company As String = "Test Co") As Browser
        Dim fileName As String = DataPath(Guid.NewGuid().ToString("N"))
        Dim b As Browser = StartupOptions("NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", Fields("txtCompanyName", company, "txtDatabaseName", fileName))
        DataFile = fileName.Replace("\", "/")
        Return b
    End Function

    ''' <summary>Logs in as supervisor on the login page the browser shows.</summary>
    Public Sub LogIn(ByVal b As Browser, Optional ByVal password As String = "supervisor")
        b.Click("cmdOK", Fields("txtID", "supervisor", "txtPW", password))
    End Sub

    ''' <summary>A new browser logged in as supervisor to the data file the site uses, on the main page.</summary>
    Public Function LoggedIn() As Browser
        Dim b As Browser = Browser()
        b.Get("default.aspx")
        LogIn(b)
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Return b
    End Function

    ''' <summary>A new data file of its own, then a browser logged in to it as supervisor, on the main page.</summary>
    Public Function LoggedInToNewDataFile() As Browser
        Dim b As Browser = NewDataFile()
        LogIn(b)
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Return b
    End Function

    ''' <summary>On a new data file: employee E900, a web user with the default rights, and security turned on.</summary>
    Public Sub NewDataFileWithSecurityOnAndWebUserE900()
        Dim b As Browser = LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E900", "txtEmpFName", "Ann", "txtEmpLName", "Lee", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Get("UserManagement.aspx")
        b.Post(Fields(b.CheckBoxName("igridWebUsers", "ichkWebUsers", "E900"), "on"), "ilnkbtnSave")
        b.Get("Security/FrmSecurity.aspx")
        b.Post(Fields("ddlEmployee", "SUPERVISOR"), "ddlEmployee")
        b.Click("cmdSave", Fields("rptModules$ctl00$chkFlags$0", "on"))
    End Sub

    ''' <summary>A browser logged in as E900 (password: its ID).</summary>
    Public Function LoggedInAsE900() As Browser
        Dim employee As Browser = Browser()
        employee.Get("default.aspx")
        employee.Click("cmdOK", Fields("txtID", "E900", "txtPW", "E900"))
        Return employee
    End Function

    ''' <summary>Runs SQL on the data file straight; values fill its ? parameters in order.</summary>
    Public Function Execute(ByVal sql As String, ParamArray values() As Object) As Integer
        Using cn As SqliteConnection = OpenDataFile(), cmd As New SqliteCommand(sql, cn)
            For Each v As Object In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = v})
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>The first value the SQL reads from the data file.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        Using cn As SqliteConnection = OpenDataFile(), cmd As New SqliteCommand(sql, cn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The rows the SQL reads from the data file, each its values joined by |.</summary>
    Public Function Rows(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using cn As SqliteConnection = OpenDataFile(), cmd As New SqliteCommand(sql, cn), r As SqliteDataReader = cmd.ExecuteReader()
            While r.Read()
                result.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture))))
            End While
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Adds a row (column, value pairs) to a table of the data file; numeric and Yes/No columns left
    ''' out start at 0, as Access fills them.
    ''' </summary>
    Public Sub Insert(ByVal table As String, ParamArray pairs() As Object)
        Dim values As New Dictionary(Of String, Object)
        Using cn As SqliteConnection = OpenDataFile()
            Using info As New SqliteCommand("PRAGMA table_info(" & table & ")", cn), r As SqliteDataReader = info.ExecuteReader()
                While r.Read()
                    If {"INTEGER", "DOUBLE"}.Contains(r.GetString(2).ToUpper()) Then values(r.GetString(1)) = 0
                End While
            End Using
            For i As Integer = 0 To pairs.Length - 2 Step 2
                values(CStr(pairs(i))) = pairs(i + 1)
            Next
            Using cmd As New SqliteCommand("INSERT INTO " & table & " (" & String.Join(",", values.Keys) & ") VALUES (" & String.Join(",", values.Keys.Select(Function(k) "@" & k)) & ")", cn)
                For Each kv As KeyValuePair(Of String, Object) In values
                    cmd.Parameters.AddWithValue("@" & kv.Key, kv.Value)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Function OpenDataFile() As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & DataFile & ";Default Timeout=30")
        cn.Open()
        Return cn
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

''' <summary>The site with a new JET data file of its own, made once when the fixture starts.</summary>
Public Class SiteWithDataFile
    Inherits Site

    Public Sub New()
        NewDataFile()
    End Sub
End Class
