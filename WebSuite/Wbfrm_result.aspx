<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Wbfrm_result" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="cmdNewSearch" runat="server" Text="New Search" /><br />
<asp:LinkButton ID="cmdPrint" runat="server" Text="Print" /><br />
<asp:ImageButton ID="btnPrint" runat="server" AlternateText="Print" /><br />
<asp:ImageButton ID="btnFind" runat="server" AlternateText="New search" /><br />
<asp:Panel ID="pnl_result" runat="server"></asp:Panel>
<asp:Label ID="lblSearchResults" runat="server" Text="Search Results" /><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:DataGrid ID="gridResults" runat="server" AllowPaging="True" PageSize="20"></asp:DataGrid>
<asp:Label ID="lblMessage" runat="server" /><br />
</form>
</body>
</html>
