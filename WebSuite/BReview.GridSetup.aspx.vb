' Sets up the billing review grid and the billing schedule data behind it. One method defines the
' grid table's columns and their defaults. Another spends each row's project retainer and then
' client retainer against its next amount due, carrying the reduced client balance forward to
' later rows of the same client. A third reads open billing schedule detail rows for the chosen
' view range and marks unbilled expense and posted time entries in the date range with status 'L'.
' It also stores per-schedule arrays in the session and the view filter in fs_OtherFilter for
' later use.
#Region " Imports "

Imports System
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Data
Imports System.Data.OleDb
#End Region

#Region " BReview Class "
Partial Public Class BReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


#Region " Properties "

#Region " UI Elements"
#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Builds the empty schema for the billing review grid: money columns are Double, Hrs and Bill
    ''' are Single, BillSched and ProjJointFlag are Boolean, and the rest are String; on any error
    ''' it calls fp_ExceptionHandler and returns Nothing.
    ''' </summary>
    Private Function ff_GetBillRevGridTable() As DataTable

        ' Create temporary table
        Dim la_table As New DataTable

        Try
            la_table.Columns.Add("Inv", GetType(System.String))
            la_table.Columns.Add("ProjectID", GetType(System.String))
            la_table.Columns.Add("Description", GetType(System.String))
            la_table.Columns.Add("ContractType", GetType(System.String))
            la_table.Columns.Add("ContractAmount", GetType(System.Double))
            la_table.Columns.Add("DueDate", GetType(System.String))
            la_table.Columns.Add("AmtBilled", GetType(System.Double))
            la_table.Columns.Add("AmtPaid", GetType(System.Double))
            la_table.Columns.Add("AmtOwed", GetType(System.Double))
            la_table.Columns.Add("Hrs", GetType(System.Single))
            la_table.Columns.Add("AmtBillable", GetType(System.Double))
            la_table.Columns.Add("Exp", GetType(System.Double))
            la_table.Columns.Add("RetPaid", GetType(System.Double))
            la_table.Columns.Add("RetApply", GetType(System.Double))
            la_table.Columns.Add("RetAvail", GetType(System.Double))
            la_table.Columns.Add("ClientRetAvail", GetType(System.Double))
            la_table.Columns.Add("Discount", GetType(System.Double))
            la_table.Columns.Add("Retainer", GetType(System.Double))
            la_table.Columns.Add("AmtNextDue", GetType(System.Double))
            la_table.Columns.Add("Bill", GetType(System.Single))
            la_table.Columns.Add("ClientID", GetType(System.String))
            la_table.Columns.Add("ProjMgr", GetType(System.String))
            la_table.Columns.Add("Row", GetType(System.String))
            la_table.Columns.Add("BillSched", GetType(System.Boolean))
            la_table.Columns.Add("BSDCounter", GetType(System.String))
            la_table.Columns.Add("Memo", GetType(System.String))
            la_table.Columns.Add("ServiceAmt", GetType(System.Double))
            la_table.Columns.Add("ExpAmt", GetType(System.Double))
            la_table.Columns.Add("ServiceTaxAmt", GetType(System.Double))
            la_table.Columns.Add("ExpTaxAmt", GetType(System.Double))
            la_table.Columns.Add("ProjJointFlag", GetType(System.Boolean))
            la_table.Columns.Add("InvDate", GetType(System.String))
            la_table.Columns.Add("CliConID", GetType(System.String))
            la_table.Columns.Add("MainServiceTaxAmt", GetType(System.Double))
            la_table.Columns.Add("MainExpenseTaxAmt", GetType(System.Double))
            la_table.Columns.Add("TaxAmt", GetType(System.Double))
            la_table.Columns.Add("PercentComplete", GetType(System.String))
            la_table.Columns.Add("TotalLabour", GetType(System.Double))
            la_table.Columns.Add("TotalExpense", GetType(System.Double))
            la_table.Columns.Add("ServiceAmtBilledtoDate", GetType(System.Double))
            la_table.Columns.Add("ExpAmtBilledtoDate", GetType(System.Double))
            la_table.Columns.Add("ServiceTaxAmtBilledtoDate", GetType(System.Double))
            la_table.Columns.Add("MSTBilledToDate", GetType(System.Double))
            la_table.Columns.Add("METBilledToDate", GetType(System.Double))
            la_table.Columns.Add("ExpTaxAmtBilledToDate", GetType(System.Double))
            la_table.Columns.Add("AvgofWUD", GetType(System.String))
            la_table.Columns.Add("MainExpenseTax", GetType(System.Double))
            la_table.Columns.Add("MainServiceTax", GetType(System.Double))
            la_table.Columns.Add("ClientRetApplied", GetType(System.Double))
            la_table.Columns.Add("ActualServiceAmt", GetType(System.Double))
            la_table.Columns.Add("VenServiceAmt", GetType(System.Double))
            la_table.Columns.Add("VenServiceTaxAmt", GetType(System.Double))
            la_table.Columns.Add("VenExpAmt", GetType(System.Double))
            la_table.Columns.Add("VenExpTaxAmt", GetType(System.Double))
            la_table.Columns.Add("HasRules", GetType(System.String))
            la_table.Columns.Add("WUD", GetType(System.String))
            la_table.Columns.Add("PO#", GetType(System.String))
            la_table.Columns.Add("TermID", GetType(System.String))
            la_table.Columns.Add("CurrencyID", GetType(System.String))
            la_table.Columns.Add("ExtraAmount", GetType(System.Double))
            la_table.Columns.Add("ExtraAmountBilledToDate", GetType(System.Double))

            ' Columns given a default here start new rows at 0, or at "0" or "" for the string
            ' ones, instead of DBNull. Columns left without a default, such as AmtBilled or Hrs,
            ' stay DBNull until set, which is why readers such as fp_AutoApplyRetainer test
            ' IsDBNull first.
            la_table.Columns("ExpAmtBilledtoDate").DefaultValue = 0
            la_table.Columns("Discount").DefaultValue = 0
            la_table.Columns("Retainer").DefaultValue = 0
            la_table.Columns("MainServiceTaxAmt").DefaultValue = 0
            la_table.Columns("MainExpenseTaxAmt").DefaultValue = 0
            la_table.Columns("TaxAmt").DefaultValue = 0
            la_table.Columns("AmtNextDue").DefaultValue = 0
            la_table.Columns("PercentComplete").DefaultValue = 0
            la_table.Columns("ExpAmt").DefaultValue = 0
            la_table.Columns("ExpTaxAmt").DefaultValue = 0
            la_table.Columns("ServiceAmt").DefaultValue = 0
            la_table.Columns("ServiceTaxAmt").DefaultValue = 0
            la_table.Columns("ContractAmount").DefaultValue = 0
            la_table.Columns("ServiceAmtBilledtoDate").DefaultValue = 0
            la_table.Columns("RetAvail").DefaultValue = 0
            la_table.Columns("ClientRetAvail").DefaultValue = 0
            la_table.Columns("ClientRetApplied").DefaultValue = 0
            la_table.Columns("MainExpenseTax").DefaultValue = 0
            la_table.Columns("MainServiceTax").DefaultValue = 0
            la_table.Columns("ActualServiceAmt").DefaultValue = 0
            la_table.Columns("WUD").DefaultValue = "0"
            la_table.Columns("TermID").DefaultValue = ""
            la_table.Columns("CurrencyID").DefaultValue = ""
            la_table.Columns("ServiceTaxAmtBilledtoDate").DefaultValue = 0
            la_table.Columns("MSTBilledToDate").DefaultValue = 0
            la_table.Columns("METBilledToDate").DefaultValue = 0
            la_table.Columns("ExpTaxAmtBilledToDate").DefaultValue = 0
            la_table.Columns("AvgofWUD").DefaultValue = "0"
            la_table.Columns("ExtraAmount").DefaultValue = 0
            la_table.Columns("ExtraAmountBilledToDate").DefaultValue = 0

            Return la_table

        Catch ex As Exception
            fp_ExceptionHandler(ex)
            la_table.Dispose()
            Return Nothing
        Finally
            la_table.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Works on f_dtBR in row order and needs the AmtNextDue, RetAvail, ClientRetAvail, Retainer,
    ''' ClientRetApplied and ClientID columns; any exception inside the loop ends the pass with no
    ''' message.
    ''' </summary>
    Private Sub fp_AutoApplyRetainer()
        Try
            Dim la_dr As DataRow = Nothing
            Dim ln_LastRowNum, ln_Count As Integer
            Dim lf_AmtNextDue, lf_ClientRet, lf_RetAvail As Double
            Dim lf_Retainer As Double
            ' With an empty f_dtBR the last index is -1, so the loop body never runs, but the
            ' checkbox is still ticked.
            ln_LastRowNum = f_dtBR.Rows.Count - 1
            chkAutoApplyRetainer.Checked = True
            For ln_Count = 0 To ln_LastRowNum
                la_dr = f_dtBR.Rows(ln_Count)
                If Not IsDBNull(la_dr("AmtNextDue")) Then
                    ' Values are turned into text and parsed with NumberStyles.Currency under the
                    ' current culture, so symbols and group separators are accepted; DBNull counts
                    ' as 0.
                    lf_AmtNextDue = Double.Parse(la_dr("AmtNextDue"), System.Globalization.NumberStyles.Currency)
                Else
                    lf_AmtNextDue = 0
                End If
                If Not IsDBNull(la_dr("RetAvail")) Then
                    lf_RetAvail = Double.Parse(la_dr("RetAvail"), System.Globalization.NumberStyles.Currency)
                Else
                    lf_RetAvail = 0
                End If
                If Not IsDBNull(la_dr("ClientRetAvail")) Then
                    lf_ClientRet = Double.Parse(la_dr("ClientRetAvail"), System.Globalization.NumberStyles.Currency)
                Else
                    lf_ClientRet = 0
                End If
                ' The amount that can be applied is the project's own retainer plus the
                ' client-level retainer still available at this row.
                lf_Retainer = lf_RetAvail + lf_ClientRet
                ' Worked case: AmtNextDue 500, RetAvail 200, ClientRetAvail 400 gives an available
                ' 600, so Retainer is min(500, 600) = 500 and AmtNextDue becomes 0.
                If lf_Retainer > 0 Then
                    If lf_AmtNextDue > lf_Retainer Then
                        la_dr("Retainer") = lf_Retainer
                    Else
                        la_dr("Retainer") = lf_AmtNextDue
                    End If
                    la_dr("AmtNextDue") -= la_dr("Retainer")
                    ' The project retainer is used first. Continuing the example, 500 exceeds 200,
                    ' so the client balance pays the remaining 300. ClientRetAvail drops from 400
                    ' to 100 and ClientRetApplied becomes 300.
                    If la_dr("Retainer") <= la_dr("RetAvail") Then
                        la_dr("RetAvail") -= la_dr("Retainer")
                        la_dr("ClientRetApplied") = 0
                    Else
                        ' These two lines read RetAvail before it is zeroed, so RetAvail must be
                        ' cleared last.
                        la_dr("ClientRetAvail") -= (la_dr("Retainer") - la_dr("RetAvail"))
                        la_dr("ClientRetApplied") = la_dr("Retainer") - la_dr("RetAvail")
                        la_dr("RetAvail") = 0
                    End If
                End If
                ' Every later row with the same ClientID gets this row's ClientRetAvail, even when
                ' nothing was applied here. Each client's balance therefore shrinks as it flows
                ' down the table, and earlier rows are never revisited.
                Dim ln_NextRowNum As Integer = ln_Count + 1
                For i As Integer = ln_NextRowNum To ln_LastRowNum
                    If la_dr("ClientID") = f_dtBR.Rows(i)("ClientID") Then
                        f_dtBR.Rows(i)("ClientRetAvail") = la_dr("ClientRetAvail")
                    End If
                Next i
            Next ln_Count
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The commands need the session connection Session("cnGlobal") to be open for ExecuteNonQuery.
    ''' The data adapter's Fill opens and closes a closed connection on its own.
    ''' </summary>
    Private Sub fp_GetProjSettings()
        Dim la_Cmd As New OleDbCommand
        Dim la_dt As New DataTable
        Dim ls_sql As String = String.Empty
        Dim ls_ProjAmt As String = String.Empty
        Dim ls_RetAmt As String = String.Empty
        Dim ls_FilterBy As String = String.Empty
        Dim ls_DateFrom As String = String.Empty
        Dim ls_DateTo As String = String.Empty
        Dim la_da As OleDbDataAdapter
        Try
            With la_Cmd
                .CommandType = CommandType.Text
                .Connection = Session("cnGlobal")
                .CommandTimeout = 90
            End With
            Dim ls_TempDate As String = String.Empty

            ' The date range is assembled from the day, month and year dropdowns, parsed with
            ' CDate, and formatted by mdlGProc.MakeUSDATE for use as SQL literals below.
            ls_TempDate = gf_ConvertDateToString(ddFromDay.SelectedValue, ddFromMonth.SelectedValue, ddFromYear.SelectedValue)
            ls_DateFrom = mdlGProc.MakeUSDATE(CDate(ls_TempDate), False)
            ls_TempDate = gf_ConvertDateToString(ddToDay.SelectedValue, ddToMonth.SelectedValue, ddToYear.SelectedValue)
            ls_DateTo = mdlGProc.MakeUSDATE(CDate(ls_TempDate), False)
            ' Each view index selects a BETWEEN range on Session FromID and ToID, either directly
            ' on Project or through a group or client subquery. Single quotes are doubled so the
            ' values stay inside the SQL string literals. Any other index leaves the filter empty.
            Select Case cmbViewBy.SelectedIndex
                Case 0  ' Specific Clients
                    ls_FilterBy = " (Project.ClientID BETWEEN '" & Trim(Session("FromID").ToString).Replace("'", "''") & "' AND '" & Trim(Session("ToID").ToString).Replace("'", "''") & "') "
                Case 1 ' Specific Projects
                    ls_FilterBy = " (Project.ProjectID BETWEEN '" & Trim(Session("FromID").ToString).Replace("'", "''") & "' AND '" & Trim(Session("ToID").ToString).Replace("'", "''") & "') "
                Case 2  ' Specific Employees
                    ls_FilterBy = " (Project.EmployeeID BETWEEN '" & Trim(Session("FromID").ToString).Replace("'", "''") & "' AND '" & Trim(Session("ToID").ToString).Replace("'", "''") & "') "
                Case 3  ' Client Groups
                    ls_FilterBy = " (Project.ClientID IN ( SELECT ClientID FROM ClientGroupDetail WHERE CGID BETWEEN '" & Session("FromID").ToString.Trim.Replace("'", "''") & "' AND '" & Session("ToID").ToString.Trim.Replace("'", "''") & "')) "
                Case 4  ' Project Groups
                    ls_FilterBy = " (Project.ProjectID IN ( SELECT ProjectID FROM ProjectGroupDetail WHERE PGID BETWEEN '" & Session("FromID").ToString.Trim.Replace("'", "''") & "' AND '" & Session("ToID").ToString.Trim.Replace("'", "''") & "')) "
                Case 5  ' Employee Groups
                    ls_FilterBy = " (Project.EmployeeID IN ( SELECT EmployeeID FROM EmployeeGroupDetail WHERE EGID BETWEEN '" & Session("FromID").ToString.Trim.Replace("'", "''") & "' AND '" & Session("ToID").ToString.Trim.Replace("'", "''") & "')) "
                Case 6  ' Project Managers
                    ls_FilterBy = " (Project.ClientID IN ( SELECT ClientID FROM Client WHERE EmployeeID BETWEEN '" & Session("FromID").ToString.Trim.Replace("'", "''") & "' AND '" & Session("ToID").ToString.Trim.Replace("'", "''") & "')) "
                Case 7  ' Contract Type
                    ls_FilterBy = " (Project.ProjectConType BETWEEN '" & Session("FromID").ToString.Trim.Replace("'", "''") & "' AND '" & Session("ToID").ToString.Trim.Replace("'", "''") & "') "
            End Select
            ' The same filter text is kept in fs_OtherFilter so other methods of this class can
            ' reuse it.
            fs_OtherFilter = ls_FilterBy

            ' The query reads all BillingScheduleDetail columns for schedule rows joined to
            ' Project, ordered by BSDBillNum. Its WHERE combines the BSDStatus tests and the view
            ' filter under SQL's rule that AND binds tighter than OR.
            ls_sql = "SELECT BillingScheduleDetail.* "
            ls_sql += " FROM Project INNER JOIN BillingScheduleDetail ON "
            ls_sql += " Project.ProjectID = BillingScheduleDetail.ProjectID"
            ls_sql += " WHERE (BillingScheduleDetail.BSDStatus Is Null) OR"
            ls_sql += " (BillingScheduleDetail.BSDStatus ='N') OR"
            ls_sql += " (BillingScheduleDetail.BSDStatus='L') AND"
            ls_sql += "(" & ls_FilterBy & ") "
            ls_sql += " ORDER BY BillingScheduleDetail.BSDBillNum;"

            la_da = New OleDbDataAdapter(ls_sql, CType(Session("cnGlobal"), OleDbConnection))
            la_da.Fill(la_dt)


            ' fi_BillSchedCount is left at 0 if the query fails before this point.
            fi_BillSchedCount = 0
            fi_BillSchedCount = la_dt.Rows.Count

            ' The arrays are parallel and indexed by query row position. VB sizes by upper bound,
            ' so each has one slot more than the row count, and that last slot keeps its default.
            ' The counter i is Int16, so it can index at most 32767 rows.
            Dim lai_BSDInclExp(fi_BillSchedCount), i As Int16
            Dim las_BillSchedProjects(fi_BillSchedCount), las_RetAmt(fi_BillSchedCount), las_ProjAmt(fi_BillSchedCount) As String
            Dim lag_BSDCounter(fi_BillSchedCount) As Guid
            Dim las_BSDNotes(fi_BillSchedCount) As String

            i = -1
            For i = 0 To la_dt.Rows.Count - 1
                With la_dt
                    las_BillSchedProjects(i) = .Rows(i).Item("ProjectID")

                    ' Appending "" turns DBNull into an empty string, which is then treated as 0.
                    ls_ProjAmt = .Rows(i).Item("BSDAmount") & ""
                    If ls_ProjAmt = "" Then ls_ProjAmt = "0"
                    ls_RetAmt = .Rows(i).Item("BSDRetainerAppliedAmt") & ""
                    If ls_RetAmt = "" Then ls_RetAmt = "0"

                    ' The stored schedule amount is net of retainer already applied. For example,
                    ' BSDAmount 1000 with BSDRetainerAppliedAmt 250 stores "750"; the result is
                    ' kept as text, like the retainer amount.
                    ls_ProjAmt = CDbl(ls_ProjAmt) - CDbl(ls_RetAmt)
                    las_RetAmt(i) = ls_RetAmt
                    las_ProjAmt(i) = ls_ProjAmt
                    lag_BSDCounter(i) = .Rows(i).Item("BSDCounter")
                    ' A null BSDInclExp leaves that slot at 0.
                    If Not IsDBNull(.Rows(i).Item("BSDInclExp")) Then
                        lai_BSDInclExp(i) = .Rows(i).Item("BSDInclExp")
                    End If

                    ' Notes are kept only when BSShowNotesonInv is true; other slots stay Nothing.
                    If Not IsDBNull(.Rows(i).Item("BSShowNotesonInv")) AndAlso CBool(.Rows(i).Item("BSShowNotesonInv")) Then
                        las_BSDNotes(i) = .Rows(i).Item("BSDNotes") & ""
                    End If

                End With
            Next

            ' The marking step is skipped once the session flag reads "ENTRYDETAILS_UPDATED".
            If Session("BR_ENTRIES_UPDATED") <> "ENTRYDETAILS_UPDATED" Then
                ls_sql = "UPDATE ExpenseLog SET ELBilled = 'L' WHERE"
                ' The "SQL" provider takes quoted date literals, and any other provider gets
                ' #-delimited dates in Access/Jet style.
                Select Case CStr(Session("gs_DataProvider")).ToUpper
                    Case "SQL"
                        ls_sql = ls_sql & " (ELDate BETWEEN '" & ls_DateFrom & "' AND '" & ls_DateTo & "')"
                    Case Else
                        ls_sql = ls_sql & " (ELDate BETWEEN #" & ls_DateFrom & "# AND #" & ls_DateTo & "#)"
                End Select
                ' Only expense entries whose billed flag is 'N', null or empty are moved to 'L',
                ' so entries already in another state keep it.
                ls_sql = ls_sql & " AND ((ElBilled = 'N') OR (ElBilled is Null) OR (ElBilled = ''));"
                la_Cmd.CommandText = ls_sql
                la_Cmd.ExecuteNonQuery()

                ls_sql = "UPDATE TimeEntry SET TEBillStatus = 'L' WHERE"
                Select Case CStr(Session("gs_DataProvider")).ToUpper
                    Case "SQL"
                        ls_sql = ls_sql & " (TEDate BETWEEN '" & ls_DateFrom & "' AND '" & ls_DateTo & "')"
                    Case Else
                        ls_sql = ls_sql & " (TEDate BETWEEN #" & ls_DateFrom & "# AND #" & ls_DateTo & "#)"
                End Select
                ls_sql = ls_sql & " AND ((TEBillStatus = 'N') OR (TEBillStatus is Null) OR (TEBillStatus = ''))"
                ' Time entries must also be posted (TEPosted non-zero) to be marked.
                ls_sql = ls_sql & " AND (TEPosted <> 0);"
                la_Cmd.CommandText = ls_sql
                la_Cmd.ExecuteNonQuery()
            End If
            ' This runs whether or not the marking above ran, and it covers every 'L' time entry
            ' rather than only the date range; a missing WUD becomes 100.
            ls_sql = "UPDATE TimeEntry SET TimeEntry.WUD = 100 "
            ls_sql += "WHERE (TimeEntry.WUD IS NULL) "
            ls_sql += "AND (TimeEntry.TEBillStatus='L');"
            la_Cmd.CommandText = ls_sql
            la_Cmd.ExecuteNonQuery()

            ' The arrays are published to the session under BR_ keys for other steps of the
            ' billing review. They are stored only if every step above succeeded.
            Session("BR_BSDInclExp") = lai_BSDInclExp
            Session("BR_BillSchedProjects") = las_BillSchedProjects
            Session("BR_BSRetainer") = las_RetAmt
            Session("BR_BillSchedAmount") = las_ProjAmt
            Session("BR_BSDCounterReal") = lag_BSDCounter
            Session("BR_BSDNotes") = las_BSDNotes

        Catch ex As Exception
            fp_ExceptionHandler(ex)
        Finally
            ' The table and command are disposed, and the adapter reference is released on both
            ' success and failure.
            la_dt.Dispose()
            la_da = Nothing
            la_Cmd.Dispose()
        End Try

    End Sub

#End Region

End Class
#End Region
