<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.wbfrmPrintEL2" %>
<html>
<head><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblCoName" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lblProjName" runat="server" />
<asp:Label ID="lblProjNameText" runat="server" />
<asp:Label ID="lblID" runat="server" />
<asp:Label ID="lblEmpProj" runat="server" />
<asp:Label ID="lblPrintedOn" runat="server" />
<asp:Label ID="lblReportTitle" runat="server" />
<asp:Label ID="lblFax" runat="server" />
<asp:Label ID="lblPhone" runat="server" />
<asp:Label ID="lblCity" runat="server" />
<asp:Label ID="lblAddress" runat="server" />
<asp:DataGrid ID="gridELPrint" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns><asp:BoundColumn DataField="ELDate" HeaderText="Date" SortExpression="ELDate" /><asp:BoundColumn DataField="ID" HeaderText="ID" SortExpression="ID" /><asp:BoundColumn DataField="ExpID" HeaderText="Expense ID" SortExpression="ExpID" /><asp:BoundColumn DataField="ELDescription" HeaderText="Description" SortExpression="ELDescription" /><asp:BoundColumn DataField="ELUnits" HeaderText="Units" SortExpression="ELUnits" /><asp:BoundColumn DataField="ELCost" HeaderText="Cost" SortExpression="ELCost" /><asp:BoundColumn DataField="ELReimbAmt" HeaderText="Reimbursable amount" SortExpression="ELReimbAmt" /><asp:BoundColumn DataField="ELMarkUp" HeaderText="Markup" SortExpression="ELMarkUp" /><asp:BoundColumn DataField="ELchgAmt" HeaderText="Amount" SortExpression="ELchgAmt" /><asp:BoundColumn DataField="ELMemo" HeaderText="Memo" SortExpression="ELMemo" /></Columns></asp:DataGrid>
</form>
</body>
</html>
