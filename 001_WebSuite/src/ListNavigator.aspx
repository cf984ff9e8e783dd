<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ListNavigator" %>
<html>
<head><title>ListNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:Label id="lblEC" runat="server" />
<asp:Label id="lblAC" runat="server" />
<asp:ImageButton id="imgAC" runat="server" AlternateText="imgAC" />
<asp:ImageButton id="imgECodes" runat="server" AlternateText="imgECodes" />
<asp:Label id="lblEmployee" runat="server" />
<asp:Label id="lblVendor" runat="server" />
<asp:ImageButton id="imgVendor" runat="server" AlternateText="imgVendor" />
<asp:ImageButton id="imgEmployee" runat="server" AlternateText="imgEmployee" />
<asp:Label id="lblProject" runat="server" />
<asp:ImageButton id="imgProject" runat="server" AlternateText="imgProject" />
<asp:Label id="lblClient" runat="server" />
<asp:ImageButton id="imgClient" runat="server" AlternateText="imgClient" />
<asp:Label id="lbltnCliContact" runat="server" />
<asp:ImageButton id="ImgbtnCliContact" runat="server" AlternateText="ImgbtnCliContact" />
<asp:Label id="lblChartofAccounts" runat="server" />
<asp:ImageButton id="imgChartofAccounts" runat="server" AlternateText="imgChartofAccounts" />
<asp:Panel id="pnlBody4" runat="server"></asp:Panel>
<asp:Panel id="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton id="Linkbutton5" runat="server" Text="Linkbutton5" />
<asp:LinkButton id="Linkbutton4" runat="server" Text="Linkbutton4" />
<asp:LinkButton id="Linkbutton2" runat="server" Text="Linkbutton2" />
<asp:LinkButton id="Linkbutton1" runat="server" Text="Linkbutton1" />
<asp:LinkButton id="lnkSearchRec" runat="server" Text="lnkSearchRec" />
<asp:Panel id="pnlBody3" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
