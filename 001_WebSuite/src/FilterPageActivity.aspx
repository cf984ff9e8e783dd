<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.FilterPageActivity" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="Label1" Text="Activity Filters" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server">
<asp:LinkButton ID="lnkSaveProjFilters" runat="server" Text="Save filters" /> <asp:ImageButton ID="cmdSaveProjFilters" runat="server" AlternateText="Save filters" /> <asp:LinkButton ID="LinkReturn" runat="server" Text="Return" /> <asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:Label ID="Label2" runat="server" /><br />
</asp:Panel>
<asp:Panel ID="Panel1" runat="server">
<asp:DataGrid ID="gridActivity" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10000" PagerStyle-Visible="False" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" Text="All" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ActivityID" HeaderText="Activity ID" SortExpression="ActivityID" /><asp:BoundColumn DataField="ActivityDescription" HeaderText="Description" SortExpression="ActivityDescription" /><asp:BoundColumn DataField="ActivityBillable" HeaderText="Billable" SortExpression="ActivityBillable" /></Columns></asp:DataGrid><br />
</asp:Panel>
</form>
</body>
</html>
