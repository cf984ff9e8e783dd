<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ChartOfAccounts_ChartOfAccounts" %>
<html>
<head><title>ChartOfAccounts_ChartOfAccounts</title></head>
<body><form id="form1" runat="server">
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:LinkButton id="LnkHelp" runat="server" Text="LnkHelp" />
<asp:LinkButton id="LnkNew" runat="server" Text="LnkNew" />
<asp:ImageButton id="CmdClose" runat="server" AlternateText="CmdClose" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:Label id="Label1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="lblNewGroupID" runat="server" />
<asp:DropDownList id="DDAcctype" runat="server" AutoPostBack="true" />
<asp:TextBox id="txtaccname" runat="server" />
<asp:TextBox id="txtaccno" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:DropDownList id="DDSubAcctOf" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:TextBox id="txtaccBlnc" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:CheckBox id="chkinactive" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:TextBox id="txtaccDescrpsn" runat="server" />
<asp:DropDownList id="cmbDay" runat="server" />
<asp:DropDownList id="cmbMonth" runat="server" />
<asp:DropDownList id="cmbYear" runat="server" />
<asp:Panel id="pnlNewScheduleID" runat="server"></asp:Panel>
<asp:TreeView id="TreeView1" runat="server" />
<asp:Panel id="pnlAccountTree" runat="server"></asp:Panel>
<asp:Panel id="Panel2" runat="server"></asp:Panel>
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
