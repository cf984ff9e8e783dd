<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.wbfrmPrintTC2" %>
<html>
<head runat="server"><title></title></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblCoName" runat="server" />
<asp:Label ID="Label7" runat="server" />
<asp:Label ID="lblTotalHrs" runat="server" />
<asp:Label ID="lblOTHrs" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="lblRegHrs" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lblProjName" runat="server" />
<asp:Label ID="lblProjNameText" runat="server" />
<asp:Label ID="lblID" runat="server" />
<asp:Label ID="lblEmpProj" runat="server" />
<asp:Label ID="lblPrintedOn" runat="server" />
<asp:Label ID="lblReportTitle" runat="server" />
<asp:Label ID="lblFax" runat="server" />
<asp:Label ID="lblPhone" runat="server" />
<asp:Label ID="lblCity" runat="server" />
<asp:Label ID="lblAddress" runat="server" />
<asp:DataGrid ID="gridTEPrint" runat="server" AutoGenerateColumns="true" AllowSorting="true" />
<asp:Label ID="lblBHours" runat="server" />
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="lblNBHours" runat="server" />
<asp:Label ID="Label8" runat="server" />
</form>
</body>
</html>
