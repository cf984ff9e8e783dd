Imports Mono.Data.Sqlite

''' <summary>
''' The site with one new JET data file holding the rows the time and expense jobs need: employees,
''' a client, an hourly project, an activity and an expense code. They are written straight into
''' the data file; numeric and Yes/No columns left out start at 0, as Access fills them.
''' </summary>
Public Class TimeExpenseSite
    Inherits Site

    Public ReadOnly DataFile As String

    Public Sub New()
        Dim name As String = Guid.NewGuid().ToString("N")
        DataFile = Root & "/data/" & name & "/" & name & ".mdb"
        Dim b As Browser = Browser()
        b.Get("")
        b.Get("Admin/frmStartupOptions.aspx?ReturnURL=" & BaseUrl & "default.aspx&ReturnPath=" & Root & "&OpenAs=NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", New Dictionary(Of String, String) From {{"txtCompanyName", "Time Co"}, {"txtDatabaseName", DataFile.Replace("/", "\")}})
        Insert("Employee", "EmployeeID", "E1", "EmpFName", "Jordan", "EmpLName", "Lee", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1)
        Insert("Employee", "EmployeeID", "E2", "EmpFName", "Sam", "EmpLName", "Day", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1, "AutoOTCheck", -1, "StandardDayHours", "8")
        Insert("Employee", "EmployeeID", "E3", "EmpFName", "Kim", "EmpLName", "Week", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1, "CompTimeHours", 8, "CompTimeFreq", 1)
        Insert("Client", "ClientID", "C1", "ClientCompany", "Client One")
        Insert("Project", "ProjectID", "P1", "ClientID", "C1", "ProjectName", "Project One", "ProjectStatus", "Active", "ProjectConType", "Hourly")
        Insert("Activity", "ActivityID", "DES", "ActivityDescription", "Design", "ActivityBillable", -1, "AC_BillRate", 120, "AC_CostRate", 50)
        Insert("Expense", "ExpID", "X1", "ExpDescription", "Mileage", "ExpCost", 0.5, "ExpBillable", -1, "Reimbursable", -1)
    End Sub

    Public Sub Insert(ByVal table As String, ParamArray pairs() As Object)
        Dim values As New Dictionary(Of String, Object)
        Using cn As New SqliteConnection("Data Source=" & DataFile)
            cn.Open()
            Using info As New SqliteCommand("PRAGMA table_info(" & table & ")", cn)
                Using r As SqliteDataReader = info.ExecuteReader()
                    While r.Read()
                        If {"INTEGER", "DOUBLE"}.Contains(r.GetString(2).ToUpper()) Then values(r.GetString(1)) = 0
                    End While
                End Using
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

    Public Function Rows(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & DataFile)
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        result.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture))))
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function
End Class

''' <summary>Time entry (timecard, weekly, simple, mobile), expense log, submit, review, last entries, print pages.</summary>
Public Class TimeExpenseTests
    Implements IClassFixture(Of TimeExpenseSite)

    Private ReadOnly _site As TimeExpenseSite

    Public Sub New(ByVal site As TimeExpenseSite)
        _site = site
    End Sub

    Private Shared Function F(ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To kv.Length - 2 Step 2
            d(kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    Private Function LoggedIn() As Browser
        Dim b As Browser = _site.Browser()
        b.Get("default.aspx")
        b.Click("cmdOK", F("txtID", "supervisor", "txtPW", "supervisor"))
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Return b
    End Function

    Private Shared Function Alerts(ByVal b As Browser) As String
        Return String.Join(" ", Regex.Matches(b.Html, "alert\('([^']*)'\)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>The grid row (cells joined by |) that contains text.</summary>
    Private Shared Function GridRow(ByVal b As Browser, ByVal grid As String, ByVal text As String) As Match
        Dim table As Match = Regex.Match(b.Html, "<table[^>]*id=""" & grid & """.*?</table>", RegexOptions.Singleline)
        For Each row As Match In Regex.Matches(table.Value, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            If row.Groups(1).Value.Contains(">" & text & "</td>") Then Return row
        Next
        Return Nothing
    End Function

    Private Shared Function SelectTarget(ByVal b As Browser, ByVal grid As String, ByVal text As String) As String
        Return Regex.Match(GridRow(b, grid, text).Value, "__doPostBack\(&#39;(" & grid & "\$ctl\d+\$ctl00)&#39;").Groups(1).Value
    End Function

    Private Shared Function CheckBox(ByVal b As Browser, ByVal grid As String, ByVal text As String, Optional ByVal control As String = "chkSelected") As String
        Return Regex.Match(GridRow(b, grid, text).Value, "name=""(" & grid & "\$ctl\d+\$" & control & ")""").Groups(1).Value
    End Function

    ''' <summary>Saves one entry on a timecard page (TC1_AJAX, TC1 or TC2): New, fill, Save.</summary>
    Private Shared Sub EnterTime(ByVal b As Browser, ByVal page As String, ByVal emp As String, ByVal hours As String, ByVal desc As String)
        b.Get("TimeExpense/" & page)
        b.Post(Nothing, "lnkNew")
        b.Post(F("txtEmpProj", emp, "txtEmpProj2", "P1", "txtActivity", "DES", "txtTEDescription", desc, "txtTEHours", hours, "txtaHours", hours), "lnkSave")
    End Sub

    Private Function Entries(ByVal desc As String) As List(Of String)
        Return _site.Rows("SELECT TEHours, TEOT, TECompTime, TEBillRate, TECostRate, ApprovalStatus, TEPosted FROM TimeEntry WHERE TEDescription='" & desc & "' ORDER BY TEHours DESC")
    End Function

    <Fact>
    Public Sub Time_is_entered_opened_updated_and_deleted_on_the_timecard()
        Dim b As Browser = LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E1", "3", "Timecard work")
        Assert.Contains("Data saved successfully.", Alerts(b))
        Assert.NotNull(GridRow(b, "gridTE", "Timecard work"))
        Assert.Equal({"3|0|0|100|40|0|0"}, Entries("Timecard work"))

        b.Post(Nothing, SelectTarget(b, "gridTE", "Timecard work"))
        Assert.Equal("3", b.FormFields()("txtaHours"))
        b.Post(F("txtTEDescription", "Timecard edited", "txtTEHours", "4", "txtaHours", "4"), "lnkUpdate")
        Assert.Contains("Data updated successfully.", Alerts(b))
        Assert.Equal({"4|0|0|100|40|0|0"}, Entries("Timecard edited"))

        b.Post(Nothing, SelectTarget(b, "gridTE", "Timecard edited"))
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("Data deleted successfully.", Alerts(b))
        Assert.Empty(Entries("Timecard edited"))
    End Sub

    <Fact>
    Public Sub Time_is_entered_on_the_older_timecard_and_the_weekly_view()
        Dim b As Browser = LoggedIn()
        EnterTime(b, "TC1.aspx", "E1", "1", "Older timecard work")
        Assert.Contains("Data saved successfully.", Alerts(b))
        EnterTime(b, "TC2.aspx", "E1", "2", "Weekly work")
        Assert.Contains("Data saved successfully.", Alerts(b))
        Assert.Equal({"1|0|0|100|40|0|0"}, Entries("Older timecard work"))
        Assert.Equal({"2|0|0|100|40|0|0"}, Entries("Weekly work"))
    End Sub

    <Fact>
    Public Sub Time_is_entered_for_a_weekday_on_the_simple_sheet()
        Dim b As Browser = LoggedIn()
        b.Get("TimeExpense/SimpleTE.aspx")
        b.Post(F("txtEmpProj", "E1"), "txtEmpProj")
        Dim row As String = b.FormFields().First(Function(kv) kv.Key.EndsWith("$txtProjectID") AndAlso kv.Value = "").Key.Replace("$txtProjectID", "")
        b.Post(F(row & "$txtProjectID", "P1", row & "$txtActivityID", "DES", row & "$txtTEDescription", "Simple work", row & "$H3", "5"), "lnkSave")
        Dim saved As List(Of String) = _site.Rows("SELECT TEHours, strftime('%w', TEDate) FROM TimeEntry WHERE TEDescription='Simple work'")
        Assert.Equal({"5|3"}, saved)
    End Sub

    <Fact>
    Public Sub The_mobile_pages_list_the_active_projects_and_activities()
        Dim b As Browser = LoggedIn()
        b.Get("mTimeEntry.aspx")
        b.Click("Button1")
        Assert.EndsWith("/mTE2.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Contains(">P1 | Project One<", b.Html)
        Assert.Contains(">DES | Design<", b.Html)
    End Sub

    <Fact>
    Public Sub An_expense_is_logged_opened_and_deleted()
        Dim b As Browser = LoggedIn()
        b.Get("TimeExpense/EL1.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(F("txtEmpProj", "E1", "txtEmpProj2", "P1", "txtExpense", "X1", "txtELDescription", "Trip", "txtUnits", "100"), "lnkSave")
        Assert.Equal({"100|0.5|50"}, _site.Rows("SELECT ELUnits, ELCost, ELChgAmt FROM ExpenseLog WHERE ELDescription='Trip'"))

        b.Post(F("txtEmpProj", "E1"), "txtEmpProj")
        b.Post(Nothing, SelectTarget(b, "gridEL", "Trip"))
        Dim fields As Dictionary(Of String, String) = b.FormFields()
        Assert.Equal("X1", fields("txtExpense"))
        Assert.Equal("P1", fields("txtEmpProj2"))
        Assert.Equal("Project One", fields("txtProjectName"))
        Assert.Equal("50", fields("txtchgAmt"))

        b.Post(Nothing, "lnkDelete")
        Assert.Empty(_site.Rows("SELECT ELID FROM ExpenseLog WHERE ELDescription='Trip'"))
    End Sub

    <Fact>
    Public Sub Entries_are_submitted_then_approved_by_the_reviewer()
        Dim b As Browser = LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E1", "2", "To approve")
        b.Post(F(CheckBox(b, "gridTE", "To approve"), "on"), "lnkSubmit")
        Assert.EndsWith("/SubmitForm.aspx", New Uri(b.Url).AbsolutePath)
        b.Post(F("Action", "rbSubmitTo", "cmbEmp", "SUPERVISOR"), "lnkOK")
        Assert.EndsWith("/TC1_AJAX.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Equal({"2|0|0|100|40|1|0"}, Entries("To approve"))

        b.Get("TimeExpense/Reviewer.aspx")
        b.Post(F(CheckBox(b, "grdReviewer", "To approve"), "on"), "lnkApprove")
        Assert.Equal({"2|0|0|100|40|2|-1"}, Entries("To approve"))
    End Sub

    <Fact>
    Public Sub The_last_entries_and_the_printed_timecard_show_the_employees_time()
        Dim b As Browser = LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E1", "6", "Printed work")
        b.Get("TimeExpense/LastFifty.aspx")
        Assert.Contains(">DES<", b.Html)
        Assert.Contains(">Project One<", b.Html)
        b.Get("TimeExpense/wbfrmPrintTC2.aspx")
        Assert.DoesNotContain("An error occured", b.Html)
        Assert.Contains(">Printed work<", b.Html)
        b.Get("TimeExpense/wbfrmPrintEL.aspx")
        Assert.Contains("Expense Records", b.Html)
    End Sub

    <Fact>
    Public Sub Hours_past_the_employees_day_are_split_off_as_overtime_at_overtime_rates()
        Dim b As Browser = LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E2", "10", "Long day")
        Assert.Equal({"8|0|0|100|40|0|0", "2|-1|0|150|60|0|0"}, Entries("Long day"))
    End Sub

    <Fact>
    Public Sub Hours_past_the_comp_time_limit_are_split_off_as_comp_time()
        Dim b As Browser = LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E3", "10", "Comp day")
        Assert.Equal({"8|0|0|100|40|0|0", "2|0|-1|100|40|0|0"}, Entries("Comp day"))
    End Sub

    <Fact>
    Public Sub Bad_entries_get_the_pages_messages()
        Dim b As Browser = LoggedIn()
        b.Get("TimeExpense/TC2.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(F("txtEmpProj", "E1", "txtEmpProj2", "P1", "txtTEDescription", "No activity", "txtTEHours", "1"), "lnkSave")
        Assert.Contains("Please enter required fields.", Alerts(b))

        b.Get("TimeExpense/EL1.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(F("txtEmpProj", "E1", "txtEmpProj2", "P1"), "lnkSave")
        Assert.Contains("Please enter required fields.", Alerts(b))

        EnterTime(b, "TC1_AJAX.aspx", "E1", "1", "Left unchecked")
        b.Post(Nothing, "lnkSubmit")
        Assert.Contains("None of the time records have been selected.", Alerts(b))
        Assert.Empty(Entries("No activity"))
    End Sub
    ''' <summary>The entries this test and the next insert are dated a month back, out of the reviewer's default range (from today).</summary>
    <Fact>
    Public Sub Entry_details_opened_from_the_manual_invoice_exclude_or_mark_entries_billed()
        _site.Insert("Project", "ProjectID", "PD", "ClientID", "C1", "ProjectName", "Detail Project", "ProjectStatus", "Active", "ProjectConType", "T&E")
        For Each d As String In {"Kept", "Left out", "Billed by hand"}
            _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "E1", "ProjectID", "PD", "ActivityID", "DES", "TEDate", Today.AddDays(-30), "TEHours", 1, "TEBillRate", 100, "WUD", 1, "TEBillStatus", "L", "TEBill", -1, "TEPosted", -1, "TEDescription", d)
            _site.Insert("ExpenseLog", "ELID", Guid.NewGuid().ToString(), "EmployeeID", "E1", "ProjectID", "PD", "ExpID", "X1", "ELDate", Today.AddDays(-30), "ELUnits", 1, "ELBilled", "L", "ELPosted", -1, "ELDescription", d)
        Next
        Dim b As Browser = LoggedIn()
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(F("txtProjectID", "PD"), "txtProjectID")
        b.Post(Nothing, "lnkTD")
        Assert.EndsWith("/Billing/TEDetails.aspx", New Uri(b.Url).AbsolutePath)
        b.Post(F(CheckBox(b, "gridTD", "Left out", "chkExclude"), "on", CheckBox(b, "gridTD", "Billed by hand", "chkMarkBilled"), "on"), "lnkSave")
        Assert.Equal({"Billed by hand|P|-1", "Kept|L|-1", "Left out|N|-1"}, _site.Rows("SELECT TEDescription, TEBillStatus, TEBill FROM TimeEntry WHERE ProjectID='PD' ORDER BY TEDescription"))

        b.Post(Nothing, "LinkReturn")
        Assert.EndsWith("/Billing/ManualInvoice.aspx", New Uri(b.Url).AbsolutePath)
        b.Post(F("txtProjectID", "PD"), "txtProjectID")
        b.Post(Nothing, "lnkExpDetails")
        b.Post(F(CheckBox(b, "gridED", "Left out", "chkExclude"), "on", CheckBox(b, "gridED", "Billed by hand", "chkMarkBilled"), "on"), "lnkSave")
        Assert.Equal({"Billed by hand|P", "Kept|L", "Left out|N"}, _site.Rows("SELECT ELDescription, ELBilled FROM ExpenseLog WHERE ProjectID='PD' ORDER BY ELDescription"))
    End Sub

    <Fact>
    Public Sub The_navigator_lists_submitted_time_and_its_tab_page_opens_the_timecard_on_it()
        _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "E3", "ProjectID", "P1", "ActivityID", "DES", "TEDate", Today.AddDays(-30), "TEHours", 1, "ApprovalStatus", 1, "ApprovedBy", "SUPERVISOR", "TEDescription", "Waiting")
        Dim b As Browser = LoggedIn()
        b.Get("TENavigator.aspx")
        Dim script As String = Regex.Match(b.Html, "<script[^>]*src=""([^""]*)""").Groups(1).Value
        Dim item As Match = Regex.Match(b.Html, "<option value=""(E3;[^""]*)"">Kim Week - 1 Time Entries.<")
        Assert.True(item.Success)
        b.Post(F("TEList", item.Groups(1).Value), "lnkShowTEs")
        Assert.Contains("<script language=Javascript>OpenTabbedPage('TimeExpense/TimeandExpense.aspx','SheetView','pnlTabSheetView')</script>", b.Html)
        Dim functions As String = _site.Browser().Get(script)
        Assert.Contains("function OpenTabbedPage(", functions)
        Assert.Contains("function OpenCustomizedPage(", functions)
        b.Get("TimeExpense/TimeandExpense.aspx?tabname=pnlTabSheetView")
        Assert.Contains("showTEPages('lnkSheetView','TC1_AJAX.aspx');", b.Html)
        b.Get("TimeExpense/TC1_AJAX.aspx")
        Assert.Equal("E3", b.FormFields()("txtEmpProj"))
        Assert.NotNull(GridRow(b, "gridTE", "Waiting"))
    End Sub
End Class
