''' <summary>
''' Projects, budgets and estimates, used through the running site as a person uses them: first run,
''' a new data file, the supervisor's login, then the pages.
''' </summary>
Public Class ProjectTests
    Implements IClassFixture(Of SiteWithDataFile)

    ''' <summary>
    ''' One site instance that every test in this class shares, because xUnit passes the same
    ''' fixture to each test's constructor. Records one test adds stay visible to the others, which
    ''' is why most tests work with their own project, budget and employee IDs.
    ''' </summary>
    Private ReadOnly _site As SiteWithDataFile

    Public Sub New(ByVal site As SiteWithDataFile)
        ' Only the reference is kept. Each test still opens its own browser session through the
        ' fixture.
        _site = site
    End Sub

    ''' <summary>Adds client C1 through the project page's new-client shortcut (once; a repeat is refused).</summary>
    Private Shared Sub NewClient(ByVal b As Browser)
        ' The new-client form is reached directly by its address rather than through the project
        ' page.
        b.Get("Project/ProjectAddNewClient.aspx")
        ' Fields takes alternating name and value arguments, so this posts client ID C1, company
        ' "Client One" and manager "supervisor" with the cmdOk image button. The projects created
        ' later name C1 in txtClientAjax and need this client to exist.
        b.ClickImage("cmdOk", Fields("txtCliID", "C1", "txtCliCom", "Client One", "txtMangr", "supervisor"))
    End Sub

    Private Shared Sub NewBudget(ByVal b As Browser, ByVal id As String)
        ' The page is opened fresh each time, so a call does not depend on what the browser showed
        ' before.
        b.Get("Budget/NewBudget.aspx")
        ' The description is derived from the ID. For example, "BJOB" is saved as "BJOB plan".
        b.ClickImage("cmdNewOk", Fields("txtNewID", id, "txtNewDesc", id & " plan"))
    End Sub

    ''' <summary>
    ''' Expects the budget or estimate page to be open with a budget already chosen. The helper adds
    ''' one line for employee "supervisor" on activity DESIGN.
    ''' </summary>
    Private Shared Sub AddActivityLine(ByVal b As Browser, ByVal hours As String, ByVal rate As String)
        ' Each field is posted alone, with itself as the postback source, so the page reacts to it
        ' before the next step. The employee goes first and the activity second, in the order a
        ' person fills them in.
        b.Post(Fields("txtEmp", "supervisor"), "txtEmp")
        b.Post(Fields("txtact", "DESIGN"), "txtact")
        ' Hours and rate travel with the save click itself. A line of 10 hours at 100 is worth
        ' 1,000.
        b.ClickImage("cmdSave", Fields("txtHrs", hours, "txtRate", rate))
    End Sub

    <Fact>
    Public Sub A_budget_gets_lines_that_are_edited_totalled_and_deleted()
        ' LoggedIn gives a browser session already signed in as the supervisor.
        Dim b As Browser = _site.LoggedIn()
        NewBudget(b, "BJOB")
        b.Get("Budget/Budget.aspx")
        ' Choosing the budget in the dropdown is a postback, and it loads that budget's lines and
        ' totals into the form.
        b.Post(Fields("ddBudgetId", "BJOB"), "ddBudgetId")
        ' Misc amount 200 is stored before any labour line, so it forms part of every total
        ' checked below.
        b.ClickImage("cmdUpdate", Fields("txtMiscAmt", "200"))
        AddActivityLine(b, "10", "100")
        ' Labour total is hours times rate: 10 × 100 = 1,000.
        Assert.Equal("$1,000.00", b.FormFields()("txtLabTotal"))
        ' Grand total is labour plus misc: 1,000 + 200 = 1,200.
        Assert.Equal("$1,200.00", b.FormFields()("txtTotal"))
        ' Besides the parsed form field, the raw markup must carry the formatted amount as an
        ' input value.
        Assert.Contains("value=""$1,000.00""", b.Html)

        ' Selecting the grid row must load the line back into the edit fields. The following
        ' assertion checks this through the hours.
        b.SelectRow("gridService", "DESIGN")
        Assert.Equal("10", b.FormFields()("txtHrs"))
        b.ClickImage("cmdUpdate", Fields("txtHrs", "12"))
        ' After the edit the total is 12 × 100 + 200 = 1,400.
        Assert.Equal("$1,400.00", b.FormFields()("txtTotal"))

        b.SelectRow("gridService", "DESIGN")
        b.ClickImage("cmdDelete")
        ' With its only line deleted, the budget's labour total falls back to zero.
        Assert.Equal("$0.00", b.FormFields()("txtLabTotal"))

        b.ClickImage("cmdDeleteBudget")
        ' After the budget is deleted, its ID may not appear anywhere on the returned page,
        ' dropdown included.
        Assert.DoesNotContain("BJOB", b.Html)
    End Sub

    <Fact>
    Public Sub A_budget_id_is_taken_only_once()
        Dim b As Browser = _site.LoggedIn()
        NewBudget(b, "BDUP")
        ' The second call posts the same ID again, and the page must refuse it with an alert that
        ' mentions a duplicate.
        NewBudget(b, "BDUP")
        Assert.Contains("duplicate", b.Alerts())
    End Sub

    <Fact>
    Public Sub A_budget_whose_id_has_an_apostrophe_opens_the_estimate_conversion_for_it()
        Dim b As Browser = _site.LoggedIn()
        ' An apostrophe in the ID tests that the value survives both the page's script and the
        ' URL.
        NewBudget(b, "O'Hara")
        b.Get("Budget/Budget.aspx")
        b.Post(Fields("ddBudgetId", "O'Hara"), "ddBudgetId")
        b.ClickImage("cmdEstimate")
        ' Pulls the URL out of the window.open call in the page script. The pattern accepts
        ' backslash-escaped characters inside the quoted string, and Regex.Unescape then turns an
        ' escaped \' back into an apostrophe before the query is read.
        Dim url As String = Regex.Unescape(Regex.Match(b.Html, "window\.open\('((?:[^'\\]|\\.)*)','CreateNewEstimateFromBudget'").Groups(1).Value)
        ' Budgetid is URL-decoded and must give back the exact ID, apostrophe included.
        Assert.Equal("O'Hara", WebUtility.UrlDecode(Regex.Match(url, "Budgetid=([^&]*)").Groups(1).Value))
    End Sub

    <Fact>
    Public Sub A_budget_line_needs_an_employee_or_group()
        Dim b As Browser = _site.LoggedIn()
        NewBudget(b, "BEMP")
        b.Get("Budget/Budget.aspx")
        b.Post(Fields("ddBudgetId", "BEMP"), "ddBudgetId")
        ' No txtEmp is posted, so the line has an activity, hours and rate but no employee or
        ' group.
        b.ClickImage("cmdSave", Fields("txtact", "DESIGN", "txtHrs", "1", "txtRate", "1"))
        Assert.Contains("You must enter a value for either", b.Alerts())
        ' The refused line must not reach the totals.
        Assert.Equal("$0.00", b.FormFields()("txtLabTotal"))
    End Sub

    <Fact>
    Public Sub A_budget_line_takes_the_fee_schedule_rate_for_an_activity_without_a_bill_rate()
        Dim b As Browser = _site.LoggedIn()
        ' Creates an activity with no bill rate, so any rate shown can only come from the fee
        ' schedule. Its ID joins code and sub with a colon.
        _site.Execute("INSERT INTO Activity (ActivityID, ActivityCode, ActivitySub, ActivityDescription, AC_MinHours) VALUES ('NORATE:01', 'NORATE', '01', 'No rate', 0)")
        _site.Execute("INSERT INTO FeeSchedule (FSID, FSName, Status) VALUES ('FS860', 'Fees', 'Active')")
        ' FSCounter is filled through the ? parameter with a fresh GUID. The detail line gives
        ' employee supervisor a rate of 75 on that activity in schedule FS860.
        _site.Execute("INSERT INTO FeeScheduleDetail (FSCounter, FSID, ActivityID, EmployeeID, FSBillRate, FSMinHours) VALUES (?, 'FS860', 'NORATE:01', 'supervisor', 75, 2)", Guid.NewGuid().ToString())
        NewBudget(b, "BRATE")
        b.Get("Budget/Budget.aspx")
        b.Post(Fields("ddBudgetId", "BRATE"), "ddBudgetId")
        ' Each of the next four posts is its own postback, in this order: schedule, take-rates
        ' option, employee, activity. The rate lookup runs once both employee and activity are
        ' known.
        b.Post(Fields("ddSFS", "FS860"), "ddSFS")
        b.Post(Fields("chkGetRatesFromActivity", "on"), "chkGetRatesFromActivity")
        b.Post(Fields("txtEmp", "supervisor"), "txtEmp")
        b.Post(Fields("txtact", "NORATE:01"), "txtact")
        ' The rate box must show the schedule's 75, since the activity itself has none.
        Assert.Equal("75", b.FormFields()("txtRate"))
    End Sub

    <Fact>
    Public Sub A_budget_converts_to_an_estimate_with_its_lines()
        Dim b As Browser = _site.LoggedIn()
        NewBudget(b, "BCONV")
        b.Get("Budget/Budget.aspx")
        b.Post(Fields("ddBudgetId", "BCONV"), "ddBudgetId")
        AddActivityLine(b, "3", "50")
        ' The conversion page is opened directly, with the budget named in its query string.
        b.Get("Budget/ConvertBudgettoEstimate.aspx?Budgetid=BCONV")
        b.ClickImage("cmdEstimateOk", Fields("txtEstimateID", "ECONV", "txtEstimateDesc", "from budget"))
        ' The first conversion must report success.
        Assert.Contains("Record Added Successfully", b.Alerts())
        b.Get("Budget/ConvertBudgettoEstimate.aspx?Budgetid=BCONV")
        ' A second conversion into the same estimate ID must be refused as a duplicate.
        b.ClickImage("cmdEstimateOk", Fields("txtEstimateID", "ECONV", "txtEstimateDesc", "again"))
        Assert.Contains("duplicate", b.Alerts())

        b.Get("Estimate/Estimate.aspx")
        ' Opening the new estimate checks that the budget's line came across with it.
        b.Post(Fields("ddEstimateId", "ECONV"), "ddEstimateId")
        ' The one converted line of 3 hours at 50 gives 3 × 50 = 150.
        Assert.Equal("$150.00", b.FormFields()("txtLabTotal"))
        Assert.Contains("value=""$150.00""", b.Html)
    End Sub

    <Fact>
    Public Sub A_project_is_added_listed_and_refused_twice_or_incomplete()
        Dim b As Browser = _site.LoggedIn()
        NewClient(b)
        b.Get("Project/Project.aspx")
        b.ClickImage("cmdNew")
        ' The dictionary is kept so that later steps can resubmit it and change single entries.
        ' Project IDs join code and phase, so P700 with phase 01 lists as P700:01.
        Dim entry As Dictionary(Of String, String) = Fields("txtCode", "P700", "txtPhase", "01", "txtName", "Tower", "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Hourly")
        b.ClickImage("cmdSave", entry)
        ' SelectTarget finds the grid row showing this ID, and gives Nothing when no row shows it.
        Assert.NotNull(b.SelectTarget("gridProject", "P700:01"))

        b.ClickImage("cmdNew")
        ' Resubmitting the identical entry must be refused as a duplicate.
        b.ClickImage("cmdSave", entry)
        Assert.Contains("duplicate", b.Alerts())

        b.ClickImage("cmdNew")
        entry("txtCode") = "P701"
        ' A new code with a blank name must be stopped by the required-fields check, not by the
        ' duplicate check.
        entry("txtName") = ""
        b.ClickImage("cmdSave", entry)
        Assert.Contains("The following fields are required", b.Alerts())
    End Sub

    <Fact>
    Public Sub A_new_project_shows_in_the_all_projects_group_and_the_group_window_names_it()
        Dim b As Browser = _site.LoggedIn()
        NewClient(b)
        b.Get("Project/Project.aspx")
        b.ClickImage("cmdNew")
        b.ClickImage("cmdSave", Fields("txtCode", "P800", "txtPhase", "01", "txtName", "Grouped", "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Hourly"))
        ' The project must be selected before the group page opens, because that page shows the
        ' selected project.
        SelectProject(b, "P800:01")
        b.Get("Project/ProjectGroup.aspx")
        Assert.Equal("Grouped", b.Text("lblProjName"))
        Assert.Equal("supervisor", b.Text("lblProjMan"))
        ' Finds the single table row containing a cell whose text is exactly ALL. The
        ' (?:(?!</tr>).)* parts keep each match inside one row, and Singleline lets the row span
        ' several lines.
        Dim allRow As Match = Regex.Match(b.Html, "<tr[^>]*>(?:(?!</tr>).)*>ALL<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline)
        Assert.True(allRow.Success)
        ' Within that row the selection box must be checked, so a new project starts out in the
        ' ALL group.
        Assert.Matches("<input[^>]*chkSel[^>]*checked", allRow.Value)
    End Sub
    ''' <summary>Finds a project on the project page (the list shows one page of projects) and selects it.</summary>
    Private Shared Sub SelectProject(ByVal b As Browser, ByVal id As String)
        ' The find narrows the grid to matching projects first. Without it, a project beyond the
        ' first page of the list could not be selected.
        b.Click("cmdFind", Fields("txtFind", id))
        b.SelectRow("gridProject", id)
    End Sub

    Private Shared Sub NewProject(ByVal b As Browser, ByVal code As String, ByVal name As String)
        ' Calls NewClient every time. After the first call in a session the client already exists
        ' and the repeat is refused, which this helper ignores.
        NewClient(b)
        b.Get("Project/Project.aspx")
        b.ClickImage("cmdNew")
        ' Every project made here has phase 01, client C1, manager supervisor and an hourly
        ' contract.
        b.ClickImage("cmdSave", Fields("txtCode", code, "txtPhase", "01", "txtName", name, "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Hourly"))
    End Sub

    <Fact>
    Public Sub A_project_is_edited_and_deleted()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P710", "Old name")
        SelectProject(b, "P710:01")
        ' Only the name is sent with the update.
        b.ClickImage("cmdUpdate", Fields("txtName", "New name"))
        ' The page is loaded again before the check, so the name comes from stored data rather
        ' than from the form just posted.
        b.Get("Project/Project.aspx")
        SelectProject(b, "P710:01")
        Assert.Equal("New name", b.FormFields()("txtName"))
        b.ClickImage("cmdDelete")
        b.Get("Project/Project.aspx")
        ' After the delete and a reload, the project's row must be gone from the grid.
        Assert.Null(b.SelectTarget("gridProject", "P710:01"))
    End Sub

    <Fact>
    Public Sub A_project_is_cloned_under_a_new_unique_code()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P720", "Original")
        ' The clone page works on the project selected here.
        SelectProject(b, "P720:01")
        b.Get("Project/ProjectClone.aspx")
        ' A blank clone code must be refused before anything is copied.
        b.ClickImage("cmdSave", Fields("txtCloneCode", "", "txtClonePhase", "01"))
        Assert.Contains("cannot be left blank", b.Alerts())
        ' Reusing the source project's own code and phase must be refused as a duplicate.
        b.ClickImage("cmdSave", Fields("txtCloneCode", "P720", "txtClonePhase", "01"))
        Assert.Contains("duplicate", b.Alerts())
        b.ClickImage("cmdSave", Fields("txtCloneCode", "P721", "txtClonePhase", "01", "txtCloneDescrpt", "Copy"))
        b.Get("Project/Project.aspx")
        ' The successful clone must list under its new ID, P721:01.
        Assert.NotNull(b.SelectTarget("gridProject", "P721:01"))
    End Sub

    <Fact>
    Public Sub A_journal_note_is_added_to_a_project_and_deleted()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P730", "Journaled")
        b.Get("Project/ProjectJournal.aspx")
        ' Posting the project ID loads that project's journal.
        b.Post(Fields("txtProjectID", "P730:01"), "txtProjectID")
        b.ClickImage("cmdNew")
        b.ClickImage("cmdSave", Fields("txtNewJournalNote", "Called the client"))
        ' The page is reopened and the project reloaded so that the grid is read from stored
        ' notes.
        b.Get("Project/ProjectJournal.aspx")
        b.Post(Fields("txtProjectID", "P730:01"), "txtProjectID")
        ' Rows are picked by the note text, which is unique in this test.
        b.SelectRow("grdProjectJournal", "Called the client")
        b.ClickImage("cmdDelete")
        b.Get("Project/ProjectJournal.aspx")
        b.Post(Fields("txtProjectID", "P730:01"), "txtProjectID")
        ' After the delete the note's row must be gone.
        Assert.Null(b.SelectTarget("grdProjectJournal", "Called the client"))
    End Sub

    <Fact>
    Public Sub A_new_journal_note_is_saved_while_another_user_opens_a_note()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P735", "Shared journal")
        b.Get("Project/ProjectJournal.aspx")
        b.Post(Fields("txtProjectID", "P735:01"), "txtProjectID")
        b.ClickImage("cmdNew")
        b.ClickImage("cmdSave", Fields("txtNewJournalNote", "First call"))
        b.Get("Project/ProjectJournal.aspx")
        b.Post(Fields("txtProjectID", "P735:01"), "txtProjectID")
        ' The first session is now in the middle of writing a new note when the second session
        ' acts.
        b.ClickImage("cmdNew")
        ' A second, separately logged-in session.
        Dim other As Browser = _site.LoggedIn()
        other.Get("Project/ProjectJournal.aspx")
        other.Post(Fields("txtProjectID", "P735:01"), "txtProjectID")
        ' The other user opens an existing note between the first user's New and Save.
        other.SelectRow("grdProjectJournal", "First call")
        b.ClickImage("cmdSave", Fields("txtNewJournalNote", "Second call"))
        ' Despite that, the first user's save must store the new note exactly once.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ProjectJournal WHERE Notes='Second call'"))
    End Sub

    <Fact>
    Public Sub A_journal_note_opened_for_a_project_id_with_an_ampersand_shows_and_saves_that_id()
        Dim b As Browser = _site.LoggedIn()
        ' EscapeDataString turns & into %26, so "R&D:01" reaches the page as one jProjectID value
        ' instead of splitting into a second parameter.
        b.Get("Project/ProjectJournal.aspx?jProjectID=" & Uri.EscapeDataString("R&D:01") & "&jLinkID=L731&JType=4")
        ' The page must show the ID HTML-encoded, with & written as &amp;.
        Assert.Contains(">R&amp;D:01<", b.Html)
        b.ClickImage("cmdNewJournalSave", Fields("txtNewJournalNote", "Research call"))
        ' The ID is stored raw, exactly as it was given.
        Assert.Equal("R&D:01", _site.Scalar("SELECT ProjectID FROM ProjectJournal WHERE Notes='Research call'"))
    End Sub

    <Fact>
    Public Sub A_budget_is_assigned_to_a_project()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P740", "Budgeted")
        NewBudget(b, "BASGN")
        ' Opens the assignment view for one budget, named in the query string.
        b.Get("Project/Assign.aspx?VWBY=Budget&SchdlID=BASGN")
        ' The same one-row pattern as the group test, here keyed on the project ID.
        Dim row As Match = Regex.Match(b.Html, "<tr[^>]*>(?:(?!</tr>).)*P740:01(?:(?!</tr>).)*</tr>", RegexOptions.Singleline)
        ' Takes the row's checkbox name, which follows the grid's naming pattern of
        ' grid$ctlNN$ChkAsn.
        Dim box As String = Regex.Match(row.Value, "name=""(gridAssignFS\$ctl\d+\$ChkAsn)""").Groups(1).Value
        ' An empty name would mean the row or its box was not found, so the test stops before
        ' posting a meaningless field.
        Assert.NotEqual("", box)
        b.ClickImage("cmdSaveFS", Fields(box, "on"))
        b.Get("Project/Project.aspx")
        SelectProject(b, "P740:01")
        ' The project page must then show the assigned budget in its budget box.
        Assert.Equal("BASGN", b.FormFields()("cmbBudget"))
    End Sub

    <Fact>
    Public Sub An_estimate_converts_to_a_budget_once()
        Dim b As Browser = _site.LoggedIn()
        b.Get("Estimate/NewEstimate.aspx")
        ' A new estimate is created directly, with no budget behind it.
        b.ClickImage("cmdNewOk", Fields("txtID", "EEST", "txtDesc", "estimate"))
        b.Get("Estimate/ConvertEstimateToBudget.aspx?Estimateid=EEST")
        b.ClickImage("cmdNewOk", Fields("txtBudgetID", "BFROME", "txtBudgetDesc", "from estimate"))
        ' Submitting again on the same page with the same budget ID must be refused.
        b.ClickImage("cmdNewOk", Fields("txtBudgetID", "BFROME", "txtBudgetDesc", "again"))
        Assert.Contains("already exists", b.Alerts())
        b.Get("Budget/Budget.aspx")
        ' The budget made from the estimate must be listed on the budget page.
        Assert.Contains("BFROME", b.Html)
    End Sub

    ''' <summary>The Assigned box (its input tag) in the row of a project control grid that shows this ID.</summary>
    Private Shared Function AssignedBox(ByVal b As Browser, ByVal grid As String, ByVal id As String) As String
        ' Scans each table row in turn. The lazy .*? ends a match at the first </tr>, and
        ' Singleline lets a row cross line breaks.
        For Each row As Match In Regex.Matches(b.Html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            ' Only the chkAssigned input of the named grid counts, so a box in another grid on the
            ' same page is never taken.
            Dim box As Match = Regex.Match(row.Groups(1).Value, "<input[^>]*name=""" & grid & "\$ctl\d+\$chkAssigned""[^>]*>")
            ' The ID must be the whole text of some element, between > and <. That keeps "GEN:HOL"
            ' from matching a longer code that merely contains it. The whole input tag is returned
            ' so callers can check for "checked" or pull out the name.
            If box.Success AndAlso row.Groups(1).Value.Contains(">" & id & "<") Then Return box.Value
        Next
        ' Nothing is returned when no row of that grid shows the ID.
        Return Nothing
    End Function

    <Fact>
    Public Sub Project_control_saves_the_employee_and_activity_assigned_to_a_project()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P750", "Controlled")
        b.Get("Employee/Employee.aspx")
        ' The employee is saved through the lnkSave postback, with a bill rate of 100 and a cost
        ' rate of 50.
        b.Post(Fields("txtEmpID", "E750", "txtEmpFName", "Ann", "txtEmpLName", "Lee", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Get("Project/ProjectControl.aspx")
        ' Choosing the project reloads both grids with its assignments.
        b.Post(Fields("cmbID", "P750:01"), "cmbID")
        ' Only the name attribute is needed for posting the box as ticked.
        Dim emp As String = Regex.Match(AssignedBox(b, "gridItems", "E750"), "name=""([^""]*)""").Groups(1).Value
        ' GEN:HOL is used without being added by the test, so the test needs it to exist in the
        ' data file.
        Dim act As String = Regex.Match(AssignedBox(b, "gridActivity", "GEN:HOL"), "name=""([^""]*)""").Groups(1).Value
        b.ClickImage("cmdSave", Fields(emp, "on", act, "on"))
        ' The second save names no boxes.
        b.ClickImage("cmdSave")
        Assert.Contains("checked", AssignedBox(b, "gridItems", "E750"))
        Assert.Contains("checked", AssignedBox(b, "gridActivity", "GEN:HOL"))
        ' GEN:SICK is never ticked, so it must stay unchecked. This shows the save marks only the
        ' chosen rows.
        Assert.DoesNotContain("checked", AssignedBox(b, "gridActivity", "GEN:SICK"))
    End Sub

    <Fact>
    Public Sub Project_control_clones_to_a_group_that_lists_a_project_twice_without_an_empty_project()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P850", "Source")
        NewProject(b, "P851", "Member")
        ' The group is written straight to the database so that it can hold the same project
        ' twice.
        _site.Execute("INSERT INTO ProjectGroup (PGID, PGName) VALUES ('PG850', 'Twice')")
        For i As Integer = 1 To 2
            ' Each detail row gets a new GUID as its key, and both point at P851:01.
            _site.Execute("INSERT INTO ProjectGroupDetail (PGDetailID, ProjectID, PGID) VALUES (?, 'P851:01', 'PG850')", Guid.NewGuid().ToString())
        Next
        b.Get("Project/ProjectControl.aspx")
        b.Post(Fields("cmbID", "P850:01"), "cmbID")
        Dim act As String = Regex.Match(AssignedBox(b, "gridActivity", "GEN:HOL"), "name=""([^""]*)""").Groups(1).Value
        ' The source project gets one activity assignment to be copied.
        b.ClickImage("cmdSave", Fields(act, "on"))
        b.ClickImage("cmdClone", Fields("cmbGroup", "PG850"))
        ' Cloning to the group must leave exactly one GEN:HOL row for P851:01, although the group
        ' lists that project twice.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ProjectControl WHERE ProjectID='P851:01' AND ControlID='GEN:HOL'"))
        ' No control row may be written with an empty project ID.
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM ProjectControl WHERE ProjectID=''"))
    End Sub

    Private Shared Sub NewEmployee(ByVal b As Browser, ByVal id As String)
        b.Get("Employee/Employee.aspx")
        ' The same employee form as in the project-control test, with fixed names and rates and
        ' only the ID varying.
        b.Post(Fields("txtEmpID", id, "txtEmpFName", "Ann", "txtEmpLName", "Lee", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
    End Sub

    ''' <summary>ProjectControl2 opened from project control for this project.</summary>
    Private Shared Sub OpenProjectControl2(ByVal b As Browser, ByVal project As String)
        b.Get("Project/ProjectControl.aspx")
        ' The project must be chosen on project control first, because the link opens the second
        ' page for it.
        b.Post(Fields("cmbID", project), "cmbID")
        ' Nothing passes to the link's postback, since the chosen project is already on the page.
        b.Post(Nothing, "lnkProjectControl2")
    End Sub

    <Fact>
    Public Sub ProjectControl2_adds_updates_and_deletes_a_control_line()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P770", "Lines")
        NewEmployee(b, "E770")
        OpenProjectControl2(b, "P770:01")
        Assert.Contains("ProjectControl2.aspx", b.Url)
        ' The project carries over into the second page's project box.
        Assert.Equal("P770:01", b.FormFields()("txtProject"))
        ' An activity line stores hours, as opposed to the units of an expense line.
        b.ClickImage("btnSave", Fields("txtEmployee", "E770", "txtActivity", "GEN:HOL", "txtControlHours", "5"))
        Assert.Contains("Data saved successfully.", b.Alerts())

        b.SelectRow("gridEmpControlData", "GEN:HOL")
        ' Selecting the row must load it back into the edit fields, employee included.
        Assert.Equal("E770", b.FormFields()("txtEmployee"))
        b.ClickImage("cmdUpdate", Fields("txtControlHours", "8"))
        Assert.Contains("Data Updated successfully.", b.Alerts())
        ' The grid must show the new hours, 8, in the cell after the activity.
        Assert.Matches(">GEN:HOL</td><td>8</td>", b.Html)

        b.SelectRow("gridEmpControlData", "GEN:HOL")
        b.ClickImage("cmddelete")
        Assert.Contains("Data deleted successfully.", b.Alerts())
        ' The row must be gone after the delete.
        Assert.Null(b.SelectTarget("gridEmpControlData", "GEN:HOL"))

        b.ClickImage("btnClose")
        ' Closing must return to project control. The path is compared without regard to case.
        Assert.Contains("/Project/projectcontrol.aspx", b.Url, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub ProjectControl2_refuses_a_line_twice_or_without_an_employee()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P780", "Twice")
        NewEmployee(b, "E780")
        OpenProjectControl2(b, "P780:01")
        b.Post(Fields("txtEmployee", "E780", "txtActivity", "GEN:HOL", "txtControlHours", "5"), "lnkSave")
        b.Post(Nothing, "lnkNew")
        ' The same employee and activity again, though with other hours, must be refused as a
        ' duplicate.
        b.Post(Fields("txtEmployee", "E780", "txtActivity", "GEN:HOL", "txtControlHours", "6"), "lnkSave")
        Assert.Contains("would create duplicate entries", b.Alerts())
        b.Post(Nothing, "lnkNew")
        ' A line with no employee must be refused.
        b.Post(Fields("txtEmployee", "", "txtActivity", "GEN:SICK", "txtControlHours", "6"), "lnkSave")
        Assert.Contains("Please enter all the required fields", b.Alerts())
        ' The refused line must not appear in the grid.
        Assert.Null(b.SelectTarget("gridEmpControlData", "GEN:SICK"))
    End Sub

    <Fact>
    Public Sub ProjectControl2_opens_an_expense_line_as_an_expense()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P790", "Costs")
        NewEmployee(b, "E790")
        OpenProjectControl2(b, "P790:01")
        ' Stored out of ID order: the grid shows GEN:HOL first.
        b.Post(Fields("txtEmployee", "E790", "txtExpense", "MILES", "txtControlUnits", "2"), "lnkSave")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtEmployee", "E790", "txtActivity", "GEN:HOL", "txtControlHours", "5"), "lnkSave")
        ' Picked by the expense code MILES.
        b.SelectRow("gridEmpControlData", "MILES")
        Assert.Equal("MILES", b.FormFields()("txtExpense"))
        Assert.Equal("2", b.FormFields()("txtControlUnits"))
        ' An expense line must load into the expense and units fields, with the activity box left
        ' empty.
        Assert.Equal("", b.FormFields()("txtActivity"))
    End Sub

    <Fact>
    Public Sub ProjectControl2_with_security_on_opens_for_the_supervisor_and_refuses_an_employee_without_the_view_right()
        ' Starts on a fresh data file, because this test changes security settings. The Finally
        ' block replaces the file again afterwards, so the tests that follow do not run under
        ' these rights.
        Dim b As Browser = _site.LoggedInToNewDataFile()
        Try
            NewProject(b, "P840", "Secured")
            NewEmployee(b, "E840")
            b.Get("UserManagement.aspx")
            ' Ticks E840 in the web-users grid. That lets the employee sign in at the employee
            ' login step.
            b.Post(Fields(b.CheckBoxName("igridWebUsers", "ichkWebUsers", "E840"), "on"), "ilnkbtnSave")
            b.Get("Security/FrmSecurity.aspx")
            b.Post(Fields("ddlEmployee", "SUPERVISOR"), "ddlEmployee")
            ' For the supervisor, the first flag in the first module row is ticked.
            b.Click("cmdSave", Fields("rptModules$ctl00$chkFlags$0", "on"))
            b.Post(Fields("ddlEmployee", "E840"), "ddlEmployee")
            ' For E840, the first flag in the third module row is cleared.
            b.Click("cmdSave", Fields("rptModules$ctl02$chkFlags$0", ""))
            ' A new supervisor session is used for the check after the rights have changed.
            b = _site.LoggedIn()
            OpenProjectControl2(b, "P840:01")
            Assert.Equal("P840:01", b.FormFields()("txtProject"))

            ' A separate session that has not been logged in, used to sign in as the employee.
            Dim employee As Browser = _site.Browser()
            employee.Get("default.aspx")
            ' The employee logs in with the password equal to its ID.
            employee.Click("cmdOK", Fields("txtID", "E840", "txtPW", "E840"))
            OpenProjectControl2(employee, "P840:01")
            ' The refusal text is matched with \w+ standing for the kind of permission, so any
            ' single word there is accepted.
            Assert.Matches("<left><font face=Arial><b>You don't have \w+ Permissions to access this page", employee.Html)
        Finally
            _site.NewDataFile()
        End Try
    End Sub

    ''' <summary>The Assign page's row (its tr) for this project.</summary>
    Private Shared Function AssignRow(ByVal b As Browser, ByVal project As String) As String
        ' The project ID is placed into the pattern as it is, so it must not contain regex special
        ' characters. The result is "" when no row matches.
        Return Regex.Match(b.Html, "<tr[^>]*>(?:(?!</tr>).)*" & project & "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
    End Function

    <Fact>
    Public Sub A_fee_schedule_stays_assigned_when_another_project_is_assigned()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P810", "First")
        NewProject(b, "P811", "Second")
        ' FS810 is named only in the query string, since the test never adds a schedule with that
        ' ID.
        b.Get("Project/Assign.aspx?VWBY=SFS&SchdlID=FS810")
        b.ClickImage("cmdSaveFS", Fields(Regex.Match(AssignRow(b, "P810:01"), "name=""([^""]*ChkAsn)""").Groups(1).Value, "on"))
        b.Get("Project/Assign.aspx?VWBY=SFS&SchdlID=FS810")
        ' After a reload, the first project's box must be shown checked.
        Assert.Matches("<input[^>]*ChkAsn[^>]*checked", AssignRow(b, "P810:01"))
        ' The second project is assigned with a separate save that ticks only its own box.
        b.ClickImage("cmdSaveFS", Fields(Regex.Match(AssignRow(b, "P811:01"), "name=""([^""]*ChkAsn)""").Groups(1).Value, "on"))
        b.Get("Project/Assign.aspx?VWBY=SFS&SchdlID=FS810")
        ' Both rows must show the schedule ID, so saving the second assignment did not take it
        ' from the first.
        Assert.Contains(">FS810<", AssignRow(b, "P810:01"))
        Assert.Contains(">FS810<", AssignRow(b, "P811:01"))
    End Sub

    Private Function SecuritySettings(ByVal employee As String) As String
        ' Reads the Settings text of module 0 for one employee. Callers expect a pipe-separated
        ' list of fields.
        Return CStr(_site.Scalar("SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID='" & employee & "'"))
    End Function

    <Fact>
    Public Sub CopyTo_copies_security_settings_but_keeps_the_target_employees_own_first_field()
        Dim b As Browser = _site.LoggedIn()
        NewEmployee(b, "E820")
        Dim before As String = SecuritySettings("E820")
        ' The target's own first field is whatever comes before the first "|". The settings must
        ' contain a "|", or Substring fails on the -1 index.
        Dim own As String = before.Substring(0, before.IndexOf("|"))
        Dim source As String = SecuritySettings("SUPERVISOR")
        ' The expected copy keeps the target's first field and takes everything else from the
        ' source. For example, before "a|x|y|" and source "b|p|q|" give "a|p|q|".
        Dim copied As String = own & source.Substring(source.IndexOf("|"))
        ' The expectation must differ from the starting value, or the final assertion would pass
        ' without any copy taking place.
        Assert.NotEqual(copied, before)
        b.Get("Security/CopyTo.aspx")
        ' cmbSave is the button's name as it stands.
        b.ClickImage("cmbSave", Fields("txtEmpClone", "SUPERVISOR", "txtCloneID", "E820"))
        Assert.Equal(copied, SecuritySettings("E820"))
    End Sub

    <Fact>
    Public Sub CopyTo_refuses_copying_an_employee_onto_itself()
        Dim b As Browser = _site.LoggedIn()
        b.Get("Security/CopyTo.aspx")
        ' The source and target IDs are the same.
        b.ClickImage("cmbSave", Fields("txtEmpClone", "SUPERVISOR", "txtCloneID", "SUPERVISOR"))
        Assert.Contains("Please enter valid EmployeeID.", b.Alerts())
    End Sub

    <Fact>
    Public Sub Project_history_lists_the_projects_invoices_and_their_total()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P830", "Billed")
        ' One invoice of 500 for the project.
        _site.Execute("INSERT INTO TransactionTable (TransactionID, ProjectID, InvoiceDate, TransactionInvNum, TransactionInvBillAmt) VALUES ('" & Guid.NewGuid().ToString() & "', 'P830:01', '12/01/2026', 'INV830', 500)")
        SelectProject(b, "P830:01")
        ' History shows the project selected on the project page.
        b.Get("Project/ProjectHistory.aspx")
        Assert.Contains(">INV830<", b.Html)
        ' The total label formats the sum as money: one invoice of 500 gives "Total: $500.00".
        Assert.Equal("Total: $500.00", b.Text("lblTotAmt"))
    End Sub

    <Fact>
    Public Sub A_project_history_that_fails_to_load_says_so()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P840", "Unbilled")
        ' This invoice row leaves TransactionInvBillAmt out, so the row has no bill amount.
        _site.Execute("INSERT INTO TransactionTable (TransactionID, ProjectID, InvoiceDate, TransactionInvNum) VALUES ('" & Guid.NewGuid().ToString() & "', 'P840:01', '12/01/2026', 'INV840')")
        SelectProject(b, "P840:01")
        b.Get("Project/ProjectHistory.aspx")
        ' The whole alert text is compared, spelling included.
        Assert.Equal("Error! Ocurred while loading data.", b.Alerts())
    End Sub

    <Fact>
    Public Sub An_estimate_gets_a_line_that_is_edited_and_is_deleted_with_it()
        Dim b As Browser = _site.LoggedIn()
        b.Get("Estimate/NewEstimate.aspx")
        b.ClickImage("cmdNewOk", Fields("txtID", "EJOB", "txtDesc", "estimate"))
        b.Get("Estimate/Estimate.aspx")
        b.Post(Fields("ddEstimateId", "EJOB"), "ddEstimateId")
        ' Misc amount 25 is stored first, so it counts in the total.
        b.ClickImage("cmdUpdate", Fields("txtMiscAmt", "25"))
        ' The activity is posted alone as a postback before save. No employee is posted for this
        ' estimate line.
        b.Post(Fields("txtact", "DESIGN"), "txtact")
        b.ClickImage("cmdSave", Fields("txtHrs", "4", "txtRate", "25"))
        Assert.Equal("$100.00", b.FormFields()("txtLabTotal"))
        ' Labour is 4 × 25 = 100, and the total is 100 + 25 misc = 125.
        Assert.Equal("$125.00", b.FormFields()("txtTotal"))

        b.SelectRow("gridService", "DESIGN")
        b.ClickImage("cmdUpdate", Fields("txtHrs", "6"))
        ' Editing the hours to 6 gives 6 × 25 = 150.
        Assert.Equal("$150.00", b.FormFields()("txtLabTotal"))

        b.ClickImage("cmdDeletEstimate")
        ' The check covers only the estimate dropdown's markup. The deleted estimate must no
        ' longer be offered there.
        Assert.DoesNotContain("EJOB", Regex.Match(b.Html, "<select[^>]*ddEstimateId.*?</select>", RegexOptions.Singleline).Value)
    End Sub

    <Fact>
    Public Sub An_estimate_whose_id_has_an_apostrophe_opens_the_budget_conversion_for_it()
        Dim b As Browser = _site.LoggedIn()
        b.Get("Estimate/NewEstimate.aspx")
        b.ClickImage("cmdNewOk", Fields("txtID", "O'Neil", "txtDesc", "estimate"))
        b.Get("Estimate/Estimate.aspx")
        b.Post(Fields("ddEstimateId", "O'Neil"), "ddEstimateId")
        ' The conversion button on the estimate page.
        b.ClickImage("cmdConbudget")
        ' The same extraction as in the budget test. The estimate page's window.open uses the same
        ' window name.
        Dim url As String = Regex.Unescape(Regex.Match(b.Html, "window\.open\('((?:[^'\\]|\\.)*)','CreateNewEstimateFromBudget'").Groups(1).Value)
        Assert.Equal("O'Neil", WebUtility.UrlDecode(Regex.Match(url, "Estimateid=([^&]*)").Groups(1).Value))
    End Sub

    ''' <summary>Security is on for this test (estimates: no right to update approved ones) and off again after it.</summary>
    <Fact>
    Public Sub An_approved_estimate_gets_no_line_from_a_user_without_the_right_to_update_approved_estimates()
        Dim general As String = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID='SUPERVISOR'"
        ' Kept so that the Finally block can put the general settings back exactly as they were.
        Dim securityOff As String = CStr(_site.Scalar(general))
        ' The estimate is written straight to the database, with both flags stored as -1, the true
        ' value for these columns.
        _site.Execute("INSERT INTO Budget (BudgetID, BudgetGroupDesc, Status, IsEstimate, IsLocked) VALUES ('ELOCK', 'Approved', 'Active', -1, -1)")
        ' The supervisor's row for module 33 has every flag set except the eighth.
        _site.Insert("SecurityTable", "ModuleID", 33, "EmployeeID", "SUPERVISOR", "Settings", "1|1|1|1|1|1|1|0|1|")
        ' Changes the second pipe-separated field of the general settings from 0 to 1. For
        ' example, "X|0|..." becomes "X|1|...". If that field is not 0 the text is left unchanged.
        _site.Execute("UPDATE SecurityTable SET Settings=? WHERE ModuleID=0 AND EmployeeID='SUPERVISOR'", Regex.Replace(securityOff, "^([^|]*)\|0\|", "$1|1|"))
        Try
            ' The login comes after the settings change, so this session runs with them.
            Dim b As Browser = _site.LoggedIn()
            b.Get("Estimate/Estimate.aspx")
            b.Post(Fields("ddEstimateId", "ELOCK"), "ddEstimateId")
            b.Post(Fields("txtact", "DESIGN"), "txtact")
            b.ClickImage("cmdSave", Fields("txtHrs", "4", "txtRate", "25"))
            ' No line may be stored for the estimate. The database is checked rather than the
            ' page.
            Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM BudgetActivity WHERE BudgetID='ELOCK'"))
        Finally
            _site.Execute("UPDATE SecurityTable SET Settings=? WHERE ModuleID=0 AND EmployeeID='SUPERVISOR'", securityOff)
            ' The module 33 row was added by this test, so it is removed again.
            _site.Execute("DELETE FROM SecurityTable WHERE ModuleID=33 AND EmployeeID='SUPERVISOR'")
        End Try
    End Sub

    <Fact>
    Public Sub A_new_project_after_viewing_one_starts_without_its_billing_frequency()
        Dim b As Browser = _site.LoggedIn()
        NewClient(b)
        b.Get("Project/Project.aspx")
        b.ClickImage("cmdNew")
        ' Only this project is given Monthly as its billing frequency.
        b.ClickImage("cmdSave", Fields("txtCode", "P730", "txtPhase", "01", "txtName", "Monthly job", "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Hourly", "cmbFreq", "Monthly"))
        SelectProject(b, "P730:01")
        ' The test first confirms that the viewed project shows Monthly.
        Assert.Equal("Monthly", b.FormFields()("cmbFreq"))
        b.ClickImage("cmdNew")
        ' After New, the frequency box must be empty rather than carrying over Monthly.
        Assert.Equal("", b.FormFields()("cmbFreq"))
    End Sub

    <Fact>
    Public Sub A_percentage_project_is_saved_with_a_contract_amount_below_one()
        Dim b As Browser = _site.LoggedIn()
        NewClient(b)
        b.Get("Project/Project.aspx")
        b.ClickImage("cmdNew")
        ' A percentage contract of 0.4, which is above zero but below one.
        b.ClickImage("cmdSave", Fields("txtCode", "P731", "txtPhase", "01", "txtName", "Share", "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Percentage", "txtContractAmt", "0.4"))
        ' The "greater than zero" message must not appear.
        Assert.DoesNotContain("greater than zero", b.Alerts())
        ' The project must actually be stored.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM Project WHERE ProjectID='P731:01'"))
    End Sub

    <Fact>
    Public Sub A_project_without_a_stored_contract_type_loads_its_other_fields()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P733", "Untyped")
        ' The contract type is cleared in the database behind the page.
        _site.Execute("UPDATE Project SET ProjectConType = NULL WHERE ProjectID = 'P733:01'")
        SelectProject(b, "P733:01")
        ' Loading the project must still fill the other fields, checked here through the manager.
        Assert.Equal("supervisor", b.FormFields()("txtMangr"))
    End Sub

    <Fact>
    Public Sub A_projects_hour_totals_show_as_hours_not_money()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P860", "Hours")
        SelectProject(b, "P860:01")
        ' Hour totals show as plain numbers with two decimals and no currency sign.
        Assert.Equal("0.00", b.FormFields()("LblTotalAHours"))
        Assert.Equal("0.00", b.FormFields()("LblTotalBHours"))
    End Sub

    <Fact>
    Public Sub A_phase_takes_its_percent_of_the_main_projects_contract_amount_on_each_update()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P870", "Main")
        NewProject(b, "P871", "Phase")
        ' The main project's contract amount is set to 1,000 directly.
        _site.Execute("UPDATE Project SET ProjectConAmt = 1000 WHERE ProjectID = 'P870:01'")
        SelectProject(b, "P871:01")
        ' Makes P871:01 a 50% phase of P870:01, while also typing 200 as its own amount.
        b.ClickImage("cmdUpdate", Fields("chkProjectIsPhase", "on", "txtProjPhase", "P870:01", "txtPhasePercent", "50", "txtContractAmt", "200"))
        ' The stored amount is 50% of 1,000 = 500, not the 200 typed in the form.
        Assert.Equal(500.0, CDbl(_site.Scalar("SELECT ProjectConAmt FROM Project WHERE ProjectID = 'P871:01'")))
        b.Get("Project/Project.aspx")
        SelectProject(b, "P871:01")
        ' An update with no changed fields.
        b.ClickImage("cmdUpdate")
        ' The phase amount is worked out again on each update and still comes to 500.
        Assert.Equal(500.0, CDbl(_site.Scalar("SELECT ProjectConAmt FROM Project WHERE ProjectID = 'P871:01'")))
    End Sub

    <Fact>
    Public Sub A_clone_with_phases_puts_the_new_main_project_in_the_all_projects_group_and_copies_each_phase_under_the_new_code()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P920", "Main with a phase")
        NewProject(b, "P921", "Its phase")
        ' Marks P920:01 as a main project.
        _site.Execute("UPDATE Project SET ProjectStatus = 'Main' WHERE ProjectID = 'P920:01'")
        ' Makes P921 a phase of P920:01, with phase 02 and the phase flag stored as -1.
        _site.Execute("UPDATE Project SET ParentProjectID = 'P920:01', ProjectIsPhase = -1, ProjectPhase = '02' WHERE ProjectID = 'P921:01'")
        SelectProject(b, "P920:01")
        b.Get("Project/ProjectClone.aspx")
        ' Clones with its phases under code P922, phase 01.
        b.ClickImage("cmdSave", Fields("chkClonePhase", "on", "txtCloneCode", "P922", "txtClonePhase", "01"))
        ' The new main project is listed in the ALL group under the ID "P922:", the code followed
        ' by an empty phase.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ProjectGroupDetail WHERE ProjectID = 'P922:' AND PGID = 'ALL'"))
        ' The phase is copied under the new code, keeping its phase 02, as P922:02.
        Assert.Equal("P922", _site.Scalar("SELECT ProjectCode FROM Project WHERE ProjectID = 'P922:02'"))
    End Sub

    <Fact>
    Public Sub Saving_a_projects_groups_twice_keeps_one_entry_per_group()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P890", "Grouped twice")
        ' A group written straight to the database and marked active with 0, so it shows on the
        ' group page.
        _site.Execute("INSERT INTO ProjectGroup (PGID, PGName, IsInActive) VALUES ('PG890', 'Twice saved', 0)")
        SelectProject(b, "P890:01")
        b.Get("Project/ProjectGroup.aspx")
        ' CheckBoxName finds the name of the chkSel box in the gridProject row showing PG890.
        Dim box As String = b.CheckBoxName("gridProject", "chkSel", "PG890")
        b.ClickImage("cmdSave", Fields(box, "on"))
        ' The same selection is saved a second time.
        b.ClickImage("cmdSave", Fields(box, "on"))
        ' The repeated save must not add a second PG890 row.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ProjectGroupDetail WHERE ProjectID = 'P890:01' AND PGID = 'PG890'"))
        ' Nor a second ALL row.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ProjectGroupDetail WHERE ProjectID = 'P890:01' AND PGID = 'ALL'"))
    End Sub

    ''' <summary>The postback target of the project history grid's link (a header, or &gt; for the next page) showing this text.</summary>
    Private Shared Function HistoryLink(ByVal b As Browser, ByVal text As String) As String
        ' Finds the __doPostBack target whose link text is exactly the given text. The quotes may
        ' appear raw or encoded as &#39;. The result is "" when no such link exists.
        Return Regex.Match(b.Html, "__doPostBack\((?:&#39;|')(grdProjectHistory\$ctl\d+\$ctl\d+)(?:&#39;|')[^>]*>" & text & "<").Groups(1).Value
    End Function

    <Fact>
    Public Sub Project_history_sorts_a_column_the_other_way_on_a_second_click()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P900", "Sorted")
        For Each inv As String In {"INV901", "INV902"}
            ' Two invoices of 100 each, differing only in their invoice numbers.
            _site.Execute("INSERT INTO TransactionTable (TransactionID, ProjectID, InvoiceDate, TransactionInvNum, TransactionInvBillAmt) VALUES ('" & Guid.NewGuid().ToString() & "', 'P900:01', '12/01/2026', '" & inv & "', 100)")
        Next
        SelectProject(b, "P900:01")
        b.Get("Project/ProjectHistory.aspx")
        ' The first click on the Invoice header sorts INV901 before INV902.
        b.Post(Nothing, HistoryLink(b, "Invoice"))
        ' Positions in the HTML give the display order.
        Assert.True(b.Html.IndexOf(">INV901<") < b.Html.IndexOf(">INV902<"))
        ' The link is looked up again from the new page before the second click.
        b.Post(Nothing, HistoryLink(b, "Invoice"))
        ' The same column clicked twice reverses the order.
        Assert.True(b.Html.IndexOf(">INV902<") < b.Html.IndexOf(">INV901<"))
    End Sub

    <Fact>
    Public Sub Project_history_shows_the_second_page_of_invoices()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P910", "Paged")
        For i As Integer = 1 To 12
            ' ToString("00") pads the counter, so the invoices run INV901 to INV912, each of 10.
            _site.Execute("INSERT INTO TransactionTable (TransactionID, ProjectID, InvoiceDate, TransactionInvNum, TransactionInvBillAmt) VALUES ('" & Guid.NewGuid().ToString() & "', 'P910:01', '12/01/2026', 'INV9" & i.ToString("00") & "', 10)")
        Next
        SelectProject(b, "P910:01")
        b.Get("Project/ProjectHistory.aspx")
        ' The first page must include INV901 but stop before INV911.
        Assert.Contains(">INV901<", b.Html)
        Assert.DoesNotContain(">INV911<", b.Html)
        ' The next-page link text is matched as the page encodes it, "&gt;".
        b.Post(Nothing, HistoryLink(b, "&gt;"))
        Assert.Contains(">INV911<", b.Html)
        Assert.Contains(">INV912<", b.Html)
        ' INV901 is no longer shown on the second page.
        Assert.DoesNotContain(">INV901<", b.Html)
        ' The total covers all twelve invoices, not only the page shown: 12 × 10 = 120.
        Assert.Equal("Total: $120.00", b.Text("lblTotAmt"))
    End Sub

    <Fact>
    Public Sub ProjectControl2_refuses_non_numeric_hours_with_a_message()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P860", "Hours")
        NewEmployee(b, "E860")
        OpenProjectControl2(b, "P860:01")
        ' A word is given where hours are expected.
        b.Post(Fields("txtEmployee", "E860", "txtActivity", "GEN:HOL", "txtControlHours", "five"), "lnkSave")
        ' The numeric check must show its message.
        Assert.Contains("Please enter a numeric value.", b.Alerts())
        ' Nothing may be stored for the project.
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM EmployeeProjectData WHERE ProjectID='P860:01'"))
    End Sub

    <Fact>
    Public Sub ProjectControl2_saves_a_line_for_the_project_the_user_typed()
        Dim b As Browser = _site.LoggedIn()
        NewProject(b, "P870", "Opened")
        NewProject(b, "P871", "Typed")
        NewEmployee(b, "E870")
        OpenProjectControl2(b, "P870:01")
        ' Typing a different project is a postback, and it must switch the page to that project.
        b.Post(Fields("txtProject", "P871:01"), "txtProject")
        b.Post(Fields("txtEmployee", "E870", "txtActivity", "GEN:HOL", "txtControlHours", "5"), "lnkSave")
        Assert.Contains("Data saved successfully.", b.Alerts())
        ' The line is saved under the typed project, P871:01.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM EmployeeProjectData WHERE ProjectID='P871:01' AND EmployeeID='E870'"))
        ' Nothing is saved under the project the page was opened for.
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM EmployeeProjectData WHERE ProjectID='P870:01'"))
    End Sub
End Class
