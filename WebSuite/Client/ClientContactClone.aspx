<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ClientContactClone" %>
<html>
<head runat="server" id="Head1"><title id="title1" runat="server"></title>
<script src="../Script/General.js" type="text/javascript"></script>
<script src="../Script/People.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
Clone from contact ID: <asp:TextBox ID="txtcClientConID" runat="server" /><br />
<asp:Image ID="imgListCli" AlternateText="Choose the contact from a list" runat="server" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label2" Text="New contact ID:" runat="server" /> <asp:TextBox ID="txtCloneID" runat="server" /><br />
<asp:ImageButton ID="cmbSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmbCancel" runat="server" AlternateText="Cancel" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /><br />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtCloneID" ErrorMessage="*" /><br />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
