<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.EmployeeGroup" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridGroup" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowSorting="True"><Columns><asp:TemplateColumn HeaderText="In group"><ItemTemplate><asp:CheckBox ID="chkSel" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="EGID" HeaderText="Group ID" SortExpression="EGID" /><asp:BoundColumn DataField="EGName" HeaderText="Group name" SortExpression="EGName" /></Columns></asp:DataGrid>
<asp:HiddenField ID="HiddenField1" runat="server" /><br />
<asp:HiddenField ID="hiddenTest" runat="server" /><br />
<asp:Label ID="lblNoGroup" runat="server" /><br />
<asp:Label ID="lblTitle" runat="server" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdNewHelp" runat="server" AlternateText="Help" /><br />
<asp:LinkButton ID="lnkNewHelp" runat="server" Text="Help" /><br />
<asp:LinkButton ID="lnkClearAll" runat="server" Text="Clear all" /><br />
<asp:ImageButton ID="cmdClearAll" runat="server" AlternateText="Clear all" /><br />
<asp:LinkButton ID="LnkReturn" runat="server" Text="Return" /><br />
<asp:ImageButton ID="cmdReturn" runat="server" AlternateText="Return" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New group" /><br />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New group" /><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="lblNewGroupID" Text="Employee Manager:" runat="server" /> <asp:TextBox ID="txtEmpManager" runat="server" /><br />
<asp:Label ID="lblEmpId" Text="Employee ID:" runat="server" /> <asp:TextBox ID="txtEmpGrp" runat="server" /><br />
<asp:LinkButton ID="listlink" runat="server" Text="Choose from a list" /><br />
<asp:Label ID="lblEmpName" Text="Employee Name:" runat="server" /> <asp:TextBox ID="txtEmpName" runat="server" /><br />
<asp:Image ID="imgList" AlternateText="List" runat="server" /><br />
<asp:Panel ID="pnlEmpGroup" runat="server"></asp:Panel>
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
