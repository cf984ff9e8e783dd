<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ReportsNavigator" %>
<html>
<head><title>ReportsNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:LinkButton id="LinkWorkInHand" runat="server" Text="Work In Hand" /><br />
<asp:LinkButton id="LinkStaffPerf" runat="server" Text="Staff Performance Report" /><br />
<asp:LinkButton id="LinkCompany" runat="server" Text="LinkCompany" /><br />
<asp:LinkButton id="LinkAgingNormal" runat="server" Text="Aging Report" /><br />
<asp:LinkButton id="LinkAgingSummary" runat="server" Text="Aging Report (Summary)" /><br />
<asp:LinkButton id="LinkAging" runat="server" Text="Aging Reports" /><br />
<asp:LinkButton id="LinkAgingCredits" runat="server" Text="Aging Summary with Credits" /><br />
<asp:LinkButton id="LinkBilling" runat="server" Text="Billing Reports" /><br />
<asp:LinkButton id="LinkWUD" runat="server" Text="LinkWUD" /><br />
<asp:LinkButton id="LinkPMBilling" runat="server" Text="LinkPMBilling" /><br />
<asp:LinkButton id="LinkPayment" runat="server" Text="Payment Reports" /><br />
<asp:LinkButton id="LinkCashReceiptMonthly" runat="server" Text="Cash Receipt Journal by Client" /><br />
<asp:LinkButton id="LinkCashReceipt" runat="server" Text="Cash Receipt Journal" /><br />
<asp:LinkButton id="LinkPMFull" runat="server" Text="LinkPMFull" /><br />
<asp:LinkButton id="LinkProject" runat="server" Text="LinkProject" /><br />
<asp:LinkButton id="LinkWIP" runat="server" Text="LinkWIP" /><br />
<asp:LinkButton id="LinkAllReports" runat="server" Text="All Reports" /><br />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
