<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ao" %>
<html><head runat="server"><title></title><script type="text/javascript" src="Script/General.js"></script><script type="text/javascript" src="Script/Billing.js"></script></head><body>
<form id="BillingNavigator" runat="server">
<asp:Panel ID="pnlBody1" runat="server"></asp:Panel>
<asp:ImageButton ID="imgBR" runat="server" />
<asp:Label ID="lblBR" runat="server" />
<asp:ImageButton ID="imgIR" runat="server" />
<asp:Label ID="lblIR" runat="server" />
<asp:ImageButton ID="imgPayment" runat="server" />
<asp:Label ID="lblPayment" runat="server" />
<asp:ImageButton ID="imgClient" runat="server" />
<asp:Label ID="lblClient" runat="server" />
<asp:ImageButton ID="imgProject" runat="server" />
<asp:Label ID="lblProject" runat="server" />
<asp:ImageButton ID="ImgLogOut" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="lblMI" runat="server" />
<asp:ImageButton ID="imgMI" runat="server" />
<asp:Panel ID="pnlBody4" runat="server"></asp:Panel>
<asp:Panel ID="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton ID="LinkButton3" runat="server" Text="LinkButton3" />
<asp:LinkButton ID="LinkButton2" runat="server" Text="LinkButton2" />
<asp:LinkButton ID="LinkButton1" runat="server" Text="LinkButton1" />
<asp:LinkButton ID="LinkButton10" runat="server" Text="LinkButton10" />
<asp:LinkButton ID="LinkButton11" runat="server" Text="LinkButton11" />
<asp:LinkButton ID="LinkButton12" runat="server" Text="LinkButton12" />
<asp:Label ID="Label14" runat="server" />
<asp:LinkButton ID="lnkShowInvoices" runat="server" Text="lnkShowInvoices" />
<asp:ListBox ID="lbInvoices" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:Panel ID="pnlBody3" runat="server"></asp:Panel>
<asp:Panel ID="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
