<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.TC2" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/TimeExpense.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblTETax2" Text="Tax 2:" runat="server" />
<asp:TextBox ID="txtTETax2" runat="server" />
<asp:Label ID="lblTETax3" Text="Tax 3:" runat="server" />
<asp:TextBox ID="txtTETax3" runat="server" />
<asp:Label ID="lblProjectName" runat="server" />
<asp:TextBox ID="txtProjectName" runat="server" />
<asp:Image ID="lstActivity" runat="server" AlternateText="Pick activity from list" />
<asp:CheckBox ID="chkBillable" Text="Billable" runat="server" />
<asp:CheckBox ID="chkApproved" Text="Approved" runat="server" />
<asp:CheckBox ID="chkOT" Text="Overtime" runat="server" />
<asp:CheckBox ID="chkXtra" Text="Extra work" runat="server" />
<asp:CheckBox ID="chkComp" Text="Comp time" runat="server" />
<asp:CheckBox ID="chkBillStatus" Text="Billed" runat="server" />
Memo: <asp:TextBox ID="txtTEMemo" runat="server" TextMode="MultiLine" />
<asp:LinkButton ID="lnkEmpProj2Filters" runat="server" Text="Project/employee list filters" />
<asp:Label ID="Label3" runat="server" />
<asp:CheckBox ID="chkFlag1" runat="server" />
<asp:CheckBox ID="chkFlag2" runat="server" />
<asp:CheckBox ID="chkFlag3" runat="server" />
<asp:CheckBox ID="chkMatchByName" Text="Match by name" runat="server" />
<asp:Image ID="lstcmbEmp2" runat="server" AlternateText="Pick project or employee from list" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:Label ID="lblCompany" runat="server" />
<asp:LinkButton ID="lnkPrintTE" runat="server" Text="Print time entries" />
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
<asp:ImageButton ID="cmdCancelAll" runat="server" AlternateText="Cancel" />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
Rows per page: <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList>
Entry ID: <asp:TextBox ID="txtTEID" runat="server" />
<asp:DataGrid ID="gridTE" runat="server" AutoGenerateColumns="false" AllowSorting="true" ShowFooter="true"><Columns><asp:BoundColumn DataField="ID" HeaderText="ID" SortExpression="ID" /><asp:ButtonColumn CommandName="e1" Text="Edit" /><asp:BoundColumn DataField="TEID1" Visible="false" /><asp:BoundColumn DataField="AC1" HeaderText="AC1" SortExpression="AC1" /><asp:BoundColumn DataField="HRS1" HeaderText="Hours" SortExpression="HRS1" /><asp:ButtonColumn CommandName="e2" Text="Edit" /><asp:BoundColumn DataField="TEID2" Visible="false" /><asp:BoundColumn DataField="AC2" HeaderText="AC2" SortExpression="AC2" /><asp:BoundColumn DataField="HRS2" HeaderText="Hours" SortExpression="HRS2" /><asp:ButtonColumn CommandName="e3" Text="Edit" /><asp:BoundColumn DataField="TEID3" Visible="false" /><asp:BoundColumn DataField="AC3" HeaderText="AC3" SortExpression="AC3" /><asp:BoundColumn DataField="HRS3" HeaderText="Hours" SortExpression="HRS3" /><asp:ButtonColumn CommandName="e4" Text="Edit" /><asp:BoundColumn DataField="TEID4" Visible="false" /><asp:BoundColumn DataField="AC4" HeaderText="AC4" SortExpression="AC4" /><asp:BoundColumn DataField="HRS4" HeaderText="Hours" SortExpression="HRS4" /><asp:ButtonColumn CommandName="e5" Text="Edit" /><asp:BoundColumn DataField="TEID5" Visible="false" /><asp:BoundColumn DataField="AC5" HeaderText="AC5" SortExpression="AC5" /><asp:BoundColumn DataField="HRS5" HeaderText="Hours" SortExpression="HRS5" /><asp:ButtonColumn CommandName="e6" Text="Edit" /><asp:BoundColumn DataField="TEID6" Visible="false" /><asp:BoundColumn DataField="AC6" HeaderText="AC6" SortExpression="AC6" /><asp:BoundColumn DataField="HRS6" HeaderText="Hours" SortExpression="HRS6" /><asp:ButtonColumn CommandName="e7" Text="Edit" /><asp:BoundColumn DataField="TEID7" Visible="false" /><asp:BoundColumn DataField="AC7" HeaderText="AC7" SortExpression="AC7" /><asp:BoundColumn DataField="HRS7" HeaderText="Hours" SortExpression="HRS7" /><asp:BoundColumn DataField="LineTotal" HeaderText="Total" SortExpression="LineTotal" /></Columns></asp:DataGrid>
<asp:ImageButton ID="cmdPrevious" runat="server" AlternateText="Previous week" />
<asp:ImageButton ID="cmdNext" runat="server" AlternateText="Next week" />
<asp:LinkButton ID="lnkPreviousDay" runat="server" Text="Previous day" />
<asp:LinkButton ID="lnkNextDay" runat="server" Text="Next day" />
<asp:LinkButton ID="lnkToday" runat="server" Text="Today" />
<asp:LinkButton ID="lnkNext" runat="server" Text="Next week" />
<asp:LinkButton ID="lnkPrevious" runat="server" Text="Previous week" />
<asp:LinkButton ID="LnkEmpProjFilters" runat="server" Text="Employee/project list filters" />
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Refresh" />
<asp:Label ID="lblViewBy" Text="View by:" runat="server" />
<asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true"><asp:ListItem>Employee</asp:ListItem><asp:ListItem>Project</asp:ListItem><asp:ListItem>Vendor</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblEmpProj" runat="server" />
<asp:TextBox ID="txtEmpProj" runat="server" />
<asp:Label ID="lblPeriod" Text="Period:" runat="server" />
<asp:DropDownList ID="cmbPeriod" runat="server"><asp:ListItem>Week</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblPeriodIncl" Text="Period includes:" runat="server" />
Month: <asp:DropDownList ID="ddMonth" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
Day: <asp:DropDownList ID="ddDay" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
Year: <asp:DropDownList ID="ddYear" runat="server"><asp:ListItem>1980</asp:ListItem><asp:ListItem>1981</asp:ListItem><asp:ListItem>1982</asp:ListItem><asp:ListItem>1983</asp:ListItem><asp:ListItem>1984</asp:ListItem><asp:ListItem>1985</asp:ListItem><asp:ListItem>1986</asp:ListItem><asp:ListItem>1987</asp:ListItem><asp:ListItem>1988</asp:ListItem><asp:ListItem>1989</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList>
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh" />
<asp:ImageButton ID="cmdDummy" runat="server" AlternateText="Reload" />
<asp:LinkButton ID="lnkNextDay2" runat="server" Text="Next day" />
<asp:LinkButton ID="lnkPreviousDay2" runat="server" Text="Previous day" />
<asp:LinkButton ID="lnkToday2" runat="server" Text="Today" />
<asp:LinkButton ID="lnkActivityFilters" runat="server" Text="Activity list filters" />
<asp:Image ID="lstcmbEmp1" runat="server" AlternateText="Pick employee, project or vendor from list" />
<asp:Panel ID="pnlSelection" runat="server"></asp:Panel>
<asp:TextBox ID="txtMsg" Text="No entries to show." runat="server" />
<asp:Calendar ID="Calendar1" runat="server" />
<asp:RadioButton ID="rViewBy" Text="Calendar sets the view date" runat="server" />
<asp:RadioButton ID="rViewBy2" Text="Calendar sets the entry date" runat="server" />
<asp:Panel ID="pnCalendar" runat="server"></asp:Panel>
<asp:Image ID="ImgCover" runat="server" AlternateText="Click New or select an entry to edit it" />
<asp:HiddenField ID="txtDecPlaces" runat="server" />
<asp:Label ID="Label2" Text="Start time:" runat="server" />
<asp:DropDownList ID="ddStartTime" runat="server" />
<asp:Label ID="Label1" Text="Stop time:" runat="server" />
<asp:DropDownList ID="ddStopTime" runat="server" />
<asp:Label ID="lblEmpProj2" runat="server" />
<asp:TextBox ID="txtEmpProj2" runat="server" />
<asp:Label ID="lblTEDate" Text="Entry date:" runat="server" />
Month: <asp:DropDownList ID="ddMonth2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
Day: <asp:DropDownList ID="ddDay2" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
Year: <asp:DropDownList ID="ddYear2" runat="server"><asp:ListItem>1980</asp:ListItem><asp:ListItem>1981</asp:ListItem><asp:ListItem>1982</asp:ListItem><asp:ListItem>1983</asp:ListItem><asp:ListItem>1984</asp:ListItem><asp:ListItem>1985</asp:ListItem><asp:ListItem>1986</asp:ListItem><asp:ListItem>1987</asp:ListItem><asp:ListItem>1988</asp:ListItem><asp:ListItem>1989</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblTEDescription" Text="Description:" runat="server" />
<asp:TextBox ID="txtTEDescription" runat="server" />
<asp:Label ID="lblTECostRate" Text="Cost rate:" runat="server" />
<asp:TextBox ID="txtTECostRate" runat="server" />
<asp:Label ID="lblTEBillRate" Text="Bill rate:" runat="server" />
<asp:TextBox ID="txtTEBillRate" runat="server" />
<asp:Label ID="lblOther1" runat="server" />
<asp:TextBox ID="txtTEOther1" runat="server" />
<asp:CheckBox ID="chkSubmit" Text="Submit for approval" runat="server" />
<asp:Label ID="lblActivityID" runat="server" />
<asp:TextBox ID="txtActivity" runat="server" />
<asp:Label ID="lblaHours" Text="Actual hours:" runat="server" />
<asp:TextBox ID="txtaHours" runat="server" />
<asp:Label ID="lblTEHours" Text="Hours to bill:" runat="server" />
<asp:TextBox ID="txtTEHours" runat="server" />
<asp:Label ID="lblTETax1" Text="Tax 1:" runat="server" />
<asp:TextBox ID="txtTETax1" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
