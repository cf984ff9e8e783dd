<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.TimeExpense_TimeExpense" %>
<html>
<head><title></title><script type="text/javascript" src="Script/General.js"></script></head>
<body>
<form id="ListExplorer" runat="server">
<asp:Label ID="lblCompany" runat="server" />
<asp:Label ID="lblVersion" runat="server" />
<asp:Panel ID="pnlHdrTop" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrLogo" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrBottom" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabEmployee" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabVendor" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabActivity" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabExpense" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabClientContact" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabClient" runat="server"></asp:Panel>
<asp:LinkButton ID="LnkBtnCliContact" runat="server" />
<asp:Panel ID="pnlTabProject" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabReports" runat="server"></asp:Panel>
<asp:Panel ID="pnlTabChartofAccounts" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkEmployee" runat="server" />
<asp:LinkButton ID="lnkVendor" runat="server" />
<asp:LinkButton ID="lnkActivity" runat="server" />
<asp:LinkButton ID="lnkExpense" runat="server" />
<asp:LinkButton ID="lnkClient" runat="server" />
<asp:LinkButton ID="lnkProject" runat="server" />
<asp:LinkButton ID="lnkReports" runat="server" Text="Reports" />
<asp:LinkButton ID="lnkChartofAccounts" runat="server" Text="Chart of Accounts" />
<asp:LinkButton ID="lnkLogout" runat="server" Text="Logout" />
<asp:Panel ID="pnlLogOut" runat="server"></asp:Panel>
<asp:Panel ID="pnlHdrMain" runat="server"></asp:Panel>
<asp:Panel ID="pnliFrame" runat="server"></asp:Panel>
<iframe id="objiframe" runat="server"></iframe>
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
</form>
</body>
</html>
