<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.frmList" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/TimeExpense.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridList" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkColumn HeaderText="ID" DataTextField="ID" DataNavigateUrlField="ID" DataNavigateUrlFormatString="javascript:PickListItem('{0}')" />
<asp:BoundColumn HeaderText="Description" DataField="Description" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
