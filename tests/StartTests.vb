Public Class StartTests
    Implements IClassFixture(Of Site)

    Private ReadOnly _site As Site

    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    Private Shared Function F(ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To kv.Length - 2 Step 2
            d(kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    ''' <summary>A data file path in a folder of its own inside the site's scratch copy, written as the code expects it.</summary>
    Private Function DataPath(ByVal name As String) As String
        Return (_site.Root & "/data/" & name & "/" & name & ".mdb").Replace("/", "\")
    End Function

    ''' <summary>Startup options reached as the login page sends a fresh install there.</summary>
    Private Function StartupOptions(ByVal openAs As String) As Browser
        Dim b As Browser = _site.Browser()
        b.Get("")
        b.Get("Admin/frmStartupOptions.aspx?ReturnURL=" & _site.BaseUrl & "default.aspx&ReturnPath=" & _site.Root & "&OpenAs=" & openAs)
        Return b
    End Function

    ''' <summary>Creates a new JET data file through the startup options; the browser ends on the login page.</summary>
    Private Function NewDataFile(ByVal company As String) As Browser
        Dim b As Browser = StartupOptions("NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", F("txtCompanyName", company, "txtDatabaseName", DataPath(Guid.NewGuid().ToString("N"))))
        Return b
    End Function

    Private Shared Sub LogIn(ByVal b As Browser, ByVal pwd As String)
        b.Click("cmdOK", F("txtID", "supervisor", "txtPW", pwd))
    End Sub

    <Fact>
    Public Sub A_fresh_install_is_sent_from_the_login_page_to_the_startup_options()
        File.Copy(Path.Combine(Site.RepoRoot(), "001_WebSuite", "src", "Setting", "BQWEBIS2008.ini"), Path.Combine(_site.Root, "Setting", "BQWEBIS2008.ini"), True)
        Dim b As Browser = _site.Browser()
        b.Get("")
        Assert.EndsWith("/Admin/frmStartupOptions.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub A_new_data_file_logs_in_as_supervisor_to_the_main_page_and_logs_out()
        Dim b As Browser = NewDataFile("Start Test Co")
        Assert.Contains("DBMode=NEW", b.Url)
        Assert.StartsWith("Start Test Co Using", b.Text("lblCompany"))
        LogIn(b, "supervisor")
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Contains("Start Test Co", b.Text("lblCompany"))
        Assert.Contains("TENavigator.aspx", b.Html)
        Assert.Contains("evaluation copy", b.Text("lblEvalMsg"))
        b.Post(Nothing, "lnkLogout")
        Assert.EndsWith("/Default.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
        b.Get("wbFrmMain.aspx")
        Assert.EndsWith("/Default.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub The_data_file_page_names_a_missing_name_company_or_file_and_a_file_that_exists()
        Dim b As Browser = StartupOptions("NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", F("txtCompanyName", "X", "txtDatabaseName", ""))
        Assert.Equal("You need to provide Database Name.", b.Text("txtMessage"))
        Dim path As String = DataPath(Guid.NewGuid().ToString("N"))
        b.Click("cmdOK", F("txtCompanyName", "", "txtDatabaseName", path))
        Assert.StartsWith("Company Name is required", b.Text("txtMessage"))
        b.Click("cmdOK", F("txtCompanyName", "X", "txtDatabaseName", path))
        b = StartupOptions("NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", F("txtCompanyName", "X", "txtDatabaseName", path))
        Assert.Contains("already exists", b.Text("txtMessage"))
        b = StartupOptions("OPEN")
        b.Click("cmdOK")
        b.Click("cmdOK", F("txtDatabaseName", path.Replace(".mdb", "x.mdb")))
        Assert.Contains("does not exists", b.Text("txtMessage"))
        b.Click("cmdOK", F("txtDatabaseName", path))
        Assert.Equal("X Using (" & path.Substring(path.LastIndexOf("\") + 1) & ")", b.Text("lblCompany"))
    End Sub

    <Fact>
    Public Sub A_new_SQL_database_is_created_and_opened_through_the_stand_in()
        Dim b As Browser = StartupOptions("NEW")
        b.Click("cmdOK", F("DataSource", "radSQL"))
        Dim cat As String = "start" & Guid.NewGuid().ToString("N")
        b.Click("cmdOK", F("txtCompanyName", "Sql Co", "txtDatabaseName", cat, "txtSQLServerName", "srv", "txtSQLUserID", "sa", "txtSQLPassword", "pw"))
        Assert.Equal("Sql Co Using (" & cat & ") on (srv)", b.Text("lblCompany"))
        LogIn(b, "supervisor")
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
    End Sub

    <Fact>
    Public Sub The_sample_data_file_opens_at_the_login_page()
        Dim b As Browser = StartupOptions("SAMPLE")
        b.Click("cmdOK")
        Assert.Equal("Sample Company Using (Sample_Datafile2008.mdb)", b.Text("lblCompany"))
    End Sub

    <Fact>
    Public Sub Login_refuses_a_blank_user_id_and_a_wrong_password()
        Dim b As Browser = NewDataFile("Login Co")
        b.Click("cmdOK", F("txtID", "", "txtPW", ""))
        Assert.Equal("Status: Please enter a valid User ID.", b.Text("lblStatus"))
        LogIn(b, "wrong")
        Assert.Equal("Login Denied: Not a Valid Password.", b.Text("lblStatus"))
    End Sub

    <Fact>
    Public Sub The_licence_page_refuses_blank_fields_and_any_keys()
        Dim b As Browser = NewDataFile("Licence Co")
        LogIn(b, "supervisor")
        b.Post(Nothing, "lnkLicense")
        b.Post(F("txtCompName", "", "txtLicKey", "", "txtRegKey", ""), "lnkValidate")
        Assert.Equal("Company Name, License and Registration Keys cannot be blank", b.Text("lblMessage"))
        b.Post(F("txtCompName", "Licence Co", "txtLicKey", "1234-5678-9012", "txtRegKey", "1-2-3"), "lnkSave")
        Assert.Equal("Invalid License Key", b.Text("lblMessage"))
    End Sub

    <Fact>
    Public Sub A_changed_password_logs_in_and_the_old_one_no_longer_does()
        Dim b As Browser = NewDataFile("Password Co")
        LogIn(b, "supervisor")
        b.Get("changePwd.aspx")
        b.Post(F("txtPW", "supervisor", "txtNewPwd", "new1", "txtConfirmPwd", "new2"), "lnkSave")
        Assert.Equal("New password did not match. Please try again", b.Text("lblStatus"))
        b.Post(F("txtPW", "supervisor", "txtNewPwd", "new1", "txtConfirmPwd", "new1"), "lnkSave")
        Assert.Equal("Password changed successfully.", b.Text("lblStatus"))
        b.Get("wbFrmMain.aspx")
        b.Post(Nothing, "lnkLogout")
        LogIn(b, "supervisor")
        Assert.Equal("Login Denied: Not a Valid Password.", b.Text("lblStatus"))
        LogIn(b, "new1")
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
    End Sub
End Class
