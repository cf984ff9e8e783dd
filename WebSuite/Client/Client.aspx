<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Client" %>
<html>
<head runat="server" id="Head1"><title id="title1" runat="server"></title>
<script src="../Script/General.js" type="text/javascript"></script>
<script src="../Script/People.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:Panel ID="ClientGeneral" runat="server">
<asp:CheckBox ID="chkAutoAdd" Text="Auto Add New Project" runat="server" AutoPostBack="True" /><br />
Street: <asp:TextBox ID="txtCliSt" runat="server" /><br />
<asp:Label ID="lblStreet" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label9" runat="server" /><br />
<asp:Label ID="lblMemo" Text="Memo:" runat="server" /> <asp:TextBox ID="txtCliMemo" runat="server" /><br />
<asp:Label ID="lblClientOther1" Text="Custom 1:" runat="server" /> <asp:TextBox ID="txtOther1" runat="server" /><br />
E-mail: <asp:TextBox ID="txtCliEmail" runat="server" /><br />
Country: <asp:TextBox ID="txtCliCountry" runat="server" /><br />
<asp:Label ID="lblClientState" Text="State:" runat="server" /> <asp:TextBox ID="txtCliState" runat="server" /><br />
<asp:Label ID="lblCompany" Text="Company:" runat="server" /> <asp:TextBox ID="txtCliCo" runat="server" /><br />
<asp:Label ID="Label17" Text="Client Manager:" runat="server" /> <asp:TextBox ID="txtcClientManager" runat="server" /><br />
<asp:Image ID="imgListCli" AlternateText="Choose the client manager from a list" runat="server" /><br />
<asp:Label ID="lblClient" Text="Client ID:" runat="server" /> <asp:TextBox ID="txtCliID" runat="server" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:Label ID="Label8" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:Label ID="lblClientOther2" Text="Custom 2:" runat="server" /> <asp:TextBox ID="txtOther2" runat="server" /><br />
Web site: <asp:TextBox ID="txtCliWeb" runat="server" /><br />
Phone: <asp:TextBox ID="txtCliPhone" runat="server" /><br />
City: <asp:TextBox ID="txtCliCity" runat="server" /><br />
<asp:Panel ID="pnlAddNewProj" runat="server"></asp:Panel>
<asp:Label ID="Label3" runat="server" /><br />
<asp:Label ID="Label14" runat="server" /><br />
New project code: <asp:TextBox ID="txtProjCode" runat="server" /><br />
Copy from project: <asp:TextBox ID="txtcProjectID" runat="server" /><br />
<asp:Image ID="ImgListCliProj" AlternateText="Choose the project to copy from a list" runat="server" /><br />
<asp:Label ID="Label5" Text="New project phase:" runat="server" /> <asp:TextBox ID="txtProjPhase" runat="server" /><br />
<asp:Label ID="lblClientZip" Text="Zip:" runat="server" /> <asp:TextBox ID="txtCliZip" runat="server" /><br />
<asp:Label ID="Label10" Text="Fax:" runat="server" /> <asp:TextBox ID="txtCliFax" runat="server" /><br />
<asp:Label ID="Label12" Text="Federal ID:" runat="server" /> <asp:TextBox ID="txtCliFedId" runat="server" /><br />
<asp:Label ID="Label16" Text="Status:" runat="server" /> <asp:DropDownList ID="cmbClientStatus" runat="server"><asp:ListItem>Active</asp:ListItem><asp:ListItem>InActive</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label6" Text="Client Since:" runat="server" /> <asp:DropDownList ID="cmbDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="cmbMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="cmbYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList><br />
Street 2: <asp:TextBox ID="txtStreet2" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
</asp:Panel>
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /><br />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" /><br />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" /><br />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /><br />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /><br />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" /><br />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /><br />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" /><br />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /><br />
<asp:Button ID="cmdFind" runat="server" Text="Find" /><br />
Find: <asp:TextBox ID="txtFind" runat="server" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:LinkButton ID="lnkClone" runat="server" Text="Clone" /><br />
<asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" /><br />
<asp:LinkButton ID="lnkGroup" runat="server" Text="Groups" /><br />
<asp:CheckBox ID="chkFilters" Text="Use my filters in lists" runat="server" /><br />
<asp:DataGrid ID="gridClient" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="ClientID" HeaderText="Client ID" SortExpression="ClientID" /><asp:BoundColumn DataField="ClientCompany" HeaderText="Company" SortExpression="ClientCompany" /><asp:BoundColumn DataField="ClientFName" HeaderText="First name" SortExpression="ClientFName" /><asp:BoundColumn DataField="ClientLName" HeaderText="Last name" SortExpression="ClientLName" /><asp:BoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" /></Columns></asp:DataGrid>
<asp:Panel ID="btnAccount" runat="server"> Account </asp:Panel>
<asp:Panel ID="btnOther" runat="server"> Other </asp:Panel>
<asp:Panel ID="btnGeneral" runat="server"> General </asp:Panel>
<asp:LinkButton ID="lnkClientHistory" runat="server" Text="Client history" /><br />
<asp:ImageButton ID="cmdGroup" runat="server" AlternateText="Groups" /><br />
<asp:Label ID="Label2" Text="Rows per page:" runat="server" /> <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:ImageButton ID="cmdContact" runat="server" AlternateText="Contacts" /><br />
<asp:LinkButton ID="LnkContact" runat="server" Text="Contacts" /><br />
<asp:CheckBox ID="chk_Status" runat="server" AutoPostBack="True" Text="Active only" /><br />
<asp:Panel ID="ClientAccounts" runat="server">
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
Total owed: <asp:TextBox ID="lblTotalAmtOwed" runat="server" /><br />
<asp:Label ID="Label33" runat="server" /><br />
Total paid: <asp:TextBox ID="lblTotAmtPaid" runat="server" /><br />
<asp:Label ID="Label32" runat="server" /><br />
Retainer paid: <asp:TextBox ID="lblRetainerPaid" runat="server" /><br />
<asp:Label ID="Label31" runat="server" /><br />
Total billed: <asp:TextBox ID="lblTotAmtBilled" runat="server" /><br />
<asp:Label ID="Label30" runat="server" /><br />
Total billable: <asp:TextBox ID="lblTotAmtBillable" runat="server" /><br />
<asp:Label ID="Label34" runat="server" /><br />
Total expense billable: <asp:TextBox ID="lblTotExpBillAmt" runat="server" /><br />
<asp:Label ID="Label29" runat="server" /><br />
Total labor billable: <asp:TextBox ID="lblTotLbrBillAmt" runat="server" /><br />
<asp:Label ID="Label28" runat="server" /><br />
Extra labor billable: <asp:TextBox ID="lblExtraLaborAmt" runat="server" /><br />
<asp:Label ID="Label27" runat="server" /><br />
Net labor billable: <asp:TextBox ID="lblNetLaborBillAmt" runat="server" /><br />
<asp:Label ID="Label26" runat="server" /><br />
Hours: <asp:TextBox ID="lblTEHours" runat="server" /><br />
<asp:Label ID="Label25" runat="server" /><br />
Actual hours: <asp:TextBox ID="lblaHours" runat="server" /><br />
<asp:Label ID="Label24" runat="server" /><br />
<asp:Label ID="Label23" Text="Total cost:" runat="server" /> <asp:TextBox ID="lblTotalCost" runat="server" /><br />
Total expense cost: <asp:TextBox ID="lblTotExpCostAmt" runat="server" /><br />
Reimbursable expense cost: <asp:TextBox ID="lblReimbExpCost" runat="server" /><br />
Non-reimbursable expense cost: <asp:TextBox ID="lblNonReimbExpCost" runat="server" /><br />
Total labor cost: <asp:TextBox ID="lblTotLbrCostAmt" runat="server" /><br />
Extra labor cost: <asp:TextBox ID="lblExtraLaborCost" runat="server" /><br />
Net labor cost: <asp:TextBox ID="lblNetLaborCost" runat="server" /><br />
<asp:Label ID="Label22" runat="server" /><br />
<asp:Label ID="Label21" runat="server" /><br />
<asp:Label ID="Label46" runat="server" /><br />
<asp:Label ID="Label47" runat="server" /><br />
<asp:Label ID="Label48" runat="server" /><br />
<asp:Label ID="Label49" runat="server" /><br />
<asp:ImageButton ID="btnRefresh" runat="server" AlternateText="Refresh totals" /><br />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh totals" /><br />
<asp:ImageButton ID="btnPrint" runat="server" AlternateText="Print account summary" /><br />
<asp:LinkButton ID="Linkbutton1" runat="server" Text="Print account summary" /><br />
<asp:Label ID="Label50" Text="Retainer available:" runat="server" /> <asp:TextBox ID="lblRetainerAvail" runat="server" /><br />
<asp:Label ID="Label55" Text="Net billed:" runat="server" /> <asp:TextBox ID="lblNetAmtBilled" runat="server" /><br />
</asp:Panel>
<asp:Label ID="Label13" runat="server" /><br />
<asp:Panel ID="ClientDetails" runat="server">
<asp:Label ID="Label19" Text="Currency:" runat="server" /> <asp:DropDownList ID="ddClientCurrency" runat="server" /><br />
<asp:Label ID="Label20" runat="server" /><br />
<asp:Label ID="Label35" runat="server" /><br />
<asp:Label ID="Label51" runat="server" /><br />
<asp:Label ID="Label36" runat="server" /><br />
<asp:Label ID="Label37" Text="Main contact first name:" runat="server" /> <asp:TextBox ID="txtFName" runat="server" /><br />
<asp:Label ID="Label38" Text="Middle initial:" runat="server" /> <asp:TextBox ID="txtMI" runat="server" /><br />
<asp:Label ID="Label39" Text="Last name:" runat="server" /> <asp:TextBox ID="txtLastName" runat="server" /><br />
Main contact phone: <asp:TextBox ID="txtPhone" runat="server" /><br />
<asp:Label ID="Label40" runat="server" /><br />
<asp:Label ID="Label41" Text="Ext:" runat="server" /> <asp:TextBox ID="txtExt" runat="server" /><br />
<asp:Label ID="Label42" Text="Fax:" runat="server" /> <asp:TextBox ID="txtFax" runat="server" /><br />
<asp:Label ID="Label43" runat="server" /><br />
<asp:Label ID="Label54" runat="server" /><br />
<asp:Label ID="lblClientMST" Text="Main service tax:" runat="server" /> <asp:TextBox ID="MainServiceTax" runat="server" /><br />
<asp:Label ID="lblClientMET" Text="Main expense tax:" runat="server" /> <asp:TextBox ID="MainExpenseTax" runat="server" /><br />
<asp:Label ID="Label44" runat="server" /><br />
<asp:Label ID="Label53" runat="server" /><br />
<asp:Label ID="Label45" runat="server" /><br />
<asp:Label ID="Label52" runat="server" /><br />
<asp:Label ID="lblClientOther3" Text="Custom 3:" runat="server" /> <asp:TextBox ID="txtOther3" runat="server" /><br />
<asp:Label ID="lblClientOther4" Text="Custom 4:" runat="server" /> <asp:TextBox ID="txtOther4" runat="server" /><br />
<asp:Label ID="lblClientOther5" Text="Custom 5:" runat="server" /> <asp:TextBox ID="txtOther5" runat="server" /><br />
<asp:CheckBox ID="chkEmailInvoice" Text="E-mail invoices" runat="server" /><br />
<asp:CheckBox ID="chkJointInvoice" Text="Default to Joint Invoice" runat="server" /><br />
Terms: <asp:DropDownList ID="ddClientTerm" runat="server" /><br />
Salutation: <asp:DropDownList ID="ddClientSalute" runat="server"><asp:ListItem></asp:ListItem><asp:ListItem>Mr.</asp:ListItem><asp:ListItem>Mrs.</asp:ListItem><asp:ListItem>Ms.</asp:ListItem><asp:ListItem>Miss</asp:ListItem><asp:ListItem>Dr.</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label56" Text="Mobile:" runat="server" /> <asp:TextBox ID="txtMobile" runat="server" /><br />
<asp:CheckBox ID="chkTaxExempted" Text="Tax exempt" runat="server" /><br />
<asp:Label ID="Label15" Text="Message on invoice:" runat="server" /> <asp:TextBox ID="txtMsgOnInvoice" runat="server" /><br />
<asp:Label ID="Label57" runat="server" /><br />
<asp:Label ID="Label58" runat="server" /><br />
</asp:Panel>
<asp:HiddenField ID="txtDecPlaces" runat="server" /><input type="hidden" id="Hidden1" name="Hidden1" value="0" /><input type="hidden" id="Hidden2" name="Hidden2" value="0" /><input type="hidden" id="Hidden3" name="Hidden3" value="0" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
