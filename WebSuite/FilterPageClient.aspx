<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.filterPageClient" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridClient" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10000" PagerStyle-Visible="False" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" Text="All" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkClie" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ClientID" HeaderText="Client ID" SortExpression="ClientID" /><asp:BoundColumn DataField="ClientFName" HeaderText="First name" SortExpression="ClientFName" /><asp:BoundColumn DataField="ClientLName" HeaderText="Last name" SortExpression="ClientLName" /></Columns></asp:DataGrid>
<asp:Label ID="Label1" Text="Client Filters" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="Label2" runat="server" /><br />
<asp:ImageButton ID="cmdSaveClieFilters" runat="server" AlternateText="Save filters" /><br />
<asp:LinkButton ID="lnkSaveClieFilters" runat="server" Text="Save filters" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:LinkButton ID="LinkReturn" runat="server" Text="Return" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
