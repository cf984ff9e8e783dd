''' <summary>Clients, contacts, employees and vendors, their groups and clones, the filter and find pages.</summary>
Public Class PeopleTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' One Site instance is shared by every test in this class through xUnit's class fixture.
    ''' Almost every test starts from LoggedInToNewDataFile(). The security tests start from
    ''' NewDataFileWithSecurityOnAndWebUserE900 instead, so rows one test inserts are not relied on
    ''' by another.
    ''' </summary>
    Private ReadOnly _site As Site

    ''' <summary>
    ''' xUnit builds a new PeopleTests for each test but passes the same fixture instance every
    ''' time, so anything stored on _site outlives a single test.
    ''' </summary>
    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of throwing when the page has no field with that name, so an
    ''' Assert.Equal against it fails with a readable mismatch rather than a KeyNotFoundException.
    ''' The form fields are read afresh on each call, so the value always reflects the browser's
    ''' current page.
    ''' </summary>
    Private Shared Function Value(ByVal b As Browser, ByVal id As String) As String
        Dim fields As Dictionary(Of String, String) = b.FormFields()
        Return If(fields.ContainsKey(id), fields(id), Nothing)
    End Function

    ''' <summary>
    ''' The box name is escaped because generated control names can contain characters such as $
    ''' that are special in a pattern. [^&gt;]* keeps the match inside one tag, so "checked"
    ''' belonging to a later box cannot count. The pattern needs "checked" to come after the name
    ''' attribute within that tag.
    ''' </summary>
    Private Shared Function IsTicked(ByVal b As Browser, ByVal grid As String, ByVal box As String, ByVal id As String) As Boolean
        Return Regex.IsMatch(b.Html, "name=""" & Regex.Escape(b.CheckBoxName(grid, box, id)) & """[^>]*checked")
    End Function

    <Fact>
    Public Sub A_client_is_added_listed_opened_updated_and_deleted()
        ' Each step works on the record the previous step left open: save, select from the grid,
        ' update, select again, then delete.
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C100", "txtCliCo", "Widgets Inc", "txtCliCity", "Oslo"), "lnkSave")
        Assert.Contains("Data Saved Successfully", b.Html)
        b.SelectRow("gridClient", "C100")
        Assert.Equal("Widgets Inc", Value(b, "txtCliCo"))
        b.Post(Fields("txtCliCity", "Bergen"), "lnkUpdate")
        ' The update is read back from the Client table rather than the page, proving the new city
        ' was stored and not just echoed in the form.
        Assert.Equal("Bergen", _site.Scalar("SELECT ClientCity FROM Client WHERE ClientID='C100'"))
        b.SelectRow("gridClient", "C100")
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("Data Deleted Successfully", b.Html)
        ' SelectTarget gives Nothing once the grid has no row for C100, so this checks the list
        ' refreshed after the delete, while the next line checks the table.
        Assert.Null(b.SelectTarget("gridClient", "C100"))
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM Client WHERE ClientID='C100'"))
    End Sub

    <Fact>
    Public Sub A_project_auto_added_under_a_taken_id_joins_the_all_projects_group_under_its_new_id()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' Project 'AC:01' already exists, so the code and phase posted below ('AC' + ':' + '01')
        ' collide with a taken ID.
        _site.Execute("INSERT INTO Project(ProjectID, ProjectCode, ProjectPhase) VALUES('AC:01','AC','01')")
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "AC", "txtCliCo", "Acme", "chkAutoAdd", "on", "txtProjCode", "AC", "txtProjPhase", "01", "txtcClientManager", "supervisor"), "lnkSave")
        ' With 'AC:01' taken, the auto-added project is stored as 'AC:011' ('1' appended), and it
        ' still carries the new client's ID.
        Assert.Equal("AC", _site.Scalar("SELECT ClientID FROM Project WHERE ProjectID='AC:011'"))
        ' The all-projects group row must use the new ID 'AC:011', not the colliding 'AC:01' that
        ' was first built.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ProjectGroupDetail WHERE ProjectID='AC:011' AND PGID='ALL'"))
    End Sub

    <Fact>
    Public Sub A_client_account_totals_the_labour_of_all_its_projects()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C900", "txtCliCo", "Juliet"), "lnkSave")
        ' Two projects for one client, so the total must add across projects and not just show the
        ' first one.
        _site.Execute("INSERT INTO Project(ProjectID, ClientID) VALUES('P91','C900'),('P92','C900')")
        ' Bill amount per entry is hours times TEBillRate with zero taxes: 1 × 100 + 2 × 100 =
        ' 300. The cost rate of 50 does not enter the expected figure.
        _site.Execute("INSERT INTO TimeEntry(TEID, ProjectID, TEDate, TEHours, TEBillRate, TECostRate, TETax1, TETax2, TETax3) VALUES" &
            "('{44444444-4444-4444-4444-444444444441}','P91','2026-01-05 00:00:00',1,100,50,0,0,0),('{44444444-4444-4444-4444-444444444442}','P92','2026-01-06 00:00:00',2,100,50,0,0,0)")
        ' The client is selected only after the time entries exist, so the totals are computed
        ' from them when the record opens.
        b.SelectRow("gridClient", "C900")
        Assert.Equal("$300.00", Value(b, "lblNetLaborBillAmt"))
    End Sub

    <Fact>
    Public Sub A_client_id_in_use_is_refused_and_a_client_with_projects_is_kept()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C200", "txtCliCo", "First"), "lnkSave")
        ' lnkNew is posted between the two saves so the second save is made as a fresh add with
        ' the same ID, not as an update of C200.
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtCliID", "C200", "txtCliCo", "Second"), "lnkSave")
        Assert.Contains("You have entered a duplicate Client ID.", b.Html)
        ' The stored company is still "First", so the refused save wrote nothing.
        Assert.Equal("First", _site.Scalar("SELECT ClientCompany FROM Client WHERE ClientID='C200'"))
        ' The project is inserted straight into the table and the page is fetched again before
        ' selecting, so the grid and delete check see the new link.
        _site.Execute("INSERT INTO Project(ProjectID, ClientID) VALUES('P1','C200')")
        b.Get("Client/Client.aspx")
        b.SelectRow("gridClient", "C200")
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("You cannot delete this client. There are project(s) associated with this client.", b.Html)
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM Client WHERE ClientID='C200'"))
    End Sub

    <Fact>
    Public Sub A_contact_is_added_to_a_client_updated_and_deleted()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C300", "txtCliCo", "Gamma"), "lnkSave")
        ' The client comes only from the cliID query string; the contact form posts no client ID,
        ' yet the saved contact must carry C300.
        b.Get("Client/ClientContact.aspx?cliID=C300")
        b.Post(Fields("txtCliConID", "K1", "txtFName", "Kim", "txtLastName", "Park"), "lnkSave")
        Assert.Equal("C300", _site.Scalar("SELECT ClientID FROM ClientContact WHERE CliConID='K1'"))
        b.SelectRow("gridClientContact", "K1")
        Assert.Equal("Kim", Value(b, "txtFName"))
        ' Only the city is posted; the contact stays open after the update, which is why the
        ' delete below needs no fresh SelectRow.
        b.Post(Fields("txtCliCity", "Paris"), "lnkUpdate")
        Assert.Equal("Paris", _site.Scalar("SELECT CliConCity FROM ClientContact WHERE CliConID='K1'"))
        b.Post(Nothing, "lnkDelete")
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM ClientContact WHERE CliConID='K1'"))
    End Sub

    <Fact>
    Public Sub An_employee_is_added_opened_updated_and_deleted()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        ' Besides the required rates, a deduction amount and a dental percentage are posted so the
        ' read-back covers more than the name fields.
        b.Post(Fields("txtEmpID", "E100", "txtEmpFName", "Bob", "txtEmpLName", "Stone", "txtEmpBR", "100", "txtEmpCR", "50", "txtEmpFedStatus", "Single", "txtEmpDedAmt2Amt", "25", "txtEmpDentalPerc", "3"), "lnkSave")
        b.SelectRow("gridEmp", "E100")
        Assert.Equal({"Bob", "Single", "25"}, {Value(b, "txtEmpFName"), Value(b, "txtEmpFedStatus"), Value(b, "txtEmpDedAmt2Amt")})
        b.Post(Fields("txtEmpTitle", "Engineer"), "lnkUpdate")
        ' Rows returns the selected column values of the single row; joining them with "|"
        ' compares title, federal status and deduction in one assertion, showing the update kept
        ' the fields it did not post.
        Assert.Equal("Engineer|Single|25", String.Join("|", _site.Rows("SELECT EmpTitle, EPFedStatus, EmpOtherDeduct2Amt FROM Employee WHERE EmployeeID='E100'")))
        b.Post(Nothing, "lnkDelete")
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='E100'"))
    End Sub

    <Fact>
    Public Sub An_employee_whose_benefit_box_is_cleared_is_updated()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E110", "txtEmpFName", "Bo", "txtEmpLName", "Ray", "txtEmpBR", "100", "txtEmpCR", "50", "txtEmpPensPerc", "4"), "lnkSave")
        b.SelectRow("gridEmp", "E110")
        ' Blanking a box that held 4 must store 0 rather than fail the update or leave 4 behind,
        ' while the title change in the same post is also saved.
        b.Post(Fields("txtEmpPensPerc", "", "txtEmpTitle", "Clerk"), "lnkUpdate")
        Assert.Equal("Clerk|0", String.Join("|", _site.Rows("SELECT EmpTitle, EmpPensionPerc FROM Employee WHERE EmployeeID='E110'")))
    End Sub

    <Fact>
    Public Sub An_open_employee_keeps_its_id_locked_until_cancelled()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E120", "txtEmpFName", "Cal", "txtEmpLName", "Fox", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.SelectRow("gridEmp", "E120")
        b.Post(Fields("txtEmpTitle", "Clerk"), "lnkUpdate")
        ' The ID box is matched only within its own input tag; after an update it must still be
        ' rendered disabled, and cancelling must re-enable it.
        Assert.Matches("<input[^>]*name=""txtEmpID""[^>]*disabled", b.Html)
        b.Post(Nothing, "lnkCancel")
        Assert.DoesNotMatch("<input[^>]*name=""txtEmpID""[^>]*disabled", b.Html)
    End Sub

    <Fact>
    Public Sub An_employee_needs_both_rates_and_an_unused_id()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        ' A blank cost rate alone is enough for the save to be refused; the next line proves no
        ' row was written.
        b.Post(Fields("txtEmpID", "E200", "txtEmpFName", "Al", "txtEmpLName", "X", "txtEmpBR", "100", "txtEmpCR", ""), "lnkSave")
        Assert.Contains("Bill Rate and Cost Rate are required fields and cannot be left blank .", b.Html)
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='E200'"))
        b.Post(Fields("txtEmpID", "E200", "txtEmpFName", "Al", "txtEmpLName", "X", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        ' Same ID with a different last name: the refusal must leave the first record's "X" in
        ' place.
        b.Post(Fields("txtEmpID", "E200", "txtEmpFName", "Al", "txtEmpLName", "Y", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        Assert.Contains("You have entered a duplicate Employee ID. Employee ID must be a unique value.", b.Html)
        Assert.Equal("X", _site.Scalar("SELECT EmpLName FROM Employee WHERE EmployeeID='E200'"))
    End Sub

    <Fact>
    Public Sub An_employee_stored_without_rates_opens_with_its_other_fields()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E210", "txtEmpFName", "Di", "txtEmpLName", "Moss", "txtEmpBR", "100", "txtEmpCR", "50", "txtEmpFedAllow", "2"), "lnkSave")
        ' The rates are cleared in the table directly, since the page itself refuses blank rates.
        _site.Execute("UPDATE Employee SET EmpBillRate = NULL, EmpCostRate = NULL WHERE EmployeeID='E210'")
        b.SelectRow("gridEmp", "E210")
        ' Null rates load as empty boxes while the other fields, here the allowance of 2, still
        ' load. Alerts() being empty shows no script error message was raised while opening.
        Assert.Equal({"", "", "2"}, {Value(b, "txtEmpBR"), Value(b, "txtEmpCR"), Value(b, "txtEmpFedAllow")})
        Assert.Equal("", b.Alerts())
    End Sub

    <Fact>
    Public Sub A_vendor_is_added_as_a_vendor_and_its_id_cannot_be_reused()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Vendor/Vendor.aspx")
        ' The vendor page uses the same txtEmp field names and the Employee table as the employee
        ' page.
        b.Post(Fields("txtEmpID", "V100", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        ' Vendors are stored with IsSub -1; the employee clone test checks IsSub=0 for an
        ' employee.
        Assert.Equal(-1L, _site.Scalar("SELECT IsSub FROM Employee WHERE EmployeeID='V100'"))
        Assert.NotNull(b.SelectTarget("gridEmp", "V100"))
        b.Post(Fields("txtEmpID", "V100", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        Assert.Contains("You have entered a duplicate Vendor ID. Vendor ID must be a unique value.", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_is_cloned_under_a_new_id_and_an_id_in_use_is_refused()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C400", "txtCliCo", "Delta", "txtCliCity", "Rome"), "lnkSave")
        b.Get("Client/ClientClone.aspx")
        ' The clone page takes the source ID in txtcClientID and the new one in txtCloneID; the
        ' check reads Rome from C401 to show the other fields were copied.
        b.Post(Fields("txtcClientID", "C400", "txtCloneID", "C401"), "lnkSave")
        Assert.Equal("Rome", _site.Scalar("SELECT ClientCity FROM Client WHERE ClientID='C401'"))
        b.Get("Client/ClientClone.aspx")
        ' The same post is repeated, and C401 now exists, so this time it must be refused.
        b.Post(Fields("txtcClientID", "C400", "txtCloneID", "C401"), "lnkSave")
        Assert.Contains("You have entered a duplicate Client ID.", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_put_in_a_group_is_shown_in_it_again()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' Two groups are inserted directly so the check can show that only the ticked one is kept.
        _site.Execute("INSERT INTO ClientGroup(CGID, CGName, IsInActive) VALUES('G1','Group One',0)")
        _site.Execute("INSERT INTO ClientGroup(CGID, CGName, IsInActive) VALUES('G2','Group Two',0)")
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C500", "txtCliCo", "Echo"), "lnkSave")
        b.SelectRow("gridClient", "C500")
        b.Get("Client/ClientGroup.aspx")
        ' CheckBoxName finds the grid's generated name for G2's box; Hidden1 is posted with it as
        ' the page's form carries it.
        b.Post(Fields(b.CheckBoxName("gridGroup", "chkSel", "G2"), "on", "Hidden1", "1"), "lnkSave")
        ' CGID<>'ALL' leaves out any all-clients membership, so the single value read is the group
        ' ticked here.
        Assert.Equal("G2", _site.Scalar("SELECT CGID FROM ClientGroupDetail WHERE ClientID='C500' AND CGID<>'ALL'"))
        b.Get("Client/ClientGroup.aspx")
        Dim g1 As String = b.CheckBoxName("gridGroup", "chkSel", "G1")
        Dim g2 As String = b.CheckBoxName("gridGroup", "chkSel", "G2")
        ' On reopening, the saved membership must show G2 ticked and G1 not.
        Assert.Matches("name=""" & Regex.Escape(g2) & """[^>]*checked", b.Html)
        Assert.DoesNotMatch("name=""" & Regex.Escape(g1) & """[^>]*checked", b.Html)
        b.Post(Fields("Hidden1", "1"), "lnkSave")
        ' Saving again after the page shows G2 ticked must leave exactly one detail row, not add a
        ' duplicate.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ClientGroupDetail WHERE ClientID='C500' AND CGID='G2'"))
    End Sub

    <Fact>
    Public Sub A_client_group_past_the_first_page_is_shown_on_the_next_page()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' The IDs are padded to G01..G12 so they sort as text in numeric order; without padding,
        ' G10 would sort before G2.
        For i As Integer = 1 To 12
            _site.Execute("INSERT INTO ClientGroup(CGID, CGName, IsInActive) VALUES(?,?,0)", "G" & i.ToString("00"), "Group " & i)
        Next
        b.Get("Client/ClientGroup.aspx")
        ' G12 is not on the page first shown.
        Assert.Null(b.GridRow("gridGroup", "G12"))
        ' The pager link rendered as "&gt;" is posted as the event target to move to the next
        ' page.
        b.Post(Nothing, b.SelectTarget("gridGroup", "", "&gt;"))
        Assert.NotNull(b.GridRow("gridGroup", "G12"))
        ' G01 being gone shows the grid moved to another page rather than growing the first one.
        Assert.Null(b.GridRow("gridGroup", "G01"))
    End Sub

    <Fact>
    Public Sub A_client_filter_is_saved_and_shown_when_the_filter_page_opens_again()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C601", "txtCliCo", "Fox"), "lnkSave")
        ' C601 is a prefix of C6010, so the filter check below would catch a match made on the
        ' start of the ID.
        b.Post(Fields("txtCliID", "C6010", "txtCliCo", "Golf"), "lnkSave")
        b.Get("FilterPageClient.aspx")
        b.Post(Fields(b.CheckBoxName("gridClient", "chkClie", "C6010"), "on"), "lnkSaveClieFilters")
        b.Get("FilterPageClient.aspx")
        Assert.Matches("name=""" & Regex.Escape(b.CheckBoxName("gridClient", "chkClie", "C6010")) & """[^>]*checked", b.Html)
        ' Only the ticked C6010 may come back ticked; C601 staying unticked shows the saved filter
        ' is held per exact ID.
        Assert.DoesNotMatch("name=""" & Regex.Escape(b.CheckBoxName("gridClient", "chkClie", "C601")) & """[^>]*checked", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_found_by_the_start_of_its_id_is_listed_on_the_result_page()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "ZX1", "txtCliCo", "Zulu"), "lnkSave")
        b.Post(Fields("txtCliID", "AB1", "txtCliCo", "Alpha"), "lnkSave")
        b.Get("Wbfrm_Find.aspx")
        ' Posting the list with its own name as the event target picks the Client table before
        ' criteria are set.
        b.Post(Fields("lb_DataTables", "Client"), "lb_DataTables")
        ' ckb_1 ticks the first criterion; "ZX" matched at the start of ClientID picks ZX1 and not
        ' AB1.
        b.Post(Fields("ckb_1", "on", "txt_keyword1", "ZX", "cmbMatch1", "Start of Field", "ddl_values", "ClientID"), "cmdSearch")
        Assert.EndsWith("/Wbfrm_result.aspx", New Uri(b.Url).AbsolutePath)
        ' The ">" and "</td>" bounds match whole cell text, so a cell merely containing the ID
        ' would not count.
        Assert.Contains(">ZX1</td>", b.Html)
        Assert.DoesNotContain(">AB1</td>", b.Html)
    End Sub

    <Fact>
    Public Sub A_client_needs_an_id()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "", "txtCliCo", "No Id"), "lnkSave")
        Assert.Contains("Client ID is a required field and cannot be left blank.", b.Html)
        ' The whole Client table is counted; on a new data file any row would come from the
        ' refused save.
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM Client"))
    End Sub

    <Fact>
    Public Sub A_client_history_lists_its_invoices_and_payments_with_their_total()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C700", "txtCliCo", "Hotel"), "lnkSave")
        ' An invoice of 250 for INV7 on project P1.
        _site.Execute("INSERT INTO TransactionTable(TransactionID, ClientID, ProjectID, TransactionInvNum, TransactionInvBillAmt, InvoiceDate) VALUES('{11111111-1111-1111-1111-111111111111}','C700','P1','INV7',250,'2026-01-05')")
        _site.Execute("INSERT INTO Payment(PayID, ClientID, PayDate, PayMethod) VALUES('{22222222-2222-2222-2222-222222222222}','C700','2026-02-01','1')")
        ' A payment of 100 applied to the same invoice, linked to the payment row by PayID.
        _site.Execute("INSERT INTO TransactionTable(TransactionID, ClientID, ProjectID, TransactionInvNum, TransactionPayAmtApplied, PayID) VALUES('{33333333-3333-3333-3333-333333333333}','C700','P1','INV7',100,'{22222222-2222-2222-2222-222222222222}')")
        ' The history page URL carries no client ID, so the client must be selected first for the
        ' history to show C700.
        b.SelectRow("gridClient", "C700")
        b.Get("Client/ClientHistory.aspx")
        Assert.Matches("<td> Invoice</td><td>[^<]*</td><td>INV7</td><td>P1</td><td>250</td>", b.Html)
        ' The payment row shows the applied amount as -100, and the total is 250 − 100 = 150.
        Assert.Matches("<td>\.   Payment</td><td>[^<]*</td><td>INV7</td><td>P1</td><td>-100</td>", b.Html)
        Assert.Equal("Total: $150.00", b.Text("lblTotAmt"))
    End Sub

    <Fact>
    Public Sub A_client_history_that_fails_to_load_says_so()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C710", "txtCliCo", "Hotel Two"), "lnkSave")
        ' Unlike the invoice in the previous test, this one has no TransactionInvBillAmt.
        _site.Execute("INSERT INTO TransactionTable(TransactionID, ClientID, ProjectID, TransactionInvNum, InvoiceDate) VALUES('{11111111-1111-1111-1111-111111111171}','C710','P1','INV71','2026-01-05')")
        b.SelectRow("gridClient", "C710")
        b.Get("Client/ClientHistory.aspx")
        ' The alert text, including its spelling, must match the page's message exactly.
        Assert.Equal("Error! Ocurred while loading data.", b.Alerts())
    End Sub

    <Fact>
    Public Sub A_contact_is_cloned_to_its_client_and_an_id_in_use_is_refused()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C800", "txtCliCo", "India"), "lnkSave")
        b.Get("Client/ClientContact.aspx?cliID=C800")
        b.Post(Fields("txtCliConID", "K8", "txtFName", "Kim", "txtLastName", "Park"), "lnkSave")
        b.SelectRow("gridClientContact", "K8")
        ' As with client history, the clone page has no ID in its URL and works on the contact
        ' selected just before.
        b.Get("Client/ClientContactClone.aspx")
        b.Post(Fields("txtCloneID", "K9"), "lnkSave")
        ' The new contact must carry both the copied first name and the source contact's client.
        Assert.Equal("C800", _site.Scalar("SELECT ClientID FROM ClientContact WHERE CliConID='K9' AND CliConFName='Kim'"))
        b.Get("Client/ClientContactClone.aspx")
        b.Post(Fields("txtCloneID", "K8"), "lnkSave")
        Assert.Contains("You have entered a duplicate Client Contact ID.", b.Html)
    End Sub

    <Fact>
    Public Sub An_employee_is_cloned_and_an_id_in_use_is_refused()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E300", "txtEmpFName", "Cy", "txtEmpLName", "Ng", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.SelectRow("gridEmp", "E300")
        b.Get("Employee/EmployeeClone.aspx")
        ' The clone page must open pre-filled with the selected employee as its source.
        Assert.Equal("E300", Value(b, "txtEmpClone"))
        Assert.Contains(">New employee ID:<", b.Html)
        b.Post(Fields("txtCloneID", "E301"), "lnkSave")
        ' The clone must copy the last name and stay an employee (IsSub=0), not become a vendor.
        Assert.Equal("Ng", _site.Scalar("SELECT EmpLName FROM Employee WHERE EmployeeID='E301' AND IsSub=0"))
        b.Get("Employee/EmployeeClone.aspx")
        b.Post(Fields("txtCloneID", "E300"), "lnkSave")
        Assert.Contains("You have entered a duplicate Employee ID. Employee ID must be a unique value.", b.Html)
    End Sub

    <Fact>
    Public Sub An_employee_who_manages_a_project_is_kept()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E400", "txtEmpFName", "Di", "txtEmpLName", "Oz", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        ' A project whose EmployeeID is E400 makes E400 its manager, and that must block the
        ' delete.
        _site.Execute("INSERT INTO Project(ProjectID, EmployeeID) VALUES('P4','E400')")
        b.SelectRow("gridEmp", "E400")
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("The Employee is currently assigned as Project Manager", b.Html)
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='E400'"))
    End Sub

    <Fact>
    Public Sub An_employee_put_in_a_group_is_shown_in_it_again()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' Two employee groups, IsVendorGroup 0 so they belong on the employee group page.
        _site.Execute("INSERT INTO EmployeeGroup(EGID, EGName, IsVendorGroup, IsInActive) VALUES('EG1','One',0,0),('EG2','Two',0,0)")
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E500", "txtEmpFName", "Ed", "txtEmpLName", "Po", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.SelectRow("gridEmp", "E500")
        b.Get("Employee/EmployeeGroup.aspx")
        b.Post(Fields(b.CheckBoxName("gridGroup", "chkSel", "EG2"), "on"), "lnkSave")
        ' EGID LIKE 'EG%' limits the read to the groups made here, so the single value is the
        ' ticked EG2.
        Assert.Equal("EG2", _site.Scalar("SELECT EGID FROM EmployeeGroupDetail WHERE EmployeeID='E500' AND EGID LIKE 'EG%'"))
        b.Get("Employee/EmployeeGroup.aspx")
        Assert.True(IsTicked(b, "gridGroup", "chkSel", "EG2"))
        Assert.False(IsTicked(b, "gridGroup", "chkSel", "EG1"))
    End Sub

    <Fact>
    Public Sub The_group_page_shows_and_saves_the_groups_of_the_employee_picked_on_it()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        _site.Execute("INSERT INTO EmployeeGroup(EGID, EGName, IsVendorGroup, IsInActive) VALUES('EG1','One',0,0),('EG2','Two',0,0)")
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E510", "txtEmpFName", "Ed", "txtEmpLName", "Po", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmpID", "E520", "txtEmpFName", "Flo", "txtEmpLName", "Qi", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        ' Memberships are inserted directly: E510 in EG1 and E520 in EG2, so each employee has a
        ' different group.
        _site.Execute("INSERT INTO EmployeeGroupDetail(EGDetailID, EmployeeID, EGID) VALUES('D1','E510','EG1'),('D2','E520','EG2')")
        ' Selecting E510 makes it the employee the group page opens on.
        b.SelectRow("gridEmp", "E510")
        b.Get("Employee/EmployeeGroup.aspx")
        ' Posting txtEmpGrp as its own event target switches the page to E520; EG1 (E510's group)
        ' must then show unticked.
        b.Post(Fields("txtEmpGrp", "E520"), "txtEmpGrp")
        Assert.False(IsTicked(b, "gridGroup", "chkSel", "EG1"))
        b.Post(Nothing, "lnkSave")
        ' After saving, E520's groups are exactly EG2, so the save applied to the employee picked
        ' on the group page, not to E510.
        Assert.Equal("EG2", _site.Scalar("SELECT group_concat(EGID) FROM EmployeeGroupDetail WHERE EmployeeID='E520' AND EGID LIKE 'EG%'"))
    End Sub

    <Fact>
    Public Sub A_vendor_is_opened_updated_and_deleted()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V200", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.SelectRow("gridEmp", "V200")
        Assert.Equal("Vi", Value(b, "txtEmpFName"))
        b.Post(Fields("txtEmpTitle", "Supplier"), "lnkUpdate")
        Assert.Equal("Supplier", _site.Scalar("SELECT EmpTitle FROM Employee WHERE EmployeeID='V200'"))
        ' The vendor is selected again after the update before deleting, and the grid and table
        ' are both checked afterwards.
        b.SelectRow("gridEmp", "V200")
        b.Post(Nothing, "lnkDelete")
        Assert.Null(b.SelectTarget("gridEmp", "V200"))
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM Employee WHERE EmployeeID='V200'"))
    End Sub

    <Fact>
    Public Sub A_vendor_updated_with_its_overhead_box_cleared_keeps_an_overhead_of_one()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V600", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.SelectRow("gridEmp", "V600")
        ' Unlike the employee pension box, which stores 0 when blanked, a blank overhead box must
        ' leave the stored factor at 1.
        b.Post(Fields("txtOverHeadMult", "", "txtEmpTitle", "Supplier"), "lnkUpdate")
        Assert.Equal("Supplier|1", String.Join("|", _site.Rows("SELECT EmpTitle, OverheadFactor FROM Employee WHERE EmployeeID='V600'")))
    End Sub

    <Fact>
    Public Sub A_vendor_stored_without_a_role_opens_with_its_rates()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V610", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "12", "txtEmpCR", "7"), "lnkSave")
        ' Role and submit-to are cleared in the table directly to make a record the page would not
        ' produce.
        _site.Execute("UPDATE Employee SET EmpRole = NULL, SubmitTo = NULL WHERE EmployeeID='V610'")
        b.SelectRow("gridEmp", "V610")
        ' The rates 12 and 7 must still load into their boxes despite the missing role fields.
        Assert.Equal({"12", "7"}, {Value(b, "txtEmpBR"), Value(b, "txtEmpCR")})
    End Sub

    <Fact>
    Public Sub An_open_vendor_keeps_its_id_locked_after_an_update_until_cancelled()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V620", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.SelectRow("gridEmp", "V620")
        b.Post(Fields("txtEmpTitle", "Supplier"), "lnkUpdate")
        Assert.Matches("<input[^>]*name=""txtEmpID""[^>]*disabled", b.Html)
        b.Post(Nothing, "lnkCancel")
        Assert.DoesNotMatch("<input[^>]*name=""txtEmpID""[^>]*disabled", b.Html)
    End Sub

    <Fact>
    Public Sub A_vendor_is_converted_to_an_employee()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V300", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.SelectRow("gridEmp", "V300")
        ' The postback name is spelled as the page's control is named.
        b.Post(Nothing, "lnkCovertToEmp")
        ' After converting, V300 leaves the vendor grid and must appear in the employee grid
        ' instead.
        Assert.Null(b.SelectTarget("gridEmp", "V300"))
        b.Get("Employee/Employee.aspx")
        Assert.NotNull(b.SelectTarget("gridEmp", "V300"))
    End Sub

    <Fact>
    Public Sub A_vendor_is_cloned_as_a_vendor_and_an_id_in_use_is_refused()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V400", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.SelectRow("gridEmp", "V400")
        b.Get("Vendor/VendorClone.aspx")
        Assert.Equal("V400", Value(b, "txtEmpClone"))
        b.Post(Fields("txtCloneID", "V401"), "lnkSave")
        ' The clone keeps the vendor flag IsSub -1 and the copied last name.
        Assert.Equal(-1L, _site.Scalar("SELECT IsSub FROM Employee WHERE EmployeeID='V401' AND EmpLName='Lo'"))
        b.Get("Vendor/VendorClone.aspx")
        b.Post(Fields("txtCloneID", "V400"), "lnkSave")
        Assert.Contains("You have entered a duplicate Vendor ID. Vendor ID must be a unique value.", b.Html)
    End Sub

    <Fact>
    Public Sub A_vendor_put_in_two_groups_is_shown_in_them_again_and_moved_or_taken_out()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' Three vendor groups (IsVendorGroup -1) let the test move a membership and remove all of
        ' them.
        _site.Execute("INSERT INTO EmployeeGroup(EGID, EGName, IsVendorGroup, IsInActive) VALUES('VG1','One',-1,0),('VG2','Two',-1,0),('VG3','Three',-1,0)")
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V500", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.SelectRow("gridEmp", "V500")
        b.Get("Vendor/VendorGroup.aspx")
        ' Two boxes are ticked in one save, so both detail rows must be written.
        b.Post(Fields(b.CheckBoxName("gridGroup", "chkSel", "VG1"), "on", b.CheckBoxName("gridGroup", "chkSel", "VG3"), "on"), "lnkSave")
        Assert.Equal(2L, _site.Scalar("SELECT COUNT(*) FROM EmployeeGroupDetail WHERE EmployeeID='V500' AND EGID IN ('VG1','VG3')"))
        b.Get("Vendor/VendorGroup.aspx")
        Assert.True(IsTicked(b, "gridGroup", "chkSel", "VG3"))
        Assert.False(IsTicked(b, "gridGroup", "chkSel", "VG2"))
        Dim vg1 As String = b.CheckBoxName("gridGroup", "chkSel", "VG1"), vg2 As String = b.CheckBoxName("gridGroup", "chkSel", "VG2"), vg3 As String = b.CheckBoxName("gridGroup", "chkSel", "VG3")
        b.Post(Fields(vg1, "", vg2, "on", vg3, ""), "lnkSave")   ' an empty value posts a box unticked
        Assert.Equal("VG2", _site.Scalar("SELECT group_concat(EGID) FROM EmployeeGroupDetail WHERE EmployeeID='V500' AND EGID LIKE 'VG%'"))
        ' Posting every box blank must remove all three memberships, leaving zero VG rows.
        b.Post(Fields(vg1, "", vg2, "", vg3, ""), "lnkSave")
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM EmployeeGroupDetail WHERE EmployeeID='V500' AND EGID LIKE 'VG%'"))
    End Sub

    <Fact>
    Public Sub A_vendor_group_grid_of_ten_rows_saves_and_shows_the_eighth_to_tenth_rows()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' Ten vendor groups in one grid; VG09 and VG10 come after the A rows and 'ALL V', so the
        ' test reaches rows near the end of the grid.
        _site.Execute("INSERT INTO EmployeeGroup(EGID, EGName, IsVendorGroup, IsInActive) VALUES('A01','a',-1,0),('A02','b',-1,0),('A03','c',-1,0),('A04','d',-1,0),('A05','e',-1,0),('A06','f',-1,0),('A07','g',-1,0),('ALL V','All',-1,0),('VG09','i',-1,0),('VG10','j',-1,0)")
        b.Get("Vendor/Vendor.aspx")
        b.Post(Fields("txtEmpID", "V600", "txtEmpFName", "Vi", "txtEmpLName", "Lo", "txtEmpBR", "1", "txtEmpCR", "1"), "lnkSave")
        b.SelectRow("gridEmp", "V600")
        ' A BQSTable parameter naming VG10 is added before the page opens.
        _site.Execute("INSERT INTO BQSTable (ParamName, ParamValue) VALUES ('DRARARA_SUPERVISOR_EMP_GROUP', 'VG10')")
        b.Get("Vendor/VendorGroup.aspx")
        ' The 'ALL V' group's box must be rendered disabled.
        Assert.Matches("<input[^>]*name=""" & Regex.Escape(b.CheckBoxName("gridGroup", "chkSel", "ALL V")) & """[^>]*disabled", b.Html)
        ' V600 has no detail row yet, but with the parameter in place VG10 shows ticked.
        Assert.True(IsTicked(b, "gridGroup", "chkSel", "VG10"))
        ' The parameter is removed before saving, so the saved rows come only from the posted
        ' boxes.
        _site.Execute("DELETE FROM BQSTable WHERE ParamName = 'DRARARA_SUPERVISOR_EMP_GROUP'")
        b.Post(Fields(b.CheckBoxName("gridGroup", "chkSel", "VG09"), "on", b.CheckBoxName("gridGroup", "chkSel", "VG10"), "on"), "lnkSave")
        Assert.Equal(2L, _site.Scalar("SELECT COUNT(*) FROM EmployeeGroupDetail WHERE EmployeeID='V600' AND EGID IN ('VG09','VG10')"))
        b.Get("Vendor/VendorGroup.aspx")
        Assert.True(IsTicked(b, "gridGroup", "chkSel", "VG09"))
        Assert.True(IsTicked(b, "gridGroup", "chkSel", "VG10"))
        ' Unticking VG09 alone must leave VG10 as V600's only VG membership.
        b.Post(Fields(b.CheckBoxName("gridGroup", "chkSel", "VG09"), ""), "lnkSave")   ' an empty value posts a box unticked
        Assert.Equal("VG10", _site.Scalar("SELECT group_concat(EGID) FROM EmployeeGroupDetail WHERE EmployeeID='V600' AND EGID LIKE 'VG%'"))
    End Sub

    <Theory>
    <InlineData("FilterPageEmployee.aspx", "gridEmployee", "chkEmp", "INSERT INTO Employee(EmployeeID, EmpFName, EmpLName, Status) VALUES('F1','a','b','Active'),('F10','a','b','Active')")>
    <InlineData("FilterPageActivity.aspx", "gridActivity", "chkSel", "INSERT INTO Activity(ActivityID, ActivityDescription) VALUES('F1','a'),('F10','b')")>
    <InlineData("FilterPageExpense.aspx", "gridExpense", "chkSel", "INSERT INTO Expense(ExpID, ExpDescription) VALUES('F1','a'),('F10','b')")>
    <InlineData("FilterPageProjectBI.aspx", "gridProject", "chkProj", "INSERT INTO Project(ProjectID, ProjectName, ProjectStatus) VALUES('F1','a','Active'),('F10','b','Active')")>
    Public Sub A_filter_page_keeps_the_ticked_record(ByVal page As String, ByVal grid As String, ByVal box As String, ByVal rows As String)
        ' Each data row inserts F1 and F10; F1 is a prefix of F10, so keeping only F10 ticked
        ' shows filters match whole IDs.
        Dim b As Browser = _site.LoggedInToNewDataFile()
        _site.Execute(rows)
        b.Get(page)
        ' Every page here is saved through a control named lnkSaveProjFilters, whatever record
        ' type it lists.
        b.Post(Fields(b.CheckBoxName(grid, box, "F10"), "on"), "lnkSaveProjFilters")
        Assert.Contains("Changes Applied Successfully", b.Html)
        b.Get(page)
        Assert.True(IsTicked(b, grid, box, "F10"))
        Assert.False(IsTicked(b, grid, box, "F1"))
    End Sub

    ''' <summary>
    ''' On a new data file: employee E900, a web user whose time-card flags (module 8) are set so, and
    ''' security turned on. A browser logged in as E900.
    ''' </summary>
    Private Function LoggedInAsE900WithSecurityOn(ByVal timeCardFlags As String) As Browser
        ' Execute returns the number of rows changed; requiring 1 makes the test fail early if no
        ' module-8 security row exists for E900, instead of running with other flags.
        _site.NewDataFileWithSecurityOnAndWebUserE900()
        Assert.Equal(1, _site.Execute("UPDATE SecurityTable SET Settings=? WHERE ModuleID=8 AND EmployeeID='E900'", timeCardFlags))
        Return _site.LoggedInAsE900()
    End Function

    ''' <summary>Sorts the employee filter page by its Employee ID column.</summary>
    Private Shared Sub SortEmployeeFilterByID(ByVal b As Browser)
        ' This finds the header link whose text is "Employee ID", takes the control name out of
        ' its __doPostBack call (quotes appear HTML-encoded as &#39;), and posts it as the event
        ' target. If no such header is found, the target is an empty string.
        b.Post(Nothing, Regex.Match(b.Html, "__doPostBack\(&#39;(gridEmployee\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">Employee ID<").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub The_employee_filter_page_keeps_its_own_row_limit_and_vendor_filter_when_sorted()
        ' The fifth flag (other employees' entries) is off.
        Dim employee As Browser = LoggedInAsE900WithSecurityOn("1|1|1|1|0|1|1|1|1|1|1|1|1|0|1|1|1|1|1|1|1|1|1|")
        ' One extra employee F1 and one vendor V1 (IsSub -1), so each filter has a record it must
        ' hide.
        _site.Execute("INSERT INTO Employee(EmployeeID, EmpFName, EmpLName, Status, IsSub) VALUES('F1','a','b','Active',0),('V1','c','d','Active',-1)")
        employee.Get("FilterPageEmployee.aspx")
        ' Sorting is a postback; the grid must still show E900 and hide F1, keeping the row limit
        ' set by E900's flags.
        SortEmployeeFilterByID(employee)
        Assert.NotNull(employee.GridRow("gridEmployee", "E900"))
        Assert.Null(employee.GridRow("gridEmployee", "F1"))
        ' A second browser on the same data file, logged in through LoggedIn() rather than as
        ' E900.
        Dim b As Browser = _site.LoggedIn()
        b.Get("FilterPageEmployee.aspx")
        b.Post(Fields("chkVendorOnly", "on"), "chkVendorOnly")
        ' Sorting after ticking vendor-only must keep that filter: V1 shown, the employee F1
        ' hidden.
        SortEmployeeFilterByID(b)
        Assert.NotNull(b.GridRow("gridEmployee", "V1"))
        Assert.Null(b.GridRow("gridEmployee", "F1"))
    End Sub

    <Fact>
    Public Sub The_employee_filter_page_opened_beside_the_timecard_keeps_a_billed_entry_locked()
        ' The default time-card flags: the fourteenth (edit billed entries) is off.
        Dim employee As Browser = LoggedInAsE900WithSecurityOn("1|1|1|1|1|1|1|1|1|1|1|1|1|0|1|1|1|1|1|1|1|1|1|")
        _site.Insert("Client", "ClientID", "C1", "ClientCompany", "Client One")
        _site.Insert("Project", "ProjectID", "P1", "ClientID", "C1", "ProjectName", "One", "ProjectStatus", "Active", "ProjectConType", "Hourly")
        ' A two-hour entry for E900 with bill status "P", described so the grid row can be picked
        ' by its text.
        _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "E900", "ProjectID", "P1", "ActivityID", "GEN:COMP", "TEDate", Today, "TEHours", 2, "aHours", 2, "WUD", 1, "TEBillStatus", "P", "TEDescription", "Billed work")
        employee.Get("TimeExpense/TC1_AJAX.aspx")
        ' Refreshing with E900 loads that employee's entries into the timecard grid.
        employee.Post(Fields("txtEmpProj", "E900"), "lnkRefresh")
        ' The timecard page and its URL are kept so they can be restored after the filter page is
        ' visited.
        Dim timecard As String = employee.Html, url As String = employee.Url
        ' The filter page is opened in its own window, and the timecard is then used again.
        employee.Get("FilterPageEmployee.aspx")
        ' Restoring the saved page and URL makes the next posts come from the timecard form, as if
        ' the other window had not replaced it.
        employee.Html = timecard
        employee.Url = url
        employee.SelectRow("gridTE", "Billed work")
        employee.Post(Fields("txtTEHours", "5", "txtaHours", "5"), "lnkUpdate")
        ' The hours stay at 2 although 5 was posted, so opening the filter page did not unlock the
        ' billed entry.
        Assert.Equal(2.0, _site.Scalar("SELECT TEHours FROM TimeEntry WHERE TEDescription='Billed work'"))
    End Sub

    <Fact>
    Public Sub A_search_without_a_ticked_criterion_asks_for_one()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Wbfrm_Find.aspx")
        b.Post(Fields("lb_DataTables", "Client"), "lb_DataTables")
        ' The keyword is filled in, but no criterion box is ticked.
        b.Post(Fields("txt_keyword1", "ZX"), "cmdSearch")
        ' The browser stays on the find page instead of moving to the result page.
        Assert.EndsWith("/Wbfrm_Find.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Equal("Please select filters to search the data.", b.Text("lblStatus1"))
    End Sub

    <Fact>
    Public Sub A_client_memo_longer_than_32767_characters_shows_when_the_client_is_opened()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' Each phrase is 31 characters; 1100 of them joined with 1099 spaces give 1100 × 31 + 1099
        ' = 35199 characters, above 32767.
        Dim memo As String = String.Join(" ", Enumerable.Repeat("Site visit notes, week by week.", 1100))
        b.Get("Client/Client.aspx")
        b.Post(Fields("txtCliID", "C330", "txtCliCo", "Long Memo Ltd", "txtCliMemo", memo), "lnkSave")
        Assert.Contains("Data Saved Successfully", b.Html)
        ' The page is fetched again before selecting, so the memo shown is loaded from storage,
        ' not echoed from the save post.
        b.Get("Client/Client.aspx")
        b.SelectRow("gridClient", "C330")
        Assert.Equal(memo, Value(b, "txtCliMemo"))
    End Sub
End Class
