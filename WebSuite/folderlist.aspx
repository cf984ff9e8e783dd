<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.folderlist" %>
<html>
<head><title>Folders</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label ID="lblPath" runat="server" /><br />
<asp:PlaceHolder ID="phList" runat="server" />
</form>
</body>
</html>
