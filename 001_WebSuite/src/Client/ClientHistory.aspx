<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ClientHistory" %>
<html>
<head runat="server" id="Head1"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblClientHistory" runat="server" /><br />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
<asp:DataGrid ID="grdClientHistory" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
<asp:DropDownList ID="ddRows" runat="server" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
<asp:Label ID="lblTotAmt" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
