<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.changePwd" %>
<html>
<head runat="server"><title>Change Password</title>
<script src="Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:Panel ID="pnlTop" runat="server">
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /> <asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
</asp:Panel>
<asp:Panel ID="pnlMiddle" runat="server">
<asp:Panel ID="Panel4" runat="server">
<asp:Label ID="Label1" runat="server" Text="User ID" /> <asp:TextBox ID="txtID" runat="server" ReadOnly="true" /><br />
<asp:Label ID="lblOldPwd" runat="server" Text="Old Password" /> <asp:TextBox ID="txtPW" runat="server" TextMode="Password" /><br />
<asp:Label ID="lblNewPwd" runat="server" Text="New Password" /> <asp:TextBox ID="txtNewPwd" runat="server" TextMode="Password" /><br />
<asp:Label ID="lblConfirmPwd" runat="server" Text="Confirm Password" /> <asp:TextBox ID="txtConfirmPwd" runat="server" TextMode="Password" /><br />
<asp:Label ID="lblStatus" runat="server" />
</asp:Panel>
</asp:Panel>
</form>
</body>
</html>
