<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.EL1" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/TimeExpense.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:ImageButton ID="cmdDummy" runat="server" AlternateText="Reload" />
<asp:LinkButton ID="lnkPreviousDay2" runat="server" Text="Previous day" />
<asp:LinkButton ID="lnkNextDay2" runat="server" Text="Next day" />
<asp:LinkButton ID="lnkToday2" runat="server" Text="Today" />
<asp:CheckBox ID="chkPaid" Text="Paid" runat="server" />
<asp:CheckBox ID="chkReimb" Text="Reimbursable" runat="server" />
<asp:CheckBox ID="chkSubmit" Text="Submit for approval" runat="server" />
<asp:LinkButton ID="lnkExpenseFilters" runat="server" Text="Expense list filters" />
<asp:Label ID="lblExpenseID" runat="server" />
<asp:TextBox ID="txtExpense" runat="server" />
<asp:Label ID="lblEmpProj2" runat="server" />
<asp:TextBox ID="txtEmpProj2" runat="server" />
<asp:Label ID="lblTEDate" Text="Expense date:" runat="server" />
Month: <asp:DropDownList ID="ddMonth2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
Day: <asp:DropDownList ID="ddDay2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
Year: <asp:DropDownList ID="ddYear2" runat="server"><asp:ListItem>1980</asp:ListItem><asp:ListItem>1981</asp:ListItem><asp:ListItem>1982</asp:ListItem><asp:ListItem>1983</asp:ListItem><asp:ListItem>1984</asp:ListItem><asp:ListItem>1985</asp:ListItem><asp:ListItem>1986</asp:ListItem><asp:ListItem>1987</asp:ListItem><asp:ListItem>1988</asp:ListItem><asp:ListItem>1989</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblELDescription" Text="Description:" runat="server" />
<asp:TextBox ID="txtELDescription" runat="server" />
<asp:Label ID="lblUnits" Text="Units:" runat="server" />
<asp:TextBox ID="txtUnits" runat="server" />
<asp:Label ID="lblCost" Text="Cost:" runat="server" />
<asp:TextBox ID="txtCost" runat="server" />
<asp:Label ID="lblmu" Text="Markup:" runat="server" />
<asp:TextBox ID="txtMU" runat="server" />
<asp:Label ID="lblchgAmt" Text="Amount:" runat="server" />
<asp:TextBox ID="txtchgAmt" runat="server" />
<asp:Label ID="lblELTax1" Text="Tax 1:" runat="server" />
<asp:TextBox ID="txtELTax1" runat="server" />
<asp:Label ID="lblELTax2" Text="Tax 2:" runat="server" />
<asp:TextBox ID="txtELTax2" runat="server" />
<asp:Label ID="lblELTax3" Text="Tax 3:" runat="server" />
<asp:TextBox ID="txtELTax3" runat="server" />
<asp:Label ID="lblProjectName" runat="server" />
<asp:TextBox ID="txtProjectName" runat="server" />
<asp:CheckBox ID="chkBillable" Text="Billable" runat="server" />
<asp:CheckBox ID="chkApproved" Text="Approved" runat="server" />
<asp:CheckBox ID="chkBillStatus" Text="Billed" runat="server" />
Memo: <asp:TextBox ID="txtELMemo" runat="server" TextMode="MultiLine" />
<asp:LinkButton ID="lnkEmpProj2Filters" runat="server" Text="Project/employee list filters" />
<asp:Label ID="Label1" runat="server" />
<asp:CheckBox ID="chkMatchByName" Text="Match by name" runat="server" />
<asp:Image ID="lstcmbEmp2" runat="server" AlternateText="Pick project from list" />
<asp:Image ID="lstExpense" runat="server" AlternateText="Pick expense from list" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:Label ID="lblCompany" runat="server" />
<asp:Image ID="ImgCover" runat="server" AlternateText="Click New or select an entry to edit it" />
<asp:LinkButton ID="lnkPrintEL" runat="server" Text="Print expense log" />
<asp:CheckBox ID="chkSubmitted" Text="Submitted only" runat="server" />
<asp:LinkButton ID="lnkSubmit" runat="server" Text="Submit" />
<asp:ImageButton ID="cmdSubmit" runat="server" AlternateText="Submit" />
<asp:LinkButton ID="lnkLastTen" runat="server" Text="Last entries" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:LinkButton ID="lnkCancelAll" runat="server" Text="Cancel" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:ImageButton ID="cmdCancelAll" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" />
<asp:LinkButton ID="lnkFind" runat="server" Text="Find" />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
<asp:CheckBox ID="chkFilters" Text="Filter the lists" runat="server" AutoPostBack="true" />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
Expense entry ID: <asp:TextBox ID="txtELID" runat="server" />
<asp:DataGrid ID="gridEL" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" AllowSorting="true" OnInit="gridEL_Init"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:TemplateColumn><HeaderTemplate><asp:CheckBox ID="chkSelectHeader" Text="Select all" runat="server" /></HeaderTemplate><ItemTemplate> <asp:CheckBox ID="chkSelected" runat="server" /></ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="ELID" HeaderText="Expense entry ID" SortExpression="ELID" /><asp:BoundColumn DataField="ELDate" HeaderText="Date" SortExpression="ELDate" /><asp:BoundColumn DataField="ProjectID" HeaderText="Project ID" SortExpression="ProjectID" /><asp:BoundColumn DataField="EmployeeID" HeaderText="Employee ID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="ExpID" HeaderText="Expense ID" SortExpression="ExpID" /><asp:BoundColumn DataField="ELUnits" HeaderText="Units" SortExpression="ELUnits" /><asp:BoundColumn DataField="ELCost" HeaderText="Cost" SortExpression="ELCost" /><asp:BoundColumn DataField="ELDescription" HeaderText="Description" SortExpression="ELDescription" /><asp:BoundColumn DataField="ELChgAmt" HeaderText="Amount" SortExpression="ELChgAmt" /><asp:BoundColumn DataField="ELBillable" HeaderText="Billable" SortExpression="ELBillable" /><asp:BoundColumn DataField="ELPosted" HeaderText="Approved" SortExpression="ELPosted" /><asp:BoundColumn DataField="ELBilled" HeaderText="Bill status" SortExpression="ELBilled" /><asp:BoundColumn DataField="ELMemoFlag" HeaderText="Memo" SortExpression="ELMemoFlag" /></Columns></asp:DataGrid>
<asp:LinkButton ID="lnkPreviousDay" runat="server" Text="Previous day" />
<asp:LinkButton ID="lnkNextDay" runat="server" Text="Next day" />
<asp:LinkButton ID="lnkToday" runat="server" Text="Today" />
<asp:LinkButton ID="LnkEmpProjFilters" runat="server" Text="Employee/project list filters" />
<asp:Label ID="lblRows" Text="Rows per page:" runat="server" />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList>
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Refresh" />
<asp:Label ID="lblViewBy" Text="View by:" runat="server" />
<asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true"><asp:ListItem>Employee</asp:ListItem><asp:ListItem>Project</asp:ListItem><asp:ListItem>Vendor</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblEmpProj" runat="server" />
<asp:TextBox ID="txtEmpProj" runat="server" />
<asp:Label ID="lblPeriod" Text="Period:" runat="server" />
<asp:DropDownList ID="cmbPeriod" runat="server"><asp:ListItem>Day</asp:ListItem><asp:ListItem>Week</asp:ListItem><asp:ListItem>Bi-Weekly</asp:ListItem><asp:ListItem>Month</asp:ListItem><asp:ListItem>Bi-Monthly</asp:ListItem><asp:ListItem>Semi-Monthly</asp:ListItem><asp:ListItem>Year</asp:ListItem><asp:ListItem>All</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblPeriodIncl" Text="Period includes:" runat="server" />
Month: <asp:DropDownList ID="ddMonth" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
Day: <asp:DropDownList ID="ddDay" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
Year: <asp:DropDownList ID="ddYear" runat="server"><asp:ListItem>1980</asp:ListItem><asp:ListItem>1981</asp:ListItem><asp:ListItem>1982</asp:ListItem><asp:ListItem>1983</asp:ListItem><asp:ListItem>1984</asp:ListItem><asp:ListItem>1985</asp:ListItem><asp:ListItem>1986</asp:ListItem><asp:ListItem>1987</asp:ListItem><asp:ListItem>1988</asp:ListItem><asp:ListItem>1989</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList>
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh" />
<asp:Image ID="lstcmbEmp1" runat="server" AlternateText="Pick employee, project or vendor from list" />
<asp:Panel ID="pnlSelection" runat="server"></asp:Panel>
<asp:TextBox ID="txtMsg" Text="No entries to show." runat="server" />
<asp:RadioButton ID="rViewBy" Text="Calendar sets the view date" runat="server" />
<asp:RadioButton ID="rViewBy2" Text="Calendar sets the entry date" runat="server" />
<asp:Calendar ID="Calendar1" runat="server" />
<asp:LinkButton ID="lnkTE" runat="server" Text="Time entry" />
<asp:Panel ID="pnlCalendar" runat="server"></asp:Panel>
<asp:HiddenField ID="txtDecPlaces" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
<input type="hidden" id="Hidden1" name="Hidden1" value="0" />
</form>
</body>
</html>
