<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ProjectGroup" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblTitle" runat="server" />
<asp:Panel ID="Panel3" runat="server" />
<asp:HiddenField ID="HiddenField1" runat="server" />
<asp:DataGrid ID="gridProject" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns><asp:TemplateColumn HeaderText=""><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="PGID" HeaderText="PGID" SortExpression="PGID" /><asp:BoundColumn DataField="PGName" HeaderText="PGName" SortExpression="PGName" /></Columns></asp:DataGrid>
<asp:Label ID="lblNoGroup" runat="server" />
<asp:HiddenField ID="hiddenTest" runat="server" />
<asp:ImageButton ID="cmdNewHelp" runat="server" AlternateText="cmdNewHelp" />
<asp:LinkButton ID="lnkNewHelp" runat="server" Text="lnkNewHelp" />
<asp:ImageButton ID="cmdClearAll" runat="server" AlternateText="cmdClearAll" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="cmdReturn" />
<asp:LinkButton ID="lnkClearAll" runat="server" Text="lnkClearAll" />
<asp:LinkButton ID="lnkSave" runat="server" Text="lnkSave" />
<asp:LinkButton ID="lnkReturn" runat="server" Text="lnkReturn" />
<asp:LinkButton ID="lnkNew" runat="server" Text="lnkNew" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:Panel ID="Panel4" runat="server" />
<asp:Image ID="imgList" runat="server" />
<asp:TextBox ID="txtProjGrp" runat="server" />
<asp:Label ID="lblProjId" runat="server" />
<asp:Label ID="lblProjectName" runat="server" />
<asp:Label ID="lblProjManager" runat="server" />
<asp:Label ID="lblProjName" runat="server" />
<asp:Label ID="lblProjMan" runat="server" />
<asp:Panel ID="pnlClientGroup" runat="server" />
</form>
</body>
</html>
