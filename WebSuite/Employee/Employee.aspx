<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Employee_Employee" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
<script src="../Script/People.js" type="text/javascript"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:Label ID="Label40" runat="server" /><br />
<asp:Label ID="Label42" runat="server" /><br />
Bank account no.: <asp:TextBox ID="txtEmpAccNo" runat="server" /><br />
<asp:Label ID="Label43" runat="server" /><br />
<asp:Label ID="Label54" runat="server" /><br />
<asp:CheckBox ID="chkEmpAutoDep" Text="Automatic deposit" runat="server" /><br />
<asp:Label ID="lblOverHeadMult" Text="Overhead multiplier:" runat="server" /> <asp:TextBox ID="txtOverHeadMult" runat="server" /><br />
<asp:Label ID="Label27" runat="server" /><br />
<asp:Label ID="Label28" runat="server" /><br />
Pay period: <asp:DropDownList ID="txtEmpPayPeriod" runat="server"><asp:ListItem></asp:ListItem><asp:ListItem>Weekly</asp:ListItem><asp:ListItem>Bi-Weekly</asp:ListItem><asp:ListItem>Semi-Monthly</asp:ListItem><asp:ListItem>Monthly</asp:ListItem></asp:DropDownList><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="Label29" runat="server" /><br />
<asp:Label ID="Label30" runat="server" /><br />
<asp:Panel ID="Panel4" runat="server">
State unemployment insurance: <asp:TextBox ID="txtStateUnemp" runat="server" /><br />
Local filing status: <asp:TextBox ID="txtEmpLocalStatus" runat="server" /><br />
State filing status: <asp:TextBox ID="txtEmpStateStatus" runat="server" /><br />
Federal filing status: <asp:TextBox ID="txtEmpFedStatus" runat="server" /><br />
Local W-2 ID: <asp:TextBox ID="txtEmpLocalW2" runat="server" /><br />
State withholding: <asp:TextBox ID="txtStateWith" runat="server" /><br />
State W-2 ID: <asp:TextBox ID="txtEmpStateW2" runat="server" /><br />
State disability insurance: <asp:TextBox ID="txtEmpStateDI" runat="server" /><br />
<asp:Label ID="Label31" runat="server" /><br />
Local allowances: <asp:TextBox ID="txtEmpLocalAllow" runat="server" /><br />
<asp:Label ID="Label32" runat="server" /><br />
<asp:Label ID="Label33" runat="server" /><br />
<asp:Label ID="Label34" runat="server" /><br />
<asp:Label ID="Label41" runat="server" /><br />
<asp:Label ID="Label44" runat="server" /><br />
State extra withholding: <asp:TextBox ID="txtEmpStateExtra" runat="server" /><br />
<asp:CheckBox ID="chkEmpPension" Text="Pension" runat="server" /><br />
<asp:CheckBox ID="chkEmpSocSec" Text="Social security" runat="server" /><br />
<asp:CheckBox ID="chkEmpMedicare" Text="Medicare" runat="server" /><br />
<asp:CheckBox ID="chkEmpIncTax" Text="Federal income tax" runat="server" /><br />
<asp:CheckBox ID="chkEmpFuta" Text="FUTA" runat="server" /><br />
<asp:Label ID="Label45" runat="server" /><br />
<asp:Label ID="Label46" runat="server" /><br />
Pay item for state disability: <asp:TextBox ID="txtEmpStateDis" runat="server" /><br />
Pay item for state unemployment: <asp:TextBox ID="txtEmpStateUnemp" runat="server" /><br />
<asp:Label ID="Label47" runat="server" /><br />
State misc.: <asp:TextBox ID="txtEmpStateMisc" runat="server" /><br />
<asp:Label ID="Label48" runat="server" /><br />
Pay item for state withholding: <asp:TextBox ID="txtEmpStateWith" runat="server" /><br />
Federal allowances: <asp:TextBox ID="txtEmpFedAllow" runat="server" /><br />
<asp:Label ID="Label49" runat="server" /><br />
<asp:Label ID="Label50" runat="server" /><br />
<asp:Label ID="Label52" runat="server" /><br />
<asp:Label ID="Label53" runat="server" /><br />
<asp:Label ID="Label55" runat="server" /><br />
<asp:Label ID="Label56" runat="server" /><br />
<asp:Label ID="Label57" runat="server" /><br />
<asp:Label ID="Label58" runat="server" /><br />
<asp:Label ID="Label59" runat="server" /><br />
<asp:Label ID="Label60" runat="server" /><br />
<asp:Label ID="Label61" runat="server" /><br />
Federal extra withholding: <asp:TextBox ID="txtEmpFedExtra" runat="server" /><br />
<asp:Label ID="Label62" runat="server" /><br />
<asp:Label ID="Label63" runat="server" /><br />
State allowances: <asp:TextBox ID="txtEmpStateAllow" runat="server" /><br />
<asp:CheckBox ID="chkEmpDeffered" Text="Deferred compensation" runat="server" /><br />
</asp:Panel>
<asp:Label ID="Label64" runat="server" /><br />
Next important date: <asp:DropDownList ID="ddNxtRemindYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddNxtRemindDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList><br />
Reminder date: <asp:DropDownList ID="ddRemindMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Next important date (month): <asp:DropDownList ID="ddNxtRemindMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Reminder date (day, year): <asp:DropDownList ID="ddRemindDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddRemindYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label65" runat="server" /><br />
<asp:Label ID="Label66" runat="server" /><br />
<asp:CheckBox ID="chkEmpRemind" Text="Show the reminder at login" runat="server" /><br />
<asp:Label ID="Label67" runat="server" /><br />
Vacation hours: <asp:TextBox ID="txtEmpVacc" runat="server" /><br />
<asp:Label ID="lblEmpOtherHour2" Text="Other hours 2:" runat="server" /> <asp:TextBox ID="txtEmpOthHour2" runat="server" /><br />
<asp:Label ID="Label68" runat="server" /><br />
<asp:Label ID="Label69" runat="server" /><br />
<asp:Label ID="Label70" runat="server" /><br />
Emergency contact: <asp:TextBox ID="txtEmpDetFName" runat="server" /><br />
<asp:Label ID="Label71" runat="server" /><br />
Relationship: <asp:TextBox ID="txtEmpRelation" runat="server" /><br />
<asp:Label ID="Label72" runat="server" /><br />
Contact phone: <asp:TextBox ID="txtEmpPh" runat="server" /><br />
<asp:Label ID="lblEmpOtherHour1" Text="Other hours 1:" runat="server" /> <asp:TextBox ID="txtEmpOthHour1" runat="server" /><br />
<asp:Label ID="Label73" runat="server" /><br />
<asp:Label ID="Label74" runat="server" /><br />
Holiday hours: <asp:TextBox ID="txtEmpHol" runat="server" /><br />
<asp:Label ID="Label75" runat="server" /><br />
<asp:DataGrid ID="gridEmp" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="EmployeeID" HeaderText="Employee ID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EmpFName" HeaderText="First name" SortExpression="EmpFName" /><asp:BoundColumn DataField="EmpLName" HeaderText="Last name" SortExpression="EmpLName" /><asp:BoundColumn DataField="EmpDepartment" HeaderText="Department" SortExpression="EmpDepartment" /><asp:BoundColumn DataField="EmpTitle" HeaderText="Title" SortExpression="EmpTitle" /><asp:BoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" /></Columns></asp:DataGrid>
<asp:HiddenField ID="Hidden3" runat="server" Value="0" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /><br />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /><br />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" /><br />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /><br />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /><br />
Find: <asp:TextBox ID="txtFind" runat="server" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" /><br />
<asp:ImageButton ID="cmdGroup" runat="server" AlternateText="Groups" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:CheckBox ID="chk_Status" runat="server" AutoPostBack="True" Text="Active only" /><br />
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:Button ID="cmdFind" runat="server" Text="Find" /><br />
<asp:CheckBox ID="chkFilters" Text="Use my filters in lists" runat="server" /><br />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /><br />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" /><br />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" /><br />
<asp:LinkButton ID="lnkClone" runat="server" Text="Clone" /><br />
<asp:LinkButton ID="lnkGroup" runat="server" Text="Groups" /><br />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
<asp:Panel ID="Panel2" runat="server">
Mobile: <asp:TextBox ID="txtMobNo" runat="server" /><br />
<asp:Label ID="lblMobNo" runat="server" /><br />
<asp:Label ID="lblEmpRole" Text="Role:" runat="server" /> <asp:DropDownList ID="ddEmpRole" runat="server"><asp:ListItem>Default</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="lblSubmitTo" Text="Submit time to:" runat="server" /> <asp:DropDownList ID="ddSubmitTo" runat="server"><asp:ListItem>Specify</asp:ListItem><asp:ListItem>Client Manager</asp:ListItem><asp:ListItem>Project Manager</asp:ListItem><asp:ListItem>Employee Manager</asp:ListItem></asp:DropDownList><br />
Manager: <asp:TextBox ID="txtMangr" runat="server" /><br />
Department: <asp:TextBox ID="txtEmpDept" runat="server" /><br />
<asp:CheckBox ID="chkWebUser" Text="Web user" runat="server" /><br />
Title: <asp:TextBox ID="txtEmpTitle" runat="server" /><br />
<asp:Label ID="lblEmpTitle" runat="server" /><br />
<asp:Label ID="lblEmpDep" runat="server" /><br />
<asp:Label ID="lblEmpSecurity" Text="Security template:" runat="server" /> <asp:DropDownList ID="ddEmpSecurity" runat="server"><asp:ListItem>Default</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="lblEmpManager" runat="server" /><br />
Ext: <asp:TextBox ID="txtEmpExt" runat="server" /><br />
<asp:Label ID="lblEmpExt" runat="server" /><br />
<asp:Label ID="lblEmpMI" Text="Middle initial:" runat="server" /> <asp:TextBox ID="txtEmpMI" runat="server" /><br />
Social security no.: <asp:TextBox ID="txtEmpSS" runat="server" /><br />
<asp:Label ID="lblEmpName" Text="Employee Name:" runat="server" /> <asp:DropDownList ID="ddEmpSalute" runat="server"><asp:ListItem></asp:ListItem><asp:ListItem>Mr.</asp:ListItem><asp:ListItem>Mrs.</asp:ListItem><asp:ListItem>Ms.</asp:ListItem><asp:ListItem>Miss</asp:ListItem><asp:ListItem>Dr.</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="lblEmpSS" runat="server" /><br />
Last name: <asp:TextBox ID="txtEmpLName" runat="server" /><br />
<asp:Label ID="lblEmpLName" runat="server" /><br />
Status: <asp:DropDownList ID="ddEmpStatus" runat="server"><asp:ListItem>Active</asp:ListItem><asp:ListItem>Inactive</asp:ListItem><asp:ListItem>Terminated</asp:ListItem></asp:DropDownList><br />
First name: <asp:TextBox ID="txtEmpFName" runat="server" /><br />
<asp:Label ID="lblEmpFName" runat="server" /><br />
City: <asp:TextBox ID="txtEmpCity" runat="server" /><br />
<asp:Label ID="lblEmpCity" runat="server" /><br />
<asp:Label ID="lblEmpState" Text="State:" runat="server" /> <asp:TextBox ID="txtEmpState" runat="server" /><br />
<asp:Label ID="lblEmpZip" Text="Zip:" runat="server" /> <asp:TextBox ID="txtEmpZip" runat="server" /><br />
<asp:Label ID="lblEmpCountry" Text="Country:" runat="server" /> <asp:TextBox ID="txtEmpCountry" runat="server" /><br />
<asp:Label ID="lblEmpPhone" Text="Phone:" runat="server" /> <asp:TextBox ID="txtEmpPhone" runat="server" /><br />
<asp:Label ID="lblEmpFax" Text="Fax:" runat="server" /> <asp:TextBox ID="txtEmpFax" runat="server" /><br />
<asp:Label ID="lblEmpEmail" Text="E-mail:" runat="server" /> <asp:TextBox ID="txtEmpEmail" runat="server" /><br />
<asp:Label ID="lblEmpOther1" Text="Custom 1:" runat="server" /> <asp:TextBox ID="txtEmpOther1" runat="server" /><br />
<asp:Label ID="lblEmpOther2" Text="Custom 2:" runat="server" /> <asp:TextBox ID="txtEmpOther2" runat="server" /><br />
<asp:Label ID="lblEmpStatus" runat="server" /><br />
<asp:CheckBox ID="chkEmpBQUser" Text="Desktop user" runat="server" /><br />
Street: <asp:TextBox ID="txtEmpStreet" runat="server" /><br />
<asp:Label ID="lblEmpStreet" runat="server" /><br />
<asp:Label ID="lblEmpID" Text="Employee ID:" runat="server" /> <asp:TextBox ID="txtEmpID" runat="server" /><br />
Street 2: <asp:TextBox ID="txtEmpstreet2" runat="server" /><br />
<asp:Label ID="lblEmpStreet2" runat="server" /><br />
Memo: <asp:TextBox ID="txtEmpMemo" runat="server" /><br />
<asp:Label ID="lblMemo" runat="server" /><br />
<asp:RequiredFieldValidator ID="rfEmpID" runat="server" ControlToValidate="txtEmpID" ErrorMessage="*" /><br />
<asp:Image ID="imgList" AlternateText="Choose the manager from a list" runat="server" /><br />
</asp:Panel>
<asp:Panel ID="btnEmpRate" runat="server"> Rates and allowances </asp:Panel>
<asp:Panel ID="btnEmpDetail" runat="server"> Details </asp:Panel>
<asp:Panel ID="btnEmpGeneral" runat="server"> General </asp:Panel>
<asp:Panel ID="btnEmpTax" runat="server"> Pay and tax </asp:Panel>
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:Label ID="Label26" runat="server" /><br />
Cafeteria plan %: <asp:TextBox ID="txtEmpCafPerc" runat="server" /><br />
Dental %: <asp:TextBox ID="txtEmpDentalPerc" runat="server" /><br />
<asp:Label ID="Label25" runat="server" /><br />
Other deduction 2 amount: <asp:TextBox ID="txtEmpDedAmt2Amt" runat="server" /><br />
Other deduction 1 amount: <asp:TextBox ID="txtEmpDedAmt1Amt" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
Date hired: <asp:DropDownList ID="ddHireDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddHireMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Date released: <asp:DropDownList ID="ddReleaseYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddReleaseDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddReleaseMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Date of last raise: <asp:DropDownList ID="ddRaiseYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddRaiseday" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddRaiseMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Date hired (year): <asp:DropDownList ID="ddHireYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label23" runat="server" /><br />
Bank routing no.: <asp:TextBox ID="txtEmpBankRoute" runat="server" /><br />
<asp:Label ID="Label22" runat="server" /><br />
Salary: <asp:TextBox ID="txtEmpPayAmt" runat="server" /><br />
<asp:Label ID="Label20" runat="server" /><br />
<asp:Label ID="Label35" runat="server" /><br />
<asp:Label ID="Label19" runat="server" /><br />
<asp:Label ID="lblEmpDedAmt2" Text="Other deduction 2:" runat="server" /> <asp:TextBox ID="txtEmpDedAmt2Perc" runat="server" /><br />
Cafeteria plan amount: <asp:TextBox ID="txtEmpCafAmt" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
Deferred payment %: <asp:TextBox ID="txtEmpDeferPerc" runat="server" /><br />
Deferred payment amount: <asp:TextBox ID="txtEmpDeferAmt" runat="server" /><br />
Vision %: <asp:TextBox ID="txtEmpVisionPerc" runat="server" /><br />
Vision amount: <asp:TextBox ID="txtEmpVisionAmt" runat="server" /><br />
<asp:Label ID="Label17" runat="server" /><br />
<asp:Label ID="Label16" runat="server" /><br />
<asp:Label ID="Label15" runat="server" /><br />
<asp:Label ID="lblEmpPension" Text="Pension:" runat="server" /> <asp:TextBox ID="txtEmpPensPerc" runat="server" /><br />
Pension amount: <asp:TextBox ID="txtEmpPensAmt" runat="server" /><br />
<asp:Label ID="Label13" runat="server" /><br />
<asp:Label ID="lblEmpDedAmt1" Text="Other deduction 1:" runat="server" /> <asp:TextBox ID="txtEmpDedAmt1Perc" runat="server" /><br />
Medical amount: <asp:TextBox ID="txtEmpMedAmt" runat="server" /><br />
Medical %: <asp:TextBox ID="txtEmpMedPerc" runat="server" /><br />
Overtime bill rate: <asp:TextBox ID="txtEmpBROT" runat="server" /><br />
<asp:Label ID="Label11" runat="server" /><br />
<asp:Label ID="Label10" runat="server" /><br />
<asp:Label ID="Label9" runat="server" /><br />
<asp:Label ID="Label8" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:Label ID="Label3" runat="server" /><br />
<asp:Label ID="Label14" runat="server" /><br />
<asp:Label ID="Label24" runat="server" /><br />
<asp:Label ID="Label51" runat="server" /><br />
<asp:Label ID="Label36" runat="server" /><br />
Bill rate: <asp:TextBox ID="txtEmpBR" runat="server" /><br />
<asp:Label ID="Label37" runat="server" /><br />
Dental amount: <asp:TextBox ID="txtEmpDentalAmt" runat="server" /><br />
<asp:Label ID="Label38" runat="server" /><br />
Cost rate: <asp:TextBox ID="txtEmpCR" runat="server" /><br />
<asp:Label ID="Label39" runat="server" /><br />
Overtime cost rate: <asp:TextBox ID="txtEmpCROT" runat="server" /><br />
Sick hours: <asp:TextBox ID="txtEmpSick" runat="server" /><br />
<asp:Label ID="Label76" runat="server" /><br />
<asp:Label ID="Label77" runat="server" /><br />
<asp:Label ID="Label78" runat="server" /><br />
Standard hours per day: <asp:TextBox ID="txtEmpPerDay" runat="server" /><br />
<asp:Label ID="Label79" runat="server" /><br />
Standard hours per week: <asp:TextBox ID="txtEmpPerWeek" runat="server" /><br />
<asp:Label ID="Label80" runat="server" /><br />
<asp:Label ID="Label81" runat="server" /><br />
<asp:Label ID="lblEmpOther5" Text="Custom 5:" runat="server" /> <asp:TextBox ID="txtEmpOther5" runat="server" /><br />
<asp:Label ID="lblEmpOther4" Text="Custom 4:" runat="server" /> <asp:TextBox ID="txtEmpOther4" runat="server" /><br />
<asp:Label ID="lblEmpOther3" Text="Custom 3:" runat="server" /> <asp:TextBox ID="txtEmpOther3" runat="server" /><br />
<asp:CheckBox ID="chkEmpDate" Text="Reminder on" runat="server" /><br />
<asp:CheckBox ID="chkEmpAutoOvertime" Text="Automatic overtime" runat="server" /><br />
Reminder message: <asp:TextBox ID="txtEmpRemindMess" runat="server" /><br />
<asp:Label ID="lblCTHrs" Text="Comp time hours:" runat="server" /> <asp:TextBox ID="txtCTHrs" runat="server" /><br />
<asp:Label ID="lblCTFrequency" Text="Comp time frequency:" runat="server" /> <asp:DropDownList ID="ddCTFreq" runat="server"><asp:ListItem Value="DAILY">Daily</asp:ListItem><asp:ListItem Value="WEEKLY">Weekly</asp:ListItem><asp:ListItem Value="BIWEEKLY">BiWeekly</asp:ListItem><asp:ListItem Value="SEMIMONTHLY">SemiMonthly</asp:ListItem><asp:ListItem Value="MONTHLY">Monthly</asp:ListItem><asp:ListItem Value="YEARLY">Yearly</asp:ListItem></asp:DropDownList><br />
<asp:Panel ID="Panel5" runat="server"></asp:Panel>
<asp:HiddenField ID="txtDecPlaces" runat="server" /><br />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
