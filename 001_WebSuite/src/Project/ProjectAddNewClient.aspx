<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ProjectAddNewClient" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
<asp:Panel ID="pnlAddNew" runat="server" />
<asp:Label ID="Label26" runat="server" />
<asp:Label ID="Label27" runat="server" />
<asp:Label ID="Label28" runat="server" />
<asp:Label ID="Label29" runat="server" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:ImageButton ID="cmdOk" runat="server" AlternateText="cmdOk" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:TextBox ID="txtCliCom" runat="server" />
<asp:TextBox ID="txtCliID" runat="server" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton ID="lnkOk" runat="server" Text="lnkOk" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="lnkCancel" />
<asp:Label ID="Label22" runat="server" />
<asp:Image ID="imgList" runat="server" />
<asp:TextBox ID="txtMangr" runat="server" />
<asp:LinkButton ID="lnklistClient" runat="server" Text="lnklistClient" />
</form>
</body>
</html>
