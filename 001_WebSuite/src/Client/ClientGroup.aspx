<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ClientGroup" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblNoGroup" runat="server" /><br />
<asp:DataGrid ID="gridGroup" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="CGID" HeaderText="CGID" SortExpression="CGID" /><asp:BoundColumn DataField="CGName" HeaderText="CGName" SortExpression="CGName" /><asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="ChkGSel" runat="server" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:Label ID="lblTitle" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdNewHelp" runat="server" AlternateText="NewHelp" /><br />
<asp:LinkButton ID="lnkNewHelp" runat="server" Text="NewHelp" /><br />
<asp:LinkButton ID="LnkReturn" runat="server" Text="Return" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmdClearAll" runat="server" AlternateText="ClearAll" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:LinkButton ID="lnkClearAll" runat="server" Text="ClearAll" /><br />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" /><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="Label1" runat="server" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:Label ID="lblCliName" runat="server" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:Label ID="lblCliManager" runat="server" /><br />
<asp:TextBox ID="txtcClientIDGr" runat="server" AutoPostBack="True" /><br /><input type="hidden" id="Hidden1" name="Hidden1" value="0" /><input type="hidden" id="Hidden2" name="Hidden2" value="0" />
<asp:Image ID="imgListCli" runat="server" /><br />
<asp:Panel ID="pnlClientGroup" runat="server"></asp:Panel>
</form>
</body>
</html>
