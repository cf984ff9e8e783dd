<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.LastTen" %>
<html>
<head><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridActivityList" runat="server" AutoGenerateColumns="true" AllowSorting="true" />
<asp:DataGrid ID="gridProjectList" runat="server" AutoGenerateColumns="true" AllowSorting="true" />
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Refresh projects" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh projects" />
<asp:Label ID="Label1" runat="server" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdRefresh2" runat="server" AlternateText="Refresh activities" />
<asp:LinkButton ID="lnkRefresh2" runat="server" Text="Refresh activities" />
<asp:Label ID="lblActivity" runat="server" />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
</form>
</body>
</html>
