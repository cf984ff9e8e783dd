<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.mTE2" %>
<html>
<head><title></title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label1" Text="Project:" runat="server" />
<asp:DropDownList ID="ddProjID" runat="server" />
<asp:Label ID="Label2" Text="Activity:" runat="server" />
<asp:DropDownList ID="ddActID" runat="server" />
<asp:Label ID="Label3" Text="Description:" runat="server" />
<asp:TextBox ID="txtDesc" runat="server" />
<asp:CheckBox ID="chkBillable" Text="Billable" runat="server" />
<asp:CheckBox ID="chkOT" Text="Overtime" runat="server" />
<asp:CheckBox ID="chkApprove" Text="Approve" runat="server" />
<asp:Label ID="Label4" Text="Memo:" runat="server" />
<asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" />
Hours: <asp:TextBox ID="txtHours" runat="server" />
<asp:Button ID="cmdCancel" runat="server" Text="Cancel" />
<asp:Button ID="cmdSave" runat="server" Text="Save" />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
</form>
</body>
</html>
