<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.InvReview" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:Label ID="Label8" runat="server" />
<asp:ImageButton ID="cmdMemo" runat="server" AlternateText="Invoice memo" />
<asp:LinkButton ID="lnkMemo" runat="server" Text="Invoice memo" />
<asp:ImageButton ID="cmdUpdateInvNo" runat="server" AlternateText="Update invoice numbers" />
<asp:LinkButton ID="lnkUpdateInvNo" runat="server" Text="Update invoice numbers" />
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:ImageButton ID="cmdMarkPrinted" runat="server" AlternateText="Mark the selected invoices printed" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkMarkPrinted" runat="server" Text="Mark printed" />
<asp:ImageButton ID="cmdReverse" runat="server" AlternateText="Reverse the selected invoices" />
<asp:LinkButton ID="lnkReverse" runat="server" Text="Reverse" />
<asp:CheckBox ID="chkFilters" runat="server" Text="Use filters" AutoPostBack="true" />
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Show invoices" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Show invoices" />
<asp:LinkButton ID="lnkColChooser" runat="server" Text="Choose columns" />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
<asp:Label ID="lblCompany" runat="server" />
<asp:CheckBox ID="chkDraftInv" runat="server" Text="Draft invoices" AutoPostBack="true" />
<asp:CheckBox ID="chkUnprinted" runat="server" Text="Unprinted" />
<asp:CheckBox ID="chkPrinted" runat="server" Text="Printed" />
<asp:CheckBox ID="chkISC" runat="server" Text="Closed (paid)" />
<asp:CheckBox ID="chkISO" runat="server" Text="Open (balance due)" />
<asp:CheckBox ID="chkShowVoidInvoices" runat="server" Text="Show voided invoices" />
<asp:LinkButton ID="lnkCalLateFee" runat="server" Text="Calculate late fees" />
<asp:Label ID="Label10" runat="server" />
Late fee date (day, month, year): <asp:DropDownList ID="ddLFDay" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddLFMonth" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddLFYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="chkLateFee" runat="server" Text="Late fees" />
<asp:LinkButton ID="lnkLFToday" runat="server" Text="Late fee date: today" />
<asp:LinkButton ID="lnkLFPrevDay" runat="server" Text="Late fee date: previous day" />
<asp:LinkButton ID="lnkLFNextDay" runat="server" Text="Late fee date: next day" />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkPMFilters" runat="server" Text="Manager filters" />
<asp:CheckBox ID="chkPM" runat="server" Text="Manager" />
<asp:Label ID="Label3" runat="server" />
<asp:TextBox ID="txtPM" runat="server" />
<asp:ListBox ID="lbPM" runat="server" /><br />
<asp:CheckBox ID="chkPG" runat="server" Text="Project group" />
<asp:Label ID="Label4" runat="server" />
<asp:TextBox ID="txtPG" runat="server" />
<asp:ListBox ID="lbPG" runat="server" DataTextField="ID" DataValueField="ID" /><br />
<asp:CheckBox ID="chkCG" runat="server" Text="Client group" />
<asp:Label ID="Label5" runat="server" />
<asp:TextBox ID="txtCG" runat="server" />
<asp:ListBox ID="lbCG" runat="server" DataTextField="ID" DataValueField="ID" /><br />
<asp:LinkButton ID="lnkProjFilter" runat="server" Text="Project filters" />
<asp:CheckBox ID="chkProj" runat="server" Text="Project" />
<asp:Label ID="Label1" runat="server" />
<asp:TextBox ID="txtProj" runat="server" /><br />
<asp:ListBox ID="lstMatch" runat="server" />
<asp:LinkButton ID="lnkClientFilters" runat="server" Text="Client filters" />
<asp:CheckBox ID="chkClient" runat="server" Text="Client" />
<asp:Label ID="Label2" runat="server" />
<asp:TextBox ID="txtClient" runat="server" />
<asp:ListBox ID="lbClient" runat="server" /><br />
<asp:CheckBox ID="chkDated" runat="server" Text="Filter by invoice date" />
To (day, month, year): <asp:DropDownList ID="ddToDay" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddToMonth" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label7" runat="server" />
<asp:DropDownList ID="ddToYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:LinkButton ID="lnkFromPrevDay" runat="server" Text="From: previous day" />
<asp:LinkButton ID="lnkToToday" runat="server" Text="To: today" />
<asp:LinkButton ID="lnkFromNextDay" runat="server" Text="From: next day" />
From (day, month, year): <asp:DropDownList ID="ddFromDay" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddFromMonth" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label6" runat="server" />
<asp:DropDownList ID="ddFromYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem></asp:DropDownList><br />
<asp:LinkButton ID="lnkToPrevDay" runat="server" Text="To: previous day" />
<asp:LinkButton ID="lnkFromToday" runat="server" Text="From: today" />
<asp:LinkButton ID="lnkToNextDay" runat="server" Text="To: next day" />
<asp:Label ID="lblViewBy" runat="server" />
<asp:CheckBox ID="chkInv" runat="server" Text="Invoice #" />
<asp:TextBox ID="txtInvNo" runat="server" />
<asp:ListBox ID="lbInvNo" runat="server" /><br />
<asp:Image ID="lstproj" runat="server" AlternateText="Choose projects from a list" />
<asp:Image ID="lstclient" runat="server" AlternateText="Choose clients from a list" />
<asp:Image ID="lstemp" runat="server" AlternateText="Choose managers from a list" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:DataGrid ID="gridIR" runat="server" style="top:106px;left:8px" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PagerStyle-Position="TopAndBottom">
<Columns>
<asp:BoundColumn DataField="Row" HeaderText="Row" SortExpression="Row" />
<asp:ButtonColumn CommandName="Select" Text="Select" HeaderText="Select" />
<asp:TemplateColumn HeaderText="Inv #" SortExpression="Inv#"><ItemTemplate><asp:TextBox ID="txtInvoiceNo" runat="server" Text='<%# Eval("Inv#") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="Date" HeaderText="Date" SortExpression="Date" DataFormatString="{0:d}" />
<asp:BoundColumn DataField="Project ID" SortExpression="Project ID" />
<asp:BoundColumn DataField="Project Name" SortExpression="Project Name" />
<asp:BoundColumn DataField="Net Amount" HeaderText="Net Amount" SortExpression="Net Amount" />
<asp:BoundColumn DataField="Paid" HeaderText="Paid" SortExpression="Paid" />
<asp:BoundColumn DataField="Balance" HeaderText="Balance" SortExpression="Balance" />
<asp:BoundColumn DataField="Late Fee" HeaderText="Late Fee" SortExpression="Late Fee" />
<asp:BoundColumn DataField="Client ID" SortExpression="Client ID" />
<asp:BoundColumn DataField="Amount" HeaderText="Amount" SortExpression="Amount" />
<asp:BoundColumn DataField="MST" HeaderText="Service Tax" SortExpression="MST" />
<asp:BoundColumn DataField="MET" HeaderText="Expense Tax" SortExpression="MET" />
<asp:BoundColumn DataField="Total Tax" HeaderText="Total Tax" SortExpression="Total Tax" />
<asp:BoundColumn DataField="Due Date" HeaderText="Due Date" SortExpression="Due Date" DataFormatString="{0:d}" />
<asp:BoundColumn DataField="Memo" HeaderText="Memo" />
<asp:TemplateColumn HeaderText="Void"><ItemTemplate><asp:CheckBox ID="chkIsVoid" runat="server" Enabled="false" Checked='<%# Eval("IsVoid").Equals(-1) %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Journal"><ItemTemplate><asp:LinkButton ID="lstProjJournal" runat="server" Text="Journal" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form></body></html>
