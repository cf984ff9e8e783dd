<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Project_Assign" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblSFS" runat="server" />
<asp:Label ID="lblViewBy" runat="server" />
<asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true" />
<asp:TextBox ID="txtAssignFS" runat="server" AutoPostBack="true" />
<asp:Image ID="imgListSchdlID" runat="server" />
<asp:Panel ID="Panel2" runat="server" />
<asp:DataGrid ID="gridAssignFS" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="ProjectID" HeaderText="ProjectID" SortExpression="ProjectID" /><asp:BoundColumn DataField="ProjectName" HeaderText="ProjectName" SortExpression="ProjectName" /><asp:BoundColumn DataField="ClientID" HeaderText="ClientID" SortExpression="ClientID" /><asp:BoundColumn DataField="ProjectConType" HeaderText="ProjectConType" SortExpression="ProjectConType" /><asp:BoundColumn DataField="FSID" HeaderText="FSID" SortExpression="FSID" /><asp:BoundColumn DataField="FSExpID" HeaderText="FSExpID" SortExpression="FSExpID" /><asp:BoundColumn DataField="BudgetID" HeaderText="BudgetID" SortExpression="BudgetID" /><asp:BoundColumn DataField="EstimateID" HeaderText="EstimateID" SortExpression="EstimateID" /><asp:TemplateColumn HeaderText="Assign"><ItemTemplate><asp:CheckBox ID="ChkAsn" runat="server" Checked='<%# Convert.ToBoolean(Eval("Assign")) %>' /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:LinkButton ID="lnkClose" runat="server" Text="lnkClose" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:Label ID="lblRows" runat="server" />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:CheckBox ID="chkShowAssigned" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="cmdSaveFS" runat="server" AlternateText="cmdSaveFS" />
<asp:LinkButton ID="lnkSaveFS" runat="server" Text="lnkSaveFS" />
<asp:Button ID="cmdFind" runat="server" />
<asp:TextBox ID="txtFind" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Panel ID="pnlTB" runat="server" />
</form>
</body>
</html>
