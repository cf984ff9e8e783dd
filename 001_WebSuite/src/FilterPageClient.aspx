<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.filterPageClient" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridClient" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10000" PagerStyle-Visible="False" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkClie" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ClientID" HeaderText="ClientID" SortExpression="ClientID" /><asp:BoundColumn DataField="ClientFName" HeaderText="ClientFName" SortExpression="ClientFName" /><asp:BoundColumn DataField="ClientLName" HeaderText="ClientLName" SortExpression="ClientLName" /></Columns></asp:DataGrid>
<asp:Label ID="Label1" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="Label2" runat="server" /><br />
<asp:ImageButton ID="cmdSaveClieFilters" runat="server" AlternateText="SaveClieFilters" /><br />
<asp:LinkButton ID="lnkSaveClieFilters" runat="server" Text="SaveClieFilters" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:LinkButton ID="LinkReturn" runat="server" Text="LinkReturn" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
