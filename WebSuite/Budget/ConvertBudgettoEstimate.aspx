<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ConvertBudgettoEstimate" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Budget.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lnkEstimateCancel" runat="server" Text="Cancel" />
<asp:ImageButton ID="cmdEstimateCancel" runat="server" AlternateText="Cancel" />
<asp:LinkButton ID="lnkEstimateOk" runat="server" Text="OK" />
<asp:ImageButton ID="cmdEstimateOk" runat="server" AlternateText="OK" />
<asp:LinkButton ID="lnkEstimateHelp" runat="server" Text="Help" />
<asp:ImageButton ID="cmdEstimateHelp" runat="server" AlternateText="Help" />
Estimate description: <asp:TextBox ID="txtEstimateDesc" runat="server" />
<asp:Label ID="lblEstimateDesc" runat="server" />
<asp:Label ID="lblEstimateID" runat="server" />
Estimate ID: <asp:TextBox ID="txtEstimateID" runat="server" />
<asp:Panel ID="pnlEstimate" runat="server" />
Expense markup %: <asp:TextBox ID="txtMarkupExp" runat="server" />
Service markup %: <asp:TextBox ID="txtMarkupSer" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="Label2" runat="server" />
</form>
</body>
</html>
