<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ProjectControl2.Project_ProjectControl2" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Project.js"></script></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblProjectID" runat="server" />
<asp:TextBox ID="txtProject" runat="server" AutoPostBack="true" />
<asp:Label ID="lblEmployeeID" runat="server" />
<asp:TextBox ID="txtEmployee" runat="server" />
<asp:Image ID="imgList" runat="server" AlternateText="Choose project from list" />
<asp:Image ID="imglstEmp" runat="server" AlternateText="Choose employee from list" />
<asp:HiddenField ID="lineid" runat="server" />
<asp:Panel ID="panelmain" runat="server" />
<asp:Label ID="lblActivity" runat="server" />
<asp:TextBox ID="txtActivity" runat="server" />
<asp:Label ID="lblControlUnits" runat="server" />
<asp:Label ID="lblExpense" runat="server" />
<asp:TextBox ID="txtExpense" runat="server" />
<asp:Label ID="lblControlHrs" runat="server" />
Control hours: <asp:TextBox ID="txtControlHours" runat="server" />
Control units: <asp:TextBox ID="txtControlUnits" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Image ID="imgLstAct" runat="server" AlternateText="Choose activity from list" />
<asp:Image ID="imgLstExp" runat="server" AlternateText="Choose expense from list" />
<asp:Panel ID="panelmain2" runat="server" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save" />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
<asp:ImageButton ID="cmddelete" runat="server" AlternateText="Delete" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
<asp:ImageButton ID="btnClose" runat="server" AlternateText="Close" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:ImageButton ID="btnNew" runat="server" AlternateText="New" />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:Panel ID="paneltb" runat="server" />
<asp:DataGrid ID="gridEmpControlData" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="LineID" HeaderText="LineID" SortExpression="LineID" /><asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="ProjectID" HeaderText="ProjectID" SortExpression="ProjectID" /><asp:BoundColumn DataField="ID" HeaderText="ID" SortExpression="ID" /><asp:BoundColumn DataField="Units" HeaderText="Units" SortExpression="Units" /><asp:TemplateColumn HeaderText=""><ItemTemplate><asp:CheckBox ID="chkIsExpense" runat="server" Enabled="false" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:Label ID="l" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
