<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.NSS" %>
<html><head runat="server"><title></title><script type="text/javascript" src="Script/General.js"></script></head><body>
<form id="Form1" runat="server">
<asp:Label ID="lbl_first" runat="server" />
<asp:Label ID="lbl_sec" runat="server" />
<asp:Label ID="lbl_three" runat="server" Text="Employee:" /><br />
<asp:Label ID="lbl_four" runat="server" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save as template" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save as template" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:ImageButton ID="btnClose" runat="server" AlternateText="Close" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkLoad" runat="server" Text="Load template" />
<asp:LinkButton ID="lnkDel" runat="server" Text="Delete template" />
<asp:ImageButton ID="btnDel" runat="server" AlternateText="Delete template" />
<asp:ImageButton ID="cmbLoad" runat="server" AlternateText="Load template" />
<asp:Panel ID="pannelTB" runat="server"></asp:Panel>
Security template: <asp:DropDownList ID="cmdTemplate" runat="server" DataTextField="myText" DataValueField="myText" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form></body></html>
