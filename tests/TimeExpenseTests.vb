''' <summary>
''' The site with one new JET data file holding the rows the time and expense jobs need: employees,
''' a client, an hourly project, an activity and an expense code, written straight into the data file.
''' </summary>
Public Class TimeExpenseSite
    Inherits SiteWithDataFile

    Public Sub New()
        ' Runs after SiteWithDataFile has made the data file, so these rows go into it. Insert
        ' sets any numeric column left out to 0, and -1 marks a Yes. E1 has plain rates (bill 100,
        ' cost 40, overtime 150 and 60). E2 adds automatic overtime after an 8-hour day. E3 adds a
        ' comp-time limit of 8 hours. The tests below assert on exactly these numbers.
        Insert("Employee", "EmployeeID", "E1", "EmpFName", "Jordan", "EmpLName", "Lee", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1)
        Insert("Employee", "EmployeeID", "E2", "EmpFName", "Sam", "EmpLName", "Day", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1, "AutoOTCheck", -1, "StandardDayHours", "8")
        Insert("Employee", "EmployeeID", "E3", "EmpFName", "Kim", "EmpLName", "Week", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1, "CompTimeHours", 8, "CompTimeFreq", 1)
        Insert("Client", "ClientID", "C1", "ClientCompany", "Client One")
        ' An hourly project under C1 that most entries book to. DES has its own rates, but the
        ' entries below show the employee's 100 and 40 instead.
        Insert("Project", "ProjectID", "P1", "ClientID", "C1", "ProjectName", "Project One", "ProjectStatus", "Active", "ProjectConType", "Hourly")
        Insert("Activity", "ActivityID", "DES", "ActivityDescription", "Design", "ActivityBillable", -1, "AC_BillRate", 120, "AC_CostRate", 50)
        ' Mileage at 0.5 per unit, so 100 units charge 50 in the expense test.
        Insert("Expense", "ExpID", "X1", "ExpDescription", "Mileage", "ExpCost", 0.5, "ExpBillable", -1, "Reimbursable", -1)
    End Sub
End Class

