<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.mTimeEntry" %>
<html>
<head><title></title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:Button ID="Button1" runat="server" Text="Enter time (Jordan)" />
<asp:Button ID="Button2" runat="server" Text="Enter time (Morgan)" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
