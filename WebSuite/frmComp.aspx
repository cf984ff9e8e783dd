<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.frmComp" %>
<html>
<head><title>Company</title><script src="Script/General.js" type="text/javascript"></script></head>
<body><form id="FormCompany" runat="server">
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="Help" />
<asp:LinkButton id="lnkLicense" runat="server" Text="Enter license keys" />
<asp:Panel id="pnlBottom" runat="server"></asp:Panel>
<asp:Label id="Label1" runat="server" Text="Fiscal year begins" />
<asp:DropDownList id="cmbStartDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="cmbStartMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="cmbStartYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem></asp:DropDownList>
<asp:Label id="Label2" runat="server" Text="Service tax %" />
<asp:TextBox id="txtMST" runat="server" />
<asp:Label id="Label3" runat="server" Text="Expense tax %" />
<asp:TextBox id="txtMET" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:Label id="Label4" runat="server" Text="Fiscal year ends" />
<asp:DropDownList id="cmbDDDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="cmbDDMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="cmbDDYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem></asp:DropDownList>
<asp:Label id="lblcity" runat="server" Text="City" />
<asp:TextBox id="txtCity" runat="server" />
<asp:Label id="lblState" runat="server" Text="State" />
<asp:TextBox id="txtState" runat="server" />
<asp:Label id="Label9" runat="server" Text="Country" />
<asp:TextBox id="txtCountry" runat="server" />
<asp:Label id="Label11" runat="server" Text="Zip" />
<asp:TextBox id="txtZip" runat="server" />
<asp:Label id="Label12" runat="server" Text="Fax" />
<asp:TextBox id="txtFax" runat="server" />
<asp:Label id="lblWeb" runat="server" Text="Web site" />
<asp:TextBox id="txtweb" runat="server" />
<asp:Label id="Label13" runat="server" Text="Employer ID" />
<asp:TextBox id="txtEmpID" runat="server" />
<asp:Label id="lblMobNo" runat="server" Text="Other 3" />
<asp:TextBox id="txtCust3" runat="server" />
<asp:Label id="Label18" runat="server" Text="Other 2" />
<asp:TextBox id="txtCust2" runat="server" />
<asp:Label id="Label14" runat="server" Text="Message on invoice" />
<asp:TextBox id="txtMsgOnInvoice" runat="server" />
<asp:Label id="Label15" runat="server" Text="Other 4" />
<asp:TextBox id="txtCust4" runat="server" />
<asp:Label id="Label17" runat="server" Text="Other 5" />
<asp:TextBox id="txtcust5" runat="server" />
<asp:Label id="Label16" runat="server" Text="Other 1" />
<asp:TextBox id="txtCust1" runat="server" />
<asp:Label id="lblAddress" runat="server" Text="Address" />
<asp:TextBox id="txtAddress" runat="server" />
<asp:TextBox id="txtAddress2" runat="server" />
<asp:Label id="lblEmpEmail" runat="server" Text="E-mail" />
<asp:TextBox id="txtEmail" runat="server" />
<asp:Label id="lblTaxID" runat="server" Text="Tax ID" />
<asp:TextBox id="txtTaxID" runat="server" />
<asp:Label id="Label10" runat="server" Text="Phone" />
<asp:TextBox id="txtPhone" runat="server" />
<asp:Label id="lblCompName" runat="server" Text="Company name" />
<asp:TextBox id="txtCompName" runat="server" />
<asp:Panel id="Panel2" runat="server"></asp:Panel>
</form></body></html>
