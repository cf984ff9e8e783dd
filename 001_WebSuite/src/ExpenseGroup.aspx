<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ExpenseGroup" %>
<html>
<head><title>ExpenseGroup</title></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblNoGroup" runat="server" />
<asp:DataGrid id="gridGroup" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="100" AllowSorting="true"><PagerStyle Visible="false" /><Columns>
<asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkSel" runat="server" />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="XGID" HeaderText="XGID" SortExpression="XGID" />
<asp:BoundColumn DataField="XGName" HeaderText="XGName" SortExpression="XGName" />
</Columns></asp:DataGrid>
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="cmdNewHelp" runat="server" AlternateText="cmdNewHelp" />
<asp:LinkButton id="lnkNewHelp" runat="server" Text="lnkNewHelp" />
<asp:ImageButton id="cmdClearAll" runat="server" AlternateText="cmdClearAll" />
<asp:LinkButton id="lnkClearAll" runat="server" Text="lnkClearAll" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdReturn" runat="server" AlternateText="cmdReturn" />
<asp:LinkButton id="LnkReturn" runat="server" Text="LnkReturn" />
<asp:LinkButton id="lnkNew" runat="server" Text="lnkNew" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:Label id="Label3" runat="server" />
<asp:TextBox id="txtExpCode" runat="server" />
<asp:TextBox id="txtExpDesc" runat="server" />
<asp:Label id="lblNewGroupID" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:TextBox id="txtExpSub" runat="server" />
<asp:DropDownList id="ddExpID" runat="server" AutoPostBack="true" />
<asp:Label id="Label1" runat="server" />
<asp:Panel id="pnlExpense" runat="server"></asp:Panel>
</form></body></html>
