''' <summary>
''' Projects, budgets and estimates, used through the running site as a person uses them: first run,
''' a new data file, the supervisor's login, then the pages.
''' </summary>
Public Class ProjectTests
    Implements IClassFixture(Of Site)

    Private ReadOnly _site As Site
    Private Shared _dataFile As String

    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    ''' <summary>A browser logged in as the supervisor; the first call goes through the first run.</summary>
    Private Function LoggedIn() As Browser
        Dim b As Browser = _site.Browser()
        b.Get("")
        If b.Url.IndexOf("frmStartupOptions", StringComparison.OrdinalIgnoreCase) >= 0 Then
            b.Click("cmdOK", Fields("radCompanyFileOptions", "1"))
            _dataFile = "proj" & Guid.NewGuid().ToString("N").Substring(0, 8)
            b.Click("cmdOK", Fields("txtCompanyName", _dataFile, "txtDatabaseName", _dataFile))
            b.Get("")
        End If
        b.Click("cmdOK", Fields("txtID", "supervisor", "txtPW", "supervisor", "chkDisclaimer", "on"))
        Return b
    End Function

    Private Shared Function Fields(ByVal ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To kv.Length - 1 Step 2
            d(kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    ''' <summary>Clicks an image button (the page reads its .x/.y coordinates).</summary>
    Private Shared Sub ClickImage(ByVal b As Browser, ByVal name As String, Optional ByVal more As Dictionary(Of String, String) = Nothing)
        Dim f As New Dictionary(Of String, String)
        If more IsNot Nothing Then f = New Dictionary(Of String, String)(more)
        f(name & ".x") = "1"
        f(name & ".y") = "1"
        b.Post(f)
    End Sub

    Private Shared Function Alerts(ByVal b As Browser) As String
        Return String.Join("|", Regex.Matches(b.Html, "alert\('([^']*)'").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>The event target of a grid's Select link in the row that shows this text.</summary>
    Private Shared Function SelectTarget(ByVal b As Browser, ByVal grid As String, ByVal rowText As String) As String
        For Each row As Match In Regex.Matches(b.Html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            Dim m As Match = Regex.Match(row.Groups(1).Value, "__doPostBack\((?:&#39;|')(" & grid & "\$ctl\d+\$ctl\d+)(?:&#39;|')[^>]*>Select<")
            If m.Success AndAlso row.Groups(1).Value.Contains(rowText) Then Return m.Groups(1).Value
        Next
        Return Nothing
    End Function

    ''' <summary>Adds client C1 through the project page's new-client shortcut (once; a repeat is refused).</summary>
    Private Shared Sub NewClient(ByVal b As Browser)
        b.Get("Project/ProjectAddNewClient.aspx")
        ClickImage(b, "cmdOk", Fields("txtCliID", "C1", "txtCliCom", "Client One", "txtMangr", "supervisor"))
    End Sub

    Private Shared Sub NewBudget(ByVal b As Browser, ByVal id As String)
        b.Get("Budget/NewBudget.aspx")
        ClickImage(b, "cmdNewOk", Fields("txtNewID", id, "txtNewDesc", id & " plan"))
    End Sub

    Private Shared Sub AddActivityLine(ByVal b As Browser, ByVal hours As String, ByVal rate As String)
        b.Post(Fields("txtEmp", "supervisor"), "txtEmp")
        b.Post(Fields("txtact", "DESIGN"), "txtact")
        ClickImage(b, "cmdSave", Fields("txtHrs", hours, "txtRate", rate))
    End Sub

    <Fact>
    Public Sub A_budget_gets_lines_that_are_edited_totalled_and_deleted()
        Dim b As Browser = LoggedIn()
        NewBudget(b, "BJOB")
        b.Get("Budget/Budget.aspx")
        b.Post(Fields("ddBudgetId", "BJOB"), "ddBudgetId")
        AddActivityLine(b, "10", "100")
        Assert.Equal("$1,000.00", b.FormFields()("txtLabTotal"))
        Assert.Contains("value=""$1,000.00""", b.Html)

        b.Post(Nothing, SelectTarget(b, "gridService", "DESIGN"))
        Assert.Equal("10", b.FormFields()("txtHrs"))
        ClickImage(b, "cmdUpdate", Fields("txtHrs", "12"))
        Assert.Equal("$1,200.00", b.FormFields()("txtTotal"))

        b.Post(Nothing, SelectTarget(b, "gridService", "DESIGN"))
        ClickImage(b, "cmdDelete")
        Assert.Equal("$0.00", b.FormFields()("txtLabTotal"))

        ClickImage(b, "cmdDeleteBudget")
        Assert.DoesNotContain("BJOB", b.Html)
    End Sub

    <Fact>
    Public Sub A_budget_id_is_taken_only_once()
        Dim b As Browser = LoggedIn()
        NewBudget(b, "BDUP")
        NewBudget(b, "BDUP")
        Assert.Contains("duplicate", Alerts(b))
    End Sub

    <Fact>
    Public Sub A_budget_line_needs_an_employee_or_group()
        Dim b As Browser = LoggedIn()
        NewBudget(b, "BEMP")
        b.Get("Budget/Budget.aspx")
        b.Post(Fields("ddBudgetId", "BEMP"), "ddBudgetId")
        ClickImage(b, "cmdSave", Fields("txtact", "DESIGN", "txtHrs", "1", "txtRate", "1"))
        Assert.Contains("You must enter a value for either", Alerts(b))
        Assert.Equal("$0.00", b.FormFields()("txtLabTotal"))
    End Sub

    <Fact>
    Public Sub A_budget_converts_to_an_estimate_with_its_lines()
        Dim b As Browser = LoggedIn()
        NewBudget(b, "BCONV")
        b.Get("Budget/Budget.aspx")
        b.Post(Fields("ddBudgetId", "BCONV"), "ddBudgetId")
        AddActivityLine(b, "3", "50")
        b.Get("Budget/ConvertBudgettoEstimate.aspx?Budgetid=BCONV")
        ClickImage(b, "cmdEstimateOk", Fields("txtEstimateID", "ECONV", "txtEstimateDesc", "from budget"))
        Assert.Contains("Record Added Successfully", Alerts(b))
        b.Get("Budget/ConvertBudgettoEstimate.aspx?Budgetid=BCONV")
        ClickImage(b, "cmdEstimateOk", Fields("txtEstimateID", "ECONV", "txtEstimateDesc", "again"))
        Assert.Contains("duplicate", Alerts(b))

        b.Get("Estimate/Estimate.aspx")
        b.Post(Fields("ddEstimateId", "ECONV"), "ddEstimateId")
        Assert.Equal("$150.00", b.FormFields()("txtLabTotal"))
        Assert.Contains("value=""$150.00""", b.Html)
    End Sub

    <Fact>
    Public Sub A_project_is_added_listed_and_refused_twice_or_incomplete()
        Dim b As Browser = LoggedIn()
        NewClient(b)
        b.Get("Project/Project.aspx")
        ClickImage(b, "cmdNew")
        Dim entry As Dictionary(Of String, String) = Fields("txtCode", "P700", "txtPhase", "01", "txtName", "Tower", "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Hourly")
        ClickImage(b, "cmdSave", entry)
        Assert.NotNull(SelectTarget(b, "gridProject", "P700:01"))

        ClickImage(b, "cmdNew")
        ClickImage(b, "cmdSave", entry)
        Assert.Contains("duplicate", Alerts(b))

        ClickImage(b, "cmdNew")
        entry("txtCode") = "P701"
        entry("txtName") = ""
        ClickImage(b, "cmdSave", entry)
        Assert.Contains("The following fields are required", Alerts(b))
    End Sub

    <Fact>
    Public Sub A_new_project_shows_in_the_all_projects_group()
        Dim b As Browser = LoggedIn()
        NewClient(b)
        b.Get("Project/Project.aspx")
        ClickImage(b, "cmdNew")
        ClickImage(b, "cmdSave", Fields("txtCode", "P800", "txtPhase", "01", "txtName", "Grouped", "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Hourly"))
        b.Post(Nothing, SelectTarget(b, "gridProject", "P800:01"))
        b.Get("Project/ProjectGroup.aspx")
        Dim allRow As Match = Regex.Match(b.Html, "<tr[^>]*>(?:(?!</tr>).)*>ALL<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline)
        Assert.True(allRow.Success)
        Assert.Matches("<input[^>]*chkSel[^>]*checked", allRow.Value)
    End Sub
    Private Shared Sub NewProject(ByVal b As Browser, ByVal code As String, ByVal name As String)
        NewClient(b)
        b.Get("Project/Project.aspx")
        ClickImage(b, "cmdNew")
        ClickImage(b, "cmdSave", Fields("txtCode", code, "txtPhase", "01", "txtName", name, "txtClientAjax", "C1", "txtMangr", "supervisor", "cmbContractType", "Hourly"))
    End Sub

    <Fact>
    Public Sub A_project_is_edited_and_deleted()
        Dim b As Browser = LoggedIn()
        NewProject(b, "P710", "Old name")
        b.Post(Nothing, SelectTarget(b, "gridProject", "P710:01"))
        ClickImage(b, "cmdUpdate", Fields("txtName", "New name"))
        b.Get("Project/Project.aspx")
        b.Post(Nothing, SelectTarget(b, "gridProject", "P710:01"))
        Assert.Equal("New name", b.FormFields()("txtName"))
        ClickImage(b, "cmdDelete")
        b.Get("Project/Project.aspx")
        Assert.Null(SelectTarget(b, "gridProject", "P710:01"))
    End Sub

    <Fact>
    Public Sub A_project_is_cloned_under_a_new_unique_code()
        Dim b As Browser = LoggedIn()
        NewProject(b, "P720", "Original")
        b.Post(Nothing, SelectTarget(b, "gridProject", "P720:01"))
        b.Get("Project/ProjectClone.aspx")
        ClickImage(b, "cmdSave", Fields("txtCloneCode", "", "txtClonePhase", "01"))
        Assert.Contains("cannot be left blank", Alerts(b))
        ClickImage(b, "cmdSave", Fields("txtCloneCode", "P720", "txtClonePhase", "01"))
        Assert.Contains("duplicate", Alerts(b))
        ClickImage(b, "cmdSave", Fields("txtCloneCode", "P721", "txtClonePhase", "01", "txtCloneDescrpt", "Copy"))
        b.Get("Project/Project.aspx")
        Assert.NotNull(SelectTarget(b, "gridProject", "P721:01"))
    End Sub

    <Fact>
    Public Sub A_journal_note_is_added_to_a_project_and_deleted()
        Dim b As Browser = LoggedIn()
        NewProject(b, "P730", "Journaled")
        b.Get("Project/ProjectJournal.aspx")
        b.Post(Fields("txtProjectID", "P730:01"), "txtProjectID")
        ClickImage(b, "cmdNew")
        ClickImage(b, "cmdSave", Fields("txtNewJournalNote", "Called the client"))
        b.Get("Project/ProjectJournal.aspx")
        b.Post(Fields("txtProjectID", "P730:01"), "txtProjectID")
        Dim row As String = SelectTarget(b, "grdProjectJournal", "Called the client")
        Assert.NotNull(row)
        b.Post(Nothing, row)
        ClickImage(b, "cmdDelete")
        b.Get("Project/ProjectJournal.aspx")
        b.Post(Fields("txtProjectID", "P730:01"), "txtProjectID")
        Assert.Null(SelectTarget(b, "grdProjectJournal", "Called the client"))
    End Sub

    <Fact>
    Public Sub A_budget_is_assigned_to_a_project()
        Dim b As Browser = LoggedIn()
        NewProject(b, "P740", "Budgeted")
        NewBudget(b, "BASGN")
        b.Get("Project/Assign.aspx?VWBY=Budget&SchdlID=BASGN")
        Dim row As Match = Regex.Match(b.Html, "<tr[^>]*>(?:(?!</tr>).)*P740:01(?:(?!</tr>).)*</tr>", RegexOptions.Singleline)
        Dim box As String = Regex.Match(row.Value, "name=""(gridAssignFS\$ctl\d+\$ChkAsn)""").Groups(1).Value
        Assert.NotEqual("", box)
        ClickImage(b, "cmdSaveFS", Fields(box, "on"))
        b.Get("Project/Project.aspx")
        b.Post(Nothing, SelectTarget(b, "gridProject", "P740:01"))
        Assert.Equal("BASGN", b.FormFields()("cmbBudget"))
    End Sub

    <Fact>
    Public Sub An_estimate_converts_to_a_budget_once()
        Dim b As Browser = LoggedIn()
        b.Get("Estimate/NewEstimate.aspx")
        ClickImage(b, "cmdNewOk", Fields("txtID", "EEST", "txtDesc", "estimate"))
        b.Get("Estimate/ConvertEstimateToBudget.aspx?Estimateid=EEST")
        ClickImage(b, "cmdNewOk", Fields("txtBudgetID", "BFROME", "txtBudgetDesc", "from estimate"))
        ClickImage(b, "cmdNewOk", Fields("txtBudgetID", "BFROME", "txtBudgetDesc", "again"))
        Assert.Contains("already exists", Alerts(b))
        b.Get("Budget/Budget.aspx")
        Assert.Contains("BFROME", b.Html)
    End Sub
End Class
