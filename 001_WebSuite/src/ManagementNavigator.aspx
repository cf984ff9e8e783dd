<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ManagementNavigator" %>
<html>
<head><title>ManagementNavigator</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="ManagementNav" runat="server">
<asp:Panel id="pnlBody1" runat="server"></asp:Panel>
<asp:ImageButton id="ImgLogOut" runat="server" AlternateText="ImgLogOut" />
<asp:Label id="lblProjectControl" runat="server" />
<asp:ImageButton id="imgProjectControl" runat="server" AlternateText="imgProjectControl" />
<asp:Label id="lblEFS" runat="server" />
<asp:Label id="lblSFS" runat="server" />
<asp:ImageButton id="imgEFS" runat="server" AlternateText="imgEFS" />
<asp:ImageButton id="imgSFS" runat="server" AlternateText="imgSFS" />
<asp:ImageButton id="imgProject" runat="server" AlternateText="imgProject" />
<asp:Label id="lblProject" runat="server" />
<asp:Label id="lblEstimate" runat="server" />
<asp:Label id="lblBudget" runat="server" />
<asp:ImageButton id="imgEstimate" runat="server" AlternateText="imgEstimate" />
<asp:ImageButton id="imgBudget" runat="server" AlternateText="imgBudget" />
<asp:Label id="lblprojectJ" runat="server" />
<asp:Label id="lblprojectA" runat="server" />
<asp:ImageButton id="imgprojectJournal" runat="server" AlternateText="imgprojectJournal" />
<asp:ImageButton id="imgprojectAssign" runat="server" AlternateText="imgprojectAssign" />
<asp:Panel id="pnlBody4" runat="server"></asp:Panel>
<asp:Panel id="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton id="lnkRestTimeExp" runat="server" Text="lnkRestTimeExp" />
<asp:LinkButton id="lnkCreateEFS" runat="server" Text="lnkCreateEFS" />
<asp:Label id="Label14" runat="server" />
<asp:LinkButton id="lnkCreateProject" runat="server" Text="lnkCreateProject" />
<asp:LinkButton id="lnkCreateProjectControl" runat="server" Text="lnkCreateProjectControl" />
<asp:LinkButton id="lnkCreateBudget" runat="server" Text="lnkCreateBudget" />
<asp:LinkButton id="lnkCreateEstimate" runat="server" Text="lnkCreateEstimate" />
<asp:LinkButton id="lnkCreateSFS" runat="server" Text="lnkCreateSFS" />
<asp:LinkButton id="lnkMoreReports" runat="server" Text="lnkMoreReports" />
<asp:LinkButton id="lnkrptSFS" runat="server" Text="lnkrptSFS" />
<asp:LinkButton id="lnkrptEFS" runat="server" Text="lnkrptEFS" />
<asp:LinkButton id="lnkrptSPByProj" runat="server" Text="lnkrptSPByProj" />
<asp:LinkButton id="lnkrptProjMasterList" runat="server" Text="lnkrptProjMasterList" />
<asp:Label id="Label13" runat="server" />
<asp:Panel id="pnlBody3" runat="server"></asp:Panel>
<asp:Panel id="pnlBodyMain" runat="server"></asp:Panel>
</form></body></html>
