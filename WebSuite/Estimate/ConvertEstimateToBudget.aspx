<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Estimate_ConvertEstimateToBudget" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body>
<form id="form1" runat="server">
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
Budget description: <asp:TextBox ID="txtBudgetDesc" runat="server" />
Budget ID: <asp:TextBox ID="txtBudgetID" runat="server" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="cmdNewOk" runat="server" AlternateText="OK" />
<asp:LinkButton ID="lnkNewOk" runat="server" Text="OK" />
<asp:Label ID="lblEstimateDesc" runat="server" />
<asp:Label ID="lblEstimateID" runat="server" />
<asp:Panel ID="Panel1" runat="server" />
</form>
</body>
</html>
