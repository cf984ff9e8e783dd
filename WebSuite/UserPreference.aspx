<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.UserPreference" %>
<html>
<head><title>UserPreference</title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
<asp:CheckBox id="ichkRBAddNewModeEE" runat="server" Text="Return to new-entry mode after saving an expense" /><br />
<asp:CheckBox id="ichkTax1FieldforEE" runat="server" Text="Show the tax 1 field on expense logs" /><br />
<asp:CheckBox id="ichkShowWeekends" runat="server" Text="Show weekends on timecards" /><br />
<asp:CheckBox id="ichkRBAddNewModeTE" runat="server" Text="Return to new-entry mode after saving a time entry" /><br />
<asp:CheckBox id="ichkDoNotShowTotals" runat="server" Text="Do not show totals" /><br />
<asp:CheckBox id="ichkTax1FieldforTE" runat="server" Text="Show the tax 1 field on timecards" /><br />
<asp:CheckBox id="chkStartStopTime" runat="server" Text="Show start and stop times on timecards" /><br />
<asp:CheckBox id="ichkTax3FieldforEE" runat="server" Text="Show the tax 3 field on expense logs" /><br />
<asp:CheckBox id="ichkTax2FieldforEE" runat="server" Text="Show the tax 2 field on expense logs" /><br />
<asp:CheckBox id="ichkTax3FieldforTE" runat="server" Text="Show the tax 3 field on timecards" /><br />
<asp:CheckBox id="ichkTax2FieldforTE" runat="server" Text="Show the tax 2 field on timecards" /><br />
<asp:CheckBox id="chkAutoFillSimpleTE" runat="server" Text="Fill the simple timecard with recent entries" /><br />
Number of recent entries: <asp:DropDownList id="ddAutoFillSimpleTECount" runat="server"><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem></asp:DropDownList><br />
<asp:Panel id="pnlMiddle" runat="server"></asp:Panel>
<asp:Panel id="Panel1" runat="server"></asp:Panel>
</form></body></html>
