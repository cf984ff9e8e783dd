<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.CopyTo" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body>
<form id="Form1" runat="server">
<select id="lstMatch" size="6" style="display:none"></select>
Copy the security settings of employee: <asp:TextBox ID="txtEmpClone" runat="server" /><br />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="Label2" runat="server" />
To employee: <asp:TextBox ID="txtCloneID" runat="server" /><br />
<asp:ImageButton ID="cmbSave" runat="server" AlternateText="Copy" />
<asp:ImageButton ID="cmbCancel" runat="server" AlternateText="Cancel" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Copy" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:Image ID="imgList1" runat="server" AlternateText="List employees to copy from" /><br />
<asp:Image ID="imgLst2" runat="server" AlternateText="List employees to copy to" /><br />
<asp:Panel ID="Panel1" runat="server" />
<asp:Label ID="Label3" runat="server" />
</form>
</body>
</html>
