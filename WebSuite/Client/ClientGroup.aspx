<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ClientGroup" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblNoGroup" runat="server" /><br />
<asp:DataGrid ID="gridGroup" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:TemplateColumn HeaderText="In group"><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="CGID" HeaderText="Group ID" SortExpression="CGID" /><asp:BoundColumn DataField="CGName" HeaderText="Group name" SortExpression="CGName" /><asp:TemplateColumn HeaderText="Inactive"><ItemTemplate><asp:CheckBox ID="ChkGSel" runat="server" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:Label ID="lblTitle" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdNewHelp" runat="server" AlternateText="Help" /><br />
<asp:LinkButton ID="lnkNewHelp" runat="server" Text="Help" /><br />
<asp:LinkButton ID="LnkReturn" runat="server" Text="Return" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmdClearAll" runat="server" AlternateText="Clear all" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:LinkButton ID="lnkClearAll" runat="server" Text="Clear all" /><br />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New group" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New group" /><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="Label2" Text="Client Company:" runat="server" /> <asp:Label ID="lblCliName" runat="server" /><br />
<asp:Label ID="Label4" Text="Client Manager:" runat="server" /> <asp:Label ID="lblCliManager" runat="server" /><br />
<asp:Label ID="Label1" Text="Client ID:" runat="server" /> <asp:TextBox ID="txtcClientIDGr" runat="server" AutoPostBack="True" /><br /><input type="hidden" id="Hidden1" name="Hidden1" value="0" /><input type="hidden" id="Hidden2" name="Hidden2" value="0" />
<asp:Image ID="imgListCli" AlternateText="Choose the client from a list" runat="server" /><br />
<asp:Panel ID="pnlClientGroup" runat="server"></asp:Panel>
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
