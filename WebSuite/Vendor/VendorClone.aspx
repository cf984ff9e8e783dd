<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.VendorClone" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
Clone from vendor ID: <asp:TextBox ID="txtEmpClone" runat="server" /><br />
<asp:Image ID="imgList" AlternateText="Choose the vendor from a list" runat="server" /><br />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label2" Text="New vendor ID:" runat="server" /> <asp:TextBox ID="txtCloneID" runat="server" /><br />
<asp:ImageButton ID="cmbSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmbCancel" runat="server" AlternateText="Cancel" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /><br />
<asp:Label ID="Label3" runat="server" /><br />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
