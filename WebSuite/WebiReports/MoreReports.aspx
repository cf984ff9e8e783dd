<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.MoreReports" %>
<html>
<head><title>MoreReports</title><script type="text/javascript" src="../Script/General.js"></script></head>
<body><form id="form1" runat="server">
Choose a report: <asp:TreeView id="tv" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
Date filter 1, period: <asp:DropDownList id="cmbDate1" runat="server" AutoPostBack="true"><asp:ListItem Value="All Dates">All Dates</asp:ListItem><asp:ListItem Value="Today">Today</asp:ListItem><asp:ListItem Value="This Week to Date">This Week to Date</asp:ListItem><asp:ListItem Value="This Month to Date">This Month to Date</asp:ListItem><asp:ListItem Value="This Quarter to Date">This Quarter to Date</asp:ListItem><asp:ListItem Value="This Year to Date">This Year to Date</asp:ListItem><asp:ListItem Value="Last Week">Last Week</asp:ListItem><asp:ListItem Value="Last Month">Last Month</asp:ListItem><asp:ListItem Value="Last Quarter">Last Quarter</asp:ListItem><asp:ListItem Value="Last Year">Last Year</asp:ListItem></asp:DropDownList><br />
Date filter 1, field: <asp:DropDownList id="cmbField1" runat="server" /><br />
Date filter 1, from: <asp:TextBox id="dateFrom1" runat="server" /><br />
Date filter 1, to: <asp:TextBox id="dateTo1" runat="server" /><br />
<asp:CheckBox id="chk1" runat="server" Text="Use date filter 1" /><br />
<asp:RadioButton id="opt1a" runat="server" Text="And" />
<asp:RadioButton id="opt1o" runat="server" Text="Or" /><br />
Date filter 2, period: <asp:DropDownList id="cmbDate2" runat="server" AutoPostBack="true"><asp:ListItem Value="All Dates">All Dates</asp:ListItem><asp:ListItem Value="Today">Today</asp:ListItem><asp:ListItem Value="This Week to Date">This Week to Date</asp:ListItem><asp:ListItem Value="This Month to Date">This Month to Date</asp:ListItem><asp:ListItem Value="This Quarter to Date">This Quarter to Date</asp:ListItem><asp:ListItem Value="This Year to Date">This Year to Date</asp:ListItem><asp:ListItem Value="Last Week">Last Week</asp:ListItem><asp:ListItem Value="Last Month">Last Month</asp:ListItem><asp:ListItem Value="Last Quarter">Last Quarter</asp:ListItem><asp:ListItem Value="Last Year">Last Year</asp:ListItem></asp:DropDownList><br />
Date filter 2, field: <asp:DropDownList id="cmbField2" runat="server" /><br />
Date filter 2, from: <asp:TextBox id="dateFrom2" runat="server" /><br />
Date filter 2, to: <asp:TextBox id="dateTo2" runat="server" /><br />
<asp:CheckBox id="chk2" runat="server" Text="Use date filter 2" /><br />
<asp:RadioButton id="opt2a" runat="server" Text="And" />
<asp:RadioButton id="opt2o" runat="server" Text="Or" /><br />
Filter 3, field: <asp:DropDownList id="cmbField3" runat="server" AutoPostBack="true" /><br />
<asp:CheckBox id="chk3" runat="server" Text="Use filter 3" /><br />
<asp:RadioButton id="Opt3a" runat="server" Text="And" />
<asp:RadioButton id="Opt3o" runat="server" Text="Or" /><br />
Filter 4, field: <asp:DropDownList id="cmbField4" runat="server" AutoPostBack="true" /><br />
<asp:CheckBox id="chk4" runat="server" Text="Use filter 4" /><br />
<asp:RadioButton id="Opt4a" runat="server" Text="And" />
<asp:RadioButton id="Opt4o" runat="server" Text="Or" /><br />
Filter 5, field: <asp:DropDownList id="cmbField5" runat="server" AutoPostBack="true" /><br />
<asp:CheckBox id="chk5" runat="server" Text="Use filter 5" /><br />
<asp:RadioButton id="Opt5a" runat="server" Text="And" />
<asp:RadioButton id="Opt5o" runat="server" Text="Or" /><br />
Filter 6, field: <asp:DropDownList id="cmbField6" runat="server" AutoPostBack="true" /><br />
<asp:CheckBox id="chk6" runat="server" Text="Use filter 6" /><br />
<asp:RadioButton id="Opt6a" runat="server" Text="And" />
<asp:RadioButton id="Opt6o" runat="server" Text="Or" /><br />
<asp:Label id="lblDateFrom" runat="server" />
<asp:Label id="lblDateTo" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:Label id="Label9" runat="server" />
<asp:Label id="Label10" runat="server" />
Selection formula: <asp:TextBox id="txtQuery" runat="server" /><br />
<asp:Label id="Label11" runat="server" />
<asp:CheckBox id="chkAppend" runat="server" Text="Add to the report's own selection formula" /><br />
<asp:RadioButton id="OptQSa" runat="server" Text="And" />
<asp:RadioButton id="OptQSo" runat="server" Text="Or" /><br />
Report chosen: <asp:Label id="lblReportName" runat="server" /><br />
Filter 3, from: <asp:DropDownList id="cmbFrom3" runat="server" />
to: <asp:DropDownList id="cmbTo3" runat="server" /><br />
Filter 4, from: <asp:DropDownList id="cmbFrom4" runat="server" />
to: <asp:DropDownList id="cmbTo4" runat="server" /><br />
Filter 5, from: <asp:DropDownList id="cmbFrom5" runat="server" />
to: <asp:DropDownList id="cmbTo5" runat="server" /><br />
Filter 6, from: <asp:DropDownList id="cmbFrom6" runat="server" />
to: <asp:DropDownList id="cmbTo6" runat="server" /><br />
<asp:Label id="Label12" runat="server" />
<asp:Panel id="Panel2" runat="server"></asp:Panel>
<asp:Image id="Image1" runat="server" />
<asp:ImageButton id="cmdViewReports" runat="server" AlternateText="View report" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkViewReport" runat="server" Text="View report" />
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
</form></body></html>
