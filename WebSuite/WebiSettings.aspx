<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.WebiSettings" %>
<html>
<head><title>WebiSettings</title><script type="text/javascript" src="Script/General.js"></script><script type="text/javascript" src="Script/Settings.js"></script></head>
<body><form id="Form1" runat="server">
Standard hours per day: <asp:TextBox id="txtEmpStndHrsDay" runat="server" /><br />
Expenses may be dated up to this many days ahead: <asp:TextBox id="itxtDateEntGreaterexp" runat="server" /><br />
Expenses may be dated up to this many days back: <asp:TextBox id="itxtDateEntOlderexp" runat="server" /><br />
Last project code: <asp:TextBox id="txtAutoIncrProjCode" runat="server" /><br />
<asp:CheckBox id="chkAutoIncrProjCode" runat="server" Text="Auto-increment project codes" /><br />
Time may be dated up to this many days ahead: <asp:TextBox id="itxtDateEntGreater" runat="server" /><br />
<asp:CheckBox id="chkAllowZeroHrTE" runat="server" Text="Allow zero-hour time entries" /><br />
<asp:CheckBox id="ichkUseProjectCtrl" runat="server" Text="Use project control" /><br />
<asp:CheckBox id="ichkShowBHrs" runat="server" Text="Show billable hours on timecards" /><br />
<asp:CheckBox id="ichkShowAHrs" runat="server" Text="Show actual hours on timecards" /><br />
<asp:CheckBox id="ichkAllowNegTE" runat="server" Text="Allow negative time entries" /><br />
<asp:CheckBox id="ichkDoNotShowTotals" runat="server" Text="Do not show totals" /><br />
<asp:CheckBox id="ichkAutoCompleteProject" runat="server" Text="Mark projects completed in bill review" /><br />
Last invoice number (numerical part in curly brackets): <asp:TextBox id="itxtLastPrintInvoice" runat="server" /><br />
Maximum records in lists: <asp:TextBox id="itxtMaxRecords" runat="server" /><br />
Time may be dated up to this many days back: <asp:TextBox id="itxtDateEntOlder" runat="server" /><br />
<asp:CheckBox id="chkAutoFillSimpleTE" runat="server" Text="Fill the simple timecard with recent entries" /><br />
Number of recent entries: <asp:DropDownList id="ddAutoFillSimpleTECount" runat="server"><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox id="chkDntDelInv" runat="server" Text="Do not delete invoices" /><br />
<asp:Label id="Label1" runat="server" />
Insert a field code into the invoice number: <asp:DropDownList id="ddAvailableFields" runat="server" AutoPostBack="true" /><br />
Email body: <asp:TextBox id="txtEmailBdy" runat="server" /><br />
<asp:Label id="lblEmail" runat="server" />
<asp:Label id="Label2" runat="server" />
Standard hours per week: <asp:TextBox id="txtEmpStndHrsWeek" runat="server" /><br />
<asp:Label id="lblEmpStandHrsPerWeek" runat="server" />
<asp:Label id="lblempStndHrsPerDay" runat="server" />
<asp:Panel id="pnlMain" runat="server"></asp:Panel>
<asp:Image id="Image1" runat="server" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
</form></body></html>
