Imports Mono.Data.Sqlite

''' <summary>Clients, contacts, employees and vendors, their groups and clones, the filter and find pages.</summary>
Public Class PeopleTests
    Implements IClassFixture(Of Site)

    Private ReadOnly _site As Site
    Private _dataFile As String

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

    ''' <summary>A new JET data file, then a browser logged in as supervisor.</summary>
    Private Function LoggedIn() As Browser
        Dim name As String = Guid.NewGuid().ToString("N")
        _dataFile = _site.Root & "/data/" & name & "/" & name & ".mdb"
        Dim b As Browser = _site.Browser()
        b.Get("")
        b.Get("Admin/frmStartupOptions.aspx?ReturnURL=" & _site.BaseUrl & "default.aspx&ReturnPath=" & _site.Root & "&OpenAs=NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", F("txtCompanyName", "People Co", "txtDatabaseName", _dataFile.Replace("/", "\")))
        b.Click("cmdOK", F("txtID", "supervisor", "txtPW", "supervisor"))
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Return b
    End Function

    Private Sub Exec(ByVal sql As String)
        Using cn As New SqliteConnection("Data Source=" & _dataFile)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Function Scalar(ByVal sql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & _dataFile)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>The postback target of the Select link of the grid row whose ID cell holds id.</summary>
    Private Shared Function SelectTarget(ByVal b As Browser, ByVal grid As String, ByVal id As String) As String
        For Each row As Match In Regex.Matches(b.Html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            Dim m As Match = Regex.Match(row.Groups(1).Value, "__doPostBack\(&#39;(" & grid & "\$ctl\d+\$ctl00)&#39;")
            If m.Success AndAlso row.Groups(1).Value.Contains(">" & id & "</td>") Then Return m.Groups(1).Value
        Next
        Return Nothing
    End Function

    Private Shared Function Value(ByVal b As Browser, ByVal id As String) As String
        Dim fields As Dictionary(Of String, String) = b.FormFields()
        Return If(fields.ContainsKey(id), fields(id), Nothing)
    End Function

    Private Shared Function CheckBoxName(ByVal b As Browser, ByVal grid As String, ByVal box As String, ByVal id As String) As String
        For Each row As Match In Regex.Matches(b.Html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            Dim m As Match = Regex.Match(row.Groups(1).Value, "name=""(" & grid & "\$ctl\d+\$" & box & ")""")
            If m.Success AndAlso row.Groups(1).Value.Contains(">" & id & "</td>") Then Return m.Groups(1).Value
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub A_client_is_added_listed_opened_updated_and_deleted()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C100", "txtCliCo", "Widgets Inc", "txtCliCity", "Oslo"), "lnkSave")
        Assert.Contains("Data Saved Successfully", b.Html)
        Dim target As String = SelectTarget(b, "gridClient", "C100")
        Assert.NotNull(target)
        b.Post(Nothing, target)
        Assert.Equal("Widgets Inc", Value(b, "txtCliCo"))
        b.Post(F("txtCliCity", "Bergen"), "lnkUpdate")
        Assert.Equal("Bergen", Scalar("SELECT ClientCity FROM Client WHERE ClientID='C100'"))
        b.Post(Nothing, SelectTarget(b, "gridClient", "C100"))
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("Data Deleted Successfully", b.Html)
        Assert.Null(SelectTarget(b, "gridClient", "C100"))
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Client WHERE ClientID='C100'"))
    End Sub

    <Fact>
    Public Sub A_client_id_in_use_is_refused_and_a_client_with_projects_is_kept()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C200", "txtCliCo", "First"), "lnkSave")
        b.Post(Nothing, "lnkNew")
        b.Post(F("txtCliID", "C200", "txtCliCo", "Second"), "lnkSave")
        Assert.Contains("You have entered a duplicate Client ID.", b.Html)
        Assert.Equal("First", Scalar("SELECT ClientCompany FROM Client WHERE ClientID='C200'"))
        Exec("INSERT INTO Project(ProjectID, ClientID) VALUES('P1','C200')")
        b.Get("Client/Client.aspx")
        b.Post(Nothing, SelectTarget(b, "gridClient", "C200"))
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("You cannot delete this client. There are project(s) associated with this client.", b.Html)
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM Client WHERE ClientID='C200'"))
    End Sub

    <Fact>
    Public Sub A_contact_is_added_to_a_client_updated_and_deleted()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C300", "txtCliCo", "Gamma"), "lnkSave")
        b.Get("Client/ClientContact.aspx?cliID=C300")
        b.Post(F("txtCliConID", "K1", "txtFName", "Kim", "txtLastName", "Park"), "lnkSave")
        Assert.Equal("C300", Scalar("SELECT ClientID FROM ClientContact WHERE CliConID='K1'"))
        b.Post(Nothing, SelectTarget(b, "gridClientContact", "K1"))
        Assert.Equal("Kim", Value(b, "txtFName"))
        b.Post(F("txtCliCity", "Paris"), "lnkUpdate")
        Assert.Equal("Paris", Scalar("SELECT CliConCity FROM ClientContact WHERE CliConID='K1'"))
        b.Post(Nothing, "lnkDelete")
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM ClientContact WHERE CliConID='K1'"))
    End Sub

    <Fact>
    Public Sub An_employee_is_added_opened_updated_and_deleted()
        Dim b As Browser = LoggedIn()
        b.Get("Employee/Employee.aspx")
        b.Post(F("txtEmpID", "E100", "txtEmpFName", "Bob", "txtEmpLName", "Stone", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "E100"))
        Assert.Equal("Bob", Value(b, "txtEmpFName"))
        b.Post(F("txtEmpTitle", "Engineer"), "lnkUpdate")
        Assert.Equal("Engineer", Scalar("SELECT EmpTitle FROM Employee WHERE EmployeeID='E100'"))
        b.Post(Nothing, "lnkDelete")
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='E100'"))
    End Sub

    <Fact>
    Public Sub An_employee_needs_both_rates_and_an_unused_id()
        Dim b As Browser = LoggedIn()
        b.Get("Employee/Employee.aspx")
        b.Post(F("txtEmpID", "E200", "txtEmpFName", "Al", "txtEmpLName", "X", "txtEmpBR", "100", "txtEmpCR", ""), "lnkSave")
        Assert.Contains("Bill Rate and Cost Rate are required fields and cannot be left blank .", b.Html)
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='E200'"))
        b.Post(F("txtEmpID", "E200", "txtEmpFName", "Al", "txtEmpLName", "X", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Post(F("txtEmpID", "E200", "txtEmpFName", "Al", "txtEmpLName", "Y", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        Assert.Contains("You have entered a duplicate Employee ID. Employee ID must be a unique value.", b.Html)
        Assert.Equal("X", Scalar("SELECT EmpLName FROM Employee WHERE EmployeeID='E200'"))
    End Sub

    <Fact>
    Public Sub A_vendor_is_added_as_a_vendor_and_its_id_cannot_be_reused()
        Dim b As Browser = LoggedIn()
        b.Get("Vendor/Vendor.aspx")
        b.Post(F("txtEmpID", "V100", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        Assert.Equal(-1L, Scalar("SELECT IsSub FROM Employee WHERE EmployeeID='V100'"))
        Assert.NotNull(SelectTarget(b, "gridEmp", "V100"))
        b.Post(F("txtEmpID", "V100", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        Assert.Contains("You have entered a duplicate Vendor ID. Vendor ID must be a unique value.", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_is_cloned_under_a_new_id_and_an_id_in_use_is_refused()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C400", "txtCliCo", "Delta", "txtCliCity", "Rome"), "lnkSave")
        b.Get("Client/ClientClone.aspx")
        b.Post(F("txtcClientID", "C400", "txtCloneID", "C401"), "lnkSave")
        Assert.Equal("Rome", Scalar("SELECT ClientCity FROM Client WHERE ClientID='C401'"))
        b.Get("Client/ClientClone.aspx")
        b.Post(F("txtcClientID", "C400", "txtCloneID", "C401"), "lnkSave")
        Assert.Contains("You have entered a duplicate Client ID.", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_put_in_a_group_is_shown_in_it_again()
        Dim b As Browser = LoggedIn()
        Exec("INSERT INTO ClientGroup(CGID, CGName, IsInActive) VALUES('G1','Group One',0)")
        Exec("INSERT INTO ClientGroup(CGID, CGName, IsInActive) VALUES('G2','Group Two',0)")
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C500", "txtCliCo", "Echo"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridClient", "C500"))
        b.Get("Client/ClientGroup.aspx")
        b.Post(F(CheckBoxName(b, "gridGroup", "chkSel", "G2"), "on", "Hidden1", "1"), "lnkSave")
        Assert.Equal("G2", Scalar("SELECT CGID FROM ClientGroupDetail WHERE ClientID='C500' AND CGID<>'ALL'"))
        b.Get("Client/ClientGroup.aspx")
        Dim g1 As String = CheckBoxName(b, "gridGroup", "chkSel", "G1")
        Dim g2 As String = CheckBoxName(b, "gridGroup", "chkSel", "G2")
        Assert.Matches("name=""" & Regex.Escape(g2) & """[^>]*checked", b.Html)
        Assert.DoesNotMatch("name=""" & Regex.Escape(g1) & """[^>]*checked", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_filter_is_saved_and_shown_when_the_filter_page_opens_again()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C600", "txtCliCo", "Fox"), "lnkSave")
        b.Post(F("txtCliID", "C601", "txtCliCo", "Golf"), "lnkSave")
        b.Get("FilterPageClient.aspx")
        b.Post(F(CheckBoxName(b, "gridClient", "chkClie", "C601"), "on"), "lnkSaveClieFilters")
        b.Get("FilterPageClient.aspx")
        Assert.Matches("name=""" & Regex.Escape(CheckBoxName(b, "gridClient", "chkClie", "C601")) & """[^>]*checked", b.Html)
        Assert.DoesNotMatch("name=""" & Regex.Escape(CheckBoxName(b, "gridClient", "chkClie", "C600")) & """[^>]*checked", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_found_by_the_start_of_its_id_is_listed_on_the_result_page()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "ZX1", "txtCliCo", "Zulu"), "lnkSave")
        b.Post(F("txtCliID", "AB1", "txtCliCo", "Alpha"), "lnkSave")
        b.Get("Wbfrm_Find.aspx")
        b.Post(F("lb_DataTables", "Client"), "lb_DataTables")
        b.Post(F("ckb_1", "on", "txt_keyword1", "ZX", "cmbMatch1", "Start of Field", "ddl_values", "ClientID"), "cmdSearch")
        Assert.EndsWith("/Wbfrm_result.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Contains(">ZX1</td>", b.Html)
        Assert.DoesNotContain(">AB1</td>", b.Html)
    End Sub
End Class
