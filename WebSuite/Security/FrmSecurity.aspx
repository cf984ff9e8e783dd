<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.FrmSecurity" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="Form1" runat="server">
Employee: <asp:DropDownList ID="ddlEmployee" runat="server" AutoPostBack="true" DataTextField="EmployeeID" DataValueField="EmployeeID" /><br />
<a href="#" onclick="window.open('../NSS.aspx','NSS','status=1,toolbar=0,scrollbars=1,resizable=1')">Named security settings</a>
<a href="#" onclick="window.open('CopyTo.aspx','CopyTo','status=1,toolbar=0,scrollbars=1,resizable=1')">Copy these security settings to another employee</a>
<asp:Repeater ID="rptModules" runat="server">
<ItemTemplate><p><asp:HiddenField ID="hidModule" runat="server" /><asp:Label ID="lblModule" runat="server" /><asp:CheckBoxList ID="chkFlags" runat="server" /></p></ItemTemplate>
</asp:Repeater>
<asp:Button ID="cmdSave" runat="server" Text="Save" />
</form>
</body>
</html>
