''' <summary>
''' Drives the startup options, the data file page, login and logout, the licence and password
''' pages, the browse window and the type-ahead through Browser sessions against one shared Site.
''' xUnit makes a single Site for the class and passes it to the constructor, so every test shares
''' its scratch web root, its settings file and the data file NewDataFile made last. Tests that need
''' their own company or rows call NewDataFile first, because test order is not fixed. The two tests
''' that write settings files touch either the site's own file or a throwaway folder they delete
''' again.
''' </summary>
Public Class StartTests
    Implements IClassFixture(Of Site)

    Private ReadOnly _site As Site

    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    <Fact>
    Public Sub A_fresh_install_is_sent_from_the_login_page_to_the_startup_options()
        ' Copying the settings file from the built web root over the scratch copy's restores the
        ' state the fixture started with, dropping any data file an earlier test chose, so the
        ' bare site address is treated as a fresh install.
        File.Copy(Path.Combine(Site.RepoRoot(), "WebSuite", "Setting", "BQWEBIS2008.ini"), Path.Combine(_site.Root, "Setting", "BQWEBIS2008.ini"), True)
        Dim b As Browser = _site.Browser()
        b.Get("")
        ' AbsolutePath drops the query string that carries the return URL and path, so only the
        ' page itself is compared.
        Assert.EndsWith("/Admin/frmStartupOptions.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub A_new_data_file_logs_in_as_supervisor_to_the_main_page_and_logs_out()
        Dim b As Browser = _site.NewDataFile("Start Test Co")
        ' NewDataFile ends on the login page, and the URL still shows that a new file was just
        ' made.
        Assert.Contains("DBMode=NEW", b.Url)
        Assert.StartsWith("Start Test Co Using", b.Text("lblCompany"))
        _site.LogIn(b)
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Contains("Start Test Co", b.Text("lblCompany"))
        Assert.Contains("TENavigator.aspx", b.Html)
        Assert.Contains("evaluation copy", b.Text("lblEvalMsg"))
        ' Logging out lands on Default.aspx. Asking for the main page again with the same cookies
        ' also lands there, which shows the session no longer counts as logged in.
        b.Post(Nothing, "lnkLogout")
        Assert.EndsWith("/Default.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
        b.Get("wbFrmMain.aspx")
        Assert.EndsWith("/Default.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub The_data_file_page_names_a_missing_name_company_or_file_and_a_file_that_exists()
        Dim b As Browser = _site.StartupOptions("NEW")
        b.Click("cmdOK")
        ' The first Click moves from the options page to the data file page, and each later Click
        ' submits that page. A blank name is checked first, then a blank company.
        b.Click("cmdOK", Fields("txtCompanyName", "X", "txtDatabaseName", ""))
        Assert.Equal("You need to provide Database Name.", b.Text("txtMessage"))
        Dim path As String = _site.DataPath(Guid.NewGuid().ToString("N"))
        b.Click("cmdOK", Fields("txtCompanyName", "", "txtDatabaseName", path))
        Assert.StartsWith("Company Name is required", b.Text("txtMessage"))
        ' This submit creates the file, so the second NEW run with the same path below must report
        ' that it already exists.
        b.Click("cmdOK", Fields("txtCompanyName", "X", "txtDatabaseName", path))
        b = _site.StartupOptions("NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", Fields("txtCompanyName", "X", "txtDatabaseName", path))
        Assert.Contains("already exists", b.Text("txtMessage"))
        b = _site.StartupOptions("OPEN")
        b.Click("cmdOK")
        ' The path gets an x before its extension, for example …\abc\abc.mdb becomes
        ' …\abc\abcx.mdb, which names a file that was never made.
        b.Click("cmdOK", Fields("txtDatabaseName", path.Replace(".mdb", "x.mdb")))
        Assert.Contains("does not exists", b.Text("txtMessage"))
        b.Click("cmdOK", Fields("txtDatabaseName", path))
        ' The label shows only the part after the last backslash, for example "X Using (abc.mdb)".
        Assert.Equal("X Using (" & path.Substring(path.LastIndexOf("\") + 1) & ")", b.Text("lblCompany"))
    End Sub

    <Fact>
    Public Sub A_new_SQL_database_is_created_and_opened_through_the_stand_in()
        Dim b As Browser = _site.StartupOptions("NEW")
        ' Picking the SQL option on the options page makes the data file page ask for a catalog,
        ' server, user and password instead of a path. The label then names both the catalog and
        ' the server.
        b.Click("cmdOK", Fields("DataSource", "radSQL"))
        Dim cat As String = "start" & Guid.NewGuid().ToString("N")
        b.Click("cmdOK", Fields("txtCompanyName", "Sql Co", "txtDatabaseName", cat, "txtSQLServerName", "srv", "txtSQLUserID", "sa", "txtSQLPassword", "pw"))
        Assert.Equal("Sql Co Using (" & cat & ") on (srv)", b.Text("lblCompany"))
        _site.LogIn(b)
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
    End Sub

    <Fact>
    Public Sub The_sample_data_file_opens_at_the_login_page()
        Dim b As Browser = _site.StartupOptions("SAMPLE")
        b.Click("cmdOK")
        Assert.Equal("Sample Company Using (Sample_Datafile2008.mdb)", b.Text("lblCompany"))
    End Sub

    <Fact>
    Public Sub Login_refuses_a_blank_user_id_and_a_wrong_password()
        Dim b As Browser = _site.NewDataFile("Login Co")
        ' A blank ID is refused before the password is checked, so the blank password is never
        ' reported.
        b.Click("cmdOK", Fields("txtID", "", "txtPW", ""))
        Assert.Equal("Status: Please enter a valid User ID.", b.Text("lblStatus"))
        _site.LogIn(b, "wrong")
        Assert.Equal("Login Denied: Not a Valid Password.", b.Text("lblStatus"))
    End Sub

    <Fact>
    Public Sub A_wrong_password_in_a_new_session_is_written_to_the_security_log()
        Dim ini As String = Path.Combine(_site.Root, "Setting", "BQWEBIS2008.ini")
        _site.NewDataFile("Failed Login Co")
        ' The flag is appended only if the file lacks it, so repeated runs on the same settings
        ' file do not add duplicate lines.
        If Not File.ReadAllText(ini).Contains("LogEvents=1") Then File.AppendAllText(ini, "LogEvents=1" & vbCrLf)
        ' A fresh Browser has its own cookies, so the failed login happens in a new session.
        Dim b As Browser = _site.Browser()
        b.Get("default.aspx")
        _site.LogIn(b, "wrong")
        Assert.Equal("Login Denied: Not a Valid Password.", b.Text("lblStatus"))
        ' The log viewer is read as the supervisor in a second session.
        b = _site.LoggedIn()
        b.Get("Logviewer/Logviewer.aspx")
        Assert.Contains("<td>Security</td><td>Login Failed</td>", b.Html)
    End Sub

    <Fact>
    Public Sub The_licence_page_refuses_blank_fields_and_any_keys()
        Dim b As Browser = _site.NewDataFile("Licence Co")
        _site.LogIn(b)
        b.Post(Nothing, "lnkLicense")
        ' Blank fields are caught by Validate. Made-up keys then reach Save and are refused there.
        b.Post(Fields("txtCompName", "", "txtLicKey", "", "txtRegKey", ""), "lnkValidate")
        Assert.Equal("Company Name, License and Registration Keys cannot be blank", b.Text("lblMessage"))
        b.Post(Fields("txtCompName", "Licence Co", "txtLicKey", "1234-5678-9012", "txtRegKey", "1-2-3"), "lnkSave")
        Assert.Equal("Invalid License Key", b.Text("lblMessage"))
    End Sub

    <Fact>
    Public Sub A_changed_password_logs_in_and_the_old_one_no_longer_does()
        Dim b As Browser = _site.NewDataFile("Password Co")
        _site.LogIn(b)
        b.Get("changePwd.aspx")
        ' A mismatched confirmation is refused first and must leave the old password in force.
        b.Post(Fields("txtPW", "supervisor", "txtNewPwd", "new1", "txtConfirmPwd", "new2"), "lnkSave")
        Assert.Equal("New password did not match. Please try again", b.Text("lblStatus"))
        b.Post(Fields("txtPW", "supervisor", "txtNewPwd", "new1", "txtConfirmPwd", "new1"), "lnkSave")
        Assert.Equal("Password changed successfully.", b.Text("lblStatus"))
        ' Going back to the main page makes the logout link available to post.
        b.Get("wbFrmMain.aspx")
        b.Post(Nothing, "lnkLogout")
        _site.LogIn(b, "supervisor")
        Assert.Equal("Login Denied: Not a Valid Password.", b.Text("lblStatus"))
        _site.LogIn(b, "new1")
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
    End Sub

    <Fact>
    Public Sub The_browse_window_of_the_data_file_page_lists_a_data_file_and_hands_back_its_path()
        _site.NewDataFile("Browse Co")
        ' DataFile is kept with forward slashes, and the page works with backslashes.
        Dim file As String = _site.DataFile.Replace("/", "\")
        Dim b As Browser = _site.StartupOptions("OPEN")
        b.Click("cmdOK")
        ' The page builds the browse window's URL inside a window.open call. The HTML is decoded
        ' first so that the quotes in the pattern match.
        Dim url As String = Regex.Match(WebUtility.HtmlDecode(b.Html), "window.open\('([^']*)'").Groups(1).Value
        ' Dir is the folder holding the data file, URL-escaped.
        b.Get("Admin/" & url & "&Dir=" & Uri.EscapeDataString(file.Substring(0, file.LastIndexOf("\"))))
        ' The browse window writes the chosen path into the opener's box as a script string, so
        ' each backslash appears doubled.
        Assert.Contains(".value='" & file.Replace("\", "\\") & "';window.close();", WebUtility.HtmlDecode(b.Html))
    End Sub

    <Fact>
    Public Sub The_type_ahead_lists_the_entries_of_a_timecard_list_that_start_with_the_typed_text_or_hold_it()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        _site.Insert("Employee", "EmployeeID", "SMITH", "EmpFName", "Sam", "EmpLName", "Smith", "Status", "Active", "IsSub", 0)
        _site.Insert("Employee", "EmployeeID", "STONE", "EmpFName", "Sue", "EmpLName", "Stone", "Status", "Active", "IsSub", 0)
        ' SMALL also starts with "sm", but it is flagged -1 in IsSub, and the expected answer
        ' below lists only SMITH.
        _site.Insert("Employee", "EmployeeID", "SMALL", "EmpFName", "Sid", "EmpLName", "Small", "Status", "Active", "IsSub", -1)
        b.Get("TimeExpense/TC1_AJAX.aspx")
        ' The answer is "ID;. First Last" for each match. any=0 matches only the start of the ID,
        ' so "sue" finds nothing, while any=1 finds "Sue" inside STONE's name.
        Assert.Equal("SMITH;. Sam Smith", b.Get("AJAXEngine/GetItems.aspx?key=TcSVEmployeeTableAJAX&text=sm&any=0"))
        Assert.Equal("", b.Get("AJAXEngine/GetItems.aspx?key=TcSVEmployeeTableAJAX&text=sue&any=0"))
        Assert.Equal("STONE;. Sue Stone", b.Get("AJAXEngine/GetItems.aspx?key=TcSVEmployeeTableAJAX&text=sue&any=1"))
    End Sub

    <Fact>
    Public Sub The_startup_options_leave_the_settings_file_of_a_return_path_outside_the_site_alone()
        ' A folder outside the scratch root with its own settings file. The request names it as
        ' ReturnPath, and its content must come back unchanged. Finally deletes the folder even
        ' when the assertion fails.
        Dim other As String = Path.Combine(Path.GetTempPath(), "websuite-other-" & Guid.NewGuid().ToString("N"))
        Dim ini As String = Path.Combine(other, "Setting", "BQWEBIS2008.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        File.WriteAllText(ini, "[APPSETTINGS]" & vbCrLf)
        Try
            _site.Browser().Get("Admin/frmStartupOptions.aspx?ReturnURL=" & _site.BaseUrl & "default.aspx&ReturnPath=" & other & "&OpenAs=NEW")
            Assert.Equal("[APPSETTINGS]" & vbCrLf, File.ReadAllText(ini))
        Finally
            Directory.Delete(other, True)
        End Try
    End Sub

    <Fact>
    Public Sub The_startup_options_open_without_a_return_url_or_path_and_go_on_to_the_data_file_page()
        Dim b As Browser = _site.Browser()
        ' The first Get opens a session the way the login page does before the options page is
        ' reached. This time the options page gets only OpenAs.
        b.Get("")
        b.Get("Admin/frmStartupOptions.aspx?OpenAs=OPEN")
        b.Click("cmdOK")
        Assert.EndsWith("/Admin/frmNewdatabase.aspx", New Uri(b.Url).AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Sub
End Class
