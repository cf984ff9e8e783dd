<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Billing_Billing" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:Label ID="lblCompany" runat="server" />
<asp:Label ID="lblVersion" runat="server" />
<asp:Panel ID="pnlHdrTop" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrLogo" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrBottom" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabBR" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabMI" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabIR" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabPayment" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabClient" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabProject" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabReports" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabSettings" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkBR" runat="server" Text="Bill review" />
<asp:LinkButton ID="lnkMI" runat="server" Text="Manual invoice" />
<asp:LinkButton ID="lnkIR" runat="server" Text="Invoice review" />
<asp:LinkButton ID="lnkPayment" runat="server" Text="Payments" />
<asp:LinkButton ID="lnkClient" runat="server" Text="Clients" />
<asp:LinkButton ID="lnkProject" runat="server" Text="Projects" />
<asp:LinkButton ID="lnkReports" runat="server" Text="Reports" />
<asp:LinkButton ID="lnkSettings" runat="server" Text="Settings" />
<asp:LinkButton ID="lnkLogout" runat="server" Text="Log out" />
<asp:Panel ID="pnlLogOut" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrMain" runat="server"></asp:Panel>
<asp:Panel ID="pnliFrame" runat="server"><iframe id="ifrmBilling" name="ifrmBilling" width="100%" height="600"></iframe></asp:Panel>
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
</form></body></html>
