<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.wbfrmPrintTC2" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblCoName" runat="server" />
<asp:Label ID="Label7" runat="server" />
<asp:Label ID="lblTotalHrs" runat="server" />
<asp:Label ID="lblOTHrs" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="lblRegHrs" runat="server" />
<asp:Label ID="Label3" runat="server" />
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
<asp:DataGrid ID="gridTEPrint" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns><asp:TemplateColumn /><asp:BoundColumn DataField="TEDate" HeaderText="Date" SortExpression="TEDate" /><asp:BoundColumn DataField="ID" HeaderText="ID" SortExpression="ID" /><asp:BoundColumn DataField="ProjectName" HeaderText="Project name" SortExpression="ProjectName" /><asp:BoundColumn DataField="ActivityID" HeaderText="Activity ID" SortExpression="ActivityID" /><asp:BoundColumn DataField="TEDescription" HeaderText="Description" SortExpression="TEDescription" /><asp:BoundColumn DataField="aHours" HeaderText="Actual hours" SortExpression="aHours" /><asp:BoundColumn DataField="TEOT" HeaderText="Overtime" SortExpression="TEOT" /><asp:BoundColumn DataField="TEHours" HeaderText="Hours to bill" SortExpression="TEHours" /><asp:BoundColumn DataField="TEMemo" HeaderText="Memo" SortExpression="TEMemo" /></Columns></asp:DataGrid>
<asp:Label ID="lblBHours" runat="server" />
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="lblNBHours" runat="server" />
<asp:Label ID="Label8" runat="server" />
</form>
</body>
</html>
