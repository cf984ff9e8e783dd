<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ChartOfAccounts_ChartOfAccounts" %>
<html>
<head><title>ChartOfAccounts_ChartOfAccounts</title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Codes.js"></script></head>
<body><form id="form1" runat="server">
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="Update" />
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkDelete" runat="server" Text="Delete" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="Delete" />
<asp:LinkButton id="LnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="LnkNew" runat="server" Text="New" />
<asp:ImageButton id="CmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="Help" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:Label id="Label1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="lblNewGroupID" runat="server" />
Account type: <asp:DropDownList id="DDAcctype" runat="server" AutoPostBack="true" DataValueField="AccountTypeID" DataTextField="AccountTypeName" />
Account name: <asp:TextBox id="txtaccname" runat="server" />
Account no.: <asp:TextBox id="txtaccno" runat="server" />
<asp:Label id="Label3" runat="server" />
Sub-account of: <asp:DropDownList id="DDSubAcctOf" runat="server" DataValueField="AccountID" DataTextField="Name" />
<asp:Label id="Label4" runat="server" />
Opening balance: <asp:TextBox id="txtaccBlnc" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:CheckBox id="chkinactive" runat="server" Text="Inactive" />
<asp:Label id="Label7" runat="server" />
Description: <asp:TextBox id="txtaccDescrpsn" runat="server" />
Balance as of (day, month, year): <asp:DropDownList id="cmbDay" runat="server"><asp:ListItem Value="DD">DD</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="cmbMonth" runat="server"><asp:ListItem Value="MM">MM</asp:ListItem><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="cmbYear" runat="server"><asp:ListItem Value="YYYY">YYYY</asp:ListItem><asp:ListItem Value="1996">1996</asp:ListItem><asp:ListItem Value="1997">1997</asp:ListItem><asp:ListItem Value="1998">1998</asp:ListItem><asp:ListItem Value="1999">1999</asp:ListItem><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem><asp:ListItem Value="2003">2003</asp:ListItem><asp:ListItem Value="2004">2004</asp:ListItem><asp:ListItem Value="2005">2005</asp:ListItem><asp:ListItem Value="2006">2006</asp:ListItem><asp:ListItem Value="2007">2007</asp:ListItem><asp:ListItem Value="2008">2008</asp:ListItem><asp:ListItem Value="2009">2009</asp:ListItem><asp:ListItem Value="2010">2010</asp:ListItem><asp:ListItem Value="2011">2011</asp:ListItem><asp:ListItem Value="2012">2012</asp:ListItem><asp:ListItem Value="2013">2013</asp:ListItem><asp:ListItem Value="2014">2014</asp:ListItem><asp:ListItem Value="2015">2015</asp:ListItem><asp:ListItem Value="2016">2016</asp:ListItem><asp:ListItem Value="2017">2017</asp:ListItem><asp:ListItem Value="2018">2018</asp:ListItem><asp:ListItem Value="2019">2019</asp:ListItem><asp:ListItem Value="2020">2020</asp:ListItem><asp:ListItem Value="2021">2021</asp:ListItem><asp:ListItem Value="2022">2022</asp:ListItem><asp:ListItem Value="2023">2023</asp:ListItem><asp:ListItem Value="2024">2024</asp:ListItem><asp:ListItem Value="2025">2025</asp:ListItem><asp:ListItem Value="2026">2026</asp:ListItem><asp:ListItem Value="2027">2027</asp:ListItem><asp:ListItem Value="2028">2028</asp:ListItem><asp:ListItem Value="2029">2029</asp:ListItem><asp:ListItem Value="2030">2030</asp:ListItem><asp:ListItem Value="2031">2031</asp:ListItem><asp:ListItem Value="2032">2032</asp:ListItem><asp:ListItem Value="2033">2033</asp:ListItem><asp:ListItem Value="2034">2034</asp:ListItem><asp:ListItem Value="2035">2035</asp:ListItem><asp:ListItem Value="2036">2036</asp:ListItem></asp:DropDownList>
<asp:Panel id="pnlNewScheduleID" runat="server"></asp:Panel>
<asp:TreeView id="TreeView1" runat="server" />
<asp:Panel id="pnlAccountTree" runat="server"></asp:Panel>
<asp:Panel id="Panel2" runat="server"></asp:Panel>
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
