<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Estimate_ConvertEstimateToBudget" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
<asp:LinkButton ID="lnkCancel" runat="server" Text="lnkCancel" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:TextBox ID="txtBudgetDesc" runat="server" />
<asp:TextBox ID="txtBudgetID" runat="server" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:ImageButton ID="cmdNewOk" runat="server" AlternateText="cmdNewOk" />
<asp:LinkButton ID="lnkNewOk" runat="server" Text="lnkNewOk" />
<asp:Label ID="lblEstimateDesc" runat="server" />
<asp:Label ID="lblEstimateID" runat="server" />
<asp:Panel ID="Panel1" runat="server" />
</form>
</body>
</html>
