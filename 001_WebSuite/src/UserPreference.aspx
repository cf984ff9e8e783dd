<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.UserPreference" %>
<html>
<head><title>UserPreference</title></head>
<body><form id="Form1" runat="server">
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
<asp:CheckBox id="ichkRBAddNewModeEE" runat="server" />
<asp:CheckBox id="ichkTax1FieldforEE" runat="server" />
<asp:CheckBox id="ichkShowWeekends" runat="server" />
<asp:CheckBox id="ichkRBAddNewModeTE" runat="server" />
<asp:CheckBox id="ichkDoNotShowTotals" runat="server" />
<asp:CheckBox id="ichkTax1FieldforTE" runat="server" />
<asp:CheckBox id="chkStartStopTime" runat="server" />
<asp:CheckBox id="ichkTax3FieldforEE" runat="server" />
<asp:CheckBox id="ichkTax2FieldforEE" runat="server" />
<asp:CheckBox id="ichkTax3FieldforTE" runat="server" />
<asp:CheckBox id="ichkTax2FieldforTE" runat="server" />
<asp:CheckBox id="chkAutoFillSimpleTE" runat="server" />
<asp:DropDownList id="ddAutoFillSimpleTECount" runat="server"><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem></asp:DropDownList>
<asp:Panel id="pnlMiddle" runat="server"></asp:Panel>
<asp:Panel id="Panel1" runat="server"></asp:Panel>
</form></body></html>
