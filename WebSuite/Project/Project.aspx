<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Project" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Project.js"></script></head>
<body>
<form id="Form1" runat="server">
<input type="hidden" id="Hidden2" value="0" />
<asp:DataGrid ID="gridProject" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="ProjectID" HeaderText="Project ID" SortExpression="ProjectID" /><asp:BoundColumn DataField="ProjectName" HeaderText="Name" SortExpression="ProjectName" /><asp:BoundColumn DataField="EmployeeID" HeaderText="Manager" SortExpression="EmployeeID" /><asp:BoundColumn DataField="ClientID" HeaderText="Client" SortExpression="ClientID" /><asp:BoundColumn DataField="ProjectStatus" HeaderText="Status" SortExpression="ProjectStatus" /></Columns></asp:DataGrid>
<asp:Panel ID="btnGeneral" runat="server">General</asp:Panel>
<asp:Panel ID="btnBilling" runat="server">Billing</asp:Panel>
<asp:Panel ID="btnAccount" runat="server">Account</asp:Panel>
<asp:Panel ID="btnOptions" runat="server">Options</asp:Panel>
<asp:LinkButton ID="lnkProjHistory" runat="server" Text="History" />
<asp:LinkButton ID="lnkProjJournal" runat="server" Text="Journal" />
<asp:Panel ID="pnlTab" runat="server" />
<asp:TextBox ID="HiddenField1" runat="server" />
<asp:TextBox ID="txtpnl" runat="server" />
<asp:TextBox ID="txtTemp" runat="server" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" />
<asp:Button ID="cmdFind" runat="server" Text="Find" />
Find: <asp:TextBox ID="txtFind" runat="server" AutoPostBack="true" />
<asp:Label ID="Label1" runat="server" />
<asp:LinkButton ID="lnkClone" runat="server" Text="Clone" />
<asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" />
<asp:LinkButton ID="lnkGroup" runat="server" Text="Groups" />
<asp:ImageButton ID="cmdGroup" runat="server" AlternateText="Groups" />
<asp:Label ID="Label2" runat="server" />
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:CheckBox ID="chkFilters" runat="server" Text="Use my filters in lists" />
<asp:CheckBox ID="chkShowActive" runat="server" Text="Show active only" AutoPostBack="true" />
<asp:Panel ID="pnlBottom" runat="server" />
<asp:Panel ID="Panel1" runat="server">
<asp:Label ID="Label4" runat="server" />
% complete: <asp:TextBox ID="txtProjPercentComplete" runat="server" />
<asp:Label ID="lblProjSettelement" runat="server" />
<asp:TextBox ID="txtProjectSettelementAmt" runat="server" />
Manager: <asp:TextBox ID="txtMangr" runat="server" />
<asp:Label ID="Label14" runat="server" />
<asp:TextBox ID="txtClientAjax" runat="server" AutoPostBack="true" />
<asp:LinkButton ID="listlinkMgr" runat="server" Text="Manager List..." />
<asp:LinkButton ID="lnklistClient" runat="server" Text="lnklistClient" />
Street 2: <asp:TextBox ID="txtStreet2" runat="server" />
<asp:Label ID="lblStreet2" runat="server" />
<asp:Label ID="lblProjCode" runat="server" />
<asp:TextBox ID="txtCode" runat="server" />
<asp:Label ID="lblProjPhase" runat="server" />
<asp:TextBox ID="txtPhase" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="Label5" runat="server" />
<asp:Label ID="Label6" runat="server" />
<asp:Label ID="Label11" runat="server" />
<asp:Label ID="Label12" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:Label ID="Label7" runat="server" />
<asp:Label ID="lblEstimate" runat="server" />
Contract type: <asp:DropDownList ID="cmbContractType" runat="server" AutoPostBack="true"><asp:ListItem Value=""></asp:ListItem><asp:ListItem Value="Fixed">Fixed</asp:ListItem><asp:ListItem Value="Hourly">Hourly</asp:ListItem><asp:ListItem Value="Hourly Not to Exceed">Hourly Not to Exceed</asp:ListItem><asp:ListItem Value="Percentage">Percentage</asp:ListItem><asp:ListItem Value="Recurring">Recurring</asp:ListItem><asp:ListItem Value="Recurring + Expense">Recurring + Expense</asp:ListItem><asp:ListItem Value="Recurring With Cap">Recurring With Cap</asp:ListItem><asp:ListItem Value="Marketing">Marketing</asp:ListItem><asp:ListItem Value="Overhead">Overhead</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label16" runat="server" />
<asp:Label ID="Label17" runat="server" />
<asp:Label ID="Label18" runat="server" />
Status: <asp:DropDownList ID="cmbStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem><asp:ListItem Value="Main">Main</asp:ListItem><asp:ListItem Value="Archived">Archived</asp:ListItem></asp:DropDownList>
Contract amount: <asp:TextBox ID="txtContractAmt" runat="server" />
<asp:Label ID="lblProject" runat="server" />
<asp:TextBox ID="lblID" runat="server" />
Name: <asp:TextBox ID="txtName" runat="server" />
Street: <asp:TextBox ID="txtStreet" runat="server" />
Country: <asp:TextBox ID="txtCountry" runat="server" />
City: <asp:TextBox ID="txtCity" runat="server" />
<asp:Label ID="lblProjZip" runat="server" />
<asp:TextBox ID="txtZip" runat="server" />
PO number: <asp:TextBox ID="txtPONumber" runat="server" />
<asp:Label ID="lblProjOther1" runat="server" />
<asp:TextBox ID="txtOther1" runat="server" />
<asp:Label ID="lblProjOther2" runat="server" />
<asp:TextBox ID="txtOther2" runat="server" />
<asp:Label ID="lblProjOther3" runat="server" />
<asp:TextBox ID="txtOther3" runat="server" />
<asp:Label ID="lblProjOther4" runat="server" />
<asp:TextBox ID="txtOther4" runat="server" />
<asp:Label ID="Label20" runat="server" />
<asp:Label ID="Label21" runat="server" />
Memo: <asp:TextBox ID="txtMemo" runat="server" />
<asp:CheckBox ID="ChkSameasClient" runat="server" Text="Same address as client" />
<asp:Label ID="lblProjDueDate" runat="server" />
<asp:DropDownList ID="cmbDDDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="cmbDDMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="cmbDDYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1990">1990</asp:ListItem><asp:ListItem Value="1991">1991</asp:ListItem><asp:ListItem Value="1992">1992</asp:ListItem><asp:ListItem Value="1993">1993</asp:ListItem><asp:ListItem Value="1994">1994</asp:ListItem><asp:ListItem Value="1995">1995</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem><asp:ListItem Value="2037">2037</asp:ListItem><asp:ListItem Value="2038">2038</asp:ListItem><asp:ListItem Value="2039">2039</asp:ListItem><asp:ListItem Value="2040">2040</asp:ListItem></asp:DropDownList>
Start date: <asp:DropDownList ID="cmbStartDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="cmbStartMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="cmbStartYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1990">1990</asp:ListItem><asp:ListItem Value="1991">1991</asp:ListItem><asp:ListItem Value="1992">1992</asp:ListItem><asp:ListItem Value="1993">1993</asp:ListItem><asp:ListItem Value="1994">1994</asp:ListItem><asp:ListItem Value="1995">1995</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem><asp:ListItem Value="2037">2037</asp:ListItem><asp:ListItem Value="2038">2038</asp:ListItem><asp:ListItem Value="2039">2039</asp:ListItem><asp:ListItem Value="2040">2040</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label23" runat="server" />
<asp:Label ID="Label8" runat="server" />
<asp:LinkButton ID="lnk_onflyClient" runat="server" Text="New client..." />
<asp:Image ID="imgList" runat="server" AlternateText="Choose manager from list" />
<asp:Label ID="Label30" runat="server" />
<asp:Label ID="Label31" runat="server" />
Expense amount: <asp:TextBox ID="txtExpAmt" runat="server" />
Labor amount: <asp:TextBox ID="txtLaborAmt" runat="server" />
<asp:Image ID="imgLstClient" runat="server" AlternateText="Choose client from list" />
<asp:Label ID="lblProjState" runat="server" />
<asp:TextBox ID="txtState" runat="server" />
</asp:Panel>
<asp:Panel ID="Panel2" runat="server">
<asp:Label ID="Label25" runat="server" />
<asp:Label ID="lblTrigType" runat="server" />
Terms: <asp:DropDownList ID="ddProjectTerm" runat="server" />
<asp:Label ID="Label24" runat="server" />
Currency: <asp:DropDownList ID="ddProjectCurrency" runat="server" />
<asp:Label ID="Label9" runat="server" />
<asp:Label ID="Label51" runat="server" />
<asp:Label ID="Label10" runat="server" />
<asp:Label ID="Label19" runat="server" />
<asp:Label ID="Label22" runat="server" />
<asp:Label ID="Label26" runat="server" />
<asp:Label ID="Label27" runat="server" />
<asp:Label ID="Label28" runat="server" />
<asp:Label ID="Label29" runat="server" />
<asp:Label ID="Label32" runat="server" />
<asp:Label ID="Label33" runat="server" />
<asp:Label ID="Label34" runat="server" />
Invoice report file: <asp:TextBox ID="txtInvFile" runat="server" />
Joint invoice report file: <asp:TextBox ID="txtJointFile" runat="server" />
Statement report file: <asp:TextBox ID="txtStatFile" runat="server" />
Manual invoice report file: <asp:TextBox ID="txtMIFile" runat="server" />
<asp:Label ID="Label35" runat="server" />
<asp:Label ID="Label36" runat="server" />
<asp:Label ID="Label37" runat="server" />
<asp:Label ID="Label38" runat="server" />
<asp:Label ID="Label39" runat="server" />
Recurring amount: <asp:TextBox ID="mskRecurring" runat="server" />
Billing frequency: <asp:DropDownList ID="cmbFreq" runat="server"><asp:ListItem Value=""></asp:ListItem><asp:ListItem Value="Weekly">Weekly</asp:ListItem><asp:ListItem Value="Monthly">Monthly</asp:ListItem><asp:ListItem Value="Quarterly">Quarterly</asp:ListItem><asp:ListItem Value="Yearly">Yearly</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label40" runat="server" />
<asp:Label ID="Label41" runat="server" />
<asp:Label ID="Label42" runat="server" />
<asp:DropDownList ID="cmbBudget" runat="server" DataValueField="BudgetID" DataTextField="myText" />
Service fee schedule: <asp:DropDownList ID="cmbFS2" runat="server" DataValueField="FSID" />
Expense fee schedule: <asp:DropDownList ID="cmbFSExp2" runat="server" DataValueField="FSExpID" DataTextField="myText" />
<asp:Label ID="Label43" runat="server" />
<asp:Label ID="Label44" runat="server" />
<asp:Label ID="Label45" runat="server" />
Profile code: <asp:TextBox ID="txtProfileCode" runat="server" />
Billing contact: <asp:DropDownList ID="cmbContact2" runat="server" DataValueField="CliConID" DataTextField="myText" />
Retainer amount: <asp:TextBox ID="mskRetainerAmt" runat="server" />
<asp:Label ID="Label46" runat="server" />
Delayed fee schedule: <asp:DropDownList ID="cmbDFS2" runat="server" DataValueField="FSID" DataTextField="myText" />
<asp:Label ID="lbEstimate" runat="server" />
<asp:DropDownList ID="ddlEstimate" runat="server" DataValueField="BudgetID" DataTextField="myText" />
<asp:Label ID="lblTriggerType" runat="server" />
<asp:Label ID="lblTriggerValue" runat="server" />
Switch to it after: <asp:DropDownList ID="ddlTriggerType" runat="server"><asp:ListItem Value=""></asp:ListItem><asp:ListItem Value="Days">Days</asp:ListItem><asp:ListItem Value="Percent">Percent</asp:ListItem></asp:DropDownList>
Days or percent: <asp:TextBox ID="txtTriggerValue" runat="server" />
<asp:CheckBox ID="SendInvoiceToContacts" runat="server" Text="Send invoices to contacts" />
<asp:Image ID="cmdBrowseInv" runat="server" AlternateText="Browse for invoice report" />
<asp:Image ID="cmdBrowseJoint" runat="server" AlternateText="Browse for joint invoice report" />
<asp:Image ID="cmdBrowseStat" runat="server" AlternateText="Browse for statement report" />
<asp:Image ID="cmdBrowseMI" runat="server" AlternateText="Browse for manual invoice report" />
Invoice type: <asp:DropDownList ID="ddInvType" runat="server"><asp:ListItem Value=""></asp:ListItem></asp:DropDownList>
Joint invoice type: <asp:DropDownList ID="ddJointType" runat="server"><asp:ListItem Value=""></asp:ListItem></asp:DropDownList>
Statement type: <asp:DropDownList ID="ddStatType" runat="server"><asp:ListItem Value=""></asp:ListItem></asp:DropDownList>
Manual invoice type: <asp:DropDownList ID="ddMIType" runat="server"><asp:ListItem Value=""></asp:ListItem></asp:DropDownList>
</asp:Panel>
<asp:Panel ID="Panel3" runat="server">
<asp:Label ID="Label47" runat="server" />
Total billed: <asp:TextBox ID="lblTotAmtBilled" runat="server" />
<asp:Label ID="Label48" runat="server" />
Gross billed: <asp:TextBox ID="lblGrossBilled" runat="server" />
<asp:Label ID="Label49" runat="server" />
Bill amount: <asp:TextBox ID="lblBillAmt" runat="server" />
<asp:Label ID="Label50" runat="server" />
Earned value: <asp:TextBox ID="lblEarnedValue" runat="server" />
<asp:Label ID="Label52" runat="server" />
Earned value %: <asp:TextBox ID="lblEarnedValuePercent" runat="server" AutoPostBack="true" />
Services billed to date: <asp:TextBox ID="lblServiceAmtBilledToDt" runat="server" />
<asp:Label ID="Label53" runat="server" />
<asp:Label ID="Label54" runat="server" />
<asp:Label ID="Label55" runat="server" />
<asp:Label ID="Label56" runat="server" />
<asp:Label ID="Label57" runat="server" />
<asp:Label ID="Label58" runat="server" />
<asp:Label ID="Label59" runat="server" />
<asp:Label ID="Label60" runat="server" />
Labor cost without extra: <asp:TextBox ID="lblNetLaborCost" runat="server" />
Extra labor cost: <asp:TextBox ID="lblExtraLaborCost" runat="server" />
Total labor cost: <asp:TextBox ID="lblTotLbrCostAmt" runat="server" />
Non-reimbursable expense cost: <asp:TextBox ID="lblNonReimbExpCost" runat="server" />
Reimbursable expense cost: <asp:TextBox ID="lblReimbExpCost" runat="server" />
Total expense cost: <asp:TextBox ID="lblTotExpCostAmt" runat="server" />
Total cost: <asp:TextBox ID="lblTotalCost" runat="server" />
<asp:Label ID="Label61" runat="server" />
<asp:Label ID="Label62" runat="server" />
<asp:Label ID="Label63" runat="server" />
<asp:Label ID="Label65" runat="server" />
<asp:Label ID="Label66" runat="server" />
<asp:Label ID="Label67" runat="server" />
<asp:Label ID="Label68" runat="server" />
<asp:Label ID="Label69" runat="server" />
<asp:Label ID="Label70" runat="server" />
<asp:Label ID="Label72" runat="server" />
<asp:Label ID="Label73" runat="server" />
Total actual hours: <asp:TextBox ID="LblTotalAHours" runat="server" />
Total billable hours: <asp:TextBox ID="LblTotalBHours" runat="server" />
Retainer used: <asp:TextBox ID="lblRetUsed" runat="server" />
Labor bill amount without extra: <asp:TextBox ID="lblNetLaborBillAmt" runat="server" />
Extra labor bill amount: <asp:TextBox ID="lblExtraLaborAmt" runat="server" />
Total labor bill amount: <asp:TextBox ID="lblTotLbrBillAmt" runat="server" />
<asp:Label ID="Label64" runat="server" />
<asp:TextBox ID="lblProjRetainerAvl" runat="server" />
Total expense bill amount: <asp:TextBox ID="lblTotExpBillAmt" runat="server" />
Total amount billable: <asp:TextBox ID="lblTotAmtBillable" runat="server" />
Expenses billed to date: <asp:TextBox ID="lblExpenseAmtBilledToDt" runat="server" />
<asp:Label ID="Label71" runat="server" />
<asp:TextBox ID="lblRetainerPaid" runat="server" />
Total paid: <asp:TextBox ID="lblTotAmtPaid" runat="server" />
Total owed: <asp:TextBox ID="lblTotalAmtOwed" runat="server" />
<asp:ImageButton ID="btnPrint" runat="server" AlternateText="Print account summary" />
<asp:LinkButton ID="Linkbutton1" runat="server" Text="Print account summary" />
<asp:Label ID="Label74" runat="server" />
Client retainer available: <asp:TextBox ID="lblCliRetainerAvl" runat="server" />
</asp:Panel>
<asp:Panel ID="Panel4" runat="server">
<asp:CheckBox ID="chkProjectMemo" runat="server" />
<asp:CheckBox ID="chkAlwaysShowBR" runat="server" Text="Always show in billing review" />
<asp:CheckBox ID="chkTaxExempted" runat="server" Text="Tax exempt" />
<asp:Label ID="Label75" runat="server" />
<asp:Label ID="Label76" runat="server" />
<asp:Label ID="lblProjMET" runat="server" />
<asp:TextBox ID="MainExpenseTax" runat="server" />
<asp:CheckBox ID="chkautoappTE" runat="server" Text="Auto-approve time entries" />
<asp:CheckBox ID="chkautoappEL" runat="server" Text="Auto-approve expense entries" />
<asp:CheckBox ID="chkJoint_Invoice" runat="server" Text="Joint invoice" />
<asp:CheckBox ID="chkEmail_Invoice" runat="server" Text="Email invoice" />
<asp:CheckBox ID="chkUseEmpfromBudg" runat="server" />
<asp:CheckBox ID="chkUse_ECfromBudgetOnly" runat="server" />
<asp:CheckBox ID="chkUse_ACfromBudgetOnly" runat="server" />
<asp:CheckBox ID="chkACRateSwitch" runat="server" Text="Switch to activity rates" />
<asp:CheckBox ID="chkUnPostTEEL" runat="server" Text="Prevent time and expense entry" />
<asp:CheckBox ID="chkStopatLimit" runat="server" Text="Stop at contract limit" />
<asp:CheckBox ID="chkSkipELEval" runat="server" Text="Skip expense log review" />
<asp:CheckBox ID="chkProjectIsPhase" runat="server" />
<asp:Label ID="Label77" runat="server" />
<asp:TextBox ID="txtPhasePercent" runat="server" />
<asp:Label ID="Label78" runat="server" />
Phase description: <asp:TextBox ID="txtPhaseDescription" runat="server" />
<asp:Label ID="Label79" runat="server" />
<asp:Label ID="Label80" runat="server" />
<asp:CheckBox ID="chkSkipTEEval" runat="server" Text="Skip time entry review" />
<asp:Label ID="Label81" runat="server" />
<asp:Label ID="Label82" runat="server" />
<asp:Label ID="Label83" runat="server" />
Charge interest after days: <asp:TextBox ID="txtInterestDays" runat="server" />
<asp:Label ID="Label84" runat="server" />
<asp:Label ID="Label85" runat="server" />
Monthly interest rate %: <asp:TextBox ID="txtInterestMonthly" runat="server" />
<asp:Label ID="Label86" runat="server" />
<asp:Label ID="lblProjMST" runat="server" />
<asp:TextBox ID="MainServiceTax" runat="server" />
<asp:Label ID="Label87" runat="server" />
<asp:Label ID="Label88" runat="server" />
<asp:Label ID="lblProjOther5" runat="server" />
<asp:TextBox ID="txtOther5" runat="server" />
<asp:Label ID="lblProjOther6" runat="server" />
<asp:TextBox ID="txtOther6" runat="server" />
<asp:Label ID="lblProjOther7" runat="server" />
<asp:TextBox ID="txtOther7" runat="server" />
<asp:Label ID="Label89" runat="server" />
<asp:CheckBox ID="chkCtrlHrs" runat="server" Text="Stop at control hours" />
<asp:CheckBox ID="chkCtrlUnits" runat="server" Text="Stop at control units" />
Main project: <asp:TextBox ID="txtProjPhase" runat="server" />
<asp:LinkButton ID="lstProject" runat="server" Text="Project List..." />
<asp:Label ID="Label15" runat="server" />
Message on invoice: <asp:TextBox ID="txtMenoOnInvoice" runat="server" />
</asp:Panel>
<asp:HiddenField ID="txtDecPlaces" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
