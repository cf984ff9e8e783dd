<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Vendor_Vendor" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
<script src="../Script/People.js" type="text/javascript"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /><br />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" /><br />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /><br />
Find: <asp:TextBox ID="txtFind" runat="server" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:LinkButton ID="lnkClone" runat="server" Text="Clone" /><br />
<asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" /><br />
<asp:LinkButton ID="lnkGroup" runat="server" Text="Groups" /><br />
<asp:ImageButton ID="cmdGroup" runat="server" AlternateText="Groups" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:CheckBox ID="chk_Status" runat="server" AutoPostBack="True" Text="Active only" /><br />
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:Button ID="cmdFind" runat="server" Text="Find" /><br />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
<asp:Panel ID="Panel2" runat="server">
Mobile: <asp:TextBox ID="txtMobNo" runat="server" /><br />
<asp:Label ID="lblMobNo" runat="server" /><br />
<asp:Label ID="lblEmpRole" Text="Role:" runat="server" /> <asp:DropDownList ID="ddEmpRole" runat="server"><asp:ListItem>Default</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="lblSubmitTo" Text="Submit time to:" runat="server" /> <asp:DropDownList ID="ddSubmitTo" runat="server"><asp:ListItem>Specify</asp:ListItem><asp:ListItem>Client Manager</asp:ListItem><asp:ListItem>Project Manager</asp:ListItem><asp:ListItem>Employee Manager</asp:ListItem></asp:DropDownList><br />
Company: <asp:TextBox ID="txtCompany" runat="server" /><br />
<asp:CheckBox ID="chkWebUser" Text="Web user" runat="server" /><br />
<asp:Label ID="lblEmpDep" runat="server" /><br />
<asp:Label ID="lblEmpSecurity" Text="Security template:" runat="server" /> <asp:DropDownList ID="ddEmpSecurity" runat="server"><asp:ListItem>Default</asp:ListItem></asp:DropDownList><br />
Ext: <asp:TextBox ID="txtEmpExt" runat="server" /><br />
<asp:Label ID="lblEmpExt" runat="server" /><br />
<asp:Label ID="lblEmpMI" Text="Middle initial:" runat="server" /> <asp:TextBox ID="txtEmpMI" runat="server" /><br />
Tax ID / social security no.: <asp:TextBox ID="txtEmpSS" runat="server" /><br />
<asp:Label ID="lblEmpName" Text="Vendor Name:" runat="server" /> <asp:DropDownList ID="ddEmpName" runat="server"><asp:ListItem></asp:ListItem><asp:ListItem>Mr.</asp:ListItem><asp:ListItem>Mrs.</asp:ListItem><asp:ListItem>Ms.</asp:ListItem><asp:ListItem>Miss</asp:ListItem><asp:ListItem>Dr.</asp:ListItem></asp:DropDownList><br />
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
<asp:Label ID="lblEmpID" Text="Vendor ID:" runat="server" /> <asp:TextBox ID="txtEmpID" runat="server" /><br />
Street 2: <asp:TextBox ID="txtEmpstreet2" runat="server" /><br />
<asp:Label ID="lblEmpStreet2" runat="server" /><br />
<asp:RequiredFieldValidator ID="rfEmpID" runat="server" ControlToValidate="txtEmpID" ErrorMessage="*" /><br />
Title: <asp:TextBox ID="txtEmpTitle" runat="server" /><br />
<asp:Label ID="lblEmpTitle" runat="server" /><br />
</asp:Panel>
Date hired: <asp:DropDownList ID="ddHireDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddHireMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Date released: <asp:DropDownList ID="ddReleaseYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddReleaseDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddReleaseMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Date hired (year): <asp:DropDownList ID="ddHireYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label35" runat="server" /><br />
Overtime bill rate: <asp:TextBox ID="txtEmpBROT" runat="server" /><br />
<asp:DataGrid ID="gridEmp" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="EmployeeID" HeaderText="Vendor ID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EmpFName" HeaderText="First name" SortExpression="EmpFName" /><asp:BoundColumn DataField="EmpLName" HeaderText="Last name" SortExpression="EmpLName" /><asp:BoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" /></Columns></asp:DataGrid>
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
<asp:LinkButton ID="lnkCovertToEmp" runat="server" Text="Convert to employee" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="Label3" runat="server" /><br />
<asp:Label ID="Label24" runat="server" /><br />
<asp:Label ID="Label36" runat="server" /><br />
<asp:Panel ID="Panel3" runat="server">
Bill rate: <asp:TextBox ID="txtEmpBR" runat="server" /><br />
<asp:Label ID="Label37" runat="server" /><br />
<asp:Label ID="Label38" runat="server" /><br />
Cost rate: <asp:TextBox ID="txtEmpCR" runat="server" /><br />
<asp:Label ID="Label39" runat="server" /><br />
Overtime cost rate: <asp:TextBox ID="txtEmpCROT" runat="server" /><br />
<asp:Label ID="Label43" runat="server" /><br />
<asp:Label ID="Label54" runat="server" /><br />
<asp:Label ID="lblOverHeadMult" Text="Overhead multiplier:" runat="server" /> <asp:TextBox ID="txtOverHeadMult" runat="server" /><br />
<asp:Label ID="Label27" runat="server" /><br />
<asp:Label ID="Label28" runat="server" /><br />
</asp:Panel>
<asp:Label ID="Label64" runat="server" /><br />
<asp:Panel ID="Panel5" runat="server">
Next important date: <asp:DropDownList ID="ddNxtRemindYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddNxtRemindDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList><br />
Reminder date: <asp:DropDownList ID="ddRemindMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Next important date (month): <asp:DropDownList ID="ddNxtRemindMonth" runat="server"><asp:ListItem>MM</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList><br />
Reminder date (day, year): <asp:DropDownList ID="ddRemindDay" runat="server"><asp:ListItem>DD</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList> <asp:DropDownList ID="ddRemindYear" runat="server"><asp:ListItem>YYYY</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="Label65" runat="server" /><br />
<asp:Label ID="Label66" runat="server" /><br />
<asp:CheckBox ID="chkEmpRemind" Text="Show the reminder at login" runat="server" /><br />
<asp:Label ID="Label69" runat="server" /><br />
<asp:Label ID="Label70" runat="server" /><br />
Contact: <asp:TextBox ID="txtEmpDetFName" runat="server" /><br />
<asp:Label ID="Label71" runat="server" /><br />
Relationship: <asp:TextBox ID="txtEmpRelation" runat="server" /><br />
<asp:Label ID="Label72" runat="server" /><br />
Contact phone: <asp:TextBox ID="txtEmpPh" runat="server" /><br />
<asp:Label ID="Label80" runat="server" /><br />
<asp:Label ID="Label81" runat="server" /><br />
<asp:Label ID="lblEmpOther5" Text="Custom 5:" runat="server" /> <asp:TextBox ID="txtEmpOther5" runat="server" /><br />
<asp:Label ID="lblEmpOther4" Text="Custom 4:" runat="server" /> <asp:TextBox ID="txtEmpOther4" runat="server" /><br />
<asp:Label ID="lblEmpOther3" Text="Custom 3:" runat="server" /> <asp:TextBox ID="txtEmpOther3" runat="server" /><br />
<asp:CheckBox ID="chkEmpDate" Text="Reminder on" runat="server" /><br />
Reminder message: <asp:TextBox ID="txtEmpRemindMess" runat="server" /><br />
</asp:Panel>
<asp:Panel ID="btnEmpRate" runat="server"> Rates </asp:Panel>
<asp:Panel ID="btnEmpDetail" runat="server"> Details </asp:Panel>
<asp:Panel ID="btnEmpGeneral" runat="server"> General </asp:Panel>
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:HiddenField ID="Hidden3" runat="server" Value="0" />
<asp:HiddenField ID="txtDecPlaces" runat="server" /><br />
</form>
</body>
</html>
