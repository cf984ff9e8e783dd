' Computes running totals for the current project's other invoices and writes them into the
' matching row of a caller-supplied table, reads a currency's multiplier and display format, and
' marks posted time and expense entries as billed to the current transaction. Data comes through
' the OLE DB connection held in Session("cnGlobal"), and the SQL dialect is chosen from
' Session("gs_DataProvider"). The marking routines set status 'L' entries to 'P' and stamp them
' with fg_CurrTransID. Those are the rows the work-in-progress sums in fp_CalcInvTotals select for
' the same transaction. The remaining handlers pass grid, refresh, detail and close events on to
' page helpers.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing.Color
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports Jayrock.Json

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each TransactionTable row of the project is either an invoice row (no PayID) or a payment
    ''' application row. Invoice rows feed the billed-to-date sums and the last-bill fields. Payment
    ''' rows are classified by the PayMethod of their Payment record. The totals are written into
    ''' the rsTrans2 row whose TransactionID equals transaction, and fb_flag is set only when that
    ''' row exists.
    ''' </summary>
    Private Sub fp_CalcInvTotals(ByRef transaction As System.Guid, ByRef project As String, ByRef rsTrans2 As DataTable)

        'PC #1414 03/08/2012
        Dim dsData As New DataSet
        ' One adapter is created for the Payment query and reused for the TransactionTable query
        ' through cmdData.
        Dim dacData As OleDb.OleDbDataAdapter = Nothing
        Dim cmdData As New OleDbCommand
        Dim foundPayment() As DataRow
        Dim foundRows2() As DataRow

        Try
            Dim rsTrans As DataTable

            Dim dblAmtBilledtoDate As Double = 0
            Dim dblAmtPaidtoDate As Double = 0
            Dim dblAmtWriteOfftoDate As Double = 0
            Dim dblAmtCreditedtoDate As Double = 0
            Dim dblAmtOwedtoDate As Double = 0
            Dim dblHoursWorked As Double = 0
            ' With Option Strict Off the 0 becomes the string "0"; the value is replaced by ""
            ' below before any use.
            Dim strDateLastBilled As String = 0
            Dim dblAmtLastBilled As Double = 0
            Dim dblAmtLastPayment As Double = 0
            ' Starts as "0", so on a date tie the first invoice number compared against it is
            ' taken whenever its upper-case text sorts at or after "0".
            Dim strLastTD As String = 0
            Dim dblTotRetAmt As Double = 0
            Dim dblTotWIPAmt As Double = 0
            Dim dblAmtServiceBilledtoDate As Double = 0
            Dim dblAmtExpBilledtoDate As Double = 0
            Dim dblAmtServiceTaxBilledtoDate As Double = 0
            Dim dblAmtMainServTaxBilledToDate As Double = 0
            Dim dblAmtMainExpTaxBilledToDate As Double = 0
            Dim dblAmtExpTaxBilledToDate As Double = 0

            cmdData.CommandType = CommandType.Text
            cmdData.Connection = Session("cnGlobal")

            Dim CurrPayId As System.Guid
            Dim rowPayId As System.Guid
            Dim strCurPayId As String

            Dim hoursbilledtodate As Double
            Dim sSQL As String
            ' strTrans1 defaults to "5", a code counted as paid, and keeps the last looked-up
            ' method between rows.
            Dim curPayMeth As Integer = -1
            Dim strTrans1 As String = "5"
            strLastTD = 0
            Dim strCurTD As String
            Dim lastPayDate As String
            Dim lastTDdate As String
            Dim strTrans As String

            ' 1/1/1800 is earlier than any real invoice or payment date, so the first matching row
            ' always replaces it.
            lastPayDate = "1/1/1800"
            lastTDdate = "1/1/1800"
            strDateLastBilled = ""

            'GET ALL INVOICES EXCEPT THIS ONE

            sSQL = "SELECT PayID, PayMethod, PayDate FROM Payment;"
            dacData = New OleDb.OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))
            ' All payments are loaded once and then searched in memory per PayID, instead of
            ' running one query per transaction row.
            dacData.Fill(dsData, "Payment")

            sSQL = "SELECT * FROM TransactionTable"

            sSQL = sSQL & " WHERE ProjectID = ? And "
            ' Excludes the transaction being invoiced and rows whose invoice number is '0', so the
            ' totals describe only the project's other invoices.
            sSQL = sSQL & "(TransactionID <> '{" & transaction.ToString & "}') And TransactionInvNum <> '0';"

            'OPEN TRANSACTION RECORDSET BASED ON TRANSID
            cmdData.CommandText = sSQL
            ' OLE DB binds '?' placeholders by position, not by name. A Nothing project is sent as
            ' an empty string, which matches no real ProjectID.
            cmdData.Parameters.AddWithValue("@ProjectID", If(project, ""))
            dacData.SelectCommand = cmdData
            dacData.Fill(dsData, "Trans")
            ' Clearing the parameters lets the same command run the later scalar queries, which
            ' have no placeholder.
            cmdData.Parameters.Clear()
            rsTrans = dsData.Tables("Trans")
            For k As Integer = 0 To dsData.Tables("Trans").Rows.Count - 1
                strCurPayId = ""
                ' A null PayID leaves strCurPayId empty, which routes the row to the invoice
                ' branch.
                If Not IsDBNull(rsTrans.Rows(k)("PayID")) Then
                    rowPayId = rsTrans.Rows(k)("PayID")
                    strCurPayId = rowPayId.ToString
                End If
                Select Case strCurPayId

                    Case "", "0"  'WHEN NO PAYMENT MADE

                        strTrans = CStr(rsTrans.Rows(k)("TransactionInvBillAmt") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblAmtBilledtoDate += CDbl(strTrans)

                        strTrans = CStr(rsTrans.Rows(k)("ServiceAmt") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblAmtServiceBilledtoDate += CDbl(strTrans)

                        strTrans = CStr(rsTrans.Rows(k)("ExpAmt") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblAmtExpBilledtoDate += CDbl(strTrans)

                        strTrans = CStr(rsTrans.Rows(k)("ServiceTaxAmt") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblAmtServiceTaxBilledtoDate += CDbl(strTrans)

                        strTrans = CStr(rsTrans.Rows(k)("MainServiceTaxAmt") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblAmtMainServTaxBilledToDate += CDbl(strTrans)

                        strTrans = CStr(rsTrans.Rows(k)("MainExpenseTaxAmt") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblAmtMainExpTaxBilledToDate += CDbl(strTrans)

                        strTrans = CStr(rsTrans.Rows(k)("ExpTaxAmt") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblAmtExpTaxBilledToDate += CDbl(strTrans)

                        ' The row becomes the last bill if its InvoiceDate is later, or if the
                        ' date text is equal and its invoice number sorts at or after the current
                        ' one. Example: two invoices dated 3/1 numbered "A10" then "A9" leave
                        ' "A9", because the comparison is textual.
                        If CDate(lastTDdate) < dsData.Tables("Trans").Rows(k)("InvoiceDate") Or (lastTDdate = CStr(dsData.Tables("Trans").Rows(k)("InvoiceDate")) And UCase(strLastTD) <= UCase(dsData.Tables("Trans").Rows(k)("TransactionInvNum"))) Then
                            strLastTD = rsTrans.Rows(k)("TransactionInvNum")
                            lastTDdate = rsTrans.Rows(k)("InvoiceDate") 'Last date billed, 10/20/00
                            ' The billed amount replaces the previous last amount rather than
                            ' adding to it, so only the latest invoice's total is kept.
                            strTrans = CStr(rsTrans.Rows(k)("TransactionInvBillAmt")) & "" 'Amt of last Trans 11/07/03
                            If strTrans = "" Then strTrans = "0"
                            dblAmtLastBilled = CDbl(strTrans)
                            strDateLastBilled = lastTDdate
                        End If

                    Case Else
                        'PAYMENT MADE
                        strTrans = CStr(rsTrans.Rows(k)("InvRetainerAmtApplied") & "")
                        If strTrans = "" Then strTrans = "0"
                        dblTotRetAmt += CDbl(strTrans)

                        ' CurrPayId starts as Guid.Empty, so the first payment row always triggers
                        ' a lookup. Later rows with the same PayID as the previous lookup reuse
                        ' its method and date.
                        If Not CurrPayId.Equals(rsTrans.Rows(k)("PayID")) Then
                            'BUG # 1294 13 SEPT 2011
                            CurrPayId = rsTrans.Rows(k)("PayID")
                            foundPayment = dsData.Tables("Payment").Select("PayID = '" & CurrPayId.ToString & "'")
                            ' If the PayID has no Payment record, strTrans1 and strCurTD keep the
                            ' values from the previous payment.
                            If foundPayment.Length > 0 Then
                                strTrans1 = CStr(foundPayment(0)("PayMethod") & "")
                                If strTrans1 = "" Then strTrans1 = "5"
                                strCurTD = foundPayment(0)("PayDate")
                            End If
                        End If

                        ' Uses <=, so among rows with the same latest pay date the last one read
                        ' supplies dblAmtLastPayment. That value is a single row's applied amount,
                        ' not a sum per payment.
                        If CDate(lastPayDate) <= CDate(strCurTD) Then
                            lastPayDate = strCurTD
                            CurrPayId = rsTrans.Rows(k)("PayID")
                            dblAmtLastPayment = rsTrans.Rows(k)("TransactionPayAmtApplied")
                        End If
                        strTrans = CStr(rsTrans.Rows(k)("TransactionPayAmtApplied") & "") 'CHANGE TO EXCLUDE ALL RET PMTS    9/9/98
                        If strTrans = "" Then strTrans = "0"
                        ' Codes 1, 2, 5, 7, 8, 9, A and 6 add to paid, 3 to credited and 4 to
                        ' written off. Any other code adds to no total, although its retainer
                        ' amount was already counted above.
                        Select Case strTrans1
                            Case "1", "2", "5", "7", "8", "9", "A" 'Case 1, 2, 5, "7" = "J", 8 = "L", 9 = "M", A = "N" INCLUDED IN AMTPAID - 08/24/09

                                dblAmtPaidtoDate += CDbl(strTrans)

                            Case "3"
                                'NOTE: CREDITS ARE NEGATIVE AMOUNTS ON DESKTOP, BUT POSITIVE IN WEB

                                dblAmtCreditedtoDate += CDbl(strTrans)

                            Case "4"
                                'WRITE OFFS ARE NEGATIVE AMOUNTS ON DESKTOP, BUT POSITIVE IN WEB

                                dblAmtWriteOfftoDate += CDbl(strTrans)

                            Case "6"
                                dblAmtPaidtoDate += CDbl(strTrans) 'RETAINER AMTS   10/8/98

                        End Select
                End Select

            Next

            rsTrans = Nothing
            ' Example: billed 1000, paid 600, credited 50 and written off 25 gives 1000 - 675 =
            ' 325 owed. Credits and write-offs are stored as positive values here, so they are
            ' subtracted.
            dblAmtOwedtoDate = dblAmtBilledtoDate - (dblAmtPaidtoDate + dblAmtCreditedtoDate + dblAmtWriteOfftoDate)

            'adding + dblAmtCreditedtoDate + dblAmtWriteOfftoDate for only showing the amount owed
            'Add Time Not Yet Billed 

            sSQL = "SELECT Sum(TimeEntry.TEHours) AS SumOfTEHours "
            sSQL = sSQL & "From Timeentry "
            sSQL = sSQL & "WHERE (((TimeEntry.TransactionID)= '" & transaction.ToString & "') AND "
            sSQL = sSQL & "((TimeEntry.TEBillStatus)='" & "P" & "'));"

            cmdData.CommandText = sSQL
            ' SUM returns DBNull when no time entry matches, in which case hoursbilledtodate keeps
            ' its initial 0. The second ExecuteScalar call fetches the value that is actually
            ' used.
            If Not IsDBNull(cmdData.ExecuteScalar) Then 'IF THERE IS ANY TIME ON THE TRANSACTION FOR PROJECT
                hoursbilledtodate = cmdData.ExecuteScalar
            End If

            dblHoursWorked = 0
            ' hoursbilledtodate is a Double, so the test sees a number and dblHoursWorked simply
            ' takes it, which is 0 when the sum was null.
            If Not IsDBNull(hoursbilledtodate) Then 'IF THERE HAS BEEN A BILLING ON THIS TRANSACTION
                dblHoursWorked = hoursbilledtodate
            Else 'IF NOT ANY BILLING
                dblHoursWorked = 0
            End If


            'Add Time Not Yet Billed Amount

            sSQL = "SELECT Sum(TEHours*TEBillRate) AS AmtBillabletoDate "
            sSQL = sSQL & "From TimeEntry "
            sSQL = sSQL & "WHERE (((TimeEntry.TransactionID)= '" & transaction.ToString & "') AND "
            sSQL = sSQL & "((TimeEntry.TEBillStatus)='" & "P" & "'));"

            'Adding time charge to time kept rsTrans

            cmdData.CommandText = sSQL
            If Not IsDBNull(cmdData.ExecuteScalar) Then 'IF THERE IS ANY TIME ON THE TRANSACTION FOR PROJECT
                hoursbilledtodate = cmdData.ExecuteScalar()
                dblTotWIPAmt = hoursbilledtodate
            Else 'IF NOT ANY BILLING
                dblTotWIPAmt = 0
            End If
            'ADD EXPENSES NOT YET BILLED

            sSQL = "SELECT Sum(ELChgAmt) AS AmtBillabletoDate "
            sSQL = sSQL & "From ExpenseLog "
            sSQL = sSQL & "WHERE (((ExpenseLog.TransactionID)= '" & transaction.ToString & "') AND "
            sSQL = sSQL & "((ExpenseLog.ElBilled)='" & "P" & "'));"
            cmdData.CommandText = sSQL

            ' With no pending expenses the time amount stands alone, since dblTotWIPAmt is only
            ' added to here.
            If Not IsDBNull(cmdData.ExecuteScalar) Then 'IF THERE IS ANY TIME ON THE TRANSACTION FOR PROJECT
                hoursbilledtodate = cmdData.ExecuteScalar()
                dblTotWIPAmt += hoursbilledtodate
            End If

            ' Only the first matching row is updated. Without a match nothing is written and
            ' fb_flag is left unchanged.
            foundRows2 = rsTrans2.Select("TransactionID = '" & transaction.ToString & "'")
            If foundRows2.Length > 0 Then
                foundRows2(0)("calcAmtBilledtoDate") = dblAmtBilledtoDate
                foundRows2(0)("calcAmtPaidtoDate") = dblAmtPaidtoDate
                foundRows2(0)("calcAmtCreditedtoDate") = dblAmtCreditedtoDate
                foundRows2(0)("calcAmtWriteOfftoDate") = dblAmtWriteOfftoDate
                foundRows2(0)("calcAmtOwedToDate") = dblAmtOwedtoDate
                foundRows2(0)("calcHoursWorked") = dblHoursWorked
                foundRows2(0)("calcLastBillAmt") = dblAmtLastBilled
                foundRows2(0)("calcLastBillPayAmt") = dblAmtLastPayment

                'Showing previous invoice date for open invoice was giving an error.
                '         if previous transaction, found a dupchk print, else, leave empty
                If Not strDateLastBilled = "" Then foundRows2(0)("calcLastBillDate") = CDate(strDateLastBilled)

                foundRows2(0)("calcTotRetAmtApplied") = dblTotRetAmt
                foundRows2(0)("calcLastBillInvNum") = strLastTD
                foundRows2(0)("calcServiceAmtBilledtoDate") = dblAmtServiceBilledtoDate
                foundRows2(0)("calcExpAmtBilledtoDate") = dblAmtExpBilledtoDate
                foundRows2(0)("calcServiceTaxAmtBilledtoDate") = dblAmtServiceTaxBilledtoDate
                foundRows2(0)("calcMSTBilledToDate") = dblAmtMainServTaxBilledToDate
                foundRows2(0)("calcMETBilledToDate") = dblAmtMainExpTaxBilledToDate
                foundRows2(0)("calcExpTaxAmtBilledToDate") = dblAmtExpTaxBilledToDate
                fb_flag = True
            End If

        Catch ex As Exception
            ' Any exception ends the sub without rethrowing. The rsTrans2 row may then be
            ' untouched or only partly written, depending on where the error occurred.
            Exit Sub
        Finally
            foundPayment = Nothing
            foundRows2 = Nothing
            dsData.Dispose()
            dacData.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the currency's multiplier and a format string of the form symbol|separator|decimal,
    ''' falling back to 1 and "$|,|." when the ID is blank or not found.
    ''' </summary>
    Private Sub fp_subGetCurMF(ByVal guidCurID As String, ByRef sngCurMultiplier As Single, ByRef strCurFormat As String)
        'NOTE: sngCurMultiplier is a BYREF variable meaning that if you change it
        '      within the sub the variable (the current multiplier) in the calling
        '      procedure will automatically change

        Dim cmCurVal As OleDbCommand
        Dim rsCurVal As OleDbDataReader 'RecordSet
        Dim sSQL As String

        '*** GET CURRENCY MULTIPLIER AND CURRENCY SYMBOL VARIABLES
        If Not guidCurID.ToString.Trim = "" Then

            ' The SQL provider gets the GUID as a quoted, braced string, while other providers get
            ' the braced value without quotes.
            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    sSQL = "SELECT CurrentMultiplier, CurrencySymbol, SeparatorChar, DecimalChar" & " " & _
                           "FROM CurrencyMultiplier" & " " & _
                           "WHERE CurrencyID = '{" & guidCurID.ToString & "}'"
                Case Else
                    sSQL = "SELECT CurrentMultiplier, CurrencySymbol, SeparatorChar, DecimalChar" & " " & _
                           "FROM CurrencyMultiplier" & " " & _
                           "WHERE CurrencyID = {" & guidCurID.ToString & "}"
            End Select

            '*** OPEN CurrMF RECORD
            cmCurVal = New OleDbCommand(sSQL, Session("cnGlobal"))
            rsCurVal = cmCurVal.ExecuteReader()

            '*** GET VALUES FROM CurrMF RECORD
            If rsCurVal.HasRows Then
                Dim strTmp As String = ""
                ' If several rows match, the last row read determines both output values.
                Do While rsCurVal.Read()
                    ' A null multiplier becomes 1. Example: a blank symbol with separator "." and
                    ' decimal "," produces "$|.|,".
                    sngCurMultiplier = IIf(IsDBNull(rsCurVal("CurrentMultiplier")), 1, rsCurVal("CurrentMultiplier"))
                    strTmp = IIf((rsCurVal("CurrencySymbol") & "") = "", "$", rsCurVal("CurrencySymbol")) & "|"
                    strTmp = strTmp & IIf((rsCurVal("SeparatorChar") & "") = "", ",", rsCurVal("SeparatorChar")) & "|"
                    strTmp = strTmp & IIf((rsCurVal("DecimalChar") & "") = "", ".", rsCurVal("DecimalChar"))
                    strCurFormat = strTmp
                Loop
            Else
                sngCurMultiplier = 1
                strCurFormat = "$|,|."
            End If
            rsCurVal.Close()
        Else
            sngCurMultiplier = 1
            strCurFormat = "$|,|."
        End If
    End Sub

    ''' <summary>
    ''' Sets time entries of the project in txtProjectID that have status 'L' and TEPosted = -1 to
    ''' status 'P', and assigns them to fg_CurrTransID. This makes them count as pending time for
    ''' that transaction in fp_CalcInvTotals.
    ''' </summary>
    Private Sub fp_TEProcessedForB()
        ' After an error, the command is disposed and the error is raised to the caller.
        On Error GoTo 999

        Dim cmdTmp As OleDbCommand
        Dim strSQL As String

        cmdTmp = New OleDbCommand

        Select Case UCase(Session("gs_DataProvider"))
            Case "SQL" 'UPDATE TimeEntry TABLE
                strSQL = "UPDATE TimeEntry SET TEBillStatus = 'P', "
                strSQL = strSQL & " TransactionID = '" & fg_CurrTransID.ToString & "'"
                strSQL = strSQL & " WHERE (TEBillStatus='" & "L' AND "
                strSQL = strSQL & " ProjectID= ?) AND "
                strSQL = strSQL & " TEPosted=-1;"
            Case Else
                strSQL = "UPDATE TimeEntry AS TE SET TE.TEBillStatus = 'P', "
                strSQL = strSQL & " TE.TransactionID = '" & fg_CurrTransID.ToString & "'"
                strSQL = strSQL & " WHERE (TE.TEBillStatus='" & "L' AND "
                strSQL = strSQL & " TE.ProjectID= ?) AND "
                strSQL = strSQL & " TE.TEPosted=-1;"
        End Select

        cmdTmp.CommandType = CommandType.Text
        cmdTmp.Connection = Session("cnGlobal")
        cmdTmp.CommandText = strSQL
        ' The trimmed project ID fills the single '?' placeholder; the transaction ID is written
        ' directly into the statement text.
        cmdTmp.Parameters.AddWithValue("@ProjectID", Trim(txtProjectID.Text.Trim))
        cmdTmp.ExecuteNonQuery()

        cmdTmp.Dispose()
        cmdTmp = Nothing

        Exit Sub
