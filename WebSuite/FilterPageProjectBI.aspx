<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.FilterPaeProjectBI" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="Label1" Text="Project Filters" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="Label2" runat="server" /><br />
<asp:LinkButton ID="LinkReturn" runat="server" Text="Return" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:LinkButton ID="lnkSaveProjFilters" runat="server" Text="Save filters" /><br />
<asp:ImageButton ID="cmdSaveProjFilters" runat="server" AlternateText="Save filters" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:DataGrid ID="gridProject" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="100" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" Text="All" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkProj" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ProjectID" HeaderText="Project ID" SortExpression="ProjectID" /><asp:BoundColumn DataField="ProjectName" HeaderText="Name" SortExpression="ProjectName" /></Columns></asp:DataGrid>
</form>
</body>
</html>
