<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.CustomLabel" %>
<html>
<head><title>CustomLabel</title></head>
<body><form id="form1" runat="server">
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:Label id="lblMsg" runat="server" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:HiddenField id="hidoprstatus" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:DropDownList id="cmbMask" runat="server" />
<asp:DropDownList id="cmbDataType" runat="server" />
<asp:TextBox id="txtMask" runat="server" />
<asp:TextBox id="txtcaption" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:Label id="Label3" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:TextBox id="lblTableName" runat="server" />
<asp:TextBox id="lblFieldName" runat="server" />
<asp:Image id="Image1" runat="server" />
<asp:TreeView id="trvCustomLabel" runat="server" />
<asp:Panel id="pnlTreeview" runat="server"></asp:Panel>
<asp:Panel id="Panel2" runat="server"></asp:Panel>
</form></body></html>
