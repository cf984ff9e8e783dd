' Builds rows of the billing review table f_dtBR for projects that are due for an invoice: active
' recurring projects, plus any project whose SelectionFlag is -1. Candidate projects are read
' through the session connection, and any project already in the grid is skipped. For each
' remaining project the code totals its prior transactions, counts the billing periods since its
' last positive invoice, and scales the recurring amount to match. It then caps the amount for
' capped contracts, adds main service tax, and applies the ceilings typed in txtMSTCeil and
' txtMETCeil before appending the row. Row numbers continue from the rows already in f_dtBR.
Imports Microsoft.VisualBasic
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class BReview
    Inherits System.Web.UI.Page
#Region " Procs for the Tasks Collection "

#Region " Adding records "
    ''' <summary>
    ''' strFilter must be a non-empty SQL condition, because it is appended straight after a
    ''' trailing AND.
    ''' </summary>
    Private Sub fp_AddRecurringProjects(ByVal strFilter As String)
        ' iDays and iMonths are declared outside the project loop and are set only when a project
        ' has a last invoice date.
        Dim iDays, iMonths As Int16
        Dim oRd As OleDbDataReader
        Dim oCmd As New OleDbCommand
        Dim oDA As OleDbDataAdapter = Nothing
        Dim oDS As New DataSet
        ' Set when a project is not yet due; read at nxtRow to decide whether a flagged project is
        ' added anyway, and cleared at addRow.
        Dim bSkipRecurring As Boolean = False

        Try
            Dim strPID As String = String.Empty
            Dim iFlag As Int32 = 0
            Dim strSQL As String = String.Empty
            Dim strFreq As String = String.Empty

            With oCmd
                ' The command runs on the connection stored in Session("cnGlobal"). ExecuteReader
                ' needs that connection open, and this method leaves it open.
                .Connection = CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection)
                .CommandType = CommandType.Text
                .CommandTimeout = 90
            End With

            strSQL = "SELECT Project.* FROM Project "

            ' Unless the session skips employee control, only projects listed for the current user
            ' in EmployeeControl with ControlType 1 are returned.
            If Session("giBR_SkipEmployeeControl") = False Then
                strSQL += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = ?) EC "
                strSQL += "ON Project.ProjectID = EC.ControlID "
            End If

            ' Recurring contract types are matched by exact string. A project with SelectionFlag
            ' -1 is picked up whatever its contract type, as long as it is Active.
            strSQL += " WHERE  (ProjectConType = 'Recurring' OR ProjectConType = 'Recurring With Cap' OR ProjectConType = 'Recurring + Expense'  OR SelectionFlag = -1) AND (ProjectStatus = 'Active') AND "
            strSQL += strFilter  ' adds the rest of the where clause

            oDA = New OleDbDataAdapter(strSQL, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            If Session("giBR_SkipEmployeeControl") = False Then
                ' OleDb binds ? markers by position, not by name, so this must match the single ?
                ' in the join. The & "" turns a missing user ID into an empty string.
                oDA.SelectCommand.Parameters.AddWithValue("@EmployeeID", Session("gs_UserID") & "")
            End If
            oDA.Fill(oDS, "Temp")

            'skip the adding of Regular projects already added into the Bill grid
            'so,the numbering of rows for recurring projects should start from last row of Regular projects+1
            Dim iRow As Int16 = f_dtBR.Rows.Count
            For i As Integer = 0 To oDS.Tables("Temp").Rows.Count - 1
                'skip the adding of Regular projects already added into the Bill grid
                Dim row As DataRow = f_dtBR.NewRow
                With oDS.Tables("Temp").Rows(i)
                    Dim j As Integer
                    strPID = .Item("ProjectID") & ""
                    ' Only the first fiGridRowCount rows of f_dtBR are compared, trimmed and
                    ' case-insensitive. A match jumps to nxtRow with bSkipRecurring False, so the
                    ' project is not added even if flagged.
                    For j = 0 To fiGridRowCount - 1
                        If UCase(Trim(strPID)) = UCase(Trim(CType(f_dtBR.Rows(j).Item("ProjectID"), String))) Then _
                        GoTo nxtRow
                    Next

                    ' Every amount column starts at zero, so later arithmetic has a value even
                    ' when no transaction rows are found.
                    row("AmtBilled") = 0
                    row("AmtPaid") = 0
                    row("AmtOwed") = 0
                    row("Discount") = 0
                    row("Retainer") = 0
                    row("BillSched") = 0
                    row("RetPaid") = 0
                    row("RetApply") = 0
                    row("RetAvail") = 0
                    row("ServiceAmt") = 0
                    row("ExpAmt") = 0
                    row("ServiceTaxAmt") = 0
                    row("ExpTaxAmt") = 0
                    row("ProjJointFlag") = False  'Invc Consolidating
                    row("ServiceAmtBilledtoDate") = 0
                    row("Bill") = 0
                    row("BillSched") = False
                    row("VenServiceAmt") = 0
                    row("VenServiceTaxAmt") = 0
                    row("VenExpAmt") = 0
                    row("VenExpTaxAmt") = 0

                    If Not IsDBNull(.Item("DueDate")) Then
                        row("DueDate") = Format(.Item("DueDate"), "Short Date")
                    End If
                    ' The proposed invoice date is today, in short date form.
                    row("InvDate") = FormatDateTime(Now, DateFormat.ShortDate)
                    strFreq = .Item("ProjectBillSchedFreq") & ""
                    ' An empty billing frequency, including a null one, is treated as Monthly.
                    If strFreq = "" Then
                        strFreq = "Monthly"
                    End If

                    If Not IsDBNull(.Item("SelectionFlag")) Then
                        iFlag = .Item("SelectionFlag")
                    Else
                        iFlag = 0
                    End If
                    row("ProjectID") = strPID
                    row("ProjJointFlag") = .Item("Joint_Invoice")
                    row("Description") = .Item("ProjectName") & ""
                    row("ContractType") = .Item("ProjectConType") & ""
                    row("PO#") = .Item("ProjectPONum") & ""
                    If Not IsDBNull(.Item("TermID")) Then row("TermID") = .Item("TermID").ToString
                    If Not IsDBNull(.Item("CurrencyID")) Then row("CurrencyID") = .Item("CurrencyID").ToString
                    row("PercentComplete") = .Item("PercentComplete") & ""
                    ' An empty PercentComplete, including a null one, becomes 0.
                    If row("PercentComplete") = "" Then row("PercentComplete") = 0


                    ' ContractAmount is set only when ProjectConAmt is present; the cap check at
                    ' addRow reads it for Recurring With Cap projects.
                    If Not IsDBNull(.Item("ProjectConAmt")) Then row("ContractAmount") = CStr(CDbl(.Item("ProjectConAmt") & ""))

                    ' The & "" makes a null tax rate compare as empty, which stores a rate of 0.
                    If .Item("MainServiceTax") & "".Trim <> "" Then
                        row("MainServiceTax") = .Item("MainServiceTax")
                    Else
                        row("MainServiceTax") = 0
                    End If

                    If .Item("MainExpenseTax") & "".Trim <> "" Then
                        row("MainExpenseTax") = .Item("MainExpenseTax")
                    Else
                        row("MainExpenseTax") = 0
                    End If

                    row("AmtBillable") = 0
                    row("Hrs") = 0
                    row("Exp") = 0

                    If Not IsDBNull(.Item("ProjectBillSchedRecurrAmt")) Then
                        ' The recurring amount is one period's charge, rounded to the session's
                        ' No_Decimals places. The frequency logic below may multiply it.
                        row("AmtNextDue") = Math.Round(CDbl(.Item("ProjectBillSchedRecurrAmt")), Session("No_Decimals"))
                    Else
                        row("AmtNextDue") = 0
                    End If
                    row("ClientID") = .Item("ClientID") & ""
                    row("CliConID") = .Item("CliConID") & ""
                    row("ProjMgr") = .Item("EmployeeID") & ""

                    ' The counter advances before the frequency check, so a project skipped as not
                    ' due still uses up a number.
                    row("Row") = iRow ' Row number
                    iRow = iRow + 1

                    'Now that many projects have multiple transactions against them in the table
                    ' the ammount paid should be a sum and...
                    'Get the amount billed here
                    strSQL = "SELECT TransactionTable.ProjectID, Sum(TransactionTable.TransactionInvBillAmt)"
                    strSQL = strSQL & " AS SumOfTransactionInvBillAmt, Sum("
                    strSQL = strSQL & "TransactionPayAmtApplied) AS AmtPaid,SUM(TransactionTable.ServiceAmt) AS ServiceAmtBilledtoDate,SUM(TransactionTable.ExpAmt) AS ExpAmtBilledtoDate, "
                    strSQL = strSQL & " SUM(TransactionTable.ServiceTaxAmt) AS ServiceTaxAmtBilledtoDate, "
                    strSQL = strSQL & " SUM(TransactionTable.MainServiceTaxAmt) AS MSTBilledToDate, "
                    strSQL = strSQL & " SUM(TransactionTable.MainExpenseTaxAmt) AS METBilledToDate, "
                    strSQL = strSQL & " SUM(TransactionTable.ExpTaxAmt) AS ExpTaxAmtBilledToDate, "
                    strSQL = strSQL & " Sum(TransactionTable.InvRetainerAmtApplied) AS SumOfInvRetainerAmtApplied, "
                    strSQL = strSQL & " Sum(TransactionTable.ExtraAmount) AS ExtraAmountBilledToDate"
                    strSQL = strSQL & " From TransactionTable "
                    ' Only invoiced transactions count here, meaning TransactionInvNum is not '0';
                    ' rows with '0' are summed as retainer payments by the next query. GROUP BY
                    ' with HAVING on one project yields at most one row.
                    strSQL = strSQL & " WHERE TransactionTable.TransactionInvNum <> '0' GROUP BY TransactionTable.ProjectID"
                    strSQL = strSQL & " HAVING (((TransactionTable.ProjectID)= ?));"
                    oCmd.CommandText = strSQL
                    oCmd.Parameters.Clear()
                    oCmd.Parameters.AddWithValue("@ProjectID", strPID)
                    ' With no matching transactions the loop body never runs, so the zeros set
                    ' just below stand and AmtOwed stays 0.
                    oRd = oCmd.ExecuteReader
                    row("AmtBilled") = 0
                    row("AmtPaid") = 0
                    row("ServiceAmtBilledtoDate") = 0
                    row("ExpAmtBilledtoDate") = 0
                    While oRd.Read()
                        If Not IsDBNull(oRd.Item("sumoftransactionInvBillAmt")) Then row("AmtBilled") = CStr(oRd.Item("sumoftransactionInvBillAmt")) & ""
                        If Not IsDBNull(oRd.Item("AmtPaid")) Then row("AmtPaid") = oRd.Item("AmtPaid") & ""

                        If Not IsDBNull(oRd.Item("ServiceAmtBilledtoDate")) Then
                            row("ServiceAmtBilledtoDate") = CStr(CDec(oRd.Item("ServiceAmtBilledtoDate"))) & ""
                        End If
                        If Not IsDBNull(oRd.Item("ExpAmtBilledtoDate")) Then row("ExpAmtBilledtoDate") = CStr(CDec(oRd.Item("ExpAmtBilledtoDate"))) & ""
                        row("ServiceTaxAmtBilledtoDate") = 0
                        row("ExpTaxAmtBilledToDate") = 0
                        row("MSTBilledToDate") = 0
                        row("METBilledToDate") = 0
                        If Not IsDBNull(oRd.Item("ServiceTaxAmtBilledtoDate")) Then
                            row("ServiceTaxAmtBilledtoDate") = CStr(CDec(oRd.Item("ServiceTaxAmtBilledtoDate"))) & ""
                        End If
                        If Not IsDBNull(oRd.Item("ExpTaxAmtBilledToDate")) Then
                            row("ExpTaxAmtBilledToDate") = CStr(CDec(oRd.Item("ExpTaxAmtBilledToDate"))) & ""
                        End If
                        If Not IsDBNull(oRd.Item("MSTBilledToDate")) Then
                            row("MSTBilledToDate") = CStr(CDec(oRd.Item("MSTBilledToDate"))) & ""
                        End If
                        If Not IsDBNull(oRd.Item("METBilledToDate")) Then
                            row("METBilledToDate") = CStr(CDec(oRd.Item("METBilledToDate"))) & ""
                        End If
                        If Not IsDBNull(oRd.Item("sumofInvRetainerAmtApplied")) Then row("RetApply") = oRd.Item("sumofInvRetainerAmtApplied") & ""
                        ' Example: billed 1200 and paid 800 give AmtOwed 400.
                        row("AmtOwed") = CStr(CDec(row("AmtBilled")) - CDec(row("AmtPaid")))
                    End While
                    ' The reader is closed before the next query runs on the same command and
                    ' connection.
                    oRd.Close()
                    'Get the retainer paid here
                    strSQL = "SELECT  Sum(TransactionPayAmtApplied) AS RetPaid "
                    strSQL = strSQL & " From TransactionTable "
                    ' Payments on transactions whose TransactionInvNum is '0' are summed as
                    ' retainer received.
                    strSQL = strSQL & " WHERE TransactionTable.TransactionInvNum = '0' GROUP BY TransactionTable.ProjectID"
                    strSQL = strSQL & " HAVING (((TransactionTable.ProjectID)= ?));"
                    oCmd.CommandText = strSQL
                    oCmd.Parameters.Clear()
                    oCmd.Parameters.AddWithValue("@ProjectID", strPID)
                    oRd = oCmd.ExecuteReader
                    row("RetPaid") = 0
                    If oRd.Read() Then
                        row("RetPaid") = oRd.Item("RetPaid") & ""
                    End If
                    oRd.Close()
                    ' Available retainer is the amount received minus what invoices have already
                    ' applied; 500 paid and 200 applied leave 300.
                    row("RetAvail") = CStr(CDec(row("RetPaid")) - CDec(row("RetApply")))

                    strSQL = "SELECT Max(TransactionTable.InvoiceDate) AS TDate, TransactionTable.ProjectID"
                    ' The last billing date is the latest InvoiceDate among this project's
                    ' transactions with a positive billed amount.
                    strSQL = strSQL & " From TransactionTable Where (((TransactionTable.TransactionInvBillAmt) > 0))"
                    strSQL = strSQL & " GROUP BY TransactionTable.ProjectID HAVING (((TransactionTable.ProjectID)=?));"

                    ' Fill appends to an existing table, so clearing it keeps the previous
                    ' project's date from being read again.
                    If Not oDS.Tables("Reccurring") Is Nothing Then oDS.Tables("Reccurring").Clear()
                    ' The adapter from the project query is reused. Its parameters are cleared so
                    ' that only this project's ID is bound.
                    oDA.SelectCommand.CommandText = strSQL
                    oDA.SelectCommand.Parameters.Clear()
                    oDA.SelectCommand.Parameters.AddWithValue("@ProjectID", strPID)
                    oDA.Fill(oDS, "Reccurring")
                    ' If the project has never been billed, this loop has no rows and no frequency
                    ' check runs. The project is then added with one period's amount.
                    For admin As Integer = 0 To oDS.Tables("Reccurring").Rows.Count - 1
                        With oDS.Tables("Reccurring").Rows(admin)
                            If Not IsDBNull(.Item("TDate")) Then
                                ' iMonths counts full months elapsed, so Jan 31 to Feb 1
                                ' gives iMonths 0 with iDays 1.
                                iDays = DateDiff(DateInterval.Day, .Item("TDate"), Now())
                                iMonths = DateDiff(DateInterval.Month, .Item("TDate"), Now())
                                If DateAdd(DateInterval.Month, iMonths, CDate(.Item("TDate"))) > Now() Then iMonths = iMonths - 1
                                Dim iYear As Int16 = DateDiff(DateInterval.Year, .Item("TDate"), Now())
                            End If

                            ' Each case first skips the project when less than one period has
                            ' passed. Once at least two periods have passed, it multiplies the
                            ' amount by the number of whole periods; between one and two periods
                            ' the single-period amount is kept.
                            Select Case strFreq

                                Case "Weekly"


                                    If iDays < 7 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If


                                    If iDays > 14 Then
                                        ' Example: 20 days gives Int(20 / 7) = 2 weekly charges,
                                        ' while 10 days keeps one.
                                        row("AmtNextDue") = CStr(Int(iDays / 7) * CDec(row("AmtNextDue")))
                                    End If

                                Case "Biweekly"


                                    If iDays < 14 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If


                                    If iDays > 28 Then
                                        ' Example: 45 days gives Int(45 / 14) = 3 charges.
                                        row("AmtNextDue") = CStr(Int(iDays / 14) * CDec(row("AmtNextDue")))
                                    End If
                                ' Because iMonths counts full months, Jan 20 to Feb 5 (16 days,
                                ' iMonths 0) bills one period.
                                Case "Semimonthly"
                                    If iDays < 15 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If

                                    If iMonths >= 1 Then
                                        ' Each full month counts as two periods, so iMonths 3
                                        ' gives six charges.
                                        row("AmtNextDue") = CStr(Int(iMonths * 2) * CDec(row("AmtNextDue")))
                                    End If

                                Case "Monthly"
                                    If iMonths < 1 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If

                                    If iMonths >= 2 Then
                                        ' Example: iMonths 3 bills three monthly charges at once.
                                        row("AmtNextDue") = CStr(CInt(Int(iMonths)) * CDec(row("AmtNextDue")))
                                    End If

                                Case "Bimonthly"
                                    If iMonths < 2 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If

                                    If iMonths >= 4 Then
                                        ' Example: iMonths 5 gives Int(5 / 2) = 2 charges.
                                        row("AmtNextDue") = CStr(Int(iMonths / 2) * CDec(row("AmtNextDue")))
                                    End If

                                Case "Quarterly"
                                    If iMonths < 3 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If

                                    If iMonths >= 6 Then
                                        ' Example: iMonths 7 gives Int(7 / 3) = 2 quarterly
                                        ' charges.
                                        row("AmtNextDue") = CStr(Int(iMonths / 3) * CDec(row("AmtNextDue")))
                                    End If

                                Case "Semi-Annually"
                                    If iMonths < 6 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If

                                    If iMonths >= 12 Then
                                        ' Example: iMonths 13 gives Int(13 / 6) = 2 charges.
                                        row("AmtNextDue") = CStr(Int(iMonths / 6) * CDec(row("AmtNextDue")))
                                    End If

                                Case "Annually"
                                    If iMonths < 12 Then
                                        bSkipRecurring = True
                                        GoTo nxtRow
                                    End If

                                    If iMonths >= 24 Then
                                        ' Example: iMonths 30 gives Int(30 / 12) = 2 annual
                                        ' charges.
                                        row("AmtNextDue") = CStr(Int(iMonths / 12) * CDec(row("AmtNextDue")))
                                    End If
                                Case Else
                                    ' A frequency not listed above is treated as not due; only a
                                    ' project with SelectionFlag -1 gets past this, through
                                    ' nxtRow.
                                    bSkipRecurring = True
                                    GoTo nxtRow
                            End Select
                        End With
                    Next
                End With


addRow:
                ' Reached by falling through for a due project, or by the jump from nxtRow for a
                ' flagged one; either way the skip flag is cleared here.
                bSkipRecurring = False

                'Recurring With Cap: do not bill past the cap
                If row("ContractType") = "Recurring With Cap" Then
                    ' Example: a cap of 10000 with 9500 already billed cuts a 1000 charge to 500.
                    If CDec(row("AmtNextDue")) + CDec(row("AmtBilled")) > CDec(row("ContractAmount")) Then
                        row("AmtNextDue") = CStr(CDec(row("ContractAmount")) - CDec(row("AmtBilled")))
                    End If
                End If

                ' ServiceAmt is the base for main service tax. ServiceTaxAmt, ExpAmt and ExpTaxAmt
                ' are still 0 from the initialisation, so the expense tax works out to 0 here.
                row("ServiceAmt") = row("AmtNextDue")

                Dim decTmpST As Decimal = CDec(row("ServiceAmt")) + CDec(row("ServiceTaxAmt"))
                Dim decTmpET As Decimal = CDec(row("ExpAmt")) + CDec(row("ExpTaxAmt"))
                ' Tax rates are percentages: 1000 at a MainServiceTax of 5 gives 50, which makes
                ' AmtNextDue 1050.
                Dim strTaxM As String = CStr(CDec(CDbl(row("MainServiceTax")) / 100 * decTmpST))
                Dim strTaxE As String = CStr(CDec(CDbl(row("MainExpenseTax")) / 100 * decTmpET))

                ' A tax result smaller than one cent, positive or negative, is set to 0 before
                ' being added.
                If Math.Abs(CDbl(strTaxM)) < 0.01 Then
                    strTaxM = "0"
                End If

                If Math.Abs(CDbl(strTaxE)) < 0.01 Then
                    strTaxE = "0"
                End If

                row("AmtNextDue") = CStr(CDec(row("AmtNextDue")) + CDec(strTaxM) + CDec(strTaxE))
                row("AmtNextDue") = Math.Round(CDbl(row("AmtNextDue")), Session("No_Decimals"))
                row("ExpAmt") = Math.Round(CDbl(row("ExpAmt")), Session("No_Decimals"))
                row("ServiceAmt") = Math.Round(CDbl(row("ServiceAmt")), Session("No_Decimals"))
                ' FormatCurrency rounds the tax to No_Decimals places, and CDbl reads the
                ' formatted string back as a number.
                row("MainServiceTaxAmt") = CDbl(FormatCurrency(strTaxM, Session("No_Decimals")))
                row("MainExpenseTaxAmt") = CDbl(FormatCurrency(strTaxE, Session("No_Decimals")))

                ' fp_GetOtherValues receives the row after amounts and taxes are set and before
                ' the ceilings are applied.
                fp_GetOtherValues(row, strPID)

                Dim dMSTCeiling, dMETCeiling As Double
                dMSTCeiling = 0
                dMETCeiling = 0

                If txtMSTCeil.Text <> "" Then
                    ' An empty ceiling box leaves the ceiling at 0, which means no ceiling. The
                    ' text goes through gf_ConvertUSNumToGlobalDecimal before conversion.
                    dMSTCeiling = CType(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtMSTCeil.Text), Double)
                End If

                If txtMETCeil.Text <> "" Then
                    dMETCeiling = CType(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtMETCeil.Text), Double)
                End If

                If CDec(dMSTCeiling) > 0 Then
                    ' When the tax is over the ceiling, AmtNextDue drops by the excess; a tax of
                    ' 50 with a ceiling of 30 turns 1050 into 1030.
                    If Convert.ToDecimal(row("MainServiceTaxAmt")) > CDec(dMSTCeiling) Then
                        row("AmtNextDue") = ((Convert.ToDecimal(row("AmtNextDue")) - Convert.ToDecimal(row("MainServiceTaxAmt"))) + CDec(dMSTCeiling)).ToString
                        row("MainServiceTaxAmt") = dMSTCeiling
                    End If
                End If

                If CDec(dMETCeiling) > 0 Then
                    ' The same rule applies to main expense tax.
                    If Convert.ToDecimal(row("MainExpenseTaxAmt")) > CDec(dMETCeiling) Then
                        row("AmtNextDue") = ((Convert.ToDecimal(row("AmtNextDue")) - Convert.ToDecimal(row("MainExpenseTaxAmt"))) + CDec(dMETCeiling)).ToString
                        row("MainExpenseTaxAmt") = dMETCeiling
                    End If
                End If

                f_dtBR.Rows.Add(row)

nxtRow:
                ' A project skipped as not due, or one with an unknown frequency, is still added
                ' when its SelectionFlag is -1. It gets its single-period amount, because the skip
                ' happens before any multiplication.
                If iFlag = -1 And bSkipRecurring = True Then
                    bSkipRecurring = False
                    GoTo addRow
                End If
            Next
        Catch ex As Exception
            ' Any failure ends the whole loop, and rows already added to f_dtBR stay.
            fp_ExceptionHandler(ex)
        Finally
            ' Disposing the command does not close the shared session connection.
            oDS.Dispose()
            oDA.Dispose()
            oCmd.Dispose()
        End Try
    End Sub


#End Region

#End Region

End Class
