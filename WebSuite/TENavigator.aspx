<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.TENavigator" %>
<html>
<head><title></title><script type="text/javascript" src="Script/General.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="pnlBody1" runat="server"></asp:Panel>
<asp:ImageButton ID="btntcAJAX" runat="server" AlternateText="Time entry sheet view" />
<asp:ImageButton ID="imgEL" runat="server" AlternateText="Expense log" />
<asp:ImageButton ID="imgTimer" runat="server" AlternateText="Timer" />
<asp:ImageButton ID="imgTCWV" runat="server" AlternateText="Time entry week view" />
<asp:ImageButton ID="imgSimpleTE" runat="server" AlternateText="Simple time sheet" />
<asp:ImageButton ID="imgReviewer" runat="server" AlternateText="Reviewer" />
<asp:Label ID="lnktcAJAX" runat="server" />
<asp:Label ID="lblEL" runat="server" />
<asp:Label ID="lblTEWV" runat="server" />
<asp:Label ID="lblTimer" runat="server" />
<asp:Label ID="lblSimpleTE" runat="server" />
<asp:Label ID="lblReviewer" runat="server" />
<asp:Panel ID="pnlBody4" runat="server"></asp:Panel>
<asp:Panel ID="pnlBody2" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkSearchRec" runat="server" Text="Search records" />
<asp:LinkButton ID="lnkShowTEs" runat="server" Text="Show the selected entries" />
Submitted entries to review: <asp:ListBox ID="TEList" runat="server" AutoPostBack="true" />
<asp:Panel ID="pnlBody3" runat="server"></asp:Panel>
<asp:Panel ID="pnlBodyMain" runat="server"></asp:Panel>
</form>
</body>
</html>
