<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Logviewer" %>
<html>
<head><title>Logviewer</title></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblAction" runat="server" />
<asp:Label id="lblViewBy" runat="server" />
<asp:DropDownList id="cmbViewBy" runat="server" AutoPostBack="true"><asp:ListItem Value="All">All</asp:ListItem><asp:ListItem Value="User">User</asp:ListItem><asp:ListItem Value="Module">Module</asp:ListItem><asp:ListItem Value="Action">Action</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="cmbAction" runat="server" AutoPostBack="true" />
<asp:DropDownList id="cmbPeriod" runat="server" AutoPostBack="true"><asp:ListItem Value="Day">Day</asp:ListItem><asp:ListItem Value="Week">Week</asp:ListItem><asp:ListItem Value="Month">Month</asp:ListItem><asp:ListItem Value="Year">Year</asp:ListItem><asp:ListItem Value="Custom">Custom</asp:ListItem></asp:DropDownList>
<asp:Label id="Label6" runat="server" />
<asp:DropDownList id="ddToYear" runat="server" />
<asp:DropDownList id="ddToDay" runat="server" />
<asp:DropDownList id="ddToMonth" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:Label id="Label7" runat="server" />
<asp:DropDownList id="ddFromYear" runat="server" />
<asp:DropDownList id="ddFromDay" runat="server" />
<asp:DropDownList id="ddFromMonth" runat="server" />
<asp:Panel id="pnlFrom" runat="server"></asp:Panel>
<asp:DataGrid id="gridLogviewer" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true"><Columns>
<asp:BoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" />
<asp:BoundColumn DataField="DateTime" HeaderText="DateTime" SortExpression="DateTime" />
<asp:BoundColumn DataField="User" HeaderText="User" SortExpression="User" />
<asp:BoundColumn DataField="ModuleType" HeaderText="ModuleType" SortExpression="ModuleType" />
<asp:BoundColumn DataField="Action" HeaderText="Action" SortExpression="Action" />
<asp:BoundColumn DataField="EntryID" HeaderText="EntryID" SortExpression="EntryID" />
</Columns></asp:DataGrid>
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:Label id="lblRows" runat="server" />
<asp:DropDownList id="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
<asp:LinkButton id="lnkRefresh" runat="server" Text="lnkRefresh" />
<asp:ImageButton id="cmdRefresh" runat="server" AlternateText="cmdRefresh" />
<asp:Label id="Label1" runat="server" />
<asp:Panel id="Panel2" runat="server"></asp:Panel>
<asp:Label id="lblStatus" runat="server" />
</form></body></html>
