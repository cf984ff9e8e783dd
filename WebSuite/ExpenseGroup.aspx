<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ExpenseGroup" %>
<html>
<head><title>ExpenseGroup</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblNoGroup" runat="server" />
<asp:DataGrid id="gridGroup" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="100" AllowSorting="true"><PagerStyle Visible="false" /><Columns>
<asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkSel" runat="server" />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="XGID" HeaderText="Group ID" SortExpression="XGID" />
<asp:BoundColumn DataField="XGName" HeaderText="Group name" SortExpression="XGName" />
</Columns></asp:DataGrid>
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="cmdNewHelp" runat="server" AlternateText="Help" />
<asp:LinkButton id="lnkNewHelp" runat="server" Text="Help" />
<asp:ImageButton id="cmdClearAll" runat="server" AlternateText="Clear all" />
<asp:LinkButton id="lnkClearAll" runat="server" Text="Clear all" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdReturn" runat="server" AlternateText="Return" />
<asp:LinkButton id="LnkReturn" runat="server" Text="Return" />
<asp:LinkButton id="lnkNew" runat="server" Text="New group" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New group" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:Label id="Label3" runat="server" />
Code: <asp:TextBox id="txtExpCode" runat="server" />
Description: <asp:TextBox id="txtExpDesc" runat="server" />
<asp:Label id="lblNewGroupID" runat="server" />
<asp:Label id="Label2" runat="server" />
Sub code: <asp:TextBox id="txtExpSub" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:DropDownList id="ddExpID" runat="server" AutoPostBack="true" />
<asp:Panel id="pnlExpense" runat="server"></asp:Panel>
</form></body></html>
