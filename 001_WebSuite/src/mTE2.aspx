<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.mTE2" %>
<html>
<head><title></title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:DropDownList ID="ddProjID" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:DropDownList ID="ddActID" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:TextBox ID="txtDesc" runat="server" />
<asp:CheckBox ID="chkBillable" runat="server" />
<asp:CheckBox ID="chkOT" runat="server" />
<asp:CheckBox ID="chkApprove" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" />
<asp:TextBox ID="txtHours" runat="server" />
<asp:Button ID="cmdCancel" runat="server" Text="Cancel" />
<asp:Button ID="cmdSave" runat="server" Text="Save" />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
</form>
</body>
</html>
