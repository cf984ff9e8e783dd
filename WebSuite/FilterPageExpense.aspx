<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.FilterPageExpense" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridExpense" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10000" PagerStyle-Visible="False" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" Text="All" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ExpID" HeaderText="Expense ID" SortExpression="ExpID" /><asp:BoundColumn DataField="ExpDescription" HeaderText="Description" SortExpression="ExpDescription" /><asp:BoundColumn DataField="ExpBillable" HeaderText="Billable" SortExpression="ExpBillable" /></Columns></asp:DataGrid>
<asp:Label ID="Label1" Text="Expense Filters" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="Label2" runat="server" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:LinkButton ID="LinkReturn" runat="server" Text="Return" /><br />
<asp:LinkButton ID="lnkSaveProjFilters" runat="server" Text="Save filters" /><br />
<asp:ImageButton ID="cmdSaveProjFilters" runat="server" AlternateText="Save filters" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
