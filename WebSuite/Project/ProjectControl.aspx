<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Project_ProjectControl" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
View by: <asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true" />
Project or employee: <asp:DropDownList ID="cmbID" runat="server" AutoPostBack="true" DataTextField="ID" />
<asp:DataGrid ID="gridItems" runat="server" AutoGenerateColumns="false"><Columns><asp:BoundColumn DataField="ItemID" HeaderText="ID" /><asp:BoundColumn DataField="Item1" /><asp:TemplateColumn HeaderText="Assigned"><ItemTemplate> <asp:CheckBox ID="chkAssigned" runat="server" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:DataGrid ID="gridActivity" runat="server" AutoGenerateColumns="false"><Columns><asp:BoundColumn DataField="ItemID" HeaderText="ID" /><asp:BoundColumn DataField="Item1" HeaderText="Activity" /><asp:TemplateColumn HeaderText="Assigned"><ItemTemplate> <asp:CheckBox ID="chkAssigned" runat="server" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:DataGrid ID="gridExpense" runat="server" AutoGenerateColumns="false"><Columns><asp:BoundColumn DataField="ItemID" HeaderText="ID" /><asp:BoundColumn DataField="Item1" HeaderText="Expense" /><asp:TemplateColumn HeaderText="Assigned"><ItemTemplate> <asp:CheckBox ID="chkAssigned" runat="server" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
Group to copy to: <asp:DropDownList ID="cmbGroup" runat="server" DataTextField="ID" />
<asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone to group" />
<asp:LinkButton ID="lnkProjectControl2" runat="server" Text="Control hours and units" />
</form>
</body>
</html>
