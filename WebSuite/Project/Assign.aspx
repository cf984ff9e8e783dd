<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Project_Assign" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblViewBy" runat="server" />
View by: <asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true" />
<asp:Label ID="lblSFS" runat="server" />
<asp:TextBox ID="txtAssignFS" runat="server" AutoPostBack="true" />
<asp:Image ID="imgListSchdlID" runat="server" AlternateText="Choose from list" />
<asp:Panel ID="Panel2" runat="server" />
<asp:DataGrid ID="gridAssignFS" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="ProjectID" HeaderText="Project ID" SortExpression="ProjectID" /><asp:BoundColumn DataField="ProjectName" HeaderText="Name" SortExpression="ProjectName" /><asp:BoundColumn DataField="ClientID" HeaderText="Client" SortExpression="ClientID" /><asp:BoundColumn DataField="ProjectConType" HeaderText="Contract type" SortExpression="ProjectConType" /><asp:BoundColumn DataField="FSID" HeaderText="Service fee schedule" SortExpression="FSID" /><asp:BoundColumn DataField="FSExpID" HeaderText="Expense fee schedule" SortExpression="FSExpID" /><asp:BoundColumn DataField="BudgetID" HeaderText="Budget" SortExpression="BudgetID" /><asp:BoundColumn DataField="EstimateID" HeaderText="Estimate" SortExpression="EstimateID" /><asp:TemplateColumn HeaderText="Assign"><ItemTemplate><asp:CheckBox ID="ChkAsn" runat="server" Checked='<%# Convert.ToBoolean(Eval("Assign")) %>' /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" />
<asp:Label ID="lblRows" runat="server" />
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:CheckBox ID="chkShowAssigned" runat="server" Text="Show assigned only" AutoPostBack="true" />
<asp:ImageButton ID="cmdSaveFS" runat="server" AlternateText="Save" />
<asp:LinkButton ID="lnkSaveFS" runat="server" Text="Save" />
<asp:Button ID="cmdFind" runat="server" />
Find: <asp:TextBox ID="txtFind" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Panel ID="pnlTB" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
<input type="hidden" id="Hidden2" value="0" />
</form>
</body>
</html>
