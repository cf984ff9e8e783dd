<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.NewBudget" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblID2" runat="server" />
<asp:Label ID="lblSchedDesc" runat="server" />
Budget ID: <asp:TextBox ID="txtNewID" runat="server" />
Description: <asp:TextBox ID="txtNewDesc" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtNewID" ErrorMessage="*" />
<asp:CheckBox ID="chkBasedOn" runat="server" />
<asp:DropDownList ID="ddBudgetBased" runat="server" />
<asp:Panel ID="pnlNewScheduleID" runat="server" />
<asp:Label ID="lblTitle" runat="server" />
<asp:Panel ID="Panel1" runat="server" />
<asp:ImageButton ID="cmdNewHelp" runat="server" AlternateText="Help" />
<asp:ImageButton ID="cmdNewOk" runat="server" AlternateText="OK" />
<asp:ImageButton ID="cmdNewCancel" runat="server" AlternateText="Cancel" />
<asp:LinkButton ID="lnkNewOk" runat="server" Text="OK" />
<asp:LinkButton ID="lnkNewCancel" runat="server" Text="Cancel" />
<asp:LinkButton ID="lnkNewHelp" runat="server" Text="Help" />
<asp:Panel ID="Panel2" runat="server" />
</form>
</body>
</html>
