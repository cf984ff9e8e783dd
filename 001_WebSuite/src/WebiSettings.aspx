<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.WebiSettings" %>
<html>
<head><title>WebiSettings</title></head>
<body><form id="Form1" runat="server">
<asp:TextBox id="txtEmpStndHrsDay" runat="server" />
<asp:TextBox id="itxtDateEntGreaterexp" runat="server" />
<asp:TextBox id="itxtDateEntOlderexp" runat="server" />
<asp:TextBox id="txtAutoIncrProjCode" runat="server" />
<asp:CheckBox id="chkAutoIncrProjCode" runat="server" />
<asp:TextBox id="itxtDateEntGreater" runat="server" />
<asp:CheckBox id="chkAllowZeroHrTE" runat="server" />
<asp:CheckBox id="ichkUseProjectCtrl" runat="server" />
<asp:CheckBox id="ichkShowBHrs" runat="server" />
<asp:CheckBox id="ichkShowAHrs" runat="server" />
<asp:CheckBox id="ichkAllowNegTE" runat="server" />
<asp:CheckBox id="ichkDoNotShowTotals" runat="server" />
<asp:CheckBox id="ichkAutoCompleteProject" runat="server" />
<asp:TextBox id="itxtLastPrintInvoice" runat="server" />
<asp:TextBox id="itxtMaxRecords" runat="server" />
<asp:TextBox id="itxtDateEntOlder" runat="server" />
<asp:CheckBox id="chkAutoFillSimpleTE" runat="server" />
<asp:DropDownList id="ddAutoFillSimpleTECount" runat="server"><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem></asp:DropDownList>
<asp:CheckBox id="chkDntDelInv" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:DropDownList id="ddAvailableFields" runat="server" AutoPostBack="true" />
<asp:TextBox id="txtEmailBdy" runat="server" />
<asp:Label id="lblEmail" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:TextBox id="txtEmpStndHrsWeek" runat="server" />
<asp:Label id="lblEmpStandHrsPerWeek" runat="server" />
<asp:Label id="lblempStndHrsPerDay" runat="server" />
<asp:Panel id="pnlMain" runat="server"></asp:Panel>
<asp:Image id="Image1" runat="server" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
</form></body></html>
