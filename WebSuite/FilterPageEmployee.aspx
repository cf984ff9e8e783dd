<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.filterpageemployee" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="Label1" Text="Employee Filters" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="Label2" runat="server" /><br />
<asp:CheckBox ID="chkVendorOnly" Text="Vendors only" runat="server" AutoPostBack="True" /><br />
<asp:LinkButton ID="LinkReturn" runat="server" Text="Return" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:LinkButton ID="lnkSaveProjFilters" runat="server" Text="Save filters" /><br />
<asp:ImageButton ID="cmdSaveProjFilters" runat="server" AlternateText="Save filters" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:DataGrid ID="gridEmployee" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10000" PagerStyle-Visible="False" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" Text="All" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkEmp" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="EmployeeID" HeaderText="Employee ID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EmpFName" HeaderText="First name" SortExpression="EmpFName" /><asp:BoundColumn DataField="EmpLName" HeaderText="Last name" SortExpression="EmpLName" /></Columns></asp:DataGrid>
</form>
</body>
</html>
