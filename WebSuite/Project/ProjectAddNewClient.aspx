<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ProjectAddNewClient" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body>
<form id="form1" runat="server">
<asp:Panel ID="pnlAddNew" runat="server" />
<asp:Label ID="Label26" runat="server" />
<asp:Label ID="Label27" runat="server" />
<asp:Label ID="Label28" runat="server" />
<asp:Label ID="Label29" runat="server" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" />
<asp:ImageButton ID="cmdOk" runat="server" AlternateText="OK" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" />
Company: <asp:TextBox ID="txtCliCom" runat="server" />
Client ID: <asp:TextBox ID="txtCliID" runat="server" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkOk" runat="server" Text="OK" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:Label ID="Label22" runat="server" />
<asp:Image ID="imgList" runat="server" AlternateText="Choose manager from list" />
Manager: <asp:TextBox ID="txtMangr" runat="server" />
<asp:LinkButton ID="lnklistClient" runat="server" Text="Manager List..." />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
