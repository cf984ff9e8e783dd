<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.UserManagement" %>
<html>
<head><title>UserManagement</title><script type="text/javascript" src="Script/General.js"></script><script type="text/javascript" src="Script/Settings.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Panel id="Panel4" runat="server"></asp:Panel>
<asp:DataGrid id="igridWebUsers" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" AllowSorting="true"><Columns>
<asp:TemplateColumn HeaderText="Web user"><ItemTemplate> <asp:CheckBox id="ichkWebUsers" runat="server" />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="EmployeeID" HeaderText="Employee ID" SortExpression="EmployeeID" />
<asp:BoundColumn DataField="EmpLName" HeaderText="Last name" SortExpression="EmpLName" />
<asp:BoundColumn DataField="EmpFName" HeaderText="First name" SortExpression="EmpFName" />
</Columns></asp:DataGrid>
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="ilnkbtnRefresh" runat="server" Text="Refresh" />
<asp:LinkButton id="ilnkbtnReturn" runat="server" Text="Close" />
<asp:ImageButton id="ibtnSave" runat="server" AlternateText="Save" />
<asp:LinkButton id="ilnkbtnSave" runat="server" Text="Save" />
<asp:ImageButton id="ibtnReturn" runat="server" AlternateText="Close" />
<asp:ImageButton id="ibtnRefresh" runat="server" AlternateText="Refresh" />
<asp:Label id="lblRows" runat="server" />
Rows per page: <asp:DropDownList id="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox id="ichkOnlyWebUsers" runat="server" Text="Show web users only" /><br />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
Licences available: <asp:TextBox id="itxtNoOfAvailableLicense" runat="server" /><br />
Web users assigned: <asp:TextBox id="itxtNoOfAssignedUsers" runat="server" /><br />
<asp:Label id="Label1" runat="server" />
Licences paid for: <asp:TextBox id="itxtnoOfLicense" runat="server" /><br />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
</form></body></html>
