<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.SettingsNavigator" %>
<html>
<head><title>SettingsNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:Label id="lblWebUsers" runat="server" Text="Web Users" />
<asp:ImageButton id="btnWebUsers" runat="server" AlternateText="Manage web users" />
<asp:Label id="lblSystemSettings" runat="server" Text="System Settings" />
<asp:ImageButton id="btnSystemSettings" runat="server" AlternateText="System settings" />
<asp:Label id="lblUserPref" runat="server" Text="User Preferences" />
<asp:ImageButton id="btnUserPref" runat="server" AlternateText="User preferences" />
<asp:Label id="lblchangeP" runat="server" Text="Change Password" />
<asp:ImageButton id="btnchangeP" runat="server" AlternateText="Change password" />
<asp:ImageButton id="imgLogout" runat="server" AlternateText="Log out" />
<asp:Label id="lblLogout" runat="server" Text="Logout" />
<asp:Label id="lblCustomL" runat="server" Text="Custom Labels" />
<asp:ImageButton id="btncustomL" runat="server" AlternateText="Custom labels" />
<asp:Label id="lblsecurity" runat="server" Text="Security" />
<asp:ImageButton id="btnsecurity" runat="server" AlternateText="Security permissions" />
<asp:Panel id="pnlBody4" runat="server"></asp:Panel>
<asp:Panel id="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton id="LinkButton1" runat="server" Text="How do I set up server settings?" />
<asp:LinkButton id="LinkButton10" runat="server" Text="How do I set up web users?" />
<asp:LinkButton id="LinkButton11" runat="server" Text="How do I apply filters?" />
<asp:LinkButton id="lnkECFilter" runat="server" />
<asp:LinkButton id="lnkACFilter" runat="server" />
<asp:LinkButton id="lnkEmployeeFilter" runat="server" />
<asp:LinkButton id="lnkProjectFilter" runat="server" />
<asp:LinkButton id="lnkClientFilter" runat="server" />
<asp:Label id="Label8" runat="server" Text="Filters" />
<asp:Label id="Label1" runat="server" Text="Company" />
<asp:LinkButton id="lnkLogViewer" runat="server" Text="Log Viewer" />
<asp:LinkButton id="lnkCompany" runat="server" />
<asp:LinkButton id="lnkOpenCompanyFile" runat="server" Text="Open Company File" />
<asp:LinkButton id="lnkNewCompanyFile" runat="server" Text="New Company File" />
<asp:LinkButton id="lnkOpenSampleFile" runat="server" Text="Open Sample File" />
<asp:LinkButton id="lnkReportList" runat="server" Text="Report List" />
<asp:Label id="Label2" runat="server" Text="How do I" />
<asp:Panel id="pnlBody3" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
