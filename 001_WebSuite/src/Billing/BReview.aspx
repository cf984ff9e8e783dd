<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.BReview" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lnkToToday" runat="server" Text="lnkToToday" />
<asp:LinkButton ID="lnkFromNextDay" runat="server" Text="lnkFromNextDay" />
<asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="cmbFrom" runat="server" />
<asp:TextBox ID="txtTo" runat="server" />
<asp:TextBox ID="txtFrom" runat="server" />
<asp:Image ID="LnkListFROM" runat="server" />
<asp:Image ID="LnkListTO" runat="server" />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkInvPrevDay" runat="server" Text="lnkInvPrevDay" />
<asp:LinkButton ID="lnkInvToday" runat="server" Text="lnkInvToday" />
<asp:LinkButton ID="lnkInvNextDay" runat="server" Text="lnkInvNextDay" />
<asp:DropDownList ID="ddInvMonth" runat="server" />
<asp:DropDownList ID="ddInvDay" runat="server" />
<asp:DropDownList ID="ddInvYear" runat="server" />
<asp:Label ID="Label11" runat="server" />
<asp:TextBox ID="txtPerComplete" runat="server" />
<asp:Label ID="Label10" runat="server" />
<asp:TextBox ID="txtMET" runat="server" />
<asp:Label ID="Label9" runat="server" />
<asp:Label ID="Label8" runat="server" />
<asp:TextBox ID="txtMST" runat="server" />
<asp:Label ID="Label7" runat="server" />
<asp:TextBox ID="txtRetainer" runat="server" />
<asp:Label ID="Label6" runat="server" />
<asp:TextBox ID="txtNetBill" runat="server" />
<asp:Label ID="Label5" runat="server" />
<asp:TextBox ID="txtDiscount" runat="server" />
<asp:TextBox ID="txtInvNo" runat="server" />
<asp:Label ID="lblaHours" runat="server" />
<asp:Label ID="Label16" runat="server" />
<asp:TextBox ID="txtPONo" runat="server" />
<asp:TextBox ID="txtContractAmt" runat="server" />
<asp:Label ID="Label15" runat="server" />
<asp:Label ID="Label12" runat="server" />
<asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" />
<asp:Label ID="Label14" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:TextBox ID="txtExpAmt" runat="server" />
<asp:TextBox ID="txtServiceAmt" runat="server" />
<asp:TextBox ID="txtRetAvail" runat="server" />
<asp:TextBox ID="txtClientRetAvail" runat="server" />
<asp:CheckBox ID="chkChangePerChangeProj" runat="server" />
<asp:LinkButton ID="LnkFinalPayment" runat="server" Text="LnkFinalPayment" />
<asp:CheckBox ID="chkJointInvoice" runat="server" AutoPostBack="true" />
<asp:CheckBox ID="chkAutoApplyRetainer" runat="server" AutoPostBack="true" />
<asp:CheckBox ID="chkUsePercent" runat="server" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:DataGrid ID="gridBR" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PagerStyle-Position="TopAndBottom">
<Columns>
<asp:BoundColumn DataField="Row" HeaderText="Bill" SortExpression="Row" />
<asp:ButtonColumn CommandName="Select" Text="Select" HeaderText="Select" />
<asp:TemplateColumn HeaderText="Joint" Visible="false"><ItemTemplate><asp:CheckBox ID="chkJoint" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Joint Inv #" Visible="false"><ItemTemplate><asp:TextBox ID="txtJInvNo" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="ProjectID" SortExpression="ProjectID" />
<asp:BoundColumn DataField="ClientID" SortExpression="ClientID" />
<asp:BoundColumn DataField="Description" HeaderText="Description" SortExpression="Description" />
<asp:BoundColumn DataField="ContractType" HeaderText="Contract" SortExpression="ContractType" />
<asp:BoundColumn DataField="Hrs" HeaderText="Hours" SortExpression="Hrs" />
<asp:BoundColumn DataField="AmtBillable" HeaderText="Billable" SortExpression="AmtBillable" />
<asp:BoundColumn DataField="Exp" HeaderText="Expenses" SortExpression="Exp" />
<asp:BoundColumn DataField="AmtBilled" HeaderText="Billed" SortExpression="AmtBilled" />
<asp:BoundColumn DataField="AmtPaid" HeaderText="Paid" SortExpression="AmtPaid" />
<asp:BoundColumn DataField="AmtOwed" HeaderText="Owed" SortExpression="AmtOwed" />
<asp:BoundColumn DataField="RetAvail" HeaderText="Retainer Avail." SortExpression="RetAvail" />
<asp:BoundColumn DataField="Retainer" HeaderText="Retainer" SortExpression="Retainer" />
<asp:BoundColumn DataField="Discount" HeaderText="Discount" SortExpression="Discount" />
<asp:BoundColumn DataField="AmtNextDue" HeaderText="Next Due" SortExpression="AmtNextDue" />
<asp:BoundColumn DataField="ProjMgr" HeaderText="Manager" SortExpression="ProjMgr" />
<asp:TemplateColumn HeaderText="Journal"><ItemTemplate><asp:LinkButton ID="lstProjJournal" runat="server" Text="Journal" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:TextBox ID="txtMsg" runat="server" />
<asp:Image ID="ImgCover" runat="server" />
<asp:TextBox ID="txtMETCeil" runat="server" />
<asp:ImageButton ID="cmdWriteUp" runat="server" />
<asp:LinkButton ID="lnkWriteUp" runat="server" Text="lnkWriteUp" />
<asp:ImageButton ID="cmdExpDetails" runat="server" />
<asp:LinkButton ID="lnkClose" runat="server" Text="lnkClose" />
<asp:ImageButton ID="cmdClose" runat="server" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="lnkPrint" />
<asp:ImageButton ID="cmdPrint" runat="server" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton ID="lnkTD" runat="server" Text="lnkTD" />
<asp:ImageButton ID="cmdTD" runat="server" />
<asp:LinkButton ID="lnkExpDetails" runat="server" Text="lnkExpDetails" />
<asp:LinkButton ID="lnkDraft" runat="server" Text="lnkDraft" />
<asp:ImageButton ID="cmdDraft" runat="server" />
<asp:ImageButton ID="cmdProcess" runat="server" />
<asp:LinkButton ID="lnkProcess" runat="server" Text="lnkProcess" />
<asp:Label ID="lblRows" runat="server" />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true" />
<asp:TextBox ID="txt_INCLUDE_TAX_ON_INVOICE" runat="server" />
<asp:TextBox ID="txtMSTCeil" runat="server" />
<asp:TextBox ID="txtActualServiceAmt" runat="server" />
<asp:TextBox ID="txtMainServiceTax" runat="server" />
<asp:TextBox ID="txtMainExpenseTax" runat="server" />
<asp:TextBox ID="txtExpTaxAmt" runat="server" />
<asp:TextBox ID="txtServiceTaxAmt" runat="server" />
<asp:TextBox ID="txtContractAmount" runat="server" />
<asp:TextBox ID="txtServiceAmtBilledtoDate" runat="server" />
<asp:TextBox ID="txtClientRetApplied" runat="server" />
<asp:TextBox ID="txtExtraAmountBilledtoDate" runat="server" />
<asp:TextBox ID="txtExtraAmount" runat="server" />
<asp:TextBox ID="txtServiceTaxAmtBilledtoDate" runat="server" />
<asp:TextBox ID="txtWUD" runat="server" />
<asp:TextBox ID="lblInvNum" runat="server" />
<asp:DropDownList ID="ddToMonth" runat="server" />
<asp:DropDownList ID="ddToDay" runat="server" />
<asp:DropDownList ID="ddToYear" runat="server" />
<asp:DropDownList ID="ddFromMonth" runat="server" />
<asp:DropDownList ID="ddFromDay" runat="server" />
<asp:DropDownList ID="ddFromYear" runat="server" />
<asp:LinkButton ID="lnkFilters" runat="server" Text="lnkFilters" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="lnkRefresh" />
<asp:ImageButton ID="cmdRefresh" runat="server" />
<asp:Label ID="lblToday" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="lblTo" runat="server" />
<asp:DropDownList ID="cmbTo" runat="server" />
<asp:Label ID="lblFrom" runat="server" />
<asp:Label ID="lblViewBy" runat="server" />
<asp:LinkButton ID="lnkToNextDay" runat="server" Text="lnkToNextDay" />
<asp:LinkButton ID="lnkFromToday" runat="server" Text="lnkFromToday" />
<asp:LinkButton ID="lnkToPrevDay" runat="server" Text="lnkToPrevDay" />
<asp:LinkButton ID="lnkFromPrevDay" runat="server" Text="lnkFromPrevDay" />
<asp:Label ID="Label1" runat="server" />
<asp:TextBox ID="txtminBillAmt" runat="server" />
<asp:CheckBox ID="chkFilters" runat="server" AutoPostBack="true" />
<asp:LinkButton ID="LnkColChooser" runat="server" Text="LnkColChooser" />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
<asp:HiddenField ID="txtDecPlaces" runat="server" />
</form></body></html>
