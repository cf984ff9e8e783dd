<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.GlobalSettings" %>
<html>
<head><title>GlobalSettings</title><script type="text/javascript" src="Script/General.js"></script><script type="text/javascript" src="Script/Settings.js"></script></head>
<body><form id="form1" runat="server">
<asp:Panel id="pnlOptions" runat="server" style="display:none"></asp:Panel>
<asp:Panel id="pnlMisc" runat="server" style="display:none">
<asp:CheckBox id="ichkAutoCompleteProject" runat="server" Text="Mark projects completed in bill review" /><br />
Last invoice number (numerical part in curly brackets): <asp:TextBox id="itxtLastPrintInvoice" runat="server" /><br />
<asp:Label id="Label20" runat="server" />
<asp:Label id="Label21" runat="server" />
Aging period (days): <asp:TextBox id="txtAgingPeriod" runat="server" /><br />
Minimum bill amount: <asp:TextBox id="txtMinBillAmt" runat="server" /><br />
<asp:Label id="Label41" runat="server" />
<asp:Label id="Label42" runat="server" />
<asp:CheckBox id="chkTETax1" runat="server" Text="Hide tax 1 on timecards" /><br />
<asp:CheckBox id="chkTETax3" runat="server" Text="Hide tax 3 on timecards" /><br />
<asp:CheckBox id="chkTETax2" runat="server" Text="Hide tax 2 on timecards" /><br />
<asp:CheckBox id="chkELTax3" runat="server" Text="Hide tax 3 on expense logs" /><br />
<asp:CheckBox id="chkELTax2" runat="server" Text="Hide tax 2 on expense logs" /><br />
<asp:CheckBox id="chkELTax1" runat="server" Text="Hide tax 1 on expense logs" /><br />
</asp:Panel>
<asp:Panel id="pnlMore" runat="server" style="display:none">
Last project code: <asp:TextBox id="txtAutoIncrProjCode" runat="server" /><br />
<asp:CheckBox id="chkAutoIncrProjCode" runat="server" Text="Auto-increment project codes" /><br />
Maximum records in lists: <asp:TextBox id="itxtMaxRecords" runat="server" /><br />
<asp:CheckBox id="chkDntDelInv" runat="server" Text="Do not delete invoices" /><br />
Email body: <asp:TextBox id="txtEmailBdy" runat="server" /><br />
<asp:Label id="lblEmail" runat="server" />
<asp:CheckBox id="chkContAmtIncTax" runat="server" Text="Contract amount includes tax" /><br />
<asp:CheckBox id="chkMrkProCompWenBilled" runat="server" Text="Mark project completed when billed" /><br />
<asp:CheckBox id="chkRevWrtUpWrtDwnWenInvRev" runat="server" Text="Reverse write-ups and write-downs when an invoice is reversed" /><br />
<asp:CheckBox id="chkShowProjMemoOnInv" runat="server" Text="Show project memo on invoices" /><br />
<asp:CheckBox id="chkShowBillingThruOnInv" runat="server" Text="Show billing-through date on invoices" /><br />
<asp:CheckBox id="chkAutoApplyRet" runat="server" Text="Apply retainers automatically" /><br />
<asp:CheckBox id="chkVoidInvPayOnDel" runat="server" Text="Void invoices and payments instead of deleting them" /><br />
</asp:Panel>
<asp:Label id="Label22" runat="server" />
<asp:Label id="Label23" runat="server" />
<asp:Label id="Label24" runat="server" />
<asp:Label id="Label25" runat="server" />
<asp:Label id="Label26" runat="server" />
<asp:Label id="Label27" runat="server" />
<asp:Label id="Label28" runat="server" />
<asp:Label id="Label29" runat="server" />
<asp:Label id="Label30" runat="server" />
<asp:Label id="Label31" runat="server" />
<asp:Label id="Label32" runat="server" />
<asp:Label id="Label33" runat="server" />
<asp:Label id="Label34" runat="server" />
<asp:Label id="Label35" runat="server" />
<asp:Label id="Label36" runat="server" />
<asp:Label id="Label37" runat="server" />
<asp:Label id="Label38" runat="server" />
<asp:Label id="Label39" runat="server" />
Fixed statement report: <asp:TextBox id="txtDSFixed" runat="server" /><br />
Hourly statement report: <asp:TextBox id="txtDSHourly" runat="server" /><br />
Manual invoice statement report: <asp:TextBox id="txtDSManual" runat="server" /><br />
Retainer statement report: <asp:TextBox id="txtDSRnte" runat="server" /><br />
Manual invoice template: <asp:TextBox id="txtDIManual" runat="server" /><br />
Retainer invoice template: <asp:TextBox id="txtDITnte" runat="server" /><br />
Recurring invoice template: <asp:TextBox id="txtRecurring" runat="server" /><br />
Percentage invoice template: <asp:TextBox id="txtDIPercent" runat="server" /><br />
Overhead invoice template: <asp:TextBox id="txtDIOverhead" runat="server" /><br />
Marketing invoice template: <asp:TextBox id="txtDIMarketing" runat="server" /><br />
Hourly not-to-exceed invoice template: <asp:TextBox id="txtDIHnte" runat="server" /><br />
Hourly invoice template: <asp:TextBox id="txtDIHourly" runat="server" /><br />
Fixed invoice template: <asp:TextBox id="txtDIFixed" runat="server" /><br />
Recurring statement report: <asp:TextBox id="txtDSRecurring" runat="server" /><br />
Percentage statement report: <asp:TextBox id="txtDSPercent" runat="server" /><br />
Overhead statement report: <asp:TextBox id="txtDSOverhead" runat="server" /><br />
Marketing statement report: <asp:TextBox id="txtDSMarketing" runat="server" /><br />
Hourly not-to-exceed statement report: <asp:TextBox id="txtDSHnte" runat="server" /><br />
<asp:Image id="cmdBrowseFixed" runat="server" AlternateText="Browse for the fixed invoice template" /><br />
<asp:Image id="cmdBrowseHourly" runat="server" AlternateText="Browse for the hourly invoice template" /><br />
<asp:Image id="cmdBrowseHnte" runat="server" AlternateText="Browse for the hourly not-to-exceed invoice template" /><br />
<asp:Image id="cmdBrowseMarketing" runat="server" AlternateText="Browse for the marketing invoice template" /><br />
<asp:Image id="cmdBrowseOverhead" runat="server" AlternateText="Browse for the overhead invoice template" /><br />
<asp:Image id="cmdBrowsePercent" runat="server" AlternateText="Browse for the percentage invoice template" /><br />
<asp:Image id="cmdBrowseRecurring" runat="server" AlternateText="Browse for the recurring invoice template" /><br />
<asp:Image id="cmdBrowseTnte" runat="server" AlternateText="Browse for the retainer invoice template" /><br />
<asp:Image id="cmdBrowseManual" runat="server" AlternateText="Browse for the manual invoice template" /><br />
<asp:Image id="cmdBrowseSFixed" runat="server" AlternateText="Browse for the fixed statement report" /><br />
<asp:Image id="cmdBrowseSHourly" runat="server" AlternateText="Browse for the hourly statement report" /><br />
<asp:Image id="cmdBrowseSHnte" runat="server" AlternateText="Browse for the hourly not-to-exceed statement report" /><br />
<asp:Image id="cmdBrowseSMarketing" runat="server" AlternateText="Browse for the marketing statement report" /><br />
<asp:Image id="cmdBrowseSOverhead" runat="server" AlternateText="Browse for the overhead statement report" /><br />
<asp:Image id="cmdBrowseSPercent" runat="server" AlternateText="Browse for the percentage statement report" /><br />
<asp:Image id="cmdBrowseSRecurring" runat="server" AlternateText="Browse for the recurring statement report" /><br />
<asp:Image id="cmdBrowseSRnte" runat="server" AlternateText="Browse for the retainer statement report" /><br />
<asp:Image id="cmdBrowseSManual" runat="server" AlternateText="Browse for the manual invoice statement report" /><br />
<asp:Label id="Label45" runat="server" />
Joint invoice template: <asp:TextBox id="txtDIJoin" runat="server" /><br />
<asp:Image id="cmdBrowseJoint" runat="server" AlternateText="Browse for the joint invoice template" /><br />
<asp:Panel id="pnlHdrTop" runat="server"></asp:Panel>
<asp:Panel id="pnlHdrBottom" runat="server"></asp:Panel>
<asp:Panel id="pnlTimeExp" runat="server"></asp:Panel>
<asp:Panel id="pnlTabActivity" runat="server"></asp:Panel>
<asp:Panel id="pnlTabTemplate" runat="server"></asp:Panel>
<asp:Panel id="pnlTabOptions" runat="server"></asp:Panel>
<asp:Panel id="pnlTabMisc" runat="server"></asp:Panel>
<asp:Panel id="pnlMailSettings" runat="server"></asp:Panel>
<asp:Panel id="pnlTabMore" runat="server"></asp:Panel>
<asp:LinkButton id="lnkTimeExp" runat="server" Text="Time and Expense" />
<asp:LinkButton id="lnkActivity" runat="server" Text="Activities" />
<asp:LinkButton id="lnkTemplates" runat="server" Text="Templates" />
<asp:LinkButton id="lnkOptions" runat="server" Text="Options" />
<asp:LinkButton id="lnkMisc" runat="server" Text="Miscellaneous" />
<asp:LinkButton id="lnkMore" runat="server" Text="More" />
<asp:LinkButton id="LinkMailSettings" runat="server" Text="Mail Settings" /><br />
<asp:Label id="lblCompany" runat="server" />
<asp:Panel id="pnlHdrMain" runat="server"></asp:Panel>
<asp:Panel id="pnliFrame" runat="server"></asp:Panel>
<asp:Panel id="pnlTE" runat="server">
Expenses may be dated up to this many days ahead: <asp:TextBox id="itxtDateEntGreaterexp" runat="server" /><br />
Expenses may be dated up to this many days back: <asp:TextBox id="itxtDateEntOlderexp" runat="server" /><br />
Time may be dated up to this many days ahead: <asp:TextBox id="itxtDateEntGreater" runat="server" /><br />
<asp:CheckBox id="chkAllowZeroHrTE" runat="server" Text="Allow zero-hour time entries" /><br />
<asp:CheckBox id="chkTEAuto" runat="server" Text="Post time entries automatically" /><br />
<asp:CheckBox id="ichkUseProjectCtrl" runat="server" Text="Use project control" /><br />
<asp:CheckBox id="ichkShowBHrs" runat="server" Text="Show billable hours on timecards" /><br />
<asp:CheckBox id="ichkShowAHrs" runat="server" Text="Show actual hours on timecards" /><br />
<asp:CheckBox id="ichkAllowNegTE" runat="server" Text="Allow negative time entries" /><br />
<asp:CheckBox id="ichkDoNotShowTotals" runat="server" Text="Do not show totals" /><br />
Time may be dated up to this many days back: <asp:TextBox id="itxtDateEntOlder" runat="server" /><br />
<asp:Label id="Label40" runat="server" />
Minimum time increment: <asp:TextBox id="txtMinTIncVal" runat="server" /><br />
<asp:CheckBox id="chkTnEentryEval" runat="server" Text="Skip the evaluation check in time entry" /><br />
<asp:CheckBox id="chkAppExpLog" runat="server" Text="Post expense logs automatically" /><br />
<asp:Label id="Label43" runat="server" />
<asp:Label id="Label58" runat="server" />
<asp:Label id="Label59" runat="server" />
Start/stop time increment (minutes): <asp:TextBox id="txtSSTimeIncr" runat="server" /><br />
<asp:ImageButton id="cmdApplyAutoApproveEL" runat="server" AlternateText="Apply expense log auto-posting to all projects" />
<asp:ImageButton id="cmdApplyAutoApproveTE" runat="server" AlternateText="Apply time entry auto-posting to all projects" />
</asp:Panel>
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:Panel id="pnlActivity" runat="server" style="display:none">
Vacation activity: <asp:DropDownList id="ddVacationTime" runat="server" /><br />
Sick time activity: <asp:DropDownList id="ddSickTime" runat="server" /><br />
Holiday activity: <asp:DropDownList id="ddHolidayTime" runat="server" /><br />
Comp time activity: <asp:DropDownList id="ddCompTime" runat="server" /><br />
</asp:Panel>
Standard hours per day: <asp:TextBox id="txtEmpStndHrsDay" runat="server" /><br />
<asp:Label id="Label1" runat="server" />
Standard hours per week: <asp:TextBox id="txtEmpStndHrsWeek" runat="server" /><br />
<asp:Label id="Label3" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label9" runat="server" />
<asp:Label id="Label10" runat="server" />
Decimal places: <asp:DropDownList id="ddDecNo" runat="server"><asp:ListItem Value="0">0</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem></asp:DropDownList><br />
<asp:Label id="Label11" runat="server" />
<asp:Label id="Label12" runat="server" />
<asp:Label id="Label13" runat="server" />
<asp:Label id="Label14" runat="server" />
Week begins on: <asp:DropDownList id="ddDaysofWeek" runat="server"><asp:ListItem Value="SUNDAY">SUNDAY</asp:ListItem><asp:ListItem Value="MONDAY">MONDAY</asp:ListItem><asp:ListItem Value="TUESDAY">TUESDAY</asp:ListItem><asp:ListItem Value="WEDNESDAY">WEDNESDAY</asp:ListItem><asp:ListItem Value="THURSDAY">THURSDAY</asp:ListItem><asp:ListItem Value="FRIDAY">FRIDAY</asp:ListItem><asp:ListItem Value="SATURDAY">SATURDAY</asp:ListItem></asp:DropDownList><br />
Fiscal year begins (day, month, year): <asp:DropDownList id="ddFDOYDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddFDOYMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddFDOYYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem></asp:DropDownList><br />
Fiscal year ends (day, month, year): <asp:DropDownList id="ddLDOYDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddLDOYMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddLDOYYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem></asp:DropDownList><br />
<asp:Label id="Label15" runat="server" />
<asp:Label id="Label16" runat="server" />
<asp:Label id="Label19" runat="server" />
<asp:Label id="Label17" runat="server" />
<asp:Label id="Label18" runat="server" />
Tax 1 rate: <asp:TextBox id="txtRate1" runat="server" /><br />
Tax 2 rate: <asp:TextBox id="txtRate2" runat="server" /><br />
Tax 3 rate: <asp:TextBox id="txtRate3" runat="server" /><br />
Culture (number and date format): <asp:DropDownList id="ddCulture" runat="server"><asp:ListItem Value="en-US">en-US</asp:ListItem><asp:ListItem Value="en-GB">en-GB</asp:ListItem><asp:ListItem Value="en-AU">en-AU</asp:ListItem><asp:ListItem Value="en-NZ">en-NZ</asp:ListItem><asp:ListItem Value="en-CA">en-CA</asp:ListItem></asp:DropDownList><br />
<asp:Label id="Label44" runat="server" />
<asp:Label id="Label46" runat="server" />
<asp:Panel id="pnlTemplate" runat="server" style="display:none">
Retainer invoice report (payments): <asp:TextBox id="txtDSRetainer" runat="server" /><br />
<asp:Image id="cmdBrowseRetainer" runat="server" AlternateText="Browse for the retainer invoice report" /><br />
</asp:Panel>
<asp:Label id="Label47" runat="server" />
<asp:Label id="lblOutgoingserver" runat="server" />
<asp:Label id="Label48" runat="server" />
<asp:Label id="Label49" runat="server" />
<asp:Label id="Label50" runat="server" />
<asp:Panel id="pnlMail" runat="server" style="display:none">
Outgoing mail server (SMTP): <asp:TextBox id="txtOutGoingMailServer" runat="server" /><br />
Login ID: <asp:TextBox id="txtLoginID" runat="server" /><br />
Password: <asp:TextBox id="txtPassword" runat="server" /><br />
Outgoing email address: <asp:TextBox id="txtOutGoingEmailAdd" runat="server" /><br />
<asp:Label id="Label51" runat="server" />
<asp:CheckBox id="chkUseSMTPServerAuth" runat="server" Text="Use SMTP server authentication" /><br />
<asp:Label id="Label52" runat="server" />
<asp:Label id="Label53" runat="server" />
<asp:Label id="Label54" runat="server" />
<asp:Label id="Label55" runat="server" />
<asp:Label id="Label56" runat="server" />
<asp:Label id="Label57" runat="server" />
User name: <asp:TextBox id="txtUserName" runat="server" /><br />
User password: <asp:TextBox id="txtUserPassword" runat="server" /><br />
Port: <asp:TextBox id="txtPortNo" runat="server" /><br />
Pickup directory: <asp:TextBox id="txtDirName" runat="server" /><br />
Authentication: <asp:DropDownList id="ddAuthenticate" runat="server" /><br />
Delivery method: <asp:DropDownList id="ddDeliveryMethod" runat="server" /><br />
<asp:Image id="Image1" runat="server" />
<asp:CheckBox id="chkUseSSL" runat="server" Text="Use SSL" /><br />
</asp:Panel>
</form></body></html>
