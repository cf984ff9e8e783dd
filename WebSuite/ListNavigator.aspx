<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ListNavigator" %>
<html>
<head><title>ListNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:Label id="lblEC" runat="server" />
<asp:Label id="lblAC" runat="server" />
<asp:ImageButton id="imgAC" runat="server" AlternateText="Activity codes" />
<asp:ImageButton id="imgECodes" runat="server" AlternateText="Expense codes" />
<asp:Label id="lblEmployee" runat="server" />
<asp:Label id="lblVendor" runat="server" />
<asp:ImageButton id="imgVendor" runat="server" AlternateText="Vendors" />
<asp:ImageButton id="imgEmployee" runat="server" AlternateText="Employees" />
<asp:Label id="lblProject" runat="server" />
<asp:ImageButton id="imgProject" runat="server" AlternateText="Projects" />
<asp:Label id="lblClient" runat="server" />
<asp:ImageButton id="imgClient" runat="server" AlternateText="Clients" />
<asp:Label id="lbltnCliContact" runat="server" />
<asp:ImageButton id="ImgbtnCliContact" runat="server" AlternateText="Client contacts" />
<asp:Label id="lblChartofAccounts" runat="server" Text="Chart of Accounts" />
<asp:ImageButton id="imgChartofAccounts" runat="server" AlternateText="Chart of accounts" />
<asp:Panel id="pnlBody4" runat="server"></asp:Panel>
<asp:Panel id="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton id="Linkbutton5" runat="server" Text="How do I set up server settings?" />
<asp:LinkButton id="Linkbutton4" runat="server" Text="How do I set up web users?" />
<asp:LinkButton id="Linkbutton2" runat="server" Text="How do I create expense codes?" />
<asp:LinkButton id="Linkbutton1" runat="server" Text="How do I create activity codes?" />
<asp:LinkButton id="lnkSearchRec" runat="server" Text="Find Records" />
<asp:Panel id="pnlBody3" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