999:
        cmdTmp.Dispose()
        cmdTmp = Nothing
        ' Err.GetException() is attached as the inner exception, so the caller still sees the
        ' underlying error next to the message.
        Throw New Exception("An error has occurred in frmManInv fp_TEProecessedForB. Error: " & ErrorToString() & ", Error #: " & Err.Number, Err.GetException())
    End Sub

    ''' <summary>
    ''' Applies the same 'L' to 'P' move to ExpenseLog for the current project and stamps
    ''' fg_CurrTransID, but accepts a posted flag of either -1 or 1.
    ''' </summary>
    Private Sub fp_ExpProcessedForB()
        Dim cmd As New OleDbCommand
        Dim sSQL As String

        Try

            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL" 'UPDATE ExpenseLog
                    sSQL = "UPDATE ExpenseLog SET ELBilled = 'P', "
                    sSQL = sSQL & "TransactionID = '" & fg_CurrTransID.ToString & "'"
                    sSQL = sSQL & " WHERE (((ELBilled)='" & "L') AND "
                    sSQL = sSQL & "((ProjectID) = ?) And "
                    ' Concatenation produces the literal text =-1 and = 1, so both spellings of a
                    ' posted flag are matched.
                    sSQL = sSQL & "((ELPosted) =" & -1 & "  or (ELPosted) = " & 1 & "));"
                Case Else
                    sSQL = "UPDATE ExpenseLog AS EL SET EL.ELBilled = 'P', "
                    sSQL = sSQL & "EL.TransactionID = '" & fg_CurrTransID.ToString & "'"
                    sSQL = sSQL & " WHERE (((EL.ELBilled)='" & "L') AND "
                    sSQL = sSQL & "((EL.ProjectID) = ?) And "
                    ' For non-SQL providers True is concatenated as its text form inside the
                    ' statement.
                    sSQL = sSQL & "((EL.ELPosted)=" & True & " OR (EL.ELPosted)=" & 1 & " ));"
            End Select

            'added for the SQL provider 07/09/08
            cmd.Connection = Session("cnGlobal")
            cmd.CommandType = CommandType.Text
            cmd.CommandText = sSQL
            cmd.Parameters.AddWithValue("@ProjectID", Trim(txtProjectID.Text.Trim))
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Throw rethrows with the original stack; the Finally block still disposes the
            ' command.
            Throw
        Finally
            'DEALLOCATE MEMORY
            cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The image button and the link below both reload through AutoFill, so they behave the same.
    ''' </summary>
    Protected Sub cmdRefreshTE_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefreshTE.Click
        AutoFill()
    End Sub

    Protected Sub lnkRefreshTE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefreshTE.Click
        AutoFill()
    End Sub

    Private Sub grdManaulInv_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdManualInv.SortCommand

        Try
            ' The sort expression is stored before repopulating, so fp_PopulateManualInvoiceGrid
            ' picks it up while staying on the current page.
            sortField = e.SortExpression
            fp_PopulateManualInvoiceGrid(grdManualInv.CurrentPageIndex, False)

            '06/13/2003 - Resets select item to none selected after new sort is selected
            Me.grdManualInv.SelectedIndex = -1

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' A new page size reloads the grid from page 0. Any exception here is swallowed, leaving the
    ''' grid as it was.
    ''' </summary>
    Protected Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        Try
            fp_PopulateManualInvoiceGrid(0, False)

            '06/13/2003 - Resets select item to none selected after new number of rows per page is selected
            Me.grdManualInv.SelectedIndex = -1

        Catch ex As Exception

        End Try

    End Sub

    Protected Sub txtProjectID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectID.TextChanged
        Try
            ' Runs before the project lookup, so the available retainer is refreshed even when the
            ' typed ID matches no cached project.
            fp_ShowAvailableRetainer()
            Dim foundRows() As DataRow
            Dim dtNew As DataTable = Session("MInvdtProject")

            ' The lookup uses the project table cached in the session as "MInvdtProject". If
            ' nothing matches, the client info and the processed counters keep their old values.
            foundRows = dtNew.Select("ProjectID = '" & Replace(Trim(txtProjectID.Text), "'", "''") & "'")
            If foundRows.Length > 0 Then
                fp_GetClientInfo(Trim(foundRows(0)("ClientID")), "")
                ' The processed-entry counters restart for the newly selected project.
                fi_CurrTEProcessed = 0
                fi_CurrExpProcessed = 0
                fs_CurrClientID = Trim(foundRows(0)("ClientID"))
                fs_CurrCliConID = foundRows(0)("CliConID") & ""
                fp_PopulateComboitems()
            End If


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Toggling the filters starts a fresh manual invoice through fp_NewMInvoice.
    ''' </summary>
    Protected Sub chkFilters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        fp_NewMInvoice()
    End Sub

    ''' <summary>
    ''' The link and image-button versions of the time-detail and expense-detail commands call the
    ''' same helpers, so each pair stays in step.
    ''' </summary>
    Protected Sub lnkTD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkTD.Click
        fp_TD_Click()
    End Sub

    Protected Sub cmdTD_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdTD.Click
        fp_TD_Click()
    End Sub

    Protected Sub cmdExpDetails_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdExpDetails.Click
        fp_ED_Click()
    End Sub

    Protected Sub lnkExpDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkExpDetails.Click
        fp_ED_Click()
    End Sub

    Protected Sub Page_PreLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreLoad

    End Sub

    ''' <summary>
    ''' Control attributes are added at PreRender, after all event handlers have run, so they apply
    ''' to the controls as finally rendered.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        fp_AddControlAttributes()
    End Sub

    ''' <summary>
    ''' Turning off scroll-position maintenance keeps the closing postback from restoring the old
    ''' position. The registered script then calls LogoutNavigator in the browser.
    ''' </summary>
    Protected Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        MaintainScrollPositionOnPostBack = False

        'Added for Logout
        ' To implement log out on desktop events
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub

End Class
