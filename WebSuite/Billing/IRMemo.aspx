<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.IRMemo" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:Label ID="Label2" runat="server" />
<asp:Panel ID="pnlTop" runat="server"></asp:Panel>
Invoice memo: <asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" /><br />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lblTop" runat="server" />
Second memo: <asp:TextBox ID="txtMemo2" runat="server" TextMode="MultiLine" /><br />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton ID="LnkClose" runat="server" Text="Close" />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
</form></body></html>
