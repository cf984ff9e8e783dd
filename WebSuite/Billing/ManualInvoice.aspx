<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ManualInvoice" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form2" runat="server">
<input type="hidden" id="Hidden1" name="Hidden1" />
<input type="hidden" id="Hidden2" value="0" />
<select id="lstMatch" size="6" style="display:none"></select>
Subtotal: <asp:TextBox ID="lblsubtotal" runat="server" /><br />
<asp:Label ID="Label14" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:Label ID="Label2" runat="server" />
Expenses: <asp:TextBox ID="txtExpAmt" runat="server" /><br />
Services: <asp:TextBox ID="txtServiceAmt" runat="server" /><br />
<asp:Label ID="Label4" runat="server" />
<asp:TextBox ID="txtRetAva" runat="server" /><br />
<asp:Label ID="Label15" runat="server" />
<asp:TextBox ID="txtClientRetainer" runat="server" /><br />
<asp:Label ID="lblTax" runat="server" Text="Tax total:" />
<asp:TextBox ID="lblTaxTot" runat="server" /><br />
<asp:Label ID="Label1" runat="server" />
Miscellaneous amount: <asp:TextBox ID="mskMisc" runat="server" /><br />
<asp:Label ID="Label3" runat="server" />
Discount: <asp:TextBox ID="mskDisc" runat="server" /><br />
Retainer applied: <asp:TextBox ID="mskRetainer" runat="server" /><br />
<asp:Label ID="Label8" runat="server" />
Total: <asp:TextBox ID="lblTotal" runat="server" /><br />
<asp:Label ID="Label5" runat="server" />
<asp:Label ID="Label6" runat="server" />
Paid today: <asp:TextBox ID="mskPaidToday" runat="server" /><br />
Balance due: <asp:TextBox ID="lblBalDue" runat="server" /><br />
<asp:Label ID="Label9" runat="server" />
Service tax: <asp:TextBox ID="txtServiceTaxAmt" runat="server" /><br />
Expense tax: <asp:TextBox ID="txtExpTaxAmt" runat="server" /><br />
Tax of the line: <asp:TextBox ID="TaxAmt" runat="server" /><br />
<asp:Label ID="Label18" runat="server" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:Label ID="lblProjectID" runat="server" />
<asp:TextBox ID="txtProjectID" runat="server" AutoPostBack="true" /><br />
<asp:LinkButton ID="lnkdtPrev" runat="server" Text="Invoice date: previous day" />
<asp:LinkButton ID="lnkdtToday" runat="server" Text="Invoice date: today" />
<asp:LinkButton ID="lnkdtNext" runat="server" Text="Invoice date: next day" />
<asp:Label ID="lblInvoiceDate" runat="server" Text="Invoice date (day, month, year):" />
<asp:DropDownList ID="ddday" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddMonth" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="lblBillTo" runat="server" Text="Bill to:" />
<asp:TextBox ID="lblClient" runat="server" /><br />
<asp:Label ID="lblInvoiceNo" runat="server" Text="Invoice #:" />
<asp:TextBox ID="txtInv" runat="server" /><br />
<asp:Label ID="lblLoadFrom" runat="server" Text="Load the invoice from:" />
<asp:Label ID="lblBudget" runat="server" />
<asp:DropDownList ID="ddBudget" runat="server" AutoPostBack="true" /><br />
<asp:Label ID="lblPrevInvoiceNo" runat="server" Text="Copy a previous invoice:" />
<asp:DropDownList ID="ddPrevInvoice" runat="server" AutoPostBack="true" /><br />
<asp:Label ID="lblEstimate" runat="server" />
<asp:DropDownList ID="ddEstimate" runat="server" AutoPostBack="true" /><br />
<asp:Panel ID="pnlLoadFrom" runat="server"></asp:Panel>
<asp:Label ID="lblLoadFromTE" runat="server" Text="Load the invoice from unbilled time and expenses:" />
<asp:Label ID="lblPeriodFrom" runat="server" Text="Period from (day, month, year):" />
<asp:DropDownList ID="ddTEDayFrom" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddTEMonthFrom" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddTEYearFrom" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="lblPeriodTo" runat="server" Text="Period to (day, month, year):" />
<asp:DropDownList ID="ddTEDayTo" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddTEMonthTo" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddTEYearTo" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:LinkButton ID="lnkTEFromPrev" runat="server" Text="Period from: previous day" />
<asp:LinkButton ID="lnkTEFromToday" runat="server" Text="Period from: today" />
<asp:LinkButton ID="lnkTEFromNext" runat="server" Text="Period from: next day" />
<asp:LinkButton ID="lnkTEToPrev" runat="server" Text="Period to: previous day" />
<asp:LinkButton ID="lnkTEToToday" runat="server" Text="Period to: today" />
<asp:LinkButton ID="lnkTEToNext" runat="server" Text="Period to: next day" />
<asp:CheckBox ID="chkNonBilllableItems" runat="server" Text="Include non-billable items" />
<asp:CheckBox ID="chkShowDates" runat="server" Text="Show dates in descriptions" />
<asp:ImageButton ID="cmdRefreshTE" runat="server" AlternateText="Load time and expenses" />
<asp:LinkButton ID="lnkRefreshTE" runat="server" Text="Load time and expenses" />
<asp:Panel ID="pnlLoadFromTE" runat="server"></asp:Panel>
Open a saved invoice: <asp:DropDownList ID="ddInvNum" runat="server" AutoPostBack="true" /><br />
<asp:Image ID="imgListProjectID" runat="server" AlternateText="Choose a project from a list" />
<asp:Label ID="Label7" runat="server" />
Invoice memo: <asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" /><br />
<asp:Label ID="Label10" runat="server" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:ImageButton ID="cmdExpDetails" runat="server" AlternateText="Expense details" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkTD" runat="server" Text="Time details" />
<asp:ImageButton ID="cmdTD" runat="server" AlternateText="Time details" />
<asp:LinkButton ID="lnkExpDetails" runat="server" Text="Expense details" />
<asp:LinkButton ID="lnkNew" runat="server" Text="New invoice" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New invoice" />
<asp:ImageButton ID="cmdProcess" runat="server" AlternateText="Process the invoice" />
<asp:LinkButton ID="lnkProcess" runat="server" Text="Process the invoice" />
<asp:Label ID="lblRows" runat="server" Text="Rows per page:" />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="chkFilters" runat="server" Text="Use filters" AutoPostBack="true" />
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Refresh" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh" />
<asp:LinkButton ID="lnkProjJournal" runat="server" Text="Project journal" />
<asp:ImageButton ID="cmdProjJournal" runat="server" AlternateText="Project journal" />
<asp:Panel ID="pnlToolBar" runat="server"></asp:Panel>
<asp:DataGrid ID="grdManualInv" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" ShowFooter="true">
<Columns>
<asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" />
<asp:TemplateColumn HeaderText="Item ID" SortExpression="ManInvItemID"><ItemTemplate><%# Eval("ManInvItemID") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txtEditItemID" runat="server" Text='<%# Eval("ManInvItemID") %>' /></EditItemTemplate><FooterTemplate><asp:TextBox ID="txtNewItemID" runat="server" /></FooterTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Description" SortExpression="Description"><ItemTemplate><%# Eval("Description") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txtEditDescription" runat="server" Text='<%# Eval("Description") %>' /></EditItemTemplate><FooterTemplate><asp:TextBox ID="txtNewDescription" runat="server" /></FooterTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Amount" SortExpression="Amount"><ItemTemplate><%# Eval("Amount") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txtEditAmount" runat="server" Text='<%# Eval("Amount") %>' /></EditItemTemplate><FooterTemplate><asp:TextBox ID="txtNewAmount" runat="server" /></FooterTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="% Complete" SortExpression="PercentComplete"><ItemTemplate><%# Eval("PercentComplete") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txtEditPercentComplete" runat="server" Text='<%# Eval("PercentComplete") %>' /></EditItemTemplate><FooterTemplate><asp:TextBox ID="txtNewPercentComplete" runat="server" /></FooterTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tax %" SortExpression="Taxpercent"><ItemTemplate><%# Eval("Taxpercent") %></ItemTemplate><EditItemTemplate><asp:TextBox ID="txtEditTaxPerc" runat="server" Text='<%# Eval("Taxpercent") %>' /></EditItemTemplate><FooterTemplate><asp:TextBox ID="txtNewTaxPerc" runat="server" /></FooterTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="TaxAmt" HeaderText="Tax" SortExpression="TaxAmt" ReadOnly="true" />
<asp:BoundColumn DataField="TotalAmt" HeaderText="Total" SortExpression="TotalAmt" ReadOnly="true" />
<asp:TemplateColumn HeaderText="Expense"><ItemTemplate><%# Eval("ExpFlag") %></ItemTemplate><EditItemTemplate><asp:CheckBox ID="chkEditIsExpense" runat="server" Checked='<%# Eval("ExpFlag").Equals(true) %>' /></EditItemTemplate><FooterTemplate><asp:CheckBox ID="chkNewIsExpense" runat="server" /><asp:LinkButton ID="lnkInsert" runat="server" CommandName="Insert" Text="Insert" /></FooterTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form></body></html>
