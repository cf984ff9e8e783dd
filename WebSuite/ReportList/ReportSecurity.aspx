<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ReportList_ReportSecurity" %>
<html>
<head id="Head1" runat="server"><title>ReportList_ReportSecurity</title><script type="text/javascript" src="../Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="Panel2" runat="server"></asp:Panel>
<asp:DataGrid id="gridReportSecurity" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" AllowSorting="true"><Columns>
<asp:BoundColumn DataField="ReportID" HeaderText="ReportID" SortExpression="ReportID" />
<asp:TemplateColumn HeaderText="Allowed"><ItemTemplate> <asp:CheckBox id="ChkAsn" runat="server" Checked='<%# Convert.ToBoolean(Eval("Allow")) %>' />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ReportName" HeaderText="ReportName" SortExpression="ReportName" />
<asp:BoundColumn DataField="ReportGroup" HeaderText="ReportGroup" SortExpression="ReportGroup" />
<asp:BoundColumn DataField="ReportFileName" HeaderText="ReportFileName" SortExpression="ReportFileName" />
</Columns></asp:DataGrid>
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="Help" />
<asp:Label id="lblRows" runat="server" />
Rows per page: <asp:DropDownList id="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList><br />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:Label id="lblEmployee" runat="server" />
Employee: <asp:TextBox id="txtEmpID" runat="server" /><br />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
</form></body></html>
