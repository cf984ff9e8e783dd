<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ProjectClone" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Project.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:CheckBox ID="chkClonePhase" runat="server" />
Project to clone: <asp:TextBox ID="txtProjClone" runat="server" />
<asp:Image ID="imgList" runat="server" AlternateText="Choose project from list" />
New project ID: <asp:TextBox ID="txtCloneID" runat="server" />
New code: <asp:TextBox ID="txtCloneCode" runat="server" />
New phase: <asp:TextBox ID="txtClonePhase" runat="server" />
Description: <asp:TextBox ID="txtCloneDescrpt" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label5" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lblPrj" runat="server" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:Panel ID="pnlClone" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
