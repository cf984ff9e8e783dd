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

    Private Shared Function IsTicked(ByVal b As Browser, ByVal grid As String, ByVal box As String, ByVal id As String) As Boolean
        Return Regex.IsMatch(b.Html, "name=""" & Regex.Escape(CheckBoxName(b, grid, box, id)) & """[^>]*checked")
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

    <Fact>
    Public Sub A_client_needs_an_id()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "", "txtCliCo", "No Id"), "lnkSave")
        Assert.Contains("Client ID is a required field and cannot be left blank.", b.Html)
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Client"))
    End Sub

    <Fact>
    Public Sub A_client_history_lists_its_invoices_and_payments_with_their_total()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C700", "txtCliCo", "Hotel"), "lnkSave")
        Exec("INSERT INTO TransactionTable(TransactionID, ClientID, ProjectID, TransactionInvNum, TransactionInvBillAmt, InvoiceDate) VALUES('{11111111-1111-1111-1111-111111111111}','C700','P1','INV7',250,'2026-01-05')")
        Exec("INSERT INTO Payment(PayID, ClientID, PayDate, PayMethod) VALUES('{22222222-2222-2222-2222-222222222222}','C700','2026-02-01','1')")
        Exec("INSERT INTO TransactionTable(TransactionID, ClientID, ProjectID, TransactionInvNum, TransactionPayAmtApplied, PayID) VALUES('{33333333-3333-3333-3333-333333333333}','C700','P1','INV7',100,'{22222222-2222-2222-2222-222222222222}')")
        b.Post(Nothing, SelectTarget(b, "gridClient", "C700"))
        b.Get("Client/ClientHistory.aspx")
        Assert.Matches("<td> Invoice</td><td>[^<]*</td><td>INV7</td><td>P1</td><td>250</td>", b.Html)
        Assert.Matches("<td>\.   Payment</td><td>[^<]*</td><td>INV7</td><td>P1</td><td>-100</td>", b.Html)
        Assert.Equal("Total: $150.00", b.Text("lblTotAmt"))
    End Sub

    <Fact>
    Public Sub A_contact_is_cloned_to_its_client_and_an_id_in_use_is_refused()
        Dim b As Browser = LoggedIn()
        b.Get("Client/Client.aspx")
        b.Post(F("txtCliID", "C800", "txtCliCo", "India"), "lnkSave")
        b.Get("Client/ClientContact.aspx?cliID=C800")
        b.Post(F("txtCliConID", "K8", "txtFName", "Kim", "txtLastName", "Park"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridClientContact", "K8"))
        b.Get("Client/ClientContactClone.aspx")
        b.Post(F("txtCloneID", "K9"), "lnkSave")
        Assert.Equal("C800", Scalar("SELECT ClientID FROM ClientContact WHERE CliConID='K9' AND CliConFName='Kim'"))
        b.Get("Client/ClientContactClone.aspx")
        b.Post(F("txtCloneID", "K8"), "lnkSave")
        Assert.Contains("You have entered a duplicate Client Contact ID.", b.Html)
    End Sub

    <Fact>
    Public Sub An_employee_is_cloned_and_an_id_in_use_is_refused()
        Dim b As Browser = LoggedIn()
        b.Get("Employee/Employee.aspx")
        b.Post(F("txtEmpID", "E300", "txtEmpFName", "Cy", "txtEmpLName", "Ng", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "E300"))
        b.Get("Employee/EmployeeClone.aspx")
        Assert.Equal("E300", Value(b, "txtEmpClone"))
        b.Post(F("txtCloneID", "E301"), "lnkSave")
        Assert.Equal("Ng", Scalar("SELECT EmpLName FROM Employee WHERE EmployeeID='E301' AND IsSub=0"))
        ' The page's markup keeps its answer for a second (OutputCache), and Mono serves a postback from it too.
        Threading.Thread.Sleep(1100)
        b.Get("Employee/EmployeeClone.aspx")
        b.Post(F("txtCloneID", "E300"), "lnkSave")
        Assert.Contains("You have entered a duplicate Employee ID. Employee ID must be a unique value.", b.Html)
    End Sub

    <Fact>
    Public Sub An_employee_who_manages_a_project_is_kept()
        Dim b As Browser = LoggedIn()
        b.Get("Employee/Employee.aspx")
        b.Post(F("txtEmpID", "E400", "txtEmpFName", "Di", "txtEmpLName", "Oz", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        Exec("INSERT INTO Project(ProjectID, EmployeeID) VALUES('P4','E400')")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "E400"))
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("The Employee is currently assigned as Project Manager", b.Html)
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='E400'"))
    End Sub

    <Fact>
    Public Sub An_employee_put_in_a_group_is_shown_in_it_again()
        Dim b As Browser = LoggedIn()
        Exec("INSERT INTO EmployeeGroup(EGID, EGName, IsVendorGroup, IsInActive) VALUES('EG1','One',0,0),('EG2','Two',0,0)")
        b.Get("Employee/Employee.aspx")
        b.Post(F("txtEmpID", "E500", "txtEmpFName", "Ed", "txtEmpLName", "Po", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "E500"))
        b.Get("Employee/EmployeeGroup.aspx")
        b.Post(F(CheckBoxName(b, "gridGroup", "chkSel", "EG2"), "on"), "lnkSave")
        Assert.Equal("EG2", Scalar("SELECT EGID FROM EmployeeGroupDetail WHERE EmployeeID='E500' AND EGID LIKE 'EG%'"))
        b.Get("Employee/EmployeeGroup.aspx")
        Assert.True(IsTicked(b, "gridGroup", "chkSel", "EG2"))
        Assert.False(IsTicked(b, "gridGroup", "chkSel", "EG1"))
    End Sub

    <Fact>
    Public Sub A_vendor_is_opened_updated_and_deleted()
        Dim b As Browser = LoggedIn()
        b.Get("Vendor/Vendor.aspx")
        b.Post(F("txtEmpID", "V200", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "V200"))
        Assert.Equal("Vi", Value(b, "txtEmpFName"))
        b.Post(F("txtEmpTitle", "Supplier"), "lnkUpdate")
        Assert.Equal("Supplier", Scalar("SELECT EmpTitle FROM Employee WHERE EmployeeID='V200'"))
        b.Post(Nothing, SelectTarget(b, "gridEmp", "V200"))
        b.Post(Nothing, "lnkDelete")
        Assert.Null(SelectTarget(b, "gridEmp", "V200"))
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='V200'"))
    End Sub

    <Fact>
    Public Sub A_vendor_is_converted_to_an_employee()
        Dim b As Browser = LoggedIn()
        b.Get("Vendor/Vendor.aspx")
        b.Post(F("txtEmpID", "V300", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "V300"))
        b.Post(Nothing, "lnkCovertToEmp")
        Assert.Null(SelectTarget(b, "gridEmp", "V300"))
        b.Get("Employee/Employee.aspx")
        Assert.NotNull(SelectTarget(b, "gridEmp", "V300"))
    End Sub

    <Fact>
    Public Sub A_vendor_is_cloned_as_a_vendor_and_an_id_in_use_is_refused()
        Dim b As Browser = LoggedIn()
        b.Get("Vendor/Vendor.aspx")
        b.Post(F("txtEmpID", "V400", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "V400"))
        b.Get("Vendor/VendorClone.aspx")
        Assert.Equal("V400", Value(b, "txtEmpClone"))
        b.Post(F("txtCloneID", "V401"), "lnkSave")
        Assert.Equal(-1L, Scalar("SELECT IsSub FROM Employee WHERE EmployeeID='V401' AND EmpLName='Lo'"))
        b.Get("Vendor/VendorClone.aspx")
        b.Post(F("txtCloneID", "V400"), "lnkSave")
        Assert.Contains("You have entered a duplicate Vendor ID. Vendor ID must be a unique value.", b.Html)
    End Sub

    <Fact>
    Public Sub A_vendor_put_in_two_groups_is_shown_in_them_again()
        Dim b As Browser = LoggedIn()
        Exec("INSERT INTO EmployeeGroup(EGID, EGName, IsVendorGroup, IsInActive) VALUES('VG1','One',-1,0),('VG2','Two',-1,0),('VG3','Three',-1,0)")
        b.Get("Vendor/Vendor.aspx")
        b.Post(F("txtEmpID", "V500", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.Post(Nothing, SelectTarget(b, "gridEmp", "V500"))
        b.Get("Vendor/VendorGroup.aspx")
        b.Post(F(CheckBoxName(b, "gridGroup", "chkSel", "VG1"), "on", CheckBoxName(b, "gridGroup", "chkSel", "VG3"), "on"), "lnkSave")
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM EmployeeGroupDetail WHERE EmployeeID='V500' AND EGID IN ('VG1','VG3')"))
        b.Get("Vendor/VendorGroup.aspx")
        Assert.True(IsTicked(b, "gridGroup", "chkSel", "VG3"))
        Assert.False(IsTicked(b, "gridGroup", "chkSel", "VG2"))
    End Sub

    <Theory>
    <InlineData("FilterPageEmployee.aspx", "gridEmployee", "chkEmp", "INSERT INTO Employee(EmployeeID, EmpFName, EmpLName, Status) VALUES('F1','a','b','Active'),('F2','a','b','Active')")>
    <InlineData("FilterPageActivity.aspx", "gridActivity", "chkSel", "INSERT INTO Activity(ActivityID, ActivityDescription) VALUES('F1','a'),('F2','b')")>
    <InlineData("FilterPageExpense.aspx", "gridExpense", "chkSel", "INSERT INTO Expense(ExpID, ExpDescription) VALUES('F1','a'),('F2','b')")>
    <InlineData("FilterPageProjectBI.aspx", "gridProject", "chkProj", "INSERT INTO Project(ProjectID, ProjectName, ProjectStatus) VALUES('F1','a','Active'),('F2','b','Active')")>
    Public Sub A_filter_page_keeps_the_ticked_record(ByVal page As String, ByVal grid As String, ByVal box As String, ByVal rows As String)
        Dim b As Browser = LoggedIn()
        Exec(rows)
        b.Get(page)
        b.Post(F(CheckBoxName(b, grid, box, "F2"), "on"), "lnkSaveProjFilters")
        Assert.Contains("Changes Applied Successfully", b.Html)
        b.Get(page)
        Assert.True(IsTicked(b, grid, box, "F2"))
        Assert.False(IsTicked(b, grid, box, "F1"))
    End Sub

    <Fact>
    Public Sub A_search_without_a_ticked_criterion_asks_for_one()
        Dim b As Browser = LoggedIn()
        b.Get("Wbfrm_Find.aspx")
        b.Post(F("lb_DataTables", "Client"), "lb_DataTables")
        b.Post(F("txt_keyword1", "ZX"), "cmdSearch")
        Assert.EndsWith("/Wbfrm_Find.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Equal("Please select filters to search the data.", b.Text("lblStatus1"))
    End Sub
End Class
