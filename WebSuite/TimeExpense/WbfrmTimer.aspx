<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.WbfrmTimer" %>
<html>
<head><title>Timer</title></head>
<body>
<form id="form1" runat="server">
Employee: <asp:DropDownList ID="cmbEmployee" runat="server" /><br />
Project: <asp:DropDownList ID="cmbProject" runat="server" /><br />
Activity: <asp:DropDownList ID="cmbActivity" runat="server" /><br />
<asp:HiddenField ID="hdnStartTime" runat="server" />
<asp:Label ID="lblStatus" runat="server" /><br />
<asp:Button ID="cmdStart" runat="server" Text="Start timer" />
<asp:Button ID="cmdStop" runat="server" Text="Stop timer and save" />
<asp:Button ID="cmdClose" runat="server" Text="Close" />
</form>
</body>
</html>
