' Builds the billing navigator page, which links to the billing screens and shows a short list of
' invoice and billing alerts. Page_Load first checks that the session is still valid. On the first
' request it wires client-side click, hover and help handlers onto the images and links, then
' applies the per-area permissions held in session. If invoice review is allowed, three query
' methods run in order on the shared session connection, and each adds its own entries to the
' lbInvoices list. Clicking the show-invoices link reads the selected entry's value and either
' shows an alert or stores session flags and opens the invoice review page.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports CrystalDecisions
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Text

Partial Public Class ao
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "  Web Form Designer Generated Code  "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The session check runs on every request, including postbacks, and comes before any other
    ''' work. When it fails, Response.End stops the page, so no controls are wired and no queries
    ''' run.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Client attributes and list contents are set only on the first load, because view state
        ' carries them across postbacks.
        If Not IsPostBack Then
            lblProject.Text = Session("gs_Project_CusLabels_0").ToString
            lblClient.Text = Session("Client_CustomLabel").ToString
            ' Each navigator image opens Billing/Billing.aspx through the client script, passing a
            ' tab key and the id of the panel to show.
            imgPayment.Attributes.Add("onclick", "javascript:OpenTabbedPage('Billing/Billing.aspx','Payment','pnlTabPayment')")
            imgClient.Attributes.Add("onclick", "javascript:OpenTabbedPage('Billing/Billing.aspx','Client','pnlTabClient')")
            imgProject.Attributes.Add("onclick", "javascript:OpenTabbedPage('Billing/Billing.aspx','Project','pnlTabProject')")
            imgBR.Attributes.Add("onclick", "javascript:OpenTabbedPage('Billing/Billing.aspx','BReview','pnlTabBR')")
            imgIR.Attributes.Add("onclick", "javascript:OpenTabbedPage('Billing/Billing.aspx','InvReview','pnlTabIR')")
            ImgLogOut.Attributes.Add("onclick", "javascript:LogoutNavigator()")
            imgMI.Attributes.Add("onclick", "javascript:OpenTabbedPage('Billing/Billing.aspx','ManualInvoice','pnlTabMI')")
            LinkButton12.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_clients.htm',true)")
            LinkButton10.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_projects.htm',true)")
            LinkButton11.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_generate_invoices.htm',true)")
            LinkButton1.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_apply_filters.htm',true)")
            LinkButton2.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_clone_items.htm',true)")
            LinkButton3.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_joint_invoices.htm',true)")
            imgPayment.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/images2007/payment_75x75.jpg')")
            imgPayment.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/payment_75x75_Glow.jpg')")
            imgClient.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/images2007/client_75x75.jpg')")
            imgClient.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/client_75x75_Glow.jpg')")
            imgProject.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/images2007/project_75x75.jpg')")
            imgProject.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/project_75x75_Glow.jpg')")
            imgBR.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/images2007/billing_review_75x75.jpg')")
            imgBR.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/billing_review_75x75_Glow.jpg')")
            imgIR.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/images2007/invoice_review_75x75.jpg')")
            imgIR.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/invoice_review_75x75_Glow.jpg')")
            imgMI.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/images2007/manual_invoice_75x75.jpg')")
            imgMI.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/manual_invoice_75x75_Glow.jpg')")
            ImgLogOut.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Logout_75x75_Glow.jpg')")
            ImgLogOut.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Logout_75x75.jpg')")


            ' Permissions are applied before the list is filled, so disabled areas are already set
            ' when the alerts are built.
            fp_ImplementMainSecurity()
            ' This test reads MainSecurity_IR directly, so the alert list is emptied whenever that
            ' flag is False, even if fp_ImplementMainSecurity skipped the permission settings.
            If Session("MainSecurity_IR") = False Then
                lbInvoices.Items.Clear()
            Else
                lbInvoices.Style.Add("width", "176px")
                lbInvoices.Style.Add("height", "133px")
                ' The call order sets the list order: the unprinted summary first, then one line
                ' per due billing row, then the open-invoice summary.
                fp_GetUnprintedInv()
                fp_GetDueBilling()
                fp_GetOpenInvoices()
                ' The placeholder is added only when none of the three queries added an entry, for
                ' example when each one found nothing or failed.
                If lbInvoices.Items.Count < 1 Then lbInvoices.Items.Add("There is no billing due")
            End If
        End If


    End Sub


    ''' <summary>
    ''' When gb_SecurityOn is False, no control is changed and each keeps the enabled state it has
    ''' in the page markup. Otherwise each image and its label follow the same MainSecurity_* flag,
    ''' and the show-invoices link follows the invoice review flag.
    ''' </summary>
    Private Sub fp_ImplementMainSecurity()
        If Session("gb_SecurityOn") = False Then

        Else
            imgClient.Enabled = Session("MainSecurity_CLIENT")
            lblClient.Enabled = Session("MainSecurity_CLIENT")
            imgProject.Enabled = Session("MainSecurity_PROJECT")
            lblProject.Enabled = Session("MainSecurity_PROJECT")
            imgBR.Enabled = Session("MainSecurity_BR")
            lblBR.Enabled = Session("MainSecurity_BR")
            imgIR.Enabled = Session("MainSecurity_IR")
            lblIR.Enabled = Session("MainSecurity_IR")
            imgMI.Enabled = Session("MainSecurity_MI")
            lblMI.Enabled = Session("MainSecurity_MI")
            lnkShowInvoices.Enabled = Session("MainSecurity_IR")
            imgPayment.Enabled = Session("MainSecurity_PAYMENT")
            lblPayment.Enabled = Session("MainSecurity_PAYMENT")

        End If
    End Sub
    ''' <summary>
    ''' Adds a single summary entry with value UNPRINTED. It is built from one row per invoice
    ''' number that is marked to be sent, is not a draft and is not '0'.
    ''' </summary>
    Private Sub fp_GetUnprintedInv()
        'calculates individually transinvnum
        ' for unprinted should not include draft bills
        Dim lsSQL As New StringBuilder
        Dim lcUnprinted As Double = 0
        Dim lnCount As Integer = 0
        Dim drBill As OleDb.OleDbDataReader = Nothing

        Dim cmd As New OleDbCommand

        Try


            ' The query groups by invoice number, so each row read is one invoice. For example,
            ' rows totalling 100 and 50 give lnCount 2 and lcUnprinted 150.
            lsSQL.Append("SELECT Sum(TransactionTable.TransactionInvBillAmt) AS cAmount ")
            lsSQL.Append("FROM Project INNER JOIN (Payment RIGHT JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID) ")
            lsSQL.Append("ON Project.ProjectID = TransactionTable.ProjectID ")
            lsSQL.Append("WHERE (TransactionTable.TransactionInvSendBillFlag = 'Y') AND (TransactionTable.IsDraft = 0 OR TransactionTable.IsDraft Is Null) ")
            lsSQL.Append(" AND (TransactionTable.TransactionInvNum)<>'0' ")
            lsSQL.Append("GROUP BY TransactionTable.TransactionInvNum;")


            With cmd
                .Connection = Session("cnGlobal")
                .CommandText = lsSQL.ToString
                drBill = .ExecuteReader
            End With
            While drBill.Read
                lnCount += 1
                lcUnprinted += drBill.Item(0)
            End While

            ' No entry is added when no invoice matches.
            If lnCount > 0 Then
                Dim lsUnPrint As String = CStr(lnCount)

                Dim lsInvoice As String = lsUnPrint + " unprinted Invoices - " + Format(CStr(lcUnprinted), "Currency")
                Dim lstItem As New ListItem
                lstItem.Text = lsInvoice
                lstItem.Value = "UNPRINTED"
                lbInvoices.Items.Add(lstItem)
            End If


        Catch ex As Exception


        Finally
            If drBill IsNot Nothing Then
                drBill.Close()
            End If
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Adds one entry per matching BillingScheduleDetail row. The text shows the project id and the
    ''' scheduled amount, and every entry has the value BILLING.
    ''' </summary>
    Private Sub fp_GetDueBilling()
        Dim lsSQL As New StringBuilder
        Dim dtBillDate As String
        Dim lsDataProvider As String
        Dim CmDBilling As New OleDbCommand
        Dim DRDue As OleDbDataReader = Nothing

        Try

            ' Today's date is formatted and parsed back with CDate, so the query compares against
            ' midnight of the current day in the server's culture.
            dtBillDate = Format(Now, "Short Date")

            'check if using sql or access sql
            lsDataProvider = CStr(Session("gs_DataProvider")).ToUpper


            ' The gs_DataProvider setting picks the SQL dialect. The DISTINCTROW keyword is only
            ' written for the non-SQL (Access) path.
            If lsDataProvider = "SQL" Then
                lsSQL.Append("SELECT BSDCounter, ProjectID, BSDBillNum, ")
            Else
                lsSQL.Append("SELECT DISTINCTROW BSDCounter, ProjectID, BSDBillNum, ")
            End If
            lsSQL.Append(" BSDAmount, BSDNotes, ")
            lsSQL.Append(" BSDDate, TransactionID, ")
            lsSQL.Append(" BSDStatus, calc_BSDNetBill")
            lsSQL.Append(" FROM BillingScheduleDetail")

            'check if using sql or access sql
            lsDataProvider = CStr(Session("gs_DataProvider")).ToUpper
            If lsDataProvider = "SQL" Then
                ' For SQL the date is written through gf_GetDecimalDate without delimiters. For
                ' Access it is written as a #-delimited US-format date through MakeUSDATE.
                lsSQL.Append(" WHERE (((BillingScheduleDetail.BSDDate)<= " + gf_GetDecimalDate(CDate(dtBillDate)) + ") AND")
            Else
                lsSQL.Append(" WHERE (((BillingScheduleDetail.BSDDate)<= #" + MakeUSDATE(CDate(dtBillDate), False) + "#) AND")
            End If

            ' As bracketed, a row matches when it is dated today or earlier with a null status, or
            ' when it has any non-null status other than 'P', whatever its date.
            lsSQL.Append(" ((BillingScheduleDetail.BSDStatus) Is Null)) OR ")
            lsSQL.Append(" (((BillingScheduleDetail.BSDStatus)<>'P'));")

            With CmDBilling
                .Connection = Session("cnGlobal")
                .CommandText = lsSQL.ToString
                DRDue = .ExecuteReader
            End With



            ' Each row becomes its own list item. BSDAmount is joined with an empty string first,
            ' so a null amount becomes empty text before currency formatting.
            While DRDue.Read
                Dim lstItem As New ListItem
                Dim strProjID As String = DRDue("ProjectID") & ""
                Dim strLabelinfo As String
                Dim recDueCounter As Guid = DRDue("BSDCounter")
                Dim recDueAmount As String = DRDue("BSDAmount") & ""
                recDueAmount = Format(recDueAmount, "Currency")
                strLabelinfo = "Billing - Process Invoice for " & strProjID & " - " + recDueAmount
                lstItem.Text = strLabelinfo
                lstItem.Value = "BILLING"
                lbInvoices.Items.Add(lstItem)
            End While

        Catch ex As Exception

        Finally
            If DRDue IsNot Nothing Then
                DRDue.Close()
            End If
            If CmDBilling IsNot Nothing Then
                CmDBilling.Dispose()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Adds one summary entry with value OPEN. It counts the non-draft invoices, excluding invoice
    ''' number '0', whose billed total is still greater than the amount paid against them.
    ''' </summary>
    Private Sub fp_GetOpenInvoices()

        Dim lsSQL As New StringBuilder
        Dim dr As OleDbDataReader = Nothing
        Dim cmd As New OleDbCommand
        Dim lnInvoiceCount As Integer = 0
        Dim lcAmount As Decimal = 0
        Dim lsReadline As String = String.Empty

        ' Billed and paid amounts are summed per invoice number, so each row read holds one
        ' invoice's totals.
        lsSQL.Append("SELECT TransactionTable.TransactionInvNum, Sum(TransactionTable.TransactionInvBillAmt) AS cAmount, ")
        lsSQL.Append("Sum(TransactionTable.TransactionPayAmtApplied) ")
        lsSQL.Append("AS TotPaid  ")
        lsSQL.Append("FROM Project INNER JOIN (Payment RIGHT JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID) ")
        lsSQL.Append("ON Project.ProjectID = TransactionTable.ProjectID ")
        lsSQL.Append(" WHERE ")
        lsSQL.Append("(TransactionTable.TransactionInvNum)<>'0' AND  ((TransactionTable.IsDraft = 0) Or (TransactionTable.IsDraft IS NULL)) ")
        lsSQL.Append("GROUP BY TransactionTable.TransactionInvNum ")
        lsSQL.Append("ORDER BY TransactionTable.TransactionInvNum DESC; ")

        With cmd
            .Connection = Session("cnGlobal")
            .CommandText = lsSQL.ToString
        End With

        Try

            dr = cmd.ExecuteReader
            While dr.Read

                Dim lcInvnetbill As Decimal = 0
                Dim lcTotPaid As Decimal = 0
                ' A null sum is treated as 0, so an invoice with no payments applied has a balance
                ' equal to its billed total.
                If Not IsDBNull(dr.Item("cAmount")) Then
                    lcInvnetbill = dr.Item("cAmount")
                End If
                If Not IsDBNull(dr.Item("TotPaid")) Then
                    lcTotPaid = dr.Item("TotPaid")
                End If

                Dim lcAmt As Decimal = lcInvnetbill - lcTotPaid
                ' A balance within a cent of zero counts as settled. For example, billed 100 and
                ' paid 99.995 leaves 0.005, which becomes 0 and is not counted.
                If Math.Abs(lcAmt) < 0.01 Then lcAmt = 0 'round down

                ' Only a positive balance counts, so overpaid invoices are left out. The total
                ' adds the invoice's billed amount, not its balance: billed 200 with 150 paid adds
                ' 200 to lcAmount.
                If lcAmt > 0 Then
                    lnInvoiceCount += 1
                    lcAmount += lcInvnetbill
                End If

            End While


            If lnInvoiceCount > 0 Then
                Dim lstItem As New ListItem
                lsReadline = " You have " + lnInvoiceCount.ToString + " open Invoices - " + Format(CStr(lcAmount), "Currency")
                lstItem.Text = lsReadline
                lstItem.Value = "OPEN"
                lbInvoices.Items.Add(lstItem)
            End If

        Catch ex As Exception

        Finally
            cmd.Dispose()
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Handles the selected alert entry. Only UNPRINTED or OPEN selections by a user with read
    ''' access to invoice review set the session values used when opening the review page.
    ''' </summary>
    Private Sub fp_ShowInvoices()
        ' The flag is reset first, so a denied, empty or BILLING selection never leaves it True
        ' from an earlier click.
        Session("ShowOpenUnPrinted") = False

        If lbInvoices.Items.Count < 1 Then
            Return
        End If

        If lbInvoices.SelectedValue = "" Then
            Return
        End If

        ' Due billing entries cannot be opened from here. The user only gets an alert that points
        ' to the billing review screen.
        If lbInvoices.SelectedValue = "BILLING" Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ao), "Alert Message", "<script language=Javascript> alert('You can process Invoices from Billing Review Screen'); </script>")
            Return
        End If
        If Session("AllowRead_IR") = True Then
            Session("ShowOpenUnPrinted") = True
            ' The selected value, UNPRINTED or OPEN, is stored in session so the next page can
            ' tell which summary was chosen.
            Session("ShowInvoiceType") = lbInvoices.SelectedValue
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ao), "IR", "<script language=Javascript>OpenPage('Billing/InvReview.aspx','InvReview')</script>")

        Else
            ' The type is cleared when read access is denied, so a later page load does not see a
            ' value left from an earlier click.
            Session("ShowInvoiceType") = ""
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ao), "Alert Message", "<script language=Javascript> alert('You are not authorized to use BillQuick Web Invoice Review\nPlease contact your system administrator.'); </script>")
        End If

    End Sub


    ''' <summary>
    ''' Postback handler for the link. The list selection survives the postback through view state,
    ''' which lets fp_ShowInvoices read SelectedValue.
    ''' </summary>
    Private Sub lnkShowInvoices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkShowInvoices.Click
        fp_ShowInvoices()
    End Sub

End Class
