<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ManagementNavExp_ManagementNavExp" %>
<html>
<head><title>ManagementNavExp_ManagementNavExp</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="ManagementNavExp" runat="server">
<asp:Label id="lblCompany" runat="server" />
<asp:Label id="lblVersion" runat="server" />
<asp:Panel id="pnlHdrTop" runat="server"></asp:Panel>
<asp:Panel id="pnlHdrLogo" runat="server"></asp:Panel>
<asp:Panel id="pnlHdrBottom" runat="server"></asp:Panel>
<asp:Panel id="pnlTabProject" runat="server"></asp:Panel>
<asp:Panel id="pnlTabProjectControl" runat="server"></asp:Panel>
<asp:Panel id="pnlTabProjectJournal" runat="server"></asp:Panel>
<asp:Panel id="pnlTabAssign" runat="server"></asp:Panel>
<asp:Panel id="pnlTabSFS" runat="server"></asp:Panel>
<asp:Panel id="pnlTabEFS" runat="server"></asp:Panel>
<asp:Panel id="pnlTabBudget" runat="server"></asp:Panel>
<asp:Panel id="pnlTabEstimate" runat="server"></asp:Panel>
<asp:Panel id="pnlTabSettings" runat="server"></asp:Panel>
<asp:LinkButton id="lnkProject" runat="server" />
<asp:LinkButton id="lnkProjectControl" runat="server" />
<asp:LinkButton id="lnkProjectJournal" runat="server" />
<asp:LinkButton id="lnkAssign" runat="server" Text="Assign" />
<asp:LinkButton id="lnkSFS" runat="server" Text="Service Fee Schedule" />
<asp:LinkButton id="lnkEFS" runat="server" Text="Expense Fee Schedule" />
<asp:LinkButton id="lnkBudget" runat="server" />
<asp:LinkButton id="lnkEstimate" runat="server" />
<asp:LinkButton id="lnkSettings" runat="server" Text="Settings" />
<asp:LinkButton id="lnkLogout" runat="server" Text="Logout" />
<asp:Panel id="pnlLogOut" runat="server"></asp:Panel>
<asp:Panel id="pnlHdrMain" runat="server"></asp:Panel>
<asp:Panel id="pnliFrame" runat="server"></asp:Panel>
<span id="objiframe" runat="server"></span>
<asp:Panel id="PnlMain" runat="server"></asp:Panel>
<iframe id="ifrmExplorer"></iframe>
</form></body></html>
