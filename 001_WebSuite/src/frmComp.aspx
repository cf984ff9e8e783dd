<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.frmComp" %>
<html>
<head><title>frmComp</title></head>
<body><form id="FormCompany" runat="server">
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:LinkButton id="lnkLicense" runat="server" Text="lnkLicense" />
<asp:Panel id="pnlBottom" runat="server"></asp:Panel>
<asp:DropDownList id="cmbStartDay" runat="server" />
<asp:DropDownList id="cmbStartMonth" runat="server" />
<asp:DropDownList id="cmbStartYear" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:TextBox id="txtMST" runat="server" />
<asp:TextBox id="txtMET" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:DropDownList id="cmbDDDay" runat="server" />
<asp:DropDownList id="cmbDDMonth" runat="server" />
<asp:DropDownList id="cmbDDYear" runat="server" />
<asp:TextBox id="txtCity" runat="server" />
<asp:Label id="Label9" runat="server" />
<asp:Label id="Label11" runat="server" />
<asp:TextBox id="txtState" runat="server" />
<asp:TextBox id="txtCountry" runat="server" />
<asp:Label id="Label10" runat="server" />
<asp:TextBox id="txtZip" runat="server" />
<asp:Label id="Label12" runat="server" />
<asp:TextBox id="txtFax" runat="server" />
<asp:TextBox id="txtweb" runat="server" />
<asp:TextBox id="txtEmpID" runat="server" />
<asp:TextBox id="txtCust3" runat="server" />
<asp:TextBox id="txtCust2" runat="server" />
<asp:Label id="Label13" runat="server" />
<asp:TextBox id="txtMsgOnInvoice" runat="server" />
<asp:Label id="Label14" runat="server" />
<asp:Label id="Label16" runat="server" />
<asp:Label id="Label17" runat="server" />
<asp:Label id="Label18" runat="server" />
<asp:TextBox id="txtCust4" runat="server" />
<asp:TextBox id="txtcust5" runat="server" />
<asp:TextBox id="txtCust1" runat="server" />
<asp:Label id="lblMobNo" runat="server" />
<asp:Label id="Label15" runat="server" />
<asp:TextBox id="txtAddress" runat="server" />
<asp:TextBox id="txtAddress2" runat="server" />
<asp:Label id="lblAddress" runat="server" />
<asp:Label id="lblWeb" runat="server" />
<asp:TextBox id="txtEmail" runat="server" />
<asp:Label id="lblTaxID" runat="server" />
<asp:TextBox id="txtTaxID" runat="server" />
<asp:Label id="lblEmpEmail" runat="server" />
<asp:Label id="lblcity" runat="server" />
<asp:TextBox id="txtPhone" runat="server" />
<asp:Label id="lblCompName" runat="server" />
<asp:Label id="lblState" runat="server" />
<asp:TextBox id="txtCompName" runat="server" />
<asp:Panel id="Panel2" runat="server"></asp:Panel>
</form></body></html>
