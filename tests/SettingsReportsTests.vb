''' <summary>Settings, users, the event log, management navigators and reports.</summary>
Public Class SettingsReportsTests
    Implements IClassFixture(Of Site)

    Private ReadOnly _site As Site

    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    ''' <summary>A report file in the site's Reports folder (the renderer stand-in does not read it).</summary>
    Private Sub ReportFile(ByVal group As String, ByVal file As String)
        Directory.CreateDirectory(Path.Combine(_site.Root, "Reports", group))
        IO.File.WriteAllText(Path.Combine(_site.Root, "Reports", group, file), "")
    End Sub

    Private Shared Function ViewerTable(ByVal b As Browser) As String
        b.Get("WebiReports/Report_View.aspx")
        Return WebUtility.HtmlDecode(Regex.Match(b.Html, "<table border=""1"">.*?</table>", RegexOptions.Singleline).Value)
    End Function

    <Fact>
    Public Sub The_log_viewer_lists_the_login_and_filters_it_by_module()
        ' Events are only logged when the settings file holds LogEvents=1. The line is appended
        ' only when it is missing, so later runs against the same root do not add it again. It is
        ' written before the login below, so that login can appear in the log.
        Dim ini As String = Path.Combine(_site.Root, "Setting", "BQWEBIS2008.ini")
        ' LoggedInToNewDataFile logs in as SUPERVISOR; the row asserted next is that login, read
        ' back from the log viewer.
        If Not IO.File.ReadAllText(ini).Contains("LogEvents=1") Then IO.File.AppendAllText(ini, "LogEvents=1" & vbCrLf)
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Logviewer/Logviewer.aspx")
        Assert.Matches("<td>SUPERVISOR</td><td>Login</td><td>Logged In</td>", b.Html)
        ' The second argument names the control whose change raises the postback. Switching the
        ' view-by list changes which filter list the next post uses.
        b.Post(Fields("cmbViewBy", "2"), "cmbViewBy")
        b.Post(Fields("cmbAction", "Security"), "cmbAction")
        Assert.DoesNotContain("<td>Logged In</td>", b.Html)
        b.Post(Fields("cmbAction", "Login"), "cmbAction")
        Assert.Contains("<td>Logged In</td>", b.Html)
        ' A day other than today lists nothing of today's log.
        b.Post(Fields("ddFromDay", If(Today.Day = 1, "2", "1")))
        ' The If picks day 2 on the first of the month and day 1 on any other date, so the
        ' from-day never equals today and the login row must drop out.
        Assert.DoesNotContain("<td>Logged In</td>", b.Html)
    End Sub

    <Fact>
    Public Sub A_custom_label_renames_the_navigators_at_once_and_at_the_next_login_until_it_is_reset()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("CustomLabel/CustomLabel.aspx")
        ' The node fields are used twice: once with a caption to update Project > Caption, then
        ' alone to delete that label.
        Dim node As Dictionary(Of String, String) = Fields("hidoprstatus", "0", "lblTableName", "Project", "lblFieldName", "Caption")
        ' Building a new dictionary from node copies it, so txtcaption and cmbDataType are not
        ' added to node. Without the copy, the later lnkDelete post would also carry them.
        b.Post(New Dictionary(Of String, String)(node) From {{"txtcaption", "Job"}, {"cmbDataType", "String"}}, "lnkUpdate")
        Assert.Equal("Data Updated Successfully", b.Text("lblMsg"))
        ' The tree's Project > Caption node now fills the editor with the stored label.
        Assert.Contains("fillCustomLabels(&#39;Job||||String&#39;,&#39;Project||Caption&#39;", b.Html)
        b.Get("SettingsNavigator.aspx")
        ' The same session shows the new label at once, without logging in again.
        Assert.Equal("Job", b.Text("lnkProjectFilter"))
        ' A second Browser with its own login proves the label is stored for the next login, not
        ' just held in b's session. The reports navigator adds " Reports" to it, giving "Job
        ' Reports".
        Dim again As Browser = _site.LoggedIn()
        again.Get("ReportsNavigator.aspx")
        Assert.Equal("Job Reports", again.Text("LinkProject"))
        b.Get("CustomLabel/CustomLabel.aspx")
        ' After the delete, the navigator falls back to the default caption "Project".
        b.Post(node, "lnkDelete")
        b.Get("SettingsNavigator.aspx")
        Assert.Equal("Project", b.Text("lnkProjectFilter"))
    End Sub

    <Fact>
    Public Sub A_user_preference_saved_shows_start_and_stop_times_on_the_timecard()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("TimeExpense/TC1_AJAX.aspx")
        ' Before the preference is saved, the timecard has no start-time list. Saving
        ' chkStartStopTime adds it to the same session's next load.
        Assert.DoesNotContain("ddStartTime", b.Html)
        b.Get("UserPreference.aspx")
        b.Post(Fields("chkStartStopTime", "on"), "lnkSave")
        b.Get("TimeExpense/TC1_AJAX.aspx")
        Assert.Contains("ddStartTime", b.Html)
    End Sub

    <Fact>
    Public Sub Web_and_company_settings_are_saved_and_shown_again()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("WebiSettings.aspx")
        b.Post(Fields("itxtMaxRecords", "250"), "lnkSave")
        b.Get("WebiSettings.aspx")
        ' FormFields reads the value back from the reloaded form, so this shows the 250 was stored
        ' rather than echoed by the post.
        Assert.Equal("250", b.FormFields()("itxtMaxRecords"))
        ' A field code chosen from the list goes into the invoice number format.
        b.Post(Fields("ddAvailableFields", "CLIENT ID", "itxtLastPrintInvoice", "{1000}-"), "ddAvailableFields")
        ' The chosen field name loses its space and is added in square brackets after the text
        ' already in the box: "{1000}-" plus "CLIENT ID" gives "{1000}-[CLIENTID]".
        Assert.Equal("{1000}-[CLIENTID]", b.FormFields()("itxtLastPrintInvoice"))
        b.Get("frmComp.aspx")
        b.Post(Fields("txtCity", "Oslo"), "lnkSave")
        b.Get("frmComp.aspx")
        Assert.Equal("Oslo", b.FormFields()("txtCity"))
    End Sub

    <Fact>
    Public Sub An_invoice_number_format_with_a_name_field_before_its_number_is_saved()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("WebiSettings.aspx")
        b.Post(Fields("ddAvailableFields", "CLIENT Name", "itxtLastPrintInvoice", ""), "ddAvailableFields")
        ' The box starts empty. After the list postback, the page's own value is read back and
        ' "-{1000}" is appended, so the saved format has the name field before the number.
        b.Post(Fields("itxtLastPrintInvoice", b.FormFields()("itxtLastPrintInvoice") & "-{1000}"), "lnkSave")
        ' An empty Alerts string means the save raised no validation message for this layout.
        Assert.Equal("", b.Alerts())
        ' Here the name field is stored in curly braces, as "{CLIENTNAME}", unlike the
        ' square-bracketed field code produced above.
        Assert.Equal("{CLIENTNAME}-{1000}", _site.Scalar("SELECT LastInvNum FROM Miscellaneous"))
        b = _site.LoggedIn()
        b.Get("Billing/ManualInvoice.aspx")
        ' In a new session, the manual invoice proposes the next number. The name part appears as
        ' the text CLIENTNAME, and {1000} steps to 1001.
        Assert.Equal("CLIENTNAME-1001", b.FormFields()("txtInv"))
    End Sub

    <Fact>
    Public Sub Web_settings_saved_in_a_new_session_keep_the_last_project_code()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("WebiSettings.aspx")
        b.Post(Fields("chkAutoIncrProjCode", "on", "txtAutoIncrProjCode", "P{100}"), "lnkSave")
        ' LAST_PROJECTID holds the auto-increment project code pattern as typed.
        Assert.Equal("P{100}", _site.Scalar("SELECT ParamValue FROM BQSTable WHERE ParamName='LAST_PROJECTID'"))
        b = _site.LoggedIn()
        b.Get("WebiSettings.aspx")
        ' A later save from a new session changes only the record limit. LAST_PROJECTID must still
        ' read P{100}, so saving the page must not reset or re-derive it.
        b.Post(Fields("itxtMaxRecords", "300"), "lnkSave")
        Assert.Equal("P{100}", _site.Scalar("SELECT ParamValue FROM BQSTable WHERE ParamName='LAST_PROJECTID'"))
    End Sub

    ''' <summary>105 projects fill the project filter's first page of 100 and part of a second.</summary>
    Private Function ProjectFilterOfTwoPages() As Browser
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' All 105 rows go in through one multi-row INSERT. The "000" format pads the IDs (F001 to
        ' F105) so string order matches numeric order: F100 is the hundredth ID and F101 the
        ' hundred-and-first.
        _site.Execute("INSERT INTO Project(ProjectID, ProjectName, ProjectStatus) VALUES " & String.Join(",", Enumerable.Range(1, 105).Select(Function(i) "('F" & i.ToString("000") & "','x','Active')")))
        b.Get("FilterPageProjectBI.aspx")
        Return b
    End Function

    Private Shared Sub NextProjectFilterPage(ByVal b As Browser)
        ' The pager link whose text is "&gt;" is found, and its postback target, of the form
        ' gridProject$ctlNN$ctlNN, is posted with no extra fields. If the grid shows no such link,
        ' the target posted is an empty string.
        b.Post(Nothing, Regex.Match(b.Html, "__doPostBack\(&#39;(gridProject\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">&gt;<").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub The_project_filter_pages_by_the_hundred_projects_it_reads()
        Dim b As Browser = ProjectFilterOfTwoPages()
        ' CheckBoxName finds the checkbox in the row showing F100. NotNull shows that F100 is
        ' listed on the first page and F101, after paging, on the second.
        Assert.NotNull(b.CheckBoxName("gridProject", "chkProj", "F100"))
        NextProjectFilterPage(b)
        Assert.NotNull(b.CheckBoxName("gridProject", "chkProj", "F101"))
    End Sub

    <Fact>
    Public Sub Saving_project_filters_keeps_those_ticked_on_a_page_not_opened_this_time()
        Dim b As Browser = ProjectFilterOfTwoPages()
        NextProjectFilterPage(b)
        ' F105 is ticked and saved while page two is open.
        b.Post(Fields(b.CheckBoxName("gridProject", "chkProj", "F105"), "on"), "lnkSaveProjFilters")
        b.Get("FilterPageProjectBI.aspx")
        ' The page is reopened and only F002 on page one is ticked and saved; page two is never
        ' opened in this session.
        b.Post(Fields(b.CheckBoxName("gridProject", "chkProj", "F002"), "on"), "lnkSaveProjFilters")
        b.Get("FilterPageProjectBI.aspx")
        NextProjectFilterPage(b)
        ' F105's box must still render as checked. Saving page one's ticks must keep stored
        ' filters from pages not visited, rather than replace the whole list with what was seen.
        Assert.Matches("name=""" & Regex.Escape(b.CheckBoxName("gridProject", "chkProj", "F105")) & """[^>]*checked", b.Html)
    End Sub

    <Fact>
    Public Sub Project_filters_ticked_only_on_the_second_page_are_saved_as_a_list_the_manual_invoice_reads()
        Dim b As Browser = ProjectFilterOfTwoPages()
        NextProjectFilterPage(b)
        b.Post(Fields(b.CheckBoxName("gridProject", "chkProj", "F105"), "on"), "lnkSaveProjFilters")
        ' The filter is stored as a quoted ID list, here the single item 'F105'.
        Assert.Equal("'F105'", _site.Scalar("SELECT ParamValue FROM BQSTable WHERE ParamName='DRARARA_SUPERVISOR_PROJ_FILTERS'").ToString())
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Fields("chkFilters", "on"), "chkFilters")
        ' Applying the filters on the manual invoice reads that stored list. The empty Alerts
        ' string shows it was read back without an error message.
        Assert.Equal("", b.Alerts())
    End Sub

    <Fact>
    Public Sub A_project_ticked_on_the_second_page_after_a_sort_on_the_eleventh_is_saved()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' There are 1010 IDs padded to four digits, F0001 to F1010, which makes eleven pages of
        ' 100, the last holding 10.
        _site.Execute("INSERT INTO Project(ProjectID, ProjectName, ProjectStatus) VALUES " & String.Join(",", Enumerable.Range(1, 1010).Select(Function(i) "('F" & i.ToString("0000") & "','x','Active')")))
        b.Get("FilterPageProjectBI.aspx")
        For i As Integer = 1 To 10
            ' Ten next-page clicks move from page index 0 to index 10, the eleventh page.
            NextProjectFilterPage(b)
        Next
        ' A sort starts the list of pages seen anew; page index 1 is then opened after index 10.
        b.Post(Nothing, Regex.Match(b.Html, "__doPostBack\(&#39;(gridProject\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">Project ID<").Groups(1).Value)
        For i As Integer = 1 To 9
            ' Nine previous-page clicks step from index 10 to index 1. Going by the existing
            ' comment, the sort leaves the grid on index 10, so page one is never reopened on the
            ' way.
            b.Post(Nothing, Regex.Match(b.Html, "__doPostBack\(&#39;(gridProject\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">&lt;<").Groups(1).Value)
        Next
        ' F0150 falls within IDs 101 to 200, so it is on page index 1, assuming the Project ID
        ' sort is ascending.
        b.Post(Fields(b.CheckBoxName("gridProject", "chkProj", "F0150"), "on"), "lnkSaveProjFilters")
        ' Contains is used because the stored list may hold other IDs besides 'F0150'.
        Assert.Contains("'F0150'", _site.Scalar("SELECT ParamValue FROM BQSTable WHERE ParamName='DRARARA_SUPERVISOR_PROJ_FILTERS'").ToString())
    End Sub

    <Fact>
    Public Sub An_employee_is_made_a_web_user_and_removed_again()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' Two employees are saved so the check below can tell a tick on one row from ticks on
        ' every row.
        For Each id As String In {"E100", "E101"}
            b.Get("Employee/Employee.aspx")
            b.Post(Fields("txtEmpID", id, "txtEmpFName", "Bob", "txtEmpLName", "Stone", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        Next
        b.Get("UserManagement.aspx")
        Dim box As String = b.CheckBoxName("igridWebUsers", "ichkWebUsers", "E100")
        b.Post(Fields(box, "on"), "ilnkbtnSave")
        b.Get("UserManagement.aspx")
        ' Only E100's own row is ticked, and every row's tick is checked against the free licences.
        Assert.True(b.FormFields().ContainsKey(box))
        Assert.False(b.FormFields().ContainsKey(b.CheckBoxName("igridWebUsers", "ichkWebUsers", "E101")))
        ' Both rows, ticked or not, carry the chkWebUser onclick handler, so the count is 2.
        Assert.Equal(2, Regex.Matches(b.Html, "name=""igridWebUsers\$ctl\d+\$ichkWebUsers""[^>]*onclick=""javascript:chkWebUser\(").Count)
        ' Posting the box with an empty value unticks it, and the save removes the web-user right.
        b.Post(Fields(box, ""), "ilnkbtnSave")
        b.Get("UserManagement.aspx")
        Assert.False(b.FormFields().ContainsKey(box))
    End Sub

    <Fact>
    Public Sub The_management_explorer_opens_the_page_of_its_tab()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ManagementNavExplorer.aspx?tabname=pnlTabSFS")
        ' The explorer emits a startup script that calls showManagementExpPages with the link ID
        ' and the page to load. The regex takes that page path for the pnlTabSFS tab.
        Dim page As String = Regex.Match(b.Html, "showManagementExpPages\('lnkSFS','([^']*)'\);</script>").Groups(1).Value
        Assert.Equal("FeeSchedule/ServiceFeeSchedule.aspx", page)
        b.Get(page)
        ' Fetching the path shows it resolves to a real page containing the FSID field.
        Assert.Contains("id=""FSID""", b.Html)
    End Sub

    <Fact>
    Public Sub A_report_chosen_in_the_report_selection_is_viewed_with_the_users_query()
        ' The file must exist before the page loads, since the tree lists it under the Project
        ' group.
        ReportFile("Project", "Project List.rpt")
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("WebiReports/MoreReports.aspx")
        ' Top-level group nodes post "sel|0_N". The regex picks the N whose label is Project.
        Dim group As String = Regex.Match(b.Html, "sel\|(0_\d+)&#39;\)""[^>]*>Project<").Groups(1).Value
        ' The "ec|" argument expands the group so that its report nodes are rendered.
        b.Post(Fields("__EVENTARGUMENT", "ec|" & group), "tv")
        ' A report node's ID is its group's ID followed by "_N".
        Dim report As String = Regex.Match(b.Html, "sel\|(" & group & "_\d+)&#39;\)""[^>]*>Project List.rpt<").Groups(1).Value
        b.Post(Fields("__EVENTARGUMENT", "sel|" & report), "tv")
        Assert.Equal("\Project\Project List.rpt", b.Text("lblReportName"))
        b.Post(Fields("txtQuery", "{Project.ProjectID} = 'P1'"), "lnkViewReport")
        ' The viewer is opened by client script, so only the window.open call is checked in this
        ' response. The table itself is fetched separately through ViewerTable.
        Assert.Contains("window.open('Report_View.aspx'", b.Html)
        Dim table As String = ViewerTable(b)
        Assert.Contains("Reports\Project\Project List.rpt</td>", table)
        ' The query typed in txtQuery reaches the viewer wrapped in parentheses.
        Assert.Contains("<th>Selection formula</th><td>({Project.ProjectID} = 'P1')</td>", table)
        ' Opened again, the page shows the report chosen last time when it is chosen again.
        b.Get("WebiReports/MoreReports.aspx")
        b.Post(Fields("__EVENTARGUMENT", "ec|" & group), "tv")
        b.Post(Fields("__EVENTARGUMENT", "sel|" & report), "tv")
        Assert.Equal("\Project\Project List.rpt", b.Text("lblReportName"))
    End Sub

    <Fact>
    Public Sub A_reports_navigator_link_opens_its_report_in_the_viewer_or_says_that_its_file_is_missing()
        ' Only the billing analysis file is created. Cash Receipt Journal.rpt is left absent, so
        ' its link must fail.
        ReportFile("Project", "Project Manager Billing Analysis.rpt")
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ReportsNavigator.aspx")
        b.Post(Nothing, "LinkPMBilling")
        Assert.Contains("window.open('WebiReports/Report_View.aspx'", b.Html)
        Assert.Contains("Reports\Project\Project Manager Billing Analysis.rpt</td>", ViewerTable(b))
        b.Get("ReportsNavigator.aspx")
        b.Post(Nothing, "LinkCashReceipt")
        ' The alert text carries literal backslash-n sequences, which is why the pattern escapes
        ' them as \\n.
        Assert.Matches("could not locate the following file\\n\\n.*Cash Receipt Journal.rpt\\n", b.Alerts())
        ' When the file is missing, no viewer window is opened.
        Assert.DoesNotContain("Report_View.aspx", b.Html)
    End Sub
    <Fact>
    Public Sub A_report_file_browsed_from_the_report_list_is_kept_by_its_name_and_found_in_its_group_folder()
        ReportFile("Billing", "Browsed.rpt")
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ReportList/ReportList.aspx")
        ' The browse link opens Resources.aspx with the name of the textbox it should fill. That
        ' name is captured here rather than assumed.
        Dim box As String = Regex.Match(b.Html, "window.open\(&#39;Resources.aspx\?reqtextbxName=(\w+)&#39;").Groups(1).Value
        Assert.Contains("id=""" & box & """", b.Html)
        b.Get("ReportList/Resources.aspx?reqtextbxName=" & box)
        ' Each resource entry sets the named box's value and closes the window. The visible label
        ' is "Billing\Browsed.rpt", but the value set is only the file name.
        Dim chosen As String = Regex.Match(b.Html, "getElementById\(&#39;" & box & "&#39;\).value=&#39;([^&]*)&#39;;window.close\(\);"">Billing\\Browsed.rpt<").Groups(1).Value
        Assert.Equal("Browsed.rpt", chosen)
        b.Get("ReportList/ReportList.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtReportName", "Expense Fee Schedule Report", box, chosen, "txtGroupName", "Billing"), "lnkSave")
        ' Only the bare file name is kept, "Browsed.rpt", without its group folder.
        Assert.Equal("Browsed.rpt", _site.Scalar("SELECT ReportFileName FROM ReportList WHERE ReportName='Expense Fee Schedule Report'"))
        ' The next report is not taken for the browsed one.
        b.Post(Fields("txtReportName", "Typed Report", "txtReportFile", "Typed.rpt"), "lnkSave")
        Assert.Contains("<td>Typed Report</td>", b.Html)
        b.Get("ManagementNavigator.aspx")
        b.Post(Nothing, "lnkrptEFS")
        ' The dots match any path separator. The viewer finds the file under Reports\Billing from
        ' the group saved with the report, not from the stored name.
        Assert.Matches("Reports.Billing.Browsed.rpt</td>", ViewerTable(b))
    End Sub

    <Fact>
    Public Sub Report_security_denies_an_employee_a_listed_report_and_allows_it_again()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ReportList/ReportList.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtReportName", "Service Fee Schedule Report", "txtReportFile", "Service Fee Schedule.rpt", "txtGroupName", "Management"), "lnkSave")
        b.Get("ReportList/ReportSecurity.aspx?VWBY=E100")
        ' The first row already checked in E100's report security is taken. NotEqual confirms such
        ' a row exists before it is toggled.
        Dim box As String = Regex.Match(b.Html, "name=""(gridReportSecurity\$ctl\d+\$ChkAsn)"" checked=""checked""").Groups(1).Value
        Assert.NotEqual("", box)
        ' Saving with the box cleared denies that report. The reload shows the box unchecked, and
        ' ticking it again restores access.
        b.Post(Fields(box, ""), "lnkSave")
        b.Get("ReportList/ReportSecurity.aspx?VWBY=E100")
        Assert.False(b.FormFields().ContainsKey(box))
        b.Post(Fields(box, "on"), "lnkSave")
        b.Get("ReportList/ReportSecurity.aspx?VWBY=E100")
        Assert.True(b.FormFields().ContainsKey(box))
    End Sub

    <Fact>
    Public Sub Global_settings_are_saved_and_shown_again_and_refuse_an_invoice_number_without_braces()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("GlobalSettings.aspx")
        b.Post(Fields("itxtLastPrintInvoice", "INV-1001"), "lnkSave")
        ' The numeric part of the invoice number must be in curly braces, so "INV-1001" is refused
        ' with this alert.
        Assert.Contains("Please enclose the numerical part in curly brackets.", b.Alerts())
        ' A valid "{1001}" lets the same save also store itxtDateEntOlder, which the reload shows.
        b.Post(Fields("itxtLastPrintInvoice", "{1001}", "itxtDateEntOlder", "30"), "lnkSave")
        b.Get("GlobalSettings.aspx")
        Assert.Equal("30", b.FormFields()("itxtDateEntOlder"))
    End Sub

    <Fact>
    Public Sub A_report_listed_in_the_report_list_opens_in_the_viewer_from_its_page()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ReportList/ReportList.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtReportName", "X", "txtReportFile", ""), "lnkSave")
        ' Saving with an empty file name is refused before anything is stored.
        Assert.Contains("ReportFile Name is a required field", b.Alerts())
        b.Post(Fields("txtReportName", "Service Fee Schedule Report", "txtReportFile", "Service Fee Schedule.rpt", "txtGroupName", "Management"), "lnkSave")
        Assert.Contains("<td>Service Fee Schedule Report</td>", b.Html)
        b.Get("ManagementNavigator.aspx")
        b.Post(Nothing, "lnkrptSFS")
        Assert.Contains("WebiReports/Report_View.aspx", b.Html)
        b.Get("WebiReports/Report_View.aspx")
        Assert.Contains("<th>Report</th>", b.Html)
        ' This report has no group folder in the path asserted, unlike the browsed report above.
        Assert.Contains("Reports\Service Fee Schedule.rpt", b.Html)
    End Sub

    <Fact>
    Public Sub The_management_navigators_log_out_image_logs_out_through_the_client_script()
        Dim b As Browser = _site.LoggedIn()
        b.Get("ManagementNavigator.aspx")
        ' Only the markup is checked: the image calls LogoutNavigator in client script rather than
        ' posting back.
        Assert.Matches("id=""ImgLogOut""[^>]*onclick=""javascript:LogoutNavigator\(\)", b.Html)
    End Sub

    <Fact>
    Public Sub Applying_time_entry_auto_posting_with_its_box_cleared_leaves_pending_time_unposted()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' One pending time entry is added, with TEPosted not given in the insert.
        _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "SUPERVISOR", "TEDate", Today, "TEHours", 1, "TEDescription", "Pending")
        b.Get("GlobalSettings.aspx")
        ' The auto-approve box is left as loaded, and applying it must still report success.
        b.ClickImage("cmdApplyAutoApproveTE")
        Assert.Contains("Update was successful!", b.Alerts())
        ' With the box not ticked, applying must not post the pending entry, so TEPosted stays 0.
        Assert.Equal("0", _site.Scalar("SELECT TEPosted FROM TimeEntry WHERE TEDescription = 'Pending'").ToString())
    End Sub

    <Fact>
    Public Sub Global_settings_refuse_a_request_without_a_login()
        Dim b As Browser = _site.Browser()
        ' A Browser that has not logged in gets the session-expired text instead of the settings
        ' form. The missing lnkSave shows that no form was rendered.
        Dim html As String = b.Get("GlobalSettings.aspx")
        Assert.Contains("Session has been expired", html)
        Assert.DoesNotContain("lnkSave", html)
    End Sub

    <Fact>
    Public Sub The_report_viewer_shows_the_error_screen_when_the_report_cannot_be_opened()
        Dim b As Browser = _site.Browser()
        ' With no report handed to the viewer in this fresh session, the page shows its error
        ' screen instead of the report table.
        Dim html As String = b.Get("WebiReports/Report_View.aspx")
        Assert.Contains("Page Error", html)
        Assert.DoesNotContain("<th>Selection formula</th>", html)
    End Sub
    <Fact>
    Public Sub A_flag_ticked_off_in_the_security_editor_disables_its_navigator_at_the_employees_next_login()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E200", "txtEmpFName", "Ann", "txtEmpLName", "Lee", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Get("UserManagement.aspx")
        ' The first web-user checkbox on the page is ticked, which gives E200 a SecurityTable row
        ' for module 0.
        b.Post(Fields(Regex.Match(b.Html, "name=""(igridWebUsers\$ctl\d+\$ichkWebUsers)""").Groups(1).Value, "on"), "ilnkbtnSave")
        Dim general As String = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID='E200'"
        ' Module 0's Settings is a pipe-separated string whose first field is the password. It is
        ' kept to check that the page never shows it and that the save leaves it intact.
        Dim password As String = CStr(_site.Scalar(general)).Split("|"c)(0)
        b.Get("Security/FrmSecurity.aspx")
        b.Post(Fields("ddlEmployee", "SUPERVISOR"), "ddlEmployee")
        ' SUPERVISOR is edited and saved first. Switching to E200 afterwards shows that the editor
        ' reloads the chosen employee's flags.
        b.Click("cmdSave", Fields("rptModules$ctl00$chkFlags$0", "on"))
        b.Post(Fields("ddlEmployee", "E200"), "ddlEmployee")
        ' The stored password must not appear anywhere in the editor's HTML.
        Assert.DoesNotContain(password, b.Html)
        b.Click("cmdSave", Fields("rptModules$ctl00$chkFlags$6", ""))
        ' The client flag (ToolbarButtons.CLIENT) is off; the password field is kept as stored.
        Assert.Matches("^" & password & "\|(\d\|){6}0\|", CStr(_site.Scalar(general)))
        b.Get("NSS.aspx")
        Assert.EndsWith("E200", b.Text("lbl_three"))
        Dim employee As Browser = _site.Browser()
        employee.Get("default.aspx")
        ' E200 logs in with a password equal to its ID, in a separate Browser so that SUPERVISOR's
        ' session is untouched.
        employee.Click("cmdOK", Fields("txtID", "E200", "txtPW", "E200"))
        Assert.Contains("Security ON", employee.Html)
        employee.Get("ListNavigator.aspx")
        ' Only the client icon is rendered disabled; the employee icon, whose flag was not
        ' cleared, stays enabled.
        Assert.Matches("id=""imgClient""[^>]*aspNetDisabled", employee.Html)
        Assert.DoesNotMatch("id=""imgEmployee""[^>]*aspNetDisabled", employee.Html)
    End Sub

    <Fact>
    Public Sub Each_browse_button_of_global_settings_opens_the_file_list_for_its_own_box()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("GlobalSettings.aspx")
        ' For each browse image, the textbox named in its folderlist URL is collected.
        Dim boxes As List(Of String) = Regex.Matches(b.Html, "<img[^>]*id=""cmdBrowse\w+""[^>]*folderlist.aspx\?frm=GlobalSettings&amp;txtBox=(\w+)&").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        ' The number of distinct target boxes must equal the number of browse images, so no two
        ' buttons fill the same box.
        Assert.Equal(Regex.Matches(b.Html, "<img[^>]*id=""cmdBrowse").Count, boxes.Distinct().Count())
        ' Each collected name must belong to an input on the same page.
        Assert.All(boxes, Sub(box) Assert.Matches("<input[^>]*id=""" & box & """", b.Html))
    End Sub

    <Fact>
    Public Sub An_employees_security_settings_are_saved_as_a_named_template()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Employee/Employee.aspx")
        b.Post(Fields("txtEmpID", "E300", "txtEmpFName", "Cy", "txtEmpLName", "Ng", "txtEmpBR", "100", "txtEmpCR", "50"), "lnkSave")
        b.Get("UserManagement.aspx")
        b.Post(Fields(Regex.Match(b.Html, "name=""(igridWebUsers\$ctl\d+\$ichkWebUsers)""").Groups(1).Value, "on"), "ilnkbtnSave")
        b.Get("Security/FrmSecurity.aspx")
        b.Post(Fields("ddlEmployee", "E300"), "ddlEmployee")
        b.Get("NSS.aspx")
        ' Saving under the template name "Custom" copies E300's security rows.
        b.Post(Fields("cmdTemplate", "Custom"), "lnkSave")
        ' Rows are compared module by module, in ModuleID order, so the template must hold exactly
        ' the same settings string for each module.
        Assert.Equal(_site.Rows("SELECT ModuleID, Settings FROM SecurityTable WHERE EmployeeID='E300' ORDER BY ModuleID"),
                     _site.Rows("SELECT ModuleID, Settings FROM EmpSecurityTemplate WHERE SettingName='Custom' ORDER BY ModuleID"))
    End Sub

    <Fact>
    Public Sub Printing_a_bill_or_an_invoice_hands_the_viewer_that_document()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        _site.Insert("Client", "ClientID", "CPR", "ClientCompany", "Print Co", "Status", -1)
        _site.Insert("Project", "ProjectID", "PPR", "ProjectName", "Print job", "ClientID", "CPR", "ProjectConType", "T&E", "EmployeeID", "SUPERVISOR", "Status", -1, "ProjectStatus", "Active")
        _site.Insert("Activity", "ActivityID", "A1", "ActivityDescription", "Design")
        ' The billable entry is marked posted, which puts project PPR into the bill review.
        _site.Insert("TimeEntry", "TEID", Guid.NewGuid().ToString(), "EmployeeID", "SUPERVISOR", "ProjectID", "PPR", "ActivityID", "A1", "TEDate", Today, "TEHours", 2, "TEBillRate", 50, "WUD", 1, "TEBillStatus", "L", "TEBill", -1, "TEPosted", -1)
        Dim id As String = Guid.NewGuid().ToString()
        ' The transaction ID is kept so the invoice print can be checked against it below.
        _site.Insert("TransactionTable", "TransactionID", id, "TransactionInvNum", "8001", "ProjectID", "PPR", "ClientID", "CPR", "InvoiceDate", Today, "TransactionDate", Today, "TransactionInvBillAmt", 100, "TransactionInvSendBillFlag", "L", "CurrentMultiplier", 1, "EmployeeID", "SUPERVISOR")
        b.Get("Billing/BReview.aspx")
        b.Post(Fields("txtFrom", "CPR", "txtTo", "CPR"), "lnkRefresh")
        b.SelectRow("gridBR")
        b.Post(Nothing, "lnkPrint")
        ' The bill print is filtered by project, with no parentheses around the formula.
        Assert.Contains("<th>Selection formula</th><td>{Project.ProjectID} = 'PPR'</td>", ViewerTable(b))
        b.Get("Billing/InvReview.aspx")
        b.Post(Fields("chkProj", "on", "txtProj", "PPR"), "lnkRefresh")
        b.SelectRow("gridIR", "PPR")
        b.Post(Nothing, "lnkPrint")
        ' The invoice print is filtered by the chosen transaction's ID instead.
        Assert.Contains("<th>Selection formula</th><td>{TransactionTable.TransactionID} = '" & id & "'</td>", ViewerTable(b))
    End Sub

    <Fact>
    Public Sub A_fixed_fee_invoice_prints_with_the_fixed_invoice_template_of_its_folder()
        Directory.CreateDirectory(Path.Combine(_site.Root, "Invoices", "Fixed Invoices"))
        ' An empty template file is enough: only its location in Invoices\Fixed Invoices is
        ' checked.
        IO.File.WriteAllText(Path.Combine(_site.Root, "Invoices", "Fixed Invoices", "Fixed Invoice.rpc"), "")
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' A standard invoice type with a file name still kept from an earlier custom choice.
        _site.Insert("Client", "ClientID", "CFX", "ClientCompany", "Fixed Co", "Status", -1)
        _site.Insert("Project", "ProjectID", "PFX", "ProjectName", "Fixed job", "ClientID", "CFX", "ProjectConType", "Fixed", "EmployeeID", "SUPERVISOR", "Status", -1, "ProjectStatus", "Active", "ProjectInvoiceType", "Standard", "ProjectInvoiceFile", "Old Custom.rpc")
        _site.Insert("TransactionTable", "TransactionID", Guid.NewGuid().ToString(), "TransactionInvNum", "8101", "ProjectID", "PFX", "ClientID", "CFX", "InvoiceDate", Today, "TransactionDate", Today, "TransactionInvBillAmt", 500, "TransactionInvSendBillFlag", "L", "CurrentMultiplier", 1, "EmployeeID", "SUPERVISOR")
        b.Get("Billing/InvReview.aspx")
        b.Post(Fields("chkProj", "on", "txtProj", "PFX"), "lnkRefresh")
        b.SelectRow("gridIR", "PFX")
        b.Post(Nothing, "lnkPrint")
        ' The fixed-fee project gets Fixed Invoice.rpc from its folder, not the leftover Old
        ' Custom.rpc in ProjectInvoiceFile.
        Assert.Matches("<th>Report</th><td>[^<]*Invoices.Fixed Invoices.Fixed Invoice.rpc</td>", ViewerTable(b))
    End Sub

    <Fact>
    Public Sub Updating_a_report_that_another_user_deleted_says_it_was_not_updated()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ReportList/ReportList.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtReportName", "Gone Report", "txtReportFile", "Gone.rpt", "txtGroupName", "Billing"), "lnkSave")
        ' The first update renames the selected row and raises no alert.
        b.SelectRow("gridReportList", "Gone Report")
        b.Post(Fields("txtReportName", "Gone Report 2"), "lnkUpdate")
        Assert.Equal("", b.Alerts())
        ' Assert.Equal also compares types, so the expected count is written as a Long to match
        ' the boxed value returned.
        Assert.Equal(1L, _site.Scalar("SELECT COUNT(*) FROM ReportList WHERE ReportName = 'Gone Report 2'"))
        _site.Execute("DELETE FROM ReportList WHERE ReportName = 'Gone Report 2'")
        ' The row is deleted directly in the database behind the page. The next update finds
        ' nothing to change and must say so rather than fail silently.
        b.Post(Fields("txtReportName", "Renamed Report"), "lnkUpdate")
        Assert.Contains("The report was not updated.", b.Alerts())
    End Sub

End Class
