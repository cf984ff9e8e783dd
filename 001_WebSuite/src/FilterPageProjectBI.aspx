<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.FilterPaeProjectBI" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="Label2" runat="server" /><br />
<asp:LinkButton ID="LinkReturn" runat="server" Text="LinkReturn" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:LinkButton ID="lnkSaveProjFilters" runat="server" Text="SaveProjFilters" /><br />
<asp:ImageButton ID="cmdSaveProjFilters" runat="server" AlternateText="SaveProjFilters" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:DataGrid ID="gridProject" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkProj" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ProjectID" HeaderText="ProjectID" SortExpression="ProjectID" /><asp:BoundColumn DataField="ProjectName" HeaderText="ProjectName" SortExpression="ProjectName" /></Columns></asp:DataGrid>
</form>
</body>
</html>
