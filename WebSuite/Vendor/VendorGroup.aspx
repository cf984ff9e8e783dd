<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.VendorGroup" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridGroup" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:TemplateColumn HeaderText="In group"><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="EGID" HeaderText="Group ID" SortExpression="EGID" /><asp:BoundColumn DataField="EGName" HeaderText="Group name" SortExpression="EGName" /></Columns></asp:DataGrid>
<asp:Label ID="lblTitle" runat="server" /><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="lblEmpId" Text="Vendor ID:" runat="server" /> <asp:TextBox ID="txtEmpGrp" runat="server" AutoPostBack="True" /><br />
<asp:LinkButton ID="listlink" runat="server" Text="Choose from a list" /><br />
<asp:Label ID="lblEmpName" Text="Vendor Name:" runat="server" /> <asp:TextBox ID="txtEmpName" runat="server" /><br />
<asp:Image ID="imgList" AlternateText="List" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:HiddenField ID="hiddenTest" runat="server" /><br />
<asp:LinkButton ID="lnkClearAll" runat="server" Text="Clear all" /><br />
<asp:ImageButton ID="cmdClearAll" runat="server" AlternateText="Clear all" /><br />
<asp:LinkButton ID="LnkReturn" runat="server" Text="Return" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New group" /><br />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New group" /><br />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:Label ID="lblNoGroup" runat="server" /><br />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
