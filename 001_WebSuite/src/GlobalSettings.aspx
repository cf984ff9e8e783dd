<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.GlobalSettings" %>
<html>
<head><title>GlobalSettings</title></head>
<body><form id="form1" runat="server">
<asp:Panel id="pnlOptions" runat="server"></asp:Panel>
<asp:CheckBox id="ichkAutoCompleteProject" runat="server" />
<asp:TextBox id="itxtLastPrintInvoice" runat="server" />
<asp:Label id="Label20" runat="server" />
<asp:Label id="Label21" runat="server" />
<asp:TextBox id="txtAgingPeriod" runat="server" />
<asp:TextBox id="txtMinBillAmt" runat="server" />
<asp:Label id="Label41" runat="server" />
<asp:Label id="Label42" runat="server" />
<asp:CheckBox id="chkTETax1" runat="server" />
<asp:CheckBox id="chkTETax3" runat="server" />
<asp:CheckBox id="chkTETax2" runat="server" />
<asp:CheckBox id="chkELTax3" runat="server" />
<asp:CheckBox id="chkELTax2" runat="server" />
<asp:CheckBox id="chkELTax1" runat="server" />
<asp:Panel id="pnlMisc" runat="server"></asp:Panel>
<asp:TextBox id="txtAutoIncrProjCode" runat="server" />
<asp:CheckBox id="chkAutoIncrProjCode" runat="server" />
<asp:TextBox id="itxtMaxRecords" runat="server" />
<asp:CheckBox id="chkDntDelInv" runat="server" />
<asp:TextBox id="txtEmailBdy" runat="server" />
<asp:Label id="lblEmail" runat="server" />
<asp:CheckBox id="chkContAmtIncTax" runat="server" />
<asp:CheckBox id="chkMrkProCompWenBilled" runat="server" />
<asp:CheckBox id="chkRevWrtUpWrtDwnWenInvRev" runat="server" />
<asp:CheckBox id="chkShowProjMemoOnInv" runat="server" />
<asp:CheckBox id="chkShowBillingThruOnInv" runat="server" />
<asp:CheckBox id="chkAutoApplyRet" runat="server" />
<asp:CheckBox id="chkVoidInvPayOnDel" runat="server" />
<asp:Panel id="pnlMore" runat="server"></asp:Panel>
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
<asp:TextBox id="txtDSFixed" runat="server" />
<asp:TextBox id="txtDSHourly" runat="server" />
<asp:TextBox id="txtDSManual" runat="server" />
<asp:TextBox id="txtDSRnte" runat="server" />
<asp:TextBox id="txtDIManual" runat="server" />
<asp:TextBox id="txtDITnte" runat="server" />
<asp:TextBox id="txtRecurring" runat="server" />
<asp:TextBox id="txtDIPercent" runat="server" />
<asp:TextBox id="txtDIOverhead" runat="server" />
<asp:TextBox id="txtDIMarketing" runat="server" />
<asp:TextBox id="txtDIHnte" runat="server" />
<asp:TextBox id="txtDIHourly" runat="server" />
<asp:TextBox id="txtDIFixed" runat="server" />
<asp:TextBox id="txtDSRecurring" runat="server" />
<asp:TextBox id="txtDSPercent" runat="server" />
<asp:TextBox id="txtDSOverhead" runat="server" />
<asp:TextBox id="txtDSMarketing" runat="server" />
<asp:TextBox id="txtDSHnte" runat="server" />
<asp:Image id="cmdBrowseFixed" runat="server" />
<asp:Image id="cmdBrowseHourly" runat="server" />
<asp:Image id="cmdBrowseHnte" runat="server" />
<asp:Image id="cmdBrowseMarketing" runat="server" />
<asp:Image id="cmdBrowseOverhead" runat="server" />
<asp:Image id="cmdBrowsePercent" runat="server" />
<asp:Image id="cmdBrowseRecurring" runat="server" />
<asp:Image id="cmdBrowseTnte" runat="server" />
<asp:Image id="cmdBrowseManual" runat="server" />
<asp:Image id="cmdBrowseSFixed" runat="server" />
<asp:Image id="cmdBrowseSHourly" runat="server" />
<asp:Image id="cmdBrowseSHnte" runat="server" />
<asp:Image id="cmdBrowseSMarketing" runat="server" />
<asp:Image id="cmdBrowseSOverhead" runat="server" />
<asp:Image id="cmdBrowseSPercent" runat="server" />
<asp:Image id="cmdBrowseSRecurring" runat="server" />
<asp:Image id="cmdBrowseSRnte" runat="server" />
<asp:Image id="cmdBrowseSManual" runat="server" />
<asp:Label id="Label45" runat="server" />
<asp:TextBox id="txtDIJoin" runat="server" />
<asp:Image id="cmdBrowseJoint" runat="server" />
<asp:Panel id="pnlHdrTop" runat="server"></asp:Panel>
<asp:Panel id="pnlHdrBottom" runat="server"></asp:Panel>
<asp:Panel id="pnlTimeExp" runat="server"></asp:Panel>
<asp:Panel id="pnlTabActivity" runat="server"></asp:Panel>
<asp:Panel id="pnlTabTemplate" runat="server"></asp:Panel>
<asp:Panel id="pnlTabOptions" runat="server"></asp:Panel>
<asp:Panel id="pnlTabMisc" runat="server"></asp:Panel>
<asp:Panel id="pnlMailSettings" runat="server"></asp:Panel>
<asp:Panel id="pnlTabMore" runat="server"></asp:Panel>
<asp:LinkButton id="lnkTimeExp" runat="server" Text="lnkTimeExp" />
<asp:LinkButton id="lnkActivity" runat="server" Text="lnkActivity" />
<asp:LinkButton id="lnkTemplates" runat="server" Text="lnkTemplates" />
<asp:LinkButton id="lnkOptions" runat="server" Text="lnkOptions" />
<asp:LinkButton id="lnkMisc" runat="server" Text="lnkMisc" />
<asp:LinkButton id="lnkMore" runat="server" Text="lnkMore" />
<asp:LinkButton id="LinkMailSettings" runat="server" Text="LinkMailSettings" />
<asp:Label id="lblCompany" runat="server" />
<asp:Panel id="pnlHdrMain" runat="server"></asp:Panel>
<asp:Panel id="pnliFrame" runat="server"></asp:Panel>
<asp:TextBox id="itxtDateEntGreaterexp" runat="server" />
<asp:TextBox id="itxtDateEntOlderexp" runat="server" />
<asp:TextBox id="itxtDateEntGreater" runat="server" />
<asp:CheckBox id="chkAllowZeroHrTE" runat="server" />
<asp:CheckBox id="chkTEAuto" runat="server" />
<asp:CheckBox id="ichkUseProjectCtrl" runat="server" />
<asp:CheckBox id="ichkShowBHrs" runat="server" />
<asp:CheckBox id="ichkShowAHrs" runat="server" />
<asp:CheckBox id="ichkAllowNegTE" runat="server" />
<asp:CheckBox id="ichkDoNotShowTotals" runat="server" />
<asp:TextBox id="itxtDateEntOlder" runat="server" />
<asp:Label id="Label40" runat="server" />
<asp:TextBox id="txtMinTIncVal" runat="server" />
<asp:CheckBox id="chkTnEentryEval" runat="server" />
<asp:CheckBox id="chkAppExpLog" runat="server" />
<asp:Label id="Label43" runat="server" />
<asp:Label id="Label58" runat="server" />
<asp:Label id="Label59" runat="server" />
<asp:TextBox id="txtSSTimeIncr" runat="server" />
<asp:ImageButton id="cmdApplyAutoApproveEL" runat="server" AlternateText="cmdApplyAutoApproveEL" />
<asp:ImageButton id="cmdApplyAutoApproveTE" runat="server" AlternateText="cmdApplyAutoApproveTE" />
<asp:Panel id="pnlTE" runat="server"></asp:Panel>
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:Panel id="pnlTop" runat="server"></asp:Panel>
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:DropDownList id="ddVacationTime" runat="server" />
<asp:DropDownList id="ddSickTime" runat="server" />
<asp:DropDownList id="ddHolidayTime" runat="server" />
<asp:DropDownList id="ddCompTime" runat="server" />
<asp:Panel id="pnlActivity" runat="server"></asp:Panel>
<asp:TextBox id="txtEmpStndHrsDay" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:TextBox id="txtEmpStndHrsWeek" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label9" runat="server" />
<asp:Label id="Label10" runat="server" />
<asp:DropDownList id="ddDecNo" runat="server"><asp:ListItem Value="0">0</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem></asp:DropDownList>
<asp:Label id="Label11" runat="server" />
<asp:Label id="Label12" runat="server" />
<asp:Label id="Label13" runat="server" />
<asp:Label id="Label14" runat="server" />
<asp:DropDownList id="ddDaysofWeek" runat="server"><asp:ListItem Value="SUNDAY">SUNDAY</asp:ListItem><asp:ListItem Value="MONDAY">MONDAY</asp:ListItem><asp:ListItem Value="TUESDAY">TUESDAY</asp:ListItem><asp:ListItem Value="WEDNESDAY">WEDNESDAY</asp:ListItem><asp:ListItem Value="THURSDAY">THURSDAY</asp:ListItem><asp:ListItem Value="FRIDAY">FRIDAY</asp:ListItem><asp:ListItem Value="SATURDAY">SATURDAY</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddFDOYDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddFDOYMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddFDOYYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddLDOYDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddLDOYMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddLDOYYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem></asp:DropDownList>
<asp:Label id="Label15" runat="server" />
<asp:Label id="Label16" runat="server" />
<asp:Label id="Label19" runat="server" />
<asp:Label id="Label17" runat="server" />
<asp:Label id="Label18" runat="server" />
<asp:TextBox id="txtRate1" runat="server" />
<asp:TextBox id="txtRate2" runat="server" />
<asp:TextBox id="txtRate3" runat="server" />
<asp:DropDownList id="ddCulture" runat="server"><asp:ListItem Value="en-US">en-US</asp:ListItem><asp:ListItem Value="en-GB">en-GB</asp:ListItem><asp:ListItem Value="en-AU">en-AU</asp:ListItem><asp:ListItem Value="en-NZ">en-NZ</asp:ListItem><asp:ListItem Value="en-CA">en-CA</asp:ListItem></asp:DropDownList>
<asp:Label id="Label44" runat="server" />
<asp:Label id="Label46" runat="server" />
<asp:TextBox id="txtDSRetainer" runat="server" />
<asp:Image id="cmdBrowseRetainer" runat="server" />
<asp:Panel id="pnlTemplate" runat="server"></asp:Panel>
<asp:Label id="Label47" runat="server" />
<asp:Label id="lblOutgoingserver" runat="server" />
<asp:Label id="Label48" runat="server" />
<asp:Label id="Label49" runat="server" />
<asp:Label id="Label50" runat="server" />
<asp:TextBox id="txtOutGoingMailServer" runat="server" />
<asp:TextBox id="txtLoginID" runat="server" />
<asp:TextBox id="txtPassword" runat="server" />
<asp:TextBox id="txtOutGoingEmailAdd" runat="server" />
<asp:Label id="Label51" runat="server" />
<asp:CheckBox id="chkUseSMTPServerAuth" runat="server" />
<asp:Label id="Label52" runat="server" />
<asp:Label id="Label53" runat="server" />
<asp:Label id="Label54" runat="server" />
<asp:Label id="Label55" runat="server" />
<asp:Label id="Label56" runat="server" />
<asp:Label id="Label57" runat="server" />
<asp:TextBox id="txtUserName" runat="server" />
<asp:TextBox id="txtUserPassword" runat="server" />
<asp:TextBox id="txtPortNo" runat="server" />
<asp:TextBox id="txtDirName" runat="server" />
<asp:DropDownList id="ddAuthenticate" runat="server" />
<asp:DropDownList id="ddDeliveryMethod" runat="server" />
<asp:Image id="Image1" runat="server" />
<asp:CheckBox id="chkUseSSL" runat="server" />
<asp:Panel id="pnlMail" runat="server"></asp:Panel>
</form></body></html>
