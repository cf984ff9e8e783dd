Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports System.Globalization
Imports System.Threading
Imports System.Exception
Imports System.Math
Imports System.Security.Cryptography
Imports System.Web.UI
Imports JayRock.Json.Conversion
Imports JayRock.Json


Partial Public Class BReview
    Inherits System.Web.UI.Page

#Region "Create Invoice"


    Private Sub fp_ProcessBills(ByVal draftInvoice As Boolean, Optional ByVal IsJointInv As Boolean = False)
        Dim laInvNums() As String
        Dim lOleDBDataAdapter_TransTab As OleDbDataAdapter
        Dim lOleDBCommandBuilder_TransTab As OleDbCommandBuilder
        Dim lDataTable_TransTab As DataTable
        Dim lDataRow_TransTab As DataRow
        Dim leInvNum As String = ""
        Dim leSQL_str As String = ""
        Dim lDataTable_BR As DataTable
        Dim liTopLimit As Integer
        Dim liInvCnt As Integer
        Dim laProjRowBill() As DataRow
        Dim leInvDateFromStr As String
        Dim leSQL_GUID As String
        Dim lgTransGuid_ As Guid
        Dim leVal As String
        Dim leCurFloatMF As Single
        Dim ldInvoiceDate As Date
        Dim ldBillableAmount As Decimal 'Holds AmtBillable+Exp+Service Tax+ Exp Tax
        Dim intCount As Integer = 0
        Dim InvoiceID As Guid

        Dim Supplementary_or_Fee_PPNUM As String = ""

        lDataTable_BR = Session("dtBR")
        liInvCnt = 0

        'For the Ckeck All routine, JI_ModifiedBill data is stored in the array in the Row position of checked rows, not in the
        ' sequential rows as in grid, therefore, the upper limit equals the number of rows in the grid
        If IsJointInv Then
            ' For a joint invoice, ix runs over every grid row and is also the JI_ModifiedBill row
            ' index. For a single bill the loop runs once, with ix = 0.
            liTopLimit = gridBR.Items.Count - 1
        Else
            liTopLimit = 0
        End If

        'Bill by PROJECT
        For ix As Integer = liInvCnt To liTopLimit

            If IsJointInv Then
                ' Unchecked grid rows are skipped. Their JI_ModifiedBill row is never read.
                If ff_GetTemplateCellValue(ix, "chkJoint", True) = True Then
                    ' Matches the grid row's first cell against the session table's Row column. If
                    ' nothing matches, the bill is skipped.
                    laProjRowBill = lDataTable_BR.Select("Row='" & gridBR.Items(ix).Cells(0).Text & "'")
                Else
                    Continue For
                End If
            Else
                laProjRowBill = lDataTable_BR.Select("Row='" & Session("BR_SelectedBillNo").ToString & "'")
            End If


            If laProjRowBill.Length > 0 Then
                laProjRowBill(0).BeginEdit()

                If Not IsJointInv Then
                    If Not draftInvoice Then

                        'This entry is the overide value for auto inv num
                        'If the user enters something other than blanks in the txtInvNo box, it should not get replaced with the auto invoice number

                        If txtInvNo.Text.Trim = "" Then
                            ' Braces are stripped from the generated number before it is shown and
                            ' stored.
                            leInvNum = Replace(Replace(f_funGetNextInvNo(), "{", ""), "}", "")
                            txtInvNo.Text = leInvNum
                        Else
                            'If greater than 12, truncate the Inv Num
                            If txtInvNo.Text.Length > 12 Then
                                ' Only the first 12 characters of a typed number are kept.
                                leInvNum = txtInvNo.Text.Substring(0, 12)
                            Else
                                'Use the value the user provided
                                leInvNum = txtInvNo.Text
                            End If
                        End If
                    Else
                        'Gen Code DRAFT invoice num
                        leInvNum = gf_AutoIncrement(Session, Session("LastInvNum").ToString, "LastInvNum", False, "DRAFT")
                        fs_JointInvNo = leInvNum
                    End If
                Else
                    'If a Draft joint INV, then generate a joint Inv number for the first row but not subsequent rwos
                    If draftInvoice And leInvNum = "" Then
                        leInvNum = gf_AutoIncrement(Session, Session("LastInvNum").ToString, "LastInvNum", False, "DRAFT")
                        fs_JointInvNo = leInvNum
                    Else
                        leInvNum = fs_JointInvNo
                    End If
                End If

                'If bill scheduling is enabled for this project bill - retrieve the schedule # this bill is designated for
                If laProjRowBill(0).Item("BillSched") = True Then
                    'Use the Schedule Counter as unique key since a Bill can have multiple schedules and account num may be the same as a previous billing schedule.
                    leSQL_str = "SELECT BillingScheduleDetail.BSDBillNum FROM BillingScheduleDetail "
                    ' The schedule counter is the key, because one bill can carry several
                    ' schedules with the same account number.
                    leSQL_str += " WHERE BillingScheduleDetail.BSDCounter = '" & laProjRowBill(0).Item("BSDCounter") & "';"
                    Supplementary_or_Fee_PPNUM = gf_ExecuteQueryScalar(leSQL_str, Session("cnGlobal"))

                    ' An empty result becomes "0" so that CShort on TransactionInvPPNum below does
                    ' not fail.
                    If Supplementary_or_Fee_PPNUM = "" Then Supplementary_or_Fee_PPNUM = "0"
                End If

                'Define a data adapter and data table to hold all bills being created in this routine. Set data adapter schema and populate the data table
                'Must be one transaction per project as required by the JOIN model
                If lOleDBDataAdapter_TransTab Is Nothing Then
                    ' WHERE 1=2 returns no rows and loads only the schema. The command builder can
                    ' then generate the insert. The adapter is built once and reused for every
                    ' bill in the loop.
                    lOleDBDataAdapter_TransTab = New OleDbDataAdapter("SELECT TransactionTable.* FROM TransactionTable WHERE 1=2;", CType(Session("cnGlobal"), OleDbConnection))
                    lOleDBCommandBuilder_TransTab = New OleDbCommandBuilder(lOleDBDataAdapter_TransTab)
                    lDataTable_TransTab = New DataTable
                    'setup data schema
                    lOleDBDataAdapter_TransTab.FillSchema(lDataTable_TransTab, SchemaType.Source)
                    'populate data table
                    lOleDBDataAdapter_TransTab.Fill(lDataTable_TransTab)
                End If

                'Define a data row for lDataTable_TransTab, Setup ADO for a new record, and assign record fields
                lDataRow_TransTab = lDataTable_TransTab.NewRow
                lDataRow_TransTab.BeginEdit()

                lDataRow_TransTab("TransactionID") = System.Guid.NewGuid
                lDataRow_TransTab("TransactionDate") = FormatDateTime(Now, DateFormat.ShortDate)
                lDataRow_TransTab("ProjectID") = laProjRowBill(0).Item("ProjectID")


                ' These branches test chkJointInvoice, not IsJointInv. With the box checked,
                ' JI_ModifiedBill is read at row ix, so the array must already cover that row.
                If chkJointInvoice.Checked = False Then
                    'This stmt sets the transbillamount field of the trans table to the amount of "Next To-Be Billed
                    lDataRow_TransTab("TransactionInvBillAmt") = txtNetBill.Text
                Else
                    'Set net bill = to what we saved as the modified bill if modified bill is not 0
                    If JI_ModifiedBill(ix, 1) <> 0 Then
                        lDataRow_TransTab("TransactionInvBillAmt") = JI_ModifiedBill(ix, 1)
                    Else
                        lDataRow_TransTab("TransactionInvBillAmt") = laProjRowBill(0).Item("AmtNextDue")
                    End If

                End If

                lDataRow_TransTab("TransactionInvSendBillFlag") = "Y"
                lDataRow_TransTab("InvSendStatementFlag") = "Y"

                leSQL_GUID = "SELECT MessageOnInvoice FROM Project Where ProjectID='" + laProjRowBill(0).Item("ProjectID") & "'"
                lDataRow_TransTab.Item("MessageOnInvoice") = gf_ExecuteQueryScalar(leSQL_GUID, Session("cnGlobal"))

                'Create Draft Inv num if a draft invoice
                If draftInvoice Then
                    ' -1 is the stored true value, 0 is false.
                    lDataRow_TransTab("IsDraft") = -1
                    ' Drafts get angle brackets, so "X" is stored as "<X>". Drafts are not added
                    ' to laInvNums, so they never advance the last invoice number.
                    leInvNum = "<" & leInvNum & ">"
                Else
                    lDataRow_TransTab("IsDraft") = 0
                    leInvNum = leInvNum

                    ReDim Preserve laInvNums(intCount)
                    laInvNums(intCount) = leInvNum
                    intCount += 1
                End If

                lDataRow_TransTab("TransactionInvNum") = leInvNum

                lDataRow_TransTab.Item("calcHoursWorked") = laProjRowBill(0).Item("Hrs")

                If chkJointInvoice.Checked = False Then
                    If txtMemo.Text.Trim.Length > 0 Then
                        lDataRow_TransTab.Item("TransactionMemo") = txtMemo.Text.Trim
                    End If

                Else
                    If JI_ModifiedBill(ix, 8) <> "" Then
                        lDataRow_TransTab.Item("TransactionMemo") = JI_ModifiedBill(ix, 8)
                    End If
                End If


                If chkJointInvoice.Checked = False Then
                    lDataRow_TransTab("InvRetainerAmtApplied") = txtRetainer.Text
                Else
                    'Set retainer to what we saved as the modified bill if modified bill is not 0
                    If JI_ModifiedBill(ix, 4) <> 0 Then
                        lDataRow_TransTab("InvRetainerAmtApplied") = JI_ModifiedBill(ix, 4)
                        ' Example: retainer 500 with 200 applied from the client retainer gives a
                        ' PRA of 300.
                        lDataRow_TransTab("PRA") = CDec(JI_ModifiedBill(ix, 4)) - CDec(laProjRowBill(0).Item("ClientRetApplied"))
                    Else
                        lDataRow_TransTab("InvRetainerAmtApplied") = laProjRowBill(0).Item("Retainer")
                        lDataRow_TransTab("PRA") = CDec(laProjRowBill(0).Item("Retainer")) - CDec(laProjRowBill(0).Item("ClientRetApplied"))
                    End If
                End If

                If chkJointInvoice.Checked = False Then
                    lDataRow_TransTab("TransactionInvDiscount") = txtDiscount.Text
                    lDataRow_TransTab("CRA") = CDec(txtClientRetApplied.Text)
                    lDataRow_TransTab("PRA") = CDec(txtRetainer.Text) - CDec(txtClientRetApplied.Text)

                Else
                    'Set discount to what we saved as the modified bill if modified bill is not = 0
                    If JI_ModifiedBill(ix, 3) <> 0 Then
                        lDataRow_TransTab("TransactionInvDiscount") = JI_ModifiedBill(ix, 3)
                    Else
                        lDataRow_TransTab("TransactionInvDiscount") = laProjRowBill(0).Item("Discount")
                    End If

                    lDataRow_TransTab("CRA") = CDec(laProjRowBill(0).Item("ClientRetApplied"))

                End If

                leInvDateFromStr = gf_ConvertDateToString(ddFromDay.SelectedValue, ddFromMonth.SelectedValue, ddFromYear.SelectedValue)
                lDataRow_TransTab.Item("TransactionInvDateFrom") = CDate(leInvDateFromStr)

                leInvDateFromStr = gf_ConvertDateToString(ddToDay.SelectedValue, ddToMonth.SelectedValue, ddToYear.SelectedValue)
                lDataRow_TransTab.Item("TransactionInvDateTo") = CDate(leInvDateFromStr)

                If laProjRowBill(0).Item("BillSched").ToString <> "" Then
                    If laProjRowBill(0).Item("BillSched") Then
                        'Next available supplementary or fee BILL #
                        lDataRow_TransTab.Item("TransactionInvPPNum") = CShort(Supplementary_or_Fee_PPNUM)
                    End If
                End If

                If chkJointInvoice.Checked = False Then
                    lDataRow_TransTab("TransactionJointInv") = 0
                Else
                    lDataRow_TransTab("TransactionJointInv") = -1
                End If
                lDataRow_TransTab("TransactionManInv") = False


                If chkJointInvoice.Checked = False Then
                    lDataRow_TransTab("ServiceAmt") = CDec(txtServiceAmt.Text)
                    lDataRow_TransTab("ServiceTaxAmt") = CDec(txtServiceTaxAmt.Text)
                Else
                    lDataRow_TransTab("ServiceAmt") = laProjRowBill(0).Item("ServiceAmt")
                    lDataRow_TransTab("ServiceTaxAmt") = laProjRowBill(0).Item("ServiceTaxAmt")
                End If


                lDataRow_TransTab("ExpAmt") = laProjRowBill(0).Item("ExpAmt")
                lDataRow_TransTab("ExpTaxAmt") = laProjRowBill(0).Item("ExpTaxAmt")

                lDataRow_TransTab("VendorServiceAmt") = Convert.ToDecimal(laProjRowBill(0).Item("VenServiceAmt"))
                lDataRow_TransTab("VendorServiceTaxAmt") = Convert.ToDecimal(laProjRowBill(0).Item("VenServiceTaxAmt"))
                lDataRow_TransTab("VendorExpenseAmt") = Convert.ToDecimal(laProjRowBill(0).Item("VenExpAmt"))
                lDataRow_TransTab("VendorExpenseTaxAmt") = Convert.ToDecimal(laProjRowBill(0).Item("VenExpTaxAmt"))
                lDataRow_TransTab("ExtraAmount") = Convert.ToDecimal(laProjRowBill(0).Item("ExtraAmount"))
                lDataRow_TransTab("calcExtraAmountBilledtoDate") = Convert.ToDecimal(laProjRowBill(0).Item("ExtraAmountBilledToDate"))

                If laProjRowBill(0).Item("TermID").ToString <> "" Then
                    ' TermID arrives as text and is converted to a Guid. An empty value leaves the
                    ' column unset.
                    lgTransGuid_ = New Guid(CStr(laProjRowBill(0).Item("TermID")))
                    lDataRow_TransTab("TermID") = lgTransGuid_
                End If

                'Call f_subGetCurMF will return these values - returns pointer to these values 
                leVal = String.Empty
                ' fp_subGetCurMF returns the multiplier and format through its ByRef arguments.
                fp_subGetCurMF(laProjRowBill(0).Item("CurrencyID"), leCurFloatMF, leVal)
                lDataRow_TransTab("CurrentMultiplier") = leCurFloatMF
                lDataRow_TransTab("CurrencyDataFormat") = leVal

                If chkJointInvoice.Checked = False Then
                    lDataRow_TransTab("MainServiceTaxAmt") = txtMST.Text
                    lDataRow_TransTab("MainExpenseTaxAmt") = txtMET.Text
                    lDataRow_TransTab.Item("InvoiceDate") = gf_ConvertDateToString(ddInvDay.SelectedValue, ddInvMonth.SelectedValue, ddInvYear.SelectedValue)
                    lDataRow_TransTab("PercentComplete") = txtPerComplete.Text.Trim
                Else
                    ldInvoiceDate = JI_ModifiedBill(ix, 2)
                    ' Year 1 is the default Date, meaning no date was stored for this row, so the
                    ' current time is used.
                    If Not ldInvoiceDate.Year = 1 Then
                        lDataRow_TransTab("InvoiceDate") = CDate(JI_ModifiedBill(ix, 2))
                    Else
                        lDataRow_TransTab("InvoiceDate") = System.DateTime.Now
                    End If

                    If JI_ModifiedBill(ix, 5) <> 0 Then
                        lDataRow_TransTab("MainServiceTaxAmt") = JI_ModifiedBill(ix, 5)
                    Else
                        lDataRow_TransTab("MainServiceTaxAmt") = laProjRowBill(0).Item("MainServiceTaxAmt")
                    End If


                    If JI_ModifiedBill(ix, 6) <> 0 Then
                        lDataRow_TransTab("MainExpenseTaxAmt") = JI_ModifiedBill(ix, 6)
                    Else
                        lDataRow_TransTab("MainExpenseTaxAmt") = laProjRowBill(0).Item("MainExpenseTaxAmt")
                    End If

                    If JI_ModifiedBill(ix, 7) <> 0 Then
                        lDataRow_TransTab("PercentComplete") = JI_ModifiedBill(ix, 7)
                    Else
                        lDataRow_TransTab("PercentComplete") = laProjRowBill(0).Item("PercentComplete")
                    End If


                End If

                lDataRow_TransTab("ClientID") = laProjRowBill(0).Item("ClientID")

                If Trim(laProjRowBill(0).Item("CliConID")) <> "" Then
                    lDataRow_TransTab("CliConID") = laProjRowBill(0).Item("CliConID")
                End If
                ' Example: AmtBillable 1000 + Exp 200 + ServiceTaxAmt 50 + ExpTaxAmt 10 + main
                ' service tax 30 + main expense tax 5 = 1295.
                ldBillableAmount = CDec(laProjRowBill(0).Item("AmtBillable")) + CDec(laProjRowBill(0).Item("Exp"))

                ldBillableAmount = ldBillableAmount + CDec(laProjRowBill(0).Item("ServiceTaxAmt")) + CDec(laProjRowBill(0).Item("ExpTaxAmt"))

                If chkJointInvoice.Checked = False Then
                    ldBillableAmount = CDec(ldBillableAmount) + CDec(txtMST.Text) + CDec(txtMET.Text)
                Else
                    ldBillableAmount = CDec(ldBillableAmount) + CDec(laProjRowBill(0).Item("MainServiceTaxAmt")) + CDec(laProjRowBill(0).Item("MainExpenseTaxAmt"))
                End If

                lDataRow_TransTab("calcAmtBillabletoDate") = ldBillableAmount

                lDataRow_TransTab("EmployeeID") = Session("gs_UserID")
                ' LastUpdated is stored in UTC.
                lDataRow_TransTab.Item("LastUpdated") = System.TimeZone.CurrentTimeZone.ToUniversalTime(Now)

                lDataRow_TransTab("calcServiceAmtBilledtoDate") = laProjRowBill(0).Item("ServiceAmtBilledtoDate")
                lDataRow_TransTab("calcExpAmtBilledtoDate") = laProjRowBill(0).Item("ExpAmtBilledtoDate")
                lDataRow_TransTab("calcServiceTaxAmtBilledtoDate") = laProjRowBill(0).Item("ServiceTaxAmtBilledtoDate")
                lDataRow_TransTab("calcMSTBilledtoDate") = laProjRowBill(0).Item("MSTBilledToDate")
                lDataRow_TransTab("calcExpTaxAmtBilledToDate") = laProjRowBill(0).Item("ExpTaxAmtBilledtoDate")
                lDataRow_TransTab("calcMETBilledtoDate") = laProjRowBill(0).Item("METBilledToDate")

                'Used in New BR print routine to allow time percentage value to be used to adjust amount billed on the BR
                If laProjRowBill(0).Item("AvgofWUD") <> "" Then
                    lDataRow_TransTab("UsedWUD") = CInt(laProjRowBill(0).Item("AvgofWUD"))
                Else
                    lDataRow_TransTab("UsedWUD") = 0
                End If


                lDataRow_TransTab.EndEdit()
                lDataTable_TransTab.Rows.Add(lDataRow_TransTab)

                Try
                    ' Update inserts only rows still marked Added. Rows from earlier bills were
                    ' accepted by the previous Update and are not sent again. On failure, the loop
                    ' ends, and the last-invoice-number update and the disposal at the end still
                    ' run for bills already saved.
                    lOleDBDataAdapter_TransTab.Update(lDataTable_TransTab)
                Catch ex As System.Exception
                    fp_ExceptionHandler(ex)
                    If Not draftInvoice Then
                        ' The unsaved bill's number is dropped, so it does not advance the last
                        ' invoice number.
                        intCount -= 1
                        ReDim Preserve laInvNums(intCount - 1)
                    End If
                    Exit For

                End Try


                'Now update all tables because the transaction table has been populated and it is property defined
                'that transid is the only means of cross reference between different tables
                Try
                    InvoiceID = CType(lDataRow_TransTab("TransactionID"), Guid)

                    'Update ExpenseLog with pending transactionid
                    Try

                        ' This must follow the TransactionTable insert above, because the new
                        ' TransactionID is the only link between these entries and the invoice.
                        ' Posted is matched as -1 or 1 so that both true encodings count.
                        leSQL_str = "UPDATE ExpenseLog SET ExpenseLog.ELBilled = 'P', "
                        leSQL_str = leSQL_str & "ExpenseLog.TransactionID = '" & InvoiceID.ToString & "'"
                        leSQL_str = leSQL_str & " WHERE ExpenseLog.ELBilled='L' AND "
                        leSQL_str = leSQL_str & "ExpenseLog.ProjectID= '" & laProjRowBill(0).Item("ProjectID") & "' AND (ExpenseLog.ELPosted=-1 or ExpenseLog.ELPosted = 1);"
                        gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), leSQL_str)

                        'Update Timeentry with pending transactionid.  
                        'Write orig rate 'WUD' to timeentry table to lock in the original rate to be used for the life of the project.
                        'Multiply times 1 (original list) since Fees are based on multiple and we want to lock in the value

                        Dim liWUD As String 'Holds value to multiply times Time WUD value

                        If chkJointInvoice.Checked = True Then
                            liWUD = laProjRowBill(0).Item("WUD") & ""
                        Else
                            liWUD = txtWUD.Text.Trim
                        End If

                        If liWUD = "" Then liWUD = "0"
                        ' Parsed and written back with the invariant culture, so the SQL literal
                        ' always uses "." as the decimal mark, for example "1.25". An empty value
                        ' becomes 0, which sets TimeEntry.WUD to 0 on every matched entry.
                        liWUD = Decimal.Parse(liWUD, NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)

                        ' Only entries still at 'L' are multiplied and moved to 'P'. Running this
                        ' again does not multiply entries already made pending.
                        leSQL_str = "UPDATE TimeEntry SET TimeEntry.TEBillStatus = 'P', TimeEntry.WUD = (TimeEntry.WUD * " & liWUD & "), "
                        leSQL_str &= "TimeEntry.TransactionID = '" & InvoiceID.ToString & "'"

                        leSQL_str = leSQL_str & " WHERE (((TimeEntry.TEBillStatus)='L') AND "
                        leSQL_str += "((TimeEntry.ProjectID)= '" & laProjRowBill(0).Item("ProjectID") & "') AND ((TimeEntry.TEPosted)= -1 or TimeEntry.TEPosted = 1));"
                        gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), leSQL_str)

                        'Process BS table if bill sched enabled for this bill
                        If laProjRowBill(0).Item("BillSched") Then
                            'TransactionID column is defined as text therefore must place {} around transactionid 
                            Dim lsSQL_str As String = "UPDATE BillingScheduleDetail "
                            ' TransactionID is a text column here, so the GUID is written inside
                            ' braces.
                            lsSQL_str = lsSQL_str & "SET TransactionID = '{" & InvoiceID.ToString & "}', "
                            lsSQL_str = lsSQL_str & "BSDStatus = 'P' "
                            lsSQL_str += "WHERE BSDCounter = '{" & laProjRowBill(0).Item("BSDCounter") & "}';"
                            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), lsSQL_str)
                        End If

                    Catch ex As System.Exception
                        fp_ExceptionHandler(ex)
                    End Try

                    'Updates calculated fields in the TRANSACTIONTABLE record for the new invoice
                    fp_CalcInvTotals(InvoiceID, lOleDBDataAdapter_TransTab, laProjRowBill(0).Item("ProjectID"))

                    'Auto Project Completion Process
                    If Session("AutoCompleted") = True Then
                        ' The sum covers every non-draft TransactionTable row of the project,
                        ' including the invoice just inserted when final. Example: contract 10000 and
                        ' services summed to 10000 marks the project Completed. A contract amount
                        ' of zero or less never completes it.
                        Dim leSQLClntFee As String = gf_ExecuteQueryScalar("SELECT SUM(TransactionTable.ServiceAmt) FROM TransactionTable where ProjectID ='" & laProjRowBill(0).Item("ProjectID") & "' AND (TransactionTable.IsDraft = 0 OR TransactionTable.IsDraft IS NULL)", Session("cnGlobal"))
                        Dim leSQLContrAmt As String = gf_ExecuteQueryScalar("SELECT ProjectConAmt FROM Project where ProjectID ='" & laProjRowBill(0).Item("ProjectID") & "'", Session("cnGlobal"))

                        If Not leSQLClntFee = "" And Not leSQLContrAmt = "" Then
                            If Decimal.Parse(leSQLContrAmt, NumberStyles.Currency) > 0 Then
                                If Decimal.Parse(leSQLClntFee, NumberStyles.Currency) >= Decimal.Parse(leSQLContrAmt, NumberStyles.Currency) Then
                                    gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), "UPDATE Project SET ProjectStatus ='Completed' WHERE ProjectID ='" & laProjRowBill(0).Item("ProjectID") & "'")
                                End If
                            End If
                        End If
                    End If
                Catch ex As System.Exception
                    fp_ExceptionHandler(ex)
                End Try


                If chkJointInvoice.Checked = False Then
                    If chkChangePerChangeProj.Checked Then
                        'Write out perecent complete change back to the project table if in non-fee mode and %complete has been changed
                        leSQL_str = "UPDATE PROJECT SET PercentComplete = " & CShort(txtPerComplete.Text.Trim) & " WHERE "
                        leSQL_str += "ProjectID = '" & laProjRowBill(0).Item("ProjectID") & "';"
                        gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), leSQL_str)
                    End If
                Else
                    'Update Project %complete with what it was changed to within the grid
                    If draftInvoice = False And chkChangePerChangeProj.Checked Then
                        'For Final invocies only, write back the changed %completed back to the project table 
                        If JI_ModifiedBill(ix, 9) <> Nothing Then
                            'The PC checkbox transfers its value to the array, only use table value if PC box has been checked in the grid
                            If JI_ModifiedBill(ix, 9) = True Then
                                leSQL_str = "UPDATE PROJECT SET PercentComplete = " & CShort(JI_ModifiedBill(ix, 7)) & " WHERE "
                                leSQL_str += "ProjectID = '" & laProjRowBill(0).Item("ProjectID") & "';"
                                gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), leSQL_str)
                            End If
                        End If
                    End If
                End If

                laProjRowBill(0).EndEdit()

            End If

        Next

        ' Holds final invoice numbers only. It stays Nothing when every bill was a draft.
        If Not laInvNums Is Nothing Then
            If laInvNums.GetUpperBound(0) >= 0 Then
                f_proUpdateLastInvNum(laInvNums)
            End If
        End If

        If Not lOleDBDataAdapter_TransTab Is Nothing Then
            lOleDBDataAdapter_TransTab.Dispose()
            lOleDBCommandBuilder_TransTab.Dispose()
            lDataTable_TransTab.Dispose()
        End If
        lDataRow_TransTab = Nothing

    End Sub

#End Region

End Class
