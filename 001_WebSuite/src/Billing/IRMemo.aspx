<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.IRMemo" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:Label ID="Label2" runat="server" />
<asp:Panel ID="pnlTop" runat="server"></asp:Panel>
<asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lblTop" runat="server" />
<asp:TextBox ID="txtMemo2" runat="server" TextMode="MultiLine" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdSave" runat="server" />
<asp:LinkButton ID="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton ID="cmdClose" runat="server" />
<asp:LinkButton ID="LnkClose" runat="server" Text="LnkClose" />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
</form></body></html>
