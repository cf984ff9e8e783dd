''' <summary>Codes, groups, the chart of accounts, fee schedules and the lists navigator.</summary>
Public Class AdminTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' Shared by every test in this class through the xUnit class fixture; every test here begins
    ''' on a data file of its own (LoggedInToNewDataFile, NewDataFileWithSecurityOnAndWebUserE900 or
    ''' the fee schedule helper), so no test sees another's codes, groups or accounts.
    ''' </summary>
    Private ReadOnly _site As Site

    ''' <summary>
    ''' xUnit hands in the one fixture instance it built for the class; it is kept for the tests and
    ''' helpers below.
    ''' </summary>
    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    ''' <summary>
    ''' Name/value pairs in the flat form Fields takes, for the rate boxes of the activity code
    ''' form: cost rate 50, bill rate 120, the others 0. The activity tests concatenate their own
    ''' code, sub and description pairs after these on every save and update, so the rate boxes
    ''' always post numbers.
    ''' </summary>
    Private Shared ReadOnly Rates() As String = {"txtactrat1", "0", "txtactrat2", "0", "txtactrate3", "0", "txtminhrs", "0", "txtactcostrate", "50", "txtactbillrate", "120", "txtactotbillrate", "0"}

    <Fact>
    Public Sub An_activity_code_is_added_changed_and_deleted()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Activity/ActivityCodes.aspx")
        ' lnkNew puts the form into new-record mode; cmdSave then adds a code instead of changing
        ' a selected one.
        b.Post(Nothing, "lnkNew")
        ' The grid shows code and sub joined by a colon, so ENG with sub 02 is listed as ENG:02,
        ' which the assertion after the save looks for.
        b.ClickImage("cmdSave", Fields(Rates.Concat({"txtactcode", "ENG", "txtactsub", "02", "txtactdesc", "Engineering"}).ToArray()))
        Assert.Contains("<td>ENG:02</td>", b.Html)
        ' Selecting the row loads ENG:02 into the form, so the following cmdUpdate changes that
        ' code rather than adding one.
        b.SelectRow("gridActivity", "ENG:02")
        ' Only the description differs from the saved record; the rates are posted again with it.
        b.ClickImage("cmdUpdate", Fields(Rates.Concat({"txtactdesc", "Engineering design"}).ToArray()))
        Assert.Contains("<td>Engineering design</td>", b.Html)
        b.SelectRow("gridActivity", "ENG:02")
        ' The delete acts on the row chosen by the SelectRow just before it.
        b.ClickImage("cmdDelete")
        Assert.DoesNotContain("<td>ENG:02</td>", b.Html)
    End Sub

    <Fact>
    Public Sub An_activity_code_needs_code_and_description_and_may_not_repeat_nor_delete_a_standard_code()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Activity/ActivityCodes.aspx")
        b.Post(Nothing, "lnkNew")
        ' Both boxes are blank, so the refusal comes back as an alert rather than in the page.
        b.ClickImage("cmdSave", Fields("txtactcode", "", "txtactdesc", ""))
        Assert.Contains("Activity Code and Description are required fields.", b.Alerts())
        b.Post(Nothing, "lnkNew")
        ' GEN:COMP is already in a new data file (the delete below selects it without creating
        ' it), so this save must be refused as a duplicate, reported in the page.
        b.ClickImage("cmdSave", Fields(Rates.Concat({"txtactcode", "GEN", "txtactsub", "COMP", "txtactdesc", "Again"}).ToArray()))
        Assert.Contains("ID already exists.", b.Html)
        ' The same GEN:COMP is then selected for deletion, which is refused with an alert.
        b.SelectRow("gridActivity", "GEN:COMP")
        b.ClickImage("cmdDelete")
        Assert.Contains("Activity and cannot be deleted", b.Alerts())
    End Sub

    <Fact>
    Public Sub An_activity_joins_a_group_made_on_the_groups_page()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' The VWBY query value picks which kind of group the shared Groups page lists; Activity
        ' here, Client, Vendor, Expense and Employee in other tests.
        b.Get("Groups.aspx?VWBY=Activity")
        b.Post(Nothing, "lnkNew")
        b.ClickImage("cmdSave", Fields("txtGrpID", "DESIGN", "txtGrpName", "Design group"))
        Assert.Contains("<td>DESIGN</td>", b.Html)
        b.Post(Nothing, "lnkNew")
        ' A second DESIGN is refused by alert, and the first stays listed.
        b.ClickImage("cmdSave", Fields("txtGrpID", "DESIGN", "txtGrpName", "Again"))
        Assert.Contains("Group already exists.", b.Alerts())
        b.Get("Activity/ActivityCodes.aspx")
        ' The activity group page works on the code last selected on the codes page, so GEN:COMP
        ' is selected before it is opened.
        b.SelectRow("gridActivity", "GEN:COMP")
        b.Get("Activity/ActivityGroup.aspx")
        ' The code finds each row's box by the grid's own numbering: the DESIGN row is the second item.
        b.ClickImage("cmdSave", Fields("gridActGrp$ctl03$chkSel", "on"))
        ' The page is fetched anew so the tick is read from what was stored, not from the posted
        ' form echoed back.
        b.Get("Activity/ActivityGroup.aspx")
        Assert.Matches("name=""gridActGrp\$ctl03\$chkSel"" checked=""checked""", b.Html)
    End Sub

    <Fact>
    Public Sub An_expense_fee_schedule_is_created_and_given_an_entry()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ExpenseCode.aspx")
        b.Post(Nothing, "lnkNew")
        ' MIL:01 is created first so the schedule line below has an expense code to name.
        b.ClickImage("cmdSave", Fields("txtExpCode", "MIL", "txtExpSub", "01", "txtExpDesc", "Mileage", "txtExpCost", "0.5", "txtExpMark", "10", "ddExpenseType", "0"))
        Assert.Contains("<td>MIL:01</td>", b.Html)
        b.Get("FeeSchedule/ExpenseFeeSchedule.aspx")
        b.Get("FeeSchedule/AddNewEFS.aspx")
        ' AddNewEFS is the window the schedule page opens for a new schedule; saving there creates
        ' EFS1.
        b.ClickImage("img_Nsave", Fields("txtNewScheduleID", "EFS1", "txtNewScheduleDesc", "Standard expenses"))
        b.Get("FeeSchedule/AddNewEFS.aspx")
        ' The same ID again, even without a description, is refused with the duplicate alert.
        b.ClickImage("img_Nsave", Fields("txtNewScheduleID", "EFS1"))
        Assert.Contains("Duplicate Schedule ID.", b.Alerts())
        b.Get("FeeSchedule/ExpenseFeeSchedule.aspx")
        ' After creation the schedule page opens with EFS1 chosen in its list.
        Assert.Contains("<option selected=""selected"" value=""EFS1"">", b.Html)
        b.ClickImage("cmdNew")
        ' One line for SUPERVISOR on MIL:01: cost 0.6, markup 15, second tax 7.5; the grid must
        ' then show the code, the cost and the tax.
        b.ClickImage("cmdSave", Fields("txtEmp", "SUPERVISOR", "txtExp", "MIL:01", "txtcost", "0.6", "txtMarkup", "15", "txttax1", "0", "txttax2", "7.5", "txttax3", "0"))
        Assert.Contains("<td>MIL:01</td>", b.Html)
        Assert.Contains("<td>0.6</td>", b.Html)
        Assert.Contains("<td>7.5</td>", b.Html)
        b.SelectRow("grdExpenseFeeSchedule", "MIL:01")
        ' The change is posted with lnkUpdate and only the new cost, 0.7, after the row was
        ' selected.
        b.Post(Fields("txtcost", "0.7"), "lnkUpdate")
        Assert.Contains("<td>0.7</td>", b.Html)
    End Sub

    <Fact>
    Public Sub An_account_added_to_the_chart_of_accounts_is_offered_to_activity_codes_and_may_not_repeat()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ChartofAccounts/ChartofAccounts.aspx")
        b.Post(Nothing, "LnkNew")
        ' Type 10 is listed as Income, as the option checked on the activity codes page shows; the
        ' first save also posts the month, day and year boxes.
        b.Post(Fields("DDAcctype", "10", "txtaccno", "4000", "txtaccname", "Fees", "cmbMonth", "1", "cmbDay", "1", "cmbYear", "2026"), "lnkSave")
        b.Post(Nothing, "LnkNew")
        ' The repeat save omits the date boxes and is still refused for its account number 4000.
        b.Post(Fields("DDAcctype", "10", "txtaccno", "4000", "txtaccname", "Again"), "lnkSave")
        Assert.Contains("Account No. already exists.", b.Alerts())
        b.Get("Activity/ActivityCodes.aspx")
        ' The option text joins account name and type name with " || ", and its value is the
        ' account number.
        Assert.Contains("<option value=""4000"">Fees || Income</option>", b.Html)
    End Sub

    <Fact>
    Public Sub An_account_is_renamed_and_deleted_but_not_while_it_has_sub_accounts()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ChartofAccounts/ChartofAccounts.aspx")
        ' No LnkNew precedes this save; the later lookup of the 4000 node shows the account was
        ' stored anyway.
        b.Post(Fields("DDAcctype", "10", "txtaccno", "4000", "txtaccname", "Fees"), "lnkSave")
        ' The type is switched away and back with two postbacks before 4100 is saved with
        ' DDSubAcctOf set to 4000, the account saved just above.
        b.Post(Fields("DDAcctype", "0"), "DDAcctype")
        b.Post(Fields("DDAcctype", "10"), "DDAcctype")
        b.Post(Fields("txtaccno", "4100", "txtaccname", "Design fees", "DDSubAcctOf", "4000"), "lnkSave")
        ' Node labels read "number ( name )", so the prefix "4000 (" finds account 4000 and not
        ' 4100.
        SelectNode(b, "4000 (")
        b.Post(Fields("txtaccname", "Fee income"), "lnkUpdate")
        Assert.Contains(">4000 ( Fee income ) <", b.Html)
        SelectNode(b, "4000 (")
        ' 4000 still has sub-account 4100, so its delete must be refused by alert.
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("Cannot delete Account because Of Assocaited sub-accounts.", b.Alerts())
        SelectNode(b, "4100 (")
        ' With the child removed first, the tree must lose "Design fees" and keep the parent, now
        ' called "Fee income".
        b.Post(Nothing, "lnkDelete")
        Assert.DoesNotContain("Design fees", b.Html)
        Assert.Contains("Fee income", b.Html)
    End Sub

    ''' <summary>Selects the chart of accounts tree node whose text starts so (its select postback).</summary>
    Private Shared Sub SelectNode(ByVal b As Browser, ByVal text As String)
        ' Each tree node is a link whose script calls __doPostBack with target TreeView1 and the
        ' node's value, quotes encoded as &#39;. Group 1 captures that value (stopping at the next
        ' &), [^>]* skips the rest of the tag, and the escaped text must follow the tag's '>' at
        ' once. Example: "4000 (" has its parenthesis escaped and matches only the label of
        ' account 4000.
        Dim m As Match = Regex.Match(b.Html, "__doPostBack\(&#39;TreeView1&#39;,&#39;([^&]*)&#39;\)[^>]*>" & Regex.Escape(text))
        Assert.True(m.Success, "no node " & text)
        ' Posts the captured value as __EVENTARGUMENT with TreeView1 as the event target, the pair
        ' ASP.NET's own node click sends.
        b.Post(Fields("__EVENTARGUMENT", m.Groups(1).Value), "TreeView1")
    End Sub

    <Fact>
    Public Sub A_group_is_renamed_and_deleted_but_the_group_ALL_cannot_be_selected()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Groups.aspx?VWBY=Client")
        b.Post(Nothing, "lnkNew")
        b.ClickImage("cmdSave", Fields("txtGrpID", "KEY", "txtGrpName", "Key clients"))
        b.SelectRow("gridGrps", "KEY")
        ' The rename is sent with lnkUpdate carrying only the new name for the selected KEY group.
        b.Post(Fields("txtGrpName", "Key accounts"), "lnkUpdate")
        Assert.Contains("<td>Key accounts</td>", b.Html)
        b.SelectRow("gridGrps", "KEY")
        b.Post(Nothing, "lnkDelete")
        Assert.DoesNotContain("<td>KEY</td>", b.Html)
        b.Get("Groups.aspx?VWBY=Activity")
        ' ALL is rendered with aspNetDisabled, the class ASP.NET gives a disabled control, so it
        ' cannot be picked on the activity groups page.
        Assert.Contains("<td class=""aspNetDisabled"">ALL</td>", b.Html)
    End Sub

    <Fact>
    Public Sub Vendor_groups_are_refused_to_an_employee_without_the_group_right()
        _site.NewDataFileWithSecurityOnAndWebUserE900()
        ' The employee module's sixth flag (group use) is off.
        Assert.Equal(1, _site.Execute("UPDATE SecurityTable SET Settings='1|1|1|1|1|0|1|1|1|1|1|1|1|1|' WHERE ModuleID=9 AND EmployeeID='E900'"))
        Dim employee As Browser = _site.LoggedInAsE900()
        employee.Get("Groups.aspx?VWBY=Vendor")
        Assert.Contains("You don't have Websuite permissions to access this page.", employee.Html)
    End Sub

    <Fact>
    Public Sub CopyTo_and_the_security_screen_are_refused_to_an_employee_without_the_security_right_and_kept_for_the_supervisor()
        _site.NewDataFileWithSecurityOnAndWebUserE900()
        ' E900's general security row (module 0), read before and after each copy attempt.
        Dim general As String = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID='E900'"
        ' A general row with a flag for each toolbar button (up to 45); the fourth (security) is off.
        Dim before As String = CStr(_site.Scalar(general)).Split("|"c)(0) & "|1|1|1|0|" & String.Concat(Enumerable.Repeat("1|", 42))
        ' The new settings are bound to the ? parameter rather than written into the SQL text.
        _site.Execute("UPDATE SecurityTable SET Settings=? WHERE ModuleID=0 AND EmployeeID='E900'", before)
        Dim employee As Browser = _site.LoggedInAsE900()
        employee.Get("Security/CopyTo.aspx")
        ' E900 tries to copy SUPERVISOR's rights onto E900 itself; the unchanged row checked next
        ' shows the copy was refused.
        employee.ClickImage("cmbSave", Fields("txtEmpClone", "SUPERVISOR", "txtCloneID", "E900"))
        Assert.Equal(before, CStr(_site.Scalar(general)))
        ' Get returns the page HTML, which must carry the refusal for the security screen too.
        Assert.Contains("You don't have Websuite permissions to access this page", employee.Get("Security/FrmSecurity.aspx"))
        Dim b As Browser = _site.LoggedIn()
        b.Get("Security/CopyTo.aspx")
        ' The supervisor runs the very same copy and the row changes, so the unchanged row above
        ' came from E900's missing right and not from a copy that does nothing.
        b.ClickImage("cmbSave", Fields("txtEmpClone", "SUPERVISOR", "txtCloneID", "E900"))
        Assert.NotEqual(before, CStr(_site.Scalar(general)))
    End Sub

    <Fact>
    Public Sub An_expense_code_is_added_changed_deleted_and_needs_code_and_description()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ExpenseCode.aspx")
        b.Post(Nothing, "lnkNew")
        ' Blank code and description are refused by alert.
        b.ClickImage("cmdSave", Fields("txtExpCode", "", "txtExpDesc", ""))
        Assert.Contains("Expense Code & Expense Description are required field", b.Alerts())
        ' No lnkNew follows the refusal; the next SelectRow on MIL:01 shows the save was made.
        b.ClickImage("cmdSave", Fields("txtExpCode", "MIL", "txtExpSub", "01", "txtExpDesc", "Mileage", "txtExpCost", "0.5", "txtExpMark", "10", "ddExpenseType", "0"))
        b.SelectRow("gridExp", "MIL:01")
        b.ClickImage("cmdUpdate", Fields("txtExpDesc", "Mileage paid"))
        Assert.Contains("<td>Mileage paid</td>", b.Html)
        b.SelectRow("gridExp", "MIL:01")
        b.ClickImage("cmdDelete")
        Assert.DoesNotContain("<td>MIL:01</td>", b.Html)
    End Sub

    <Fact>
    Public Sub An_expense_code_joins_an_expense_group()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Groups.aspx?VWBY=Expense")
        b.Post(Nothing, "lnkNew")
        b.ClickImage("cmdSave", Fields("txtGrpID", "TRAVEL", "txtGrpName", "Travel"))
        b.Get("ExpenseCode.aspx")
        b.Post(Nothing, "lnkNew")
        b.ClickImage("cmdSave", Fields("txtExpCode", "MIL", "txtExpSub", "01", "txtExpDesc", "Mileage", "txtExpCost", "0.5", "txtExpMark", "10", "ddExpenseType", "0"))
        b.SelectRow("gridExp", "MIL:01")
        b.Get("ExpenseGroup.aspx")
        ' Rows are found by the grid's own numbering, ctl02 being its first item, here the TRAVEL
        ' row.
        b.ClickImage("cmdSave", Fields("gridGroup$ctl02$chkSel", "on"))
        b.Get("ExpenseGroup.aspx")
        Assert.Matches("name=""gridGroup\$ctl02\$chkSel"" checked=""checked""", b.Html)
        ' A sort shows the code's own ticks, so saving after it keeps the code in its group.
        Dim sortByName As Match = Regex.Match(b.Html, "__doPostBack\(&#39;(gridGroup\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">Group name<")
        ' The sort link is located by its "Group name" text; the captured control name is then
        ' posted as the event target.
        Assert.True(sortByName.Success)
        b.Post(Nothing, sortByName.Groups(1).Value)
        ' cmdSave is posted with no fields of its own after the sort.
        b.ClickImage("cmdSave")
        ' The stored group is read straight from ExpenseGroupDetail, so the assertion holds only
        ' if the save after the sort kept MIL:01 in TRAVEL.
        Assert.Equal("TRAVEL", _site.Scalar("SELECT XGID FROM ExpenseGroupDetail WHERE ExpID = 'MIL:01'"))
    End Sub

    <Fact>
    Public Sub Every_activity_and_expense_code_is_listed_page_by_page()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        For i As Integer = 1 To 11
            ' Eleven activity and eleven expense codes are inserted directly as column/value
            ' pairs; IDs read "A1:" to "A11:" and "X1:" to "X11:" since no sub is given.
            _site.Insert("Activity", "ActivityID", "A" & i & ":", "ActivityCode", "A" & i, "ActivityDescription", "Code " & i)
            _site.Insert("Expense", "ExpID", "X" & i & ":", "ExpCode", "X" & i, "ExpDescription", "Expense " & i)
        Next
        b.Get("Activity/ActivityCodes.aspx")
        ' With the extra codes, GEN:VAC is not on the grid's first page.
        Assert.DoesNotContain("<td>GEN:VAC</td>", b.Html)
        ' The pager's next link has text ">" (encoded &gt;) and an empty postback argument; its
        ' control name is posted as the event target.
        b.Post(Nothing, Regex.Match(b.Html, "__doPostBack\(&#39;(gridActivity\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">&gt;<").Groups(1).Value)
        ' The next page must hold both A9: and GEN:VAC.
        Assert.Contains("<td>A9:</td>", b.Html)
        Assert.Contains("<td>GEN:VAC</td>", b.Html)
        b.Get("ExpenseCode.aspx")
        ' The expense list shows X9: on its first page, without paging.
        Assert.Contains("<td>X9:</td>", b.Html)
    End Sub

    <Fact>
    Public Sub Every_group_is_listed_and_every_expense_group_can_be_ticked()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        _site.Insert("Expense", "ExpID", "MIL:01", "ExpCode", "MIL", "ExpSub", "01", "ExpDescription", "Mileage")
        For i As Integer = 1 To 12
            ' Group IDs are padded to two digits: i = 1 gives G01, i = 12 gives G12.
            _site.Insert("ExpenseGroup", "XGID", "G" & i.ToString("00"), "XGName", "Group " & i)
        Next
        b.Get("Groups.aspx?VWBY=Expense")
        ' All twelve groups are listed; G12 is checked as the last inserted.
        Assert.Contains("<td>G12</td>", b.Html)
        b.Get("ExpenseCode.aspx")
        b.SelectRow("gridExp", "MIL:01")
        b.Get("ExpenseGroup.aspx")
        ' CheckBoxName finds the chkSel box on the G12 row by its text rather than a fixed ctlNN,
        ' as the earlier group tests use.
        b.ClickImage("cmdSave", Fields(b.CheckBoxName("gridGroup", "chkSel", "G12"), "on"))
        Assert.Equal("G12", _site.Scalar("SELECT XGID FROM ExpenseGroupDetail WHERE ExpID = 'MIL:01'"))
    End Sub

    ''' <summary>Expense fee schedule EFS1 with lines for E1, E2 and E3 costing 2, 3 and 1, on its page.</summary>
    Private Function ExpenseFeeScheduleOfThreeLines() As Browser
        ' Helper for the fee schedule tests below: a fresh data file, schedule EFS1 and three
        ' lines inserted directly.
        Dim b As Browser = _site.LoggedInToNewDataFile()
        _site.Insert("FeeScheduleExp", "FSExpID", "EFS1", "FSName", "Standard expenses", "Status", "Active")
        For i As Integer = 1 To 3
            ' Costs come from the inline array by position: E1 costs 2, E2 costs 3, E3 costs 1, so
            ' sorting by cost gives E3, E1, E2, unlike insertion order. FSCounter takes a new Guid
            ' per line.
            _site.Insert("FeeScheduleDetailExp", "FSCounter", Guid.NewGuid().ToString(), "FSExpID", "EFS1", "EmployeeID", "E" & i, "ExpID", "X" & i, "ExpCost", {2, 3, 1}(i - 1))
        Next
        b.Get("FeeSchedule/ExpenseFeeSchedule.aspx")
        Return b
    End Function

    <Fact>
    Public Sub The_expense_fee_schedule_sorts_ascending_on_a_first_click_after_another_user_sorted()
        Dim first As Browser = ExpenseFeeScheduleOfThreeLines()
        ' SelectTarget with an empty row text and "Cost" gives the Cost header's sort target; this
        ' first user's sort precedes the second user's.
        first.Post(Nothing, first.SelectTarget("grdExpenseFeeSchedule", "", "Cost"))
        Dim b As Browser = _site.LoggedIn()
        b.Get("FeeSchedule/ExpenseFeeSchedule.aspx")
        ' A separate login makes its own first click on Cost.
        b.Post(Nothing, b.SelectTarget("grdExpenseFeeSchedule", "", "Cost"))
        ' Ascending order puts E3 (cost 1) before E2 (cost 3); the second user's sort must not
        ' continue from the first user's.
        Assert.True(b.Html.IndexOf(">E3<") < b.Html.IndexOf(">E2<"))
    End Sub

    <Fact>
    Public Sub The_expense_fee_schedule_line_selected_after_a_sort_is_the_one_deleted()
        Dim b As Browser = ExpenseFeeScheduleOfThreeLines()
        ' After the ascending sort the rows read E3, E1, E2.
        b.Post(Nothing, b.SelectTarget("grdExpenseFeeSchedule", "", "Cost"))
        ' E1 is the second row sorted, while the second row unsorted is E2, so the delete below
        ' shows which line the selection points to.
        b.SelectRow("grdExpenseFeeSchedule", "E1")
        b.ClickImage("cmdDelete")
        ' Only E1 may be gone; the remaining IDs are read in order from the table.
        Assert.Equal({"E2", "E3"}, _site.Rows("SELECT EmployeeID FROM FeeScheduleDetailExp ORDER BY EmployeeID"))
    End Sub

    <Fact>
    Public Sub An_expense_fee_schedule_line_given_a_cost_that_is_no_number_says_so_and_keeps_the_entry()
        Dim b As Browser = ExpenseFeeScheduleOfThreeLines()
        b.SelectRow("grdExpenseFeeSchedule", "E1")
        ' "two" is no number, so the update must end in the save error alert.
        b.Post(Fields("txtcost", "two"), "lnkUpdate")
        Assert.Equal("Data Save / Update Error", b.Alerts())
        ' The form must still hold the selected line and the typed text, so the user can correct
        ' it.
        Assert.Equal({"E1", "two"}, {b.FormFields()("txtEmp"), b.FormFields()("txtcost")})
        b.ClickImage("cmdNew")
        ' A new line with cost "four" must be refused the same way.
        b.ClickImage("cmdSave", Fields("txtEmp", "E4", "txtExp", "X4", "txtcost", "four"))
        Assert.Equal("Data Save / Update Error", b.Alerts())
        ' The count is compared as a Long, the type it comes back as; three means neither bad
        ' entry was stored.
        Assert.Equal(3L, _site.Scalar("SELECT COUNT(*) FROM FeeScheduleDetailExp"))
    End Sub

    <Fact>
    Public Sub Deleting_an_expense_fee_schedule_deletes_its_lines()
        Dim b As Browser = ExpenseFeeScheduleOfThreeLines()
        ' The schedule delete must remove both the EFS1 header and all three of its lines.
        b.ClickImage("cmdDelScheduleID")
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM FeeScheduleExp"))
        Assert.Equal(0L, _site.Scalar("SELECT COUNT(*) FROM FeeScheduleDetailExp"))
    End Sub

    <Theory>
    <InlineData("FeeScheduleExp", "FSExpID", "ExpenseFeeSchedule.aspx")>
    <InlineData("FeeSchedule", "FSID", "ServiceFeeSchedule.aspx")>
    Public Sub A_fee_schedule_whose_id_has_an_apostrophe_is_assigned_under_that_id(ByVal table As String, ByVal idColumn As String, ByVal page As String)
        Dim b As Browser = _site.LoggedInToNewDataFile()
        ' An ID holding an apostrophe is inserted into whichever schedule table the case names.
        _site.Insert(table, idColumn, "O'Neil", "FSName", "Site work", "Status", "Active")
        b.Get("FeeSchedule/" & page)
        ' The page is HTML-decoded, then the first argument of the window.open in cmdAssign's
        ' markup is captured as a script string literal, letting backslash escapes such as \'
        ' through; Regex.Unescape turns those escapes back into plain characters.
        Dim url As String = Regex.Unescape(Regex.Match(WebUtility.HtmlDecode(b.Html), "id=""cmdAssign""[^>]*window\.open\('((?:[^'\\]|\\.)*)'").Groups(1).Value)
        ' The SchdlID query value, URL-decoded, must equal O'Neil exactly.
        Assert.Equal("O'Neil", WebUtility.UrlDecode(Regex.Match(url, "SchdlID=([^&]*)").Groups(1).Value))
    End Sub

    <Fact>
    Public Sub The_expense_fee_schedule_sorts_its_own_lines_after_a_find_on_the_service_fee_schedule()
        Dim b As Browser = ExpenseFeeScheduleOfThreeLines()
        b.Get("FeeSchedule/ServiceFeeSchedule.aspx")
        ' A find for NOBODY on the service fee schedule page comes first.
        b.Click("cmdFind", Fields("txtFind", "NOBODY"))
        b.Get("FeeSchedule/ExpenseFeeSchedule.aspx")
        b.Post(Nothing, b.SelectTarget("grdExpenseFeeSchedule", "", "Cost"))
        ' After that find, sorting the expense schedule must still list all three lines E1 to E3.
        Assert.Equal(3, Regex.Matches(b.Html, "<td>E\d</td>").Count)
    End Sub

    ''' <summary>
    ''' Creates a service fee schedule in the window the page opens for it, then posts the page back as
    ''' that window's call to RefreshOpener does.
    ''' </summary>
    Private Shared Sub NewServiceFeeSchedule(ByVal b As Browser, ByVal id As String, ByVal name As String)
        ' The schedule page's HTML and URL are kept so they can be restored once the add window is
        ' done.
        Dim page As String = b.Html, url As String = b.Url
        Assert.Contains("FeeSchedule/AddNewSFS.aspx", page)
        b.Get("FeeSchedule/AddNewSFS.aspx")
        ' Saving in AddNewSFS creates the schedule; the window's answer must call the opener's
        ' RefreshOpener.
        b.ClickImage("img_Nsave", Fields("txtNewScheduleID", id, "txtNewScheduleDesc", name))
        Assert.Contains("window.opener.RefreshOpener()", b.Html)
        ' Restoring the page and URL makes the next post go from the schedule page's own form, not
        ' from the add window's.
        b.Html = page
        b.Url = url
        ' Posted with no event target.
        b.Post(Nothing)
    End Sub

    <Fact>
    Public Sub A_service_fee_schedule_is_created_renamed_and_given_an_entry_that_is_changed()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("Groups.aspx?VWBY=Employee")
        b.Post(Nothing, "lnkNew")
        ' The employee group STAFF is created first, to be named by a schedule entry below.
        b.ClickImage("cmdSave", Fields("txtGrpID", "STAFF", "txtGrpName", "Staff"))
        b.Get("FeeSchedule/ServiceFeeSchedule.aspx")
        ' A new data file has no service fee schedule, as the warning label says.
        Assert.Equal("There are no existing Service Fee Schedule records in your datafile", b.Text("lblWarning"))
        NewServiceFeeSchedule(b, "SFS1", "Standard rates")
        NewServiceFeeSchedule(b, "SFS2", "Senior rates")
        ' After the second creation, SFS2 is the schedule chosen in FSID.
        Assert.Equal("SFS2", b.FormFields()("FSID"))
        ' The rename and Inactive status are posted with no event target; the reload later shows
        ' both were kept.
        b.Post(Fields("TxtSFSName", "Senior staff rates", "SFSStatus", "Inactive"))
        ' An entry of bill rate 150 for group STAFF on activity GEN:COMP, saved with LnkSave.
        b.Post(Fields("cboNewEmpGID", "STAFF", "txtActivity", "GEN:COMP", "txtNewBillRate", "150"), "LnkSave")
        b.SelectRow("SFSGrid", "STAFF")
        b.Post(Fields("txtNewBillRate", "175"), "lnkUpdate")
        Assert.Contains("<td>175</td>", b.Html)
        b.ClickImage("cmdClose")
        b.Get("FeeSchedule/ServiceFeeSchedule.aspx")
        ' The reloaded page opens on SFS1, so SFS2's changes are checked only after choosing it in
        ' FSID.
        Assert.Equal("Standard rates", b.FormFields()("TxtSFSName"))
        b.Post(Fields("FSID", "SFS2"), "FSID")
        ' Switching FSID by postback must bring back the new name, the status and the entry
        ' changed to 175.
        Assert.Equal("Senior staff rates", b.FormFields()("TxtSFSName"))
        Assert.Equal("Inactive", b.FormFields()("SFSStatus"))
        Assert.Contains("<td>175</td>", b.Html)
    End Sub

    <Fact>
    Public Sub A_service_fee_schedule_ID_may_not_repeat()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("FeeSchedule/ServiceFeeSchedule.aspx")
        NewServiceFeeSchedule(b, "SFS1", "Standard rates")
        b.Get("FeeSchedule/AddNewSFS.aspx")
        ' Repeating SFS1 in the add window is refused with the duplicate alert.
        b.ClickImage("img_Nsave", Fields("txtNewScheduleID", "SFS1", "txtNewScheduleDesc", "Again"))
        Assert.Contains("Duplicate Schedule ID.", b.Alerts())
    End Sub

    <Fact>
    Public Sub Every_link_of_the_lists_navigator_opens_its_list_in_the_list_explorer()
        Dim b As Browser = _site.LoggedInToNewDataFile()
        b.Get("ListNavigator.aspx")
        ' Each navigator link calls OpenTabbedPage with page, a second argument and tab name,
        ' quotes encoded as &#39;; page and tab make "page?tabname=tab". Distinct drops links
        ' listed more than once.
        Dim links As String() = Regex.Matches(b.Html, "OpenTabbedPage\(&#39;([^&]*)&#39;,&#39;[^&]*&#39;,&#39;([^&]*)&#39;\)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value & "?tabname=" & m.Groups(2).Value).Distinct().ToArray()
        ' Exactly eight different lists are offered.
        Assert.Equal(8, links.Length)
        For Each link As String In links
            ' Each tabbed page names its list page as the second argument of
            ' showListExplorerPages; the match must exist for every link.
            Dim list As Match = Regex.Match(b.Get(link), "showListExplorerPages\('[^']*','([^']*)'\);</script>")
            Assert.True(list.Success, link)
            Dim html As String = b.Get(list.Groups(1).Value)
            ' The list page itself must load without an error message or session-expiry text.
            Assert.DoesNotContain("exceptionMessage", html)
            Assert.DoesNotContain("Session has been expired", html)
        Next
    End Sub
End Class