''' <summary>Time entry (timecard, weekly, simple, mobile), expense log, submit, review, last entries, print pages.</summary>
Public Class TimeExpenseTests
    Implements IClassFixture(Of TimeExpenseSite)

    ''' <summary>
    ''' The shared fixture, so every test here writes to the same data file. Rows a test leaves
    ''' behind can show up on pages other tests read.
    ''' </summary>
    Private ReadOnly _site As TimeExpenseSite

    Public Sub New(ByVal site As TimeExpenseSite)
        _site = site
    End Sub

    ''' <summary>Saves one entry on a timecard page (TC1_AJAX or TC2): New, fill, Save.</summary>
    Private Shared Sub EnterTime(ByVal b As Browser, ByVal page As String, ByVal emp As String, ByVal hours As String, ByVal desc As String)
        ' lnkNew clears the form before the fields are posted. Both hour boxes get the same value.
        b.Get("TimeExpense/" & page)
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmpProj", emp, "txtEmpProj2", "P1", "txtActivity", "DES", "txtTEDescription", desc, "txtTEHours", hours, "txtaHours", hours), "lnkSave")
    End Sub

    ''' <summary>Makes the employee a web user (as supervisor); a browser logged in as the employee (password: its ID).</summary>
    Private Function LoggedInAs(ByVal employeeID As String) As Browser
        ' As supervisor, the employee's web-user box in the user grid is ticked and saved. A new
        ' session then logs in with the ID as the password. Each call saves the grid again.
        Dim b As Browser = _site.LoggedIn()
        b.Get("UserManagement.aspx")
        b.Post(Fields(b.CheckBoxName("igridWebUsers", "ichkWebUsers", employeeID), "on"), "ilnkbtnSave")
        Dim employee As Browser = _site.Browser()
        employee.Get("default.aspx")
        employee.Click("cmdOK", Fields("txtID", employeeID, "txtPW", employeeID))
        Return employee
    End Function

    Private Function Entries(ByVal desc As String) As List(Of String)
        ' Each row reads hours|overtime flag|comp flag|bill rate|cost rate|approval status|posted
        ' flag. Largest hours come first, so a split day lists its regular part before the
        ' overtime part. For example, "8|0|0|100|40|0|0" is 8 regular hours at 100 and 40.
        Return _site.Rows("SELECT TEHours, TEOT, TECompTime, TEBillRate, TECostRate, ApprovalStatus, TEPosted FROM TimeEntry WHERE TEDescription='" & desc & "' ORDER BY TEHours DESC")
    End Function

    <Fact>
    Public Sub Time_is_entered_opened_updated_and_deleted_on_the_timecard()
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E1", "3", "Timecard work")
        Assert.Contains("Data saved successfully.", b.Alerts())
        Assert.NotNull(b.GridRow("gridTE", "Timecard work"))
        ' 3 hours at E1's regular rates, with no overtime or comp flag, not yet submitted or
        ' posted.
        Assert.Equal({"3|0|0|100|40|0|0"}, Entries("Timecard work"))

        ' Selecting the grid row loads it into the form. The update then changes only the
        ' description and hours.
        b.SelectRow("gridTE", "Timecard work")
        Assert.Equal("3", b.FormFields()("txtaHours"))
        b.Post(Fields("txtTEDescription", "Timecard edited", "txtTEHours", "4", "txtaHours", "4"), "lnkUpdate")
        Assert.Contains("Data updated successfully.", b.Alerts())
        Assert.Equal({"4|0|0|100|40|0|0"}, Entries("Timecard edited"))

        b.SelectRow("gridTE", "Timecard edited")
        b.Post(Nothing, "lnkDelete")
        ' After the delete, nothing remains under the edited description.
        Assert.Contains("Data deleted successfully.", b.Alerts())
        Assert.Empty(Entries("Timecard edited"))
    End Sub

    <Fact>
    Public Sub Time_is_entered_on_the_weekly_view()
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC2.aspx", "E1", "2", "Weekly work")
        Assert.Contains("Data saved successfully.", b.Alerts())
        Assert.Equal({"2|0|0|100|40|0|0"}, Entries("Weekly work"))
    End Sub

    <Fact>
    Public Sub The_weekly_view_and_the_simple_sheet_show_this_week_then_the_next()
        ' A project of its own, so the grid row found by "PW" holds only these two entries.
        _site.Insert("Project", "ProjectID", "PW", "ClientID", "C1", "ProjectName", "Week Project", "ProjectStatus", "Active", "ProjectConType", "Hourly")
        For Each d As Integer In {0, 7}
            ' d is 0 and then 7, giving 2 hours today and 9 hours on the same weekday next week.
            _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "E1", "ProjectID", "PW", "ActivityID", "DES", "TEDate", Today.AddDays(d), "TEHours", 2 + d, "aHours", 2 + d, "TEBillRate", 100, "TECostRate", 40, "TETax1", 0, "TETax2", 0, "TETax3", 0, "WUD", 1, "TEDescription", "Week work")
        Next
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/TC2.aspx")
        b.Post(Fields("txtEmpProj", "E1"), "lnkRefresh")
        ' This week's row ends in 2. After lnkNext moves one week on, it ends in 9.
        Assert.Matches(">2</td>\s*</tr>", b.GridRow("gridTE", "PW"))
        b.Post(Nothing, "lnkNext")
        Assert.Matches(">9</td>\s*</tr>", b.GridRow("gridTE", "PW"))

        b.Get("TimeExpense/SimpleTE.aspx")
        b.Post(Fields("txtEmpProj", "E1"), "lnkRefresh")
        Dim todaysHours As Func(Of String) = Function()
                                                 Dim shown As Dictionary(Of String, String) = b.FormFields()
                                                 ' Finds the row whose project box holds PW and
                                                 ' strips the suffix to get the row's name prefix.
                                                 ' The hour box for today is H followed by the day
                                                 ' number, with Sunday as 0, so a Wednesday reads H3.
                                                 Dim row As String = shown.First(Function(kv) kv.Key.EndsWith("$txtProjectID") AndAlso kv.Value = "PW").Key.Replace("$txtProjectID", "")
                                                 Return shown(row & "$H" & CInt(Today.DayOfWeek))
                                             End Function
        Assert.Equal("2", todaysHours())
        b.Post(Nothing, "lnkNext")
        Assert.Equal("9", todaysHours())
        b.Get("TimeExpense/wbfrmPrintTC2.aspx?Source=SimpleTE")
        ' After moving on a week, the printout holds the next week's entry only, so the
        ' description appears once.
        Assert.Single(Regex.Matches(b.Html, ">Week work<"))
    End Sub

    <Fact>
    Public Sub Time_is_entered_for_a_weekday_on_the_simple_sheet()
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/SimpleTE.aspx")
        ' Posting the employee box as the event target loads E1's sheet. The first row with an
        ' empty project box is a blank row to fill.
        b.Post(Fields("txtEmpProj", "E1"), "txtEmpProj")
        Dim row As String = b.FormFields().First(Function(kv) kv.Key.EndsWith("$txtProjectID") AndAlso kv.Value = "").Key.Replace("$txtProjectID", "")
        b.Post(Fields(row & "$txtProjectID", "P1", row & "$txtActivityID", "DES", row & "$txtTEDescription", "Simple work", row & "$H3", "5"), "lnkSave")
        ' strftime('%w') also counts Sunday as 0, so the 5 hours typed into H3 must land on a
        ' Wednesday, that is "5|3".
        Assert.Equal({"5|3"}, _site.Rows("SELECT TEHours, strftime('%w', TEDate) FROM TimeEntry WHERE TEDescription='Simple work'"))
    End Sub

    <Fact>
    Public Sub The_mobile_page_saves_the_employees_time_for_today_with_the_overtime_rule()
        ' Set up with the same 8-hour overtime rule as E2, but kept separate so that only this
        ' test's entries count against the day.
        _site.Insert("Employee", "EmployeeID", "E4", "EmpFName", "Max", "EmpLName", "Field", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1, "AutoOTCheck", -1, "StandardDayHours", "8")
        Dim employee As Browser = LoggedInAs("E4")
        employee.Get("mTimeEntry.aspx")
        employee.Click("Button1")
        Assert.EndsWith("/mTE2.aspx", New Uri(employee.Url).AbsolutePath)
        ' The drop-downs take "ID | Name" values. The hours are left out at first so that the
        ' empty-hours alert is shown and nothing is saved.
        Dim entry As Dictionary(Of String, String) = Fields("ddProjID", "P1 | Project One", "ddActID", "DES | Design", "txtDesc", "Mobile day", "chkBillable", "on")
        employee.Click("cmdSave", entry)
        Assert.Equal("Hours field cannot be empty.", employee.Alerts())
        entry("txtHours") = "10"
        employee.Click("cmdSave", entry)
        ' 10 hours split into 8 regular hours at 100 and 40, plus 2 hours flagged as overtime at
        ' 150 and 60.
        Assert.Equal({"8|0|0|100|40|0|0", "2|-1|0|150|60|0|0"}, Entries("Mobile day"))
        ' DISTINCT folds both parts into one row, so both share the employee, project, activity
        ' and today's date.
        Assert.Equal({"E4|P1|DES|" & Today.ToString("yyyy-MM-dd")}, _site.Rows("SELECT DISTINCT EmployeeID, ProjectID, ActivityID, date(TEDate) FROM TimeEntry WHERE TEDescription='Mobile day'"))
        employee.Click("cmdCancel")
        Assert.EndsWith("/mTimeEntry.aspx", New Uri(employee.Url).AbsolutePath)
    End Sub

    <Fact>
    Public Sub The_mobile_page_refuses_to_save_for_a_user_with_no_employee_record()
        Dim b As Browser = _site.LoggedIn()
        ' The supervisor has no Employee row, so the mobile save is refused and no entry is
        ' written.
        b.Get("mTE2.aspx")
        b.Click("cmdSave", Fields("ddProjID", "P1 | Project One", "ddActID", "DES | Design", "txtDesc", "No employee", "txtHours", "3"))
        Assert.Equal("The signed-in user has no employee record.", b.Alerts())
        Assert.Empty(Entries("No employee"))
    End Sub

    ''' <summary>Security is on for this test (module 23: may run the timer, not two at once) and off again after it.</summary>
    <Fact>
    Public Sub The_timer_saves_the_time_from_start_to_stop_and_no_second_timer_opens_until_it_is_closed()
        ' E5 has only regular rates. Insert sets its overtime switch to 0, so the timer's hours
        ' stay regular.
        _site.Insert("Employee", "EmployeeID", "E5", "EmpFName", "Tim", "EmpLName", "Er", "EmpBillRate", 100, "EmpCostRate", 40, "OverheadFactor", 1)
        _site.Insert("SecurityTable", "ModuleID", 23, "EmployeeID", "E5", "Settings", "1|1|0|")
        Dim general As String = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID='SUPERVISOR'"
        ' The supervisor's general settings are read before security is switched on, so Finally
        ' can write back exactly what was there.
        Dim securityOff As Object = _site.Scalar(general)
        Dim b As Browser = _site.LoggedIn()
        ' Choosing SUPERVISOR and ticking the first flag of the first module is the same sequence
        ' the Site fixture uses to turn security on.
        b.Get("Security/FrmSecurity.aspx")
        b.Post(Fields("ddlEmployee", "SUPERVISOR"), "ddlEmployee")
        b.Click("cmdSave", Fields("rptModules$ctl00$chkFlags$0", "on"))
        Try
            Dim employee As Browser = LoggedInAs("E5")
            employee.Get("TimeExpense/WbfrmTimer.aspx")
            employee.Click("cmdStart", Fields("cmbProject", "P1", "cmbActivity", "DES"))
            ' The posted start time is two hours before now in ticks, so the stop saves TEHours 2.
            employee.Click("cmdStop", Fields("hdnStartTime", CStr(DateTime.Now.AddHours(-2).Ticks)))
            Assert.Equal({"2|P1|DES|0"}, _site.Rows("SELECT TEHours, ProjectID, ActivityID, TEOT FROM TimeEntry WHERE EmployeeID='E5'"))
            employee.Get("TENavigator.aspx")
            ' While the timer window has not been closed, the navigator's timer button only raises
            ' the alert. After cmdClose it opens the timer window again.
            employee.ClickImage("imgTimer")
            Assert.Equal("You are not allowed to run multiple Timers.", employee.Alerts())
            employee.Get("TimeExpense/WbfrmTimer.aspx")
            employee.Click("cmdClose")
            Assert.Contains("window.close();", employee.Html)
            employee.Get("TENavigator.aspx")
            employee.ClickImage("imgTimer")
            Assert.Contains("window.open('TimeExpense/WbfrmTimer.aspx'", employee.Html)
        Finally
            ' Runs even when an assertion fails, so the other tests in the shared data file keep
            ' the security setting they started with.
            _site.Execute("UPDATE SecurityTable SET Settings=? WHERE ModuleID=0 AND EmployeeID='SUPERVISOR'", securityOff)
        End Try
    End Sub

    <Fact>
    Public Sub An_expense_is_logged_opened_and_deleted()
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/EL1.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "P1", "txtExpense", "X1", "txtELDescription", "Trip", "txtUnits", "100"), "lnkSave")
        ' 100 units at X1's cost of 0.5 gives a charge of 50.
        Assert.Equal({"100|0.5|50"}, _site.Rows("SELECT ELUnits, ELCost, ELChgAmt FROM ExpenseLog WHERE ELDescription='Trip'"))

        ' Posting the employee box reloads E1's list so that the row can be selected.
        b.Post(Fields("txtEmpProj", "E1"), "txtEmpProj")
        b.SelectRow("gridEL", "Trip")
        Dim shown As Dictionary(Of String, String) = b.FormFields()
        Assert.Equal("X1", shown("txtExpense"))
        Assert.Equal("P1", shown("txtEmpProj2"))
        Assert.Equal("Project One", shown("txtProjectName"))
        Assert.Equal("50", shown("txtchgAmt"))

        b.Post(Nothing, "lnkDelete")
        Assert.Empty(_site.Rows("SELECT ELID FROM ExpenseLog WHERE ELDescription='Trip'"))
    End Sub

    <Fact>
    Public Sub An_expense_with_no_billable_flag_opens_unticked_after_a_billable_one()
        ' Two rows for E2, one flagged billable and one with a null flag. The flagged one is
        ' opened first so that its ticked box could carry over to the next.
        _site.Insert("ExpenseLog", "ELID", Guid.NewGuid().ToString(), "EmployeeID", "E2", "ProjectID", "P1", "ExpID", "X1", "ELDate", Today, "ELUnits", 1, "ELCost", 1, "ELChgAmt", 1, "ELBillable", -1, "ELDescription", "Flagged")
        _site.Insert("ExpenseLog", "ELID", Guid.NewGuid().ToString(), "EmployeeID", "E2", "ProjectID", "P1", "ExpID", "X1", "ELDate", Today, "ELUnits", 1, "ELCost", 1, "ELChgAmt", 1, "ELBillable", DBNull.Value, "ELDescription", "Unflagged")
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/EL1.aspx")
        b.Post(Fields("txtEmpProj", "E2"), "lnkRefresh")
        b.SelectRow("gridEL", "Flagged")
        ' An unticked box sends no field, so the key missing from the form means unticked. The
        ' description check confirms the second row really loaded.
        Assert.True(b.FormFields().ContainsKey("chkBillable"))
        b.SelectRow("gridEL", "Unflagged")
        Assert.Equal("Unflagged", b.FormFields()("txtELDescription"))
        Assert.False(b.FormFields().ContainsKey("chkBillable"))
        ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
        _site.Execute("DELETE FROM ExpenseLog WHERE ELDescription IN ('Flagged', 'Unflagged')")
    End Sub

    <Fact>
    Public Sub The_printed_expense_lists_sort_by_the_column_clicked()
        For Each units As Integer In {2, 1}
            ' Chr(67 - units) turns 2 units into "Print A" and 1 unit into "Print B", with the
            ' charge equal to the units. Sorting on either column must therefore put B first.
            _site.Insert("ExpenseLog", "ELID", Guid.NewGuid().ToString(), "EmployeeID", "E2", "ProjectID", "P1", "ExpID", "X1", "ELDate", Today, "ELUnits", units, "ELCost", 1, "ELChgAmt", units, "ELDescription", "Print " & Chr(67 - units))
        Next
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/EL1.aspx")
        b.Post(Fields("txtEmpProj", "E2"), "lnkRefresh")
        For Each page As String In {"wbfrmPrintEL.aspx", "wbfrmPrintEL2.aspx"}
            b.Get("TimeExpense/" & page)
            Assert.True(b.Html.IndexOf(">Print A<") < b.Html.IndexOf(">Print B<"))
            ' The first printout sorts on Units and the second on Amount. SelectTarget finds the
            ' post target for that column's header.
            b.Post(Nothing, b.SelectTarget("gridELPrint", "", If(page = "wbfrmPrintEL.aspx", "Units", "Amount")))
            Assert.True(b.Html.IndexOf(">Print B<") < b.Html.IndexOf(">Print A<"))
        Next
    End Sub

    <Fact>
    Public Sub Entries_are_submitted_then_approved_by_the_reviewer()
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E1", "2", "To approve")
        ' The submit posts the ticked row's box. The Submit page then sends it to SUPERVISOR and
        ' returns to the timecard with ApprovalStatus 1.
        b.Post(Fields(b.CheckBoxName("gridTE", "chkSelected", "To approve"), "on"), "lnkSubmit")
        Assert.EndsWith("/SubmitForm.aspx", New Uri(b.Url).AbsolutePath)
        b.Post(Fields("Action", "rbSubmitTo", "cmbEmp", "SUPERVISOR"), "lnkOK")
        Assert.EndsWith("/TC1_AJAX.aspx", New Uri(b.Url).AbsolutePath)
        Assert.Equal({"2|0|0|100|40|1|0"}, Entries("To approve"))

        b.Get("TimeExpense/Reviewer.aspx")
        b.Post(Fields(b.CheckBoxName("grdReviewer", "chkSelected", "To approve"), "on"), "lnkApprove")
        ' Approval sets ApprovalStatus to 2 and the posted flag to -1.
        Assert.Equal({"2|0|0|100|40|2|-1"}, Entries("To approve"))
    End Sub

    <Fact>
    Public Sub The_last_entries_and_the_printed_timecard_show_the_employees_time()
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E1", "6", "Printed work")
        b.Get("TimeExpense/LastFifty.aspx")
        ' The last entries list shows the activity ID and the project name.
        Assert.Contains(">DES<", b.Html)
        Assert.Contains(">Project One<", b.Html)
        ' With no Source given, the printed timecard must still list the entry and show no error
        ' text.
        b.Get("TimeExpense/wbfrmPrintTC2.aspx")
        Assert.DoesNotContain("An error occured", b.Html)
        Assert.Contains(">Printed work<", b.Html)
        b.Get("TimeExpense/wbfrmPrintEL.aspx")
        Assert.Contains("Expense Records", b.Html)
    End Sub

    <Fact>
    Public Sub The_last_entries_opened_from_the_expense_log_list_expenses()
        _site.Insert("ExpenseLog", "ELID", Guid.NewGuid().ToString(), "EmployeeID", "E3", "ProjectID", "P1", "ExpID", "X1", "ELDate", Today, "ELUnits", 1, "ELDescription", "Lately spent")
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/EL1.aspx")
        ' Loading E3 on the expense log first makes the last entries page list expenses instead of
        ' time.
        b.Post(Fields("txtEmpProj", "E3"), "lnkRefresh")
        b.Get("TimeExpense/LastFifty.aspx")
        Assert.Contains("Latest Expense List:", b.Html)
        Assert.Contains(">X1<", b.Html)
    End Sub

    <Fact>
    Public Sub Hours_past_the_employees_day_are_split_off_as_overtime_at_overtime_rates()
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E2", "10", "Long day")
        ' E2's 8-hour day splits 10 hours into 8 at 100 and 40 and 2 flagged as overtime at 150
        ' and 60.
        Assert.Equal({"8|0|0|100|40|0|0", "2|-1|0|150|60|0|0"}, Entries("Long day"))
    End Sub

    <Fact>
    Public Sub Hours_on_a_day_already_past_the_employees_day_are_all_overtime_and_not_comp_time()
        ' OD1 has an 8-hour day and a comp-time limit of 9. The first 10 hours fill the day, so
        ' the later 2 hours must all be overtime at overtime rates, with the comp flag 0.
        _site.Insert("Employee", "EmployeeID", "OD1", "EmpFName", "Olga", "EmpLName", "Over", "EmpBillRate", 100, "EmpCostRate", 40, "EmpOTBillRate", 150, "EmpOTCostRate", 60, "OverheadFactor", 1, "AutoOTCheck", -1, "StandardDayHours", "8", "CompTimeHours", 9, "CompTimeFreq", 0)
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "OD1", "10", "Day before the evening")
        EnterTime(b, "TC1_AJAX.aspx", "OD1", "2", "Evening after the day")
        Assert.Equal({"2|-1|0|150|60|0|0"}, Entries("Evening after the day"))
        ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
        _site.Execute("DELETE FROM TimeEntry WHERE EmployeeID='OD1'")
    End Sub

    <Fact>
    Public Sub A_fee_schedule_row_naming_the_employee_marks_up_the_employees_own_rates()
        _site.Insert("Project", "ProjectID", "PF", "ClientID", "C1", "ProjectName", "Fee Project", "ProjectStatus", "Active", "ProjectConType", "Hourly", "FSID", "FS1")
        ' This detail row matches DES and E1 and has no bill rate of its own, so the markup
        ' applies to E1's bill rate: 100 × 1.5 = 150. The cost stays at E1's 40.
        _site.Insert("FeeScheduleDetail", "FSCounter", Guid.NewGuid().ToString(), "FSID", "FS1", "ActivityID", "DES", "EmployeeID", "E1", "FSBillRate", DBNull.Value, "FSBRMarkup", 1.5, "FSCostRate", 0)
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/TC1_AJAX.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "PF", "txtActivity", "DES", "txtTEDescription", "Fee work", "txtTEHours", "2", "txtaHours", "2"), "lnkSave")
        Assert.Equal({"2|0|0|150|40|0|0"}, Entries("Fee work"))
        ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
        _site.Execute("DELETE FROM TimeEntry WHERE TEDescription='Fee work'")
    End Sub

    <Fact>
    Public Sub Billable_time_on_a_fixed_project_with_no_contract_amount_stays_billable()
        _site.Insert("Project", "ProjectID", "PX", "ClientID", "C1", "ProjectName", "Open Fixed", "ProjectStatus", "Active", "ProjectConType", "Fixed", "ProjectConAmt", 0)
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/TC1_AJAX.aspx")
        b.Post(Nothing, "lnkNew")
        ' With the contract amount 0, the ticked billable box must be saved as -1.
        b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "PX", "txtActivity", "DES", "txtTEDescription", "Open work", "txtTEHours", "2", "txtaHours", "2", "chkBillable", "on"), "lnkSave")
        Assert.Equal({"2|-1"}, _site.Rows("SELECT TEHours, TEBill FROM TimeEntry WHERE TEDescription='Open work'"))
        ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
        _site.Execute("DELETE FROM TimeEntry WHERE TEDescription='Open work'")
    End Sub

    <Fact>
    Public Sub Hours_past_the_comp_time_limit_are_split_off_as_comp_time()
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E3", "10", "Comp day")
        ' E3's comp limit of 8 splits 10 hours into 8 regular and 2 flagged as comp time. Both
        ' parts keep the regular rates of 100 and 40.
        Assert.Equal({"8|0|0|100|40|0|0", "2|0|-1|100|40|0|0"}, Entries("Comp day"))
    End Sub

    <Fact>
    Public Sub Bad_entries_get_the_pages_messages()
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/TC2.aspx")
        b.Post(Nothing, "lnkNew")
        ' The activity is left out on the weekly view, and the expense and units on the expense
        ' log. Both pages raise the same alert.
        b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "P1", "txtTEDescription", "No activity", "txtTEHours", "1"), "lnkSave")
        Assert.Contains("Please enter required fields.", b.Alerts())

        b.Get("TimeExpense/EL1.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "P1"), "lnkSave")
        Assert.Contains("Please enter required fields.", b.Alerts())

        EnterTime(b, "TC1_AJAX.aspx", "E1", "1", "Left unchecked")
        ' The submit is posted with no row's box ticked.
        b.Post(Nothing, "lnkSubmit")
        Assert.Contains("None of the time records have been selected.", b.Alerts())
        ' The weekly save without an activity left no row behind.
        Assert.Empty(Entries("No activity"))
    End Sub
    ''' <summary>The entries this test and the next insert are dated a month back, out of the reviewer's default range (from today).</summary>
    <Fact>
    Public Sub Entry_details_opened_from_the_manual_invoice_exclude_or_mark_entries_billed()
        _site.Insert("Project", "ProjectID", "PD", "ClientID", "C1", "ProjectName", "Detail Project", "ProjectStatus", "Active", "ProjectConType", "T&E")
        For Each d As String In {"Kept", "Left out", "Billed by hand"}
            ' For each description, one time entry and one expense are both marked L and posted,
            ' so the two detail pages each list all three.
            _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "E1", "ProjectID", "PD", "ActivityID", "DES", "TEDate", Today.AddDays(-30), "TEHours", 1, "TEBillRate", 100, "WUD", 1, "TEBillStatus", "L", "TEBill", -1, "TEPosted", -1, "TEDescription", d)
            _site.Insert("ExpenseLog", "ELID", Guid.NewGuid().ToString(), "EmployeeID", "E1", "ProjectID", "PD", "ExpID", "X1", "ELDate", Today.AddDays(-30), "ELUnits", 1, "ELBilled", "L", "ELPosted", -1, "ELDescription", d)
        Next
        Dim b As Browser = _site.LoggedIn()
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        ' Posting the project box as the event target loads PD before the time details are opened.
        b.Post(Fields("txtProjectID", "PD"), "txtProjectID")
        b.Post(Nothing, "lnkTD")
        Assert.EndsWith("/Billing/TEDetails.aspx", New Uri(b.Url).AbsolutePath)
        b.Post(Fields(b.CheckBoxName("gridTD", "chkExclude", "Left out"), "on", b.CheckBoxName("gridTD", "chkMarkBilled", "Billed by hand"), "on"), "lnkSave")
        ' Exclude turns L into N, and mark billed turns it into P. The untouched row stays L, and
        ' TEBill stays -1 on all three.
        Assert.Equal({"Billed by hand|P|-1", "Kept|L|-1", "Left out|N|-1"}, _site.Rows("SELECT TEDescription, TEBillStatus, TEBill FROM TimeEntry WHERE ProjectID='PD' ORDER BY TEDescription"))

        b.Post(Nothing, "LinkReturn")
        Assert.EndsWith("/Billing/ManualInvoice.aspx", New Uri(b.Url).AbsolutePath)
        ' The invoice page comes back without the project, so PD is chosen again before the
        ' expense details are opened.
        b.Post(Fields("txtProjectID", "PD"), "txtProjectID")
        b.Post(Nothing, "lnkExpDetails")
        b.Post(Fields(b.CheckBoxName("gridED", "chkExclude", "Left out"), "on", b.CheckBoxName("gridED", "chkMarkBilled", "Billed by hand"), "on"), "lnkSave")
        ' The expense details apply the same mapping of ticks to ELBilled.
        Assert.Equal({"Billed by hand|P", "Kept|L", "Left out|N"}, _site.Rows("SELECT ELDescription, ELBilled FROM ExpenseLog WHERE ProjectID='PD' ORDER BY ELDescription"))
    End Sub

    <Fact>
    Public Sub The_navigator_lists_submitted_time_and_its_tab_page_opens_the_timecard_on_it()
        ' A submitted entry (ApprovalStatus 1) awaiting SUPERVISOR. The navigator's list item
        ' counts it as "1 Time Entries.".
        _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "E3", "ProjectID", "P1", "ActivityID", "DES", "TEDate", Today.AddDays(-30), "TEHours", 1, "ApprovalStatus", 1, "ApprovedBy", "SUPERVISOR", "TEDescription", "Waiting")
        Dim b As Browser = _site.LoggedIn()
        b.Get("TENavigator.aspx")
        ' The src of the first script tag. It is fetched below to show that the functions the
        ' posted-back script calls are defined there.
        Dim script As String = Regex.Match(b.Html, "<script[^>]*src=""([^""]*)""").Groups(1).Value
        Dim item As Match = Regex.Match(b.Html, "<option value=""(E3;[^""]*)"">Kim Week - 1 Time Entries.<")
        Assert.True(item.Success)
        ' Posting the chosen item writes a call that opens the sheet-view tab. That tab page then
        ' loads TC1_AJAX.aspx, which opens on E3 with the waiting row.
        b.Post(Fields("TEList", item.Groups(1).Value), "lnkShowTEs")
        Assert.Contains("<script language=Javascript>OpenTabbedPage('TimeExpense/TimeandExpense.aspx','SheetView','pnlTabSheetView')</script>", b.Html)
        Dim functions As String = _site.Browser().Get(script)
        Assert.Contains("function OpenTabbedPage(", functions)
        Assert.Contains("function OpenCustomizedPage(", functions)
        b.Get("TimeExpense/TimeandExpense.aspx?tabname=pnlTabSheetView")
        Assert.Contains("showTEPages('lnkSheetView','TC1_AJAX.aspx');", b.Html)
        b.Get("TimeExpense/TC1_AJAX.aspx")
        Assert.Equal("E3", b.FormFields()("txtEmpProj"))
        Assert.NotNull(b.GridRow("gridTE", "Waiting"))
    End Sub
    <Fact>
    Public Sub The_list_picker_lists_what_the_caller_asks_for_and_hands_the_ID_to_its_box()
        Dim b As Browser = _site.LoggedIn()
        ' Estimate's activity list button (txtBx=3): activities, each linked to fill txtact.
        b.Get("TimeExpense/frmList.aspx?txtBx=3&ReqObj=&CRul=True&reqtextbxName=txtact&flts=True&SkipEmployeeControl=")
        ' The picker's link passes the ID in HTML-encoded quotes. Only activities are listed, so
        ' the expense description is absent.
        Assert.Contains("<a href=""javascript:PickListItem(&#39;DES&#39;)"">DES</a></td><td>Design</td>", b.Html)
        Assert.DoesNotContain("Mileage", b.Html)
        Dim functions As String = _site.Browser().Get("Script/TimeExpense.js")
        Assert.Contains("function PickListItem(id)", functions)
    End Sub

    <Fact>
    Public Sub Leave_on_overtime_keeps_regular_rates_after_an_ordinary_entry_when_overtime_rates_are_ignored()
        ' The parameter row is set to "1" before the entries are made. Finally removes it and
        ' today's two entries even if an assertion fails.
        _site.Insert("BQSTable", "ParamName", "FRMTIMECARD_IGNORE_OT", "ParamValue", "1")
        Try
            Dim b As Browser = _site.LoggedIn()
            EnterTime(b, "TC2.aspx", "E1", "1", "Plain before leave")
            b.Post(Nothing, "lnkNew")
            ' A leave activity posted with the overtime box ticked, after an ordinary entry the
            ' same day. It must save with the overtime flag -1 but at the regular rates of 100 and
            ' 40.
            b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "P1", "txtActivity", "GEN:VAC", "txtTEDescription", "Leave on overtime", "txtTEHours", "2", "txtaHours", "2", "chkOT", "on"), "lnkSave")
            Assert.Equal({"2|-1|0|100|40|0|0"}, Entries("Leave on overtime"))
        Finally
            _site.Execute("DELETE FROM BQSTable WHERE ParamName='FRMTIMECARD_IGNORE_OT'")
            ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
            _site.Execute("DELETE FROM TimeEntry WHERE TEDescription IN ('Plain before leave', 'Leave on overtime')")
        End Try
    End Sub

    <Fact>
    Public Sub An_employee_outside_the_budgets_group_may_not_record_time_on_a_project_kept_to_its_budget()
        ' PB records time only for employees of its budget's group. B1 gives G1 the DES activity,
        ' and only E2 is in G1, so E1 is refused.
        _site.Insert("Project", "ProjectID", "PB", "ClientID", "C1", "ProjectName", "Budget Project", "ProjectStatus", "Active", "ProjectConType", "Hourly", "BudgetID", "B1", "Use_EmpfromBudgetOnly", -1)
        _site.Insert("Budget", "BudgetID", "B1", "BudgetGroupDesc", "Budget One")
        _site.Insert("BudgetActivity", "BAID", Guid.NewGuid().ToString(), "BudgetID", "B1", "EGID", "G1", "ActivityID", "DES")
        _site.Insert("EmployeeGroupDetail", "EGDetailID", Guid.NewGuid().ToString(), "EmployeeID", "E2", "EGID", "G1")
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/TC2.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "PB", "txtActivity", "DES", "txtTEDescription", "Outside budget", "txtTEHours", "1", "txtaHours", "1"), "lnkSave")
        Assert.Contains("You are not allowed to record time against this", b.Alerts())
        Assert.Empty(Entries("Outside budget"))
        ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
        _site.Execute("DELETE FROM TimeEntry WHERE TEDescription='Outside budget'")
    End Sub

    <Fact>
    Public Sub An_update_naming_an_unknown_activity_leaves_the_entry_as_it_was()
        Dim b As Browser = _site.LoggedIn()
        EnterTime(b, "TC1_AJAX.aspx", "E1", "3", "Unknown activity")
        b.SelectRow("gridTE", "Unknown activity")
        ' An activity ID with no Activity row. The row must stay in the grid, and the stored
        ' values must remain DES and 3 hours.
        b.Post(Fields("txtActivity", "NOSUCH", "txtTEHours", "5", "txtaHours", "5"), "lnkUpdate")
        Assert.NotNull(b.GridRow("gridTE", "Unknown activity"))
        Assert.Equal({"DES|3"}, _site.Rows("SELECT ActivityID, TEHours FROM TimeEntry WHERE TEDescription='Unknown activity'"))
        ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
        _site.Execute("DELETE FROM TimeEntry WHERE TEDescription='Unknown activity'")
    End Sub

    <Fact>
    Public Sub Save_stays_open_after_a_required_field_is_missed_on_the_timecard()
        Dim b As Browser = _site.LoggedIn()
        b.Get("TimeExpense/TC1_AJAX.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmpProj", "E1", "txtEmpProj2", "P1", "txtTEDescription", "Retried save", "txtTEHours", "1", "txtaHours", "1"), "lnkSave")
        Assert.Contains("Please enter required fields.", b.Alerts())
        ' The second post sends only the missing activity. The other fields are still on the page,
        ' and the 1 hour saves at E1's rates.
        b.Post(Fields("txtActivity", "DES"), "lnkSave")
        Assert.Equal({"1|0|0|100|40|0|0"}, Entries("Retried save"))
        ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
        _site.Execute("DELETE FROM TimeEntry WHERE TEDescription='Retried save'")
    End Sub

    <Fact>
    Public Sub The_printed_timecard_with_times_shows_noon_as_PM_and_keeps_the_times_after_a_sort()
        _site.Insert("Employee", "EmployeeID", "PN1", "EmpFName", "Nora", "EmpLName", "Noon", "EmpBillRate", 100, "EmpCostRate", 40, "OverheadFactor", 1)
        ' The stored start and stop values must print as 12:30 PM and 01:30 PM when the timecard
        ' prints with times.
        _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "PN1", "ProjectID", "P1", "ActivityID", "DES", "TEDate", Today, "TEHours", 1, "aHours", 1, "StartTime", 750, "StopTime", 810, "WUD", 1, "TEDescription", "Noon work")
        Try
            Dim b As Browser = _site.LoggedIn()
            b.Get("TimeExpense/TC1_AJAX.aspx")
            b.Post(Fields("txtEmpProj", "PN1"), "lnkRefresh")
            b.Get("TimeExpense/wbfrmPrintTC2.aspx?Show=Time")
            Assert.DoesNotContain("An error occured", b.Html)
            Assert.Contains(">12:30 PM<", b.Html)
            ' Sorting the printout by Date posts back, and both times must still show afterwards.
            b.Post(Nothing, b.SelectTarget("gridTEPrint", "", "Date"))
            Assert.Contains(">12:30 PM<", b.Html)
            Assert.Contains(">01:30 PM<", b.Html)
        Finally
            ' Today's entries share the reviewer's first page (Entries_are_submitted_then_approved_by_the_reviewer).
            _site.Execute("DELETE FROM TimeEntry WHERE TEDescription='Noon work'")
        End Try
    End Sub

    ''' <summary>Security is on for this test (a new web user's default rights leave out the search) and off again after it.</summary>
    <Fact>
    Public Sub The_navigator_search_link_opens_no_find_screen_for_a_user_without_the_search_right()
        _site.Insert("Employee", "EmployeeID", "NS1", "EmpFName", "Nat", "EmpLName", "Search", "EmpBillRate", 100, "EmpCostRate", 40, "OverheadFactor", 1)
        Dim general As String = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID='SUPERVISOR'"
        Dim securityOff As Object = _site.Scalar(general)
        Dim b As Browser = _site.LoggedIn()
        b.Get("TENavigator.aspx")
        ' With security off, the supervisor's search link points at the find screen.
        Assert.Matches("<a[^>]*id=""lnkSearchRec""[^>]*Wbfrm_Find\.aspx", b.Html)
        b.Get("Security/FrmSecurity.aspx")
        b.Post(Fields("ddlEmployee", "SUPERVISOR"), "ddlEmployee")
        b.Click("cmdSave", Fields("rptModules$ctl00$chkFlags$0", "on"))
        Try
            ' NS1 gets a new web user's default rights. Its navigator still shows the link, but
            ' the link does not lead to the find screen.
            Dim employee As Browser = LoggedInAs("NS1")
            employee.Get("TENavigator.aspx")
            Assert.Matches("<a[^>]*id=""lnkSearchRec""", employee.Html)
            Assert.DoesNotMatch("<a[^>]*id=""lnkSearchRec""[^>]*Wbfrm_Find\.aspx", employee.Html)
        Finally
            _site.Execute("UPDATE SecurityTable SET Settings=? WHERE ModuleID=0 AND EmployeeID='SUPERVISOR'", securityOff)
        End Try
    End Sub
End Class
