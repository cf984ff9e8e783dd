#Region "Imports"
Imports System.IO
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportAppServer.ClientDoc
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel

#End Region

Partial Public Class MoreReports
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Physical path of the Reports folder. Page fields do not survive between requests, so each
    ''' handler that needs this path recomputes it with Server.MapPath before using it.
    ''' </summary>
    Dim gs_ReportDir As String 'gs = Global String

    ''' <summary>
    ''' Runs on every request. It first rejects requests whose session no longer matches the one
    ''' stored at login. Only on the first load does it wire the client-side button scripts, build
    ''' the report tree and set the page's permission flags.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Session("ID") holds the session ID recorded at login. When it differs, a plain message
        ' is written and Response.End stops the page before any control is touched.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Resolved relative to this page's folder, so reports sit in a Reports folder beside it.
        gs_ReportDir = Server.MapPath("..\Reports")
        ' Scripts, tree and permissions are set only once. On postbacks the TreeView and the
        ' control attributes come back from view state, and rebuilding the tree would lose
        ' expanded nodes and the selection.
        If Page.IsPostBack = False Then

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/report_selection.htm','false')")
            cmdClose.Attributes.Add("onclick", "javascript:window.close();")
            lnkClose.Attributes.Add("href", "javascript:window.close();")
            ' Swaps the button image on hover; btn_onmouseover and btn_onmouseout are client-side
            ' functions the page must provide.
            cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../images/closeglow.gif')")
            cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../images/close.gif')")

            cmdViewReports.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../images/searchglow.gif')")
            cmdViewReports.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../images/search.gif')")

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/report_selection.htm','false')")


            ' Only the top-level folders are added here; the files inside a folder are added by
            ' tv_TreeNodePopulate when that folder is first expanded.
            Call fp_subFillReportGrps(gs_ReportDir)

            ' Runs after the tree is built. If use of the page is denied, the method writes a
            ' message and ends the response.
            Call fp_MoreReportSecurity(Session("gs_UserID"))

        End If

    End Sub
    ''' <summary>
    ''' Sets the four session flags for use, update, delete and add-new on this page. Everything
    ''' starts allowed. When security is on and the user is not SUPERVISOR, the user's settings
    ''' string is parsed into Securitybuff, and each flag whose slot holds 0 is turned off. A user
    ''' without the use right gets a message and the response ends.
    ''' </summary>
    Private Sub fp_MoreReportSecurity(ByVal UID As String)
        Dim ls_SecuritySettings As String
        ' Sixteen slots, 0 to 15; only slots 0 to 3 are read below.
        Dim Securitybuff(15) As Byte
        Dim intX As Short
        Dim z As Short

        Try

            Session("AllowToUse_MoreReport") = True
            Session("AllowUpdate_MoreReport") = True
            Session("AllowDelete_MoreReport") = True
            Session("AllowAddNew_MoreReport") = True
            ' Every slot defaults to 1, so positions missing from the settings string count as
            ' allowed.
            For intX = 0 To Securitybuff.Length - 1
                Securitybuff(intX) = CByte("1")
            Next


            ' Because And (not AndAlso) evaluates both sides, Session("gs_UserID") must be
            ' present, or ToString fails and control jumps to the Catch.
            If Session("gb_SecurityOn") = True And Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then

                ' The result is parsed below as single characters separated by pipes, one
                ' character per permission position.
                ls_SecuritySettings = gf_GetSecuritySettings(19, UID, Session("cnGlobal"), True)
                'get rid of double pipe
                ls_SecuritySettings = ls_SecuritySettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")


                ' The Replace passes above turn an empty slot into 1. Replace does not rescan what
                ' it inserted, so a run such as "|||" becomes "|1||" on the first pass and "|1|1|"
                ' on the second. A leading pipe then makes Mid drop both the first and the last
                ' character, so "|1|0|1|" becomes "1|0|1".
                If Left(ls_SecuritySettings, 1) = "|" Then ls_SecuritySettings = Mid(ls_SecuritySettings, 2, ls_SecuritySettings.Length - 2)

                ' z counts permission positions while intX walks the string two characters at a
                ' time, skipping each separator. For "1|0|1|1", intX takes 0, 2, 4 and 6 and reads
                ' '1', '0', '1', '1' into slots 0 to 3.
                z = 0
                For intX = 0 To Len(Trim(ls_SecuritySettings)) - 1 Step 2
                    ' Writing 1 first means a character that CByte cannot convert leaves its slot
                    ' allowed. Positions past slot 15 fail on the index and are skipped by the
                    ' empty Catch.
                    Try
                        Securitybuff(z) = CByte("1")
                    Catch
                    End Try
                    Try
                        ' CByte converts the one-digit string to its number. Only 0 is tested
                        ' below, so any other digit counts as allowed.
                        Securitybuff(z) = CByte(ls_SecuritySettings.Substring(intX, 1))
                    Catch
                    End Try
                    z = z + 1
                Next
                ' Slot 0 is the use right. Without it the page stops here, and the remaining flags
                ' are not examined.
                If Securitybuff(0) = 0 Then Session("AllowToUse_MoreReport") = False
                If Session("AllowToUse_MoreReport") = False Then
                    MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                    Response.End()
                End If

                ' Slots 1, 2 and 3 give the update, delete and add-new flags.
                If Securitybuff(1) = 0 Then Session("AllowUpdate_MoreReport") = False
                If Securitybuff(2) = 0 Then Session("AllowDelete_MoreReport") = False
                If Securitybuff(3) = 0 Then Session("AllowAddNew_MoreReport") = False

            End If

        Catch ex As Exception
            ' Any failure while reading or parsing leaves all four flags False when security is
            ' on. With security off, the True defaults set at the top remain.
            If Session("gb_SecurityOn") = True Then
                Session("AllowToUse_MoreReport") = False
                Session("AllowUpdate_MoreReport") = False
                Session("AllowDelete_MoreReport") = False
                Session("AllowAddNew_MoreReport") = False
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds the root "Reports" node plus one collapsed child for each subfolder of strReportDir.
    ''' Each child is marked PopulateOnDemand, so its .rpt files are listed only when it is
    ''' expanded. If the folder cannot be listed, the empty Catch leaves only the root.
    ''' </summary>
    Private Sub fp_subFillReportGrps(ByVal strReportDir As String)

        gs_ReportDir = Server.MapPath("..\Reports")

        ' Clearing first keeps a repeated call from adding a second root.
        tv.Nodes.Clear()

        Dim tn As TreeNode = New TreeNode
        tn.Text = "Reports"
        ' SelectExpand lets a click on the root both select it and toggle it.
        ' tv_SelectedNodeChanged ignores the root because its ValuePath contains no "/".
        tn.SelectAction = TreeNodeSelectAction.SelectExpand

        tv.Nodes.Add(tn)

        Try


            Dim rptDirectories As String()
            ' GetDirectories returns full paths; after the replacement every separator is a
            ' backslash, which the cutting below relies on.
            rptDirectories = Directory.GetDirectories(strReportDir).Select(Function(d) d.Replace("/", "\")).ToArray() ' Mono answers with "/" paths; the names below are cut at "\"

            For Each dir As String In rptDirectories

                Dim tn1 As TreeNode = New TreeNode
                tn1.SelectAction = TreeNodeSelectAction.SelectExpand
                ' Text and Value both become the last path segment, so "C:\site\Reports\Billing"
                ' gives "Billing". That Value is what tv_TreeNodePopulate appends to the reports
                ' path, and what the node's ValuePath is built from.
                tn1.Text = dir.Substring(dir.LastIndexOf("\") + 1, dir.Length - (dir.LastIndexOf("\") + 1))
                tn1.Value = dir.Substring(dir.LastIndexOf("\") + 1, dir.Length - (dir.LastIndexOf("\") + 1))
                tn1.Expanded = False
                ' With PopulateOnDemand set and Expanded False, the TreeView raises
                ' TreeNodePopulate the first time the node is opened.
                tn1.PopulateOnDemand = True
                tn.ChildNodes.Add(tn1)

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Turns the selected node into a report path relative to the reports folder and stores it in
    ''' lblReportName and in the session. When the path differs from the current one, it clears the
    ''' old filter choices and reloads the filter field lists for the new report.
    ''' </summary>
    Protected Sub tv_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.SelectedNodeChanged

        gs_ReportDir = Server.MapPath("..\Reports")
        Dim target As TreeNode = tv.SelectedNode
        ' ValuePath joins the node Values with the TreeView's path separator, "/" by default, as
        ' in "Reports/Billing/Account Transaction.rpt".
        Dim rpt_Name As String = target.ValuePath

        ' Only the root lacks a "/", so selecting it does nothing.
        If rpt_Name.IndexOf("/") < 0 Then

        Else
            ' Keeps everything from the first "/" onward and switches to backslashes.
            ' "Reports/Billing/Account Transaction.rpt" becomes "\Billing\Account
            ' Transaction.rpt", which appends directly to gs_ReportDir and matches the literal
            ' tested in fp_GetFilterListNET. A folder node gives just "\Billing".
            rpt_Name = rpt_Name.Substring(rpt_Name.IndexOf("/"))
            rpt_Name = rpt_Name.Replace("/", "\")

            ' Selecting the same report again keeps the user's current filter settings.
            If lblReportName.Text = rpt_Name Then

            Else
                lblReportName.Text = rpt_Name
                Session("LastSelectedReport") = rpt_Name

                ' The old From/To picks and row checkboxes belong to the previous report's fields,
                ' so they are cleared before the new report's fields are listed.
                cmbFrom3.SelectedValue = Nothing
                cmbFrom4.SelectedValue = Nothing
                cmbFrom5.SelectedValue = Nothing
                cmbFrom6.SelectedValue = Nothing

                cmbTo3.SelectedValue = Nothing
                cmbTo4.SelectedValue = Nothing
                cmbTo5.SelectedValue = Nothing
                cmbTo6.SelectedValue = Nothing

                chk1.Checked = False
                chk2.Checked = False
                chk3.Checked = False
                chk4.Checked = False
                chk5.Checked = False
                chk6.Checked = False

                ' "All Dates" must be an item of both preset lists, because setting SelectedValue
                ' to a value not in the list throws.
                cmbDate1.SelectedValue = "All Dates"
                cmbDate2.SelectedValue = "All Dates"

                ' Reads lblReportName, which has just been set, to rebuild cmbField1 to cmbField6.
                Call fp_GetFilterListNET()

            End If

        End If

    End Sub
    ''' <summary>
    ''' On first expand, fills a folder node with one selectable leaf per .rpt file in that folder,
    ''' skipping TEMPLATE.RPT. Errors are swallowed, which leaves the folder empty.
    ''' </summary>
    Protected Sub tv_TreeNodePopulate(ByVal sender As Object, _
        ByVal e As System.Web.UI.WebControls.TreeNodeEventArgs) Handles tv.TreeNodePopulate

        gs_ReportDir = Server.MapPath("..\Reports")
        Try

            Dim newNode As TreeNode = New TreeNode()
            ' e.Node is the folder being expanded, and the children are added to it directly.
            newNode = e.Node

            ' The node Value is the bare folder name set in fp_subFillReportGrps, giving a path
            ' such as "...\Reports\Billing".
            Dim mydir As String = gs_ReportDir & "\" & e.Node.Value

            If IO.Directory.Exists(mydir) Then

                Dim dir As String
                ' GetFiles returns full paths. Only the file name is kept for Text and Value, so
                ' the leaf's ValuePath ends in the file name that tv_SelectedNodeChanged turns
                ' into a path.
                For Each dir In Directory.GetFiles(mydir & "\", "*.rpt")

                    Dim tn As TreeNode = New TreeNode()
                    ' Leaf nodes only select. With PopulateOnDemand off, they raise no populate
                    ' event.
                    tn.SelectAction = TreeNodeSelectAction.Select
                    tn.Text = System.IO.Path.GetFileName(dir)
                    tn.Value = System.IO.Path.GetFileName(dir)
                    ' ToUpper makes the exclusion ignore letter case, so "Template.rpt" is hidden
                    ' too.
                    If tn.Value.ToUpper = "TEMPLATE.RPT" Then
                    Else
                        tn.PopulateOnDemand = False
                        newNode.ChildNodes.Add(tn)
                    End If

                Next

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Loads the report named in lblReportName and checks that every table it reads exists in the
    ''' database behind the session connection. It then lists in the field combos only the filter
    ''' fields whose table the report uses: date fields go to cmbField1 and cmbField2, the rest to
    ''' cmbField3 to cmbField6. Each list ends with a blank "None" item that starts selected.
    ''' Failures surface as a browser alert.
    ''' </summary>
    Private Sub fp_GetFilterListNET()
        gs_ReportDir = Server.MapPath("..\Reports")
        cmbField1.Items.Clear()
        cmbField2.Items.Clear()
        cmbField3.Items.Clear()
        cmbField4.Items.Clear()
        cmbField5.Items.Clear()
        cmbField6.Items.Clear()
        ' Holds a path such as "\Billing\Account Transaction.rpt", relative to the reports folder.
        Dim rpt_Name As String = lblReportName.Text

        cmbField1.DataSource = Nothing
        cmbField2.DataSource = Nothing
        cmbField3.DataSource = Nothing
        cmbField4.DataSource = Nothing
        cmbField5.DataSource = Nothing
        cmbField6.DataSource = Nothing


        ' Trim plus "" turns missing label text into an empty string, so with no report selected
        ' the method exits quietly.
        Dim ls_ReportFile As String = Trim(rpt_Name) & ""

        If ls_ReportFile = "" Then
            Exit Sub
        End If

        Dim ReportFile As String
        ' The relative path already starts with "\", so plain concatenation gives the full path.
        ReportFile = gs_ReportDir & ls_ReportFile

        Dim intindex As Short
        Dim ii As Short
        ' RTFilter holds the display names and RTFilterField the matching Crystal field
        ' references, at the same index from 1 to 99. Index 0 stays empty, and the loops below
        ' start at 1. fp_FillCombos and ff_CheckFilterStringNET match on these display names, so a
        ' label renamed here must also be renamed there.
        Dim RTFilter(99) As String
        Dim RTFilterField(99) As String

        RTFilter(1) = "Activity ID"
        RTFilterField(1) = "{Activity.ActivityID}"

        RTFilter(2) = "Activity Billable"
        ' The trailing space sits after the closing brace, so it does not change the table name
        ' cut out before the dot.
        RTFilterField(2) = "{Activity.ActivityBillable} "

        RTFilter(3) = "Activity Group"
        RTFilterField(3) = "{ActivityGroup.AGID}"

        RTFilter(4) = "Budget ID"
        RTFilterField(4) = "{Budget.BudgetID}"

        RTFilter(5) = "Client ID"
        RTFilterField(5) = "{Client.ClientID}"

        RTFilter(6) = "Client Zip Code"
        RTFilterField(6) = "{Client.ClientZip}"

        RTFilter(7) = "Client Group"
        RTFilterField(7) = "{ClientGroup.CGID}"

        RTFilter(8) = "Employee ID"
        RTFilterField(8) = "{Employee.EmployeeID}"

        RTFilter(9) = "Employee Department"
        RTFilterField(9) = "{Employee.EmpDepartment}"

        RTFilter(10) = "Employee Title"
        RTFilterField(10) = "{Employee.EmpTitle}"

        RTFilter(11) = "Employee Group"
        RTFilterField(11) = "{EmployeeGroup.EGID}"

        RTFilter(12) = "Expense ID"
        RTFilterField(12) = "{Expense.ExpID}"

        RTFilter(13) = "Expense Group"
        RTFilterField(13) = "{ExpenseGroup.XGID}"

        RTFilter(14) = "Exp Log Billable"
        RTFilterField(14) = "{ExpenseLog.ELBillable}"

        RTFilter(15) = "Exp Log Billed"
        RTFilterField(15) = "{ExpenseLog.ELBilled}"

        RTFilter(16) = "Exp Log Employee ID"
        RTFilterField(16) = "{ExpenseLog.EmployeeID}"

        RTFilter(17) = "Exp Log Expense ID"
        RTFilterField(17) = "{ExpenseLog.ExpID}"

        RTFilter(18) = "Exp Log Flag 1"
        RTFilterField(18) = "{ExpenseLog.ELFlag1}"

        RTFilter(19) = "Exp Log Flag 2"
        RTFilterField(19) = "{ExpenseLog.ELFlag2}"

        RTFilter(20) = "Exp Log Flag 3"
        RTFilterField(20) = "{ExpenseLog.ELFlag3}"

        RTFilter(21) = "Exp Log Posted"
        RTFilterField(21) = "{ExpenseLog.ELPosted}"

        RTFilter(22) = "Exp Log Project ID"
        RTFilterField(22) = "{ExpenseLog.ProjectID}"

        RTFilter(23) = "Fee Schedule ID"
        RTFilterField(23) = "{FeeSchedule.FSID}"

        RTFilter(24) = "Payment ID"
        ' The "xx" wrapping changes the table name cut out below. "xx{Payment.PayID}xx" gives
        ' "x{Payment", which matches no report table, so this entry and Transaction Pay ID never
        ' reach the lists.
        RTFilterField(24) = "xx{Payment.PayID}xx"

        RTFilter(25) = "Payment Client ID"
        RTFilterField(25) = "{Payment.ClientID}"

        RTFilter(26) = "Payment Retainer"
        RTFilterField(26) = "{Payment.PayRetainer}"

        RTFilter(27) = "Project ID"
        RTFilterField(27) = "{Project.ProjectID}"

        RTFilter(28) = "Parent Project ID"
        RTFilterField(28) = "{Project.ParentProjectID}"

        RTFilter(29) = "Project Budget ID"
        RTFilterField(29) = "{Project.BudgetID}"

        RTFilter(30) = "Project Client ID"
        RTFilterField(30) = "{Project.ClientID}"

        RTFilter(31) = "Project Contract Type"
        RTFilterField(31) = "{Project.ProjectConType}"

        RTFilter(32) = "Project Fee Schedule"
        RTFilterField(32) = "{Project.FSID}"

        RTFilter(33) = "Project Manager"
        RTFilterField(33) = "{Project.EmployeeID}"

        RTFilter(34) = "Project Status"
        RTFilterField(34) = "{Project.ProjectStatus}"

        RTFilter(35) = "Project Group"
        RTFilterField(35) = "{ProjectGroup.PGID}"

        RTFilter(36) = "Time Entry Activity ID"
        RTFilterField(36) = "{TimeEntry.ActivityID}"

        RTFilter(37) = "Time Entry Bill"
        RTFilterField(37) = "{TimeEntry.TEBill}"

        RTFilter(38) = "Time Entry Bill Status"
        RTFilterField(38) = "{TimeEntry.TEBillStatus}"
        RTFilter(39) = "Time Entry Employee ID"
        RTFilterField(39) = "{TimeEntry.EmployeeID}"

        RTFilter(40) = "Time Entry Extra Work"
        RTFilterField(40) = "{TimeEntry.TEXtraWork}"

        RTFilter(41) = "Time Entry Posted"
        RTFilterField(41) = "{TimeEntry.TEPosted}"

        RTFilter(42) = "Time Entry Flag 1"
        RTFilterField(42) = "{TimeEntry.TEFlag1}"

        RTFilter(43) = "Time Entry Flag 2"
        RTFilterField(43) = "{TimeEntry.TEFlag2}"

        RTFilter(44) = "Time Entry Flag 3"
        RTFilterField(44) = "{TimeEntry.TEFlag3}"

        RTFilter(45) = "Time Entry OT"

        RTFilterField(45) = "{TimeEntry.TEOT}"

        RTFilter(46) = "Time Entry Project ID"
        RTFilterField(46) = "{TimeEntry.ProjectID}"

        RTFilter(47) = "Time Entry Posted"
        RTFilterField(47) = "{TimeEntry.TEPosted}"

        RTFilter(48) = "Transaction Inv Num"
        RTFilterField(48) = "{TransactionTable.TransactionInvNum}"

        RTFilter(49) = "Transaction Pay ID"
        RTFilterField(49) = "xx{TransactionTable.PayID}xx"

        RTFilter(50) = "Transaction Project ID"
        RTFilterField(50) = "{TransactionTable.ProjectID}"

        RTFilter(51) = "Project ID (PC)"
        RTFilterField(51) = "{ProjectControl.ProjectID} "

        RTFilter(52) = "Time Expense Project ID"
        RTFilterField(52) = "{TimeExpense.ProjectID} "

        RTFilter(53) = "Time Expense Employee ID"
        RTFilterField(53) = "{TimeExpense.EmployeeID} "


        ' Entries 54 to 61 are date fields; the listing loop sends exactly this range to the two
        ' date filter rows.
        RTFilter(54) = "Employee Date Hired"
        RTFilterField(54) = "{Employee.EmpDateHired}"

        RTFilter(55) = "Exp Log Date"
        RTFilterField(55) = "{ExpenseLog.ELDate}"

        RTFilter(56) = "Payment Date"
        RTFilterField(56) = "{Payment.PayDate}"

        RTFilter(57) = "Project Start Date"
        RTFilterField(57) = "{Project.ProjectStartDate}"

        RTFilter(58) = "Time Entry Date"
        RTFilterField(58) = "{TimeEntry.TEDate}"

        RTFilter(59) = "Transaction Date"
        RTFilterField(59) = "{TransactionTable.TransactionDate}"

        RTFilter(60) = "Invoice Date"
        RTFilterField(60) = "{TransactionTable.InvoiceDate}"

        RTFilter(61) = "Time Expense Date"
        RTFilterField(61) = "{TimeExpense.TEDate}"


        RTFilter(62) = "Employee Other1"
        RTFilterField(62) = "{Employee.EmpOther1}"

        RTFilter(63) = "Employee Other2"
        RTFilterField(63) = "{Employee.EmpOther2}"

        RTFilter(64) = "Employee Other3"
        RTFilterField(64) = "{Employee.EmpOther3}"

        RTFilter(65) = "Employee Other4"
        RTFilterField(65) = "{Employee.EmpOther4}"

        RTFilter(66) = "Employee Other5"
        RTFilterField(66) = "{Employee.EmpOther5}"

        RTFilter(67) = "Client Other1"
        RTFilterField(67) = "{Client.ClientOther1}"

        RTFilter(68) = "Client Other2"
        RTFilterField(68) = "{Client.ClientOther2}"

        RTFilter(69) = "Client Other3"
        RTFilterField(69) = "{Client.ClientOther3}"

        RTFilter(70) = "Client Other4"
        RTFilterField(70) = "{Client.ClientOther4}"

        RTFilter(71) = "Client Other5"
        RTFilterField(71) = "{Client.ClientOther5}"

        RTFilter(72) = "Project Other1"
        RTFilterField(72) = "{Project.ProjectOther1}"

        RTFilter(73) = "Project Other2"
        RTFilterField(73) = "{Project.ProjectOther2}"

        RTFilter(74) = "Project Other3"
        RTFilterField(74) = "{Project.ProjectOther3}"

        RTFilter(75) = "Project Other4"
        RTFilterField(75) = "{Project.ProjectOther4}"

        RTFilter(76) = "Project Other5"
        RTFilterField(76) = "{Project.ProjectOther5}"

        RTFilter(77) = "Project Other6"
        RTFilterField(77) = "{Project.ProjectOther6}"

        RTFilter(78) = "Project Other7"
        RTFilterField(78) = "{Project.ProjectOther7}"


        RTFilter(79) = "Payment Method"
        RTFilterField(79) = "{Payment.PayMethod}"


        RTFilter(80) = "Time Expense Billable"
        RTFilterField(80) = "{TimeExpense.TEBill}"


        RTFilter(81) = "Time Expense Bill Status"
        RTFilterField(81) = "{TimeExpense.TEBillStatus}"

        RTFilter(82) = "Time Expense Approved"
        RTFilterField(82) = "{TimeExpense.TEPosted}"

        RTFilter(83) = "Time Expense Overtime"
        RTFilterField(83) = "{TimeExpense.TEOT}"

        RTFilter(84) = "Time Expense is Vendor"
        RTFilterField(84) = "{TimeExpense.IsSub}"

        RTFilter(85) = "Time Expense Extra"
        RTFilterField(85) = "{TimeExpense.TEXtraWork}"

        RTFilter(86) = "Time Expense Flag 1"
        RTFilterField(86) = "{TimeExpense.TEFlag1}"

        RTFilter(87) = "Time Expense Flag 2"
        RTFilterField(87) = "{TimeExpense.TEFlag2}"

        RTFilter(88) = "Time Expense Flag 3"
        RTFilterField(88) = "{TimeExpense.TEFlag3}"


        RTFilter(89) = "Time Expense Approval Status"
        RTFilterField(89) = "{TimeExpense.ApprovalStatus}"


        RTFilter(90) = "Time Expense Memo Exists"
        RTFilterField(90) = "{TimeExpense.TEMemoExists}"


        RTFilter(91) = "Time Expense Bill Rate"
        RTFilterField(91) = "{TimeExpense.TEBillRate}"

        RTFilter(92) = "Time Expense Cost Rate"
        RTFilterField(92) = "{TimeExpense.TECostRate}"

        RTFilter(93) = "Time Expense Reimbursable"
        RTFilterField(93) = "{ExpenseLog.Reimbursable}"

        RTFilter(94) = "Expense Paid to Employee"
        RTFilterField(94) = "{ExpenseLog.ELPaid}"

        RTFilter(95) = "Expense is Product"
        RTFilterField(95) = "{ExpenseLog.IsProduct}"

        RTFilter(96) = "Activity Active"
        RTFilterField(96) = "{Activity.IsInActive}"

        RTFilter(97) = "Expense Billable"
        RTFilterField(97) = "{Expense.ExpBillable}"

        RTFilter(98) = "Expense Active"
        RTFilterField(98) = "{Expense.IsInActive}"

        RTFilter(99) = "Time Expense Item"
        RTFilterField(99) = "{TimeExpense.ActivityID}"



        ' fileExists serves as the table-found flag. rtcode tells Err_Handler which message to
        ' show: 504 while loading, 0 after a successful load, and 99 for a missing table.
        Dim fileExists As Boolean
        Dim rtcode As Short

        'Check for report file
        rtcode = 504
        ' From here on, any runtime error jumps to Err_Handler with whatever rtcode holds at that
        ' moment, so the failing step picks the message.
        On Error GoTo Err_Handler

        Dim rReportDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        ' If Load throws, rtcode is still 504 and the user is told the file could not be found.
        rReportDoc.Load(ReportFile)
        rtcode = 0
        ' The OLE DB "Tables" schema has one row per table or view, and its third column (index 2)
        ' is the table name used in the match below. Session("cnGlobal") must hold an
        ' OleDbConnection, or CType fails.
        Dim dt As DataTable = CType(Session("cnGlobal"), OleDbConnection).GetSchema("Tables")
        ' Each table the report reads must appear by exact name among the database tables. The
        ' first missing table sets rtcode 99 and jumps to the alert before any field is listed.
        For intindex = 0 To rReportDoc.Database.Tables.Count - 1
            fileExists = False
            For ii = 0 To dt.Rows.Count - 1
                If rReportDoc.Database.Tables(intindex).Name = dt.Rows(ii).Item(2) Then
                    fileExists = True
                    Exit For
                End If
            Next

            If fileExists = False Then
                rtcode = 99
                GoTo Err_Handler
            End If

        Next

        ' For each of the 99 candidate fields, the table part of its reference is compared with
        ' the report's table names, and only fields on a table the report uses are offered.
        For intindex = 1 To 99
            Dim FullReportFieldName As String
            Dim tableName As String
            Dim Subintindex As Short
            Dim ReportFieldExists As Boolean

            ReportFieldExists = False

            FullReportFieldName = RTFilterField(intindex)
            Subintindex = 0
            tableName = 0

            For Subintindex = 0 To rReportDoc.Database.Tables.Count - 1


                ' Substring(1, IndexOf(".") - 1) takes the text between the first character and
                ' the dot, so "{Client.ClientID}" gives "Client".
                If (rReportDoc.Database.Tables(Subintindex).Name = FullReportFieldName.Substring(1, FullReportFieldName.IndexOf(".") - 1)) Then
                    ReportFieldExists = True
                    Exit For
                End If
            Next


            If ReportFieldExists = True Then

                ' For this one report, Payment Client ID and Payment Date are left out even when
                ' its tables contain them. The path must match exactly, including the leading
                ' backslash built in tv_SelectedNodeChanged.
                If ls_ReportFile = "\Billing\Account Transaction.rpt" And (RTFilter(intindex) = "Payment Client ID" Or RTFilter(intindex) = "Payment Date") Then
                    GoTo NextFilter
                End If
                ' Indexes 54 to 61 are the date fields and feed the two date rows; every other
                ' field feeds the four value rows.
                If intindex > 53 And intindex < 62 Then

                    Dim itm As ListItem = New ListItem
                    itm.Text = RTFilter(intindex)
                    itm.Value = RTFilterField(intindex)

                    ' The same ListItem object is added to both lists.
                    cmbField1.Items.Add(itm)
                    cmbField2.Items.Add(itm)

                Else
                    Dim itm As ListItem = New ListItem
                    itm.Text = RTFilter(intindex)
                    itm.Value = RTFilterField(intindex)

                    cmbField3.Items.Add(itm)
                    cmbField4.Items.Add(itm)
                    cmbField5.Items.Add(itm)
                    cmbField6.Items.Add(itm)

                End If


            Else
                ' A field whose table the report does not use is skipped.
                GoTo NextFilter
            End If
NextFilter:

        Next


        ' One shared blank item whose value "None" marks an unused row. In rows 3 to 6 its text "
        ' " trims to empty in ff_CheckFilterStringNET, so a row left on it adds no filter.
        Dim item2 As System.Web.UI.WebControls.ListItem = New System.Web.UI.WebControls.ListItem

        item2.Text = " "
        item2.Value = "None"

        cmbField1.Items.Add(item2)
        cmbField2.Items.Add(item2)
        cmbField3.Items.Add(item2)
        cmbField4.Items.Add(item2)
        cmbField5.Items.Add(item2)
        cmbField6.Items.Add(item2)

        'fill combos with default to select and local variables
        cmbField1.SelectedValue = "None"
        cmbField2.SelectedValue = "None"
        cmbField3.SelectedValue = "None"
        cmbField4.SelectedValue = "None"
        cmbField5.SelectedValue = "None"
        cmbField6.SelectedValue = "None"

        ' Releases the report document. The normal path exits before the handler, so the document
        ' is not closed twice.
        rReportDoc.Close()
        rReportDoc = Nothing
        Exit Sub

' Reached from any error after On Error GoTo, or by the explicit jump for a missing table. It
' closes the report if one exists and registers a JavaScript alert. The combos keep only what was
' added before the error, which is nothing in the load and missing-table cases.
Err_Handler:

        If rReportDoc IsNot Nothing Then rReportDoc.Close()
        Dim strMessage As String
        ' 504 means the file could not be loaded. Any other code (0 for a later error, 99 for a
        ' missing table) produces the incompatible-report message, with that code as its number.
        If rtcode = 504 Then
            strMessage = " BillQuick could not locate the following file" & ControlChars.Lf & ControlChars.Lf
            strMessage = strMessage & ReportFile & ControlChars.Lf & ControlChars.Lf
            strMessage = strMessage & " Please make sure the Project or Global settings are pointing" & ControlChars.Lf
            strMessage = strMessage & " to the correct file." & ControlChars.Lf & ControlChars.Lf
        Else
            Dim errnumber As Integer
            Dim errDesc As String

            errnumber = rtcode
            errDesc = "Not a BillQuick compatible Report file"

            strMessage = "Error #:" & errnumber & " - "
            strMessage = strMessage + New String(errDesc)
            strMessage = strMessage & ".Please ask your system administrator to contact technical support immediately."
        End If
        ' Escapes the message for a single-quoted JavaScript string. Backslashes are escaped
        ' first, so the "\'" and "\n" added next are not doubled; quotes and line feeds follow.
        ' The report path in the message contains backslashes, which is why the first step is
        ' needed.
        Page.ClientScript.RegisterClientScriptBlock(GetType(MoreReports), "Alert Message", "<script language=Javascript> alert('" & strMessage.Replace("\", "\\").Replace("'", "\'").Replace(ControlChars.Lf, "\n") & "' ); </script>")

    End Sub

    ''' <summary>
    ''' Fills the From and To lists of one value row (3 to 6) with the choices for the field picked
    ''' in comboname. The field's display name selects either a fixed in-memory table (Yes/No,
    ''' billed status, payment methods) or a SQL query on the session connection. Any error jumps to
    ''' ExitSub and the method ends silently.
    ''' </summary>
    Private Sub fp_FillCombos(ByRef comboname As DropDownList)

        Dim ls_MSG As String, ls_SQL As String, LCMBBOX1 As String, LCMBBOX2 As String
        Dim combo1 As DropDownList, combo2 As DropDownList
        ' A DropDownList's Text is its selected value, so the blank item (value "None") passes
        ' this check; its display text " " then matches no Case below.
        If comboname.Text.Trim = "" Then Exit Sub
        If comboname.SelectedValue Is Nothing Then Exit Sub
        On Error GoTo ExitSub
        Dim recordsetSQL As New DataTable
        Dim recordsetArray As New DataTable

        'Fill earlier name lookup combo box
        Dim items As String = comboname.SelectedItem.Text
        Dim ls_MSG2 As String
        Dim LMinidx As Short, LMaxIdx As Short
        ' Select Case takes the first matching Case, so "Expense Billable", which appears in two
        ' Cases, always takes the earlier Billable branch.
        Select Case items
            Case "Time Expense Item"
                'since time expense filter is currently just for custom special reports - otherwise just put in below to return all project reports:
                ls_SQL = "SELECT ActivityID as ID, ActivityDescription as Description FROM Activity WHERE isInActive=0 " & _
                            "UNION " & _
                            "SELECT ExpID AS ID, ExpDescription as Description FROM Expense WHERE isInActive=0 ORDER BY ID;"
                ' LCMBBOX1 names the column bound as value and LCMBBOX2 the column bound as text.
                ' Only the in-memory tables use LCMBBOX2, because SQL results bind LCMBBOX1 as
                ' both.
                LCMBBOX1 = "ID"
                LCMBBOX2 = "Description"
                ls_MSG = "ID"
                ls_MSG2 = "Description"
                LMaxIdx = -1
            Case "Activity ID", "Time Entry Activity ID"
                ls_SQL = "SELECT ActivityID, ActivityDescription FROM Activity WHERE isInActive=0 ORDER BY ActivityID;"
                LCMBBOX1 = "ActivityID"
                LCMBBOX2 = "ActivityDescription"
                ls_MSG = "Activity ID"
                ls_MSG2 = "Activity Description"
                LMaxIdx = -1
            Case "Activity Billable"
                ' Yes/No fields get a two-row table whose values are the stored numbers, -1 for
                ' Yes and 0 for No. ff_CheckFilterStringNET reads these values rather than the
                ' text, because this display name is in its coded-value list.
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Billable"
                LMinidx = 0
                LMaxIdx = 0
            Case "Activity Group"
                ls_SQL = "SELECT AGID, AGDesc FROM ActivityGroup ORDER BY AGID;"
                LCMBBOX1 = "AGID"
                LCMBBOX2 = "AGDesc"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1
            Case "Budget ID", "Project Budget ID"
                ls_SQL = "SELECT BudgetID, BudgetGroupDesc FROM Budget ORDER BY BudgetID;"
                LCMBBOX1 = "BudgetID"
                LCMBBOX2 = "BudgetGroupDesc"
                ls_MSG = "ID"
                ls_MSG2 = "Desc"
                LMaxIdx = -1
            Case "Client ID", "Payment Client ID", "Project Client ID"
                ls_SQL = "SELECT ClientID, ClientCompany FROM Client ORDER BY ClientID;"
                LCMBBOX1 = "ClientID"
                LCMBBOX2 = "ClientCompany"
                ls_MSG = "ID"
                ls_MSG2 = "Company"
                LMaxIdx = -1
            Case "Client Zip Code"
                ' DISTINCT single-column queries return one column, which is bound as both value
                ' and text.
                ls_SQL = "SELECT DISTINCT ClientZip FROM Client WHERE ClientZip IS NOT NULL AND ClientZip <> '' ORDER BY ClientZip;"
                LCMBBOX1 = "ClientZip"
                ls_MSG = "Zip Code"
                LMinidx = 0
                LMaxIdx = 0
            Case "Client Group"
                ls_SQL = "SELECT CGID, CGName FROM ClientGroup ORDER BY CGID;"
                LCMBBOX1 = "CGID"
                LCMBBOX2 = "CGName"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1

            ' These five display names share one employee list, because each filters on an
            ' employee ID.
            Case "Employee ID", "Exp Log Employee ID", "Project Manager", "Time Entry Employee ID", "Time Expense Employee ID"
                ls_SQL = "SELECT EmployeeID, EmpLName FROM Employee ORDER BY EmployeeID;"
                LCMBBOX1 = "EmployeeID"
                LCMBBOX2 = "EmpLName"
                ls_MSG = "ID"
                ls_MSG2 = "Last Name"
                LMaxIdx = -1

            Case "Employee Department"
                ls_SQL = "SELECT DISTINCT EmpDepartment FROM Employee WHERE EmpDepartment IS NOT NULL ORDER BY EmpDepartment;"
                LCMBBOX1 = "EmpDepartment"
                ls_MSG = "Department"
                LMinidx = 0
                LMaxIdx = 0
            Case "Employee Title"
                ls_SQL = "SELECT DISTINCT EmpTitle FROM Employee EmpTitle WHERE EmpTitle IS NOT NULL ORDER BY EmpTitle"
                LCMBBOX1 = "EmpTitle"
                ls_MSG = "Title"
                LMinidx = 0
                LMaxIdx = 0
            Case "Employee Group"
                ls_SQL = "SELECT EGID, EGName FROM EmployeeGroup ORDER BY EGID;"
                LCMBBOX1 = "EGID"
                LCMBBOX2 = "EGName"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1
            Case "Expense ID"
                ls_SQL = "SELECT ExpID, ExpDescription FROM Expense ORDER BY ExpID;"
                LCMBBOX1 = "ExpID"
                LCMBBOX2 = "ExpDescription"
                ls_MSG = "ID"
                ls_MSG2 = "Description"
                LMaxIdx = -1
            Case "Expense Group"
                ls_SQL = "SELECT XGID, XGName FROM ExpenseGroup ORDER BY XGID;"
                LCMBBOX1 = "XGID"
                LCMBBOX2 = "XGName"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1
            Case "Exp Log Billable"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Billable"
                LMinidx = 0
                LMaxIdx = 0
            Case "Exp Log Billed"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                ' Billed state is stored as a letter, P for billed and N for not billed, and shown
                ' as Yes and No.
                dr.Item("BoolDBvalue") = "P"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "N"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Billed"
                LMinidx = 0
                LMaxIdx = 0
            Case "Exp Log Expense ID"
                ls_SQL = "SELECT ExpID, ExpDescription FROM Expense ORDER BY ExpID;"
                LCMBBOX1 = "ExpID"
                LCMBBOX2 = "ExpDescription"
                ls_MSG = "ID"
                ls_MSG2 = "Description"
                LMaxIdx = -1
            Case "Exp Log Flag 1"
                ' The flag queries have no ORDER BY, so the list keeps whatever order the database
                ' returns.
                ls_SQL = "SELECT DISTINCT ELFlag1 FROM ExpenseLog WHERE ELFlag1 IS NOT NULL;"
                LCMBBOX1 = "ELFlag1"
                ls_MSG = "Flag 1"
                LMinidx = 2
                LMaxIdx = 0
            Case "Exp Log Flag 2"
                ls_SQL = "SELECT DISTINCT ELFlag2 FROM ExpenseLog WHERE ELFlag2 IS NOT NULL;"
                LCMBBOX1 = "ELFlag2"
                ls_MSG = "Flag 2"
                LMinidx = 2
                LMaxIdx = 0
            Case "Exp Log Flag 3"
                ls_SQL = "SELECT DISTINCT ELFlag3 FROM ExpenseLog WHERE ELFlag3 IS NOT NULL;"
                LCMBBOX1 = "ELFlag3"
                ls_MSG = "Flag 3"
                LMinidx = 2
                LMaxIdx = 0
            Case "Exp Log Posted"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Posted"
                LMinidx = 0
                LMaxIdx = 0
            Case "Exp Log Project ID", "Project ID", "Time Entry Project ID", "Transaction Project ID", "Project ID (PC)", "Time Expense Project ID"
                ls_SQL = "SELECT ProjectID, ProjectName FROM Project ORDER BY ProjectID;"
                LCMBBOX1 = "ProjectID"
                LCMBBOX2 = "ProjectName"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1

            Case "Parent Project ID"
                ' Lists only top-level projects, meaning rows where ProjectIsPhase is 0 or NULL.
                ls_SQL = "SELECT ProjectID, ProjectName FROM Project WHERE (ProjectIsPhase = 0 OR ProjectIsPhase IS NULL) ORDER BY ProjectID;"
                LCMBBOX1 = "ProjectID"
                LCMBBOX2 = "ProjectName"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1
            Case "Fee Schedule ID", "Project Fee Schedule"
                ' A fee schedule with no status counts as active here.
                ls_SQL = "SELECT FSID, FSName FROM FeeSchedule  WHERE (status IS NULL OR status = 'Active') ORDER BY FSID;"
                LCMBBOX1 = "FSID"
                LCMBBOX2 = "FSName"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1
            Case "Payment ID"
                ls_SQL = "SELECT PayID, ClientID FROM Payment ORDER BY PayID;"
                LCMBBOX1 = "PayID"
                LCMBBOX2 = "ClientID"
                ls_MSG = "ID"
                ls_MSG2 = "Client ID"
                LMaxIdx = -1
            Case "Payment Retainer"
                ls_SQL = "SELECT DISTINCT PayRetainer FROM Payment WHERE PayRetainer IS NOT NULL ORDER BY PayRetainer;"
                LCMBBOX1 = "PayRetainer"
                ls_MSG = "Retainer"
                LMinidx = 2
                LMaxIdx = 0
            Case "Project Contract Type"
                ls_SQL = "SELECT DISTINCT ProjectConType FROM Project WHERE ProjectConType IS NOT NULL ORDER BY ProjectConType;"
                LCMBBOX1 = "ProjectConType"
                ls_MSG = "Contract Type"
                LMinidx = 0
                LMaxIdx = 0
            Case "Project Status"
                ls_SQL = "SELECT DISTINCT ProjectStatus FROM Project WHERE ProjectStatus IS NOT NULL ORDER BY ProjectStatus;"
                LCMBBOX1 = "ProjectStatus"
                ls_MSG = "Status"
                LMinidx = 0
                LMaxIdx = 0
            Case "Project Group"
                ls_SQL = "SELECT PGID, PGName FROM ProjectGroup ORDER BY PGID;"
                LCMBBOX1 = "PGID"
                LCMBBOX2 = "PGName"
                ls_MSG = "ID"
                ls_MSG2 = "Name"
                LMaxIdx = -1
            Case "Time Expense Reimbursable"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Reimbursable"
                LMinidx = 0
                LMaxIdx = 0
            Case "Time Entry Bill", "Time Expense Billable", "Expense Paid to Employee", "Expense is Product", "Expense Billable"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Billable"
                LMinidx = 0
                LMaxIdx = 0
            Case "Time Entry Bill Status", "Time Expense Bill Status"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Billed"
                dr.Item("BoolDBvalue") = "P"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "UnBilled"
                dr.Item("BoolDBvalue") = "N"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Status"
                LMinidx = 0
                LMaxIdx = 0
            Case "Time Entry Extra Work", "Time Expense is Vendor", "Time Expense Extra", "Time Expense Memo Exists", "Activity Active", "Expense Billable", "Expense Active"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Extra Work"
                LMinidx = 0
                LMaxIdx = 0
            ' The Time Expense flag names take their choices from the TimeEntry flag columns.
            Case "Time Entry Flag 1", "Time Expense Flag 1"
                ls_SQL = "SELECT DISTINCT TEFlag1 FROM TimeEntry WHERE TEFlag1 IS NOT NULL;"
                LCMBBOX1 = "TEFlag1"
                ls_MSG = "Flag 1"
                LMinidx = 2
                LMaxIdx = 0
            Case "Time Entry Flag 2", "Time Expense Flag 2"
                ls_SQL = "SELECT DISTINCT TEFlag2 FROM TimeEntry WHERE TEFlag2 IS NOT NULL;"
                LCMBBOX1 = "TEFlag2"
                ls_MSG = "Flag 2"
                LMinidx = 2
                LMaxIdx = 0
            Case "Time Entry Flag 3", "Time Expense Flag 3"
                ls_SQL = "SELECT DISTINCT TEFlag3 FROM TimeEntry WHERE TEFlag3 IS NOT NULL;"
                LCMBBOX1 = "TEFlag3"
                ls_MSG = "Flag 3"
                LMinidx = 2
                LMaxIdx = 0
            Case "Time Expense Approval Status"
                ls_SQL = "SELECT DISTINCT TimeExpense.ApprovalStatus FROM TimeExpense WHERE TimeExpense.ApprovalStatus IS NOT NULL;"
                LCMBBOX1 = "ApprovalStatus"
                ls_MSG = "Approval Status"
                LMinidx = 2
                LMaxIdx = 0
            Case "Time Entry OT", "Time Expense Overtime"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Over Time"
                LMinidx = 0
                LMaxIdx = 0
            Case "Time Entry Posted", "Time Expense Approved"
                recordsetArray.Columns.Add("BoolText")
                recordsetArray.Columns.Add("BoolDBvalue")
                Dim dr As DataRow = recordsetArray.NewRow()
                dr.Item("BoolText") = "Yes"
                dr.Item("BoolDBvalue") = "-1"
                recordsetArray.Rows.Add(dr)
                dr = recordsetArray.NewRow()
                dr.Item("BoolText") = "No"
                dr.Item("BoolDBvalue") = "0"
                recordsetArray.Rows.Add(dr)
                LCMBBOX1 = "BoolDBvalue"
                LCMBBOX2 = "BoolText"
                ls_MSG = "Posted"
                LMinidx = 0
                LMaxIdx = 0
            Case "Transaction Inv Num"
                ls_SQL = "SELECT DISTINCT TransactionInvNum FROM TransactionTable WHERE TransactionInvNum IS NOT NULL ORDER BY TransactionInvNum;"
                LCMBBOX1 = "TransactionInvNum"
                ls_MSG = "Inv #"
                LMinidx = 0
                LMaxIdx = 0


            Case "Transaction Pay ID"
                ls_SQL = "SELECT DISTINCT PayID FROM TransactionTable WHERE PayID IS NOT NULL ORDER BY PayID;"
                LCMBBOX1 = "PayID"
                ls_MSG = "ID"
                LMinidx = 0
                LMaxIdx = 0

            Case "Employee Other1", "Employee Other2", "Employee Other3", "Employee Other4", "Employee Other5"
                Dim LOTHERFIELD As String
                ' The last character of the display name picks the column, so "Employee Other3"
                ' gives "EmpOther3". That character always comes from one of the names listed in
                ' this Case.
                LOTHERFIELD = "EmpOther" & items.Substring(items.Length - 1, 1)
                ls_SQL = "SELECT DISTINCT " & LOTHERFIELD & " FROM Employee "
                ls_SQL = ls_SQL & "WHERE (" & LOTHERFIELD & " IS NOT NULL) "
                ls_SQL = ls_SQL & "AND (" & LOTHERFIELD & " <> '');"
                LCMBBOX1 = LOTHERFIELD
                ls_MSG = "Value"
                LMinidx = 0
                LMaxIdx = 0
            Case "Client Other1", "Client Other2", "Client Other3", "Client Other4", "Client Other5"
                Dim LOTHERFIELD As String
                LOTHERFIELD = "ClientOther" & items.Substring(items.Length - 1, 1)
                ls_SQL = "SELECT DISTINCT " & LOTHERFIELD & " FROM Client "
                ls_SQL = ls_SQL & "WHERE (" & LOTHERFIELD & " IS NOT NULL) "
                ls_SQL = ls_SQL & "AND (" & LOTHERFIELD & " <> '');"
                LCMBBOX1 = LOTHERFIELD
                ls_MSG = "Value"
                LMinidx = 0
                LMaxIdx = 0
            Case "Project Other1", "Project Other2", "Project Other3", "Project Other4", "Project Other5", "Project Other6", "Project Other7"
                Dim LOTHERFIELD As String
                LOTHERFIELD = "ProjectOther" & items.Substring(items.Length - 1, 1)
                ls_SQL = "SELECT DISTINCT " & LOTHERFIELD & " FROM Project "
                ls_SQL = ls_SQL & "WHERE (" & LOTHERFIELD & " IS NOT NULL) "
                ls_SQL = ls_SQL & "AND (" & LOTHERFIELD & " <> '');"
                LCMBBOX1 = LOTHERFIELD
                ls_MSG = "Value"
                LMinidx = 0
                LMaxIdx = 0
            ' Payment methods are built in recordsetSQL, which is checked first when the data
            ' source is chosen. The values are codes 1 to 9 and "A", and the text is the method
            ' name.
            Case "Payment Method"
                Dim dr As DataRow
                recordsetSQL.Columns.Add("PayMethodText")
                recordsetSQL.Columns.Add("PayMethodValue")
                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Check"
                dr.Item("PayMethodValue") = "1"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Cash"
                dr.Item("PayMethodValue") = "2"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Credit"
                dr.Item("PayMethodValue") = "3"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Write Off"
                dr.Item("PayMethodValue") = "4"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Other"
                dr.Item("PayMethodValue") = "5"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Debit"
                dr.Item("PayMethodValue") = "6"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Credit Card"
                dr.Item("PayMethodValue") = "7"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "EFT"
                dr.Item("PayMethodValue") = "8"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "Money Order"
                dr.Item("PayMethodValue") = "9"
                recordsetSQL.Rows.Add(dr)

                dr = recordsetSQL.NewRow()
                dr.Item("PayMethodText") = "User Retainer"
                dr.Item("PayMethodValue") = "A"
                recordsetSQL.Rows.Add(dr)


                LCMBBOX1 = "PayMethodValue"
                LCMBBOX2 = "PayMethodText"
                ls_MSG = "Payment Method"
                LMinidx = 0
                LMaxIdx = 0
        End Select

        ' Maps the field list to its From/To pair by control ID. Any other list leaves combo1 as
        ' Nothing, and the error on the next use jumps to ExitSub.
        Dim LCMBINDEX As String = comboname.ID.ToUpper
        Select Case LCMBINDEX
            Case "CMBFIELD3"
                combo1 = cmbFrom3
                combo2 = cmbTo3
            Case "CMBFIELD4"
                combo1 = cmbFrom4
                combo2 = cmbTo4
            Case "CMBFIELD5"
                combo1 = cmbFrom5
                combo2 = cmbTo5
            Case "CMBFIELD6"
                combo1 = cmbFrom6
                combo2 = cmbTo6
        End Select

        combo1.Enabled = True
        combo2.Enabled = True
        Dim dtCombo As New DataTable
        ' An in-memory table takes priority, and ls_SQL is used only when neither table has rows.
        ' If no Case matched, ls_SQL is empty, the Fill call fails and control jumps to ExitSub.
        If recordsetSQL.Rows.Count > 0 Then
            dtCombo = recordsetSQL
        ElseIf recordsetArray.Rows.Count > 0 Then
            dtCombo = recordsetArray
        Else

            Dim adapter As New OleDbDataAdapter(ls_SQL, CType(Session("cnGlobal"), OleDbConnection))
            adapter.Fill(dtCombo)
            adapter.Dispose()
        End If


        ' Drops the previous binding and selection before the new field's data is bound.
        combo1.DataSource = Nothing
        combo2.DataSource = Nothing
        combo1.SelectedValue = Nothing
        combo2.SelectedValue = Nothing
        ' In-memory tables have separate text and value columns. SQL results bind their first
        ' named column as both, so two-column queries such as the client list show IDs only.
        If recordsetSQL.Rows.Count > 0 Or recordsetArray.Rows.Count > 0 Then

            combo1.DataTextField = LCMBBOX2
            combo1.DataValueField = LCMBBOX1
            combo2.DataTextField = LCMBBOX2
            combo2.DataValueField = LCMBBOX1


        Else
            combo1.DataTextField = LCMBBOX1
            combo1.DataValueField = LCMBBOX1
            combo2.DataTextField = LCMBBOX1
            combo2.DataValueField = LCMBBOX1
        End If
        ' Both lists are bound to the same table, so From and To offer identical choices.
        combo1.DataSource = dtCombo
        combo1.DataBind()

        combo2.DataSource = dtCombo
        combo2.DataBind()

        Exit Sub
ExitSub:
    End Sub

    ''' <summary>
    ''' One handler serves rows 3 to 6; the date rows 1 and 2 use preset combos instead. sender is
    ''' passed to a DropDownList parameter through VB's implicit conversion.
    ''' </summary>
    Protected Sub cmbField3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbField3.SelectedIndexChanged, cmbField4.SelectedIndexChanged, cmbField5.SelectedIndexChanged, cmbField6.SelectedIndexChanged
        If DirectCast(sender, DropDownList).SelectedValue Is Nothing Then Exit Sub
        Call fp_FillCombos(sender)

    End Sub

    ''' <summary>
    ''' Turns the preset chosen in cmbDate1 into a From/To pair using gp_selStaticDate, and ticks
    ''' row 1 for any preset except "All Dates". Because of On Error Resume Next, a failing call
    ''' still lets the checkbox be updated.
    ''' </summary>
    Protected Sub cmbDate1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDate1.SelectedIndexChanged
        Dim LDTDATE1, LDTDATE2 As Date
        On Error Resume Next
        Call gp_selStaticDate(cmbDate1.Text, LDTDATE1, LDTDATE2)
        ' The Date is written as text in the current culture's format, which IsDate parses back
        ' before printing.
        dateFrom1.Text = LDTDATE1
        dateTo1.Text = LDTDATE2
        If cmbDate1.Text = "All Dates" Then
            chk1.Checked = False
        Else
            chk1.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Does for the second date row what cmbDate1_SelectedIndexChanged does for the first.
    ''' </summary>
    Protected Sub cmbDate2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDate2.SelectedIndexChanged
        Dim LDTDATE1, LDTDATE2 As Date
        On Error Resume Next
        Call gp_selStaticDate(cmbDate2.Text, LDTDATE1, LDTDATE2)
        dateFrom2.Text = LDTDATE1
        dateTo2.Text = LDTDATE2
        If cmbDate2.Text = "All Dates" Then
            chk2.Checked = False
        Else
            chk2.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Builds the record selection from the checked filter rows plus the free-text query and passes
    ''' it with the report path to gp_PrintReportNET. It then either alerts the returned message or
    ''' opens Report_View.aspx in a popup named after the report. With no report selected it does
    ''' nothing.
    ''' </summary>
    Private Sub fp_Print(ByRef PRorPV As String)
        Dim LBoolAPPENDDATA As Boolean = True
        Dim ls_FileName As String, ls_ReportFile As String, ls_msg As String
        Dim ls_FilterString As String
        Dim ls_query As String

        gs_ReportDir = Server.MapPath("..\Reports")
        ' Set only from chkAppend and passed on to gp_PrintReportNET.
        Dim LINTAPPENDDATA As Boolean = False 'previously named intransent, reintroduced by move global so lookout

        ls_ReportFile = Trim(lblReportName.Text) & ""

        If ls_ReportFile = "" Then
        Else
            ' Full report path, built the same way as in fp_GetFilterListNET.
            ls_FileName = gs_ReportDir & ls_ReportFile

            If chkAppend.Checked = True Then
                LINTAPPENDDATA = True
            End If

            'Check to see if we need to add any following AND's
            ls_FilterString = ff_FilterStringNET(ls_FileName)

            ' txtQuery holds a selection formula typed by the user, which is wrapped in
            ' parentheses and joined to the built filter.
            ls_query = Trim(txtQuery.Text) & ""
            'Add other existing criteria if required
            If ls_query = "" Then
            Else

                ' With row filters present, a checked OptQSa joins the query with AND
                ' (LBoolAPPENDDATA is True, so that Case matches a checked box) and an unchecked
                ' one joins with OR. For example, "({Client.ClientID} >= 'A' AND {Client.ClientID}
                ' <= 'C')" with query "X" gives "... AND (X)". With no row filters the query
                ' stands alone as "(X)".
                If Len(Trim(ls_FilterString)) > 0 Then
                    'Attach the filter string only if user entered some filter values

                    'Set the option buttons

                    Select Case OptQSa.Checked
                        Case False
                            ls_FilterString = ls_FilterString & " or (" & ls_query & ")"

                        Case LBoolAPPENDDATA
                            ls_FilterString = ls_FilterString & " AND (" & ls_query & ")"

                    End Select

                Else
                    ls_FilterString = "(" & ls_query & ")"

                End If
            End If

            ' Single-element arrays passed empty to gp_PrintReportNET.
            Dim report_parameters(0) As String
            Dim report_values(0) As String
            ' The window name is the file name between the last "\" and the first ".", stripped of
            ' spaces, brackets, hyphens, commas and ampersands. "\Billing\Account Transaction.rpt"
            ' gives "AccountTransaction".
            Dim lspreview_ReportTITLE As String = ls_ReportFile.Substring(ls_ReportFile.LastIndexOf("\") + 1, ls_ReportFile.IndexOf(".") - ls_ReportFile.LastIndexOf("\") - 1)
            lspreview_ReportTITLE = Replace$(lspreview_ReportTITLE, " ", "")
            lspreview_ReportTITLE = Replace$(lspreview_ReportTITLE, "(", "")
            lspreview_ReportTITLE = Replace$(lspreview_ReportTITLE, ")", "")
            lspreview_ReportTITLE = Replace$(lspreview_ReportTITLE, "-", "")
            lspreview_ReportTITLE = Replace$(lspreview_ReportTITLE, ",", "")
            lspreview_ReportTITLE = Replace$(lspreview_ReportTITLE, "-", "")
            lspreview_ReportTITLE = Replace$(lspreview_ReportTITLE, "&", "")
            'Logic: page, filename (with path), filter, report_parameters, report_values

            Dim reportname As String = "Report_View.aspx"
            Dim reporttype As String = "PV"
            Dim doalert As Short = False
            Dim report_appendValue As String = ""  'parameters used to recreate report.
            ' A non-empty return is treated as a message to show; an empty return means the popup
            ' can open.
            ls_msg = gp_PrintReportNET(reporttype, ls_FileName, ls_FilterString, doalert, report_parameters, report_values, report_appendValue, LINTAPPENDDATA, "", False)

            If ls_msg <> "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(MoreReports), "Alert Message", "<script language=Javascript> alert('" & ls_msg & "' ); </script>")
                Exit Sub
            End If
            ' Registered as a script block on the postback response. Because window.open reuses a
            ' window with the same name, repeat views of one report land in one window.
            Page.ClientScript.RegisterClientScriptBlock(GetType(MoreReports), "MyWin", "<script language=Javascript> var RptWnd=window.open('" & reportname & "','" & lspreview_ReportTITLE & "','status=0,top=20,left=70,toolbar=0,height=800,scrollbars=1,resizable=1, width=900');RptWnd.focus();</script>")
        End If

    End Sub

    ''' <summary>
    ''' Joins the filters of the checked rows 1 to 6, in that order, into one record selection
    ''' formula. ff_CheckFilterStringNET builds each row. The first non-empty result is used as is,
    ''' and every later one comes back already prefixed with " AND " or " OR " because iFilcount is
    ''' -1 by then.
    ''' </summary>
    Private Function ff_FilterStringNET(ByRef ls_ReportFile As String) As String
        Dim FilterString As String = ""
        Dim RField1 As String = ""
        Dim ls_FiString As String = ""
        Dim iFilcount As Short = 0

        If chk1.Checked Then
            RField1 = ff_CheckFilterStringNET(1, iFilcount, ls_ReportFile)
            If RField1 <> "" Then ' ***** iFilcount is really the number of filters, both here and in rpt_nullreports it is increased by 1 -originally it was a flag so when increased by 1 it was no longer 0 '
                If ls_FiString <> "" Then
                    ls_FiString = ls_FiString & " " & RField1
                Else
                    ls_FiString = RField1
                End If
                ' From here on each row's result carries its own connector. For example, row 1
                ' giving "(A)" and row 3 with its AND option giving " AND (B)" join with a space
                ' as "(A)  AND (B)".
                iFilcount = -1
            End If
        End If

        If chk2.Checked Then

            RField1 = ff_CheckFilterStringNET(2, iFilcount, ls_ReportFile)
            If RField1 <> "" Then
                If ls_FiString <> "" Then
                    ls_FiString = ls_FiString & " " & RField1
                Else
                    ls_FiString = RField1
                End If
                iFilcount = -1
            End If
        End If


        If chk3.Checked Then

            RField1 = ff_CheckFilterStringNET(3, iFilcount, ls_ReportFile)
            If RField1 <> "" Then
                If ls_FiString <> "" Then
                    ls_FiString = ls_FiString & " " & RField1
                Else
                    ls_FiString = RField1
                End If
                iFilcount = -1
            End If
        End If


        If chk4.Checked Then

            RField1 = ff_CheckFilterStringNET(4, iFilcount, ls_ReportFile)
            If RField1 <> "" Then
                If ls_FiString <> "" Then
                    ls_FiString = ls_FiString & " " & RField1
                Else
                    ls_FiString = RField1
                End If
                iFilcount = -1
            End If
        End If


        If chk5.Checked Then

            RField1 = ff_CheckFilterStringNET(5, iFilcount, ls_ReportFile)
            If RField1 <> "" Then
                If ls_FiString <> "" Then
                    ls_FiString = ls_FiString & " " & RField1
                Else
                    ls_FiString = RField1
                End If
                iFilcount = -1
            End If
        End If

        If chk6.Checked Then

            RField1 = ff_CheckFilterStringNET(6, iFilcount, ls_ReportFile)
            If RField1 <> "" Then
                If ls_FiString <> "" Then
                    ls_FiString = ls_FiString & " " & RField1
                Else
                    ls_FiString = RField1
                End If
                iFilcount = -1
            End If
        End If
        ' An empty result means no row contributed, and fp_Print then treats the filter as absent.
        FilterString = ls_FiString

        ff_FilterStringNET = FilterString

    End Function

    ''' <summary>
    ''' Builds the filter text for one row. Rows 1 and 2 are date ranges taken from their text
    ''' boxes; rows 3 to 6 take the field and the From/To choices from their combos.
    ''' gf_GetReportFieldName supplies the field reference and its type, and the clause is dropped
    ''' when ff_CheckFilterCrystalNET cannot find that field in the report. An empty string means
    ''' the row adds nothing.
    ''' </summary>
    Private Function ff_CheckFilterStringNET(ByRef FilterNum As Short, ByRef firstfilled As Short, ByRef ReportFile As String) As String
        Dim ls_String As String
        Dim LISSTRING As Short = 0, ISINTEGER As Short = 0
        Dim la_String As String = "", Filter As String = ""
        'so many crystal reports needs a new date function or widen the screen for a second date
        Dim LCONFIRMREPORTFIELDNAME(39) As String
        LCONFIRMREPORTFIELDNAME(0) = "Payment Method"
        LCONFIRMREPORTFIELDNAME(1) = "Activity Billable"
        LCONFIRMREPORTFIELDNAME(2) = "Exp Log Billable"
        LCONFIRMREPORTFIELDNAME(3) = "Exp Log Billed"
        LCONFIRMREPORTFIELDNAME(4) = "Time Entry Bill Status"
        LCONFIRMREPORTFIELDNAME(5) = "Time Entry Extra Work"
        LCONFIRMREPORTFIELDNAME(6) = "Time Entry Bill"
        LCONFIRMREPORTFIELDNAME(7) = "Time Entry OT"
        LCONFIRMREPORTFIELDNAME(8) = "Time Entry Posted"
        LCONFIRMREPORTFIELDNAME(9) = "Time Expense Overtime"
        LCONFIRMREPORTFIELDNAME(10) = "Time Expense Billable"
        LCONFIRMREPORTFIELDNAME(11) = "Time Expense is Vendor"
        LCONFIRMREPORTFIELDNAME(12) = "Time Expense Extra"
        LCONFIRMREPORTFIELDNAME(13) = "Time Expense Flag 1"
        LCONFIRMREPORTFIELDNAME(14) = "Time Expense Flag 2"
        LCONFIRMREPORTFIELDNAME(15) = "Time Expense Flag 3"
        LCONFIRMREPORTFIELDNAME(16) = "Time Expense Memo Exists"
        LCONFIRMREPORTFIELDNAME(17) = "Time Expense Reimbursable"
        LCONFIRMREPORTFIELDNAME(18) = "Expense Paid to Employee"
        LCONFIRMREPORTFIELDNAME(19) = "Expense is Product"

        LCONFIRMREPORTFIELDNAME(20) = "Time Expense Approved"
        LCONFIRMREPORTFIELDNAME(21) = "Time Expense Billable"
        LCONFIRMREPORTFIELDNAME(22) = "Time Expense Bill Status"
        LCONFIRMREPORTFIELDNAME(23) = "Time Expense Approved"
        LCONFIRMREPORTFIELDNAME(24) = "Time Expense Overtime"
        LCONFIRMREPORTFIELDNAME(25) = "Time Expense is Vendor"
        LCONFIRMREPORTFIELDNAME(26) = "Time Expense Extra"
        LCONFIRMREPORTFIELDNAME(27) = "Time Expense Flag 1"
        LCONFIRMREPORTFIELDNAME(28) = "Time Expense Flag 2"
        LCONFIRMREPORTFIELDNAME(29) = "Time Expense Flag 3"
        LCONFIRMREPORTFIELDNAME(30) = "Time Expense Approval Status"
        LCONFIRMREPORTFIELDNAME(31) = "Time Expense Memo Exists"
        LCONFIRMREPORTFIELDNAME(32) = "Time Expense Reimbursable"
        LCONFIRMREPORTFIELDNAME(33) = "Expense Paid to Employee"
        LCONFIRMREPORTFIELDNAME(34) = "Expense is Product"

        LCONFIRMREPORTFIELDNAME(35) = "Activity Active"
        LCONFIRMREPORTFIELDNAME(36) = "Expense Billable"
        LCONFIRMREPORTFIELDNAME(37) = "Expense Active"
        LCONFIRMREPORTFIELDNAME(38) = "Time Expense Item"

        LCONFIRMREPORTFIELDNAME(39) = "Exp Log Posted"
        'Make sure it can be sorted betwen 0 and 40

        Dim SearchString As String
        ' Array.BinarySearch needs a sorted array, so the list is sorted before any search. The
        ' repeated names do not change whether a search succeeds.
        Array.Sort(LCONFIRMREPORTFIELDNAME)

        Dim RFILTER As String, RvalueFrom As String, RvalueTo As String, RProgressive As Short

        Select Case FilterNum      ' ***** Used to run on (1, 1) for button click; (1, 2) for report preview and print - must have been a different screen with more fields '
            ' Case 1 has no emptiness check; both click handlers run IsDate on row 1's texts
            ' before fp_Print runs.
            Case 1
                'earlier named rpt_nullreports inputs are FilterNum firstfilled so can be used as is
                'no need for reportile when straight filter string house fieldname from builder '
                RFILTER = Trim(cmbField1.SelectedItem.Text) & ""
                RvalueFrom = dateFrom1.Text
                RvalueTo = dateTo1.Text
                ' Assigning Checked to a Short gives -1 or 0. Case True matches -1, so the option
                ' selects AND and otherwise OR.
                RProgressive = opt1a.Checked

            Case 2
                RFILTER = Trim(cmbField2.SelectedItem.Text) & ""
                RvalueFrom = dateFrom2.Text
                RvalueTo = dateTo2.Text
                RProgressive = opt2a.Checked

                ' The If branch is empty and the Else returns, so a missing field or bound gives
                ' an empty filter.
                If RFILTER <> "" And RvalueFrom <> "" And RvalueTo <> "" Then

                Else
                    Return la_String
                End If

            Case 3
                'was field combo here has the player index as number and display version is text
                RFILTER = Trim(cmbField3.SelectedItem.Text) & ""
                SearchString = RFILTER

                ' A negative result means the name is not in the coded list, so the displayed text
                ' is used; for SQL-bound lists the text and the value are the same anyway.
                If Array.BinarySearch(LCONFIRMREPORTFIELDNAME, SearchString) < 0 Then
                    'match wasn't found on list
                    RvalueFrom = Trim(cmbFrom3.SelectedItem.Text) & ""
                    RvalueTo = Trim(cmbTo3.SelectedItem.Text) & ""
                Else
                    'match was found on list
                    RvalueFrom = Trim(cmbFrom3.SelectedValue) & ""
                    RvalueTo = Trim(cmbTo3.SelectedValue) & ""
                End If

                RProgressive = Opt3a.Checked

                ' The blank "None" item trims to "", so a row left on it returns no filter even
                ' when it is ticked.
                If RFILTER <> "" And RvalueFrom <> "" And RvalueTo <> "" Then

                Else
                    Return la_String
                End If


            Case 4
                RFILTER = Trim(cmbField4.SelectedItem.Text) & ""
                SearchString = RFILTER

                If Array.BinarySearch(LCONFIRMREPORTFIELDNAME, SearchString) < 0 Then
                    'match wasn't found on list
                    RvalueFrom = Trim(cmbFrom4.SelectedItem.Text) & ""
                    RvalueTo = Trim(cmbTo4.SelectedItem.Text) & ""
                Else
                    'match was found on list
                    RvalueFrom = Trim(cmbFrom4.SelectedValue) & ""
                    RvalueTo = Trim(cmbTo4.SelectedValue) & ""
                End If

                RProgressive = Opt4a.Checked

                If RFILTER <> "" And RvalueFrom <> "" And RvalueTo <> "" Then

                Else
                    Return la_String
                End If


            Case 5
                RFILTER = Trim(cmbField5.SelectedItem.Text) & ""
                SearchString = RFILTER

                If Array.BinarySearch(LCONFIRMREPORTFIELDNAME, SearchString) < 0 Then
                    'match wasn't found on list
                    RvalueFrom = Trim(cmbFrom5.SelectedItem.Text) & ""
                    RvalueTo = Trim(cmbTo5.SelectedItem.Text) & ""
                Else
                    'match was found on list
                    RvalueFrom = Trim(cmbFrom5.SelectedValue) & ""
                    RvalueTo = Trim(cmbTo5.SelectedValue) & ""
                End If
                RProgressive = Opt5a.Checked

                If RFILTER <> "" And RvalueFrom <> "" And RvalueTo <> "" Then

                Else
                    Return la_String
                End If


            Case 6
                RFILTER = Trim(cmbField6.SelectedItem.Text) & ""
                SearchString = RFILTER

                If Array.BinarySearch(LCONFIRMREPORTFIELDNAME, SearchString) < 0 Then
                    'match wasn't found on list
                    RvalueFrom = Trim(cmbFrom6.SelectedItem.Text) & ""
                    RvalueTo = Trim(cmbTo6.SelectedItem.Text) & ""
                Else
                    'match was found on list
                    RvalueFrom = Trim(cmbFrom6.SelectedValue) & ""
                    RvalueTo = Trim(cmbTo6.SelectedValue) & ""
                End If

                RProgressive = Opt6a.Checked

                If RFILTER <> "" And RvalueFrom <> "" And RvalueTo <> "" Then

                Else
                    Return la_String
                End If

            Case Else
                Return la_String

        End Select

        Dim ls_ReportFieldName As String
        Dim Fieldexists As Short

        ' Date rows build Crystal Date(year, month, day) literals from the parsed texts. Value
        ' rows build a quoted, unquoted or numeric range, depending on the type
        ' gf_GetReportFieldName reports in ls_String.
        If FilterNum = 1 Or FilterNum = 2 Then

            ls_ReportFieldName = gf_GetReportFieldName(RFILTER, ls_String)

            Dim fromYear, fromMonth, fromDay As String
            Dim toYear, toMonth, toDay As String

            'begin date section
            fromYear = CDate(RvalueFrom).Year
            fromMonth = CDate(RvalueFrom).Month
            fromDay = CDate(RvalueFrom).Day

            toYear = CDate(RvalueTo).Year
            toMonth = CDate(RvalueTo).Month
            toDay = CDate(RvalueTo).Day

            ' Produces "({field} >= Date(y, m, d) AND {field} <= Date(y, m, d))", with the two
            ' bounds taken as entered and not reordered.
            Filter = "("
            Filter = Filter & ls_ReportFieldName & " >= Date(" & fromYear & ", " & fromMonth & ", " & fromDay & ") "
            Filter = Filter & "AND " & ls_ReportFieldName & " <= Date(" & toYear & ", " & toMonth & ", " & toDay & ")"
            Filter = Filter & ")"
            'end date section

            Fieldexists = ff_CheckFilterCrystalNET(ReportFile, ls_ReportFieldName, RFILTER)
            ' Fieldexists holds the Boolean as a Short, -1 or 0. A connector is added only after
            ' an earlier row has produced text; otherwise the clause stands first without one.
            If Fieldexists = True Then
                If firstfilled = -1 And Filter <> "" Then
                    Select Case RProgressive
                        Case True
                            Filter = " AND " & Filter
                        Case False
                            Filter = " OR " & Filter
                    End Select
                End If

            Else
                ' The field is not in the report, so the row adds nothing, and the caller leaves
                ' iFilcount as it was.
                Filter = ""
            End If

        Else

            ls_String = ""
            ls_ReportFieldName = gf_GetReportFieldName(RFILTER, ls_String)

            ' "Boolean" sets LISSTRING and "Integer" sets ISINTEGER. Any other type, including an
            ' empty one, is treated as text.
            If ls_String = "Boolean" Then LISSTRING = -1
            If ls_String = "Integer" Then ISINTEGER = -1

            If LISSTRING = 0 Then
                If ISINTEGER = 0 Then
                    Filter = "("
                    ' Text bounds are wrapped in single quotes, with embedded quotes doubled, so a
                    ' value O'Neil becomes 'O''Neil'.
                    Filter = Filter & ls_ReportFieldName & " >= '" & Replace(RvalueFrom, "'", "''") & "' "
                    Filter = Filter & "AND " & ls_ReportFieldName & " <= '" & Replace(RvalueTo, "'", "''") & "'"
                    Filter = Filter & ")"
                Else
                    If Filter = "" Then Filter = Filter & "("
                    ' Integer bounds are inserted unquoted, exactly as chosen.
                    Filter = Filter & ls_ReportFieldName & " >= " & RvalueFrom & " "
                    Filter = Filter & "AND " & ls_ReportFieldName & " <= " & RvalueTo & ""
                    Filter = Filter & ")"
                End If
            Else
                Dim ls_LowValue, ls_HighValue As String
                ' Boolean bounds are compared as integers and swapped if needed, so the range runs
                ' from low to high. From "0" (No) and To "-1" (Yes) give ">= -1 AND <= 0", which
                ' matches both values.
                If CInt(RvalueFrom) <= CInt(RvalueTo) Then
                    ls_LowValue = RvalueFrom
                    ls_HighValue = RvalueTo
                Else
                    ls_LowValue = RvalueTo
                    ls_HighValue = RvalueFrom
                End If
                Filter = "("
                Filter = Filter & ls_ReportFieldName & " >= " & CInt(ls_LowValue) & " AND " & ls_ReportFieldName & " <= " & CInt(ls_HighValue) & ")"
            End If

            ' FieldName is ByRef, so this call also strips the braces from ls_ReportFieldName.
            ' Filter has already been built by then, so the clause keeps its braces.
            Fieldexists = ff_CheckFilterCrystalNET(ReportFile, ls_ReportFieldName, RFILTER)
            If Fieldexists = True Then
                If firstfilled = -1 And Filter <> "" Then
                    Select Case RProgressive
                        Case True
                            Filter = " AND " & Filter
                        Case False
                            Filter = " OR " & Filter
                    End Select
                End If

            Else
                Filter = ""
            End If

        End If

        ' Empty when the field is missing from the report.
        la_String = Filter
        Return la_String

    End Function

    ''' <summary>
    ''' Reports whether the report uses the given field. It loads the report through its Report
    ''' Application Server client document, finds the table by alias and looks the field up by its
    ''' formula name. Finally closes the report even when a call throws, and the error then reaches
    ''' the caller. An empty field name returns False without loading anything.
    ''' </summary>
    Private Function ff_CheckFilterCrystalNET(ByRef ReportFile As String, ByRef FieldName As String, ByRef EasyName As String) As Boolean
        Dim rptDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim rptConn As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument
        Dim Tables As CrystalDecisions.ReportAppServer.DataDefModel.Tables
        Dim BTable As CrystalDecisions.ReportAppServer.DataDefModel.Table
        Dim IsInReport As Boolean

        Dim TabletoFind As String, FieldToFind As String
        Dim dotspot As Short
        Dim TableCtr As Short
        Dim FieldCtr As Short

        ' Exiting a Function without setting its value returns the Boolean default, False.
        If FieldName = vbNullString Then Exit Function


        rptDoc = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try
        rptDoc.Load(ReportFile)
        rptConn = rptDoc.ReportClientDocument

        ' Removes the surrounding braces, so "{Client.ClientID}" becomes "Client.ClientID".
        ' Because the parameter is ByRef, the caller's variable changes too.
        FieldName = FieldName.Substring(1, FieldName.Length - 2)

        ' Splits at the first dot into table "Client" and field "ClientID". The table is matched
        ' by its alias in the report.
        dotspot = FieldName.IndexOf(".")
        TabletoFind = FieldName.Substring(0, dotspot)
        FieldToFind = FieldName.Substring(dotspot + 1, FieldName.Length - dotspot - 1)

        Tables = rptConn.DatabaseController.Database.Tables
        TableCtr = Tables.FindByAlias(TabletoFind)
        BTable = Tables.Item(TableCtr)

        ' Find matches the field by its formula display name in the US English locale and returns
        ' -1 when the field is absent.
        FieldCtr = BTable.DataFields.Find(FieldToFind, CrystalDecisions.ReportAppServer.DataDefModel.CrFieldDisplayNameTypeEnum.crFieldDisplayNameFormula, CrystalDecisions.ReportAppServer.DataDefModel.CeLocale.ceLocaleEnglishUS)

        If FieldCtr = -1 Then

            IsInReport = False

        Else
            IsInReport = True

        End If

        Finally
            rptDoc.Close()
        End Try
        rptDoc = Nothing
        Return IsInReport

    End Function

    ''' <summary>
    ''' Before printing, shows an alert and stops when row 1 is ticked and either of its date texts
    ''' is not a date. Row 2's dates are checked only when row 2 is ticked.
    ''' </summary>
    Protected Sub cmdViewReports_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdViewReports.Click

        If (chk1.Checked = True) And ((Not IsDate(dateFrom1.Text)) Or (Not IsDate(dateTo1.Text))) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(MoreReports), "Alert Message", "<script language=Javascript> alert('Please Enter Valid Date(s).');</script>")
            Exit Sub
        End If

        If (chk2.Checked = True) Then

            If ((Not IsDate(dateFrom2.Text)) Or (Not IsDate(dateTo2.Text))) Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(MoreReports), "Alert Message", "<script language=Javascript> alert('Please Enter Valid Date(s).');</script>")
                Exit Sub
            End If
        End If

        Call fp_Print("PV")

    End Sub

    ''' <summary>
    ''' Runs the same date checks as cmdViewReports_Click, for the link version of the view button,
    ''' then prints.
    ''' </summary>
    Protected Sub lnkViewReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkViewReport.Click
        If (chk1.Checked = True) And ((Not IsDate(dateFrom1.Text)) Or (Not IsDate(dateTo1.Text))) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(MoreReports), "Alert Message", "<script language=Javascript> alert('Please Enter Valid Date(s).');</script>")
            Exit Sub
        End If

        If (chk2.Checked = True) Then

            If ((Not IsDate(dateFrom2.Text)) Or (Not IsDate(dateTo2.Text))) Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(MoreReports), "Alert Message", "<script language=Javascript> alert('Please Enter Valid Date(s).');</script>")
                Exit Sub
            End If
        End If

        Call fp_Print("PV")
    End Sub


End Class
