<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.frmNewdatabase" %>
<html>
<head runat="server"><title>Data File</title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel ID="pnlHdrMain" runat="server">
<asp:Panel ID="pnlHdrTop" runat="server"><asp:HyperLink ID="Hyperlink1" runat="server" /></asp:Panel>
<asp:Panel ID="pnlHdrLogo" runat="server"><asp:Label ID="lblVersion" runat="server" /></asp:Panel>
<asp:Panel ID="pnlHdrBottom" runat="server"><asp:Label ID="lblCaption" runat="server" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlLogin" runat="server">
<asp:Panel ID="Panel1" runat="server">
<asp:Label ID="lblTips" runat="server" /><br />
<asp:Label ID="lblCompanyName" runat="server" Text="Company Name" /> <asp:TextBox ID="txtCompanyName" runat="server" /><br />
<asp:Label ID="lblDBName" runat="server" Text="Data File / Database Name" /> <asp:TextBox ID="txtDatabaseName" runat="server" />
<asp:Image ID="cmdBrowse" runat="server" AlternateText="Browse" /><br />
<asp:Label ID="lblPassword" runat="server" Text="Data File Password" /> <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /><br />
<asp:CheckBox ID="chkSQLDB" runat="server" Text="SQL Server database" AutoPostBack="true" />
<asp:Panel ID="pnlSQLServer" runat="server">
<asp:Label ID="lblServerName" runat="server" Text="SQL Server Name" /> <asp:TextBox ID="txtSQLServerName" runat="server" /><br />
<asp:CheckBox ID="chkUseWinAuth" runat="server" Text="Use Windows Authentication" /><br />
<asp:Label ID="lblSQLUserID" runat="server" Text="User ID" /> <asp:TextBox ID="txtSQLUserID" runat="server" /><br />
<asp:Label ID="lblSQLPassword" runat="server" Text="Password" /> <asp:TextBox ID="txtSQLPassword" runat="server" TextMode="Password" />
</asp:Panel>
</asp:Panel>
<asp:Button ID="cmdOK" runat="server" Text="OK" /> <asp:Button ID="cmdCancel" runat="server" Text="Cancel" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:Label ID="txtMessage" runat="server" />
</asp:Panel>
</form>
</body>
</html>
