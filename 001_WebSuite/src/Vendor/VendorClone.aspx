<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.VendorClone" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="pnlMain" runat="server">
<asp:Label ID="Label1" Text="Clone from vendor ID:" runat="server" /> <asp:TextBox ID="txtEmpClone" runat="server" /> <asp:Image ID="imgList" AlternateText="Choose the vendor from a list" runat="server" /><br />
<asp:Label ID="Label2" Text="New vendor ID:" runat="server" /> <asp:TextBox ID="txtCloneID" runat="server" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /> <asp:ImageButton ID="cmbSave" runat="server" AlternateText="Save" /> <asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /> <asp:ImageButton ID="cmbCancel" runat="server" AlternateText="Cancel" /><br />
<asp:Label ID="Label3" runat="server" />
</asp:Panel>
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
