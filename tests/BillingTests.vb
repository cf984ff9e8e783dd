Imports Mono.Data.Sqlite

''' <summary>The site with its own new JET data file, under the site's scratch root.</summary>
Public Class BillingSite
    Inherits Site

    Public ReadOnly DataFile As String

    Public Sub New()
        Dim name As String = Guid.NewGuid().ToString("N")
        DataFile = Root & "/data/" & name & "/" & name & ".mdb"
        Dim b As Browser = Browser()
        b.Get("")
        b.Get("Admin/frmStartupOptions.aspx?ReturnURL=" & BaseUrl & "default.aspx&ReturnPath=" & Root & "&OpenAs=NEW")
        b.Click("cmdOK")
        b.Click("cmdOK", New Dictionary(Of String, String) From {{"txtCompanyName", "Billing Co"}, {"txtDatabaseName", DataFile.Replace("/", "\")}})
    End Sub
End Class

''' <summary>Billing pages (issue 5): bill review, write-up, invoice review and memo, manual invoices, payments.</summary>
Public Class BillingTests
    Implements IClassFixture(Of BillingSite)

    Private ReadOnly _site As BillingSite

    Public Sub New(ByVal site As BillingSite)
        _site = site
    End Sub

    <Fact>
    Public Sub Processing_a_reviewed_bill_makes_an_invoice_that_invoice_review_lists()
        Dim b As Browser = LoggedIn()
        SeedProject("CBR", "PBR")
        Exec("INSERT INTO TimeEntry (TEID, EmployeeID, ProjectID, ActivityID, TEDate, TEHours, TEBillRate, WUD, TETax1, TETax2, TETax3, TEBillStatus, TEBill, TEPosted, TEXtraWork, TEDescription) " &
             "VALUES ('" & Guid.NewGuid().ToString() & "','SUPERVISOR','PBR','A1',?,3,50,1,0,0,0,'L',-1,-1,0,'design')", Today)
        b.Get("Billing/BReview.aspx")
        b.Post(New Dictionary(Of String, String) From {{"txtFrom", "CBR"}, {"txtTo", "CBR"}}, "lnkRefresh")
        Assert.Contains(">PBR<", b.Html)
        b.Post(Nothing, SelectTarget(b.Html, "gridBR"))
        b.Post(Nothing, "lnkProcess")
        Assert.Contains("Selected Bill was Successfully Processed.", Alerts(b.Html))
        Assert.Equal("150", Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PBR' AND PayID IS NULL").ToString())
        Assert.Equal("P", Scalar("SELECT TEBillStatus FROM TimeEntry WHERE ProjectID='PBR'").ToString())

        b.Get("Billing/InvReview.aspx")
        b.Post(Nothing, "lnkRefresh")
        Assert.Matches(">PBR</td><td>[^<]*</td><td>150<", b.Html)
    End Sub

    <Fact>
    Public Sub A_payment_applied_to_an_invoice_lowers_its_balance()
        Dim b As Browser = LoggedIn()
        SeedProject("CPY", "PPY")
        SeedInvoice("PPY", "CPY", "7001", 300)
        b.Get("Payments/Payment.aspx")
        b.Post(New Dictionary(Of String, String) From {{"txtInv_ClientID", "CPY"}}, "lnkRefresh")
        Dim row As String = RowPrefix(b.Html, "grdApplyPayments", "chkSelInv")
        b.Post(New Dictionary(Of String, String) From {{"txtAmount", "100"}, {row & "chkSelInv", "on"}, {row & "txtAmntApp", "100"}, {"txtrem", "0"}, {"txtReference", "CHK 9"}}, "lnkSave")
        Assert.Equal("100", Scalar("SELECT PayAmt FROM Payment WHERE PayRef='CHK 9'").ToString())
        Assert.Matches(">7001</td><td>[^<]*</td><td>300</td><td>100</td><td>200<", b.Html)
    End Sub

    <Fact>
    Public Sub A_retainer_applied_beyond_what_was_paid_is_cut_to_the_available_amount()
        Dim b As Browser = LoggedIn()
        SeedProject("CRT", "PRT")
        SeedInvoice("PRT", "CRT", "7002", 300)
        b.Get("Payments/Payment.aspx")
        b.Post(New Dictionary(Of String, String) From {{"txtAmount", "50"}, {"chkApplyRet", "on"}, {"txtInv_ClientID", "CRT"}, {"txtProjectID", "PRT"}}, "lnkSave")
        Assert.Contains("Retainer recorded successfully.", Alerts(b.Html))

        b.Post(New Dictionary(Of String, String) From {{"txtInv_ClientID", "CRT"}, {"txtProjectID", "PRT"}}, "lnkRefresh")
        Dim row As String = RowPrefix(b.Html, "grdApplyPayments", "chkSelInv")
        b.Post(New Dictionary(Of String, String) From {{"txtAmount", "80"}, {"ddPayMethod", "10"}, {row & "chkSelInv", "on"}, {row & "txtAmntApp", "80"}, {"txtrem", "0"}}, "lnkSave")
        Assert.Contains("The retainer Amount available for this Project is 50 .You are trying to apply a retainer amount of 80.", Alerts(b.Html))
        Assert.Equal("50", b.FormFields()("txtAmount"))
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM Payment WHERE PayMethod='A'").ToString())
    End Sub

    <Fact>
    Public Sub An_invoice_with_payments_cannot_be_reversed()
        Dim b As Browser = LoggedIn()
        SeedProject("CRV", "PRV")
        SeedInvoice("PRV", "CRV", "7003", 120)
        Dim payId As String = Guid.NewGuid().ToString()
        Exec("INSERT INTO Payment (PayID, PayDate, PayMethod, PayAmt, PayRetainer, ClientID) VALUES ('" & payId & "',?,'1',20,0,'CRV')", Today)
        Exec("INSERT INTO TransactionTable (TransactionID, TransactionInvNum, ProjectID, ClientID, PayID, TransactionPayAmtApplied, TransactionJointInv, TransactionManInv) VALUES ('" & Guid.NewGuid().ToString() & "','7003','PRV','CRV','" & payId & "',20,0,0)")
        b.Get("Billing/InvReview.aspx")
        b.Post(Nothing, "lnkRefresh")
        b.Post(Nothing, SelectTarget(b.Html, "gridIR", ">PRV<"))
        b.Post(Nothing, "lnkReverse")
        Assert.Contains("Invoice #:7003 can not be reversed until you delete the payments associated with this invoice.", Alerts(b.Html))
        Assert.Equal("2", Scalar("SELECT COUNT(*) FROM TransactionTable WHERE TransactionInvNum='7003'").ToString())
    End Sub

    <Fact>
    Public Sub The_write_up_page_refuses_an_amount_that_is_no_number()
        Dim b As Browser = LoggedIn()
        SeedProject("CWU", "PWU")
        Exec("INSERT INTO TimeEntry (TEID, EmployeeID, ProjectID, ActivityID, TEDate, TEHours, TEBillRate, WUD, TETax1, TETax2, TETax3, TEBillStatus, TEBill, TEPosted, TEXtraWork, TEDescription) " &
             "VALUES ('" & Guid.NewGuid().ToString() & "','SUPERVISOR','PWU','A1',?,2,40,1,0,0,0,'L',-1,-1,0,'draft')", Today)
        b.Get("Billing/BReview.aspx")
        b.Post(New Dictionary(Of String, String) From {{"txtFrom", "CWU"}, {"txtTo", "CWU"}}, "lnkRefresh")
        b.Post(Nothing, SelectTarget(b.Html, "gridBR"))
        b.Post(Nothing, "lnkWriteUp")
        Assert.EndsWith("/Billing/WriteUpPage.aspx", New Uri(b.Url).AbsolutePath)
        Dim row As String = RowPrefix(b.Html, "gridTE", "chkSelect")
        b.Post(New Dictionary(Of String, String) From {{"txtWUDPercentage", "ten"}, {row & "chkSelect", "on"}}, "lnkUpdate")
        Assert.Contains("Write-Up / Write Down Amount is incorrect", Alerts(b.Html))
        b.Post(New Dictionary(Of String, String) From {{"txtWUDPercentage", "10"}, {row & "chkSelect", "on"}}, "lnkUpdate")
        Assert.Equal(1.1, CDbl(Scalar("SELECT WUD FROM TimeEntry WHERE ProjectID='PWU'")), 3)
    End Sub

    <Fact>
    Public Sub A_manual_invoice_is_saved_with_its_lines_total()
        Dim b As Browser = LoggedIn()
        SeedProject("CMI", "PMI")
        b.Get("Billing/ManualInvoice.aspx")
        b.Post(Nothing, "lnkNew")
        b.Post(New Dictionary(Of String, String) From {{"txtProjectID", "PMI"}}, "txtProjectID")
        Dim edit As String = SelectTarget(b.Html, "grdManualInv", "", "Edit")
        b.Post(Nothing, edit)
        Dim row As String = RowPrefix(b.Html, "grdManualInv", "txtEditAmount")
        b.Post(New Dictionary(Of String, String) From {{row & "txtEditDescription", "Survey"}, {row & "txtEditAmount", "400"}, {row & "txtEditTaxPerc", "0"}}, edit)
        Assert.True(b.FormFields().ContainsKey("Hidden1"), "the process confirm has no Hidden1 field to fill")
        b.Post(New Dictionary(Of String, String) From {{"Hidden1", "false"}}, "lnkProcess")
        Assert.Equal("400", Scalar("SELECT TransactionInvBillAmt FROM TransactionTable WHERE ProjectID='PMI' AND TransactionManInv=-1").ToString())
    End Sub

    ' --- helpers ---

    Private Function LoggedIn() As Browser
        Dim b As Browser = _site.Browser()
        b.Get("default.aspx")
        b.Click("cmdOK", New Dictionary(Of String, String) From {{"txtID", "supervisor"}, {"txtPW", "supervisor"}})
        Assert.EndsWith("/wbFrmMain.aspx", New Uri(b.Url).AbsolutePath)
        Return b
    End Function

    Private Function DataFile() As String
        Return _site.DataFile
    End Function

    Private Function Exec(ByVal sql As String, ParamArray args() As Object) As Integer
        Using cn As New SqliteConnection("Data Source=" & DataFile() & ";Default Timeout=30")
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                For Each a As Object In args
                    cmd.Parameters.Add(New SqliteParameter With {.Value = a})
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Private Function Scalar(ByVal sql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & DataFile() & ";Default Timeout=30")
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Sub SeedProject(ByVal client As String, ByVal project As String)
        Exec("INSERT INTO Client (ClientID, ClientCompany, Status) VALUES (?, 'Client ' || ?, -1)", client, client)
        Exec("INSERT INTO Project (ProjectID, ProjectName, ClientID, ProjectConType, ProjectConAmt, ProjectConRetainer, ProjectIsPhase, EmployeeID, Status, ProjectStatus, AlwaysInBR, ProjectIRate, ProjectIRateDays, MainServiceTax, MainExpenseTax) " &
             "VALUES (?, 'Project ' || ?, ?, 'T&E', 0, 0, 0, 'SUPERVISOR', -1, 'Active', 0, 0, 0, 0, 0)", project, project, client)
        Exec("INSERT OR IGNORE INTO Activity (ActivityID, ActivityDescription) VALUES ('A1', 'Design')")
    End Sub

    Private Sub SeedInvoice(ByVal project As String, ByVal client As String, ByVal invNum As String, ByVal amount As Double)
        Exec("INSERT INTO TransactionTable (TransactionID, TransactionInvNum, ProjectID, ClientID, InvoiceDate, TransactionDate, TransactionInvBillAmt, TransactionInvSendBillFlag, TransactionJointInv, TransactionManInv, CurrentMultiplier, EmployeeID) " &
             "VALUES ('" & Guid.NewGuid().ToString() & "', ?, ?, ?, ?, ?, ?, 'L', 0, 0, 1, 'SUPERVISOR')", invNum, project, client, Today, Today, amount)
    End Sub

    Private Shared Function Alerts(ByVal html As String) As String
        Return String.Join("|", Regex.Matches(html, "alert\('([^']*)'").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>The postback target of a grid row's link (Select by default) in the row holding the given text.</summary>
    Private Shared Function SelectTarget(ByVal html As String, ByVal grid As String, Optional ByVal rowText As String = "", Optional ByVal linkText As String = "Select") As String
        For Each tr As Match In Regex.Matches(html, "<tr>(.*?)</tr>", RegexOptions.Singleline)
            If rowText <> "" AndAlso Not tr.Value.Contains(rowText) Then Continue For
            Dim m As Match = Regex.Match(tr.Value, "__doPostBack\(&#39;(" & grid & "\$ctl\d+\$ctl\d+)&#39;,&#39;&#39;\)"">" & linkText & "<")
            If m.Success Then Return m.Groups(1).Value
        Next
        Throw New Xunit.Sdk.XunitException("No " & linkText & " link in " & grid)
    End Function

    ''' <summary>The name prefix (grid$ctlNN$) of the first grid row holding the named control.</summary>
    Private Shared Function RowPrefix(ByVal html As String, ByVal grid As String, ByVal control As String) As String
        Dim m As Match = Regex.Match(html, "name=""(" & grid & "\$ctl\d+\$)" & control & """")
        Assert.True(m.Success, "no " & control & " in " & grid)
        Return m.Groups(1).Value
    End Function
End Class
