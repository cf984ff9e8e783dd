<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.WriteUpPage" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
Billing period to: <asp:Label ID="lblBillingDateTo" runat="server" /><br />
Billing period from: <asp:Label ID="lblBillingDateFrom" runat="server" /><br />
<asp:Label ID="lblProjectName" runat="server" />
<asp:Label ID="lblTextProjectName" runat="server" /><br />
<asp:Label ID="lblProjectID" runat="server" />
<asp:Label ID="lblTextProjectID" runat="server" /><br />
To: <asp:DropDownList ID="cmbTo" runat="server" DataTextField="ID" DataValueField="ID" /><br />
<asp:Label ID="Label7" runat="server" />
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="Label5" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label3" runat="server" />
From: <asp:DropDownList ID="cmbFrom" runat="server" DataTextField="ID" DataValueField="ID" /><br />
View by: <asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true" /><br />
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Show time entries" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Show time entries" />
Write-up / write-down % for the ticked entries (e.g. 10, -20 or 10%): <asp:TextBox ID="txtWUDPercentage" runat="server" /><br />
<asp:Label ID="Label12" runat="server" />
Current net service amount: <asp:Label ID="lblCurrentNetServiceAmt" runat="server" /><br />
Original net service amount: <asp:Label ID="lblOrgNetServiceAmt" runat="server" /><br />
<asp:Label ID="Label9" runat="server" />
<asp:Label ID="label55" runat="server" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update the ticked entries" />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update the ticked entries" />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return to bill review" />
<asp:LinkButton ID="LinkReturn" runat="server" Text="Return to bill review" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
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
