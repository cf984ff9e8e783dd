''' <summary>Billing pages: bill review, write-up, invoice review and memo, manual invoices, payments.</summary>
Public Class BillingTests
    Implements IClassFixture(Of SiteWithDataFile)

    ''' <summary>
    ''' One data file shared by every test of this class; the tests seed rows under client and
    ''' project IDs no other test here uses, and tests that change shared settings put them back in
    ''' Finally blocks.
    ''' </summary>
    Private ReadOnly _site As SiteWithDataFile

    Public Sub New(ByVal site As SiteWithDataFile)
        _site = site
    End Sub

    <Fact>
    Public Sub Processing_a_reviewed_bill_makes_an_invoice_that_invoice_review_lists()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CBR", "PBR")
        ' Three hours at rate 50 with WUD 1, status L, posted and billable: the bill to be
        ' processed is 3 × 50 = 150.
        _site.Execute("INSERT INTO TimeEntry (TEID, EmployeeID, ProjectID, ActivityID, TEDate, TEHours, TEBillRate, WUD, TETax1, TETax2, TETax3, TEBillStatus, TEBill, TEPosted, TEXtraWork, TEDescription) " &
             "VALUES ('" & Guid.NewGuid().ToString() & "','SUPERVISOR','PBR','A1',?,3,50,1,0,0,0,'L',-1,-1,0,'design')", Today)
        b.Get("Billing/BReview.aspx")
        ' Bill review lists only clients from txtFrom to txtTo, here just CBR.
        b.Post(Fields("txtFrom", "CBR", "txtTo", "CBR"), "lnkRefresh")
        Assert.Contains(">PBR<", b.Html)
        ' With no row text, SelectRow picks the first row, the only one in this range.
        b.SelectRow("gridBR")
        b.Post(Nothing, "lnkProcess")
        Assert.Contains("Selected Bill was Successfully Processed.", b.Alerts())
        ' PayID IS NULL keeps to the invoice row, since payment rows (PayID set, as another test
        ' inserts) share TransactionTable.
        Assert.Equal("150", _site.Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PBR' AND PayID IS NULL").ToString())
        ' The time entry billed by the invoice moves from L to P.
        Assert.Equal("P", _site.Scalar("SELECT TEBillStatus FROM TimeEntry WHERE ProjectID='PBR'").ToString())

        InvoiceReviewOf(b, "PBR")
        ' Invoice review lists the project with the 150 billed in its third cell.
        Assert.Matches(">PBR</td><td>[^<]*</td><td>150<", b.Html)
    End Sub

    <Fact>
    Public Sub Processing_a_bill_keeps_its_fractional_hours_and_the_expense_tax_billed_to_date()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CBH", "PBH")
        ' An earlier invoice for the same project gets expense 100 and expense tax 5, which the
        ' new invoice must carry as tax billed to date.
        Dim earlier As String = SeedInvoice("PBH", "CBH", "7401", 105)
        _site.Execute("UPDATE TransactionTable SET ExpAmt = 100, ExpTaxAmt = 5 WHERE TransactionID = '" & earlier & "'")
        ' 2.5 hours at 40, so the fractional hours can be checked.
        SeedTime("PBH", 2.5, 40)
        b.Get("Billing/BReview.aspx")
        b.Post(Fields("txtFrom", "CBH", "txtTo", "CBH"), "lnkRefresh")
        b.SelectRow("gridBR", "PBH")
        b.Post(Nothing, "lnkProcess")
        Assert.Contains("Selected Bill was Successfully Processed.", b.Alerts())
        ' The new invoice's row must show hours 2.5 (not rounded) and 5 billed to date; the
        ' earlier invoice is left out by its number.
        Assert.Equal("2.5|5", String.Join("|", _site.Rows("SELECT calcHoursWorked, calcExpTaxAmtBilledToDate FROM TransactionTable WHERE ProjectID='PBH' AND TransactionInvNum <> '7401'")))
    End Sub

    <Fact>
    Public Sub A_payment_applied_to_an_invoice_lowers_its_balance_and_deleting_it_restores_the_balance()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CPY", "PPY")
        SeedInvoice("PPY", "CPY", "7001", 300)
        b.Get("Payments/Payment.aspx")
        b.Post(Fields("txtInv_ClientID", "CPY"), "lnkRefresh")
        ' The first grid row with an invoice tick box, here invoice 7001's.
        Dim row As String = RowPrefix(b.Html, "grdApplyPayments", "chkSelInv")
        ' 100 paid, all applied to 7001, nothing left over, reference CHK 9 to find the payment
        ' by.
        b.Post(Fields("txtAmount", "100", row & "chkSelInv", "on", row & "txtAmntApp", "100", "txtrem", "0", "txtReference", "CHK 9"), "lnkSave")
        Assert.Equal("100", _site.Scalar("SELECT PayAmt FROM Payment WHERE PayRef='CHK 9'").ToString())
        ' The invoice row reads amount 300, paid 100, balance 200.
        Assert.Matches(">7001</td><td>[^<]*</td><td>300</td><td>100</td><td>200<", b.Html)
        b.SelectRow("gridPreviousPayments", "7001")
        ' The payment is deleted from the previous payments grid, picked by its invoice number.
        b.Post(Nothing, "lnkDelete")
        Assert.Contains("Payment deleted successfully.", b.Alerts())
        Assert.Equal("0", _site.Scalar("SELECT COUNT(*) FROM Payment WHERE PayRef='CHK 9'").ToString())
        b.Post(Nothing, "lnkPrint")
        ' The report viewed after lnkPrint must not show the raw PayID field name.
        Assert.DoesNotContain("{TransactionTable.PayID}", b.Get("WebiReports/Report_View.aspx"))
        b.Get("Payments/Payment.aspx")
        b.Post(Fields("txtInv_ClientID", "CPY"), "lnkRefresh")
        ' After the delete the row reads 300, 0, 300 again.
        Assert.Matches(">7001</td><td>[^<]*</td><td>300</td><td>0</td><td>300<", b.Html)
    End Sub

    <Fact>
    Public Sub A_retainer_applied_beyond_what_was_paid_is_cut_to_the_available_amount()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CRT", "PRT")
        SeedInvoice("PRT", "CRT", "7002", 300)
        b.Get("Payments/Payment.aspx")
        ' Ticking chkApplyRet records 50 as a retainer on PRT, kept on the project row.
        b.Post(Fields("txtAmount", "50", "chkApplyRet", "on", "txtInv_ClientID", "CRT", "txtProjectID", "PRT"), "lnkSave")
        Assert.Contains("Retainer recorded successfully.", b.Alerts())
        Assert.Equal("50", _site.Scalar("SELECT ProjectConRetainer FROM Project WHERE ProjectID='PRT'").ToString())

        b.Post(Fields("txtInv_ClientID", "CRT", "txtProjectID", "PRT"), "lnkRefresh")
        Dim row As String = RowPrefix(b.Html, "grdApplyPayments", "chkSelInv")
        ' Applying 80 with pay method 10 is more than the 50 retainer on hand.
        b.Post(Fields("txtAmount", "80", "ddPayMethod", "10", row & "chkSelInv", "on", row & "txtAmntApp", "80", "txtrem", "0"), "lnkSave")
        Assert.Contains("The retainer Amount available for this Project is 50 .You are trying to apply a retainer amount of 80.", b.Alerts())
        ' The amount box comes back set to the 50 available.
        Assert.Equal("50", b.FormFields()("txtAmount"))
        ' No payment row of method 'A' may have been written.
        Assert.Equal("0", _site.Scalar("SELECT COUNT(*) FROM Payment WHERE PayMethod='A'").ToString())
    End Sub

    <Fact>
    Public Sub An_invoice_with_payments_cannot_be_reversed()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CRV", "PRV")
        SeedInvoice("PRV", "CRV", "7003", 120)
        Dim payId As String = Guid.NewGuid().ToString()
        ' A 20 payment for CRV, then a TransactionTable row applying it to invoice 7003.
        _site.Execute("INSERT INTO Payment (PayID, PayDate, PayMethod, PayAmt, PayRetainer, ClientID) VALUES ('" & payId & "',?,'1',20,0,'CRV')", Today)
        _site.Execute("INSERT INTO TransactionTable (TransactionID, TransactionInvNum, ProjectID, ClientID, PayID, TransactionPayAmtApplied, TransactionJointInv, TransactionManInv) VALUES ('" & Guid.NewGuid().ToString() & "','7003','PRV','CRV','" & payId & "',20,0,0)")
        InvoiceReviewOf(b, "PRV")
        b.SelectRow("gridIR", "PRV")
        b.Post(Nothing, "lnkReverse")
        ' A payment on the invoice blocks reversing it.
        Assert.Contains("Invoice #:7003 can not be reversed until you delete the payments associated with this invoice.", b.Alerts())
        ' Both rows of 7003, the invoice and its payment line, must still be there.
        Assert.Equal("2", _site.Scalar("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum='7003'").ToString())
    End Sub

    <Fact>
    Public Sub The_write_up_page_takes_a_percent_or_a_plain_number_and_refuses_other_text_or_a_write_down_beyond_100()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CWU", "PWU")
        ' Two hours at 40, factor WUD 1 to start.
        _site.Execute("INSERT INTO TimeEntry (TEID, EmployeeID, ProjectID, ActivityID, TEDate, TEHours, TEBillRate, WUD, TETax1, TETax2, TETax3, TEBillStatus, TEBill, TEPosted, TEXtraWork, TEDescription) " &
             "VALUES ('" & Guid.NewGuid().ToString() & "','SUPERVISOR','PWU','A1',?,2,40,1,0,0,0,'L',-1,-1,0,'draft')", Today)
        b.Get("Billing/BReview.aspx")
        b.Post(Fields("txtFrom", "CWU", "txtTo", "CWU"), "lnkRefresh")
        b.SelectRow("gridBR")
        b.Post(Nothing, "lnkWriteUp")
        Assert.EndsWith("/Billing/WriteUpPage.aspx", New Uri(b.Url).AbsolutePath)
        ' The row prefix is read again before each later post, since every answer re-renders the
        ' grid.
        Dim row As String = RowPrefix(b.Html, "gridTE", "chkSelect")
        ' Text that is no number is refused by alert.
        b.Post(Fields("txtWUDPercentage", "ten", row & "chkSelect", "on"), "lnkUpdate")
        Assert.Contains("Write-Up / Write Down Amount is incorrect", b.Alerts())
        b.Post(Fields("txtWUDPercentage", "-20", row & "chkSelect", "on"), "lnkUpdate")
        ' A plain -20 counts as percent: factor 1 − 0.20 = 0.8, checked to three decimal places.
        Assert.Equal(0.8, CDbl(_site.Scalar("SELECT WUD FROM TimeEntry WHERE ProjectID='PWU'")), 3)
        b.Post(Fields("txtWUDPercentage", "-150", RowPrefix(b.Html, "gridTE", "chkSelect") & "chkSelect", "on"), "lnkUpdate")
        ' −150 would take off more than the whole amount and is refused.
        Assert.Contains("You cannot Write down more than 100%", b.Alerts())
        ' The refused write-down leaves the factor at 0.8.
        Assert.Equal(0.8, CDbl(_site.Scalar("SELECT WUD FROM TimeEntry WHERE ProjectID='PWU'")), 3)
        b.Post(Fields("txtWUDPercentage", "10%", RowPrefix(b.Html, "gridTE", "chkSelect") & "chkSelect", "on"), "lnkUpdate")
        ' "10%" replaces the factor with 1 + 0.10 = 1.1, not 0.8 raised further.
        Assert.Equal(1.1, CDbl(_site.Scalar("SELECT WUD FROM TimeEntry WHERE ProjectID='PWU'")), 3)
    End Sub

    <Fact>
    Public Sub A_write_up_of_an_entry_another_user_deleted_meanwhile_tells_the_user_it_was_not_saved()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CWC", "PWC")
        SeedTime("PWC", 2, 40)
        b.Get("Billing/BReview.aspx")
        b.Post(Fields("txtFrom", "CWC", "txtTo", "CWC"), "lnkRefresh")
        b.SelectRow("gridBR")
        b.Post(Nothing, "lnkWriteUp")
        ' The time entry is deleted behind the open write-up page, as another user might.
        _site.Execute("DELETE FROM TimeEntry WHERE ProjectID='PWC'")
        b.Post(Fields("txtWUDPercentage", "-20", RowPrefix(b.Html, "gridTE", "chkSelect") & "chkSelect", "on"), "lnkUpdate")
        Assert.Contains("Write-Up / Write Down could not be saved", b.Alerts())
    End Sub

    <Fact>
    Public Sub A_manual_invoice_is_saved_with_its_lines_total()
        Dim b As Browser = ManualInvoiceWithASurveyLine("CMI", "PMI")
        ' Processing asks for a confirmation whose answer goes into Hidden1; the test fails with
        ' this message if the field is absent.
        Assert.True(b.FormFields().ContainsKey("Hidden1"), "the process confirm has no Hidden1 field to fill")
        b.Post(Fields("Hidden1", "false"), "lnkProcess")
        ' The invoice total equals its one line, 400; TransactionManInv = -1 marks it as manual,
        ' as SeedInvoice's manual argument does.
        Assert.Equal("400", _site.Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PMI' AND TransactionManInv=-1").ToString())
        Assert.Equal("Survey", _site.Scalar("SELECT ManInvDetailDesc FROM ManInvDetail INNER JOIN TransactionTable ON ManInvDetail.TransactionID = TransactionTable.TransactionID WHERE ProjectID='PMI'").ToString())
    End Sub

    <Fact>
    Public Sub A_manual_invoice_dated_on_a_day_its_month_lacks_is_not_saved_and_the_user_is_told()
        Dim b As Browser = ManualInvoiceWithASurveyLine("CMD", "PMD")
        ' Day 31 in month 4 names a day the month lacks.
        b.Post(Fields("Hidden1", "false", "ddday", "31", "ddMonth", "4"), "lnkProcess")
        Assert.Contains("The invoice could not be processed.", b.Alerts())
        ' Nothing at all may be stored for the project.
        Assert.Equal("0", _site.Scalar("SELECT COUNT(*) FROM TransactionTable WHERE ProjectID='PMD'").ToString())
    End Sub

    <Fact>
    Public Sub A_manual_invoice_keeps_its_lines_when_another_user_opens_a_new_one()
        Dim b As Browser = ManualInvoiceWithASurveyLine("CMU", "PMU")
        ' A second login opens the manual invoice page before the first processes its invoice.
        _site.LoggedIn().Get("Billing/ManualInvoice.aspx")
        b.Post(Fields("Hidden1", "false"), "lnkProcess")
        ' The first user's line must be saved under its own client CMU; rows with no amount are
        ' left out.
        Assert.Equal("CMU|Survey", String.Join("|", _site.Rows("SELECT ClientID, ManInvDetailDesc FROM ManInvDetail INNER JOIN TransactionTable ON ManInvDetail.TransactionID = TransactionTable.TransactionID WHERE ProjectID='PMU' AND ManInvDetailAmt IS NOT NULL")))
    End Sub

    <Fact>
    Public Sub A_manual_invoice_from_an_estimate_keeps_its_less_amount_billed_line()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CMEST", "PMEST")
        SeedInvoice("PMEST", "CMEST", "7601", 830)
        ' An active estimate EMEST with one activity line of 10 hours at 100, that is 1000.
        _site.Execute("INSERT INTO Budget (BudgetID, BudgetGroupDesc, Status, IsEstimate) VALUES ('EMEST', 'Estimate', 'Active', -1)")
        _site.Execute("INSERT INTO BudgetActivity (BAID, BudgetID, ActivityID, BADescription, BAHours, BARate) VALUES ('" & Guid.NewGuid().ToString() & "', 'EMEST', 'A1', 'Design', 10, 100)")
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtProjectID", "PMEST"), "txtProjectID")
        ' Choosing the estimate fills the invoice from it.
        b.Post(Fields("ddEstimate", "EMEST"), "ddEstimate")
        b.Post(Fields("Hidden1", "false"), "lnkProcess")
        ' Lines in order: Design 1000, then Less Amount Billed −830 for the earlier invoice.
        Assert.Equal("Design|1000|Less Amount Billed|-830", String.Join("|", _site.Rows("SELECT ManInvDetailDesc, ManInvDetailTot FROM ManInvDetail INNER JOIN TransactionTable ON ManInvDetail.TransactionID = TransactionTable.TransactionID WHERE ProjectID='PMEST' AND ManInvDetailAmt IS NOT NULL ORDER BY ManInvLineNum")))
        ' Total 1000 − 830 = 170.
        Assert.Equal("170", _site.Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PMEST' AND TransactionManInv=-1").ToString())
    End Sub

    <Fact>
    Public Sub A_manual_invoice_from_an_estimate_bills_a_half_done_expense_with_its_markup_under_plain_item_ids()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CMMK", "PMMK")
        _site.Execute("INSERT INTO Budget (BudgetID, BudgetGroupDesc, Status, IsEstimate) VALUES ('EMMK', 'Estimate', 'Active', -1)")
        ' Activity line of 2 hours at 100: 200.
        _site.Execute("INSERT INTO BudgetActivity (BAID, BudgetID, ActivityID, BADescription, BAHours, BARate) VALUES ('" & Guid.NewGuid().ToString() & "', 'EMMK', 'A1', 'Design', 2, 100)")
        'half of 10 prints at 20 done, marked up 10 percent: 110
        _site.Execute("INSERT INTO BudgetExpense (BEID, BudgetID, ExpID, BEDescription, BEUnits, BEAmt, BEMarkup, PercentComplete) VALUES ('" & Guid.NewGuid().ToString() & "', 'EMMK', 'X1', 'Prints', 10, 20, 10, 50)")
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtProjectID", "PMMK"), "txtProjectID")
        b.Post(Fields("ddEstimate", "EMMK"), "ddEstimate")
        b.Post(Fields("Hidden1", "false"), "lnkProcess")
        ' 200 for the activity plus 110 for the expense gives 310.
        Assert.Equal("310", _site.Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PMMK' AND TransactionManInv=-1").ToString())
        ' Item IDs are stored as plain A1 and X1.
        Assert.Equal("A1|X1", String.Join("|", _site.Rows("SELECT ManInvItemID FROM ManInvDetail INNER JOIN TransactionTable ON ManInvDetail.TransactionID = TransactionTable.TransactionID WHERE ProjectID='PMMK' AND ManInvItemID IS NOT NULL ORDER BY ManInvLineNum")))
    End Sub

    <Fact>
    Public Sub A_manual_invoice_from_unbilled_time_and_expenses_bills_both()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CMTE", "PMTE")
        ' Two hours at 100 with status N, i.e. not yet read into a bill.
        SeedTime("PMTE", 2, 100, "N")
        'an expense as the expense log writes it (no write-up factor)
        _site.Execute("INSERT INTO ExpenseLog (ELID, EmployeeID, ProjectID, ExpID, ELDescription, ELCost, ELUnits, ELMarkUp, ELChgAmt, ELDate, ELBilled, ELBillable, ELPosted, ELTax1, ELTax2, ELTax3) " &
             "VALUES ('" & Guid.NewGuid().ToString() & "','SUPERVISOR','PMTE','X1','Taxi',20,1,0,20,?,'N',-1,-1,0,0,0)", Today)
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtProjectID", "PMTE"), "txtProjectID")
        ' lnkRefreshTE reads the project's unbilled time and expenses into the invoice.
        b.Post(Nothing, "lnkRefreshTE")
        b.Post(Fields("Hidden1", "false"), "lnkProcess")
        ' 2 × 100 for time plus 20 for the taxi: 220.
        Assert.Equal("220", _site.Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PMTE'").ToString())
    End Sub

    <Fact>
    Public Sub Time_read_into_a_manual_invoice_is_free_again_when_a_new_invoice_is_started()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CMHL", "PMHL")
        SeedTime("PMHL", 2, 100, "N")
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtProjectID", "PMHL"), "txtProjectID")
        b.Post(Nothing, "lnkRefreshTE")
        ' Reading the time in holds it with status L.
        Assert.Equal("L", _site.Scalar("SELECT TEBillStatus FROM TimeEntry WHERE ProjectID='PMHL'").ToString())
        b.Post(Nothing, "lnkNew")
        ' Starting a new invoice puts it back to N, free to bill.
        Assert.Equal("N", _site.Scalar("SELECT TEBillStatus FROM TimeEntry WHERE ProjectID='PMHL'").ToString())
    End Sub

    <Fact>
    Public Sub A_discount_entered_in_bill_review_lowers_the_invoiced_amount()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CDS", "PDS")
        ' Four hours at 100: a net bill of 400 before the discount.
        SeedTime("PDS", 4, 100)
        b.Get("Billing/BReview.aspx")
        b.Post(Fields("txtFrom", "CDS", "txtTo", "CDS"), "lnkRefresh")
        b.SelectRow("gridBR", "PDS")
        Assert.Equal("400", b.FormFields()("txtNetBill"))
        ' The discount and the net it gives, 400 − 50 = 350, are posted together.
        b.Post(Fields("txtDiscount", "50", "txtNetBill", "350"), "lnkProcess")
        Assert.Contains("Selected Bill was Successfully Processed.", b.Alerts())
        Assert.Equal("350", _site.Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PDS'").ToString())
        ' Both the billed 350 and the discount 50 are stored on the invoice.
        Assert.Equal("50", _site.Scalar("SELECT TransactionInvDiscount FROM TransactionTable WHERE ProjectID='PDS'").ToString())
    End Sub

    <Fact>
    Public Sub Bill_review_generates_no_bills_without_a_from_and_to()
        Dim b As Browser = _site.LoggedIn()
        b.Get("Billing/BReview.aspx")
        b.Post(Fields("txtFrom", "CX", "txtTo", ""), "lnkRefresh")
        ' The alert is HTML-decoded, its "&" arriving encoded.
        Assert.Contains("You must enter FROM & TO before generating bills.", WebUtility.HtmlDecode(b.Alerts()))
    End Sub

    <Fact>
    Public Sub A_joint_invoice_bills_the_clients_ticked_projects_under_one_number()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CJI", "PJ1")
        ' A blank client adds no client row; PJ2 goes to the existing client CJI.
        SeedProject("", "PJ2", "CJI")
        SeedTime("PJ1", 3, 50)
        ' PJ1 bills 3 × 50 = 150 and PJ2 bills 2 × 10 = 20.
        SeedTime("PJ2", 2, 10)
        b.Get("Billing/BReview.aspx")
        ' Ticking joint invoice posts back at once and gives the grid its joint columns.
        b.Post(Fields("chkJointInvoice", "on"), "chkJointInvoice")
        b.Post(Fields("txtFrom", "CJI"), "lnkRefresh")
        Dim boxes As New Dictionary(Of String, String)
        ' Each row's control prefix is captured from its chkJoint box; the tick and invoice number
        ' 9001 are filled for each row.
        For Each m As Match In Regex.Matches(b.Html, "name=""(gridBR\$ctl\d+\$)chkJoint""")
            boxes(m.Groups(1).Value & "chkJoint") = "on"
            boxes(m.Groups(1).Value & "txtJInvNo") = "9001"
        Next
        ' Two rows with two fields each make four entries.
        Assert.Equal(4, boxes.Count)
        b.Post(boxes, "lnkProcess")
        Assert.Contains("Joint Invoice was Successfully Processed.", b.Alerts())
        Assert.Equal("2", _site.Scalar("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum='9001' AND TransactionJointInv=-1").ToString())
        ' Both projects bill under 9001: 150 + 20 = 170.
        Assert.Equal("170", _site.Scalar("SELECT SUM(TransactionInvBillAmt) FROM TransactionTable WHERE TransactionInvNum='9001'").ToString())
    End Sub

    <Fact>
    Public Sub A_joint_invoice_keeps_an_edited_amount_when_another_user_refreshes_bill_review()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CJU", "PU1")
        SeedProject("", "PU2", "CJU")
        SeedTime("PU1", 3, 50)
        SeedTime("PU2", 2, 10)
        b.Get("Billing/BReview.aspx")
        b.Post(Fields("chkJointInvoice", "on"), "chkJointInvoice")
        b.Post(Fields("txtFrom", "CJU"), "lnkRefresh")
        b.SelectRow("gridBR", "PU1")
        Assert.Equal("150", b.FormFields()("txtNetBill"))
        ' The net of PU1 is edited to 99 and sent as the selection moves to PU2, so the edit rides
        ' on that postback.
        b.Post(Fields("txtNetBill", "99"), b.SelectTarget("gridBR", "PU2"))

        Dim other As Browser = _site.LoggedIn()
        other.Get("Billing/BReview.aspx")
        ' Another user refreshes bill review on a range with no clients.
        other.Post(Fields("txtFrom", "CX", "txtTo", "CX"), "lnkRefresh")

        Dim boxes As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(b.Html, "name=""(gridBR\$ctl\d+\$)chkJoint""")
            boxes(m.Groups(1).Value & "chkJoint") = "on"
            boxes(m.Groups(1).Value & "txtJInvNo") = "9002"
        Next
        b.Post(boxes, "lnkProcess")
        Assert.Contains("Joint Invoice was Successfully Processed.", b.Alerts())
        ' PU1 must keep the edited 99 while PU2 keeps its 20.
        Assert.Equal("PU1|99|PU2|20", String.Join("|", _site.Rows("SELECT ProjectID, TransactionInvBillAmt FROM TransactionTable WHERE TransactionInvNum='9002' ORDER BY ProjectID")))
    End Sub

    <Fact>
    Public Sub Invoice_review_filters_by_project_and_by_invoice_number()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CF1", "PF1")
        SeedProject("CF2", "PF2")
        SeedInvoice("PF1", "CF1", "7101", 100)
        SeedInvoice("PF2", "CF2", "7102", 200)
        b.Get("Billing/InvReview.aspx")
        b.Post(Fields("chkProj", "on", "txtProj", "PF2"), "lnkRefresh")
        Assert.Contains(">PF2<", b.Html)
        Assert.DoesNotContain(">PF1<", b.Html)
        ' The project filter is cleared and the invoice number filter set, so only 7101's project
        ' may show.
        b.Post(Fields("chkProj", "", "txtProj", "", "chkInv", "on", "txtInvNo", "7101", "lbInvNo", "7101"), "lnkRefresh")
        Assert.Contains(">PF1<", b.Html)
        Assert.DoesNotContain(">PF2<", b.Html)
    End Sub

    <Fact>
    Public Sub An_invoice_memo_written_from_invoice_review_is_saved()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CME", "PME")
        SeedInvoice("PME", "CME", "7201", 100)
        InvoiceReviewOf(b, "PME")
        b.SelectRow("gridIR", "PME")
        b.Post(Nothing, "lnkMemo")
        ' Choosing memo answers with a script that opens the memo window, which is then fetched on
        ' its own.
        Assert.Contains("ShowMemo();", b.Html)
        b.Get("Billing/IRMemo.aspx")
        b.Post(Fields("txtMemo", "Thank you", "txtMemo2", "Net 30"), "lnkSave")
        ' Both memo fields are read in one value, joined with "|" by the SQL || operator.
        Assert.Equal("Thank you|Net 30", _site.Scalar("SELECT TransactionMemo || '|' || TransactionMemo2 FROM TransactionTable WHERE TransactionInvNum='7201'").ToString())
    End Sub

    <Fact>
    Public Sub Reversing_an_invoice_deletes_it_and_frees_its_time_for_billing()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CRS", "PRS")
        Dim transId As String = SeedInvoice("PRS", "CRS", "7301", 150)
        ' A time entry already billed (status B) on that invoice, linked by the returned
        ' TransactionID.
        SeedTime("PRS", 3, 50, "B", transId)
        InvoiceReviewOf(b, "PRS")
        b.SelectRow("gridIR", "PRS")
        b.Post(Nothing, "lnkReverse")
        Assert.Contains("Selected Invoice(s) were Reversed Successfully!", b.Alerts())
        Assert.Equal("0", _site.Scalar("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum='7301'").ToString())
        ' Reversing frees the linked time back to N.
        Assert.Equal("N", _site.Scalar("SELECT TEBillStatus FROM TimeEntry WHERE ProjectID='PRS'").ToString())
    End Sub

    <Fact>
    Public Sub A_voided_invoice_is_listed_as_void_and_is_not_voided_again()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CVD", "PVD")
        SeedInvoice("PVD", "CVD", "7801", 120)
        ' This setting makes lnkReverse void invoices instead of reversing them.
        _site.Execute("INSERT INTO BQSTable (ParamName, ParamValue) VALUES ('FRMINVREV_VOIDINVOICES', '1')")
        Try
            InvoiceReviewOf(b, "PVD")
            b.SelectRow("gridIR", "PVD")
            b.Post(Nothing, "lnkReverse")
            Assert.Contains("Selected Invoice(s) were Voided  Successfully!", b.Alerts())
            b.Post(Fields("chkProj", "on", "txtProj", "PVD", "chkShowVoidInvoices", "on"), "lnkRefresh")
            ' With void invoices shown, the row's void box is ticked.
            Assert.Matches("name=""gridIR\$ctl\d+\$chkIsVoid""[^>]*checked", b.Html)
            b.SelectRow("gridIR", "PVD")
            b.Post(Nothing, "lnkReverse")
            ' Reversing the voided invoice again raises no alert at all.
            Assert.Equal("", b.Alerts())
            ' A single archived row shows the invoice was voided once.
            Assert.Equal("1", _site.Scalar("SELECT COUNT(*) FROM TransactionArchive WHERE TransactionInvNum='7801'").ToString())
        Finally
            'voiding instead of reversing would hold for the other invoice review tests
            _site.Execute("DELETE FROM BQSTable WHERE ParamName = 'FRMINVREV_VOIDINVOICES'")
        End Try
    End Sub

    <Fact>
    Public Sub A_saved_manual_invoice_is_opened_edited_and_saved_again_with_all_its_lines()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CME2", "PMEA")
        ' 7401 has two lines, 100 and 50 (total 150); 7402 has one of 200.
        SeedManualInvoice("PMEA", "CME2", "7401", "Old A", 100, "Old A2", 50)
        SeedManualInvoice("PMEA", "CME2", "7402", "Old B", 200)
        b.Get("Billing/ManualInvoice.aspx")
        Assert.Contains("<option value=""7402"">7402</option>", b.Html) 'the previous invoices to copy from
        Dim id As String = _site.Scalar("SELECT TransactionID FROM TransactionTable WHERE TransactionInvNum='7401'").ToString()
        ' The list's value is the invoice's TransactionID, its text the invoice number.
        b.Post(Fields("ddInvNum", id), "ddInvNum")
        Assert.Equal("7401", b.FormFields()("txtInv"))
        b.Post(Nothing, b.SelectTarget("grdManualInv", "Old A", "Edit"))
        Dim row As String = RowPrefix(b.Html, "grdManualInv", "txtEditAmount")
        ' Old A becomes New A at 250 through the grid's edit and update links.
        b.Post(Fields(row & "txtEditDescription", "New A", row & "txtEditAmount", "250"), b.SelectTarget("grdManualInv", "", "Update"))
        b.Post(Fields("Hidden1", "false"), "lnkProcess")
        ' New total 250 + 50 = 300, so the untouched line was kept.
        Assert.Equal("300", _site.Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE TransactionInvNum='7401'").ToString())
        Assert.Equal("New A|Old A2", String.Join("|", _site.Rows("SELECT ManInvDetailDesc FROM ManInvDetail INNER JOIN TransactionTable ON ManInvDetail.TransactionID = TransactionTable.TransactionID WHERE TransactionInvNum='7401' ORDER BY ManInvDetailDesc")))
    End Sub

    <Fact>
    Public Sub A_payment_beyond_the_invoices_becomes_a_retainer_that_pays_a_later_invoice()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CUR", "PUR")
        SeedInvoice("PUR", "CUR", "7501", 300)
        b.Get("Payments/Payment.aspx")
        b.Post(Fields("txtInv_ClientID", "CUR", "txtProjectID", "PUR"), "lnkRefresh")
        Dim row As String = RowPrefix(b.Html, "grdApplyPayments", "chkSelInv")
        ' 400 paid, 300 applied to 7501, remainder 100.
        b.Post(Fields("txtAmount", "400", row & "chkSelInv", "on", row & "txtAmntApp", "300", "txtrem", "100"), "lnkSave")
        ' The remainder is stored as a retainer payment of 100 for the client.
        Assert.Equal("100", _site.Scalar("SELECT PayAmt FROM Payment WHERE PayRetainer=-1 AND ClientID='CUR'").ToString())

        SeedInvoice("PUR", "CUR", "7502", 80)
        b.Post(Fields("txtInv_ClientID", "CUR", "txtProjectID", "PUR"), "lnkRefresh")
        Assert.Equal("$100.00", b.FormFields()("txtProjectRetainerAvailable"))
        ' The last tick box row is used, that of 7502 here.
        row = Regex.Matches(b.Html, "name=""(grdApplyPayments\$ctl\d+\$)chkSelInv""").Cast(Of Match)().Last().Groups(1).Value
        b.Post(Fields("txtAmount", "80", "ddPayMethod", "10", row & "chkSelInv", "on", row & "txtAmntApp", "80", "txtrem", "0"), "lnkSave")
        ' 80 of the retainer goes on 7502, recorded on its payment line.
        Assert.Equal("80", _site.Scalar("SELECT InvRetainerAmtApplied FROM TransactionTable WHERE TransactionInvNum='7502' AND PayID IS NOT NULL").ToString())
        ' 100 − 80 leaves 20 available.
        Assert.Equal("20", b.FormFields()("txtProjectRetainerAvailable"))
    End Sub

    <Fact>
    Public Sub The_billing_navigator_opens_the_billing_tabs_and_lists_open_invoices_for_review()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CNV", "PNV")
        SeedInvoice("PNV", "CNV", "7701", 300)
        b.Get("BillingNavigator.aspx")
        Assert.Contains("OpenTabbedPage(&#39;Billing/Billing.aspx&#39;,&#39;InvReview&#39;,&#39;pnlTabIR&#39;)", b.Html)
        ' The open invoice count and total are shown in the navigator.
        Assert.Matches("> You have \d+ open Invoices - \$[\d,.]+<", b.Html)
        b.Post(Fields("lbInvoices", "OPEN"), "lnkShowInvoices")
        ' Showing open invoices answers with a script that opens invoice review.
        Assert.Contains("OpenPage('Billing/InvReview.aspx','InvReview')", b.Html)
        b.Get("Billing/InvReview.aspx")
        ' Rows per page are set to 100 for PNV's row to be listed.
        b.Post(Fields("ddRows", "100"), "ddRows")
        Assert.Matches(">PNV</td><td>[^<]*</td><td>300<", b.Html)
        b.Get("Billing/Billing.aspx?tabname=pnlTabIR")
        Assert.Contains("showBillingPages('lnkIR','InvReview.aspx')", b.Html)
        b.Get("Billing/Billing.aspx?tabname=pnlTabPayment")
        Assert.Contains("showBillingPages('lnkPayment','../Payments/Payment.aspx')", b.Html)
    End Sub

    <Fact>
    Public Sub A_column_unticked_in_the_column_chooser_is_hidden_in_bill_review_until_ticked_again()
        Dim b As Browser = _site.LoggedIn()
        SeedProject("CCC", "PCC")
        SeedTime("PCC", 2, 40)
        b.Get("Billing/BReview.aspx")
        b.Post(Nothing, "LnkColChooser")
        Assert.Contains("window.open('../ColumnChooser.aspx'", b.Html)
        b.Get("ColumnChooser.aspx")
        ' The Bill column's box is disabled, so it cannot be hidden.
        Assert.Matches("<input[^>]*disabled[^>]*>\s*<label[^>]*>Bill<", b.Html)
        ' Item 6 of the CheckBoxList (ASP.NET names items list$index) is posted blank, i.e.
        ' unticked.
        b.Click("cmdSave", Fields("chkColumns$6", ""))
        Try
            Assert.Contains("window.close()", b.Html)
            b.Get("Billing/BReview.aspx")
            b.Post(Fields("txtFrom", "CCC", "txtTo", "CCC"), "lnkRefresh")
            Assert.Contains(">PCC<", b.Html)
            ' Item 6 is the Description column, which vanishes while Contract stays.
            Assert.DoesNotContain(">Description<", b.Html)
            Assert.Contains(">Contract<", b.Html)
            b.Post(Nothing, "LnkColChooser")
            b.Get("ColumnChooser.aspx")
            ' Ticking item 6 again brings Description back.
            b.Click("cmdSave", Fields("chkColumns$6", "on"))
            b.Get("Billing/BReview.aspx")
            b.Post(Fields("txtFrom", "CCC", "txtTo", "CCC"), "lnkRefresh")
            Assert.Contains(">Description<", b.Html)
        Finally
            'the saved columns (joint columns hidden) would hold for the other bill review tests
            _site.Execute("DELETE FROM BQSTable WHERE ParamName = 'DRARARA_SUPERVISOR_CCGRIDBRBR'")
        End Try
    End Sub

    <Fact>
    Public Sub Reversing_the_last_invoice_keeps_a_last_number_template_with_letters_between_its_braces()
        ' The stored last invoice number is kept so the Finally block can put it back.
        Dim before As Object = _site.Scalar("SELECT LastInvNum FROM Miscellaneous")
        ' A template whose braces hold a letter as well as digits.
        _site.Execute("UPDATE Miscellaneous SET LastInvNum = 'INV-{A7}'")
        Try
            Dim b As Browser = _site.LoggedIn()
            SeedProject("CLT", "PLT")
            SeedInvoice("PLT", "CLT", "INV-A7", 90)
            InvoiceReviewOf(b, "PLT")
            b.SelectRow("gridIR", "PLT")
            b.Post(Nothing, "lnkReverse")
            Assert.Contains("Selected Invoice(s) were Reversed Successfully!", b.Alerts())
            ' Reversing INV-A7, the last invoice, must leave the template as it was.
            Assert.Equal("INV-{A7}", _site.Scalar("SELECT LastInvNum FROM Miscellaneous").ToString())
        Finally
            _site.Execute("UPDATE Miscellaneous SET LastInvNum = ?", before)
        End Try
    End Sub

    ' --- helpers ---

    ''' <summary>A new manual invoice for the project, with one edited line: Survey, 400, no tax.</summary>
    Private Function ManualInvoiceWithASurveyLine(ByVal client As String, ByVal project As String) As Browser
        ' Helper: a new manual invoice for a freshly seeded project, left unprocessed so each test
        ' can post its own processing.
        Dim b As Browser = _site.LoggedIn()
        SeedProject(client, project)
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(Fields("txtProjectID", project), "txtProjectID")
        ' The Edit link of the grid's blank line, found by an empty row text.
        Dim edit As String = b.SelectTarget("grdManualInv", "", "Edit")
        b.Post(Nothing, edit)
        Dim row As String = RowPrefix(b.Html, "grdManualInv", "txtEditAmount")
        ' The same Edit target is posted again, carrying description, amount 400 and tax 0.
        b.Post(Fields(row & "txtEditDescription", "Survey", row & "txtEditAmount", "400", row & "txtEditTaxPerc", "0"), edit)
        Return b
    End Function

    ''' <summary>A client (unless blank) and a T&E project of the given (or that) client.</summary>
    Private Sub SeedProject(ByVal client As String, ByVal project As String, Optional ByVal ofClient As String = "")
        ' A blank client skips the client row; the company name is built in SQL as "Client " ||
        ' id.
        If client <> "" Then _site.Execute("INSERT INTO Client (ClientID, ClientCompany, Status) VALUES (?, 'Client ' || ?, -1)", client, client)
        ' With ofClient set, the project joins that existing client instead.
        If ofClient <> "" Then client = ofClient
        ' A T&E project with no contract amount, retainer, interest or taxes, so the tests'
        ' amounts come only from their own time, expenses and invoices.
        _site.Execute("INSERT INTO Project (ProjectID, ProjectName, ClientID, ProjectConType, ProjectConAmt, ProjectConRetainer, ProjectIsPhase, EmployeeID, Status, ProjectStatus, AlwaysInBR, ProjectIRate, ProjectIRateDays, MainServiceTax, MainExpenseTax) " &
             "VALUES (?, 'Project ' || ?, ?, 'T&E', 0, 0, 0, 'SUPERVISOR', -1, 'Active', 0, 0, 0, 0, 0)", project, project, client)
        ' A1 is shared by every seeded time entry and estimate; OR IGNORE lets each test insert it
        ' again on the shared data file.
        _site.Execute("INSERT OR IGNORE INTO Activity (ActivityID, ActivityDescription) VALUES ('A1', 'Design')")
    End Sub

    ''' <summary>
    ''' Returns the new TransactionID, so time entries and manual invoice lines can be linked to the
    ''' invoice; manual −1 marks a manual invoice.
    ''' </summary>
    Private Function SeedInvoice(ByVal project As String, ByVal client As String, ByVal invNum As String, ByVal amount As Double, Optional ByVal manual As Integer = 0) As String
        Dim id As String = Guid.NewGuid().ToString()
        _site.Execute("INSERT INTO TransactionTable (TransactionID, TransactionInvNum, ProjectID, ClientID, InvoiceDate, TransactionDate, TransactionInvBillAmt, TransactionInvSendBillFlag, TransactionJointInv, TransactionManInv, CurrentMultiplier, EmployeeID) " &
             "VALUES ('" & id & "', ?, ?, ?, ?, ?, ?, 'L', 0, ?, 1, 'SUPERVISOR')", invNum, project, client, Today, Today, amount, manual)
        Return id
    End Function

    ''' <summary>A manual invoice of the given lines (description, amount, ...).</summary>
    Private Sub SeedManualInvoice(ByVal project As String, ByVal client As String, ByVal invNum As String, ByVal ParamArray lines() As Object)
        Dim total As Double = 0
        ' Lines alternate description and amount, so odd indexes are the amounts: ("Old A", 100,
        ' "Old A2", 50) totals 150.
        For i As Integer = 1 To lines.Length - 1 Step 2
            total += CDbl(lines(i))
        Next
        ' The invoice row is written first; its ID is linked to each line.
        Dim id As String = SeedInvoice(project, client, invNum, total, -1)
        For i As Integer = 0 To lines.Length - 2 Step 2
            ' With no tax the amount is also the line total; line numbers are i \ 2: 0, 1, …
            _site.Execute("INSERT INTO ManInvDetail (ManInvDetailID, TransactionID, ManInvDetailDesc, ManInvDetailAmt, ManInvDetailTaxPerc, ManInvDetailTaxAmt, ManInvDetailTot, ExpFlag, ManInvItemType, ManInvLineNum) " &
                 "VALUES ('" & Guid.NewGuid().ToString() & "', '" & id & "', ?, ?, 0, 0, ?, 0, 1, ?)", lines(i), lines(i + 1), lines(i + 1), i \ 2)
        Next
    End Sub

    ''' <summary>A posted, billable time entry of today by the supervisor.</summary>
    Private Sub SeedTime(ByVal project As String, ByVal hours As Double, ByVal rate As Double, Optional ByVal status As String = "L", Optional ByVal transId As String = Nothing)
        ' Status defaults to L; a missing transId is written as DBNull. With WUD 1 a line bills
        ' hours × rate, e.g. 2.5 × 40 = 100.
        _site.Execute("INSERT INTO TimeEntry (TEID, EmployeeID, ProjectID, ActivityID, TEDate, TEHours, TEBillRate, WUD, TETax1, TETax2, TETax3, TEBillStatus, TEBill, TEPosted, TEXtraWork, TEDescription, TransactionID) " &
             "VALUES ('" & Guid.NewGuid().ToString() & "','SUPERVISOR',?,'A1',?,?,?,1,0,0,0,?,-1,-1,0,'work',?)", project, Today, hours, rate, status, If(transId, CObj(DBNull.Value)))
    End Sub

    ''' <summary>Invoice review listing the invoices of one project (its project filter).</summary>
    Private Shared Sub InvoiceReviewOf(ByVal b As Browser, ByVal project As String)
        b.Get("Billing/InvReview.aspx")
        ' Only the project filter is ticked, so just that project's invoices are listed.
        b.Post(Fields("chkProj", "on", "txtProj", project), "lnkRefresh")
    End Sub

    ''' <summary>The name prefix (grid$ctlNN$) of the first grid row holding the named control.</summary>
    Private Shared Function RowPrefix(ByVal html As String, ByVal grid As String, ByVal control As String) As String
        ' The first row holding the control, e.g. "gridTE$ctl02$" for chkSelect; the grid name
        ' goes into the pattern as given.
        Dim m As Match = Regex.Match(html, "name=""(" & grid & "\$ctl\d+\$)" & control & """")
        ' Fails with the control and grid named if the grid has no such row.
        Assert.True(m.Success, "no " & control & " in " & grid)
        Return m.Groups(1).Value
    End Function
End Class
