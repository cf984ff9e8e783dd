<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ao" %>
<html><head runat="server"><title></title><script type="text/javascript" src="Script/General.js"></script><script type="text/javascript" src="Script/Billing.js"></script></head><body>
<form id="BillingNavigator" runat="server">
<asp:Panel ID="pnlBody1" runat="server"></asp:Panel>
<asp:ImageButton ID="imgBR" runat="server" AlternateText="Bill review" />
<asp:Label ID="lblBR" runat="server" />
<asp:ImageButton ID="imgIR" runat="server" AlternateText="Invoice review" />
<asp:Label ID="lblIR" runat="server" />
<asp:ImageButton ID="imgPayment" runat="server" AlternateText="Payments" />
<asp:Label ID="lblPayment" runat="server" />
<asp:ImageButton ID="imgClient" runat="server" AlternateText="Clients" />
<asp:Label ID="lblClient" runat="server" />
<asp:ImageButton ID="imgProject" runat="server" AlternateText="Projects" />
<asp:Label ID="lblProject" runat="server" />
<asp:ImageButton ID="ImgLogOut" runat="server" AlternateText="Log out" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="lblMI" runat="server" />
<asp:ImageButton ID="imgMI" runat="server" AlternateText="Manual invoice" />
<asp:Panel ID="pnlBody4" runat="server"></asp:Panel>
<asp:Panel ID="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton ID="LinkButton3" runat="server" Text="How do I create joint invoices?" />
<asp:LinkButton ID="LinkButton2" runat="server" Text="How do I clone items?" />
<asp:LinkButton ID="LinkButton1" runat="server" Text="How do I apply filters?" />
<asp:LinkButton ID="LinkButton10" runat="server" Text="How do I create projects?" />
<asp:LinkButton ID="LinkButton11" runat="server" Text="How do I generate invoices?" />
<asp:LinkButton ID="LinkButton12" runat="server" Text="How do I create clients?" />
<asp:Label ID="Label14" runat="server" />
<asp:LinkButton ID="lnkShowInvoices" runat="server" Text="Show the chosen invoices" />
Invoices due: <asp:ListBox ID="lbInvoices" runat="server" /><br />
<asp:Label ID="Label2" runat="server" />
<asp:Panel ID="pnlBody3" runat="server"></asp:Panel>
<asp:Panel ID="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
