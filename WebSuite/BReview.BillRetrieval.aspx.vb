Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Math
Partial Public Class BReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Builds the bill review rows for the chosen date range. Ten grouped queries fill one DataSet.
    ''' Each project returned by the PTran query is then matched against the other result tables to
    ''' fill a new f_dtBR row. Recurring, bill schedule, tax ceiling, percent-complete and
    ''' minimum-amount rules are applied before the row is added. strFilter is pasted into every
    ''' project-related WHERE clause; the client-wide retainer query does not use it. Most queries
    ''' place it between two ANDs, so it must be a complete condition.
    ''' </summary>
    Private Sub fp_RetrieveBills(ByVal strFilter As String)

        ' Each query result goes into its own named table in this one DataSet. The adapter and
        ' command are created once and reused for every query; only CommandText changes between
        ' fills.
        Dim lobjDataSet As New DataSet
        Dim lobjDataAdapter As New OleDbDataAdapter
        Dim lobjCommand As New OleDbCommand

        ' Counts only the rows that pass every check and reach f_dtBR in this call. It is reset
        ' here so a new retrieval does not add to the previous count.
        fiGridRowCount = 0

        Try
            ' Both dates are assembled from three drop-downs each. An impossible date such as 30
            ' February makes New Date throw. The outer Catch then ends the retrieval before any
            ' query runs, so no rows are added.
            Dim gstrFromDate As String = mdlGProc.MakeUSDATE(New Date(CInt(ddFromYear.SelectedValue), CInt(ddFromMonth.SelectedValue), CInt(ddFromDay.SelectedValue)), False)
            Dim gstrtodate As String = mdlGProc.MakeUSDATE(New Date(CInt(ddToYear.SelectedValue), CInt(ddToMonth.SelectedValue), CInt(ddToDay.SelectedValue)), False)

            'Part A -- Time
            With lobjCommand
                .CommandType = CommandType.Text
                ' Every query in this method runs on the connection held in Session "cnGlobal" and
                ' gets 90 seconds before it times out.
                .Connection = Session("cnGlobal")
                .CommandTimeout = 90
            End With

            '10-24-07 - Add tax columns to query. Take out tolerance of 0.01 and instead have bill entities bill tax columns.
            Dim lstrSql As String = "SELECT TimeEntry.ProjectID, Sum(TimeEntry.TEHours) AS Hrs, "
            ' AmtBillable applies the three line tax percentages on top of WUD × hours × rate. For
            ' example, WUD 1, 10 hours at 50 and taxes of 5, 0 and 0 give 500 × 1.05 = 525.
            ' ServiceAmt is the same product without tax (500), so the code further down derives a
            ' line tax of 25.
            lstrSql = lstrSql & "SUM((TimeEntry.WUD)*TimeEntry.TEHours*TimeEntry.TEBillRate*(1+(((TimeEntry.tetax1)+ "
            lstrSql = lstrSql & "(TimeEntry.tetax2)+(TimeEntry.tetax3))/100))) AS AmtBillable, "
            lstrSql = lstrSql & "MAX(Project.ClientID) AS ClientID, SUM((TimeEntry.WUD)*TimeEntry.TEHours*"

            lstrSql = lstrSql & "TimeEntry.TEBillRate) AS ServiceAmt, "
            ' The average WUD is later reduced to a flag: "-1" means some entries were weighted
            ' differently from 1.
            lstrSql = lstrSql & "Avg(TimeEntry.WUD) AS AvgofWUD, "
            ' TEXtraWork is multiplied by -1. Elsewhere this code treats -1 as true, so extra-work
            ' entries add a positive amount and other entries add zero.
            lstrSql = lstrSql & "SUM(-1 * TimeEntry.TEXtraWork * TimeEntry.WUD * TimeEntry.TEHours*TimeEntry.TEBillRate) AS ExtraAmount "

            ' The EmployeeControl join is added only when employee control is not skipped,
            ' security is on and the user is not SUPERVISOR. The condition at 523 must be added
            ' under exactly the same test. Without it, each time row would be repeated once for
            ' every control row on its project, and every sum would grow accordingly.
            If ((Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR")) Then
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN (Project INNER JOIN TimeEntry ON Project.ProjectID = TimeEntry.ProjectID )"
                lstrSql = lstrSql & " ON EmployeeControl.ControlID =Project.ProjectID  "
            Else
                lstrSql = lstrSql & " FROM Project INNER JOIN TimeEntry ON Project.ProjectID = TimeEntry.ProjectID "
            End If

            ' The provider name is upper-cased. "SQL" gets quoted date literals; any other
            ' provider gets #-delimited dates. Only entries marked 'L', billable (TEBill -1) and
            ' posted (TEPosted -1) within the range are summed.
            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & "WHERE (((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1) AND "
                    lstrSql = lstrSql & "((TimeEntry.TEDate) Between '" & gstrFromDate & "' And '" & gstrtodate & "') AND "
                    lstrSql = lstrSql & strFilter
                    ' This closing parenthesis ends the WHERE group opened at 513, which also
                    ' encloses strFilter.
                    lstrSql = lstrSql & " AND ((TimeEntry.TEPosted)=-1)) "
                Case Else
                    lstrSql = lstrSql & "WHERE (((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1) AND "
                    lstrSql = lstrSql & "((TimeEntry.TEDate) Between #" & gstrFromDate & "# And #" & gstrtodate & "#) AND "
                    lstrSql = lstrSql & strFilter
                    lstrSql = lstrSql & " AND ((TimeEntry.TEPosted)=-1)) "
            End Select
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += " AND (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
            End If
            ' Grouping by ProjectID gives at most one row per project. The lookup at 824 relies on
            ' that and reads only the first match.
            lstrSql = lstrSql & "GROUP BY TimeEntry.ProjectID "
            lstrSql = lstrSql & "ORDER BY TimeEntry.ProjectID; "

            lobjCommand.CommandText = lstrSql
            lobjDataAdapter.SelectCommand = lobjCommand
            lobjDataAdapter.Fill(lobjDataSet, "PTE")

            'Part B -- Billable Expenses
            '10/11/07 - Add sums for expense amount and expense tax amount
            lstrSql = "SELECT ExpenseLog.ProjectID, SUM(ExpenseLog.ELChgAmt) AS Exp, "

            lstrSql = lstrSql & "MAX(Project.ClientID) AS ClientID, "
            ' ExpAmt removes the line taxes from the charged amount. A charge of 110 with taxes
            ' 10, 0 and 0 gives 110 / 1.10 = 100. Exp keeps the full 110, so the loop derives an
            ' expense tax of 10.
            lstrSql = lstrSql & "Sum(ExpenseLog.ElchgAmt / (1 + ((ExpenseLog.ElTax1+ExpenseLog.ElTax2+ExpenseLog.ElTax3)/100))) as ExpAmt "

            If ((Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR")) Then
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN (Project INNER JOIN ExpenseLog ON Project.ProjectID = ExpenseLog.ProjectID ) "
                lstrSql = lstrSql & " ON  EmployeeControl.ControlID =Project.ProjectID "
            Else
                lstrSql = lstrSql & " FROM Project INNER JOIN ExpenseLog ON Project.ProjectID = ExpenseLog.ProjectID "
            End If

            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & "WHERE (((ExpenseLog.ELBilled)='L') AND ((ExpenseLog.ELPosted)=-1) AND "
                    lstrSql = lstrSql & "((ExpenseLog.ELBillable)=-1) AND "
                    lstrSql = lstrSql & "((ExpenseLog.ELDate) Between '" & gstrFromDate & "' And '" & gstrtodate & "') AND "
                Case Else
                    lstrSql = lstrSql & "WHERE (((ExpenseLog.ELBilled)='L') AND ((ExpenseLog.ELPosted)=-1) AND "
                    lstrSql = lstrSql & "((ExpenseLog.ELBillable)=-1) AND "
                    lstrSql = lstrSql & "((ExpenseLog.ELDate) Between #" & gstrFromDate & "# And #" & gstrtodate & "#) AND "
            End Select
            ' The closing parenthesis after strFilter ends the WHERE group begun at 549 or 553.
            ' Any security condition is appended after it.
            lstrSql = lstrSql & strFilter & ") "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += " AND (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "')"
            End If
            lstrSql = lstrSql & " GROUP BY ExpenseLog.ProjectID "
            lstrSql = lstrSql & " ORDER BY ExpenseLog.ProjectID; "

            ' SelectCommand is still lobjCommand, so only the SQL text needs replacing before the
            ' next Fill.
            lobjDataAdapter.SelectCommand.CommandText = lstrSql
            lobjDataAdapter.Fill(lobjDataSet, "PEL")

            'Part AVend -- Vendors time
            '10-24-07 - Add tax columns to query. Take out tolerance of 0.01 and instead have bill entities bill tax columns.
            lstrSql = "SELECT TimeEntry.ProjectID, "
            ' The vendor time totals use the same formulas as Part A. They count only entries
            ' whose employee has IsSub = -1.
            lstrSql += "SUM((TimeEntry.WUD)*TimeEntry.TEHours*TimeEntry.TEBillRate*(1+(((TimeEntry.tetax1)+ "
            lstrSql += "(TimeEntry.tetax2)+(TimeEntry.tetax3))/100))) AS VenAmtBillable, "
            lstrSql += "SUM((TimeEntry.WUD)*TimeEntry.TEHours*TimeEntry.TEBillRate) AS VenServiceAmt "

            If ((Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR")) Then
                ' In the security branch the WHERE starts here. The EmployeeControl condition at
                ' 585 comes before the status and date conditions, and each piece ends with AND so
                ' the next piece can follow.
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN ((Project INNER JOIN TimeEntry ON Project.ProjectID = TimeEntry.ProjectID ) INNER JOIN Employee on TimeEntry.EmployeeID = Employee.EmployeeID)"
                lstrSql = lstrSql & " ON  EmployeeControl.ControlID = Project.ProjectID "
                lstrSql = lstrSql & " WHERE Employee.IsSub = -1 AND "
            Else
                lstrSql = lstrSql & "FROM (Project INNER JOIN TimeEntry on Project.ProjectID = TimeEntry.ProjectID) "
                lstrSql = lstrSql & "INNER JOIN Employee on TimeEntry.EmployeeID = Employee.EmployeeID "
                lstrSql = lstrSql & "WHERE Employee.IsSub = -1 AND "
            End If

            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += "  (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') AND "
            End If

            ' Both branches append the same status test. Only the date literal, at 595, differs by
            ' provider.
            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & "(((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1) AND "
                Case Else
                    lstrSql = lstrSql & "(((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1) AND "
            End Select

            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & "((TimeEntry.TEDate) Between '" & gstrFromDate & "' And '" & gstrtodate & "') AND "
                Case Else
                    lstrSql = lstrSql & "((TimeEntry.TEDate) Between #" & gstrFromDate & "# And #" & gstrtodate & "#) AND "
            End Select
            lstrSql = lstrSql & strFilter
            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & " AND ((TimeEntry.TEPosted)=-1)) "
                Case Else
                    lstrSql = lstrSql & " AND ((TimeEntry.TEPosted)=-1)) "
            End Select
            lstrSql = lstrSql & " GROUP BY TimeEntry.ProjectID "
            lstrSql = lstrSql & " ORDER BY TimeEntry.ProjectID; "

            lobjCommand.CommandText = lstrSql
            lobjDataAdapter.SelectCommand = lobjCommand
            ' The DataSet is created new on each call, so this table does not exist yet and the
            ' Clear is skipped. If the table did exist, Fill would add the new rows to the old
            ' ones.
            If (Not lobjDataSet.Tables("VTE") Is Nothing) Then
                lobjDataSet.Tables("VTE").Clear()
            End If
            lobjDataAdapter.Fill(lobjDataSet, "VTE")

            'Part B Vendors Billable Expenses
            lstrSql = "SELECT ExpenseLog.ProjectID, SUM(ExpenseLog.ELChgAmt) AS VenExp, "

            ' VenExpAmt removes line taxes the same way as ExpAmt at 538, but only for expenses
            ' logged by IsSub = -1 employees.
            lstrSql = lstrSql & "Sum(ExpenseLog.ElchgAmt/(1 + ((ExpenseLog.ElTax1+ExpenseLog.ElTax2+ExpenseLog.ElTax3)/100))) as VenExpAmt "
            If ((Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR")) Then
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN ((Project INNER JOIN ExpenseLog ON Project.ProjectID = ExpenseLog.ProjectID ) INNER JOIN Employee on ExpenseLog.EmployeeID = Employee.EmployeeID )"
                lstrSql = lstrSql & " ON  EmployeeControl.ControlID = Project.ProjectID "
                lstrSql = lstrSql & " WHERE Employee.IsSub = -1 AND "
            Else
                lstrSql = lstrSql & "FROM (Project INNER JOIN ExpenseLog on Project.ProjectID = ExpenseLog.ProjectID) "
                lstrSql = lstrSql & "INNER JOIN Employee on ExpenseLog.EmployeeID = Employee.EmployeeID "
                lstrSql = lstrSql & "WHERE Employee.IsSub = -1 AND "
            End If
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += " (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') AND "
            End If
            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & "(((ExpenseLog.ELBilled)='L') AND ((ExpenseLog.ELPosted)=-1) AND "
                Case Else
                    lstrSql = lstrSql & "(((ExpenseLog.ELBilled)='L') AND ((ExpenseLog.ELPosted)=-1) AND "
            End Select
            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & "((ExpenseLog.ELBillable)=-1) AND "
                Case Else
                    lstrSql = lstrSql & "((ExpenseLog.ELBillable)=-1) AND "
            End Select
            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    lstrSql = lstrSql & "((ExpenseLog.ELDate) Between '" & gstrFromDate & "' And '" & gstrtodate & "') AND "
                Case Else
                    lstrSql = lstrSql & "((ExpenseLog.ELDate) Between #" & gstrFromDate & "# And #" & gstrtodate & "#) AND "
            End Select
            ' This parenthesis closes the group opened at 636 or 638.
            lstrSql = lstrSql & strFilter & ") "
            lstrSql = lstrSql & " GROUP BY ExpenseLog.ProjectID "
            lstrSql = lstrSql & " ORDER BY ExpenseLog.ProjectID; "

            lobjDataAdapter.SelectCommand.CommandText = lstrSql
            If (Not lobjDataSet.Tables("VEL") Is Nothing) Then
                lobjDataSet.Tables("VEL").Clear()
            End If
            lobjDataAdapter.Fill(lobjDataSet, "VEL")

            'Part C
            lstrSql = "SELECT SUM(TransactionTable.TransactionPayAmtApplied) AS AmtPaid, "
            ' AmtOwed is billed minus payments applied over all of the project's transactions. It
            ' is null when the project has no transactions.
            lstrSql = lstrSql & "SUM(TransactionTable.TransactionInvBillAmt) AS AmtBilled, (Sum(TransactionTable.TransactionInvBillAmt))-(Sum(TransactionTable.TransactionPayAmtApplied)) AS AmtOwed, "
            lstrSql = lstrSql & "SUM(TransactionTable.ServiceAmt) AS ServiceAmtBilledtoDate, SUM(TransactionTable.ExpAmt) AS ExpAmtBilledtoDate, "
            lstrSql = lstrSql & "SUM(TransactionTable.ServiceTaxAmt) AS ServiceTaxAmtBilledtoDate, "
            lstrSql = lstrSql & "SUM(TransactionTable.MainServiceTaxAmt) AS MSTBilledToDate, "
            lstrSql = lstrSql & "SUM(TransactionTable.MainExpenseTaxAmt) AS METBilledToDate, "
            lstrSql = lstrSql & "SUM(TransactionTable.ExpTaxAmt) AS ExpTaxAmtBilledToDate, "
            lstrSql = lstrSql & "SUM(TransactionTable.ExtraAmount) AS ExtraAmountBilledToDate, "
            lstrSql = lstrSql & "Max(Project.ClientID) AS ClientID, Max(Project.CliConID) as CliConID, Max(Project.EmployeeID) AS ProjMgr, "
            ' Only Project.ProjectID is grouped, so the other Project columns need Max or Min.
            ' Each group holds one project, so these aggregates return that project's own values.
            lstrSql = lstrSql & "Min(Project.Joint_Invoice) AS Joint_Invoice, Max(Project.PercentComplete) AS PercentComplete, "
            lstrSql = lstrSql & "Max(Project.ProjectBillSchedRecurrAmt) AS RecurrAmt, Max(Project.ProjectBillSchedFreq) "
            lstrSql = lstrSql & "AS BSFreq, Project.ProjectID AS ProjID, Max(Project.ProjectName) AS Description, Max(Project.ProjectPONum) as ProjectPONum, "
            lstrSql = lstrSql & "Max(Project.ProjectConType) AS ConType, Max(Project.ProjectConAmt) AS ConAmt, Max(Project.DueDate) AS DueDate, "
            ' On the SQL provider, TermID and CurrencyID are converted to text before Max, so Max
            ' compares their text. Other providers take Max of the raw columns.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                lstrSql = lstrSql & "Max(CONVERT(VARCHAR(40),Project.TermID)) as TermID, Max(CONVERT(VARCHAR(40),Project.CurrencyID)) as CurrencyID, "
            Else
                lstrSql = lstrSql & "Max(Project.TermID) as TermID, Max(Project.CurrencyID) as CurrencyID, "
            End If
            lstrSql = lstrSql & "Max(Project.MainServiceTax) as MainServiceTax, Max(Project.MainExpenseTax) as MainExpenseTax, Max(Project.SelectionFlag) AS SelectionFlag "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN (Project LEFT JOIN TransactionTable ON Project.ProjectID = TransactionTable.ProjectID)"
                lstrSql = lstrSql & " ON EmployeeControl.ControlID = Project.ProjectID  "
            Else
                lstrSql = lstrSql & " FROM Project LEFT JOIN TransactionTable ON Project.ProjectID = TransactionTable.ProjectID "
            End If
            lstrSql = lstrSql & " WHERE (" & strFilter & ") "

            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += " AND (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
            End If
            lstrSql = lstrSql & " GROUP BY Project.ProjectID "
            lstrSql = lstrSql & " ORDER BY Project.ProjectID; "

            lobjDataAdapter.SelectCommand.CommandText = lstrSql
            lobjDataAdapter.Fill(lobjDataSet, "PTran")

            ' Pay sums the project's retainer payments (PayRetainer -1). It finds them through the
            ' transactions that reference each payment, keyed by the transaction's ProjectID.
            ' PayID is converted to text on SQL, as at 677.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                lstrSql = "SELECT Max(CONVERT(VARCHAR(40),Payment.PayID)) AS MaxOfPayID, Max(Payment.ClientID) "
            Else
                lstrSql = "SELECT Max(Payment.PayID) AS MaxOfPayID, Max(Payment.ClientID) "
            End If
            lstrSql = lstrSql & "AS MaxOfClientID, Sum(Payment.PayAmt) AS RetPayAmt, TransactionTable.ProjectID "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN (Payment INNER JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID)"
                lstrSql = lstrSql & " ON EmployeeControl.ControlID = TransactionTable.ProjectID  "
            Else
                ' In the unsecured branch, the LEFT JOIN keeps payments that have no transaction.
                ' They group under a null ProjectID, and no project lookup at 953 matches that.
                lstrSql = lstrSql & " FROM Payment LEFT JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID "
            End If
            lstrSql = lstrSql & "WHERE (Payment.PayRetainer = -1) "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += " AND (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
            End If
            lstrSql = lstrSql & " GROUP BY TransactionTable.ProjectID "
            lstrSql = lstrSql & " ORDER BY TransactionTable.ProjectID;"

            lobjDataAdapter.SelectCommand.CommandText = lstrSql
            lobjDataAdapter.Fill(lobjDataSet, "Pay")

            'Part C Retainer
            lstrSql = "SELECT TransactionTable.ProjectID, Sum(TransactionTable.InvRetainerAmtApplied) AS RetAmtApplied "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN TransactionTable ON EmployeeControl.ControlID = TransactionTable.ProjectID  "
            Else
                lstrSql = lstrSql & " FROM TransactionTable "
            End If
            lstrSql = lstrSql & " Where (TransactionTable.InvRetainerAmtApplied <> 0) "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += " AND (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
            End If
            lstrSql = lstrSql & " GROUP BY TransactionTable.ProjectID "
            lstrSql = lstrSql & " ORDER BY TransactionTable.ProjectID; "

            lobjDataAdapter.SelectCommand.CommandText = lstrSql
            lobjDataAdapter.Fill(lobjDataSet, "Transac")

            'Part C retainer client wide
            lstrSql = "SELECT TransactionTable.ClientID, Sum(TransactionTable.CRA) AS ClientRetAmtApplied "
            lstrSql = lstrSql & "FROM TransactionTable WHERE (TransactionTable.InvRetainerAmtApplied <> 0) "
            lstrSql = lstrSql & "GROUP BY TransactionTable.ClientID "
            lstrSql = lstrSql & "ORDER BY TransactionTable.ClientID; "

            lobjDataAdapter.SelectCommand.CommandText = lstrSql
            If (Not lobjDataSet.Tables("Transac2") Is Nothing) Then
                lobjDataSet.Tables("Transac2").Clear()
            End If
            lobjDataAdapter.Fill(lobjDataSet, "Transac2")

            'Part C retainer client wide available payments
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                lstrSql = "SELECT Max(CONVERT(VARCHAR(40),Payment.PayID)) AS MaxOfPayID, Max(Payment.ClientID) "
            Else
                lstrSql = "SELECT Max(Payment.PayID) AS MaxOfPayID, Max(Payment.ClientID) "
            End If
            lstrSql = lstrSql & "AS MaxOfClientID, Sum(Payment.PayAmt) AS ClientRetPayAmt "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql = lstrSql & " FROM EmployeeControl INNER JOIN (Payment INNER JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID)"
                lstrSql = lstrSql & " ON EmployeeControl.ControlID = TransactionTable.ProjectID  "
            Else
                lstrSql = lstrSql & " FROM Payment LEFT JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID "
            End If
            lstrSql = lstrSql & "WHERE (((Payment.PayRetainer) = -1) AND TransactionTable.ProjectID = '{CLIENT RETAINER}') "
            If (Session("giBR_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lstrSql += " AND (EmployeeControl.ControlType=1 AND  EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
            End If
            lstrSql = lstrSql & " GROUP BY TransactionTable.ClientID "
            lstrSql = lstrSql & " ORDER BY TransactionTable.ClientID;"

            lobjDataAdapter.SelectCommand.CommandText = lstrSql
            If (Not lobjDataSet.Tables("ClientRetPaid") Is Nothing) Then
                lobjDataSet.Tables("ClientRetPaid").Clear()
            End If
            lobjDataAdapter.Fill(lobjDataSet, "ClientRetPaid")

            ' The count of PTran rows is kept in a Long.
            Dim lintRowCount As Long = lobjDataSet.Tables("PTran").Rows.Count
            Dim lintRowCtr As Integer = 0
            ' lintGoodRow starts at -1, so the first project found with data gets Row 0. It is
            ' advanced before later checks can drop a project. Row values can therefore skip
            ' numbers when a project is rejected at 1432 or 1447.
            Dim lintGoodRow As Short = -1
            Dim ldrNew As DataRow

            ' The loop counter is a Short. A PTran result with more than 32,767 rows overflows it,
            ' and the outer Catch ends the retrieval.
            For lintRow As Short = 0 To lobjDataSet.Tables("PTran").Rows.Count - 1

                Dim lblnHasData As Boolean = False
                ' NewRow gives a detached row with the f_dtBR columns. It joins the table only at
                ' 1451, so a row skipped by Continue For is simply dropped.
                ldrNew = f_dtBR.NewRow

                ' Every amount column starts at zero. The later CDec and CDbl arithmetic can then
                ' run without meeting DBNull when a project has no time, expenses or vendor
                ' activity.
                ldrNew.Item("AmtBilled") = 0
                ldrNew.Item("Hrs") = 0
                ldrNew.Item("Exp") = 0
                ldrNew.Item("ServiceAmt") = 0
                ldrNew.Item("ServiceTaxAmt") = 0
                ldrNew.Item("ExpAmt") = 0
                ldrNew.Item("ExpTaxAmt") = 0
                ldrNew.Item("RetPaid") = 0
                ldrNew.Item("RetApply") = 0
                ldrNew.Item("AmtBillable") = 0
                ldrNew.Item("Bill") = 0
                ldrNew.Item("BillSched") = False
                ldrNew.Item("ServiceAmtBilledtoDate") = 0
                'Added for vendor billing.
                ldrNew.Item("VenServiceAmt") = 0
                ldrNew.Item("VenServiceTaxAmt") = 0
                ldrNew.Item("VenExpAmt") = 0
                ldrNew.Item("VenExpTaxAmt") = 0
                ldrNew.Item("ActualServiceAmt") = 0
                Dim lstrProject As String
                Dim lstrClient As String
                Dim lintJointFlag As Integer
                Dim larRows() As DataRow

                With lobjDataSet.Tables("PTran")

                    'Set values from above query
                    lstrProject = .Rows(lintRow).Item("ProjID") & ""
                    lstrClient = .Rows(lintRow).Item("ClientID") & ""

                    ' A SelectionFlag of -1 exempts the row from the minimum bill amount check at
                    ' 1447. Null becomes 0. The flag must convert to Integer, or the outer Catch
                    ' ends the retrieval.
                    If IsDBNull(.Rows(lintRow).Item("SelectionFlag")) = False Then
                        lintJointFlag = .Rows(lintRow).Item("SelectionFlag") & ""
                    Else
                        lintJointFlag = 0
                    End If

                    'Part A Time
                    If lobjDataSet.Tables("PTE").Rows.Count > 0 Then
                        ' Single quotes are doubled because DataTable.Select parses the filter as
                        ' an expression with quoted string literals. Finding time data marks the
                        ' project as having data and advances lintGoodRow.
                        larRows = lobjDataSet.Tables("PTE").Select("ProjectID = '" & lstrProject.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            lblnHasData = True
                            lintGoodRow = lintGoodRow + 1

                            If IsDBNull(larRows(0).Item("AmtBillable")) = False Then
                                ldrNew.Item("AmtBillable") = larRows(0).Item("AmtBillable")
                            Else
                                ldrNew.Item("AmtBillable") = 0
                            End If

                            If IsDBNull(larRows(0).Item("Hrs")) = False Then
                                ldrNew.Item("Hrs") = larRows(0).Item("Hrs")
                            End If

                            If IsDBNull(larRows(0).Item("ServiceAmt")) = False Then
                                ldrNew.Item("ServiceAmt") = larRows(0).Item("ServiceAmt")
                                ldrNew.Item("ActualServiceAmt") = larRows(0).Item("ServiceAmt")
                            Else
                                ldrNew.Item("ServiceAmt") = 0
                                ldrNew.Item("ActualServiceAmt") = 0
                            End If

                            ' WUD starts at "1". Recurring, bill schedule and percent-complete
                            ' handling may replace it with a ratio of billed service to actual
                            ' service.
                            ldrNew.Item("WUD") = "1"

                            ' The line tax on services is the taxed amount minus the untaxed
                            ' amount. In the 496 example this is 525 − 500 = 25.
                            ldrNew.Item("ServiceTaxAmt") = CStr(CDec(ldrNew.Item("AmtBillable")) - CDec(ldrNew.Item("ServiceAmt")))

                            ' Entries with WUD 1 and 0.5 average 0.75, giving "-1". An exact
                            ' average of 1, or no value, gives "0".
                            If IsDBNull(larRows(0).Item("AvgofWUD")) = False Then
                                If larRows(0).Item("AvgofWUD") <> 1 Then
                                    ldrNew.Item("AvgofWUD") = "-1"
                                Else
                                    ldrNew.Item("AvgofWUD") = "0"
                                End If
                            Else
                                ldrNew.Item("AvgofWUD") = "0"
                            End If

                            If IsDBNull(larRows(0).Item("ExtraAmount")) = False Then
                                ldrNew.Item("ExtraAmount") = larRows(0).Item("ExtraAmount")
                            Else
                                ldrNew.Item("ExtraAmount") = 0
                            End If
                        End If
                    End If

                    'Part B Billable Expenses
                    If lobjDataSet.Tables("PEL").Rows.Count <> 0 Then
                        larRows = lobjDataSet.Tables("PEL").Select("ProjectID = '" & lstrProject.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            ' The row counter advances here only if the time lookup did not
                            ' already advance it. A project with both time and expenses is counted
                            ' once.
                            If lblnHasData = False Then lintGoodRow = lintGoodRow + 1
                            lblnHasData = True
                            If IsDBNull(larRows(0).Item("Exp")) = False Then
                                ldrNew.Item("Exp") = larRows(0).Item("Exp")
                            End If
                            If IsDBNull(larRows(0).Item("ExpAmt")) = False Then
                                ldrNew.Item("ExpAmt") = larRows(0).Item("ExpAmt")
                            End If
                            ' Expense tax is the charged total minus the pre-tax amount. In the
                            ' 538 example this is 110 − 100 = 10.
                            ldrNew.Item("ExpTaxAmt") = CStr(CDec(ldrNew.Item("Exp")) - CDec(ldrNew.Item("ExpAmt")))
                        End If
                    End If

                    'Part A Vendors Time
                    If lobjDataSet.Tables("VTE").Rows.Count > 0 Then
                        ' Vendor time and expenses never set lblnHasData. They only fill detail
                        ' columns on a project that qualifies through its own time, expenses or
                        ' bill schedule.
                        larRows = lobjDataSet.Tables("VTE").Select("ProjectID = '" & lstrProject.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            If IsDBNull(larRows(0).Item("VenAmtBillable")) = False Then
                                If IsDBNull(larRows(0).Item("VenServiceAmt")) = False Then
                                    ldrNew.Item("VenServiceAmt") = larRows(0).Item("VenServiceAmt")
                                    ' Vendor service tax is the taxed vendor amount minus the
                                    ' untaxed one. It is zero when either sum is null.
                                    ldrNew.Item("VenServiceTaxAmt") = larRows(0).Item("VenAmtBillable") - larRows(0).Item("VenServiceAmt")
                                Else
                                    ldrNew.Item("VenServiceAmt") = 0
                                    ldrNew.Item("VenServiceTaxAmt") = 0
                                End If
                            Else
                                ldrNew.Item("VenServiceAmt") = 0
                                ldrNew.Item("VenServiceTaxAmt") = 0
                            End If
                        End If
                    End If

                    'Part B Vendors Billable Expenses
                    If lobjDataSet.Tables("VEL").Rows.Count <> 0 Then
                        larRows = lobjDataSet.Tables("VEL").Select("ProjectID = '" & lstrProject.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            If IsDBNull(larRows(0).Item("VenExp")) = False Then
                                If IsDBNull(larRows(0).Item("VenExpAmt")) = False Then
                                    ldrNew.Item("VenExpAmt") = larRows(0).Item("VenExpAmt")
                                    ' Vendor expense tax is the charged vendor total minus its
                                    ' pre-tax amount. It is zero when either sum is null.
                                    ldrNew.Item("VenExpTaxAmt") = larRows(0).Item("VenExp") - larRows(0).Item("VenExpAmt")
                                Else
                                    ldrNew.Item("VenExpAmt") = 0
                                    ldrNew.Item("VenExpTaxAmt") = 0
                                End If
                            Else
                                ldrNew.Item("VenExpAmt") = 0
                                ldrNew.Item("VenExpTaxAmt") = 0
                            End If
                        End If
                    End If

                    'Part D Bill Schedule
                    If lblnHasData = False Then
                        lstrSql = "SELECT Count(*) FROM BillingScheduleDetail "
                        lstrSql = lstrSql & "WHERE ((BSDStatus Is Null) OR (BSDStatus ='N') OR (BSDStatus ='L')) AND "
                        lstrSql = lstrSql & "(ProjectID='" & lstrProject.Replace("'", "''") & "') AND "
                        Select Case CStr(Session("gs_DataProvider")).ToUpper
                            Case "SQL"
                                lstrSql = lstrSql & "(BSDDate <= ' " & mdlGProc.MakeUSDATE(Today, False) & " ')"
                            Case Else
                                lstrSql = lstrSql & "(BSDDate <= #" & mdlGProc.MakeUSDATE(Today, False) & "#)"
                        End Select
                        ' Count(*) always returns exactly one row, so Rows(0) exists even when
                        ' nothing matches.
                        Dim ldtCount As DataTable = mdlGProc.gf_GetDataTable2(CType(Session("cnGlobal"), OleDbConnection), lstrSql)
                        Dim lstrCount As String = ldtCount.Rows(0).Item(0)
                        ' Any count other than zero, or an empty value, counts as a due schedule
                        ' entry and keeps the project.
                        If lstrCount <> "" And lstrCount <> "0" Then
                            lintGoodRow = lintGoodRow + 1
                            lblnHasData = True
                        End If
                    End If

                    ' Projects with no time, no expenses and no due schedule entry are left out of
                    ' the grid entirely.
                    If lblnHasData = False Then
                        Continue For
                    End If

                    ' HasRules "0" marks a row as not ruled. Recurring contracts (1126) and bill
                    ' schedules (1182) set it to "-1". A "-1" row skips the percent-complete
                    ' calculation and the minimum amount check.
                    ldrNew.Item("HasRules") = "0"
                    ldrNew.Item("WUD") = "1"

                    ldrNew.Item("ClientRetAvail") = 0
                    ldrNew.Item("ClientRetApplied") = 0
                    'Get retainer paid
                    If lobjDataSet.Tables("Pay").Rows.Count <> 0 Then
                        ' RetPaid stays at the 0 default when the project has no retainer
                        ' payments.
                        larRows = lobjDataSet.Tables("Pay").Select("ProjectID = '" & lstrProject.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            If IsDBNull(larRows(0).Item("RetPayAmt")) = False Then
                                ldrNew.Item("RetPaid") = larRows(0).Item("RetPayAmt")
                            End If
                        End If
                    End If

                    If lobjDataSet.Tables("Transac").Rows.Count <> 0 Then
                        larRows = lobjDataSet.Tables("Transac").Select("ProjectID = '" & lstrProject.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            If IsDBNull(larRows(0).Item("RetAmtApplied")) = False Then
                                ldrNew.Item("RetApply") = larRows(0).Item("RetAmtApplied")
                            End If
                        End If
                    End If

                    ' This lookup is by client, so every project of the same client shows the same
                    ' client-wide applied retainer. If Transac2 has no rows, the value stays at
                    ' the 0 set at 950.
                    If lobjDataSet.Tables("Transac2").Rows.Count <> 0 Then
                        larRows = lobjDataSet.Tables("Transac2").Select("ClientID = '" & lstrClient.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            If IsDBNull(larRows(0).Item("ClientRetAmtApplied")) = False Then
                                ldrNew.Item("ClientRetApplied") = larRows(0).Item("ClientRetAmtApplied")
                            Else
                                ldrNew.Item("ClientRetApplied") = 0
                            End If
                        Else
                            ldrNew.Item("ClientRetApplied") = 0
                        End If
                    End If

                    If lobjDataSet.Tables("ClientRetPaid").Rows.Count <> 0 Then
                        larRows = lobjDataSet.Tables("ClientRetPaid").Select("MaxOfClientID = '" & lstrClient.Replace("'", "''") & "'")
                        If larRows.Length > 0 Then
                            If IsDBNull(larRows(0).Item("ClientRetPayAmt")) = False Then
                                ' Available client retainer is paid minus applied. For example,
                                ' paid 1000 and applied 300 give 700. No floor at zero is applied
                                ' here.
                                ldrNew.Item("ClientRetAvail") = CStr(larRows(0).Item("ClientRetPayAmt") - CDec(ldrNew.Item("ClientRetApplied")))
                            Else
                                ldrNew.Item("ClientRetAvail") = 0
                            End If
                        Else
                            ldrNew.Item("ClientRetAvail") = 0
                        End If
                    End If

                    'Get values from project TABLe record set
                    ldrNew.Item("ProjectID") = .Rows(lintRow).Item("ProjID") & ""
                    ldrNew.Item("Description") = .Rows(lintRow).Item("Description") & ""
                    ldrNew.Item("ContractType") = .Rows(lintRow).Item("ConType") & ""

                    If IsDBNull(.Rows(lintRow).Item("TermID")) = False Then
                        ldrNew.Item("TermID") = .Rows(lintRow).Item("TermID").ToString()
                    End If

                    If IsDBNull(.Rows(lintRow).Item("CurrencyID")) = False Then
                        ldrNew.Item("CurrencyID") = .Rows(lintRow).Item("CurrencyID").ToString()
                    End If
                    ldrNew.Item("PO#") = .Rows(lintRow).Item("ProjectPONum") & ""
                    If IsDBNull(.Rows(lintRow).Item("DueDate")) = False Then
                        ' The "Short Date" named format follows the current culture.
                        ldrNew.Item("DueDate") = Format(.Rows(lintRow).Item("DueDate"), "Short Date")
                    End If

                    ldrNew.Item("ProjJointFlag") = .Rows(lintRow).Item("Joint_Invoice")
                    ldrNew.Item("PercentComplete") = .Rows(lintRow).Item("PercentComplete") & ""
                    ' An empty PercentComplete becomes 0, so the conversion to Integer at 1315
                    ' does not fail.
                    If ldrNew.Item("PercentComplete") = "" Then
                        ldrNew.Item("PercentComplete") = 0
                    End If

                    ' The Trim applies to the empty literal, so this tests whether the value
                    ' joined with "" is non-empty. A DBNull tax rate becomes 0.
                    If (.Rows(lintRow).Item("MainServiceTax") & "".Trim() <> "") Then
                        ldrNew.Item("MainServiceTax") = .Rows(lintRow).Item("MainServiceTax")
                    Else
                        ldrNew.Item("MainServiceTax") = 0
                    End If
                    If (.Rows(lintRow).Item("MainExpenseTax") & "".Trim() <> "") Then
                        ldrNew.Item("MainExpenseTax") = .Rows(lintRow).Item("MainExpenseTax")
                    Else
                        ldrNew.Item("MainExpenseTax") = 0
                    End If

                    If IsDBNull(.Rows(lintRow).Item("ConAmt")) = False Then
                        ldrNew.Item("ContractAmount") = .Rows(lintRow).Item("ConAmt")

                    Else
                        ldrNew.Item("ContractAmount") = 0
                    End If
                    If IsDBNull(.Rows(lintRow).Item("AmtBilled")) = False Then
                        ldrNew.Item("AmtBilled") = CDec(.Rows(lintRow).Item("AmtBilled"))
                    Else
                        ldrNew.Item("AmtBilled") = 0
                    End If
                    If IsDBNull(.Rows(lintRow).Item("AmtPaid")) = False Then
                        ldrNew.Item("AmtPaid") = CDec(.Rows(lintRow).Item("AmtPaid"))
                    Else
                        ldrNew.Item("AmtPaid") = 0
                    End If
                    If IsDBNull(.Rows(lintRow).Item("AmtOwed")) = False Then
                        ' Owed amounts within a cent of zero are shown as 0, so rounding leftovers
                        ' such as 0.004 do not appear as debts.
                        If Abs(CDbl(.Rows(lintRow).Item("AmtOwed"))) < 0.01 Then
                            ldrNew.Item("AmtOwed") = 0
                        Else
                            ldrNew.Item("AmtOwed") = CDec(.Rows(lintRow).Item("AmtOwed"))
                        End If
                    Else
                        ' With no transaction rows, AmtOwed is null in the query. It is rebuilt
                        ' here from AmtBilled and AmtPaid, which are already zero in that case.
                        ldrNew.Item("AmtOwed") = CDec(ldrNew.Item("AmtBilled")) - CDec(ldrNew.Item("AmtPaid"))
                        If Abs(CDbl(ldrNew.Item("AmtOwed"))) < 0.01 Then
                            ldrNew.Item("AmtOwed") = 0
                        End If
                    End If
                    'Service amount billed to date
                    If IsDBNull(.Rows(lintRow).Item("ServiceAmtBilledtoDate")) = False Then
                        ldrNew.Item("ServiceAmtBilledtoDate") = CStr(CDec(.Rows(lintRow).Item("ServiceAmtBilledtoDate")))
                    Else
                        ldrNew.Item("ServiceAmtBilledtoDate") = 0
                    End If
                    'Expense amount billed to date
                    If IsDBNull(.Rows(lintRow).Item("ExpAmtBilledtoDate")) = False Then
                        ldrNew.Item("ExpAmtBilledtoDate") = CStr(CDec(.Rows(lintRow).Item("ExpAmtBilledtoDate")))
                    Else
                        ldrNew.Item("ExpAmtBilledtoDate") = 0
                    End If
                    'Extra Amount billed to date
                    If IsDBNull(.Rows(lintRow).Item("ExtraAmountBilledtoDate")) = False Then
                        ldrNew.Item("ExtraAmountBilledtoDate") = CStr(CDec(.Rows(lintRow).Item("ExtraAmountBilledtoDate")))
                    Else
                        ldrNew.Item("ExtraAmountBilledtoDate") = 0
                    End If

                    ' The four tax-to-date columns start at 0. Each is overwritten only when its
                    ' sum is not null.
                    ldrNew.Item("ServiceTaxAmtBilledtoDate") = 0
                    ldrNew.Item("ExpTaxAmtBilledToDate") = 0
                    ldrNew.Item("MSTBilledToDate") = 0
                    ldrNew.Item("METBilledToDate") = 0

                    If IsDBNull(.Rows(lintRow).Item("ServiceTaxAmtBilledtoDate")) = False Then
                        ldrNew.Item("ServiceTaxAmtBilledtoDate") = CStr(CDec(.Rows(lintRow).Item("ServiceTaxAmtBilledtoDate")))
                    End If
                    If IsDBNull(.Rows(lintRow).Item("ExpTaxAmtBilledToDate")) = False Then
                        ldrNew.Item("ExpTaxAmtBilledToDate") = CStr(CDec(.Rows(lintRow).Item("ExpTaxAmtBilledToDate")))
                    End If

                    If IsDBNull(.Rows(lintRow).Item("MSTBilledToDate")) = False Then
                        ldrNew.Item("MSTBilledToDate") = CStr(CDec(.Rows(lintRow).Item("MSTBilledToDate")))
                    End If
                    If IsDBNull(.Rows(lintRow).Item("METBilledToDate")) = False Then
                        ldrNew.Item("METBilledToDate") = CStr(CDec(.Rows(lintRow).Item("METBilledToDate")))
                    End If

                    ldrNew.Item("Retainer") = 0
                    ldrNew.Item("Discount") = 0
                    ' BillSched is set to 0 here and again at 1171. Only a matching bill schedule
                    ' at 1183 sets it to True.
                    ldrNew.Item("BillSched") = 0

                    ldrNew.Item("ClientID") = .Rows(lintRow).Item("ClientID") & ""
                    ldrNew.Item("CliConID") = .Rows(lintRow).Item("CliConID") & ""
                    ldrNew.Item("ProjMgr") = .Rows(lintRow).Item("ProjMgr") & ""
                    ' Row holds the running count of projects found with data, starting at 0.
                    ldrNew.Item("Row") = lintGoodRow

                    ' Project retainer available is paid minus applied, floored at zero. For
                    ' example, paid 500 and applied 650 give 0.
                    If (CDbl(ldrNew.Item("RetPaid")) - CDbl(ldrNew.Item("RetApply"))) < 0 Then
                        ldrNew.Item("RetAvail") = 0
                    Else
                        ldrNew.Item("RetAvail") = CDbl(ldrNew.Item("RetPaid")) - CDbl(ldrNew.Item("RetApply"))
                    End If

                    ' Retainer payments are taken out of AmtPaid, and AmtOwed is recomputed from
                    ' what remains. For example, billed 1000 and paid 800, of which 300 was
                    ' retainer, give AmtPaid 500 and AmtOwed 500.
                    If ldrNew.Item("RetPaid") <> 0 Then
                        ldrNew.Item("AmtPaid") = CDbl(ldrNew.Item("AmtPaid")) - CDbl(ldrNew.Item("RetPaid"))
                        'This is probably not needed
                        ldrNew.Item("AmtOwed") = CDbl(ldrNew.Item("AmtBilled")) - CDbl(ldrNew.Item("AmtPaid"))
                    End If
                    ' The amount next due starts as taxed time plus the full expense charge. Exp
                    ' already includes the expense line tax.
                    ldrNew.Item("AmtNextDue") = CDbl(ldrNew.Item("AmtBillable")) + CDbl(ldrNew.Item("Exp"))

                    Dim lstrContractType As String
                    Dim ldblRecurrAmt As Double
                    If ldrNew.Item("ContractType") <> "" Then
                        lstrContractType = CStr(ldrNew.Item("ContractType")).ToUpper
                        Select Case lstrContractType
                            ' HasRules becomes "-1" whenever a recurring amount is set, even if it
                            ' is zero. A zero amount leaves every other figure unchanged.
                            Case "RECURRING", "RECURRING WITH CAP", "RECURRING + EXPENSE"
                                If IsDBNull(.Rows(lintRow).Item("RecurrAmt")) = False Then
                                    ldblRecurrAmt = .Rows(lintRow).Item("RecurrAmt")
                                    ldrNew.Item("HasRules") = "-1"
                                Else
                                    ldblRecurrAmt = 0
                                End If
                                If ldblRecurrAmt <> 0 Then
                                    ' For "RECURRING + EXPENSE" the recurring amount covers
                                    ' services only, and expenses are added on top. For the other
                                    ' recurring types the recurring amount is the whole bill.
                                    ' ServiceAmt is then whatever remains after expenses and
                                    ' service line tax: recurring 1000, Exp 110 and tax 25 give
                                    ' ServiceAmt 865 and AmtNextDue 1000.
                                    ldrNew.Item("ServiceAmt") = ldblRecurrAmt
                                    Select Case UCase(ldrNew.Item("ContractType"))
                                        Case "RECURRING + EXPENSE"
                                            ldrNew.Item("AmtNextDue") = ldblRecurrAmt + CDbl(ldrNew.Item("Exp"))
                                        Case Else
                                            ldrNew.Item("AmtNextDue") = ldblRecurrAmt
                                            ldrNew.Item("ServiceAmt") = ldblRecurrAmt - CDbl(ldrNew.Item("Exp")) - CDbl(ldrNew.Item("ServiceTaxAmt"))
                                    End Select
                                    Try
                                        If Decimal.Parse(ldrNew.Item("ActualServiceAmt"), Globalization.NumberStyles.Currency) > 0 Then
                                            ' WUD becomes billed service over actual service,
                                            ' rounded to No_Decimals places. In the 1131 example,
                                            ' with actual service 500, this is 865 / 500 = 1.73.
                                            ' Any parse failure or zero actual service falls back
                                            ' to "1".
                                            ldrNew.Item("WUD") = FormatNumber(Decimal.Parse(ldrNew.Item("ServiceAmt"), Globalization.NumberStyles.Currency) / Decimal.Parse(ldrNew.Item("ActualServiceAmt"), Globalization.NumberStyles.Currency), Session("No_Decimals"))
                                        Else
                                            ldrNew.Item("WUD") = "1"
                                        End If
                                    Catch ex As Exception
                                        ldrNew.Item("WUD") = "1"
                                    End Try
                                End If
                        End Select
                    End If
                End With

                'Calculate the main service and expense tax amounts
                Dim ldecServiceTotal As Decimal = CDec(ldrNew.Item("ServiceAmt")) + CDec(ldrNew.Item("ServiceTaxAmt"))
                ' Main taxes apply to the amounts that already include line tax. With ServiceAmt
                ' 500, line tax 25 and MainServiceTax 10, the main service tax is 52.5.
                Dim ldecExpenseTotal As Decimal = CDec(ldrNew.Item("ExpAmt")) + CDec(ldrNew.Item("ExpTaxAmt"))
                Dim lstrMainServiceTaxAmt As String = CStr(CDec(CDbl(ldrNew.Item("MainServiceTax")) / 100 * ldecServiceTotal))
                Dim lstrMainExpenseTaxAmt As String = CStr(CDec(CDbl(ldrNew.Item("MainExpenseTax")) / 100 * ldecExpenseTotal))
                ' Main tax amounts under one cent in either direction become zero.
                If Abs(CDbl(lstrMainServiceTaxAmt)) < 0.01 Then
                    lstrMainServiceTaxAmt = "0"
                End If
                If Abs(CDbl(lstrMainExpenseTaxAmt)) < 0.01 Then
                    lstrMainExpenseTaxAmt = "0"
                End If
                ' FormatCurrency rounds to No_Decimals places and CDbl reads the text back in the
                ' current culture. For example, 52.456 at two places becomes 52.46.
                lstrMainServiceTaxAmt = CStr(CDbl(FormatCurrency(lstrMainServiceTaxAmt, Session("No_Decimals"))))
                lstrMainExpenseTaxAmt = CStr(CDbl(FormatCurrency(lstrMainExpenseTaxAmt, Session("No_Decimals"))))
                ldrNew.Item("AmtNextDue") = CDec(ldrNew.Item("AmtNextDue")) + CDec(lstrMainServiceTaxAmt) + CDec(lstrMainExpenseTaxAmt)
                ldrNew.Item("MainServiceTaxAmt") = CDbl(FormatCurrency(lstrMainServiceTaxAmt, Session("No_Decimals")))
                ldrNew.Item("MainExpenseTaxAmt") = CDbl(FormatCurrency(lstrMainExpenseTaxAmt, Session("No_Decimals")))

                'Check for project based bill schedule
                ldrNew.Item("BillSched") = 0

                ' The five Session arrays are read side by side by index and must hold at least
                ' fi_BillSchedCount entries each. Only the first entry whose project matches is
                ' used, because of the Exit For at 1261.
                If fi_BillSchedCount > 0 Then
                    Dim BSDExpInc() As Short = Session("BR_BSDInclExp")
                    Dim BillSchedProjects() As String = Session("BR_BillSchedProjects")
                    Dim BillSchedRetainer() As String = Session("BR_BSRetainer")
                    Dim BillSchedAmount() As String = Session("BR_BillSchedAmount")
                    Dim pstrBSDCounter() As Guid = Session("BR_BSDCounterReal")
                    Dim liCtr As Short
                    For liCtr = 0 To fi_BillSchedCount - 1
                        If BillSchedProjects(liCtr) = ldrNew.Item("ProjectID") Then
                            ldrNew.Item("HasRules") = "-1"
                            ldrNew.Item("BillSched") = True
                            ldrNew.Item("Retainer") = BillSchedRetainer(liCtr)
                            ' The scheduled amount replaces everything computed so far, including
                            ' the main taxes added at 1166. Expenses are added back unless
                            ' BSDExpInc is -1.
                            ldrNew.Item("AmtNextDue") = CDec(BillSchedAmount(liCtr))
                            ldrNew.Item("BSDCounter") = pstrBSDCounter(liCtr)
                            ' The same -1 value excludes both expenses and extra work from the
                            ' scheduled bill.
                            If BSDExpInc(liCtr) = -1 Then
                                'Don't include expense
                            Else
                                'Include expense
                                ldrNew.Item("AmtNextDue") = CDbl(ldrNew.Item("AmtNextDue")) + CDbl(ldrNew.Item("Exp"))
                            End If

                            'Include Extra Work
                            If BSDExpInc(liCtr) = -1 Then
                                'Don't include extra work
                            Else
                                'Include extra work
                                lstrSql = "SELECT SUM((TimeEntry.WUD)*TimeEntry.TEHours*TimeEntry.TEBillRate*(1+(((TimeEntry.tetax1)+ "
                                lstrSql = lstrSql & "(TimeEntry.tetax2)+(TimeEntry.tetax3))/100))) AS AmtXtraBillable "
                                lstrSql = lstrSql & "FROM TimeEntry "
                                Select Case CStr(Session("gs_DataProvider")).ToUpper
                                    Case "SQL"
                                        lstrSql = lstrSql & "WHERE (((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1)  AND ((TimeEntry.TEXtraWork)=-1) AND "
                                    Case Else
                                        lstrSql = lstrSql & "WHERE (((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1)  AND ((TimeEntry.TEXtraWork)=-1) AND "
                                End Select
                                Select Case CStr(Session("gs_DataProvider")).ToUpper
                                    Case "SQL"
                                        lstrSql = lstrSql & "((TimeEntry.TEDate) Between '" & gstrFromDate & "' And '" & gstrtodate & "') AND "
                                    Case Else
                                        lstrSql = lstrSql & "((TimeEntry.TEDate) Between #" & gstrFromDate & "# And #" & gstrtodate & "#) AND "
                                End Select
                                lstrSql = lstrSql & " TimeEntry.ProjectID = '" & Replace(CStr(ldrNew.Item("ProjectID")), "'", "''") & "' "
                                Select Case CStr(Session("gs_DataProvider")).ToUpper
                                    Case "SQL"
                                        lstrSql = lstrSql & " AND ((TimeEntry.TEPosted)=-1)) "
                                    Case Else
                                        lstrSql = lstrSql & " AND ((TimeEntry.TEPosted)=-1)) "
                                End Select
                                Dim lstrExtraWorkBilled As String
                                lstrExtraWorkBilled = "0"
                                lstrExtraWorkBilled = mdlGProc.gf_ExecuteQueryScalar(lstrSql, Session("cnGlobal"))
                                ' An empty result means no extra work, so it becomes "0". The text
                                ' is compared and added as a number, and only positive totals are
                                ' added.
                                If lstrExtraWorkBilled = "" Then lstrExtraWorkBilled = "0"
                                If lstrExtraWorkBilled > 0 Then
                                    ldrNew.Item("AmtNextDue") = CDbl(ldrNew.Item("AmtNextDue")) + CDbl(lstrExtraWorkBilled)
                                End If
                            End If

                            ' The service share of the scheduled amount is split using the
                            ' project's original line tax ratio. For example, 1050 with ratio 25 /
                            ' 500 = 0.05 gives tax 1050 × 0.05 / 1.05 = 50 and service 1000. A
                            ' zero ServiceAmt gives no tax.
                            Dim ldblAmt As Double = CDbl(ldrNew.Item("AmtNextDue")) - CDbl(ldrNew.Item("Exp"))
                            Dim ldblServiceTaxObject As Double
                            If CDbl(ldrNew.Item("ServiceAmt")) <> 0 Then
                                ldblServiceTaxObject = CDbl(ldrNew.Item("ServiceTaxAmt")) / CDbl(ldrNew.Item("ServiceAmt"))
                            Else
                                ldblServiceTaxObject = 0
                            End If

                            'Calculate new service tax amount and service amount for bill sched
                            ldrNew.Item("ServiceTaxAmt") = CStr(ldblAmt * ldblServiceTaxObject / (1 + ldblServiceTaxObject))
                            ldrNew.Item("ServiceAmt") = CStr(ldblAmt - CDbl(ldrNew.Item("ServiceTaxAmt")))

                            If IsDBNull(ldrNew.Item("ActualServiceAmt")) = True Then
                                ldrNew.Item("ActualServiceAmt") = 0
                            End If

                            ' WUD becomes the new service amount over actual service. In the 1230
                            ' example, with actual service 500, it is 2.
                            If Decimal.Parse(ldrNew.Item("ActualServiceAmt"), Globalization.NumberStyles.Currency) > 0 Then
                                ldrNew.Item("WUD") = FormatNumber(Decimal.Parse(ldrNew.Item("ServiceAmt"), Globalization.NumberStyles.Currency) / Decimal.Parse(ldrNew.Item("ActualServiceAmt"), Globalization.NumberStyles.Currency), Session("No_Decimals"))
                            Else
                                ldrNew.Item("WUD") = "1"
                            End If

                            'Calculate service tax amt now that tax object on service has changed
                            ldrNew.Item("MainServiceTaxAmt") = CStr((CDbl(ldrNew.Item("ServiceTaxAmt")) + CDbl(ldrNew.Item("ServiceAmt"))) * (CDbl(ldrNew.Item("MainServiceTax")) / 100))
                            'Format calculated amounts to currency
                            ldrNew.Item("MainServiceTaxAmt") = CDbl(FormatCurrency(ldrNew.Item("MainServiceTaxAmt"), Session("No_Decimals")))
                            ldrNew.Item("MainExpenseTaxAmt") = CDbl(FormatCurrency(ldrNew.Item("MainExpenseTaxAmt"), Session("No_Decimals")))

                            'calculate amount next due
                            ldrNew.Item("AmtNextDue") = CDbl(ldrNew.Item("AmtNextDue")) + CDbl(ldrNew.Item("MainServiceTaxAmt")) + CDbl(ldrNew.Item("MainExpenseTaxAmt"))

                            Exit For
                        End If
                    Next
                End If

                ' Amounts under one cent in either direction are set to zero, so leftover
                ' fractions do not show.
                If Abs(CDbl(ldrNew.Item("ServiceAmt"))) < 0.01 Then
                    ldrNew.Item("ServiceAmt") = 0
                End If

                If Abs(CDbl(ldrNew.Item("ExpAmt"))) < 0.01 Then
                    ldrNew.Item("ExpAmt") = 0
                End If
                If Abs(CDbl(ldrNew.Item("ServiceTaxAmt"))) < 0.01 Then
                    ldrNew.Item("ServiceTaxAmt") = 0
                End If
                If Abs(CDbl(ldrNew.Item("ExpTaxAmt"))) < 0.01 Then
                    ldrNew.Item("ExpTaxAmt") = 0
                End If
                ldrNew.Item("InvDate") = Format(Now(), "Short Date")

                'If the amount is over the maximum amount then reset amount
                Dim ldblMSTCeil As Double = 0
                Dim ldblMETCeil As Double = 0

                If txtMSTCeil.Text <> "" Then
                    ldblMSTCeil = mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtMSTCeil.Text)
                End If

                If txtMETCeil.Text <> "" Then
                    ldblMETCeil = mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtMETCeil.Text)
                End If

                'Check main service tax ceiling
                If CDec(ldblMSTCeil) > 0 Then
                    If Convert.ToDecimal(ldrNew.Item("MainServiceTaxAmt")) > CDec(ldblMSTCeil) Then
                        ' Only the excess tax is removed from the amount due. For example, main
                        ' service tax 80 with a ceiling of 50 lowers AmtNextDue by 30, and the tax
                        ' becomes 50.
                        ldrNew.Item("AmtNextDue") = (Convert.ToDecimal(ldrNew.Item("AmtNextDue")) - Convert.ToDecimal(ldrNew.Item("MainServiceTaxAmt")) + CDec(ldblMSTCeil)).ToString
                        ldrNew.Item("MainServiceTaxAmt") = ldblMSTCeil
                    End If
                End If

                'Check main expense tax ceiling 
                If CDec(ldblMETCeil) > 0 Then
                    If Convert.ToDecimal(ldrNew.Item("MainExpenseTaxAmt")) > CDec(ldblMETCeil) Then
                        ldrNew.Item("AmtNextDue") = (Convert.ToDecimal(ldrNew.Item("AmtNextDue")) - Convert.ToDecimal(ldrNew.Item("MainExpenseTaxAmt")) + CDec(ldblMETCeil)).ToString
                        ldrNew.Item("MainExpenseTaxAmt") = ldblMETCeil
                    End If
                End If

                'Calc amount from percent complete
                Dim lintUserFee As Double

                ' Percent-complete billing applies only when the box is checked and the row has no
                ' recurring or schedule rule. The target is percent × contract − service billed to
                ' date + ExpAmt. For example, 40% of 10000 = 4000, minus 2500, plus 200 gives
                ' 1700. A target of zero or less leaves the earlier amounts in place.
                If chkUsePercent.Checked And Convert.ToInt32(ldrNew.Item("HasRules")) = 0 Then
                    Try
                        'Calc amount based on percentage complete
                        Dim lintPercentComplete As Integer = ldrNew.Item("PercentComplete")
                        Dim ldblBilling As Decimal = lintPercentComplete / 100 * Convert.ToDecimal(ldrNew.Item("ContractAmount")) - Convert.ToDecimal(ldrNew.Item("ServiceAmtBilledtoDate")) + Convert.ToDecimal(ldrNew.Item("ExpAmt"))
                        'Get balance including retainer and discount
                        If ldblBilling > 0 Then

                            Dim ldblServiceWUD As Decimal = Decimal.Parse(ldrNew.Item("ServiceAmt"), Globalization.NumberStyles.Currency)
                            If Session("BR_INCLUDE_TAX_ON_INVOICE") = True Then  'include the tax based on the percentage complete
                                ' In this branch the target itself is the amount due, with taxes
                                ' included. Retainer and Discount are still the zeros set at 1096
                                ' and 1097, because only a bill schedule sets Retainer and such
                                ' rows skip this block. So lintBilling equals the target.
                                ldrNew.Item("AmtNextDue") = ldblBilling
                                Dim lintBilling As Decimal = ldblBilling + Convert.ToDecimal(ldrNew.Item("Retainer")) + Convert.ToDecimal(ldrNew.Item("Discount"))
                                'Bill back the expense on the percentage complete including tax
                                Dim ldblProjectExpense As Decimal
                                Dim ldblProjectExpenseWithTax As Decimal
                                Dim ldblProjectExpenseTax As Decimal
                                Dim ldblNewServiceTax As Decimal
                                Dim ldblNewServiceAmt As Decimal
                                Dim ldblNewExpense As Decimal
                                'Get the expense tax on percent complete amount
                                ldblProjectExpense = Convert.ToDecimal(ldrNew.Item("ExpAmt")) + Convert.ToDecimal(ldrNew.Item("ExpTaxAmt"))
                                ' The expense with its line tax gets the main expense tax added.
                                ' That tax is then capped at the expense ceiling, with the capped
                                ' total reduced to match.
                                ldblProjectExpenseWithTax = ldblProjectExpense + (ldblProjectExpense * (Convert.ToDecimal(ldrNew.Item("MainExpenseTax")) / 100))
                                ldblProjectExpenseTax = ldblProjectExpenseWithTax - ldblProjectExpense

                                If CDec(ldblMETCeil) > 0 Then
                                    'Check to see if it's over the main tax ceiling amount
                                    If ldblProjectExpenseTax > CDec(ldblMETCeil) Then
                                        ldblProjectExpenseWithTax = ldblProjectExpenseWithTax - ldblProjectExpenseTax + CDec(ldblMETCeil)
                                        ldblProjectExpenseTax = CDec(ldblMETCeil)
                                    End If
                                End If

                                'Get available amount
                                ldblNewServiceAmt = lintBilling - ldblProjectExpenseWithTax
                                ldblNewServiceTax = ldblNewServiceAmt / (1 + (Convert.ToDecimal(ldrNew.Item("MainServiceTax")) / 100))
                                ldblNewExpense = ldblNewServiceAmt - ldblNewServiceTax

                                If CDec(ldblMSTCeil) > 0 Then
                                    'Check to see if it's over the main tax ceiling amount
                                    If ldblNewExpense > CDec(ldblMSTCeil) Then
                                        ldblNewServiceTax += ldblNewExpense - CDec(ldblMSTCeil)
                                        ldblNewExpense = CDec(ldblMSTCeil)
                                    End If
                                End If

                                ldrNew.Item("MainExpenseTaxAmt") = ldblProjectExpenseTax.ToString
                                ldrNew.Item("MainServiceTaxAmt") = ldblNewExpense.ToString
                                'Set the amount due based on the percent complete and tax on expense
                                If CDbl(ldrNew.Item("ServiceAmt")) < 0.01 Then
                                    ' lintUserFee is the line tax multiplier of the original
                                    ' service, for example 525 / 500 = 1.05. It is 1 when the
                                    ' service is under one cent, which avoids dividing by zero.
                                    lintUserFee = 1
                                Else
                                    lintUserFee = (Convert.ToDecimal(ldrNew.Item("ServiceAmt")) + Convert.ToDecimal(ldrNew.Item("ServiceTaxAmt"))) / Convert.ToDecimal(ldrNew.Item("ServiceAmt"))
                                End If

                                ' What is left after expenses, expense tax and both main taxes is
                                ' split into service and service line tax by that multiplier. For
                                ' example, 1050 / 1.05 gives ServiceAmt 1000 and ServiceTaxAmt 50.
                                Dim ldblNewTotal As Decimal = lintBilling - (Convert.ToDecimal(ldrNew.Item("ExpAmt")) + Convert.ToDecimal(ldrNew.Item("ExpTaxAmt")) + Convert.ToDecimal(ldrNew.Item("MainServiceTaxAmt")) + Convert.ToDecimal(ldrNew.Item("MainExpenseTaxAmt")))

                                ldrNew.Item("ServiceAmt") = Convert.ToString(ldblNewTotal / lintUserFee)
                                ldrNew.Item("ServiceTaxAmt") = Convert.ToString(ldblNewTotal - Convert.ToDecimal(ldrNew.Item("ServiceAmt")))
                                ldrNew.Item("MainExpenseTaxAmt") = FormatNumber(ldrNew.Item("MainExpenseTaxAmt"), Session("No_Decimals"))
                                ldrNew.Item("MainServiceTaxAmt") = FormatNumber(ldrNew.Item("MainServiceTaxAmt"), Session("No_Decimals"))
                            Else                       'Don't include the tax on the percentage complete
                                ' Here the target is a pre-tax amount. Main taxes on services and
                                ' expenses are added on top, at 1408, to give the amount due.
                                Dim lintBilling As Decimal = ldblBilling + Convert.ToDecimal(ldrNew.Item("Retainer")) + Convert.ToDecimal(ldrNew.Item("Discount"))
                                'Bill back the expense on the percentage complete including tax
                                Dim ldblProjectExpense As Decimal
                                Dim ldblProjectExpenseWithTax As Decimal
                                Dim ldblProjectExpenseTax As Decimal
                                Dim ldblNewServiceTax As Decimal
                                Dim ldblNewServiceAmt As Decimal
                                Dim ldblNewExpense As Decimal
                                'Get the expense tax on percent complete amount
                                ldblProjectExpense = Convert.ToDecimal(ldrNew.Item("ExpAmt")) + Convert.ToDecimal(ldrNew.Item("ExpTaxAmt"))
                                ldblProjectExpenseWithTax = ldblProjectExpense + (ldblProjectExpense * (Convert.ToDecimal(ldrNew.Item("MainExpenseTax")) / 100))
                                ldblProjectExpenseTax = ldblProjectExpenseWithTax - ldblProjectExpense

                                'Get available amount
                                ldblNewServiceAmt = lintBilling - ldblProjectExpense
                                ' The service base is grossed up by the main service tax rate, and
                                ' the difference is that tax. For example, a base of 1000 at 10%
                                ' gives 1100 and a tax of 100. The ceilings cap each tax without
                                ' changing its base.
                                ldblNewServiceTax = ldblNewServiceAmt + (ldblNewServiceAmt * (Convert.ToDecimal(ldrNew.Item("MainServiceTax")) / 100))
                                ldblNewExpense = ldblNewServiceTax - ldblNewServiceAmt

                                If CDec(ldblMSTCeil) > 0 Then
                                    'Check to see if it's over the main tax ceiling amount
                                    If ldblNewExpense > CDec(ldblMSTCeil) Then
                                        ldblNewExpense = CDec(ldblMSTCeil)
                                    End If

                                End If

                                If CDec(ldblMETCeil) > 0 Then
                                    'Check to see if it's over the main tax ceiling amount
                                    If ldblProjectExpenseTax > CDec(ldblMETCeil) Then
                                        ldblProjectExpenseTax = CDec(ldblMETCeil)
                                    End If

                                End If
                                ldrNew.Item("MainExpenseTaxAmt") = FormatNumber(ldblProjectExpenseTax, Session("No_Decimals")).ToString
                                ldrNew.Item("MainServiceTaxAmt") = FormatNumber(ldblNewExpense, Session("No_Decimals")).ToString
                                ldrNew.Item("AmtNextDue") = FormatNumber(ldblBilling + ldblProjectExpenseTax + ldblNewExpense, Session("No_Decimals")).ToString
                                'Set the amount due based on the percent complete and tax on expense
                                If CDbl(ldrNew.Item("ServiceAmt")) < 0.01 Then
                                    lintUserFee = 1
                                Else
                                    lintUserFee = (Convert.ToDecimal(ldrNew.Item("ServiceAmt")) + Convert.ToDecimal(ldrNew.Item("ServiceTaxAmt"))) / Convert.ToDecimal(ldrNew.Item("ServiceAmt"))
                                End If

                                ' The service base is split into service and line tax with the
                                ' multiplier from 1411. As in the other branch, 1050 at 1.05 gives
                                ' 1000 and 50.
                                ldrNew.Item("ServiceAmt") = Convert.ToString(ldblNewServiceAmt / lintUserFee)
                                ldrNew.Item("ServiceTaxAmt") = Convert.ToString(ldblNewServiceAmt - Convert.ToDecimal(ldrNew.Item("ServiceAmt")))

                            End If

                            ' WUD is recomputed from the new service amount as at 1141. It is "1"
                            ' when there is no actual service.
                            If Decimal.Parse(ldrNew.Item("ActualServiceAmt"), Globalization.NumberStyles.Currency) > 0 Then
                                ldrNew.Item("WUD") = FormatNumber(Decimal.Parse(ldrNew.Item("ServiceAmt"), Globalization.NumberStyles.Currency) / Decimal.Parse(ldrNew.Item("ActualServiceAmt"), Globalization.NumberStyles.Currency), Session("No_Decimals"))
                            Else
                                ldrNew.Item("WUD") = "1"
                            End If


                        End If

                    Catch ex As Exception
                        ' Any error while applying the percent-complete rule drops only this
                        ' project, after the handler has run. lintGoodRow has already been
                        ' advanced for it.
                        Call fp_ExceptionHandler(ex)
                        Continue For
                    End Try


                End If

                'Round numeric amounts to defined decimal places
                ldrNew.Item("AmtNextDue") = Math.Round(CDbl(ldrNew.Item("AmtNextDue")), Session("No_Decimals"))
                ldrNew.Item("ExpAmt") = Math.Round(CDbl(ldrNew.Item("ExpAmt")), Session("No_Decimals"))
                ldrNew.Item("ServiceAmt") = Math.Round(CDbl(ldrNew.Item("ServiceAmt")), Session("No_Decimals"))
                ' TaxAmt is the sum of the two main taxes. Both are parsed as doubles in the
                ' current culture from whatever text or number they now hold.
                ldrNew.Item("TaxAmt") = Double.Parse(ldrNew.Item("MainServiceTaxAmt")) + Double.Parse(ldrNew.Item("MainExpenseTaxAmt"))

                If txtminBillAmt.Text.Trim() = "" Then
                    ' A blank minimum is written back to the text box as "0", so the user sees it
                    ' on the page.
                    txtminBillAmt.Text = "0"
                End If
                ' Rows whose amount due is below the minimum are dropped, unless they have a rule
                ' or a SelectionFlag of -1. For example, with a minimum of 100, an unruled row due
                ' 80 is skipped.
                If (Convert.ToDecimal(ldrNew.Item("AmtNextDue")) < Decimal.Parse(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtminBillAmt.Text.Trim()), Globalization.NumberStyles.Currency) And ldrNew.Item("HasRules").Trim() <> "-1" And lintJointFlag <> -1) Then Continue For
                fiGridRowCount = fiGridRowCount + 1

                ' Two more queries per added row fill the project's lifetime TotalLabour and
                ' TotalExpense.
                Call fp_GetOtherValues(ldrNew, ldrNew.Item("ProjectID").ToString)
                f_dtBR.Rows.Add(ldrNew)

            Next lintRow
        Catch ex As Exception
            ' An error outside the percent-complete block ends the whole retrieval. Rows already
            ' added to f_dtBR stay, and the callers that follow in fp_GenerateBills still run.
            Call fp_ExceptionHandler(ex)
        Finally
            ' The command, adapter and DataSet are disposed whether the retrieval finished or
            ' failed.
            lobjCommand.Dispose()
            lobjDataAdapter.Dispose()
            lobjDataSet.Dispose()

        End Try

    End Sub
End Class
