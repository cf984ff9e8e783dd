<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.wbFrmLogin" %>
<html>
<head runat="server"><title>Login</title>
<script src="Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel ID="pnlHdrMain" runat="server">
<asp:Panel ID="pnlHdrTop" runat="server"><asp:HyperLink ID="Hyperlink1" runat="server" /></asp:Panel>
<asp:Panel ID="pnlHdrLogo" runat="server"><asp:Label ID="lblCompany" runat="server" /></asp:Panel>
<asp:Panel ID="pnlHdrBottom" runat="server"><asp:Label ID="lblVersion" runat="server" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlLogin" runat="server">
<asp:Label ID="lblStatus" runat="server" /><br />
<asp:Label ID="lblID" runat="server" Text="User ID" /> <asp:TextBox ID="txtID" runat="server" /><br />
<asp:Label ID="lblPwd" runat="server" Text="Password" /> <asp:TextBox ID="txtPW" runat="server" TextMode="Password" /><br />
<asp:Button ID="cmdOK" runat="server" Text="Login" /><br />
<asp:Label ID="txtMessage" runat="server" /><br />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkStartUpOptions" runat="server" Text="Company File Options" />
</asp:Panel>
<asp:Panel ID="pnlDisclaimer" runat="server">
<asp:CheckBox ID="chkDisclaimer" runat="server" Text="I agree" /><br />
<asp:TextBox ID="txtDisclaimer" runat="server" TextMode="MultiLine" ReadOnly="true" />
</asp:Panel>
<asp:Panel ID="pnlEvalAlert" runat="server" Visible="false">
<asp:Label ID="lblEvalMsg" runat="server" />
<asp:LinkButton ID="lnkReadyToBuy" runat="server" Text="Ready to buy" />
<asp:LinkButton ID="lnkLicense" runat="server" Text="Enter license keys" />
</asp:Panel>
</form>
</body>
</html>
