<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.TEDetails" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridTD" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns><asp:BoundColumn DataField="TEID" HeaderText="Entry ID" SortExpression="TEID" /><asp:BoundColumn DataField="TEDate" HeaderText="Date" SortExpression="TEDate" /><asp:BoundColumn DataField="TEDescription" HeaderText="Description" SortExpression="TEDescription" /><asp:BoundColumn DataField="TEMemo" HeaderText="Memo" SortExpression="TEMemo" /><asp:BoundColumn DataField="ProjectID" HeaderText="ProjectID" SortExpression="ProjectID" /><asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="ActivityID" HeaderText="ActivityID" SortExpression="ActivityID" /><asp:BoundColumn DataField="TEHours" HeaderText="Hours" SortExpression="TEHours" /><asp:BoundColumn DataField="TEBillRate" HeaderText="Bill rate" SortExpression="TEBillRate" /><asp:BoundColumn DataField="TEAmount" HeaderText="Amount" SortExpression="TEAmount" /><asp:BoundColumn DataField="TEBillStatus" HeaderText="Bill status" SortExpression="TEBillStatus" /><asp:TemplateColumn><HeaderTemplate>Billable</HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkBillable" runat="server" Checked='<%# Convert.ToBoolean(Eval("TEBill")) %>' /></ItemTemplate></asp:TemplateColumn><asp:TemplateColumn><HeaderTemplate>Exclude</HeaderTemplate><ItemTemplate> <asp:CheckBox ID="chkExclude" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:TemplateColumn><HeaderTemplate>Mark Billed</HeaderTemplate><ItemTemplate> <asp:CheckBox ID="chkMarkBilled" runat="server" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:Label ID="Label2" runat="server" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" />
<asp:LinkButton ID="LinkReturn" runat="server" Text="Return" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
</form>
</body>
</html>
