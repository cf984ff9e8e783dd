<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.WriteUpPage" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:Label ID="lblBillingDateTo" runat="server" />
<asp:Label ID="lblBillingDateFrom" runat="server" />
<asp:Label ID="lblTextProjectName" runat="server" />
<asp:Label ID="lblTextProjectID" runat="server" />
<asp:DropDownList ID="cmbTo" runat="server" DataTextField="ID" DataValueField="ID" />
<asp:Label ID="Label7" runat="server" />
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="Label5" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="lblProjectName" runat="server" />
<asp:DropDownList ID="cmbFrom" runat="server" DataTextField="ID" DataValueField="ID" />
<asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true" />
<asp:Label ID="lblProjectID" runat="server" />
<asp:ImageButton ID="cmdRefresh" runat="server" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="lnkRefresh" />
<asp:TextBox ID="txtWUDPercentage" runat="server" />
<asp:Label ID="Label12" runat="server" />
<asp:Label ID="lblCurrentNetServiceAmt" runat="server" />
<asp:Label ID="lblOrgNetServiceAmt" runat="server" />
<asp:Label ID="Label9" runat="server" />
<asp:Label ID="label55" runat="server" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:ImageButton ID="cmdUpdate" runat="server" />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdReturn" runat="server" />
<asp:LinkButton ID="LinkReturn" runat="server" Text="LinkReturn" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:DataGrid ID="gridTE" runat="server" AutoGenerateColumns="false" AllowSorting="true">
<Columns>
<asp:BoundColumn DataField="TEID" />
<asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkSelectAll" runat="server" /></HeaderTemplate><ItemTemplate><asp:CheckBox ID="chkSelect" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="TEDate" HeaderText="Date" SortExpression="TEDate" />
<asp:BoundColumn DataField="ProjectID" SortExpression="ProjectID" />
<asp:BoundColumn DataField="EmployeeID" SortExpression="EmployeeID" />
<asp:BoundColumn DataField="ActivityID" SortExpression="ActivityID" />
<asp:BoundColumn DataField="TEHours" HeaderText="Hours" SortExpression="TEHours" />
<asp:BoundColumn DataField="TEBillRate" HeaderText="Bill Rate" SortExpression="TEBillRate" />
<asp:BoundColumn DataField="WUD2" HeaderText="WUD %" SortExpression="WUD2" />
<asp:BoundColumn DataField="TEDescription" HeaderText="Description" />
</Columns>
</asp:DataGrid>
</form></body></html>
