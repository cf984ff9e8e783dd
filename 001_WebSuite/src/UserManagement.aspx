<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.UserManagement" %>
<html>
<head><title>UserManagement</title></head>
<body><form id="Form1" runat="server">
<asp:Panel id="Panel4" runat="server"></asp:Panel>
<asp:DataGrid id="igridWebUsers" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" AllowSorting="true"><Columns>
<asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkUser" runat="server" Checked='<%# Convert.ToBoolean(Eval("IsWebSuiteUser")) %>' />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" />
<asp:BoundColumn DataField="EmpLName" HeaderText="EmpLName" SortExpression="EmpLName" />
<asp:BoundColumn DataField="EmpFName" HeaderText="EmpFName" SortExpression="EmpFName" />
</Columns></asp:DataGrid>
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton id="ilnkbtnRefresh" runat="server" Text="ilnkbtnRefresh" />
<asp:LinkButton id="ilnkbtnReturn" runat="server" Text="ilnkbtnReturn" />
<asp:ImageButton id="ibtnSave" runat="server" AlternateText="ibtnSave" />
<asp:LinkButton id="ilnkbtnSave" runat="server" Text="ilnkbtnSave" />
<asp:ImageButton id="ibtnReturn" runat="server" AlternateText="ibtnReturn" />
<asp:ImageButton id="ibtnRefresh" runat="server" AlternateText="ibtnRefresh" />
<asp:Label id="lblRows" runat="server" />
<asp:DropDownList id="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:CheckBox id="ichkOnlyWebUsers" runat="server" />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
<asp:TextBox id="itxtNoOfAvailableLicense" runat="server" />
<asp:TextBox id="itxtNoOfAssignedUsers" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:TextBox id="itxtnoOfLicense" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
</form></body></html>
