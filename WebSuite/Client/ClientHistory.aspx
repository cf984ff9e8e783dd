<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ClientHistory" %>
<html>
<head runat="server" id="Head1"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblClientHistory" runat="server" /><br />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
<asp:DataGrid ID="grdClientHistory" OnSortCommand="grdClientHistory_SortCommand" OnPageIndexChanged="grdClientHistory_PageIndexChanged" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:BoundColumn DataField="TranType" HeaderText="Type" SortExpression="TranType" /><asp:BoundColumn DataField="TranDate" HeaderText="Date" SortExpression="TranDate" /><asp:BoundColumn DataField="Invoice" HeaderText="Invoice" SortExpression="Invoice" /><asp:BoundColumn DataField="ProjectID" HeaderText="Project ID" SortExpression="ProjectID" /><asp:BoundColumn DataField="Amount" HeaderText="Amount" SortExpression="Amount" /></Columns></asp:DataGrid>
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True" OnSelectedIndexChanged="ddRows_SelectedIndexChanged"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
<asp:Label ID="lblTotAmt" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
