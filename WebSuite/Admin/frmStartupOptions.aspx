<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.frmStartupOptions" %>
<html>
<head runat="server"><title>Company File Options</title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Panel ID="pnlHdrMain" runat="server">
<asp:Panel ID="pnlHdrTop" runat="server"><asp:HyperLink ID="Hyperlink1" runat="server" /></asp:Panel>
<asp:Panel ID="pnlHdrLogo" runat="server"><asp:Label ID="lblVersion" runat="server" /></asp:Panel>
<asp:Panel ID="pnlHdrBottom" runat="server"><asp:Label ID="lblStatus" runat="server" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="pnlLogin" runat="server">
<asp:Panel ID="Panel1" runat="server">
<asp:RadioButtonList ID="radCompanyFileOptions" runat="server" AutoPostBack="true">
<asp:ListItem Value="0" Text="Open an existing data file" />
<asp:ListItem Value="1" Text="Create a new data file" />
<asp:ListItem Value="2" Text="Open the sample data file" />
</asp:RadioButtonList>
</asp:Panel>
<asp:Panel ID="Panel2" runat="server">
<asp:RadioButton ID="radStandard" runat="server" GroupName="DataSource" Text="Standard (Access)" Checked="true" /><br />
<asp:RadioButton ID="radMSDE" runat="server" GroupName="DataSource" Text="MSDE" /><br />
<asp:RadioButton ID="radSQL" runat="server" GroupName="DataSource" Text="SQL Server" />
</asp:Panel>
<asp:Button ID="cmdOK" runat="server" Text="OK" /> <asp:Button ID="cmdCancel" runat="server" Text="Cancel" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:Label ID="txtMessage" runat="server" />
</asp:Panel>
</form>
</body>
</html>
