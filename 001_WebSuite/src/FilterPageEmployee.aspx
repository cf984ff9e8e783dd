<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.filterpageemployee" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
<script src="Script/TimeExpense.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="Label1" Text="Employee Filters" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server">
<asp:LinkButton ID="lnkSaveProjFilters" runat="server" Text="Save filters" /> <asp:ImageButton ID="cmdSaveProjFilters" runat="server" AlternateText="Save filters" /> <asp:LinkButton ID="LinkReturn" runat="server" Text="Return" /> <asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /> <asp:CheckBox ID="chkVendorOnly" Text="Vendors only" runat="server" AutoPostBack="True" /><br />
<asp:Label ID="Label2" runat="server" /><br />
</asp:Panel>
<asp:Panel ID="Panel1" runat="server">
<asp:DataGrid ID="gridEmployee" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10000" PagerStyle-Visible="False" AllowSorting="True"><Columns><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkHeader" runat="server" Text="All" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkEmp" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="EmployeeID" HeaderText="Employee ID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EmpFName" HeaderText="First name" SortExpression="EmpFName" /><asp:BoundColumn DataField="EmpLName" HeaderText="Last name" SortExpression="EmpLName" /></Columns></asp:DataGrid><br />
</asp:Panel>
</form>
</body>
</html>
