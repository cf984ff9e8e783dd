<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.SettingsNavigator" %>
<html>
<head><title>SettingsNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:Label id="lblWebUsers" runat="server" />
<asp:ImageButton id="btnWebUsers" runat="server" AlternateText="btnWebUsers" />
<asp:Label id="lblSystemSettings" runat="server" />
<asp:ImageButton id="btnSystemSettings" runat="server" AlternateText="btnSystemSettings" />
<asp:Label id="lblUserPref" runat="server" />
<asp:ImageButton id="btnUserPref" runat="server" AlternateText="btnUserPref" />
<asp:Label id="lblchangeP" runat="server" />
<asp:ImageButton id="btnchangeP" runat="server" AlternateText="btnchangeP" />
<asp:ImageButton id="imgLogout" runat="server" AlternateText="imgLogout" />
<asp:Label id="lblLogout" runat="server" />
<asp:Label id="lblCustomL" runat="server" />
<asp:ImageButton id="btncustomL" runat="server" AlternateText="btncustomL" />
<asp:Label id="lblsecurity" runat="server" />
<asp:ImageButton id="btnsecurity" runat="server" AlternateText="btnsecurity" />
<asp:Panel id="pnlBody4" runat="server"></asp:Panel>
<asp:Panel id="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton id="LinkButton1" runat="server" Text="LinkButton1" />
<asp:LinkButton id="LinkButton10" runat="server" Text="LinkButton10" />
<asp:LinkButton id="LinkButton11" runat="server" Text="LinkButton11" />
<asp:LinkButton id="lnkECFilter" runat="server" Text="lnkECFilter" />
<asp:LinkButton id="lnkACFilter" runat="server" Text="lnkACFilter" />
<asp:LinkButton id="lnkEmployeeFilter" runat="server" Text="lnkEmployeeFilter" />
<asp:LinkButton id="lnkProjectFilter" runat="server" Text="lnkProjectFilter" />
<asp:LinkButton id="lnkClientFilter" runat="server" Text="lnkClientFilter" />
<asp:Label id="Label8" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:LinkButton id="lnkLogViewer" runat="server" Text="lnkLogViewer" />
<asp:LinkButton id="lnkCompany" runat="server" Text="lnkCompany" />
<asp:LinkButton id="lnkOpenCompanyFile" runat="server" Text="lnkOpenCompanyFile" />
<asp:LinkButton id="lnkNewCompanyFile" runat="server" Text="lnkNewCompanyFile" />
<asp:LinkButton id="lnkOpenSampleFile" runat="server" Text="lnkOpenSampleFile" />
<asp:LinkButton id="lnkReportList" runat="server" Text="lnkReportList" />
<asp:Label id="Label2" runat="server" />
<asp:Panel id="pnlBody3" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
