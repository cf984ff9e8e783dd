<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ManagementNavigator" %>
<html>
<head><title>ManagementNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="ManagementNav" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:ImageButton id="ImgLogOut" runat="server" AlternateText="Log out" />
<asp:Label id="lblProjectControl" runat="server" />
<asp:ImageButton id="imgProjectControl" runat="server" AlternateText="Project control" />
<asp:Label id="lblEFS" runat="server" Text="Expense Fee Schedule" />
<asp:Label id="lblSFS" runat="server" Text="Service Fee Schedule" />
<asp:ImageButton id="imgEFS" runat="server" AlternateText="Expense fee schedules" />
<asp:ImageButton id="imgSFS" runat="server" AlternateText="Service fee schedules" />
<asp:ImageButton id="imgProject" runat="server" AlternateText="Projects" />
<asp:Label id="lblProject" runat="server" />
<asp:Label id="lblEstimate" runat="server" />
<asp:Label id="lblBudget" runat="server" />
<asp:ImageButton id="imgEstimate" runat="server" AlternateText="Estimates" />
<asp:ImageButton id="imgBudget" runat="server" AlternateText="Budgets" />
<asp:Label id="lblprojectJ" runat="server" />
<asp:Label id="lblprojectA" runat="server" Text="Assign" />
<asp:ImageButton id="imgprojectJournal" runat="server" AlternateText="Project journal" />
<asp:ImageButton id="imgprojectAssign" runat="server" AlternateText="Assign fee schedules and budgets" />
<asp:Panel id="pnlBody4" runat="server"></asp:Panel>
<asp:Panel id="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton id="lnkRestTimeExp" runat="server" />
<asp:LinkButton id="lnkCreateEFS" runat="server" Text="How do I create expense fee schedules?" />
<asp:Label id="Label14" runat="server" Text="How do I" />
<asp:LinkButton id="lnkCreateProject" runat="server" />
<asp:LinkButton id="lnkCreateProjectControl" runat="server" />
<asp:LinkButton id="lnkCreateBudget" runat="server" />
<asp:LinkButton id="lnkCreateEstimate" runat="server" />
<asp:LinkButton id="lnkCreateSFS" runat="server" Text="How do I create service fee schedules?" />
<asp:LinkButton id="lnkMoreReports" runat="server" Text="More Reports" />
<asp:LinkButton id="lnkrptSFS" runat="server" Text="Service Fee Schedule Report" />
<asp:LinkButton id="lnkrptEFS" runat="server" Text="Expense Fee Schedule Report" />
<asp:LinkButton id="lnkrptSPByProj" runat="server" Text="Staff Performance by Project" />
<asp:LinkButton id="lnkrptProjMasterList" runat="server" />
<asp:Label id="Label13" runat="server" Text="Reports" />
<asp:Panel id="pnlBody3" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
