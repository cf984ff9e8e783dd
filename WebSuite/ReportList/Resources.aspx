<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Resources" %>
<html>
<head><title>Report files</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:PlaceHolder ID="phList" runat="server" />
</form>
</body>
</html>
