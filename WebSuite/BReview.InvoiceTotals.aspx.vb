' Handles the invoice-processing side of the bill review page: it checks the user's grid and
' textbox input, hands the chosen bills to fp_ProcessBills, then rebuilds the grid through
' fp_GenerateBills. f_proUpdateLastInvNum takes the numbers out of invoice strings and moves
' forward the braced counter kept in Session("LastInvNum"). fp_CalcInvTotals totals a project's
' other invoiced transactions, plus this transaction's time and expense entries, into one
' TransactionTable row. Small helpers read and write named controls inside gridBR rows, and the
' detail views redirect after saving display settings. The methods share gridBR, fs_JointInvNo and
' session keys such as cnGlobal, LastInvNum and BR_ENTRIES_UPDATED.
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Web.Mail
Imports System.Math


Partial Public Class BReview
    Inherits System.Web.UI.Page

    '*
    '*
    '*     BillRev Procedure area
    '*
    '*
    Private Sub f_proUpdateLastInvNum(ByVal strInv() As String)
        ' Finds the largest number held in the given invoice strings and raises the braced counter
        ' in Session("LastInvNum") to it, keeping the counter's zero-padded width; the result is
        ' saved through gp_UpdateInvoiceNum and shown in lblInvNum. lNumInv holds one extracted
        ' value per input entry.
        Dim lNumInv(strInv.GetUpperBound(0)) As Long
        Dim iStr As Integer
        Dim iLen As Integer
        Dim bNotNumeric As Boolean
        Dim lLenNum As Integer
        Dim lval As Integer
        Dim lMidNum As Integer
        Dim lStartNum As Integer
        Dim lEndNum As Integer
        Dim i As Integer
        Dim lNum As Long
        Dim ex As Exception
        Dim sLeft As String
        Dim sNum As String
        Dim sRight As String
        Dim strInvNum As String

        Try
            For iStr = 0 To strInv.GetUpperBound(0)
                bNotNumeric = False

                ' A string counts as fully numeric only if every character is an ASCII digit
                ' (codes 48 to 57), so a sign, space or decimal point sends it to the extraction
                ' branch.
                For iLen = 0 To strInv(iStr).Length - 1
                    lval = Asc(strInv(iStr).Substring(iLen, 1))
                    If lval < 48 Or lval > 57 Then
                        bNotNumeric = True
                        Exit For
                    End If
                Next iLen

                If bNotNumeric = False Then
                    ' The "0" prefix lets an empty string, which passes the digit check, convert
                    ' to 0.
                    lNumInv(iStr) = Convert.ToInt64("0" & strInv(iStr).Trim)
                Else
                    'Determine The start of the number
                    lMidNum = (strInv(iStr).Length - 1) / 2
                    ' lMidNum comes from floating division rounded to Integer, so the search
                    ' starts at or beside the middle character; a digit run that does not cover
                    ' that position is not found.
                    lStartNum = -1
                    '--- decrement from here to the start
                    For i = lMidNum To 0 Step -1
                        lval = Asc(strInv(iStr).Substring(i, 1))
                        If lval < 48 Or lval > 57 Then
                            lStartNum = i
                            Exit For
                        End If
                    Next i

                    'Determine the END of the number
                    lEndNum = 0
                    ' Walks right to the first non-digit; lEndNum stays 0 when the digits run to
                    ' the end, and the check below turns that into the string length.
                    For i = lMidNum To strInv(iStr).Length - 1
                        lval = Asc(strInv(iStr).Substring(i, 1))
                        If lval < 48 Or lval > 57 Then
                            lEndNum = i
                            Exit For
                        End If
                    Next i

                    ' For "AB-1234" (length 7) the middle index 3 is '1': the left scan stops at
                    ' '-' at index 2 so the start becomes 3, the right scan finds no non-digit so
                    ' lEndNum 0 becomes 7, and Substring(3, 4) gives 1234.
                    lStartNum = lStartNum + 1
                    '--- fix the count here
                    If lEndNum < lStartNum Then lEndNum = strInv(iStr).Length
                    If lEndNum < lStartNum Then
                        lNumInv(iStr) = 0
                    Else
                        Try
                            ' If the middle character is itself a non-digit, both scans stop on
                            ' it, the start moves past it and the end becomes the string length,
                            ' so the rest of the string is tried; any conversion failure gives 0.
                            lNumInv(iStr) = Convert.ToInt64(strInv(iStr).Substring(lStartNum, lEndNum - lStartNum))
                        Catch ex
                            lNumInv(iStr) = 0
                        End Try
                    End If
                End If
            Next iStr

            '--- determine Highest Charge
            '--- set a MAXIMUM value
            lNum = lNumInv(0)
            ' Keeps the maximum; lNum starts from element 0, so an empty strInv raises before this
            ' loop and ends in fp_ExceptionHandler.
            For i = 0 To lNumInv.GetUpperBound(0)
                If lNum < lNumInv(i) Then lNum = lNumInv(i)
            Next i

            '----------------------------------------------
            '--- if LastInvNum is like this ==> XXXX{000000}XXXX
            '--- we need to increment the next invoice number to this 
            '--- lLastNum = 000019 ==> go to next 20
            '----------------------------------------------
            iStr = Session("LastInvNum").IndexOf("{")
            ' Splits LastInvNum into the text before "{", the digits between the braces and the
            ' text after "}"; the closing brace is searched from the opening one, so a "}" earlier
            ' in the prefix is ignored.
            If iStr > -1 Then
                lLenNum = Session("LastInvNum").IndexOf("}", iStr)

                If lLenNum > 0 And lLenNum > iStr Then
                    sLeft = Session("LastInvNum").Substring(0, iStr)
                    sNum = Session("LastInvNum").Substring(iStr + 1, lLenNum - iStr - 1)
                    sRight = Session("LastInvNum").Substring(lLenNum + 1)
                End If
            End If

            ' The counter only moves forward: a higher extracted number is left-padded with zeros
            ' to the stored width, so sNum "000019" and lNum 25 give 4 zeros and "{000025}". A
            ' number with more digits than sNum gives a negative pad count, so no zeros are added
            ' and the width grows.
            If lNum > CLng(sNum) Then
                strInvNum = ""
                iStr = sNum.Length - System.Convert.ToString(lNum).Length
                For iLen = 0 To iStr - 1
                    strInvNum = strInvNum + "0"
                Next iLen
                strInvNum = sLeft & "{" & strInvNum & CStr(lNum) & "}" & sRight
            Else
                ' Otherwise the stored counter is written back unchanged, braces included.
                strInvNum = sLeft & "{" & sNum & "}" & sRight
            End If

            '--- update LastInvNum field
            Call gp_UpdateInvoiceNum(Session, "INV", strInvNum)

            ' Shows the session value as it stands after the update call, with the braces removed,
            ' so "INV{000025}" appears as INV000025.
            lblInvNum.Text = Replace(Replace(Session("LastInvNum"), "{", ""), "}", "")

        Catch exc As Exception
            Call fp_ExceptionHandler(exc)
        End Try

    End Sub
    ''' <summary>
    ''' Recomputes running totals for one transaction from the project's other invoiced transactions
    ''' and from this transaction's time and expense entries, then writes them into that
    ''' transaction's TransactionTable row through daTransaction. The adapter's SelectCommand text
    ''' is replaced twice, so the caller is left with the single-row query, and Update needs the
    ''' passed adapter to be able to write TransactionTable.
    ''' </summary>
    Private Sub fp_CalcInvTotals(ByRef transactionID As System.Guid, ByRef daTransaction As OleDb.OleDbDataAdapter, ByVal projectID As String)
        Dim drPay() As DataRow
        Dim cmd As New OleDb.OleDbCommand
        Dim sqlStmt As String = String.Empty
        Dim dtOtherTrans As New DataTable
        Dim dtPayment As New DataTable
        Dim dtForCalc As New DataTable
        Dim calcPayID As System.Guid
        Try
            Dim sTemp As String = String.Empty
            Dim calcAmtBilledtoDate As Double = 0
            Dim calcAmtPaidtoDate As Double = 0
            Dim calcAmtCreditedtoDate As Double = 0
            Dim calcAmtWriteOfftoDate As Double = 0
            Dim calcAmtOwedToDate As Double = 0
            Dim calcHoursWorked As Double = 0
            Dim calcLastBillAmt As Double = 0
            Dim calcLastBillPayAmt As Double = 0
            Dim calcLastBillDate As String = CStr(0)
            Dim calcTotRetAmtApplied As Double = 0
            Dim calcAmtBillabletoDate As Double = 0
            Dim calcLastBillInvNum As String = CStr(0)
            Dim calcCurrPayMethod As String = String.Empty
            Dim calcLastPayDate As String = String.Empty
            Dim calcCurrPayDate As String = String.Empty
            Dim calcPayIDRet As String = String.Empty
            Dim calcPayDate As String = String.Empty
            Dim tblIdx As Integer = -1

            'Init Variables
            calcCurrPayMethod = "5"                            'Write OFF
            calcLastBillInvNum = CStr(0)
            ' The 1/1/1800 start dates mean that any later InvoiceDate or PayDate replaces them on
            ' the first comparison below.
            calcLastPayDate = "1/1/1800"
            calcCurrPayDate = "1/1/1800"
            calcLastBillDate = ""

            sqlStmt = "SELECT PayID, PayMethod, PayDate FROM Payment;"
            Dim daTemp As New OleDb.OleDbDataAdapter(sqlStmt, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            ' A failed payment load is swallowed and leaves dtPayment empty; paid rows then keep
            ' the previous method and date, which start as method 5 with no date.
            Try
                daTemp.Fill(dtPayment)
            Catch ex As Exception
            Finally
                daTemp.Dispose()
            End Try
            '----------------------------------------------------------------------
            ' Get the other transactions for the Client/Project/Phase.
            '----------------------------------------------------------------------
            sqlStmt = "SELECT * FROM TransactionTable"
            ' The project ID has its single quotes doubled before it goes into the literal. The
            ' transaction being totalled and rows with invoice number '0' are left out, so the
            ' totals cover only the other invoiced transactions.
            sqlStmt &= " WHERE ProjectID = '" & Replace(projectID & "", "'", "''") & "' And "
            sqlStmt &= "(TransactionID <> '{" & transactionID.ToString & "}') And TransactionInvNum <> '0';"
            daTransaction.SelectCommand.CommandText = sqlStmt
            daTransaction.Fill(dtOtherTrans)

            '************************************************************************************************
            '   Added calculation for Last Bill Pay Amount (calcLastBillPayAmt)
            '************************************************************************************************
            '--------------------------------------------------------------
            'This part of the code will calculate transaction totals based on 
            '--------------------------------------------------------------
            With dtOtherTrans
                For rowIdx As Integer = 0 To .Rows.Count - 1

                    ' A null PayID becomes an empty string, which the Select Case below treats as
                    ' unpaid; a non-null PayID is read as a Guid.
                    If IsDBNull(.Rows(rowIdx).Item("PayID")) Then
                        calcPayIDRet = ""
                    Else
                        calcPayIDRet = CType(.Rows(rowIdx).Item("PayID"), System.Guid).ToString
                    End If

                    'This will ensure that All Draft Transaction (PayID = '' should be 
                    'consider as NO PAYMENT Transaction
                    Select Case calcPayIDRet
                        ' Only rows whose PayID was null reach this branch, since a Guid's text
                        ' form is never empty or "0".
                        Case "", "0"
                            'Calculate the Total Invoice Amount from all 
                            'other Transaction where PayID = {00000000-0000-0000-0000-000000000000}
                            sTemp = .Rows(rowIdx).Item("TransactionInvBillAmt") & ""
                            If sTemp = "" Then sTemp = "0"
                            ' Every row in this branch adds its bill amount to the billed total,
                            ' with a blank amount counted as 0.
                            calcAmtBilledtoDate += CDbl(sTemp)

                            ' And binds tighter than Or, so this means a later invoice date, or
                            ' the same date with an invoice number that sorts at or after the
                            ' current one. The order is case-insensitive string order: on one date
                            ' INV9 beats INV10 because "INV10" sorts first. The winning row
                            ' supplies the last bill number, amount and date.
                            If CDate(calcCurrPayDate) < .Rows(rowIdx).Item("InvoiceDate") _
                               Or calcCurrPayDate = CStr(.Rows(rowIdx).Item("InvoiceDate")) _
                               And UCase(calcLastBillInvNum) <= UCase(.Rows(rowIdx).Item("TransactionInvNum")) _
                               Then
                                calcLastBillInvNum = .Rows(rowIdx).Item("TransactionInvNum")
                                calcCurrPayDate = .Rows(rowIdx).Item("InvoiceDate")
                                sTemp = .Rows(rowIdx).Item("TransactionInvBillAmt") & ""
                                If sTemp = "" Then sTemp = "0"
                                calcLastBillAmt = CDbl(sTemp)
                                calcLastBillDate = calcCurrPayDate
                            End If
                        Case Else
                            'compute the retainer applied to this transaction
                            sTemp = .Rows(rowIdx).Item("InvRetainerAmtApplied") & ""
                            If sTemp = "" Then sTemp = "0"
                            ' Each paid row adds its applied retainer to its own running total,
                            ' with a blank amount counted as 0.
                            calcTotRetAmtApplied += CDbl(sTemp)

                            ' The payment lookup runs only when the PayID differs from the
                            ' previous paid row, so rows for one payment reuse the cached method
                            ' and date. When a PayID is not found in dtPayment, the method and
                            ' date of the last payment found carry over.
                            If Not calcPayID.Equals(.Rows(rowIdx).Item("PayID")) Then
                                calcPayID = .Rows(rowIdx).Item("PayID")
                                drPay = dtPayment.Select("PayID = '" & calcPayID.ToString & "'")
                                If drPay.Length > 0 Then
                                    calcCurrPayMethod = drPay(0).Item("PayMethod") & ""
                                    If calcCurrPayMethod = "" Then calcCurrPayMethod = "5" 'WRITE OFF
                                    ' PayDate is kept as text and converted with CDate in the
                                    ' comparison below.
                                    calcPayDate = drPay(0).Item("PayDate")
                                End If
                            End If

                            'start of calc
                            If calcPayDate <> "" AndAlso CDate(calcLastPayDate) <= CDate(calcPayDate) Then
                                'get last payment date
                                calcLastPayDate = calcPayDate
                                calcPayID = .Rows(rowIdx).Item("PayID")
                                ' The comparison above uses <=, so among rows with equal pay dates
                                ' the later row sets the last payment amount; a null applied
                                ' amount counts as 0.
                                calcLastBillPayAmt = CDbl(IIf(IsDBNull(.Rows(rowIdx).Item("TransactionPayAmtApplied")), 0, .Rows(rowIdx).Item("TransactionPayAmtApplied")))
                            End If
                            sTemp = .Rows(rowIdx).Item("TransactionPayAmtApplied") & ""
                            If sTemp = "" Then sTemp = "0"

                            ' The method code picks the bucket for the applied amount: 1, 2, 5, 7,
                            ' 8, 9 and 6 count as paid, 3 as credited and 4 as written off, and
                            ' any other code is added nowhere.
                            Select Case calcCurrPayMethod 'determine the action for each payment entry 
                                Case "1", "2", "5", "7", "8", "9"
                                    '      (1) Payment Check/Credit Card
                                    '      (5) Write-Off
                                    '      (7) Interest charge
                                    '      (8) Processing Errors
                                    '      (9) Finance Charges
                                    calcAmtPaidtoDate += CDbl(sTemp)
                                Case "3"            '(3) Credit
                                    calcAmtCreditedtoDate += CDbl(sTemp)
                                Case "4"            '(4) Write-Off of "EE"
                                    calcAmtWriteOfftoDate += CDbl(sTemp)
                                Case "6"            '(6) Retainer Pmt Applied
                                    calcAmtPaidtoDate += CDbl(sTemp)
                            End Select
                    End Select
                Next
            End With

            '************************************************************************************************
            'Calculate the remaining Balance
            '************************************************************************************************
            calcAmtOwedToDate = calcAmtBilledtoDate - (calcAmtPaidtoDate + calcAmtCreditedtoDate + calcAmtWriteOfftoDate)

            ' Every scalar below passes through this Double, so hours and amounts keep their
            ' fractions when they are stored.
            ' Above it, billed 1000 less paid 600, credited 50 and written off 100 leaves 250
            ' owed; the retainer total is kept apart and not subtracted.
            Dim calcHoursWorkedtoDate As Double = 0
            '************************************************************************************************
            ' Now calculate the hours worked to date.
            '   Hours Worked includes only the fees BILLABLE and BILLED to the client. 
            '   Time that is billed as ZERO WriteOff is not used in this calculation.
            '************************************************************************************************
            sqlStmt = "SELECT Sum(TimeEntry.TEHours) AS SumOfTEHours "
            sqlStmt &= "From Timeentry "
            sqlStmt &= "WHERE (((TimeEntry.TransactionID)= '" & transactionID.ToString & "') AND "
            sqlStmt &= "((TimeEntry.TEBillStatus)='P'));"
            ' Sums only time entries with bill status 'P' for this transaction. An empty result
            ' leaves the hours at 0, and a non-empty string is converted to Double on assignment.
            sTemp = gf_ExecuteQueryScalar(sqlStmt, Session("cnGlobal"))
            If sTemp <> "" Then
                calcHoursWorkedtoDate = sTemp
                calcHoursWorked = calcHoursWorkedtoDate
            End If

            '************************************************************************************************
            ' Now calculate the Amount to date.
            '************************************************************************************************
            sqlStmt = "SELECT Sum(TEHours*TEBillRate) AS AmtBillabletoDate "
            sqlStmt &= "From TimeEntry "
            sqlStmt &= "WHERE (((TimeEntry.TransactionID)= '" & transactionID.ToString & "') AND "
            sqlStmt &= "((TimeEntry.TEBillStatus)='P'));"
            ' Hours times rate over the same 'P' time entries gives the billable fee amount, and
            ' the 'P' expense charges are then added to it.
            sTemp = gf_ExecuteQueryScalar(sqlStmt, Session("cnGlobal"))
            If sTemp <> "" Then
                calcHoursWorkedtoDate = sTemp
                calcAmtBillabletoDate = calcHoursWorkedtoDate
            End If

            sqlStmt = "SELECT Sum(ELChgAmt) AS AmtBillabletoDate "
            sqlStmt &= "From ExpenseLog "
            sqlStmt &= "WHERE (((ExpenseLog.TransactionID)= '" & transactionID.ToString & "') AND "
            sqlStmt &= "((ExpenseLog.ElBilled)='P'));"
            sTemp = gf_ExecuteQueryScalar(sqlStmt, Session("cnGlobal"))
            If sTemp <> "" Then
                calcHoursWorkedtoDate = sTemp
                calcAmtBillabletoDate += calcHoursWorkedtoDate
            End If

            '----------------------------------------------------------------------
            ' Finally, Calculate the remaining Balance.
            ' calculations are done on the TransactionTable table.
            '----------------------------------------------------------------------
            daTransaction.SelectCommand.CommandText = "SELECT TransactionTable.* FROM TransactionTable " & _
                "WHERE TransactionID='" & transactionID.ToString & "'"
            ' Reloads the row being totalled, and nothing is written if it is missing. The totals
            ' go into row 0 between BeginEdit and EndEdit, and Update sends that modified row
            ' back.
            daTransaction.Fill(dtForCalc)
            If dtForCalc.Rows.Count > 0 Then
                With dtForCalc
                    .Rows(0).BeginEdit()
                    .Rows(0).Item("calcAmtBilledtoDate") = calcAmtBilledtoDate
                    .Rows(0).Item("calcAmtPaidtoDate") = calcAmtPaidtoDate
                    .Rows(0).Item("calcAmtCreditedtoDate") = calcAmtCreditedtoDate
                    .Rows(0).Item("calcAmtWriteOfftoDate") = calcAmtWriteOfftoDate
                    .Rows(0).Item("calcAmtOwedToDate") = calcAmtOwedToDate
                    .Rows(0).Item("calcHoursWorked") = calcHoursWorked
                    .Rows(0).Item("calcLastBillAmt") = calcLastBillAmt
                    .Rows(0).Item("calcLastBillPayAmt") = calcLastBillPayAmt
                    ' When there are no unpaid rows the last bill date stays empty, so the column
                    ' keeps its stored value and is not overwritten.
                    If calcLastBillDate <> "" Then
                        .Rows(0).Item("calcLastBillDate") = CDate(calcLastBillDate)
                    End If
                    .Rows(0).Item("calcTotRetAmtApplied") = calcTotRetAmtApplied
                    .Rows(0).Item("calcLastBillInvNum") = calcLastBillInvNum
                    .Rows(0).EndEdit()
                    daTransaction.Update(dtForCalc)
                End With
            End If

        Catch ex As Exception
            Call fp_ExceptionHandler(ex)
        Finally
            ' dtForCalc is disposed whether or not the update ran; an error before Update goes to
            ' fp_ExceptionHandler and leaves the stored row unchanged.
            drPay = Nothing
            dtForCalc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Validates a single-invoice request, processes the selected bill, then rebuilds the grid and
    ''' selects its first row again. Each failed check registers one alert and stops. An invoice
    ''' number of "0" is rejected, while a blank one skips the duplicate check.
    ''' </summary>
    Private Sub fp_ProcessInvoice()
        If gridBR.Items.Count = 0 Then Exit Sub

        Try
            If gridBR.SelectedIndex < 0 Then
                ' Every alert here uses the same type and key, and the page registers only one
                ' script block per type and key in a request, so only the first alert registered
                ' is sent.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
                "<script language=Javascript> alert('No Bill is selected for Processing.'); </script>")
                Exit Sub
            End If

            If txtInvNo.Text.Trim = "0" Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
                 "<script language=Javascript> alert('Invoice No. cannot be 0." & _
                 "\n" & "Please type a Valid Invoice No.'); </script>")
                Exit Sub
            End If

            If txtInvNo.Text.Trim <> "" Then
                If ff_IsDuplicateInvNo(txtInvNo.Text.Trim) = True Then
                    Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
                    "<script language=Javascript> alert('This Invoice No. is associated with an existing Invoice.." & _
                    "\n" & "Please try another Invoice No.'); </script>")
                    Exit Sub
                End If
            End If

            ' Processes the bill as non-joint, then clears the BR_ENTRIES_UPDATED flag before the
            ' grid is regenerated.
            fp_ProcessBills(fbIsDraftInv, False)
            Session("BR_ENTRIES_UPDATED") = ""
            fp_GenerateBills()
            fp_ClearControls()

            If gridBR.Items.Count > 0 Then
                gridBR.SelectedIndex = 0
                ' The selection handler is called directly because setting SelectedIndex in code
                ' does not raise the event.
                gridBR_SelectedIndexChanged(gridBR, New System.EventArgs())
            End If

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
                "<script language=Javascript> alert('Selected Bill was Successfully Processed.'); </script>")
        Catch ex As Exception
            Call fp_ExceptionHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Joint-invoice counterpart of fp_ProcessInvoice. It has no Try block, so exceptions go to its
    ''' caller, and it neither clears the controls nor reruns the selection handler.
    ''' </summary>
    Private Sub fp_ProcessJointInv()

        ' This check must come first, because ff_IsAnyJointInvSelected fills fs_JointInvNo, which
        ' the duplicate check reads.
        If ff_IsAnyJointInvSelected() = False Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
                "<script language=Javascript> alert('No Bill is selected for processing.'); </script>")
            Exit Sub
        End If

        If ff_IsDuplicateInvNo(fs_JointInvNo) = True Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
            "<script language=Javascript> alert('This Invoice No. is associated with an existing Invoice.." & _
               "\n" & "Please try another Invoice No.'); </script>")
            Exit Sub
        End If

        fp_ProcessBills(fbIsDraftInv, True)
        Session("BR_ENTRIES_UPDATED") = ""
        Session("BR_ENTRIES_UPDATED") = ""
        fp_GenerateBills()
        If gridBR.Items.Count > 0 Then
            gridBR.SelectedIndex = 0
        End If
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
         "<script language=Javascript> alert('Joint Invoice was Successfully Processed.'); </script>")

    End Sub
    ''' <summary>
    ''' Returns True at the first row whose chkJoint box is checked, and False for an empty grid.
    ''' While scanning it fills fs_JointInvNo from the first non-blank txtJInvNo among the rows up
    ''' to and including that checked row; a value already in fs_JointInvNo is kept.
    ''' </summary>
    Private Function ff_IsAnyJointInvSelected() As Boolean
        Dim iRow As Integer
        Dim bSelected As Boolean

        For iRow = 0 To gridBR.Items.Count - 1

            If fs_JointInvNo.Trim = "" Then
                fs_JointInvNo = ff_GetTemplateCellValue(iRow, "txtJInvNo", False)
            End If

            bSelected = ff_GetTemplateCellValue(iRow, "chkJoint", True)
            If bSelected = True Then Exit For

        Next

        Return bSelected
    End Function

    ''' <summary>
    ''' Opens the expense detail page for the selected bill after saving display settings, clearing
    ''' the joint flag, resetting the joint-bill array and storing BReview.aspx as ReturnURL. Both
    ''' conditions are evaluated, since And does not short-circuit. Without a selection and a
    ''' BR_TEDProjectID session value it only shows an alert.
    ''' </summary>
    Private Sub fp_ShowExpDetails()
        If gridBR.SelectedIndex >= 0 And Session("BR_TEDProjectID") Is Nothing = False Then
            fp_SaveDisplaySettings()
            Session("isJI") = False
            ' JI_ModifiedBill is kept in the session, so this reset to a 101 by 10 array is seen
            ' only by this session.
            JI_ModifiedBill = New Object(100, 9) {}
            Session("ReturnURL") = "BReview.aspx"
            Me.MaintainScrollPositionOnPostBack = False
            ' Response.Redirect ends the current response here, so nothing after it in this
            ' request runs.
            Response.Redirect("ExpDetails.aspx")
        Else
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
                "<script language=Javascript> alert('Nothing Selected.'); </script>")
        End If
    End Sub

    ''' <summary>
    ''' Switches the filter controls between two modes. In joint mode the view-by list holds only
    ''' Client and the To range is disabled; in normal mode the full list and the To range come
    ''' back. Grid columns 2 and 3 show only in joint mode, and the bills are regenerated in both
    ''' modes.
    ''' </summary>
    Private Sub fp_ToggleJointNormalInv(ByVal IsJoint As Boolean)
        Dim iSelIndex As Integer

        If IsJoint Then
            iSelIndex = cmbViewBy.SelectedIndex

            cmbViewBy.Items.Clear()
            cmbViewBy.Items.Add("Client")
            cmbViewBy.SelectedIndex = 0

            ' The view-by list was just rebuilt, so the from/to lists are refilled only when the
            ' earlier choice was not already index 0.
            If iSelIndex <> 0 Then
                fp_FillFromToCombos()
            End If

            lblFrom.Text = "Client"
            lblTo.Enabled = False
            cmbTo.Enabled = False
            txtTo.Enabled = False
            LnkListTO.Enabled = False
            lblTo.Enabled = False
            gridBR.Columns(2).Visible = True
            gridBR.Columns(3).Visible = True
            ImgCover.Visible = True
        Else
            lblTo.Enabled = True
            cmbTo.Enabled = True
            fp_FillViewByCombo()

            'if user doesn't have access to bill other managers, default user is selected
            If Session("AllowBillOtherMgrs_BR") = False Then
                cmbViewBy.SelectedIndex = 2
            End If

            fp_FillFromToCombos()
            fp_ToggleLabels()
            gridBR.Columns(2).Visible = False
            gridBR.Columns(3).Visible = False
            txtTo.Enabled = True
            LnkListTO.Enabled = True
        End If

        fp_GenerateBills()
        ' Shows LastInvNum with its braces, unlike f_proUpdateLastInvNum, which strips them for
        ' display.
        lblInvNum.Text = Session("LastInvNum").ToString
    End Sub
    ''' <summary>
    ''' Writes a value into a named control in grid row rowID: Checked for a check box and Text for
    ''' a text box, each converted implicitly from value. A row without that control is left
    ''' unchanged.
    ''' </summary>
    Private Sub fp_SetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String, ByVal value As Object, Optional ByVal isCheckBox As Boolean = False)
        If isCheckBox Then
            Dim strRowID As String
            Dim chkBox As System.Web.UI.WebControls.CheckBox

            If 6 >= rowID Then
                strRowID = "0" & (rowID + 3)
            Else
                strRowID = CStr(rowID + 3)
            End If

            chkBox = CType(gridBR.Items(rowID).FindControl(controlName), System.Web.UI.WebControls.CheckBox)
            If chkBox Is Nothing Then
            Else
                chkBox.Checked = value
            End If

        Else
            Dim strRowID As String
            Dim txtBox As System.Web.UI.WebControls.TextBox

            If 6 >= rowID Then
                strRowID = "0" & (rowID + 3)
            Else
                strRowID = CStr(rowID + 3)
            End If

            txtBox = CType(gridBR.Items(rowID).FindControl(controlName), System.Web.UI.WebControls.TextBox)
            If txtBox Is Nothing Then
            Else
                txtBox.Text = value
            End If

        End If
    End Sub
    ''' <summary>
    ''' Follows the same steps as fp_ShowExpDetails but redirects to the time entry detail page.
    ''' </summary>
    Private Sub fp_ShowTimeDetails()
        If gridBR.SelectedIndex >= 0 And Session("BR_TEDProjectID") Is Nothing = False Then
            fp_SaveDisplaySettings()
            Session("isJI") = False
            JI_ModifiedBill = New Object(100, 9) {}
            Session("ReturnURL") = "BReview.aspx"
            Me.MaintainScrollPositionOnPostBack = False
            Response.Redirect("TEDetails.aspx")
        Else
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", _
                "<script language=Javascript> alert('Nothing Selected.'); </script>")
        End If
    End Sub

    ''' <summary>
    ''' Reads a named control in grid row rowID, returning Checked as a Boolean for a check box or
    ''' the trimmed Text for a text box. When the control is missing from that row, both kinds
    ''' return String.Empty, so a check-box caller then receives a string, not False.
    ''' </summary>
    Private Function ff_GetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String, Optional ByVal isCheckBox As Boolean = False) As Object
        If isCheckBox Then
            Dim strRowID As String
            Dim chkBox As System.Web.UI.WebControls.CheckBox

            If 6 >= rowID Then
                strRowID = "0" & (rowID + 3)
            Else
                strRowID = CStr(rowID + 3)
            End If

            chkBox = CType(gridBR.Items(rowID).FindControl(controlName), System.Web.UI.WebControls.CheckBox)
            If chkBox Is Nothing Then
            Else
                Return chkBox.Checked
            End If

        Else
            Dim strRowID As String
            Dim txtBox As System.Web.UI.WebControls.TextBox

            If 6 >= rowID Then
                strRowID = "0" & (rowID + 3)
            Else
                strRowID = CStr(rowID + 3)
            End If

            txtBox = CType(gridBR.Items(rowID).FindControl(controlName), System.Web.UI.WebControls.TextBox)
            If txtBox Is Nothing Then
            Else
                Return txtBox.Text.Trim
            End If

        End If

        'no return value, return emtpy string instead
        Return String.Empty
    End Function

End Class
