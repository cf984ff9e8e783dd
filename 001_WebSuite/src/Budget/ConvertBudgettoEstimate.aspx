<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ConvertBudgettoEstimate" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lnkEstimateCancel" runat="server" Text="lnkEstimateCancel" />
<asp:ImageButton ID="cmdEstimateCancel" runat="server" AlternateText="cmdEstimateCancel" />
<asp:LinkButton ID="lnkEstimateOk" runat="server" Text="lnkEstimateOk" />
<asp:ImageButton ID="cmdEstimateOk" runat="server" AlternateText="cmdEstimateOk" />
<asp:LinkButton ID="lnkEstimateHelp" runat="server" Text="lnkEstimateHelp" />
<asp:ImageButton ID="cmdEstimateHelp" runat="server" AlternateText="cmdEstimateHelp" />
<asp:TextBox ID="txtEstimateDesc" runat="server" />
<asp:Label ID="lblEstimateDesc" runat="server" />
<asp:Label ID="lblEstimateID" runat="server" />
<asp:TextBox ID="txtEstimateID" runat="server" />
<asp:Panel ID="pnlEstimate" runat="server" />
<asp:TextBox ID="txtMarkupExp" runat="server" />
<asp:TextBox ID="txtMarkupSer" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="Label2" runat="server" />
</form>
</body>
</html>
