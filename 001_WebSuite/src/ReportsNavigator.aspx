<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ReportsNavigator" %>
<html>
<head><title>ReportsNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:LinkButton id="LinkWorkInHand" runat="server" Text="LinkWorkInHand" />
<asp:LinkButton id="LinkStaffPerf" runat="server" Text="LinkStaffPerf" />
<asp:LinkButton id="LinkCompany" runat="server" Text="LinkCompany" />
<asp:LinkButton id="LinkAgingNormal" runat="server" Text="LinkAgingNormal" />
<asp:LinkButton id="LinkAgingSummary" runat="server" Text="LinkAgingSummary" />
<asp:LinkButton id="LinkAging" runat="server" Text="LinkAging" />
<asp:LinkButton id="LinkAgingCredits" runat="server" Text="LinkAgingCredits" />
<asp:LinkButton id="LinkBilling" runat="server" Text="LinkBilling" />
<asp:LinkButton id="LinkWUD" runat="server" Text="LinkWUD" />
<asp:LinkButton id="LinkPMBilling" runat="server" Text="LinkPMBilling" />
<asp:LinkButton id="LinkPayment" runat="server" Text="LinkPayment" />
<asp:LinkButton id="LinkCashReceiptMonthly" runat="server" Text="LinkCashReceiptMonthly" />
<asp:LinkButton id="LinkCashReceipt" runat="server" Text="LinkCashReceipt" />
<asp:LinkButton id="LinkPMFull" runat="server" Text="LinkPMFull" />
<asp:LinkButton id="LinkProject" runat="server" Text="LinkProject" />
<asp:LinkButton id="LinkWIP" runat="server" Text="LinkWIP" />
<asp:LinkButton id="LinkAllReports" runat="server" Text="LinkAllReports" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
