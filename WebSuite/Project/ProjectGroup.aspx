<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ProjectGroup" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblTitle" runat="server" />
<asp:Panel ID="Panel3" runat="server" />
<asp:HiddenField ID="HiddenField1" runat="server" />
<asp:DataGrid ID="gridProject" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns><asp:TemplateColumn HeaderText=""><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="PGID" HeaderText="Group ID" SortExpression="PGID" /><asp:BoundColumn DataField="PGName" HeaderText="Group name" SortExpression="PGName" /></Columns></asp:DataGrid>
<asp:Label ID="lblNoGroup" runat="server" />
<asp:HiddenField ID="hiddenTest" runat="server" />
<asp:ImageButton ID="cmdNewHelp" runat="server" AlternateText="Help" />
<asp:LinkButton ID="lnkNewHelp" runat="server" Text="Help" />
<asp:ImageButton ID="cmdClearAll" runat="server" AlternateText="Clear all" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" />
<asp:LinkButton ID="lnkClearAll" runat="server" Text="Clear all" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:LinkButton ID="lnkReturn" runat="server" Text="Return" />
<asp:LinkButton ID="lnkNew" runat="server" Text="New group" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New group" />
<asp:Panel ID="Panel4" runat="server" />
<asp:Image ID="imgList" runat="server" AlternateText="Choose project from list" />
<asp:Label ID="lblProjId" runat="server" />
<asp:TextBox ID="txtProjGrp" runat="server" />
<asp:Label ID="lblProjectName" runat="server" />
<asp:Label ID="lblProjName" runat="server" />
<asp:Label ID="lblProjManager" runat="server" />
<asp:Label ID="lblProjMan" runat="server" />
<asp:Panel ID="pnlClientGroup" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
