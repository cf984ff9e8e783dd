<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ColumnChooser" %>
<html>
<head><title>Columns</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:CheckBoxList ID="chkColumns" runat="server" />
<asp:Button ID="cmdSave" runat="server" Text="Save" />
</form>
</body>
</html>
