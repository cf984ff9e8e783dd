<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ReportList_ReportSecurity" %>
<html>
<head id="Head1" runat="server"><title>ReportList_ReportSecurity</title></head>
<body><form id="Form1" runat="server">
<asp:Panel id="Panel2" runat="server"></asp:Panel>
<asp:DataGrid id="gridReportSecurity" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" AllowSorting="true"><Columns>
<asp:BoundColumn DataField="ReportID" HeaderText="ReportID" SortExpression="ReportID" />
<asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="ChkAsn" runat="server" Checked='<%# Convert.ToBoolean(Eval("Allow")) %>' />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ReportName" HeaderText="ReportName" SortExpression="ReportName" />
<asp:BoundColumn DataField="ReportGroup" HeaderText="ReportGroup" SortExpression="ReportGroup" />
<asp:BoundColumn DataField="ReportFileName" HeaderText="ReportFileName" SortExpression="ReportFileName" />
</Columns></asp:DataGrid>
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:Label id="lblRows" runat="server" />
<asp:DropDownList id="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:Label id="lblEmployee" runat="server" />
<asp:TextBox id="txtEmpID" runat="server" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
</form></body></html>
