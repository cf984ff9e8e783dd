<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.TimeExpense_TimeandExpense" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/TimeExpense.js"></script></head>
<body>
<form id="TimeandExpense" runat="server">
<asp:Panel ID="pnlHdrTop" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrLogo" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrBottom" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabSheetView" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabCalView" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabEL" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabTimer" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabSimpleTE" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabReviewer" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabReports" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabSettings" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkSheetView" runat="server" Text="Sheet view" />
<asp:LinkButton ID="lnkCalView" runat="server" Text="Week view" />
<asp:LinkButton ID="lnkEL" runat="server" Text="Expense log" />
<asp:LinkButton ID="lnkTimer" runat="server" Text="Timer" />
<asp:LinkButton ID="lnkSimpleTE" runat="server" Text="Simple time sheet" />
<asp:LinkButton ID="lnkReviewer" runat="server" Text="Reviewer" />
<asp:LinkButton ID="lnkReports" runat="server" Text="Reports" />
<asp:LinkButton ID="lnkSettings" runat="server" Text="Settings" />
<asp:LinkButton ID="lnkLogout" runat="server" Text="Logout" />
<asp:Panel ID="pnlLogOut" runat="server"></asp:Panel>
<asp:Label ID="lblCompany" runat="server" />
<asp:Label ID="lblVersion" runat="server" />
<asp:Panel ID="pnlHdrMain" runat="server"></asp:Panel>
<asp:Panel ID="pnliFrame" runat="server"></asp:Panel>
<iframe id="objiframe" runat="server"></iframe>
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
</form>
</body>
</html>
