<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.BReview" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lnkToToday" runat="server" Text="To: today" />
<asp:LinkButton ID="lnkFromNextDay" runat="server" Text="From: next day" />
<asp:Label ID="lblViewBy" runat="server" Text="View by:" />
<asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true" /><br />
<asp:Label ID="lblFrom" runat="server" />
<asp:DropDownList ID="cmbFrom" runat="server" /><br />
To ID: <asp:TextBox ID="txtTo" runat="server" /><br />
From ID: <asp:TextBox ID="txtFrom" runat="server" /><br />
<select id="lstMatch" size="6" style="display:none"></select>
<asp:Image ID="LnkListFROM" runat="server" AlternateText="Choose the From entry from a list" />
<asp:Image ID="LnkListTO" runat="server" AlternateText="Choose the To entry from a list" />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkInvPrevDay" runat="server" Text="Invoice date: previous day" />
<asp:LinkButton ID="lnkInvToday" runat="server" Text="Invoice date: today" />
<asp:LinkButton ID="lnkInvNextDay" runat="server" Text="Invoice date: next day" />
Invoice date (month, day, year): <asp:DropDownList ID="ddInvMonth" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddInvDay" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddInvYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label11" runat="server" />
% complete: <asp:TextBox ID="txtPerComplete" runat="server" /><br />
<asp:Label ID="Label10" runat="server" />
<asp:TextBox ID="txtMET" runat="server" /><br />
<asp:Label ID="Label9" runat="server" />
<asp:Label ID="Label8" runat="server" />
<asp:TextBox ID="txtMST" runat="server" /><br />
<asp:Label ID="Label7" runat="server" />
Retainer applied: <asp:TextBox ID="txtRetainer" runat="server" /><br />
<asp:Label ID="Label6" runat="server" />
Net bill: <asp:TextBox ID="txtNetBill" runat="server" /><br />
<asp:Label ID="Label5" runat="server" />
Discount: <asp:TextBox ID="txtDiscount" runat="server" /><br />
Invoice #: <asp:TextBox ID="txtInvNo" runat="server" /><br />
<asp:Label ID="lblaHours" runat="server" />
<asp:Label ID="Label16" runat="server" />
PO #: <asp:TextBox ID="txtPONo" runat="server" /><br />
Contract amount: <asp:TextBox ID="txtContractAmt" runat="server" /><br />
<asp:Label ID="Label15" runat="server" />
<asp:Label ID="Label12" runat="server" />
Invoice memo: <asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" /><br />
<asp:Label ID="Label14" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label2" runat="server" />
Expenses: <asp:TextBox ID="txtExpAmt" runat="server" /><br />
Services: <asp:TextBox ID="txtServiceAmt" runat="server" /><br />
Project retainer available: <asp:TextBox ID="txtRetAvail" runat="server" /><br />
Client retainer available: <asp:TextBox ID="txtClientRetAvail" runat="server" /><br />
<asp:CheckBox ID="chkChangePerChangeProj" runat="server" Text="Keep this % complete for the project" />
<asp:LinkButton ID="LnkFinalPayment" runat="server" Text="Final bill (bill the rest of the contract)" />
<asp:CheckBox ID="chkJointInvoice" runat="server" Text="Joint invoice" AutoPostBack="true" />
<asp:CheckBox ID="chkAutoApplyRetainer" runat="server" Text="Apply retainers automatically" AutoPostBack="true" />
<asp:CheckBox ID="chkUsePercent" runat="server" Text="Bill by % complete" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:DataGrid ID="gridBR" runat="server" style="left:8px;" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PagerStyle-Position="TopAndBottom">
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
Message: <asp:TextBox ID="txtMsg" runat="server" /><br />
<asp:Image ID="ImgCover" runat="server" AlternateText="Page cover" />
Expense tax ceiling: <asp:TextBox ID="txtMETCeil" runat="server" /><br />
<asp:ImageButton ID="cmdWriteUp" runat="server" AlternateText="Write-up / write-down" />
<asp:LinkButton ID="lnkWriteUp" runat="server" Text="Write-up / write-down" />
<asp:ImageButton ID="cmdExpDetails" runat="server" AlternateText="Expense details" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkTD" runat="server" Text="Time details" />
<asp:ImageButton ID="cmdTD" runat="server" AlternateText="Time details" />
<asp:LinkButton ID="lnkExpDetails" runat="server" Text="Expense details" />
<asp:LinkButton ID="lnkDraft" runat="server" Text="Draft invoice" />
<asp:ImageButton ID="cmdDraft" runat="server" AlternateText="Draft invoice" />
<asp:ImageButton ID="cmdProcess" runat="server" AlternateText="Process the selected bill" />
<asp:LinkButton ID="lnkProcess" runat="server" Text="Process the selected bill" />
<asp:Label ID="lblRows" runat="server" Text="Rows per page:" />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList><br />
Include tax on invoice (1 = yes): <asp:TextBox ID="txt_INCLUDE_TAX_ON_INVOICE" runat="server" /><br />
Service tax ceiling: <asp:TextBox ID="txtMSTCeil" runat="server" /><br />
<asp:TextBox ID="txtActualServiceAmt" runat="server" />
<asp:TextBox ID="txtMainServiceTax" runat="server" />
<asp:TextBox ID="txtMainExpenseTax" runat="server" />
<asp:TextBox ID="txtExpTaxAmt" runat="server" />
<asp:TextBox ID="txtServiceTaxAmt" runat="server" />
<asp:TextBox ID="txtContractAmount" runat="server" />
<asp:TextBox ID="txtServiceAmtBilledtoDate" runat="server" />
<asp:TextBox ID="txtClientRetApplied" runat="server" />
Extra amount billed to date: <asp:TextBox ID="txtExtraAmountBilledtoDate" runat="server" /><br />
Extra amount: <asp:TextBox ID="txtExtraAmount" runat="server" /><br />
Service tax billed to date: <asp:TextBox ID="txtServiceTaxAmtBilledtoDate" runat="server" /><br />
<asp:TextBox ID="txtWUD" runat="server" />
Last invoice #: <asp:TextBox ID="lblInvNum" runat="server" /><br />
Billing period to (month, day, year): <asp:DropDownList ID="ddToMonth" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddToDay" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddToYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
Billing period from (month, day, year): <asp:DropDownList ID="ddFromMonth" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddFromDay" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddFromYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:LinkButton ID="lnkFilters" runat="server" Text="Filters" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Generate bills" />
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Generate bills" />
<asp:Label ID="lblToday" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="lblTo" runat="server" Text="To:" />
<asp:DropDownList ID="cmbTo" runat="server" /><br />
<asp:LinkButton ID="lnkToNextDay" runat="server" Text="To: next day" />
<asp:LinkButton ID="lnkFromToday" runat="server" Text="From: today" />
<asp:LinkButton ID="lnkToPrevDay" runat="server" Text="To: previous day" />
<asp:LinkButton ID="lnkFromPrevDay" runat="server" Text="From: previous day" />
<asp:Label ID="Label1" runat="server" />
Minimum bill amount: <asp:TextBox ID="txtminBillAmt" runat="server" /><br />
<asp:CheckBox ID="chkFilters" runat="server" Text="Use filters" AutoPostBack="true" />
<asp:LinkButton ID="LnkColChooser" runat="server" Text="Choose columns" />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
<asp:HiddenField ID="txtDecPlaces" runat="server" />
</form></body></html>
