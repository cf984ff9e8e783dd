Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportAppServer
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportAppServer.ClientDoc
Imports System.Data.OleDb
Imports System.Web.HttpContext

''' <summary>
''' Helpers that run Crystal Reports documents for the web session. They load a report file, check
''' its tables, point its connections at the session's database and fill known formula fields from
''' session and company settings. They then merge selection formulas and show, mail or export the
''' result. Shared state lives in the ASP.NET session (connection, user, company values) and in
''' per-request items; the only module field is the report folder path.
''' </summary>
Public Module mdlReports
    ''' <summary>
    ''' Root folder for the fallback report search in gf_GetCorrectPath. It is fixed once per
    ''' application domain from the application's physical path. Only its immediate subfolders are
    ''' searched, not the folder itself.
    ''' </summary>
    Private gs_ReportDir As String = System.Web.HttpRuntime.AppDomainAppPath & "Reports"

    ' The company labels are kept per request (in HttpContext.Items), as requests of other sessions,
    ' on other data files, run reports at the same time.
    Private ReadOnly Property gs_Company_CusLabels As String()
        Get
            ' Created lazily on first read in each request. New String(15) gives 16 slots, 0 to
            ' 15, all Nothing until gp_GetCompanyCustomLabel fills them. Slots 0-7, 13 and 14 get
            ' default captions there, mask slots 8-12 are set only from valid masks, and slot 15
            ' is never written in this module.
            If Current.Items("gs_Company_CusLabels") Is Nothing Then Current.Items("gs_Company_CusLabels") = New String(15) {}
            Return Current.Items("gs_Company_CusLabels")
        End Get
    End Property
    Private ReadOnly Property gs_Company_CusLabelsType As String()
        Get
            ' Six slots, 0 to 5. gp_GetCompanyCustomLabel sets 0 to 4 to "String", then overwrites
            ' slot n-1 with the stored type of custom field OTHERn.
            If Current.Items("gs_Company_CusLabelsType") Is Nothing Then Current.Items("gs_Company_CusLabelsType") = New String(5) {}
            Return Current.Items("gs_Company_CusLabelsType")
        End Get
    End Property

    ''' <summary>
    ''' Fills the two ByRef dates with the range named by a frequency label, matched trimmed and
    ''' upper-cased. Every start and end has no time part, either because it comes from Today or
    ''' because it passes through a short-date FormatDateTime and CDate, so callers compare whole
    ''' days. Week ranges use Weekday with its default first day, which returns 1 for Sunday through
    ''' 7 for Saturday, so weeks run Sunday to Saturday.
    ''' </summary>
    Sub gp_selStaticDate(ByVal Ps_Freq As String, ByRef ld_StaticStartDate As Date, ByRef ld_StaticEndDate As Date)
        ' Purpose : To convert Frequency into StartDate and EndDate.
        Dim li_DayOfWeek As Integer

        If Ps_Freq = "" Then Ps_Freq = "Today's Date"

        Select Case UCase(Trim(Ps_Freq))

            Case "THIS WEEK TO DATE"
                ' Weekday(Now) is 1 on Sunday, so going back Weekday minus 1 days lands on Sunday.
                ' On a Wednesday (4) the start is three days before today.
                li_DayOfWeek = Weekday(Now)
                ' The short-date format followed by CDate drops the time of day from Now.
                ld_StaticEndDate = CDate(FormatDateTime(Now, DateFormat.ShortDate))
                ld_StaticStartDate = CDate(FormatDateTime(DateAdd(DateInterval.Day, -li_DayOfWeek + 1, ld_StaticEndDate), DateFormat.ShortDate))

            Case "THIS MONTH TO DATE"

                ' Going back Day minus 1 days gives the first of the month. On the 17th that is 16
                ' days back.
                ld_StaticStartDate = DateAdd(DateInterval.Day, -Today.Day + 1, Today)
                ld_StaticStartDate = CDate(FormatDateTime(ld_StaticStartDate, DateFormat.ShortDate))
                ld_StaticEndDate = CDate(FormatDateTime(Now, DateFormat.ShortDate))

            Case "THIS QUARTER TO DATE"

                Dim li_no_month_deduct As Int16
                ' This is the month's place in its quarter. For months after March, Month Mod 3
                ' gives 1 or 2, and 0 (June, September, December) is turned into 3 below. January
                ' to March already equal their place, so March gives 3.
                If Today.Month > 3 Then
                    li_no_month_deduct = Today.Month Mod 3
                Else
                    li_no_month_deduct = Today.Month
                End If
                If li_no_month_deduct = 0 Then li_no_month_deduct = 3

                ' Goes back that count minus one months, then to day 1. In August, 8 Mod 3 = 2, so
                ' one month back is July, and the result is the first of July.
                ld_StaticStartDate = DateAdd(DateInterval.Month, -li_no_month_deduct + 1, Today)
                ld_StaticStartDate = DateAdd(DateInterval.Day, -ld_StaticStartDate.Day + 1, ld_StaticStartDate)
                ld_StaticStartDate = CDate(FormatDateTime(ld_StaticStartDate, DateFormat.ShortDate))
                ld_StaticEndDate = CDate(FormatDateTime(Now, DateFormat.ShortDate))

            Case "THIS YEAR TO DATE"

                ' Today minus DayOfYear plus 1 is 1 January of the current year.
                ld_StaticStartDate = DateAdd(DateInterval.Day, -Today.DayOfYear + 1, Today)
                ld_StaticStartDate = CDate(FormatDateTime(ld_StaticStartDate, DateFormat.ShortDate))
                ld_StaticEndDate = CDate(FormatDateTime(Now, DateFormat.ShortDate))

            Case "LAST WEEK"
                li_DayOfWeek = Weekday(Now)
                ' The end is today minus Weekday, which is the Saturday before this week. On a
                ' Wednesday (4) that is four days back, and the start six days earlier is the
                ' Sunday that opens last week.
                ld_StaticEndDate = CDate(FormatDateTime(DateAdd(DateInterval.Day, -li_DayOfWeek, Today), DateFormat.ShortDate))
                ld_StaticStartDate = CDate(FormatDateTime(DateAdd(DateInterval.Day, -6, ld_StaticEndDate), DateFormat.ShortDate))

            Case "LAST MONTH"

                ' The first of this month, moved back one month, is the first of last month. The
                ' end adds a month and subtracts a day, so a run in March ends on the last day of
                ' February, 28 or 29 as the calendar gives.
                ld_StaticStartDate = DateAdd(DateInterval.Day, -Today.Day + 1, Today)
                ld_StaticStartDate = DateAdd(DateInterval.Month, -1, ld_StaticStartDate)
                ld_StaticEndDate = DateAdd(DateInterval.Month, 1, ld_StaticStartDate)
                ld_StaticEndDate = DateAdd(DateInterval.Day, -1, ld_StaticEndDate)
                ld_StaticStartDate = CDate(FormatDateTime(ld_StaticStartDate, DateFormat.ShortDate))

            Case "LAST QUARTER"

                ' First moves three months back, so the month-in-quarter step below runs on a
                ' month of the previous quarter. From a date in May, three months back is
                ' February, which is second in its quarter. One more month back and then day 1
                ' gives 1 January.
                ld_StaticStartDate = DateAdd(DateInterval.Month, -3, Today)
                Dim li_no_month_deduct As Int16
                If ld_StaticStartDate.Month > 3 Then
                    li_no_month_deduct = ld_StaticStartDate.Month Mod 3
                Else
                    li_no_month_deduct = ld_StaticStartDate.Month
                End If
                If li_no_month_deduct = 0 Then li_no_month_deduct = 3

                ld_StaticStartDate = DateAdd(DateInterval.Month, -li_no_month_deduct + 1, ld_StaticStartDate)
                ld_StaticStartDate = DateAdd(DateInterval.Day, -ld_StaticStartDate.Day + 1, ld_StaticStartDate)
                ld_StaticStartDate = CDate(FormatDateTime(ld_StaticStartDate, DateFormat.ShortDate))

                'different in above and previous methods of calculating first_day_of_last_quarter_date
                'was due to dateadd(M,-3) not deducting 3 from quaterly month 3,6, etc... i.e. typical of vbs t date calcs not crossing the year boundary.

                ld_StaticEndDate = DateAdd(DateInterval.Quarter, 1, ld_StaticStartDate)
                ' One quarter after the start, less one day, is the quarter's last day: a start of
                ' 1 January gives 31 March.
                ld_StaticEndDate = DateAdd(DateInterval.Day, -1, ld_StaticEndDate)

            Case "LAST YEAR"
                ' The year is taken from a date one year back and the range is rebuilt from
                ' strings. "1/1/" reads the same whether the culture puts the day or the month
                ' first.
                ld_StaticStartDate = DateAdd(DateInterval.Year, -1, Today)
                Dim li_lastYear As String = ld_StaticStartDate.Year
                ld_StaticStartDate = CDate("1/1/" & li_lastYear)
                ld_StaticStartDate = CDate(FormatDateTime(ld_StaticStartDate, DateFormat.ShortDate))
                ld_StaticEndDate = CDate("December 31 " & li_lastYear)
                ld_StaticEndDate = CDate(FormatDateTime(ld_StaticEndDate, DateFormat.ShortDate))

            Case "TODAY"
                ld_StaticStartDate = CDate(FormatDateTime(Now, DateFormat.ShortDate))
                ld_StaticEndDate = CDate(FormatDateTime(Now, DateFormat.ShortDate))

            Case Else
                ' Any other label gives a fixed wide range from 1990 to 2099. Both strings use 01
                ' for day and month, so the culture's field order does not change them.
                ld_StaticStartDate = CDate("01/01/1990")
                ld_StaticEndDate = CDate("01/01/2099")

        End Select

    End Sub
    ''' <summary>
    ''' Maps the display name of a filter control to a Crystal field reference in {Table.Field}
    ''' form. pFieldType is ByRef and is written only for names treated as Boolean or Integer; for
    ''' all others it keeps what the caller passed. With no As clause the function returns Object,
    ''' and an unlisted name returns Nothing because ls_FieldName is never assigned.
    ''' </summary>
    Function gf_GetReportFieldName(ByVal pName As String, ByRef pFieldType As String)
        'Descrption :- To return the ActualFieldname and Fieldtype of the Control.
        Dim ls_FieldName As String

        Select Case pName
            Case "Employee Date Hired"
                ls_FieldName = "{Employee.EmpDateHired}"
            Case "Exp Log Date"
                ls_FieldName = "{ExpenseLog.ELDate}"
            Case "Payment Date"
                ls_FieldName = "{Payment.PayDate}"
            Case "Project Start Date"
                ls_FieldName = "{Project.ProjectStartDate}"
            Case "Time Entry Date"
                ls_FieldName = "{TimeEntry.TEDate}"
            Case "Transaction Date"
                ls_FieldName = "{TransactionTable.TransactionDate}"
            Case "Invoice Date"
                ls_FieldName = "{TransactionTable.InvoiceDate}"
            Case "Time Expense Date"
                ls_FieldName = "{TimeExpense.TEDate}"
            Case "Activity ID" : ls_FieldName = "{Activity.ActivityID}"
            Case "Activity Billable"
                ls_FieldName = "{Activity.ActivityBillable}"
                pFieldType = "Boolean"
            Case "Activity Group" : ls_FieldName = "{ActivityGroup.AGID}"
            Case "Budget ID" : ls_FieldName = "{Budget.BudgetID}"
            Case "Client ID" : ls_FieldName = "{Client.ClientID}"
            Case "Client Zip Code" : ls_FieldName = "{Client.ClientZip}"
            Case "Client Group" : ls_FieldName = "{ClientGroup.CGID}"
            Case "Employee ID" : ls_FieldName = "{Employee.EmployeeID}"
            Case "Employee Department" : ls_FieldName = "{Employee.EmpDepartment}"
            Case "Employee Title" : ls_FieldName = "{Employee.EmpTitle}"
            Case "Employee Group" : ls_FieldName = "{EmployeeGroup.EGID}"
            Case "Expense ID" : ls_FieldName = "{Expense.ExpID}"
            Case "Expense Group" : ls_FieldName = "{ExpenseGroup.XGID}"
            Case "Exp Log Billable"
                ls_FieldName = "{ExpenseLog.ELBillable}"
                pFieldType = "Boolean"
            Case "Exp Log Billed" : ls_FieldName = "{ExpenseLog.ELBilled}"
            Case "Exp Log Employee ID" : ls_FieldName = "{ExpenseLog.EmployeeID}"
            Case "Exp Log Expense ID" : ls_FieldName = "{ExpenseLog.ExpID}"
            Case "Exp Log Flag 1"
                ls_FieldName = "{ExpenseLog.ELFlag1}"
                pFieldType = "Boolean"
            Case "Exp Log Flag 2"
                ls_FieldName = "{ExpenseLog.ELFlag2}"
                pFieldType = "Boolean"
            Case "Exp Log Flag 3" : ls_FieldName = "{ExpenseLog.ELFlag3}"
            Case "Exp Log Posted"
                ls_FieldName = "{ExpenseLog.ELPosted}"
                pFieldType = "Boolean"
            Case "Exp Log Project ID" : ls_FieldName = "{ExpenseLog.ProjectID}"
            Case "Fee Schedule ID" : ls_FieldName = "{FeeSchedule.FSID}"
            Case "Payment ID"
                pFieldType = "Integer"
                ls_FieldName = "{Payment.PayID}"
            Case "Payment Client ID" : ls_FieldName = "{Payment.ClientID}"
            Case "Payment Retainer"
                ls_FieldName = "{Payment.PayRetainer}"
                pFieldType = "Boolean"
            Case "Project ID" : ls_FieldName = "{Project.ProjectID}"
            Case "Project Budget ID" : ls_FieldName = "{Project.BudgetID}"
            Case "Project Client ID" : ls_FieldName = "{Project.ClientID}"
            Case "Project Contract Type" : ls_FieldName = "{Project.ProjectConType}"
            Case "Project Fee Schedule" : ls_FieldName = "{Project.FSID}"
            Case "Project Manager" : ls_FieldName = "{Project.EmployeeID}"
            Case "Project Status" : ls_FieldName = "{Project.ProjectStatus}"
            Case "Project Group" : ls_FieldName = "{ProjectGroup.PGID}"
            Case "Time Entry Activity ID" : ls_FieldName = "{TimeEntry.ActivityID}"
            Case "Time Entry Bill"
                ls_FieldName = "{TimeEntry.TEBill}"
                pFieldType = "Boolean"
            Case "Time Entry Bill Status" : ls_FieldName = "{TimeEntry.TEBillStatus}"
            Case "Time Entry Employee ID" : ls_FieldName = "{TimeEntry.EmployeeID}"
            Case "Time Entry Extra Work"
                ls_FieldName = "{TimeEntry.TEXtraWork}"
                pFieldType = "Boolean"
            Case "Time Entry Posted"
                ls_FieldName = "{TimeEntry.TEPosted}"
                pFieldType = "Boolean"
            Case "Time Entry Flag 1"
                ls_FieldName = "{TimeEntry.TEFlag1}"
                pFieldType = "Boolean"
            Case "Time Entry Flag 2"
                ls_FieldName = "{TimeEntry.TEFlag2}"
                pFieldType = "Boolean"
            Case "Time Entry Flag 3"
                ls_FieldName = "{TimeEntry.TEFlag3}"
                pFieldType = "Boolean"
            Case "Time Entry OT"
                ls_FieldName = "{TimeEntry.TEOT}"
                pFieldType = "Boolean"
            Case "Time Entry Project ID" : ls_FieldName = "{TimeEntry.ProjectID}"
            Case "Time Entry Posted"
                ls_FieldName = "{TimeEntry.TEPosted}"
            Case "Transaction Inv Num" : ls_FieldName = "{TransactionTable.TransactionInvNum}"
            Case "Transaction Pay ID"
                pFieldType = "Integer"
                ls_FieldName = "{TransactionTable.PayID}"
            Case "Transaction Project ID" : ls_FieldName = "{TransactionTable.ProjectID}"
            Case "Parent Project ID" : ls_FieldName = "{Project.ParentProjectID}"
            Case "Time Expense Project ID" : ls_FieldName = "{TimeExpense.ProjectID}"
            Case "Time Expense Employee ID" : ls_FieldName = "{TimeExpense.EmployeeID}"
            Case "Employee Other1", "Employee Other2", "Employee Other3", "Employee Other4", "Employee Other5"
                ' The field number is the last character of the display name, so "Employee Other3"
                ' gives {Employee.EmpOther3}. This form only works with single-digit suffixes.
                ls_FieldName = "{Employee.EmpOther" & pName.Substring(pName.Length - 1, 1) & "}"
            Case "Client Other1", "Client Other2", "Client Other3", "Client Other4", "Client Other5"
                ls_FieldName = "{Client.ClientOther" & pName.Substring(pName.Length - 1, 1) & "}"
            Case "Project Other1", "Project Other2", "Project Other3", "Project Other4", "Project Other5", "Project Other6", "Project Other7"
                ls_FieldName = "{Project.ProjectOther" & pName.Substring(pName.Length - 1, 1) & "}"
            Case "Payment Method" : ls_FieldName = "{Payment.PayMethod}"
            Case "Time Expense Billable"
                ls_FieldName = "{TimeExpense.TEBill}"
                pFieldType = "Boolean"
            Case "Time Expense Bill Status" : ls_FieldName = "{TimeExpense.TEBillStatus}"
            Case "Time Expense Approved"
                ls_FieldName = "{TimeExpense.TEPosted}"
                pFieldType = "Boolean"
            Case "Time Expense Overtime"
                ls_FieldName = "{TimeExpense.TEOT}"
                pFieldType = "Boolean"
            Case "Time Expense is Vendor"
                ls_FieldName = "{TimeExpense.IsSub}"
                pFieldType = "Boolean"
            Case "Time Expense Extra"
                ls_FieldName = "{TimeExpense.TEXtraWork}"
                pFieldType = "Boolean"
            Case "Time Expense Flag 1"
                ls_FieldName = "{TimeExpense.TEFlag1}"
                pFieldType = "Boolean"
            Case "Time Expense Flag 2"
                ls_FieldName = "{TimeExpense.TEFlag2}"
                pFieldType = "Boolean"
            Case "Time Expense Flag 3"
                ls_FieldName = "{TimeExpense.TEFlag3}"
                pFieldType = "Boolean"
            Case "Time Expense Approval Status"
                ls_FieldName = "{TimeExpense.ApprovalStatus}"
            Case "Time Expense Memo Exists"
                ls_FieldName = "{TimeExpense.TEMemoExists}"
                pFieldType = "Boolean"
            Case "Time Expense Bill Rate"
                ls_FieldName = "{TimeExpense.TEBillRate}"
                pFieldType = "Boolean"
            Case "Time Expense Cost Rate"
                ls_FieldName = "{TimeExpense.TECostRate}"
                pFieldType = "Boolean"
            Case "Time Expense Reimbursable"
                ls_FieldName = "{ExpenseLog.Reimbursable}"
                pFieldType = "Boolean"
            Case "Expense Paid to Employee"
                ls_FieldName = "{ExpenseLog.ELPaid}"
                pFieldType = "Boolean"
            Case "Expense is Product"
                ls_FieldName = "{ExpenseLog.IsProduct}"
                pFieldType = "Boolean"
            Case "Activity Active"
                ls_FieldName = "{Activity.IsInActive}"
                pFieldType = "Boolean"
            Case "Expense Billable"
                ls_FieldName = "{Expense.ExpBillable}"
                pFieldType = "Boolean"
            Case "Expense Active"
                ls_FieldName = "{Expense.IsInActive}"
                pFieldType = "Boolean"
            Case "Time Expense Item"
                ls_FieldName = "{TimeExpense.ActivityID}"
        End Select
        Return ls_FieldName
    End Function

    ''' <summary>
    ''' Loads a report file, checks access and tables, connects it to the session's database, fills
    ''' formula fields and sets the selection formula, then acts on PRorPV. PV keeps the document in
    ''' the session for a viewer, EMAIL mails a PDF, PDF writes to the path in emailString, and PR
    ''' does nothing more. Refusals and errors return a message. Successful runs return String.Empty
    ''' for PV and Nothing otherwise, both equal to "" in VB comparisons. ls_SelectionFormula and
    ''' li_FormulaCount are ByRef and change for the caller.
    ''' </summary>
    Public Function gp_PrintReportNET(ByRef PRorPV As String, ByRef ls_ReportFile As String, ByRef ls_SelectionFormula As String, ByRef li_FormulaCount As Short, ByRef ls_formulaName As String(), ByRef ls_formulaValue As String(), ByRef emailString As String, ByRef lb_AppendFormula As Boolean, Optional ByVal fs_ArchiveConnectString As String = "", Optional ByVal pShowGroupTree As Boolean = False) As String
        'Purpose : To Print the selected report by chosen parameter
        Dim cnConnection As OleDbConnection
        Dim lrecTable As DataTable
        Dim li_FileCount As Int16
        Dim li_pos As Short
        Dim ls_sqlStatement As String
        Dim ls_CountOfEmployeeIDTG As String
        Dim ls_ReportName As String
        Dim ls_RptNamex As String

        ' Makes sure there is a backslash so the name can be cut after the last one; a bare
        ' "inv.rpt" becomes "\inv.rpt". The folder search below also needs that leading backslash
        ' to join the name onto a folder path.
        If Not (ls_ReportFile.Contains("\")) Then
            ls_ReportFile = "\" & ls_ReportFile
        End If

        ' The session's shared OLE DB connection, used for the permission and name queries, the
        ' table schema check and the company phone queries.
        cnConnection = Current.Session("cnGlobal")

        ls_ReportName = ls_ReportFile
        Dim li_pos1 As Integer
        ' Adding 1 skips the backslash itself, so "...\Reports\inv.rpt" yields "inv.rpt". That is
        ' the form compared against ReportList.ReportFileName.
        li_pos1 = ls_ReportName.LastIndexOf("\") + 1
        ls_ReportName = ls_ReportName.Substring(li_pos1)

        'Permission check, If user is non supervisor then checks whether it can able to view the report
        If Current.Session("gb_SecurityOn") = True And (Current.Session("gs_UserID")).ToUpper <> "SUPERVISOR" Then
            ls_sqlStatement = "SELECT Count(ReportControl.EmployeeID) AS CountOfEmployeeID "
            ls_sqlStatement = ls_sqlStatement & "FROM ReportList INNER JOIN ReportControl ON ReportList.ReportID = ReportControl.ReportID "
            ' Single quotes are doubled in both values, so a quote in a user ID or file name stays
            ' inside the SQL string literal.
            ls_sqlStatement += "WHERE (((ReportControl.EmployeeID)='" & Replace(CStr(Current.Session("gs_UserID")), "'", "''") & "') AND (ReportList.ReportFileName = '" & ls_ReportName.Replace("'", "''") & "'));"
            ls_CountOfEmployeeIDTG = gf_ExecuteQueryScalar(ls_sqlStatement, cnConnection)
            ' A count of 0, or an empty scalar, lets the run go on. Any listed row for this user
            ' and report stops it with the permission message.
            If ls_CountOfEmployeeIDTG = "0" Or ls_CountOfEmployeeIDTG = "" Then
                'Do Nothing
            Else
                gp_PrintReportNET = "You do not have permission to view this report"
                Exit Function
            End If
        End If

        ls_sqlStatement = "SELECT ReportName FROM ReportList WHERE ReportFileName = '" & ls_ReportName.Replace("'", "''") & "';"
        ls_ReportName = gf_ExecuteQueryScalar(ls_sqlStatement, cnConnection)

        'LogON account
        Dim lb_NT_Secured As Boolean = False
        Dim lo_crTableLogonInfos As New CrystalDecisions.Shared.TableLogOnInfos
        Dim lo_crTableLogonInfo As New CrystalDecisions.Shared.TableLogOnInfo
        Dim lo_crConnInfo As New CrystalDecisions.Shared.ConnectionInfo
        Dim m_crNetDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        ' From here an unhandled error jumps to Err_PrintReportNET, which returns Err.Description.
        ' Once the formula step sets Resume Next, error jumps are switched back on only for the
        ' EMAIL and PDF exports.
        On Error GoTo Err_PrintReportNET

        'Look for the report in alternative locations when it is not found
        If Not (System.IO.File.Exists(ls_ReportFile)) Then

            'Try to see if report is located in gs_ReportDir (a folder that is not there holds none)
            Dim aa As String = ""
            On Error Resume Next
            ' The file part keeps its leading backslash (e.g. "\inv.rpt"), because
            ' gf_GetCorrectPath joins it straight onto each folder path.
            aa = gf_GetCorrectPath(gs_ReportDir, ls_ReportFile.Substring(ls_ReportFile.LastIndexOf("\")))
            On Error GoTo Err_PrintReportNET
            ' An empty result means neither the report subfolders nor the session's invoice
            ' subfolders hold the file. In that case the message naming the path that was looked
            ' for is returned.
            If aa <> "" Then
                ls_ReportFile = aa
            Else
                Dim BadReportPath As String = " BillQuick could not locate the following file" & vbLf & vbLf
                BadReportPath = BadReportPath & ls_ReportFile & vbLf & vbLf
                BadReportPath = BadReportPath & " Please make sure the Project or Global settings are pointing" & vbLf
                BadReportPath = BadReportPath & " to the correct file." & vbLf & vbLf
                gp_PrintReportNET = BadReportPath
                m_crNetDoc.Close()
                Exit Function
            End If
        End If

        ' Load can throw for a damaged or unreadable file. That goes to the error label, and its
        ' message is returned.
        m_crNetDoc.Load(ls_ReportFile)

        'Check that the tables of the report exist in the database
        lrecTable = cnConnection.GetSchema("Tables")
        Dim i As Int16
        Dim j As Int16
        Dim found As Int16

        ' For each table the report uses, scans the database table list and sets found to the
        ' marker 99 on a name match. If the check is reached with any other value, the
        ' incompatible-report message is returned and the document closed.
        For i = 0 To m_crNetDoc.Database.Tables.Count - 1
            For j = 0 To lrecTable.Rows.Count - 1
                If m_crNetDoc.Database.Tables(i).Name = lrecTable.Rows(j).Item(2) Then
                    found = 99
                    Exit For
                End If
            Next
            If found <> 99 Then
                Dim badReport As String = "Not a BillQuick compatible Report file"
                badReport = badReport & ".Please ask your system administrator to contact technical support immediately."
                gp_PrintReportNET = badReport
                m_crNetDoc.Close()
                Exit Function
            End If

        Next

        ' Any provider other than JET goes through Use_in_proc_RAS, which points the report at the
        ' session's server and catalog. The JET branch instead sets the database file and password
        ' on every table, including subreport tables.
        If (Current.Session("gs_DataProvider") <> "JET") Then
            Use_in_proc_RAS(m_crNetDoc, fs_ArchiveConnectString)
        Else

            With lo_crConnInfo
                If fs_ArchiveConnectString = "" Then
                    .ServerName = Current.Session("DBName")
                    .Password = vbLf + Current.Session("Password")
                Else
                    ' A non-empty archive string only switches the file: the .mdb extension
                    ' becomes .ar8, so "C:\Data\co.mdb" becomes "C:\Data\co.ar8". The archive
                    ' string's own text is not used in this branch.
                    .ServerName = Current.Session("DBName").Replace(".mdb", ".ar8")
                    .Password = vbLf + Current.Session("Password")
                End If
            End With
            Dim crTables As CrystalDecisions.CrystalReports.Engine.Tables

            crTables = m_crNetDoc.Database.Tables
            Dim crTable As CrystalDecisions.CrystalReports.Engine.Table
            ' Each table's own LogOnInfo is taken and only its ConnectionInfo replaced, so other
            ' per-table logon settings are kept when ApplyLogOnInfo runs.
            For Each crTable In crTables
                lo_crTableLogonInfo = crTable.LogOnInfo
                lo_crTableLogonInfo.ConnectionInfo = lo_crConnInfo
                crTable.ApplyLogOnInfo(lo_crTableLogonInfo)
            Next

            ' Subreports hold their own table collections, which the main-table loop does not
            ' reach. So every report object in every section is checked for a subreport, and the
            ' subreport's tables get logon info too.
            Dim m_crSub As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim i1, i2, j1, j2 As Integer
            For i1 = 0 To m_crNetDoc.ReportDefinition.Sections.Count - 1
                For j1 = 0 To m_crNetDoc.ReportDefinition.Sections(i1).ReportObjects.Count - 1
                    Dim so As CrystalDecisions.CrystalReports.Engine.Section = m_crNetDoc.ReportDefinition.Sections(i1)

                    If (so.ReportObjects.Item(j1).Kind = ReportObjectKind.SubreportObject) Then
                        Dim s As CrystalDecisions.CrystalReports.Engine.SubreportObject
                        s = so.ReportObjects.Item(j1)
                        m_crSub = s.OpenSubreport(s.SubreportName)
                        For i2 = 0 To m_crSub.Database.Tables.Count - 1
                            ' Uses lo_crTableLogonInfo as left by the main-table loop: the last
                            ' main table's logon info, carrying the shared ConnectionInfo.
                            m_crSub.Database.Tables.Item(i2).ApplyLogOnInfo(lo_crTableLogonInfo)
                        Next
                    End If
                    so = Nothing
                Next
            Next

        End If

        ' Caller-supplied formulas are set by name, so ls_formulaName and ls_formulaValue must
        ' hold at least li_FormulaCount entries. Resume Next skips a name the report does not have
        ' without stopping the run.
        If li_FormulaCount > 0 Then
            For li_FileCount = 0 To li_FormulaCount - 1
                On Error Resume Next
                m_crNetDoc.DataDefinition.FormulaFields(ls_formulaName(li_FileCount)).Text = ls_formulaValue(li_FileCount)
            Next
        End If

        'Set Custom formula fields
        On Error Resume Next
        ' li_FormulaCount is ByRef, so from here on the caller sees the report's own formula count
        ' instead of the count it passed. This Resume Next stays in force through the formula loop
        ' and the selection step, so a failed assignment there is skipped without a message.
        li_FormulaCount = m_crNetDoc.DataDefinition.FormulaFields.Count

        For li_FileCount = 0 To li_FormulaCount - 1
            Dim ls_CurFormulaName As String = m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Name
            ' Formula names are matched upper-cased. Each recognised name gets text built from
            ' session values, settings or company data; any other formula keeps the text stored in
            ' the report.
            Select Case UCase(ls_CurFormulaName)
                ' Cultures en-AU and en-NZ get the TAX INVOICE heading and every other culture
                ' gets INVOICE. The tripled quotes make the formula text a quoted Crystal string.
                Case "BRINOMEX_INVOICE_LABEL" : If System.Globalization.CultureInfo.CurrentCulture.Name = "en-AU" Or System.Globalization.CultureInfo.CurrentCulture.Name = "en-NZ" Then
                        m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """TAX INVOICE"""
                    Else
                        m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """INVOICE"""
                    End If

                Case "PHONEFORMAT"
                    On Error Resume Next
                    Dim ls_PhoneFormat As String
                    gp_GetCompanyCustomLabel()
                    ' Slot 11 holds the PHONE mask, set only if gf_isMaskValid accepted it. An
                    ' unset slot is Nothing, which VB treats as equal to "", so the default format
                    ' is used. Each 9 becomes x for Crystal's Picture function: "(999)999-9999"
                    ' becomes "(xxx)xxx-xxxx".
                    If gs_Company_CusLabels(11) <> "" Then
                        ls_PhoneFormat = gs_Company_CusLabels(11).Replace("9", "x")
                    Else
                        ls_PhoneFormat = "(xxx)-xxx-xxxx"
                    End If
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & ls_PhoneFormat & """"
                Case "COMPANY_TEL_FAX"
                    'Display the Fax number only if it is specified in Company table.
                    'Init the formula
                    On Error Resume Next
                    ' When the report's formula refers to {@PhoneFormat}, it is rewritten into a
                    ' Crystal expression that pictures CoPhone, and CoFax when that is not null.
                    ' Otherwise the values are read now and stored as a fixed string.
                    If m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text.Contains("{@PhoneFormat}") Then
                        Dim ls_CompFax As String = "'Tel: '+Picture({Company.CoPhone},{@PhoneFormat})+ if not isnull({Company.CoFax}) then '  Fax: '+Picture({Company.CoFax},{@PhoneFormat})"
                        m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = ls_CompFax
                    Else
                        ' Reads the first Company row's phone and fax. FormatPhoneNumber returns
                        ' "" for an empty value, so a company with no fax shows only the Tel part.
                        Dim ls_CompPhone As String = gf_ExecuteQueryScalar("SELECT Top 1 CoPhone FROM Company;", cnConnection)
                        ls_CompPhone = FormatPhoneNumber(ls_CompPhone, "Tel: ")

                        Dim ls_CompFAX As String = gf_ExecuteQueryScalar("SELECT Top 1 CoFAx FROM Company;", cnConnection)
                        ls_CompFAX = FormatPhoneNumber(ls_CompFAX, "  Fax: ")
                        m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & ls_CompPhone & ls_CompFAX & """"
                    End If
                ' Session values are wrapped in double quotes so Crystal reads them as string
                ' literals. The company and default-code fields below use the same pattern.
                Case "GS_USERID" : m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_UserID") & """"
                Case "GETFIRSTDAY"
                    Dim AcctConn As System.Data.OleDb.OleDbConnection = Current.Session("cnGlobal")
                    Dim keyword As String = "WEEK_WEEKBEGINDAY"
                    ' Reads the WEEK_WEEKBEGINDAY setting with SUNDAY as the default, and falls
                    ' back to SUNDAY again if an empty string still comes back.
                    Dim ls_WeekGFD As String = gf_GetSettings(AcctConn, keyword, "SUNDAY", False, "")
                    If (ls_WeekGFD = "") Then ls_WeekGFD = "SUNDAY"
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & ls_WeekGFD & """"
                Case "NUMOFDECPLACES"
                    ' No quotes here: the decimal count is inserted as a bare value, so the
                    ' formula yields a number rather than text.
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = Current.Session("No_Decimals")
                Case "CUSTOM_GENCOMP"
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_DefaultGENCOMP") & """"
                Case "CUSTOM_GENHOL"
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_DefaultGENHOL") & """"
                Case "CUSTOM_GENSICK"
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_DefaultGENSICK") & """"
                Case "CUSTOM_GENVAC"
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_DefaultGENVAC") & """"
                Case "CONAME"
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_CoName") & """"
                Case "COADDRESS"
                    ' The second address line is appended after a comma only when it is not empty.
                    If Current.Session("gs_CoAddress2") <> "" Then
                        m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_CoAddress") & ", " & Current.Session("gs_CoAddress2") & """"
                    Else
                        m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_CoAddress") & """"
                    End If
                Case "COMPANY_STATE_ZIP"
                    ' Builds "City, State Zip" as one quoted string.
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & Current.Session("gs_CoCity") & ", " & Current.Session("gs_CoState") & " " & Current.Session("gs_CoZip") & """"
                Case "LABEL_COOTHER4"
                    Dim ls_coother5 As String
                    gp_GetCompanyCustomLabel()
                    ' Custom label 4 is shown with a colon only when it is neither blank nor still
                    ' the default "Custom 4". Otherwise ls_coother5 stays Nothing and the formula
                    ' becomes an empty string literal.
                    If gs_Company_CusLabels(4).Trim <> "" And gs_Company_CusLabels(4).Trim <> "Custom 4" Then
                        'Tfs:345
                        ls_coother5 = gs_Company_CusLabels(4) & ":"
                    End If
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & ls_coother5 & """"
                Case "PAYMENT_LINK_URL"
                    ' Both payment link formulas are written by name, not by the loop index. Card
                    ' off and PayPal on with an email gives the PayPal link. PayPal off and card
                    ' on with a card email gives the card link. Both off blanks both formulas.
                    ' Both on runs neither block, so the report's own text stays.
                    If Current.Session("gi_ShowCCOnInvoices") = 0 Then
                        If Current.Session("gi_ShowPayPalOnInvoices") = 0 Or Current.Session("gs_PayPalAccountEmail") = "" Then
                            m_crNetDoc.DataDefinition.FormulaFields("Payment_Link_Display").Text = """"""
                            m_crNetDoc.DataDefinition.FormulaFields("Payment_Link_URL").Text = """"""
                        Else
                            ' Rebuilds gs_Payment_Link_URL in the session just before the next
                            ' line reads it.
                            gp_CreatePayPal_PaymentLinkURL()
                            m_crNetDoc.DataDefinition.FormulaFields("Payment_Link_URL").Text = """" & Current.Session("gs_Payment_Link_URL") & """"
                        End If
                    End If
                    If Current.Session("gi_ShowPayPalOnInvoices") = 0 Then
                        If Current.Session("gi_ShowCCOnInvoices") = 0 Or Current.Session("gs_CCAccountEmail") = "" Then
                            m_crNetDoc.DataDefinition.FormulaFields("Payment_Link_Display").Text = """"""
                            m_crNetDoc.DataDefinition.FormulaFields("Payment_Link_URL").Text = """"""
                        Else
                            gp_CreatePlugNPay_PaymentLinkURL()
                            m_crNetDoc.DataDefinition.FormulaFields("Payment_Link_URL").Text = """" & Current.Session("gs_Payment_Link_URL") & """"
                        End If
                    End If

                Case "BRINOMEX_SHOW_BT_LABEL"
                    On Error Resume Next
                    Dim AcctConn As System.Data.OleDb.OleDbConnection = Current.Session("cnGlobal")
                    Dim keyword As String = "BILLINGTHROUGH"
                    ' BILLINGTHROUGH is read with "0" as the default and upper-cased; an empty
                    ' answer becomes FALSE. The result is passed to the report as a quoted string,
                    ' not as a Boolean.
                    Dim ls_BillingThrough As String = gf_GetSettings(AcctConn, keyword, "0", False, "").ToUpper
                    If (ls_BillingThrough = "") Then ls_BillingThrough = "FALSE"
                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & ls_BillingThrough & """"

                Case "BRINOMEX_FILTERS"
                    On Error Resume Next
                    'get the filters in a string from the original selection formula, some complexities here
                    Dim ls_Filters As String
                    ' Uses the caller's selection formula as it stands now, before the report's
                    ' own formula is appended below. So the filter text describes only the
                    ' caller's filters.
                    If ls_SelectionFormula.Trim <> "" Then
                        ls_Filters = mdlReports.gp_MakeFilterString(ls_SelectionFormula)
                    Else
                        ls_Filters = ""
                    End If

                    m_crNetDoc.DataDefinition.FormulaFields(li_FileCount).Text = """" & ls_Filters & """"


                Case Else
            End Select
        Next

        ' An empty caller formula leaves the report's stored selection formula untouched. With
        ' lb_AppendFormula the stored formula follows the caller's: "{Client.ClientID} = 'A'" plus
        ' stored "{Project.ProjectStatus} = 'Open'" gives "{Client.ClientID} = 'A' AND
        ' ({Project.ProjectStatus} = 'Open' )". The combined text also goes back to the caller
        ' through the ByRef argument.
        If ls_SelectionFormula <> "" Then
            If lb_AppendFormula = True Then
                Dim appendFormula As String = ""
                Dim currentSelection As String = m_crNetDoc.DataDefinition.RecordSelectionFormula
                currentSelection = Trim(currentSelection) + ""
                ' Carriage returns embedded in the formula are removed, otherwise
                ' part of the selection formula could be lost when loading reports.
                If currentSelection <> " " Then
                    appendFormula = currentSelection + ""
                    appendFormula = appendFormula.Replace(vbLf, "")
                    appendFormula = appendFormula.Replace(vbCr, "")
                    appendFormula = appendFormula.Replace(vbNullChar, "")
                End If
                ' A stored formula that is empty, or only a null character, after cleaning is not
                ' appended.
                If Trim(appendFormula) <> "" And Trim(appendFormula) <> vbNullChar Then
                    If Len(ls_SelectionFormula) > 0 Then
                        ls_SelectionFormula = ls_SelectionFormula & " AND (" & appendFormula & " )"
                    Else
                        ls_SelectionFormula = appendFormula
                    End If
                End If
            End If

            m_crNetDoc.DataDefinition.RecordSelectionFormula = ls_SelectionFormula
        End If

        ' The action is matched trimmed and upper-cased. An unknown value falls through like PR:
        ' the document is closed and Nothing is returned.
        Select Case UCase(Trim(PRorPV))
            Case "PR"
            Case "PV"
                On Error Resume Next
                ' The open document is stored in the session for a viewer page and the function
                ' returns here without Close, so the document stays loaded. Every other successful
                ' path closes it.
                HttpContext.Current.Session("currentReport") = m_crNetDoc
                Return String.Empty
            Case "EMAIL"
                Dim MyCrdiskopt As New MicrosoftMailDestinationOptions
                ' emailString is split on tabs into To, CC, Subject and Message, so it needs four
                ' tab-separated parts. With fewer parts, the index error is skipped under the
                ' Resume Next still in force, and the missing fields stay unset.
                Dim strArr As String() = Split(emailString, vbTab)
                MyCrdiskopt.MailToList = strArr(0)
                MyCrdiskopt.MailCCList = strArr(1)
                MyCrdiskopt.MailSubject = strArr(2)
                MyCrdiskopt.MailMessage = strArr(3)
                m_crNetDoc.ExportOptions.DestinationOptions = MyCrdiskopt
                m_crNetDoc.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                m_crNetDoc.ExportOptions.ExportDestinationType = ExportDestinationType.MicrosoftMail
                ' Only the export itself runs under the error label again, so a failed send
                ' returns its message.
                On Error GoTo Err_PrintReportNET
                m_crNetDoc.Export()
            Case "PDF"
                Dim MyCrdiskopt As New DiskFileDestinationOptions
                ' For PDF, emailString carries the output file path instead of mail fields.
                MyCrdiskopt.DiskFileName = emailString
                m_crNetDoc.ExportOptions.DestinationOptions = MyCrdiskopt
                m_crNetDoc.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                m_crNetDoc.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                On Error GoTo Err_PrintReportNET
                m_crNetDoc.Export()
        End Select


        On Error Resume Next
        li_pos = ls_ReportFile.LastIndexOf("\")
        ls_RptNamex = ls_ReportFile.Substring(li_pos + 1)
        ls_RptNamex = ls_RptNamex.Replace(".rpt", "")
        ls_RptNamex = ls_RptNamex.Replace(".rpc", "")
        ls_RptNamex = ls_RptNamex.Replace(".rpl", "")
        ls_RptNamex = ls_RptNamex.Replace("(SQL)", "")
        ' Closes the document after PR, EMAIL and PDF runs; errors here are ignored.
        m_crNetDoc.Close()

        Exit Function

Err_PrintReportNET:
        ' The error text becomes the return value, and Resume Next keeps a failing Close from
        ' raising again.
        gp_PrintReportNET = Err.Description
        On Error Resume Next
        m_crNetDoc.Close()
        m_crNetDoc = Nothing
    End Function

    ''' <summary>
    ''' Looks for FileName, which must start with a backslash, in each immediate subfolder of
    ''' RootDir, then of the session's gs_InvoiceDir. It returns the first full path that exists, or
    ''' "" when none does. Neither root folder itself is searched, and the search does not go
    ''' deeper. A missing root makes GetDirectories throw; the caller surrounds the call with Resume
    ''' Next.
    ''' </summary>
    Public Function gf_GetCorrectPath(ByVal RootDir As String, ByVal FileName As String) As String
        'Retrieve the correct path for the given filename from root folder and its sub folder
        Dim path_name As String = ""
        Dim FItemExists As Boolean = False

        Dim folders() As String = System.IO.Directory.GetDirectories(RootDir)
        For Each folder In folders
            ' Plain concatenation: folder "...\Reports\Std" and "\inv.rpt" give
            ' "...\Reports\Std\inv.rpt".
            path_name = folder & FileName
            FItemExists = System.IO.File.Exists(path_name)
            If FItemExists Then
                Exit For
            End If
        Next

        If FItemExists Then
            Return path_name
        Else
            RootDir = Current.Session("gs_InvoiceDir")
            folders = System.IO.Directory.GetDirectories(RootDir)
            For Each folder In folders
                path_name = folder & FileName
                FItemExists = System.IO.File.Exists(path_name)
                If FItemExists Then
                    Exit For
                End If
            Next

            If FItemExists Then
                Return path_name
            Else
                Return ""
            End If
        End If
    End Function
    ''' <summary>
    ''' Repoints every connection of a loaded report at the session's SQL Server through its
    ''' ReportClientDocument. For each connection it snapshots the original, builds new logon
    ''' properties from session values and updates the database name and server description. It sets
    ''' SQL credentials when Windows authentication is off, then calls ReplaceConnection with the
    ''' snapshot as the old connection. fs_ArchiveConnectString is tested only for emptiness.
    ''' </summary>
    Public Sub Use_in_proc_RAS(ByRef m_crNetDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByRef fs_ArchiveConnectString As String)
        Dim fm_ConnectInfo_New As DataDefModel.ConnectionInfo
        Dim fm_Connectinfo_Old As DataDefModel.ConnectionInfo
        Dim fm_ParameterFields As DataDefModel.Fields
        Dim fm_NewconnInfos As New DataDefModel.ConnectionInfos
        Dim fm_curConnInfo As New DataDefModel.ConnectionInfo
        Dim fm_existingConnInfos As DataDefModel.ConnectionInfos
        Dim fm_PropBag As DataDefModel.PropertyBag
        Dim fm_NewPropertyBag As DataDefModel.PropertyBag
        Dim m_Server_Name As String
        Dim m_Database_Name As String
        Dim i As Short

        fm_ParameterFields = New DataDefModel.Fields
        fm_NewconnInfos = New DataDefModel.ConnectionInfos
        fm_curConnInfo = New DataDefModel.ConnectionInfo
        fm_ConnectInfo_New = New DataDefModel.ConnectionInfo
        fm_Connectinfo_Old = New DataDefModel.ConnectionInfo
        fm_NewPropertyBag = New DataDefModel.PropertyBag
        Dim crReportClientDoc1 As ISCDReportClientDocument
        crReportClientDoc1 = m_crNetDoc.ReportClientDocument
        fm_existingConnInfos = crReportClientDoc1.DatabaseController.GetConnectionInfos(Nothing)


        For i = 0 To fm_existingConnInfos.Count - 1

            fm_curConnInfo = fm_existingConnInfos.Item(i)

            ' Copies the connection before it is edited (True asks for a deep copy).
            ' ReplaceConnection is then given this unchanged copy to identify which connection in
            ' the report to replace.
            fm_existingConnInfos.Item(i).CopyTo(fm_Connectinfo_Old, True)
            fm_PropBag = fm_curConnInfo.Attributes("QE_LogonProperties")
            fm_PropBag.Add("Connect Timeout", "0")
            fm_PropBag.Add("General Timeout", "0")
            fm_PropBag.Add("Initial Catalog", "0")
            fm_PropBag.Add("Integrated Security", "0")
            fm_PropBag.Add("Tag with column collation when possible", "0")
            fm_PropBag.Add("Use Encryption for Data", "0")
            fm_PropBag.Remove("Database Type")        'not required
            ' The logon properties come from the session: gs_ServerName as Data Source,
            ' gs_InitialCatalog as the catalog, the SQLOLEDB provider and a 15-second connect
            ' timeout. fm_NewPropertyBag is created once before the loop, so every connection is
            ' given the same bag object with these values.
            With fm_NewPropertyBag
                .Item("Data Source") = Current.Session("gs_ServerName")
                .Item("Locale Identifier") = "1033"
                .Item("OLE DB Services") = "-5"
                .Item("Provider") = "SQLOLEDB"
                .Item("Connect Timeout") = "15"
                .Item("General Timeout") = "0"
                If fs_ArchiveConnectString = "" Then
                    .Item("Initial Catalog") = Current.Session("gs_InitialCatalog")
                Else
                    ' Name of archive database will equal name of the
                    ' regular database with the letters "ARK" appended to it.
                    .Item("Initial Catalog") = Current.Session("gs_InitialCatalog") & "ARK"
                End If
                ' UseWinAuth 0 means SQL logins: integrated security is off here, and the user
                ' name and password below come from gs_saUID and gs_saPWD. Any other value turns
                ' integrated security on and leaves the stored credentials as they were.
                If (Current.Session("UseWinAuth") = 0) Then
                    .Item("Integrated Security") = "0"
                Else
                    .Item("Integrated Security") = "1"
                End If
                .Item("Tag with column collation when possible") = "0"
                .Item("Use Encryption for Data") = "0"
            End With

            Dim fm_PropBag_Old As DataDefModel.PropertyBag

            ' QE_DatabaseName and QE_ServerDescription are updated in the connection's attributes
            ' so they name the same catalog and server as the new logon properties.
            fm_PropBag_Old = fm_existingConnInfos.Item(i).Attributes
            With fm_PropBag_Old
                If fs_ArchiveConnectString = "" Then
                    .Item("QE_DatabaseName") = Current.Session("gs_InitialCatalog")
                Else
                    ' Name of archive database will equal name of the
                    ' regular database with the letters "ARK" appended to it.
                    .Item("QE_DatabaseName") = Current.Session("gs_InitialCatalog") & "ARK"
                End If
                .Item("QE_ServerDescription") = Current.Session("gs_ServerName")
            End With

            If (Current.Session("UseWinAuth") = 0) Then
                fm_existingConnInfos.Item(i).UserName = Current.Session("gs_saUID")
                fm_existingConnInfos.Item(i).Password = Current.Session("gs_saPWD")
            End If

            fm_curConnInfo.Attributes("QE_LogonProperties") = fm_NewPropertyBag
            fm_NewconnInfos.Add(fm_curConnInfo)
            fm_NewconnInfos.Item(i) = fm_curConnInfo

            'replace connections with new connectioninfo object
            fm_NewconnInfos = fm_existingConnInfos
            fm_ConnectInfo_New = fm_existingConnInfos.Item(i)
            fm_ParameterFields = crReportClientDoc1.DataDefController.DataDefinition.ParameterFields

            ' crDBOptionDoNotVerifyDB swaps the connection without checking the report's tables
            ' against the new database. The report's current parameter fields are passed along
            ' with the swap.
            crReportClientDoc1.DatabaseController.ReplaceConnection(fm_Connectinfo_Old, fm_ConnectInfo_New, fm_ParameterFields, CrDBOptionsEnum.crDBOptionDoNotVerifyDB)
        Next
    End Sub

    ''' <summary>
    ''' Loads the company's custom captions, field types and input masks from CustomLabel into the
    ''' two per-request arrays. Defaults are written first, so a missing row or NULL value keeps the
    ''' default. Any exception is swallowed, so callers get defaults or partly loaded values, never
    ''' an error. Mask slots 8 to 12 are not reset, so they keep a value from an earlier call in the
    ''' same request or stay Nothing.
    ''' </summary>
    Sub gp_GetCompanyCustomLabel()
        ' Purpose: To retrieve Custom Labels without using Global Connection variable.
        Try
            Dim cmCustomLabel As OleDbCommand = New OleDbCommand
            Dim drCustomLabel As OleDbDataReader

            'Re-establish the Global connection
            gp_cnGlobal(True)

            ' Runs on the session connection that gp_cnGlobal(True) has just re-established.
            With cmCustomLabel
                .Connection = Current.Session("cnGlobal")
                .CommandType = CommandType.Text
                .CommandTimeout = 60
                .CommandText = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType FROM CustomLabel WHERE cTableName = 'Company'"
                drCustomLabel = .ExecuteReader
            End With

            'Initialize to default labels.
            gs_Company_CusLabels(0) = "Company"
            gs_Company_CusLabels(1) = "Custom 1"
            gs_Company_CusLabels(2) = "Custom 2"
            gs_Company_CusLabels(3) = "Custom 3"
            gs_Company_CusLabels(4) = "Custom 4"
            gs_Company_CusLabels(5) = "Custom 5"
            gs_Company_CusLabels(6) = "State"
            gs_Company_CusLabels(7) = "Zip"
            gs_Company_CusLabels(13) = "Main Service Tax"
            gs_Company_CusLabels(14) = "Main Expense Tax"
            'Initialize label types
            gs_Company_CusLabelsType(0) = "String"
            gs_Company_CusLabelsType(1) = "String"
            gs_Company_CusLabelsType(2) = "String"
            gs_Company_CusLabelsType(3) = "String"
            gs_Company_CusLabelsType(4) = "String"
            gs_Company_CusLabels(13) = "Main Service Tax"
            gs_Company_CusLabels(14) = "Main Expense Tax"

            ' Rows are matched on cFieldName upper-cased. OTHER1 to OTHER5 write their caption to
            ' slots 1-5 and their type one slot lower, 0-4, and keep a blank caption as long as it
            ' is not NULL. CAPTION ignores blanks and keeps "Company".
            Do While drCustomLabel.Read
                Select Case UCase(drCustomLabel("cFieldName"))
                    Case "CAPTION"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False And (drCustomLabel("cFieldCaption") & "" <> "") Then
                            gs_Company_CusLabels(0) = drCustomLabel("cFieldCaption")
                        End If
                    Case "OTHER1"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False Then
                            gs_Company_CusLabels(1) = drCustomLabel("cFieldCaption")
                        End If

                        If IsDBNull(drCustomLabel("cFieldType")) = False Then
                            gs_Company_CusLabelsType(0) = drCustomLabel("cFieldType")
                        End If
                    Case "OTHER2"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False Then
                            gs_Company_CusLabels(2) = drCustomLabel("cFieldCaption")
                        End If

                        If IsDBNull(drCustomLabel("cFieldType")) = False Then
                            gs_Company_CusLabelsType(1) = drCustomLabel("cFieldType")
                        End If
                    Case "OTHER3"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False Then
                            gs_Company_CusLabels(3) = drCustomLabel("cFieldCaption")
                        End If

                        If IsDBNull(drCustomLabel("cFieldType")) = False Then
                            gs_Company_CusLabelsType(2) = drCustomLabel("cFieldType")
                        End If
                    Case "OTHER4"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False Then
                            gs_Company_CusLabels(4) = drCustomLabel("cFieldCaption")
                        End If

                        If IsDBNull(drCustomLabel("cFieldType")) = False Then
                            gs_Company_CusLabelsType(3) = drCustomLabel("cFieldType")
                        End If
                    Case "OTHER5"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False Then
                            gs_Company_CusLabels(5) = drCustomLabel("cFieldCaption")
                        End If

                        If IsDBNull(drCustomLabel("cFieldType")) = False Then
                            gs_Company_CusLabelsType(4) = drCustomLabel("cFieldType")
                        End If
                    Case "STATE LABEL"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False Then
                            gs_Company_CusLabels(6) = drCustomLabel("cFieldCaption")
                        End If
                    Case "ZIP LABEL"
                        If IsDBNull(drCustomLabel("cFieldCaption")) = False Then
                            gs_Company_CusLabels(7) = drCustomLabel("cFieldCaption")
                        End If
                    ' Mask rows fill slots 8 to 12 (EMPLOYER ID, ZIP, STATE, PHONE, FAX), and only
                    ' when gf_isMaskValid accepts the mask. A rejected mask leaves the slot as it
                    ' was.
                    Case "EMPLOYER ID"
                        If IsDBNull(drCustomLabel("cFieldMask")) = False Then
                            If gf_isMaskValid(drCustomLabel("cFieldMask")) Then
                                gs_Company_CusLabels(8) = drCustomLabel("cFieldMask")
                            End If
                        End If

                    Case "ZIP"
                        If IsDBNull(drCustomLabel("cFieldMask")) = False Then
                            If gf_isMaskValid(drCustomLabel("cFieldMask")) Then
                                gs_Company_CusLabels(9) = drCustomLabel("cFieldMask")
                            End If
                        End If

                    Case "STATE"
                        If IsDBNull(drCustomLabel("cFieldMask")) = False Then
                            If gf_isMaskValid(drCustomLabel("cFieldMask")) Then
                                gs_Company_CusLabels(10) = drCustomLabel("cFieldMask")
                            End If
                        End If
                    Case "PHONE"
                        If IsDBNull(drCustomLabel("cFieldMask")) = False Then
                            If gf_isMaskValid(drCustomLabel("cFieldMask")) Then
                                gs_Company_CusLabels(11) = drCustomLabel("cFieldMask")
                            End If
                        End If
                    Case "FAX"
                        If IsDBNull(drCustomLabel("cFieldMask")) = False Then
                            If gf_isMaskValid(drCustomLabel("cFieldMask")) Then
                                gs_Company_CusLabels(12) = drCustomLabel("cFieldMask")
                            End If
                        End If
                    ' The two tax captions replace their defaults in slots 13 and 14 when they are
                    ' not NULL.
                    Case "MAIN SERVICE TAX (MST)"
                        If Not IsDBNull(drCustomLabel("cFieldCaption")) Then
                            gs_Company_CusLabels(13) = drCustomLabel("cFieldCaption")
                        End If
                    Case "MAIN EXPENSE TAX (MET)"
                        If Not IsDBNull(drCustomLabel("cFieldCaption")) Then
                            gs_Company_CusLabels(14) = drCustomLabel("cFieldCaption")
                        End If
                End Select
            Loop
            drCustomLabel.Close()
            drCustomLabel = Nothing

            cmCustomLabel.Dispose()
            cmCustomLabel = Nothing

        Catch ex As Exception
        End Try
    End Sub
 
    ''' <summary>
    ''' Accepts a mask only if it is non-empty and every character is one of ( ) - . : 9 &amp; ?.
    ''' Anything else, a space included, rejects it: "(999)999-9999" passes, while "(999) 999-9999"
    ''' fails on the space. A Nothing string compares equal to String.Empty, so it is rejected too.
    ''' </summary>
    Private Function gf_isMaskValid(ByVal mask As String) As Boolean
        'Purpose : to check whether mask contains valid string 
        If IsDBNull(mask) Or mask = String.Empty Then
            gf_isMaskValid = False
        Else
            Dim li_counter As Integer
            For li_counter = 0 To mask.Length - 1
                If mask(li_counter) <> "(" AndAlso mask(li_counter) <> ")" AndAlso mask(li_counter) <> "-" AndAlso _
                   mask(li_counter) <> "." AndAlso mask(li_counter) <> ":" AndAlso mask(li_counter) <> "9" AndAlso _
                   mask(li_counter) <> "&" AndAlso mask(li_counter) <> "?" Then
                    gf_isMaskValid = False
                    Exit Function
                End If
            Next
            gf_isMaskValid = True
        End If
    End Function

    ''' <summary>
    ''' Formats a stored phone number by its length. Exactly 10 characters become prefix + "(aaa)
    ''' bbb-cccc" and exactly 7 become prefix + "bbb-cccc", so "5551234567" with "Tel: " gives "Tel:
    ''' (555) 123-4567". Any other length, including numbers that already hold punctuation, is
    ''' returned unchanged and without the prefix.
    ''' </summary>
    Friend Function FormatPhoneNumber(ByVal ls_PhoneNumber As String, ByVal PrefixText As String) As String

        Dim ls_TempPhoneNumber As String = ""
        'Set default value for phone number
        On Error Resume Next

        ' Nothing counts as "" in this comparison. So an empty or Nothing number returns "", and
        ' the caller's label text disappears with it.
        If ls_PhoneNumber = "" Then
            FormatPhoneNumber = ls_TempPhoneNumber
            Exit Function
        End If
        'Purpose : Formats number given as parameter to U.S. telephone number format.
        Select Case ls_PhoneNumber.Length

            Case 10 ' Format: (999) 999-9999
                ls_PhoneNumber = PrefixText & "(" & Left(ls_PhoneNumber, 3) & ") " + Mid(ls_PhoneNumber, 4, 3) & "-" & Right(ls_PhoneNumber, 4)

            Case 7 ' Format: 999-9999
                ls_PhoneNumber = PrefixText & Left(ls_PhoneNumber, 3) & "-" & Right(ls_PhoneNumber, 4)
        End Select

        ls_TempPhoneNumber = ls_PhoneNumber
        Return ls_TempPhoneNumber
    End Function
    ''' <summary>
    ''' Builds the PayPal payment link in the session from the stored web link, account email and
    ''' currency code. Bracketed tokens such as [ITEM_NAME] and [AMOUNT] are written into the URL
    ''' literally.
    ''' </summary>
    Public Sub gp_CreatePayPal_PaymentLinkURL()
        Current.Session("gs_Payment_Link_URL") = Current.Session("gs_PayPalWebLink") & "&business=" & Current.Session("gs_PayPalAccountEmail") & "&item_name=[ITEM_NAME]&item_number=[ITEM_NUMBER]&amount=[AMOUNT]&no_shipping=1&currency_code=" & Current.Session("gs_PayPalCurrencyType")
    End Sub
    ''' <summary>
    ''' Builds the card-payment link in the session from the stored base link, account ID, account
    ''' email and currency. "publisher-name=" follows the base link directly, with no '?' or '&amp;'
    ''' added, so the base link supplies that separator. [AMOUNT] appears twice, as cost1 and
    ''' card-amount, and [TRANSACTIONID] goes in acct_code4.
    ''' </summary>
    Public Sub gp_CreatePlugNPay_PaymentLinkURL()
        Current.Session("gs_Payment_Link_URL") = Current.Session("gs_CCWebLink") & "publisher-name=" & Current.Session("gs_CCAccountID") & "&publisher-email=" & Current.Session("gs_CCAccountEmail") & "&item1=[ITEM_NUMBER]&cost1=[AMOUNT]" & "&description=[ITEM_NAME]&card-amount=[AMOUNT]&currency=" & Current.Session("gs_CCCurrencyType") & "&acct_code4=[TRANSACTIONID]"
    End Sub

    ''' <summary>
    ''' Turns a Crystal selection formula into readable filter lines for a report heading. It
    ''' normalises keywords and spacing, splits the formula into parenthesised clauses and drops
    ''' clauses it cannot show. For each remaining clause it pulls the table, field and begin/end
    ''' values, maps them through gp_MakeEasyFieldName and gp_MakeEasyFieldValue, and joins the
    ''' lines with "^". Any exception, including having no showable clause left, returns an empty
    ''' string.
    ''' </summary>
    Public Function gp_MakeFilterString(ByVal Sel_Formula As String) As String
        'Makes a filter string that can be displayed on the report.
        Try
            Dim li_CntChar As Integer
            Dim li_iSelClause As Integer
            Dim lb_no_selection_formula As Boolean

            'This function mostly parses the variable called Selection Formula.
            ' In doing so, it assumes the only "nesting" that occurs
            ' in the where clause is by bottom level field restrictions being enclosed in parentheses ().
            ' In other words, it never assumes something like:
            ' Where (tbl_PROJECT.ProjectID Like 'ABC*' ) or (tbl_Project.Project ID like 'DEF' and (tbl_Client.ClientZIP like '03711' or tbl_Client.ClientZIP like '03766') )
            ' parentheses are supposed to have already been eliminated from the top level.  This could occur by having two
            ' or more parameters selected for the same field in "all records" reports, or, for instance, in "bill all by client" set-click lists.
            '
            'simple list (single restrictions for any tree level and single, as well as multiple restrictions for bottom levels
            ' are seen to be reliable.
            Dim strSelFormulaBuffer As String
            Dim strKeyWord As String

            Dim laSelClauses() As String
            Dim laTables() As String
            Dim laFields() As String
            Dim laRangeBeg() As String
            Dim laRangeEnd() As String

            Dim ls_Result As String
            Dim lli_AddedChars As Integer

            Dim lb_LastCharLast As Integer
            Dim ls_ValueBeg As String
            Dim ls_ValueEnd As String

            Dim ldate As Date
            Dim ldate_end As Date
            Dim ld_Today As Date

            ' Fixed placeholder start shown for date clauses that have only an upper bound ("<"
            ' with DATE).
            Dim ld_TimeCheck As New Date(599266080000000000)
            Dim li_MoveBy As Integer
            Dim li_Number_Of_Restrict As Integer

            li_CntChar = 0 : li_iSelClause = 0
            lli_AddedChars = 0

            '1. preliminary
            If Sel_Formula <> "" Then
                Sel_Formula = Trim(Sel_Formula)
                ' Wrapping the formula in parentheses makes sure step 8 finds at least one "("
                ' that opens a clause.
                If Not Sel_Formula.StartsWith("(") Then
                    Sel_Formula = "(" & Sel_Formula & ")"
                End If
            End If
            ' Single quotes are stripped so values appear bare: "{Client.ClientID} = 'ABC'"
            ' becomes "{Client.ClientID} = ABC".
            Sel_Formula = Sel_Formula.Replace("'", "")
            '2. standardize operators
            Sel_Formula = Sel_Formula.Replace(" and ", " AND ")
            Sel_Formula = Sel_Formula.Replace(" And ", " AND ")
            Sel_Formula = Sel_Formula.Replace(")and ", ") AND ")
            Sel_Formula = Sel_Formula.Replace(")And ", ") AND ")
            Sel_Formula = Sel_Formula.Replace(" or ", " OR ")
            Sel_Formula = Sel_Formula.Replace(" Or ", " OR ")
            Sel_Formula = Sel_Formula.Replace(")or ", ") OR ")
            Sel_Formula = Sel_Formula.Replace(")Or ", ") OR ")
            Sel_Formula = Sel_Formula.Replace(" in ", " IN ")
            Sel_Formula = Sel_Formula.Replace(" In ", " IN ")
            Sel_Formula = Sel_Formula.Replace(")in ", " IN ")
            Sel_Formula = Sel_Formula.Replace(")In ", " IN ")
            Sel_Formula = Sel_Formula.Replace("}in ", "} IN ")
            Sel_Formula = Sel_Formula.Replace(" date ", " DATE ")
            Sel_Formula = Sel_Formula.Replace(" Date ", " DATE ")
            ' DATE( gets a leading space so that step 5 turns its parenthesis into a space. That
            ' leaves the " DATE " pattern step 9 looks for.
            Sel_Formula = Sel_Formula.Replace("Date(", " DATE(")
            Sel_Formula = Sel_Formula.Replace(" to ", " TO ")
            Sel_Formula = Sel_Formula.Replace(" To ", " TO ")
            Sel_Formula = Sel_Formula.Replace(")to ", ") TO ")
            Sel_Formula = Sel_Formula.Replace(")To ", ") TO ")

            '3. remove multiple an's
            Sel_Formula = Sel_Formula.Replace("   AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND ", " AND ")
            Sel_Formula = Sel_Formula.Replace(" AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace(")AND ", ") AND ")

            If Sel_Formula.Contains(" AND ") Then
                ' Each " AND " not already ") AND (" is examined. The nearest "{" at or before it
                ' starts ls_ValueBeg, the next "{" after it starts ls_ValueEnd, and each is cut to
                ' a full {Table.Field}. Different fields are split with " ) AND ("; the same field
                ' on both sides is a range and stays one clause. "({Project.ProjectID} = P1 AND
                ' {Client.ClientID} = C1)" becomes "({Project.ProjectID} = P1 ) AND
                ' ({Client.ClientID} = C1)".
                For li_CntChar = 0 To Sel_Formula.Length - 1
                    ' Keeps the 7-character look-ahead inside the current string length, which
                    ' grows as splits are inserted.
                    If li_CntChar + 7 <= Sel_Formula.Length - 1 Then
                        If Sel_Formula.Substring(li_CntChar + 1, 5) = " AND " And Sel_Formula.Substring(li_CntChar, 7) <> ") AND (" Then
                            li_iSelClause = li_CntChar
                            Do
                                If Sel_Formula.Substring(li_iSelClause, 1) = "{" Then
                                    ls_ValueBeg = Sel_Formula.Substring(li_iSelClause, Sel_Formula.IndexOf("}", li_iSelClause) - Sel_Formula.IndexOf("{", li_iSelClause) + 1)
                                    Exit Do
                                End If
                                ' If no "{" lies to the left, the index goes negative and
                                ' Substring throws. Likewise the right-hand scan throws past the
                                ' end. Either way the run ends in the Catch with an empty result.
                                li_iSelClause = li_iSelClause - 1
                            Loop
                            li_iSelClause = li_CntChar
                            Do
                                If Sel_Formula.Substring(li_iSelClause, 1) = "{" Then
                                    ls_ValueEnd = Sel_Formula.Substring(li_iSelClause, Sel_Formula.IndexOf("}", li_iSelClause) - Sel_Formula.IndexOf("{", li_iSelClause) + 1)
                                    Exit Do
                                End If
                                li_iSelClause = li_iSelClause + 1
                            Loop
                            If ls_ValueBeg <> ls_ValueEnd Then
                                Sel_Formula = Sel_Formula.Remove(li_CntChar + 1, 5)
                                Sel_Formula = Sel_Formula.Insert(li_CntChar + 1, " ) AND (")
                            End If
                        End If
                    End If
                Next
            End If
            '4. remove multiple or's
            ls_ValueBeg = "" : ls_ValueEnd = "" : li_CntChar = 0 : li_iSelClause = 0
            If Sel_Formula.Contains(" OR ") Then
                For li_CntChar = 0 To Sel_Formula.Length - 1
                    If li_CntChar + 6 <= Sel_Formula.Length - 1 Then
                        ' Every OR not already ") OR (" is split the same way, without the field
                        ' test, so each side of an OR becomes its own clause.
                        If Sel_Formula.Substring(li_CntChar + 1, 4) = " OR " And Sel_Formula.Substring(li_CntChar, 6) <> ") OR (" Then
                            Sel_Formula = Sel_Formula.Remove(li_CntChar + 1, 4)
                            Sel_Formula = Sel_Formula.Insert(li_CntChar + 1, " ) OR (")
                        End If
                    End If
                Next
            End If
            '5.Check for ( ) as first or last char in parenthasized area 
            For li_CntChar = 0 To Sel_Formula.Length - 1
                If Sel_Formula.Substring(li_CntChar, 1) = "(" And li_CntChar <> 0 Then
                    If Sel_Formula.Substring(li_CntChar - 1, 1) <> " " Then
                        Sel_Formula = Sel_Formula.Remove(li_CntChar, 1)
                        Sel_Formula = Sel_Formula.Insert(li_CntChar, " ")
                    End If
                End If
                If Sel_Formula.Substring(li_CntChar, 1) = ")" And Not li_CntChar = Sel_Formula.Length - 1 Then
                    If li_CntChar + 6 <= Sel_Formula.Length - 1 Then
                        If Not (Sel_Formula.Substring(li_CntChar + 1, 5) = " AND ") And Not (Sel_Formula.Substring(li_CntChar + 1, 4) = " OR ") Then
                            Sel_Formula = Sel_Formula.Remove(li_CntChar, 1)
                            Sel_Formula = Sel_Formula.Insert(li_CntChar, " ")
                        ElseIf Sel_Formula.Substring(li_CntChar + 1, 6) = " AND {" Or Sel_Formula.Substring(li_CntChar + 1, 5) = " OR {" Then
                            Sel_Formula = Sel_Formula.Remove(li_CntChar, 1)
                            Sel_Formula = Sel_Formula.Insert(li_CntChar, " ")
                        End If
                    End If
                End If
            Next
            '6.Check for multiple AND's OR's and IN's 
            Sel_Formula = Sel_Formula.Replace("   AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND ", " AND ")
            Sel_Formula = Sel_Formula.Replace(" AND  ", " AND ")

            Sel_Formula = Sel_Formula.Replace("   OR  ", " OR ")
            Sel_Formula = Sel_Formula.Replace("  OR  ", " OR ")
            Sel_Formula = Sel_Formula.Replace("  OR ", " OR ")
            Sel_Formula = Sel_Formula.Replace(" OR  ", " OR ")
            Sel_Formula = Sel_Formula.Replace("   IN  ", " IN ")
            Sel_Formula = Sel_Formula.Replace("  IN  ", " IN ")
            Sel_Formula = Sel_Formula.Replace("  IN ", " IN ")
            Sel_Formula = Sel_Formula.Replace(" IN  ", " IN ")
            Sel_Formula = Sel_Formula.Replace("}IN ", "} IN ")
            Sel_Formula = Sel_Formula.Replace("   DATE ", " DATE ")
            Sel_Formula = Sel_Formula.Replace("  DATE  ", " DATE ")
            Sel_Formula = Sel_Formula.Replace("  DATE ", " DATE ")
            Sel_Formula = Sel_Formula.Replace(" DATE  ", " DATE ")

            Sel_Formula = Sel_Formula.Replace("   TO ", " TO ")
            Sel_Formula = Sel_Formula.Replace("  TO  ", " TO ")
            Sel_Formula = Sel_Formula.Replace("  TO ", " TO ")
            Sel_Formula = Sel_Formula.Replace(" TO  ", " TO ")

            Sel_Formula = Sel_Formula.Replace("   >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >=  ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace(" >=  ", " >= ")

            Sel_Formula = Sel_Formula.Replace("   >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >=  ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace(" >=  ", " >= ")

            Sel_Formula = Sel_Formula.Replace("   <= ", " <= ")
            Sel_Formula = Sel_Formula.Replace("  <=  ", " <= ")
            Sel_Formula = Sel_Formula.Replace("  <= ", " <= ")
            Sel_Formula = Sel_Formula.Replace(" <=  ", " <= ")
            '7. Check for <= and ".
            li_CntChar = 0
            ' Puts a space on each side of >= and <= so step 9 can skip the operator and one space
            ' with a fixed +3: "{T.F}>=5" becomes "{T.F} >= 5".
            Do
                If li_CntChar < Sel_Formula.Length - 1 Then

                    If Sel_Formula.Substring(li_CntChar, 2) = ">=" Or Sel_Formula.Substring(li_CntChar, 2) = "<=" Then
                        If Sel_Formula.Substring(li_CntChar - 1, 1) <> " " Then
                            Sel_Formula = Sel_Formula.Insert(li_CntChar, " ")
                            li_CntChar = li_CntChar + 1
                        End If
                        If Sel_Formula.Substring(li_CntChar + 2, 1) <> " " Then
                            Sel_Formula = Sel_Formula.Insert(li_CntChar + 2, " ")
                        End If
                    End If
                    li_CntChar = li_CntChar + 1
                Else
                    Exit Do
                End If
            Loop
            '8. Place each clause in a  laSelClause(n) = "{TB.FldName} [Not] LIKE 'a'
            li_iSelClause = 0 : li_CntChar = 0 : lb_LastCharLast = False

            ' Each "(" opens a clause that runs to the next ")", and the text between them is
            ' kept. Clauses with formula references, <>, IsNull, LIKE, or payment, transaction or
            ' vendor bill IDs are dropped by shrinking the array back. Dropping the only clause
            ' erases the array, leaving Nothing.
            For li_CntChar = 0 To Sel_Formula.Length - 1
                If Sel_Formula.Substring(li_CntChar, 1) = "(" Then
                    ReDim Preserve laSelClauses(li_iSelClause)
                    laSelClauses(li_iSelClause) = Sel_Formula.Substring(li_CntChar + 1, (Sel_Formula.IndexOf(")", li_CntChar) - 1) - li_CntChar)
                    If laSelClauses(li_iSelClause).Contains("{@") Or laSelClauses(li_iSelClause).Contains("<>") _
                       Or laSelClauses(li_iSelClause).ToUpper.Contains("ISNULL") Or laSelClauses(li_iSelClause).ToUpper.Contains(" LIKE ") _
                       Or laSelClauses(li_iSelClause).ToUpper.Contains("PAYMENT.PAYID") Or laSelClauses(li_iSelClause).ToUpper.Contains("TRANSACTIONTABLE.TRANSACTIONID") _
                       Or laSelClauses(li_iSelClause).ToUpper.Contains("VENDORBILL.VENDORBILLID") Then
                        'need to take away (previously) added element
                        If li_iSelClause <> 0 Then
                            ReDim Preserve laSelClauses(li_iSelClause - 1)
                        Else
                            Erase laSelClauses
                        End If
                    Else
                        li_iSelClause = li_iSelClause + 1
                    End If
                End If
            Next li_CntChar

            '9 restrictions are at: > >= = <=NOTLIKE IN
            li_CntChar = 0 : li_iSelClause = 0 : Dim li_ifields As Integer = 0
            ' li_ifields moves in step with li_CntChar, one entry per clause. The table is the
            ' text between "{" and "." and the field is between "." and "}": "{Client.ClientID} =
            ' ABC" gives Client and ClientID. Begin and end start as three spaces, which are shown
            ' as they are when no value is found.
            For li_CntChar = 0 To laSelClauses.Length - 1

                ReDim Preserve laTables(li_ifields)
                ReDim Preserve laFields(li_ifields)
                ReDim Preserve laRangeBeg(li_ifields)
                ReDim Preserve laRangeEnd(li_ifields)

                laRangeBeg(li_ifields) = "   " : laRangeEnd(li_ifields) = "   "
                laTables(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf("{") + 1, laSelClauses(li_CntChar).IndexOf(".") - laSelClauses(li_CntChar).IndexOf("{") - 1)

                laFields(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(".") + 1, laSelClauses(li_CntChar).IndexOf("}") _
                 - laSelClauses(li_CntChar).IndexOf(".") - 1)

                ' Ranges are written as ">= a AND <= b". For dates, the text between " DATE " and
                ' " AND ", and the text after " <= DATE ", are read into Date variables; other
                ' values skip the operator and one space.
                If laSelClauses(li_CntChar).Contains(">=") Then
                    If laSelClauses(li_CntChar).Contains(" DATE ") Then
                        If (laSelClauses(li_CntChar).IndexOf(" AND ") - laSelClauses(li_CntChar).IndexOf(" DATE ") - 6) > 0 Then
                            ' Assigning the cut text to a Date converts it with the current
                            ' culture. Text that does not parse throws and ends in the Catch.
                            ldate = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(" DATE ") + 6, laSelClauses(li_CntChar).IndexOf(" AND ") _
                             - laSelClauses(li_CntChar).IndexOf(" DATE ") - 6)
                        End If
                        If laSelClauses(li_CntChar).IndexOf(" <= DATE ") >= 0 AndAlso (laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf(" <= DATE ") - 9) <> 0 Then
                            ldate_end = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(" <= DATE ") + 9, laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf(" <= DATE ") - 9)
                        End If

                        ' The Date values are turned back into text in the current culture's
                        ' format for display.
                        laRangeBeg(li_ifields) = ldate
                        laRangeEnd(li_ifields) = ldate_end
                    Else
                        'the minus three to remove the "single quote " +<s.p.>+ double quote starter
                        If laSelClauses(li_CntChar).IndexOf(" AND ") - laSelClauses(li_CntChar).IndexOf(">=") - 3 > 0 Then
                            laRangeBeg(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(">=") + 3, laSelClauses(li_CntChar).IndexOf(" AND ") _
                             - laSelClauses(li_CntChar).IndexOf(">=") - 3)
                        End If
                        If (laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf("<=") - 3) > 0 Then
                            laRangeEnd(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf("<=") + 3, laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf("<=") - 3)
                        End If
                    End If
                ElseIf laSelClauses(li_CntChar).Contains("<") Then
                    If laSelClauses(li_CntChar).Contains(" DATE ") Then
                        If (laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf(" DATE ") - 6) > 0 Then
                            ldate = ld_TimeCheck
                            ldate_end = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(" DATE ") + 6, laSelClauses(li_CntChar).Length _
                             - laSelClauses(li_CntChar).IndexOf(" DATE ") - 6)
                        End If
                        laRangeBeg(li_ifields) = ldate
                        laRangeEnd(li_ifields) = ldate_end
                    Else
                        'the minus three to remove the "single quote" + <s.p.> double quote starter
                        If (laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf("<") - 3) > 0 Then
                            laRangeBeg(li_ifields) = " --- "
                            laRangeEnd(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf("<") + 3, laSelClauses(li_CntChar).Length _
                             - laSelClauses(li_CntChar).IndexOf("<") - 3)
                        End If
                    End If
                ElseIf laSelClauses(li_CntChar).Contains("=") Then
                    laSelClauses(li_ifields) = laSelClauses(li_CntChar).Replace("= ", "=")
                    laSelClauses(li_ifields) = laSelClauses(li_CntChar).Replace(" =", "=")

                    If (laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf("=") - 1) > 0 Then
                        laRangeBeg(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf("=") + 1, laSelClauses(li_CntChar).Length _
                         - laSelClauses(li_CntChar).IndexOf("=") - 1)
                        laRangeEnd(li_ifields) = laRangeBeg(li_ifields)
                    End If
                ElseIf laSelClauses(li_CntChar).Contains(" IN ") Then
                    If laSelClauses(li_CntChar).Contains(" IN DATE ") Then
                        If (laSelClauses(li_CntChar).IndexOf(" TO ") - laSelClauses(li_CntChar).IndexOf(" DATE ") - 6) > 0 Then
                            ldate = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(" DATE ") + 6, laSelClauses(li_CntChar).IndexOf(" TO ") _
                             - laSelClauses(li_CntChar).IndexOf(" DATE ") - 6)
                        End If
                        If (laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf(" TO DATE ") - 9) > 0 Then
                            ldate_end = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(" TO DATE ") + 9, laSelClauses(li_CntChar).Length _
                             - laSelClauses(li_CntChar).IndexOf(" TO DATE ") - 9)
                        End If
                        laRangeBeg(li_ifields) = ldate
                        laRangeEnd(li_ifields) = ldate_end
                    Else
                        If laSelClauses(li_CntChar).IndexOf(" TO ") - laSelClauses(li_CntChar).IndexOf(" IN ") - 4 > 0 Then
                            laRangeBeg(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(" IN ") + 4, laSelClauses(li_CntChar).IndexOf(" TO ") _
                             - laSelClauses(li_CntChar).IndexOf(" IN ") - 4)
                        End If
                        If (laSelClauses(li_CntChar).Length - laSelClauses(li_CntChar).IndexOf(" TO ") - 4) > 0 Then
                            laRangeEnd(li_ifields) = laSelClauses(li_CntChar).Substring(laSelClauses(li_CntChar).IndexOf(" TO ") + 4, laSelClauses(li_CntChar).Length _
                             - laSelClauses(li_CntChar).IndexOf(" TO ") - 4)
                        End If

                    End If
                End If
                ' Values are turned into words before the field itself is renamed, because
                ' gp_MakeEasyFieldValue matches raw field names such as PAYMETHOD.
                laRangeBeg(li_ifields) = gp_MakeEasyFieldValue(laFields(li_CntChar), laRangeBeg(li_ifields))
                laRangeEnd(li_ifields) = gp_MakeEasyFieldValue(laFields(li_CntChar), laRangeEnd(li_ifields))
                laFields(li_ifields) = gp_MakeEasyFieldName(laFields(li_CntChar), laTables(li_CntChar))
                '  If the field name is longer than 15  characters, it is not on the same tab line
                ' as the connector (equal sign, greater, etc.). Thus we are avoiding putting a tab between the field name and connector,
                '  thus saving space to get our report filter readable. Longest tabbed lines:
                'Contract Type:       = 18 spaces, on tab to the  eighth character.
                'Expense Item Billable: 23 characters.
                'Payment Pay ID:    = 18. Time expense Group  = 19
                'Project Budget ID =18
                If laFields(li_ifields).Length > 14 Then
                    laSelClauses(li_ifields) = laFields(li_ifields) & ": " & vbTab & laRangeBeg(li_ifields) & "  to  " & laRangeEnd(li_ifields)
                Else
                    laSelClauses(li_ifields) = laFields(li_ifields) & ": " & vbTab & vbTab & laRangeBeg(li_ifields) & "  to  " & laRangeEnd(li_ifields)
                End If
                laFields(li_ifields) = laFields(li_ifields) & ": "
                ' Each finished line is the readable field name, a colon and three spaces, then
                ' the begin value, "  to  " and the end value.
                laSelClauses(li_ifields) = laFields(li_ifields) & "   " & laRangeBeg(li_ifields) & "  to  " & laRangeEnd(li_ifields)
                li_ifields = li_ifields + 1
            Next li_CntChar

            ' Lines are joined with "^" between them and none after the last, so two clauses give
            ' "line1^line2".
            For li_CntChar = 0 To laSelClauses.Length - 1
               
                If li_CntChar <> laSelClauses.Length - 1 Then
                    strSelFormulaBuffer = strSelFormulaBuffer & laSelClauses(li_CntChar) & "^"
                Else
                    strSelFormulaBuffer = strSelFormulaBuffer & laSelClauses(li_CntChar)

                End If
            Next
            Return strSelFormulaBuffer
        Catch ex As Exception
            Return String.Empty
        End Try


    End Function

    ''' <summary>
    ''' Turns a raw field name, compared trimmed and upper-cased, into the caption used in the
    ''' filter text: "empother3" gives "Employee Other 3". For names used in several tables,
    ''' TableName picks the caption; it is compared with upper-case names such as TIMEENTRY, PROJECT
    ''' or TIMEEXPENSE as written. An unknown name, or any exception, returns FilterName unchanged.
    ''' With no As clause the function returns Object.
    ''' </summary>
    Function gp_MakeEasyFieldName(ByRef FilterName As String, ByRef TableName As String)
        ' Purpose : Makes the FieldName(TableField) Easy one to work with Gen Report label
        Dim fields As String
        Dim ls_Result As String
        Try

            fields = FilterName.Trim.ToUpper

            Select Case fields

                Case "ClientSince".ToUpper : ls_Result = "Client Since"
                Case "EmpDateHired".ToUpper : ls_Result = "Date Hired"
                Case "Status".ToUpper : ls_Result = "Client Status"
                Case "EmpManager".ToUpper : ls_Result = "Employee Manager"
                Case "ELDate".ToUpper : ls_Result = "Expense Date"
                Case "PayDate".ToUpper : ls_Result = "Payment Date"
                Case "ProjectStartDate".ToUpper : ls_Result = "Project Start Date"
                Case "TEDate".ToUpper
                    If TableName = "TIMEEXPENSE" Then
                        ls_Result = "Time & ExpenseLog Date"
                    Else
                        ls_Result = "Time Entry Date"
                    End If
                Case "TransactionDate".ToUpper : ls_Result = "Transaction Date"
                Case "InvoiceDate".ToUpper : ls_Result = "Invoice Date"
                Case "ActivityID".ToUpper : ls_Result = "Activity ID"
                Case "ActivityBillable".ToUpper : ls_Result = "Activity Billable"
                Case "AGID".ToUpper : ls_Result = "Activity Group"
                Case "BudgetID".ToUpper : ls_Result = "Budget ID"
                Case "ClientID".ToUpper : ls_Result = "Client ID"
                Case "ClientZip".ToUpper : ls_Result = "Client Zip Code"
                Case "CGID".ToUpper : ls_Result = "Client Group"
                Case "EmpDepartment".ToUpper : ls_Result = "Employee Department"
                Case "EmpTitle".ToUpper : ls_Result = "Employee Title"
                Case "EGID".ToUpper : ls_Result = "Employee Group"
                Case "ExpID".ToUpper : ls_Result = "Expense ID"
                Case "XGID".ToUpper : ls_Result = "Expense Group"
                Case "ELBillable".ToUpper : ls_Result = "Expense Billable"
                Case "ELBilled".ToUpper : ls_Result = "Expense Billed Status"
                Case "ExpID".ToUpper : ls_Result = "Expense ID"
                Case "ELFlag1".ToUpper : ls_Result = "Expense Log Flag 1"
                Case "ELFlag2".ToUpper : ls_Result = "Expense Log Flag 2"
                Case "ELFlag3".ToUpper : ls_Result = "Expense Log Flag 3"
                Case "ELPosted}".ToUpper : ls_Result = "Expense Approved"
                Case "ProjectID".ToUpper : ls_Result = "Project ID"
                Case "FSID".ToUpper : ls_Result = "Fee Schedule ID"
                Case "PayID".ToUpper : ls_Result = "Payment ID"
                Case "PayRetainer".ToUpper : ls_Result = "Payment Retainer"
                Case "BudgetID".ToUpper : ls_Result = "Budget ID"
                Case "ProjectConType".ToUpper : ls_Result = "Contract Type"
                Case "ProjectStatus".ToUpper : ls_Result = "Project Status"
                Case "PGID".ToUpper : ls_Result = "Project Group"
                Case "ActivityID".ToUpper : ls_Result = "Activity ID"
                Case "TEBill".ToUpper
                    If TableName = "TIMEENTRY" Then
                        ls_Result = "Time Entry Billable"
                    Else
                        ls_Result = "Time/Expense Billable"
                    End If
                Case "TEBillStatus".ToUpper
                    If TableName = "TIMEENTRY" Then
                        ls_Result = "Time Entry Bill Status"
                    Else
                        ls_Result = "Time/Expense Bill Status"
                    End If
                Case "EmployeeID".ToUpper
                    If TableName = "PROJECT" Then
                        ls_Result = "Project Manager"
                    Else
                        ls_Result = "Employee ID"
                    End If
                Case "TEXtraWork".ToUpper : ls_Result = "Extra Work"
                Case "TEPosted".ToUpper
                    If TableName = "TIMEENTRY" Then
                        ls_Result = "Time Entry Approved"
                    Else
                        ls_Result = "Time/Expense Approved"
                    End If
                Case "TEFlag1".ToUpper
                    If TableName = "TIMEENTRY" Then
                        ls_Result = "Time Entry Flag 1"
                    Else
                        ls_Result = "Time/Expense Flag 1"
                    End If
                Case "TEFlag2".ToUpper
                    If TableName = "TIMEENTRY" Then
                        ls_Result = "Time Entry Flag 2"
                    Else
                        ls_Result = "Time/Expense Flag 2"
                    End If
                Case "TEFlag3".ToUpper
                    If TableName = "TIMEENTRY" Then
                        ls_Result = "Time Entry Flag 3"
                    Else
                        ls_Result = "Time/Expense Flag 3"
                    End If
                Case "TEOT".ToUpper : ls_Result = "Overtime"
                Case "TransactionInvNum".ToUpper : ls_Result = "Invoice Number"
                Case "PayID".ToUpper : ls_Result = "Transaction Pay ID"
                Case "ParentProjectID".ToUpper : ls_Result = "Parent Project ID"
                Case "EmpOther1".ToUpper, "EmpOther2".ToUpper, "EmpOther3".ToUpper, "EmpOther4".ToUpper, "EmpOther5".ToUpper
                    ls_Result = "Employee Other " & fields.Substring(fields.Length - 1, 1)
                Case "ClientOther1".ToUpper, "ClientOther2".ToUpper, "ClientOther3".ToUpper, "ClientOther4".ToUpper, "ClientOther5".ToUpper
                    ls_Result = "Client Other " & fields.Substring(fields.Length - 1, 1)
                Case "ProjectOther1".ToUpper, "ProjectOther2".ToUpper, "ProjectOther3".ToUpper, "ProjectOther4".ToUpper, "ProjectOther5".ToUpper, "ProjectOther6".ToUpper, "ProjectOther7".ToUpper
                    ls_Result = "Project Other " & fields.Substring(fields.Length - 1, 1)
                Case "PayMethod".ToUpper : ls_Result = "Payment Method"
                Case Else
                    ls_Result = FilterName
            End Select
            gp_MakeEasyFieldName = ls_Result

        Catch ex As Exception
            gp_MakeEasyFieldName = FilterName
        End Try

    End Function

    ''' <summary>
    ''' Turns a stored value into words based on the raw field name, compared trimmed and
    ''' upper-cased. Payment methods map codes "1" to "9" and "A" to names, so "7" gives Credit
    ''' Card. Flag fields treat only the exact text "-1" as true, so "0", the three-space
    ''' placeholder or anything else gives Non-Billable or No. Bill status fields treat "P" as
    ''' Billed. Unknown fields and exceptions return Value unchanged.
    ''' </summary>
    Function gp_MakeEasyFieldValue(ByRef FieldName As String, ByRef Value As String)
        ' Purpose : Makes the FieldValue  Easy one to work with Gen Report label
        Dim fields As String
        Dim ls_FldValue As String
        Dim ls_Result As String

        Try
            fields = FieldName.Trim.ToUpper

            Select Case fields
                Case "PAYMETHOD"
                    ls_Result = Value
                    Select Case ls_Result
                        Case "1" : ls_FldValue = "Check"
                        Case "2" : ls_FldValue = "Cash"
                        Case "3" : ls_FldValue = "Credit"
                        Case "4" : ls_FldValue = "Writeoff"
                        Case "5" : ls_FldValue = "Other"
                        Case "6" : ls_FldValue = "Debit"
                        Case "7" : ls_FldValue = "Credit Card"
                        Case "8" : ls_FldValue = "EFT"
                        Case "9" : ls_FldValue = "Money Order"
                        Case "A" : ls_FldValue = "Use Retainer"
                        Case Else
                            ls_FldValue = Value
                    End Select
                Case "TEBILL"
                    If Value = "-1" Then ls_FldValue = "Billable" Else ls_FldValue = "Non-Billable"
                Case "ActivityBillable".ToUpper
                    If Value = "-1" Then ls_FldValue = "Billable" Else ls_FldValue = "Non-Billable"
                Case "ELBillable".ToUpper
                    If Value = "-1" Then ls_FldValue = "Billable" Else ls_FldValue = "Non-Billable"
                Case "ELBilled".ToUpper
                    If Value = "P" Then ls_FldValue = "Billed" Else ls_FldValue = "Un-Billed"
                Case "ELPosted".ToUpper
                    If Value = "-1" Then ls_FldValue = "Yes" Else ls_FldValue = "No"
                Case "PayRetainer".ToUpper
                    If Value = "-1" Then ls_FldValue = "Yes" Else ls_FldValue = "No"
                Case "TEBillStatus".ToUpper
                    If Value = "P" Then ls_FldValue = "Billed" Else ls_FldValue = "Un-Billed"
                Case "TEXtraWork".ToUpper
                    If Value = "-1" Then ls_FldValue = "Yes" Else ls_FldValue = "No"
                Case "TEPosted".ToUpper
                    If Value = "-1" Then ls_FldValue = "Yes" Else ls_FldValue = "No"
                Case "TEOT".ToUpper
                    If Value = "-1" Then ls_FldValue = "Yes" Else ls_FldValue = "No"
                Case "TEOT".ToUpper
                    If Value = "-1" Then ls_FldValue = "Yes" Else ls_FldValue = "No"
                Case Else
                    ls_FldValue = Value
            End Select
            gp_MakeEasyFieldValue = ls_FldValue

        Catch ex As Exception
            gp_MakeEasyFieldValue = Value
        End Try
    End Function
End Module
