<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ExpDetails" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head>
<body>
<form id="Form2" runat="server">
<asp:DataGrid ID="gridED" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns><asp:BoundColumn DataField="ELID" HeaderText="Entry ID" SortExpression="ELID" /><asp:BoundColumn DataField="ELDate" HeaderText="Date" SortExpression="ELDate" /><asp:BoundColumn DataField="ELDescription" HeaderText="Description" SortExpression="ELDescription" /><asp:BoundColumn DataField="ELUnits" HeaderText="Units" SortExpression="ELUnits" /><asp:BoundColumn DataField="ProjectID" HeaderText="ProjectID" SortExpression="ProjectID" /><asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="ExpID" HeaderText="ExpID" SortExpression="ExpID" /><asp:BoundColumn DataField="ELCost" HeaderText="Cost" SortExpression="ELCost" /><asp:BoundColumn DataField="ELMarkup" HeaderText="Markup" SortExpression="ELMarkup" /><asp:BoundColumn DataField="ELChgAmt" HeaderText="Amount" SortExpression="ELChgAmt" /><asp:BoundColumn DataField="ELBilled" HeaderText="Bill status" SortExpression="ELBilled" /><asp:TemplateColumn><HeaderTemplate>Exclude</HeaderTemplate><ItemTemplate> <asp:CheckBox ID="chkExclude" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:TemplateColumn><HeaderTemplate>Mark Billed</HeaderTemplate><ItemTemplate> <asp:CheckBox ID="chkMarkBilled" runat="server" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" />
<asp:LinkButton ID="lnkReturn" runat="server" Text="Return" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:Label ID="Label1" runat="server" />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
</form>
</body>
</html>
