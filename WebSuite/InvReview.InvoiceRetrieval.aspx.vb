' Builds the invoice review list for the page. The filter controls are turned into one SQL
' criteria string, which is reused in a row-count query and in a grouped query that sums each
' invoice's transactions. The grouped rows are read one at a time into the session table held
' under "dtIR", with balance, late fee, template, due date and days-overdue values worked out per
' invoice, and the grid is then bound from that table. When void invoices are wanted, the same
' query is rerun with the table name changed to the archive table, and its rows are appended to
' the same table and marked as void. The session must already hold the connection string, the open
' connection under "cnGlobal", the "dtIR" table and the user and security values read here.
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic

Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
Imports System.Web.SessionState

Partial Public Class InvReview
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Passing True forces the archive pass, while passing False leaves the choice to the show-void
    ''' check box. Any runtime error in either pass jumps to LocalError.
    ''' </summary>
    Private Sub fp_RetrieveInvoices(Optional ByVal lb_RetriveVoid As Boolean = False)
        On Error GoTo LocalError

        ' Each filter block below appends one parenthesised clause and adds " AND " only when
        ' something is already present, so the clauses can be switched on in any combination.
        Dim ls_SQL_Criteria As String = String.Empty
        Dim ls_SQL As String
        Dim li_idx As Integer = 0
        Dim li_RowNo As Integer = 0
        Dim lv_IsVoid As Boolean = False

        ' These session values are cleared on every retrieval.
        Session("IR_ContractType") = Nothing
        Session("IR_TransID") = Nothing

        Dim ls_TransTable As String = "TransactionTable"

        If lb_RetriveVoid = False Then
            lb_RetriveVoid = chkShowVoidInvoices.Checked
        End If

        'Status
        If chkUnprinted.Checked And chkPrinted.Checked = False Then
            ' A status flag is chosen only when exactly one of the two status boxes is checked.
            ' With both or neither checked no status clause is added, so printed and unprinted
            ' invoices both pass.
            ls_SQL_Criteria = "(" & ls_TransTable & ".TransactionInvSendBillFlag = 'Y') "
        End If

        If chkUnprinted.Checked = False And chkPrinted.Checked Then
            ls_SQL_Criteria = "(" & ls_TransTable & ".TransactionInvSendBillFlag = 'B') "
        End If

        'Person Managing
        If chkPM.Checked = True Then
            Dim ls_StringBuilder As New StringBuilder
            Dim ls_WorkIDs As String
            For li_idx = 0 To getEmplyeeIds.Length - 1
                ls_WorkIDs = getEmplyeeIds(li_idx).ToString
                ' Each entry is cut at its ";." marker, its quotes are doubled, and the part is
                ' wrapped in quotes with a trailing comma, so "E01;.Smith" gives 'E01',. An entry
                ' without the marker makes Substring fail, and the error handler takes over.
                ls_StringBuilder.Append("'" & ls_WorkIDs.Substring(0, ls_WorkIDs.IndexOf(";.")).Replace("'", "''") & "'" & ",")
            Next
            ls_WorkIDs = ls_StringBuilder.ToString

            ' An empty selection leaves the builder empty, so no clause is added rather than an
            ' empty IN list.
            If ls_WorkIDs.Length > 0 Then
                If ls_SQL_Criteria <> "" Then
                    ls_SQL_Criteria = ls_SQL_Criteria & " AND "
                End If
                ls_SQL_Criteria = ls_SQL_Criteria & "(Project.EmployeeID IN( "
                ls_SQL_Criteria = ls_SQL_Criteria & ls_WorkIDs
                ' The last trailing comma is dropped before closing, so 'E01','E02', becomes
                ' IN('E01','E02')).
                ls_SQL_Criteria = ls_SQL_Criteria.Substring(0, ls_SQL_Criteria.Length - 1) & ")) "
            End If
        End If

        'Project Numbers
        If chkProj.Checked = True Then
            Dim ls_StringBuilder As New StringBuilder
            Dim ls_WorkIDs As String
            For li_idx = 0 To getProjectIds.Length - 1
                ls_WorkIDs = getProjectIds(li_idx).ToString
                ls_StringBuilder.Append("'" & ls_WorkIDs.Substring(0, ls_WorkIDs.IndexOf(";.")).Replace("'", "''") & "'" & ",")
            Next
            ls_WorkIDs = ls_StringBuilder.ToString

            If ls_WorkIDs.Trim.Length > 0 Then
                If ls_SQL_Criteria <> "" Then
                    ls_SQL_Criteria = ls_SQL_Criteria & " AND "
                End If
                ls_SQL_Criteria = ls_SQL_Criteria & "(Project.ProjectID IN("
                ls_SQL_Criteria = ls_SQL_Criteria & ls_WorkIDs
                ls_SQL_Criteria = ls_SQL_Criteria.Substring(0, ls_SQL_Criteria.Length - 1) & ")) "
            End If
        End If

        'Project Group Numbers
        If chkPG.Checked = True Then
            Dim ls_StringBuilder As New StringBuilder
            Dim ls_WorkName As String
            For li_idx = 0 To lbPG.Items.Count - 1
                If lbPG.Items(li_idx).Selected = True Then
                    ls_WorkName = lbPG.Items(li_idx).Text
                    ' Group list items are split on ";. " with a trailing space, unlike the ";."
                    ' used for the ID lists above.
                    ls_StringBuilder.Append("'" & ls_WorkName.Substring(0, ls_WorkName.IndexOf(";. ")).Replace("'", "''") & "'" & ",")
                End If

            Next
            ls_WorkName = ls_StringBuilder.ToString

            If ls_WorkName.Length > 0 Then
                If ls_SQL_Criteria <> "" Then
                    ls_SQL_Criteria = ls_SQL_Criteria & " AND "
                End If
                ' Groups are matched through a subquery on the group detail table, so a project
                ' passes if it belongs to any selected group.
                ls_SQL_Criteria = ls_SQL_Criteria & " (Project.ProjectID IN(SELECT ProjectGroupDetail.ProjectID FROM ProjectGroupDetail "
                ls_SQL_Criteria = ls_SQL_Criteria & " WHERE ProjectGroupDetail.PGID "
                ls_SQL_Criteria = ls_SQL_Criteria & " IN ("
                ls_SQL_Criteria = ls_SQL_Criteria & ls_WorkName
                ls_SQL_Criteria = ls_SQL_Criteria.Substring(0, ls_SQL_Criteria.Length - 1) & "))) "
            End If
        End If

        'Client Code
        If chkClient.Checked = True Then
            Dim ls_StringBuilder As New StringBuilder
            Dim ls_WorkIDs As String
            For li_idx = 0 To getClientIds.Length - 1
                ls_WorkIDs = getClientIds(li_idx).ToString
                ls_StringBuilder.Append("'" & ls_WorkIDs.Substring(0, ls_WorkIDs.IndexOf(";.")).Replace("'", "''") & "'" & ",")
            Next
            ls_WorkIDs = ls_StringBuilder.ToString

            If ls_WorkIDs.Length > 0 Then
                If ls_SQL_Criteria <> "" Then
                    ls_SQL_Criteria = ls_SQL_Criteria & " AND "
                End If
                ls_SQL_Criteria = ls_SQL_Criteria & "(Project.ClientID IN ("
                ls_SQL_Criteria = ls_SQL_Criteria & ls_WorkIDs
                ls_SQL_Criteria = ls_SQL_Criteria.Substring(0, ls_SQL_Criteria.Length - 1) & ")) "
            End If
        End If

        'Client Group
        If chkCG.Checked = True Then
            Dim ls_StringBuilder As New StringBuilder
            Dim ls_WorkName As String
            For li_idx = 0 To lbCG.Items.Count - 1
                If lbCG.Items(li_idx).Selected = True Then
                    ls_WorkName = lbCG.Items(li_idx).Text
                    ls_StringBuilder.Append("'" & ls_WorkName.Substring(0, ls_WorkName.IndexOf(";. ")).Replace("'", "''") & "'" & ",")
                End If

            Next
            ls_WorkName = ls_StringBuilder.ToString

            If ls_WorkName.Length > 0 Then
                If ls_SQL_Criteria <> "" Then
                    ls_SQL_Criteria = ls_SQL_Criteria & " AND "
                End If
                ' This follows the project group pattern, but resolves the selected client groups
                ' to client IDs through the client group detail table.
                ls_SQL_Criteria = ls_SQL_Criteria & " (Project.ClientID IN(SELECT ClientGroupDetail.ClientID FROM ClientGroupDetail "
                ls_SQL_Criteria = ls_SQL_Criteria & " WHERE ClientGroupDetail.CGID "
                ls_SQL_Criteria = ls_SQL_Criteria & " IN ("
                ls_SQL_Criteria = ls_SQL_Criteria & ls_WorkName
                ls_SQL_Criteria = ls_SQL_Criteria.Substring(0, ls_SQL_Criteria.Length - 1) & "))) "
            End If
        End If

        'Dated
        If chkDated.Checked = True Then
            Dim ls_FromDate As String
            Dim ls_ToDate As String
            ' The dropdown parts are joined into a date string, which CDate parses below. A
            ' combination that cannot be parsed raises an error and goes to LocalError.
            ls_FromDate = mdlGProc.gf_ConvertDateToString(Me.ddFromDay.SelectedValue, Me.ddFromMonth.SelectedValue, Me.ddFromYear.SelectedValue)
            ls_ToDate = mdlGProc.gf_ConvertDateToString(Me.ddToDay.SelectedValue, Me.ddToMonth.SelectedValue, Me.ddToYear.SelectedValue)

            If ls_SQL_Criteria <> "" Then
                ls_SQL_Criteria = ls_SQL_Criteria & " AND "
            End If
            ls_SQL_Criteria = ls_SQL_Criteria & "(" & ls_TransTable & ".InvoiceDate "

            ' The SQL provider takes quoted date literals, while other providers get # delimited
            ' ones. Both span from midnight of the first day to 23:59:59 of the last, so the whole
            ' end day is included.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ls_SQL_Criteria = ls_SQL_Criteria & "BETWEEN '" & mdlGProc.MakeUSDATE(CDate(ls_FromDate), False) & ""
                ls_SQL_Criteria = ls_SQL_Criteria & " 00:00:00' AND '" & mdlGProc.MakeUSDATE(CDate(ls_ToDate), False) & " 23:59:59') "
            Else
                ls_SQL_Criteria = ls_SQL_Criteria & "BETWEEN #" & mdlGProc.MakeUSDATE(CDate(ls_FromDate), False) & ""
                ls_SQL_Criteria = ls_SQL_Criteria & " 00:00:00# AND #" & mdlGProc.MakeUSDATE(CDate(ls_ToDate), False) & " 23:59:59#) "
            End If
        End If

        'Invoice Numbers
        If chkInv.Checked = True Then
            Dim ls_StringBuilder As New StringBuilder
            Dim ls_WorkIDs As String
            For li_idx = 0 To lbInvNo.Items.Count - 1
                If lbInvNo.Items(li_idx).Selected = True Then
                    ls_WorkIDs = lbInvNo.Items(li_idx).Text
                    ' Invoice numbers are taken whole from the list text, with no marker to cut
                    ' at.
                    ls_StringBuilder.Append("'" & ls_WorkIDs.Replace("'", "''") & "'" & ",")
                End If
            Next
            ls_WorkIDs = ls_StringBuilder.ToString

            If ls_WorkIDs.Length > 0 Then
                If ls_SQL_Criteria <> "" Then
                    ls_SQL_Criteria = ls_SQL_Criteria & " AND "
                End If
                ls_SQL_Criteria = ls_SQL_Criteria & "(" & ls_TransTable & ".TransactionInvNum IN("
                ls_SQL_Criteria = ls_SQL_Criteria & ls_WorkIDs
                ls_SQL_Criteria = ls_SQL_Criteria.Substring(0, ls_SQL_Criteria.Length - 1) & "))"
            End If
        End If


        ' This block always adds a clause, so the criteria string is never empty by the time the
        ' queries are assembled. The session flag records which kind of invoice the list holds.
        If chkDraftInv.Checked = True Then
            Session("IsDraftInvs") = True
            If ls_SQL_Criteria <> "" Then
                ls_SQL_Criteria = ls_SQL_Criteria & " AND "
            End If
            ls_SQL_Criteria = ls_SQL_Criteria & "(" & ls_TransTable & ".IsDraft = -1 ) "
        Else
            Session("IsDraftInvs") = False 'REM AS USER IS UNCHECKING THE DRAFT FILTER HERE
            If ls_SQL_Criteria <> "" Then
                ls_SQL_Criteria = ls_SQL_Criteria & " AND "
            End If
            ' Rows whose IsDraft is null count as non-draft rows here.
            ls_SQL_Criteria = ls_SQL_Criteria & "(" & ls_TransTable & ".IsDraft = 0 OR " & ls_TransTable & ".IsDraft Is Null) "
        End If


        ' This first query returns only the distinct invoice numbers, to count how many invoices
        ' match before the full aggregate query runs.
        ls_SQL = "SELECT " & ls_TransTable & ".TransactionInvNum "
        ls_SQL = ls_SQL & "FROM Project INNER JOIN (Payment RIGHT JOIN " & ls_TransTable & " ON Payment.PayID = " & ls_TransTable & ".PayID) "

        ls_SQL = ls_SQL & "ON Project.ProjectID = " & ls_TransTable & ".ProjectID "
        ls_SQL = ls_SQL & "WHERE (" & ls_SQL_Criteria & " "
        If ls_SQL_Criteria <> "" Then
            ls_SQL = ls_SQL & " AND "
        End If
        ' The lines below close the WHERE parenthesis opened above and exclude invoice number '0'.
        ' Unless the session allows data for all employees, they also keep only rows whose
        ' EmployeeID equals the current user, with quotes doubled.
        If Session("AllowRUDAllEmpData_IR") = False Then
            ls_SQL = ls_SQL & "(" & ls_TransTable & ".TransactionInvNum)<>'0') AND (" & ls_TransTable & ".EmployeeID ='" & Replace(CStr(Session("gs_Userid")), "'", "''") & "') "
        Else
            ls_SQL = ls_SQL & "(" & ls_TransTable & ".TransactionInvNum)<>'0') "
        End If
        ls_SQL = ls_SQL & "GROUP BY " & ls_TransTable & ".TransactionInvNum "
        ls_SQL = ls_SQL & "ORDER BY " & ls_TransTable & ".TransactionInvNum DESC; "

        Dim cmd As OleDbDataAdapter = New OleDbDataAdapter(ls_SQL, Session("gs_Connectstring").ToString)
        Dim CountInvoices As New DataSet
        Dim msg As String
        ' Fill starts at record 0 and takes at most 5001 rows into a table named "Temp". That is
        ' just enough to tell whether the 5000 limit is passed without loading every match.
        cmd.Fill(CountInvoices, 0, 5001, "Temp")

        cmd.Dispose()



        ' fi_Rows holds the capped count, so 5001 fetched rows set it to 5000 and raise the alert.
        fi_Rows = CountInvoices.Tables("Temp").Rows.Count

        If fi_Rows > 5000 Then
            ' The \n sequences are written into the JavaScript string literal, where they become
            ' line breaks in the alert.
            msg = "There are over 5000 invoices. Web i will display" & "\n"
            msg += "the first 5000. Please use filters to narrow down your query" & "\n"
            msg += "results."
            fi_Rows = 5000
            Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.InvReview), "Alert Message", "<script language=Javascript> alert('" & msg & "'); </script>")
        End If


        ' Every column other than the invoice number is wrapped in Min, Max or Sum, so the query
        ' can group by invoice number alone and each output row stands for one invoice.
        ls_SQL = "SELECT " & ls_TransTable & ".TransactionInvNum, Min(" & ls_TransTable & ".InvoiceDate) AS cTransactionDate, "
        ls_SQL = ls_SQL & "Max(" & ls_TransTable & ".ProjectID) AS cProjectID, Max(Project.ProjectName) AS "

        If Session("gs_DataProvider").ToString.ToUpper = "SQL" Then
            ' On the SQL provider the transaction ID is converted to text before Max is taken,
            ' while other providers apply Max to it directly.
            ls_SQL = ls_SQL & "cProjectName, Sum(" & ls_TransTable & ".TransactionInvBillAmt) AS cNetAmount, Max(CONVERT(VARCHAR(40)," & ls_TransTable & ".TransactionID)) AS cTransactionID, "
        Else
            ls_SQL = ls_SQL & "cProjectName, Sum(" & ls_TransTable & ".TransactionInvBillAmt) AS cNetAmount, Max(" & ls_TransTable & ".TransactionID) AS cTransactionID, "
        End If


        ls_SQL = ls_SQL & " Min(" & ls_TransTable & ".TransactionInvSendBillFlag) AS cTransactionInvSendBillFlag, Min(" & ls_TransTable & ".QBLinkID) AS cQBLinkID, "
        ls_SQL = ls_SQL & " Max(" & ls_TransTable & ".TransactionInvBillAmt) as cMaxAmt, Max(" & ls_TransTable & ".EmployeeID) as cMaxEmpID,"
        ls_SQL = ls_SQL & "Min(" & ls_TransTable & ".TransactionJointInv) AS cTransactionJointInv,MAX(" & ls_TransTable & ".LateFeeAmt) AS cTransactionLateFeeAmt, Sum(" & ls_TransTable & ".TransactionPayLateFeeRecd) as cTransactionLateFeeRecd, Sum(" & ls_TransTable & ".TransactionPayAmtApplied) "
        ls_SQL = ls_SQL & "AS TotPaid,  Max(Project.ProjectInvoiceType) AS cProjectInvoiceType, Max(Project.ProjectMIType) "

        ls_SQL = ls_SQL & "AS cProjectMIType, Max(Project.ProjectInvoiceFile) AS cProjectInvoiceFile, Max(Project.ProjectMIFile) "
        ls_SQL = ls_SQL & "AS cProjectMIFile, Max(Project.ProjectStatementType) AS cProjectStatementType, "
        ls_SQL = ls_SQL & "Max(Project.ProjectStatementFile) AS cProjectStatementFile, Max(Project.ProjectIRateDays) as cProjectIRateDays, "
        ls_SQL = ls_SQL & "Max(Project.ProjectIRate) as cProjectIRate, Max(Project.ProjectConType) as cProjectConType, "
        ls_SQL = ls_SQL & "Min(" & ls_TransTable & ".TransactionManInv) as cTransactionManInv,  Max(Project.ProjectJointInvType) AS cProjectJointInvType, "
        ls_SQL = ls_SQL & "Max(Project.ProjectJointInvFile) AS cProjectJointInvFile, Min(Project.Email_Invoice) as cEmail_Invoice, Max(Project.ClientID) as cClientID, "
        ' cAmount adds the summed service and expense amounts, and cTotalTax adds the two summed
        ' tax columns, so 40 and 10 give 50.
        ls_SQL = ls_SQL & "(Sum(" & ls_TransTable & ".ServiceAmt) + Sum(" & ls_TransTable & ".ExpAmt)) AS cAmount, "
        ls_SQL = ls_SQL & "Sum(" & ls_TransTable & ".MainServiceTaxAmt) AS cMST, Sum(" & ls_TransTable & ".MainExpenseTaxAmt) AS cMET, (Sum(" & ls_TransTable & ".MainServiceTaxAmt)+Sum(" & ls_TransTable & ".MainExpenseTaxAmt)) AS cTotalTax  "
        ' When employee control is in force for a user other than SUPERVISOR, projects are also
        ' limited to those listed for that user in EmployeeControl with ControlType 1. This branch
        ' writes the literal table name, which the archive pass still rewrites through the Replace
        ' on the whole SQL string.
        If Session("giIR_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
            ls_SQL = ls_SQL & " FROM EmployeeControl  "
            ls_SQL = ls_SQL & " INNER JOIN (Project INNER JOIN (Payment RIGHT JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID) "
            ls_SQL = ls_SQL & " ON Project.ProjectID = TransactionTable.ProjectID ) ON EmployeeControl.ControlID = Project.ProjectID "
            ls_SQL = ls_SQL & " WHERE EmployeeControl.ControlType=1 AND EmployeeControl.EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "'" & " AND (" & ls_SQL_Criteria & " "
            If ls_SQL_Criteria <> "" Then
                ls_SQL = ls_SQL & " AND "
            End If
        Else
            ls_SQL = ls_SQL & "FROM Project INNER JOIN (Payment RIGHT JOIN " & ls_TransTable & " ON Payment.PayID = " & ls_TransTable & ".PayID) "
            ls_SQL = ls_SQL & "ON Project.ProjectID = " & ls_TransTable & ".ProjectID "
            ls_SQL = ls_SQL & "WHERE (" & ls_SQL_Criteria & " "
            If ls_SQL_Criteria <> "" Then
                ls_SQL = ls_SQL & " AND "
            End If
        End If
        If Session("AllowRUDAllEmpData_IR") = False Then
            ls_SQL = ls_SQL & "(" & ls_TransTable & ".TransactionInvNum)<>'0') AND (" & ls_TransTable & ".EmployeeID ='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
        Else
            ls_SQL = ls_SQL & "(" & ls_TransTable & ".TransactionInvNum)<>'0') "
        End If
        ls_SQL = ls_SQL & " GROUP BY " & ls_TransTable & ".TransactionInvNum "
        ls_SQL = ls_SQL & " ORDER BY " & ls_TransTable & ".TransactionInvNum DESC; "

        ' The session table is reused with its columns and cleared, so the indexes and names used
        ' below must match its existing schema.
        dtIR = Session("dtIR")
        dtIR.Rows.Clear()


        Dim lcmd As OleDbCommand
        Dim lrd_Fill As OleDbDataReader
ExecuteStoredProcedure:
        ' The handler is set again here because the cleanup block after the loop switches to
        ' Resume Next before jumping back.
        On Error GoTo LocalError
        lcmd = New OleDbCommand(ls_SQL, Session("cnGlobal"))
        lrd_Fill = lcmd.ExecuteReader

        Dim lidr_DataRow As DataRow
        Dim hold1 As DataRow
        ' fi_LastRow counts the rows added in this pass. li_Count is set back to 0 on each pass,
        ' so the 5000 cap applies separately to the live and archive reads. li_RowNo is not reset,
        ' so archive rows continue the Row numbering.
        fi_LastRow = 0
        Dim li_Count As Short = 0
        While lrd_Fill.Read()
            li_Count = li_Count + 1
            ' li_Count counts rows read, including rows later skipped by the balance filters, so
            ' fewer than 5000 rows may be added.
            If li_Count > 5000 Then
                Exit While
            End If
            lidr_DataRow = dtIR.NewRow

            lidr_DataRow("Row") = li_RowNo
            li_RowNo += 1
            lidr_DataRow(0) = "-1"
            lidr_DataRow(1) = "0"
            lidr_DataRow(6) = lrd_Fill("cNetAmount")
            If IsDBNull(lidr_DataRow(6)) Then lidr_DataRow(6) = 0
            lidr_DataRow(12) = lrd_Fill("TotPaid")
            If IsDBNull(lidr_DataRow(12)) Then lidr_DataRow(12) = 0

            ' The balance is net billed minus paid, with nulls in either read as 0. For example,
            ' 500 billed and 499.995 paid leaves 0.005, which the next step rounds to 0.
            lidr_DataRow.Item(13) = CDbl(lidr_DataRow(6)) - CDbl(lidr_DataRow(12))

            If IsDBNull(lidr_DataRow(13)) Then lidr_DataRow(13) = 0
            If System.Math.Abs(CDbl(lidr_DataRow.Item(13))) < 0.01 Then lidr_DataRow.Item(13) = 0
            ' With only the open box checked, rows with no balance owing are skipped. With only
            ' the closed box checked, rows with a balance of at least 0.01 are skipped. With both
            ' or neither checked, every row is kept.
            If chkISO.Checked = True And chkISC.Checked = False Then
                If lidr_DataRow(13) <= 0 Then
                    ' The new row was never added to dtIR, so jumping to NextInvoice drops it.
                    lidr_DataRow.RejectChanges()
                    GoTo NextInvoice
                End If
            End If
            If chkISO.Checked = False And chkISC.Checked = True Then
                If lidr_DataRow(13) >= 0.01 Then
                    lidr_DataRow.RejectChanges()
                    GoTo NextInvoice
                End If
            End If

            ' Invoices whose maximum billed amount is null are left out.
            If IsDBNull(lrd_Fill("cMaxAmt")) Then
                lidr_DataRow.RejectChanges()
                GoTo NextInvoice
            End If


            lidr_DataRow("Late Fee") = 0                   ' LATE FEE STARTS AT 0, AFTER OTHERS ARE GOT, IT IS CALLED WITH OTHERS

            lidr_DataRow(7) = lrd_Fill("cTransactionID").ToString

            lidr_DataRow(8) = lrd_Fill("cTransactionInvSendBillFlag") & ""            ' Printing status of invoice
            lidr_DataRow(9) = lrd_Fill("cTransactionJointInv") & ""                             ' Joint Invoice flag
            lidr_DataRow(11) = ""                       ' ci_MaxDate

            lidr_DataRow(2) = lrd_Fill("TransactionInvNum") & ""            ' Invoice number
            lidr_DataRow(3) = lrd_Fill("cTransactionDate") & ""             ' Invoice date
            lidr_DataRow(4) = lrd_Fill("cProjectID") & ""                   ' Project ID

            lidr_DataRow("ProjectIRateDays") = lrd_Fill("cProjectIRateDays") & ""
            lidr_DataRow("ProjectIRate") = lrd_Fill("cProjectIRate") & ""

            ' An empty joint flag counts as not joint. Otherwise the text must convert with CBool,
            ' as "True" or "-1" do.
            If lidr_DataRow(9) <> "" AndAlso CBool(lidr_DataRow(9)) Then
                lidr_DataRow(5) = "JOINT INV"                        ' Project Name
            Else
                lidr_DataRow(5) = lrd_Fill("cProjectName") & ""                         ' Project Name
            End If

            lidr_DataRow("ProjectConType") = lrd_Fill("cProjectConType") & ""

            lidr_DataRow(15) = lrd_Fill("cProjectInvoiceType") & ""         ' Invoice Type
            ' Empty template types fall back to "Standard", while the file name columns keep an
            ' empty value.
            If lidr_DataRow(15) = "" Then lidr_DataRow(15) = "Standard"

            lidr_DataRow(16) = lrd_Fill("cProjectInvoiceFile") & ""         ' Invoice File Name
            lidr_DataRow(19) = lrd_Fill("cProjectJointInvType") & ""        ' Joint Invoice Type
            If lidr_DataRow(19) = "" Then lidr_DataRow(19) = "Standard"
            lidr_DataRow(20) = lrd_Fill("cProjectjointInvFile") & ""        ' Joint Invoice File Name

            lidr_DataRow(17) = lrd_Fill("cProjectStatementType") & ""       ' Statement Type
            If lidr_DataRow(17) = "" Then lidr_DataRow(17) = "Standard"
            lidr_DataRow(18) = lrd_Fill("cProjectStatementFile") & ""       ' Statement File Name
            fs_ProjectMIFile = lrd_Fill("cProjectMIFile") & ""              ' Manual Invoice FileName
            lidr_DataRow(22) = lrd_Fill("cClientID") & ""                   ' Client ID
            lidr_DataRow(23) = lrd_Fill("cMaxEmpID") & ""      'Manager of that bill

            lidr_DataRow("IsManualInv") = 0
            ' A manual invoice overrides the template with the project's manual file, or with the
            ' session default when that is blank, and IsManualInv is set to -1.
            If lrd_Fill("cTransactionManInv") = True Then
                lidr_DataRow(15) = "Custom"               ' Manual Invoice Type
                lidr_DataRow(16) = fs_ProjectMIFile            ' Manual Invoice File Name
                If Trim(lidr_DataRow(16)) = "" Then lidr_DataRow(16) = Session("ManInvDef")
                lidr_DataRow("IsManualInv") = -1
            End If

            If Not IsDBNull(lrd_Fill("cTransactionLateFeeAmt")) Then
                lidr_DataRow("Late Fee") = lrd_Fill("cTransactionLateFeeAmt")
            Else
                lidr_DataRow("Late Fee") = "0"
            End If
            If Not IsDBNull(lrd_Fill("cTransactionLateFeeRecd")) Then
                lidr_DataRow("LateFeeRecd") = lrd_Fill("cTransactionLateFeeRecd")
                ' The outstanding late fee is the largest late fee amount on the invoice minus the
                ' sum received, so 25 and 10 give 15.
                lidr_DataRow("Late Fee") = CDec(lidr_DataRow("Late Fee")) - lrd_Fill("cTransactionLateFeeRecd")
            Else
                lidr_DataRow("LateFeeRecd") = "0"
            End If

            ' For joint invoices, the project ID is first kept in ProjIDJoint, joined with "|"
            ' when a value is already there. Then the ID and name show "JOINT INV", and the joint
            ' template, or the session default, replaces the invoice template.
            If lidr_DataRow(9) <> "" AndAlso CBool(lidr_DataRow(9)) Then
                If lidr_DataRow("ProjIDJoint") = "" Then
                    lidr_DataRow("ProjIDJoint") = lidr_DataRow("Project ID")
                Else
                    hold1 = lidr_DataRow
                    hold1("ProjIDJoint") += "|" & lidr_DataRow("Project ID")
                End If
                lidr_DataRow(4) = "JOINT INV"                               ' Project ID
                lidr_DataRow(15) = lidr_DataRow(19)                         ' Invoice Type
                lidr_DataRow(16) = lidr_DataRow(20)                         ' Invoice File Name
                If Trim(lidr_DataRow(16)) = "" Then lidr_DataRow(16) = Session("JointInvDef") 'Joint Invoice Default File Name
                lidr_DataRow(24) = ""
            End If

            lidr_DataRow(21) = lrd_Fill("cEmail_Invoice") & ""              ' email field
            ' The date is converted to a short date here, but the due date lookup below reads the
            ' date from the reader, not from this column.
            lidr_DataRow(3) = Format(lidr_DataRow(3), "short date")            ' Invoice date


            ' lv_IsVoid is False on the first pass and True on the archive pass, so archive rows
            ' are marked -1.
            If lv_IsVoid Then
                lidr_DataRow("IsVoid") = -1
            Else
                lidr_DataRow("IsVoid") = 0
            End If


            lidr_DataRow(29) = lrd_Fill("cAmount")
            If IsDBNull(lidr_DataRow(29)) Then lidr_DataRow(29) = 0
            lidr_DataRow(30) = lrd_Fill("cMST")
            If IsDBNull(lidr_DataRow(30)) Then lidr_DataRow(30) = 0
            lidr_DataRow(31) = lrd_Fill("cMET")
            If IsDBNull(lidr_DataRow(31)) Then lidr_DataRow(31) = 0
            lidr_DataRow(32) = lrd_Fill("cTotalTax")
            If IsDBNull(lidr_DataRow(32)) Then lidr_DataRow(32) = 0
            If lidr_DataRow(9) <> "" AndAlso CBool(lidr_DataRow(9)) Then
                ' The due date comes from ff_getDueDate, given the joint flag, project, client and
                ' invoice date.
                lidr_DataRow(33) = ff_getDueDate(True, lrd_Fill("cProjectID") & "", lrd_Fill("cClientID") & "", lrd_Fill("cTransactionDate") & "")
            Else
                lidr_DataRow(33) = ff_getDueDate(False, lrd_Fill("cProjectID") & "", lrd_Fill("cClientID") & "", lrd_Fill("cTransactionDate") & "")
            End If
            ' For days overdue, a due date 12 days before today gives 12, and a due date of today
            ' or later gives 0.
            If DateDiff(DateInterval.Day, lidr_DataRow(33), Today) > 0 Then
                lidr_DataRow(34) = DateDiff(DateInterval.Day, lidr_DataRow(33), Today)
            Else
                lidr_DataRow(34) = 0
            End If

            dtIR.Rows.Add(lidr_DataRow)
            lidr_DataRow = Nothing
            fi_LastRow += 1

NextInvoice:
        End While

ResumeExecuteStoredProcedure:
        ' Cleanup errors are ignored. The archive pass sets its own handler again after the jump
        ' back.
        On Error Resume Next
        ' This step runs after each pass and rebinds the grid from the session table each time.
        ' After the archive pass the grid shows the live rows followed by the archive rows.
        lrd_Fill.Close()
        Session("dtIR") = dtIR
        gridIR.CurrentPageIndex = 0
        gridIR.SelectedIndex = -1
        BindGrid(gridIR, CType(Session("dtIR"), DataTable))
        gridIR.SelectedIndex = -1
        fp_FillInvNoGridColumn()
        fp_ApplyColorCode()
        lrd_Fill = Nothing
        lcmd = Nothing

        ' The archive pass renames the table in both the SQL and the criteria, clears the flag so
        ' the jump happens only once, and returns to the reader step. The count query and the 5000
        ' warning are not run again for the archive rows.
        If lb_RetriveVoid Then
            ls_TransTable = "TransactionArchive"
            ls_SQL = ls_SQL.Replace("TransactionTable", "TransactionArchive")
            ls_SQL_Criteria = ls_SQL_Criteria.Replace("TransactionTable", "TransactionArchive")
            lb_RetriveVoid = False
            lv_IsVoid = True
            GoTo ExecuteStoredProcedure
        End If

        Exit Sub

' Errors raised during either pass end here. The reader is closed if it is open, a message is
' shown, and the grid is not rebound.
LocalError:
        ' The alert is registered on the page, and the grid keeps whatever it was last bound to.
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.InvReview), "Load Error Message", "<script language=Javascript> alert('The invoices could not be loaded. The list shown may not be current.'); </script>")

        If Not lrd_Fill Is Nothing Then
            If lrd_Fill.IsClosed = False Then
                lrd_Fill.Close()
            End If
        End If

        lrd_Fill = Nothing
        lcmd = Nothing

    End Sub

End Class
