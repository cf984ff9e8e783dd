<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.NSS" %>
<html><head runat="server"><title></title></head><body>
<form id="Form1" runat="server">
<asp:Label ID="lbl_first" runat="server" />
<asp:Label ID="lbl_sec" runat="server" />
<asp:Label ID="lbl_three" runat="server" />
<asp:Label ID="lbl_four" runat="server" />
<asp:ImageButton ID="btnSave" runat="server" />
<asp:LinkButton ID="lnkSave" runat="server" Text="lnkSave" />
<asp:LinkButton ID="lnkClose" runat="server" Text="lnkClose" />
<asp:ImageButton ID="btnClose" runat="server" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton ID="lnkLoad" runat="server" Text="lnkLoad" />
<asp:LinkButton ID="lnkDel" runat="server" Text="lnkDel" />
<asp:ImageButton ID="btnDel" runat="server" />
<asp:ImageButton ID="cmbLoad" runat="server" />
<asp:Panel ID="pannelTB" runat="server"></asp:Panel>
<asp:DropDownList ID="cmdTemplate" runat="server" DataTextField="myText" DataValueField="myText" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form></body></html>
