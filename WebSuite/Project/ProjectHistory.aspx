<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ProjectHistory" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
<asp:DataGrid ID="grdProjectHistory" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="TranType" HeaderText="Type" SortExpression="TranType" /><asp:BoundColumn DataField="TranDate" HeaderText="Date" SortExpression="TranDate" /><asp:BoundColumn DataField="Invoice" HeaderText="Invoice" SortExpression="Invoice" /><asp:BoundColumn DataField="Amount" HeaderText="Amount" SortExpression="Amount" /></Columns></asp:DataGrid>
<asp:Label ID="lblProjHistory" runat="server" />
<asp:Panel ID="pnlBottom" runat="server" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label4" runat="server" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:Label ID="lblTotAmt" runat="server" />
<asp:Panel ID="Panel1" runat="server" />
</form>
</body>
</html>
