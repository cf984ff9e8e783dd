''' <summary>Codes, groups and fee schedules (issue 8); settings, users, management and reports (issue 9).</summary>
Public Class AdminTests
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

    ''' <summary>A new data file of its own, logged in as supervisor.</summary>
    Private Function LoggedIn() As Browser
        Dim b As Browser = _site.Browser()
        b.Get("")
        b.Get("Admin/frmStartupOptions.aspx?ReturnURL=" & _site.BaseUrl & "default.aspx&ReturnPath=" & _site.Root & "&OpenAs=NEW")
        b.Click("cmdOK")
        Dim name As String = Guid.NewGuid().ToString("N")
        b.Click("cmdOK", F("txtCompanyName", "Admin Co", "txtDatabaseName", (_site.Root & "/data/" & name & "/" & name & ".mdb").Replace("/", "\")))
        b.Click("cmdOK", F("txtID", "supervisor", "txtPW", "supervisor"))
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Return b
    End Function

    ''' <summary>Clicks an image button (its x and y are posted), with the given fields changed.</summary>
    Private Shared Sub ClickImage(ByVal b As Browser, ByVal name As String, ParamArray kv() As String)
        Dim d As Dictionary(Of String, String) = F(kv)
        d(name & ".x") = "1"
        d(name & ".y") = "1"
        b.Post(d)
    End Sub

    ''' <summary>Selects the grid row that shows the given text (its select link's postback).</summary>
    Private Shared Sub SelectRow(ByVal b As Browser, ByVal grid As String, ByVal text As String)
        For Each row As Match In Regex.Matches(b.Html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            If row.Value.Contains(">" & text & "<") Then
                Dim m As Match = Regex.Match(row.Value, "__doPostBack\(&#39;(" & grid & "\$[^&]*)&#39;")
                If m.Success Then
                    b.Post(Nothing, m.Groups(1).Value)
                    Return
                End If
            End If
        Next
        Throw New Xunit.Sdk.XunitException("no row showing " & text & " in " & grid)
    End Sub

    Private Shared Function Alerts(ByVal b As Browser) As String
        Return String.Join("|", Regex.Matches(b.Html, "alert\s*\('([^']*)'").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    Private Shared ReadOnly Rates() As String = {"txtactrat1", "0", "txtactrat2", "0", "txtactrate3", "0", "txtminhrs", "0", "txtactcostrate", "50", "txtactbillrate", "120", "txtactotbillrate", "0"}

    <Fact>
    Public Sub An_activity_code_is_added_changed_and_deleted()
        Dim b As Browser = LoggedIn()
        b.Get("Activity/ActivityCodes.aspx")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", Rates.Concat({"txtactcode", "ENG", "txtactsub", "02", "txtactdesc", "Engineering"}).ToArray())
        Assert.Contains("<td>ENG:02</td>", b.Html)
        SelectRow(b, "gridActivity", "ENG:02")
        ClickImage(b, "cmdUpdate", Rates.Concat({"txtactdesc", "Engineering design"}).ToArray())
        Assert.Contains("<td>Engineering design</td>", b.Html)
        SelectRow(b, "gridActivity", "ENG:02")
        ClickImage(b, "cmdDelete")
        Assert.DoesNotContain("<td>ENG:02</td>", b.Html)
    End Sub

    <Fact>
    Public Sub An_activity_code_needs_code_and_description_and_may_not_repeat_nor_delete_a_standard_code()
        Dim b As Browser = LoggedIn()
        b.Get("Activity/ActivityCodes.aspx")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtactcode", "", "txtactdesc", "")
        Assert.Contains("Activity Code and Description are required fields.", Alerts(b))
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", Rates.Concat({"txtactcode", "GEN", "txtactsub", "COMP", "txtactdesc", "Again"}).ToArray())
        Assert.Contains("ID already exists.", b.Html)
        SelectRow(b, "gridActivity", "GEN:COMP")
        ClickImage(b, "cmdDelete")
        Assert.Contains("Activity and cannot be deleted", Alerts(b))
    End Sub

    <Fact>
    Public Sub An_activity_joins_a_group_made_on_the_groups_page()
        Dim b As Browser = LoggedIn()
        b.Get("Groups.aspx?VWBY=Activity")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtGrpID", "DESIGN", "txtGrpName", "Design group")
        Assert.Contains("<td>DESIGN</td>", b.Html)
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtGrpID", "DESIGN", "txtGrpName", "Again")
        Assert.Contains("Group already exists.", Alerts(b))
        b.Get("Activity/ActivityCodes.aspx")
        SelectRow(b, "gridActivity", "GEN:COMP")
        b.Get("Activity/ActivityGroup.aspx")
        ' The code finds each row's box by the grid's own numbering: the DESIGN row is the second item.
        ClickImage(b, "cmdSave", "gridActGrp$ctl03$chkSel", "on")
        b.Get("Activity/ActivityGroup.aspx")
        Assert.Matches("name=""gridActGrp\$ctl03\$chkSel"" checked=""checked""", b.Html)
    End Sub

    <Fact>
    Public Sub An_expense_fee_schedule_is_created_and_given_an_entry()
        Dim b As Browser = LoggedIn()
        b.Get("ExpenseCode.aspx")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtExpCode", "MIL", "txtExpSub", "01", "txtExpDesc", "Mileage", "txtExpCost", "0.5", "txtExpMark", "10", "ddExpenseType", "0")
        Assert.Contains("<td>MIL:01</td>", b.Html)
        b.Get("FeeSchedule/ExpenseFeeSchedule.aspx")
        b.Get("FeeSchedule/AddNewEFS.aspx")
        ClickImage(b, "img_Nsave", "txtNewScheduleID", "EFS1", "txtNewScheduleDesc", "Standard expenses")
        b.Get("FeeSchedule/AddNewEFS.aspx")
        ClickImage(b, "img_Nsave", "txtNewScheduleID", "EFS1")
        Assert.Contains("Duplicate Schedule ID.", Alerts(b))
        b.Get("FeeSchedule/ExpenseFeeSchedule.aspx")
        Assert.Contains("<option selected=""selected"" value=""EFS1"">", b.Html)
        ClickImage(b, "cmdNew")
        ClickImage(b, "cmdSave", "txtEmp", "SUPERVISOR", "txtExp", "MIL:01", "txtcost", "0.6", "txtMarkup", "15", "txttax1", "0", "txttax2", "0", "txttax3", "0")
        Assert.Contains("<td>MIL:01</td>", b.Html)
        Assert.Contains("<td>0.6</td>", b.Html)
        SelectRow(b, "grdExpenseFeeSchedule", "MIL:01")
        b.Post(F("txtcost", "0.7"), "lnkUpdate")
        Assert.Contains("<td>0.7</td>", b.Html)
    End Sub

    <Fact>
    Public Sub An_account_added_to_the_chart_of_accounts_is_offered_to_activity_codes_and_may_not_repeat()
        Dim b As Browser = LoggedIn()
        b.Get("ChartofAccounts/ChartofAccounts.aspx")
        b.Post(Nothing, "LnkNew")
        b.Post(F("DDAcctype", "10", "txtaccno", "4000", "txtaccname", "Fees", "cmbMonth", "1", "cmbDay", "1", "cmbYear", "2026"), "lnkSave")
        b.Post(Nothing, "LnkNew")
        b.Post(F("DDAcctype", "10", "txtaccno", "4000", "txtaccname", "Again"), "lnkSave")
        Assert.Contains("Account No. already exists.", Alerts(b))
        b.Get("Activity/ActivityCodes.aspx")
        Assert.Contains("<option value=""4000"">Fees || Income</option>", b.Html)
    End Sub

    <Fact>
    Public Sub An_account_is_renamed_and_deleted_but_not_while_it_has_sub_accounts()
        Dim b As Browser = LoggedIn()
        b.Get("ChartofAccounts/ChartofAccounts.aspx")
        b.Post(F("DDAcctype", "10", "txtaccno", "4000", "txtaccname", "Fees"), "lnkSave")
        b.Post(F("DDAcctype", "0"), "DDAcctype")
        b.Post(F("DDAcctype", "10"), "DDAcctype")
        b.Post(F("txtaccno", "4100", "txtaccname", "Design fees", "DDSubAcctOf", "4000"), "lnkSave")
        SelectNode(b, "4000 (")
        b.Post(F("txtaccname", "Fee income"), "lnkUpdate")
        Assert.Contains(">4000 ( Fee income ) <", b.Html)
        SelectNode(b, "4000 (")
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("Cannot delete Account because Of Assocaited sub-accounts.", Alerts(b))
        SelectNode(b, "4100 (")
        b.Post(Nothing, "lnkDelete")
        Assert.DoesNotContain("Design fees", b.Html)
        Assert.Contains("Fee income", b.Html)
    End Sub

    ''' <summary>Selects the chart of accounts tree node whose text starts so (its select postback).</summary>
    Private Shared Sub SelectNode(ByVal b As Browser, ByVal text As String)
        Dim m As Match = Regex.Match(b.Html, "__doPostBack\(&#39;TreeView1&#39;,&#39;([^&]*)&#39;\)[^>]*>" & Regex.Escape(text))
        Assert.True(m.Success, "no node " & text)
        b.Post(F("__EVENTARGUMENT", m.Groups(1).Value), "TreeView1")
    End Sub

    <Fact>
    Public Sub A_group_is_renamed_and_deleted_but_the_group_ALL_cannot_be_selected()
        Dim b As Browser = LoggedIn()
        b.Get("Groups.aspx?VWBY=Client")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtGrpID", "KEY", "txtGrpName", "Key clients")
        SelectRow(b, "gridGrps", "KEY")
        b.Post(F("txtGrpName", "Key accounts"), "lnkUpdate")
        Assert.Contains("<td>Key accounts</td>", b.Html)
        SelectRow(b, "gridGrps", "KEY")
        b.Post(Nothing, "lnkDelete")
        Assert.DoesNotContain("<td>KEY</td>", b.Html)
        b.Get("Groups.aspx?VWBY=Activity")
        Assert.Contains("<td class=""aspNetDisabled"">ALL</td>", b.Html)
    End Sub

    <Fact>
    Public Sub An_expense_code_is_added_changed_deleted_and_needs_code_and_description()
        Dim b As Browser = LoggedIn()
        b.Get("ExpenseCode.aspx")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtExpCode", "", "txtExpDesc", "")
        Assert.Contains("Expense Code & Expense Description are required field", Alerts(b))
        ClickImage(b, "cmdSave", "txtExpCode", "MIL", "txtExpSub", "01", "txtExpDesc", "Mileage", "txtExpCost", "0.5", "txtExpMark", "10", "ddExpenseType", "0")
        SelectRow(b, "gridExp", "MIL:01")
        ClickImage(b, "cmdUpdate", "txtExpDesc", "Mileage paid")
        Assert.Contains("<td>Mileage paid</td>", b.Html)
        SelectRow(b, "gridExp", "MIL:01")
        ClickImage(b, "cmdDelete")
        Assert.DoesNotContain("<td>MIL:01</td>", b.Html)
    End Sub

    <Fact>
    Public Sub An_expense_code_joins_an_expense_group()
        Dim b As Browser = LoggedIn()
        b.Get("Groups.aspx?VWBY=Expense")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtGrpID", "TRAVEL", "txtGrpName", "Travel")
        b.Get("ExpenseCode.aspx")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtExpCode", "MIL", "txtExpSub", "01", "txtExpDesc", "Mileage", "txtExpCost", "0.5", "txtExpMark", "10", "ddExpenseType", "0")
        SelectRow(b, "gridExp", "MIL:01")
        b.Get("ExpenseGroup.aspx")
        ClickImage(b, "cmdSave", "gridGroup$ctl02$chkSel", "on")
        b.Get("ExpenseGroup.aspx")
        Assert.Matches("name=""gridGroup\$ctl02\$chkSel"" checked=""checked""", b.Html)
    End Sub

    ''' <summary>
    ''' Creates a service fee schedule in the window the page opens for it, then posts the page back as
    ''' that window's call to RefreshOpener does.
    ''' </summary>
    Private Shared Sub NewServiceFeeSchedule(ByVal b As Browser, ByVal id As String, ByVal name As String)
        Dim page As String = b.Html, url As String = b.Url
        Assert.Contains("FeeSchedule/AddNewSFS.aspx", page)
        b.Get("FeeSchedule/AddNewSFS.aspx")
        ClickImage(b, "img_Nsave", "txtNewScheduleID", id, "txtNewScheduleDesc", name)
        Assert.Contains("window.opener.RefreshOpener()", b.Html)
        b.Html = page
        b.Url = url
        b.Post(Nothing)
    End Sub

    <Fact>
    Public Sub A_service_fee_schedule_is_created_renamed_and_given_an_entry_that_is_changed()
        Dim b As Browser = LoggedIn()
        b.Get("Groups.aspx?VWBY=Employee")
        b.Post(Nothing, "lnkNew")
        ClickImage(b, "cmdSave", "txtGrpID", "STAFF", "txtGrpName", "Staff")
        b.Get("FeeSchedule/ServiceFeeSchedule.aspx")
        Assert.Equal("There are no existing Service Fee Schedule records in your datafile", b.Text("lblWarning"))
        NewServiceFeeSchedule(b, "SFS1", "Standard rates")
        NewServiceFeeSchedule(b, "SFS2", "Senior rates")
        Assert.Equal("SFS2", b.FormFields()("FSID"))
        b.Post(F("TxtSFSName", "Senior staff rates", "SFSStatus", "Inactive"))
        b.Post(F("cboNewEmpGID", "STAFF", "txtActivity", "GEN:COMP", "txtNewBillRate", "150"), "LnkSave")
        SelectRow(b, "SFSGrid", "STAFF")
        b.Post(F("txtNewBillRate", "175"), "lnkUpdate")
        Assert.Contains("<td>175</td>", b.Html)
        ClickImage(b, "cmdClose")
        b.Get("FeeSchedule/ServiceFeeSchedule.aspx")
        Assert.Equal("Standard rates", b.FormFields()("TxtSFSName"))
        b.Post(F("FSID", "SFS2"), "FSID")
        Assert.Equal("Senior staff rates", b.FormFields()("TxtSFSName"))
        Assert.Equal("Inactive", b.FormFields()("SFSStatus"))
        Assert.Contains("<td>175</td>", b.Html)
    End Sub

    <Fact>
    Public Sub A_service_fee_schedule_ID_may_not_repeat()
        Dim b As Browser = LoggedIn()
        b.Get("FeeSchedule/ServiceFeeSchedule.aspx")
        NewServiceFeeSchedule(b, "SFS1", "Standard rates")
        b.Get("FeeSchedule/AddNewSFS.aspx")
        ClickImage(b, "img_Nsave", "txtNewScheduleID", "SFS1", "txtNewScheduleDesc", "Again")
        Assert.Contains("Duplicate Schedule ID.", Alerts(b))
    End Sub

    <Fact>
    Public Sub Every_link_of_the_lists_navigator_opens_its_list_in_the_list_explorer()
        Dim b As Browser = LoggedIn()
        b.Get("ListNavigator.aspx")
        Dim links As String() = Regex.Matches(b.Html, "OpenTabbedPage\(&#39;([^&]*)&#39;,&#39;[^&]*&#39;,&#39;([^&]*)&#39;\)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value & "?tabname=" & m.Groups(2).Value).Distinct().ToArray()
        Assert.Equal(8, links.Length)
        For Each link As String In links
            Dim list As Match = Regex.Match(b.Get(link), "showListExplorerPages\('[^']*','([^']*)'\);</script>")
            Assert.True(list.Success, link)
            Dim html As String = b.Get(list.Groups(1).Value)
            Assert.DoesNotContain("exceptionMessage", html)
            Assert.DoesNotContain("Session has been expired", html)
        Next
    End Sub

    <Fact>
    Public Sub Global_settings_are_saved_and_shown_again_and_refuse_an_invoice_number_without_braces()
        Dim b As Browser = LoggedIn()
        b.Get("GlobalSettings.aspx")
        b.Post(F("itxtLastPrintInvoice", "INV-1001"), "lnkSave")
        Assert.Contains("Please enclose the numerical part in curly brackets.", Alerts(b))
        b.Post(F("itxtLastPrintInvoice", "{1001}", "itxtDateEntOlder", "30"), "lnkSave")
        b.Get("GlobalSettings.aspx")
        Assert.Equal("30", b.FormFields()("itxtDateEntOlder"))
    End Sub

    <Fact>
    Public Sub A_report_listed_in_the_report_list_opens_in_the_viewer_from_its_page()
        Dim b As Browser = LoggedIn()
        b.Get("ReportList/ReportList.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(F("txtReportName", "X", "txtReportFile", ""), "lnkSave")
        Assert.Contains("ReportFile Name is a required field", Alerts(b))
        b.Post(F("txtReportName", "Service Fee Schedule Report", "txtReportFile", "Service Fee Schedule.rpt", "txtGroupName", "Management"), "lnkSave")
        Assert.Contains("<td>Service Fee Schedule Report</td>", b.Html)
        b.Get("ManagementNavigator.aspx")
        b.Post(Nothing, "lnkrptSFS")
        Assert.Contains("WebiReports/Report_View.aspx", b.Html)
        b.Get("WebiReports/Report_View.aspx")
        Assert.Contains("<th>Report</th>", b.Html)
        Assert.Contains("Reports\Service Fee Schedule.rpt", b.Html)
    End Sub

    <Fact>
    Public Sub Global_settings_refuse_a_request_without_a_login()
        Dim b As Browser = _site.Browser()
        Dim html As String = b.Get("GlobalSettings.aspx")
        Assert.Contains("Session has been expired", html)
        Assert.DoesNotContain("lnkSave", html)
    End Sub

    <Fact>
    Public Sub The_report_viewer_shows_the_error_screen_when_the_report_cannot_be_opened()
        Dim b As Browser = _site.Browser()
        Dim html As String = b.Get("WebiReports/Report_View.aspx")
        Assert.Contains("Page Error", html)
        Assert.DoesNotContain("<th>Selection formula</th>", html)
    End Sub
End Class
