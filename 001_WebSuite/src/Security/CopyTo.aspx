<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.CopyTo" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:TextBox ID="txtEmpClone" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:TextBox ID="txtCloneID" runat="server" />
<asp:ImageButton ID="cmbSave" runat="server" AlternateText="cmbSave" />
<asp:ImageButton ID="cmbCancel" runat="server" AlternateText="cmbCancel" />
<asp:LinkButton ID="lnkSave" runat="server" Text="lnkSave" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="lnkCancel" />
<asp:Image ID="imgList1" runat="server" />
<asp:Image ID="imgLst2" runat="server" />
<asp:Panel ID="Panel1" runat="server" />
<asp:Label ID="Label3" runat="server" />
</form>
</body>
</html>
