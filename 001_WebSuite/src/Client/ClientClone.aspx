<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ClientClone" %>
<html>
<head runat="server" id="Head1"><title id="title1" runat="server"></title>
<script src="../Script/General.js" type="text/javascript"></script>
<script src="../Script/People.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="pnlMain" runat="server">
<asp:Label ID="Label1" Text="Clone from client ID:" runat="server" /> <asp:TextBox ID="txtcClientID" runat="server" /> <asp:Image ID="imgListCli" AlternateText="Choose the client from a list" runat="server" /> <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtcClientID" ErrorMessage="*" /><br />
<asp:Label ID="Label2" Text="New client ID:" runat="server" /> <asp:TextBox ID="txtCloneID" runat="server" /> <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtCloneID" ErrorMessage="*" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /> <asp:ImageButton ID="cmbSave" runat="server" AlternateText="Save" /> <asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /> <asp:ImageButton ID="cmbCancel" runat="server" AlternateText="Cancel" /><br />
</asp:Panel>
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
