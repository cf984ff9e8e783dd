<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.EmployeeGroup" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblTitle" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server">
<asp:LinkButton ID="lnkNew" runat="server" Text="New group" /> <asp:ImageButton ID="cmdNew" runat="server" AlternateText="New group" /> <asp:LinkButton ID="lnkSave" runat="server" Text="Save" /> <asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /> <asp:LinkButton ID="lnkClearAll" runat="server" Text="Clear all" /> <asp:ImageButton ID="cmdClearAll" runat="server" AlternateText="Clear all" /> <asp:LinkButton ID="lnkNewHelp" runat="server" Text="Help" /> <asp:ImageButton ID="cmdNewHelp" runat="server" AlternateText="Help" /> <asp:LinkButton ID="LnkReturn" runat="server" Text="Return" /> <asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
</asp:Panel>
<asp:Panel ID="Panel3" runat="server">
<asp:Label ID="lblEmpId" Text="Employee ID:" runat="server" /> <asp:TextBox ID="txtEmpGrp" runat="server" /> <asp:LinkButton ID="listlink" runat="server" Text="Choose from a list" /> <asp:Image ID="imgList" AlternateText="List" runat="server" /><br />
<asp:Label ID="lblEmpName" Text="Employee Name:" runat="server" /> <asp:TextBox ID="txtEmpName" runat="server" /><br />
<asp:Label ID="lblNewGroupID" Text="Employee Manager:" runat="server" /> <asp:TextBox ID="txtEmpManager" runat="server" /><br />
</asp:Panel>
<asp:Panel ID="pnlEmpGroup" runat="server">
<asp:Label ID="lblNoGroup" runat="server" /><br />
<asp:DataGrid ID="gridGroup" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowSorting="True"><Columns><asp:TemplateColumn HeaderText="In group"><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="EGID" HeaderText="Group ID" SortExpression="EGID" /><asp:BoundColumn DataField="EGName" HeaderText="Group name" SortExpression="EGName" /></Columns></asp:DataGrid><br />
</asp:Panel>
<asp:HiddenField ID="HiddenField1" runat="server" /> <asp:HiddenField ID="hiddenTest" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
