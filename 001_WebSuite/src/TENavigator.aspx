<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.TENavigator" %>
<html>
<head><title></title><script type="text/javascript" src="Script/General.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="pnlBody1" runat="server"></asp:Panel>
<asp:ImageButton ID="btntcAJAX" runat="server" AlternateText="tcAJAX" />
<asp:ImageButton ID="imgEL" runat="server" AlternateText="EL" />
<asp:ImageButton ID="imgTimer" runat="server" AlternateText="Timer" />
<asp:ImageButton ID="imgTCWV" runat="server" AlternateText="TCWV" />
<asp:ImageButton ID="imgSimpleTE" runat="server" AlternateText="SimpleTE" />
<asp:ImageButton ID="imgReviewer" runat="server" AlternateText="Reviewer" />
<asp:Label ID="lnktcAJAX" runat="server" />
<asp:Label ID="lblEL" runat="server" />
<asp:Label ID="lblTEWV" runat="server" />
<asp:Label ID="lblTimer" runat="server" />
<asp:Label ID="lblSimpleTE" runat="server" />
<asp:Label ID="lblReviewer" runat="server" />
<asp:Panel ID="pnlBody4" runat="server"></asp:Panel>
<asp:Panel ID="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkSearchRec" runat="server" Text="SearchRec" />
<asp:LinkButton ID="lnkShowTEs" runat="server" Text="ShowTEs" />
<asp:ListBox ID="TEList" runat="server" AutoPostBack="true" />
<asp:Panel ID="pnlBody3" runat="server"></asp:Panel>
<asp:Panel ID="pnlBodyMain" runat="server"></asp:Panel>
</form>
</body>
</html>
