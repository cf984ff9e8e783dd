<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.wbfrmPrintEL" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/TimeExpense.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblCoName" runat="server" />
<asp:LinkButton ID="lnkShowMemos" runat="server" Text="ShowMemos" />
<asp:Label ID="Label2" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lblProjName" runat="server" />
<asp:Label ID="lblProjNameText" runat="server" />
<asp:Label ID="lblID" runat="server" />
<asp:Label ID="lblEmpProj" runat="server" />
<asp:Label ID="lblPrintedOn" runat="server" />
<asp:Label ID="lblFax" runat="server" />
<asp:Label ID="lblPhone" runat="server" />
<asp:Label ID="lblCity" runat="server" />
<asp:Label ID="lblAddress" runat="server" />
<asp:DataGrid ID="gridELPrint" runat="server" AutoGenerateColumns="true" AllowSorting="true" />
<asp:Label ID="lblReportTitle" runat="server" />
</form>
</body>
</html>
