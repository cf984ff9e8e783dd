<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.TimeExpense_SimpleTE" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/TimeExpense.js"></script></head>
<body>
<form id="form1" runat="server">
<asp:GridView ID="gridTESimple" runat="server" AutoGenerateColumns="false" ShowFooter="true"><Columns><asp:TemplateField><ItemTemplate><asp:TextBox ID="txtProjectID" runat="server" Text='<%# Eval("ProjectID") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="txtActivityID" runat="server" Text='<%# Eval("ActivityID") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField HeaderText="Description"><ItemTemplate><asp:TextBox ID="txtTEDescription" runat="server" Text='<%# Eval("TEDescription") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="H0" runat="server" Columns="4" Text='<%# Eval("H0") %>' /><asp:TextBox ID="TEMemo0" runat="server" style="display:none" Text='<%# Eval("TEMemo0") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="H1" runat="server" Columns="4" Text='<%# Eval("H1") %>' /><asp:TextBox ID="TEMemo1" runat="server" style="display:none" Text='<%# Eval("TEMemo1") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="H2" runat="server" Columns="4" Text='<%# Eval("H2") %>' /><asp:TextBox ID="TEMemo2" runat="server" style="display:none" Text='<%# Eval("TEMemo2") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="H3" runat="server" Columns="4" Text='<%# Eval("H3") %>' /><asp:TextBox ID="TEMemo3" runat="server" style="display:none" Text='<%# Eval("TEMemo3") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="H4" runat="server" Columns="4" Text='<%# Eval("H4") %>' /><asp:TextBox ID="TEMemo4" runat="server" style="display:none" Text='<%# Eval("TEMemo4") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="H5" runat="server" Columns="4" Text='<%# Eval("H5") %>' /><asp:TextBox ID="TEMemo5" runat="server" style="display:none" Text='<%# Eval("TEMemo5") %>' /></ItemTemplate></asp:TemplateField><asp:TemplateField><ItemTemplate><asp:TextBox ID="H6" runat="server" Columns="4" Text='<%# Eval("H6") %>' /><asp:TextBox ID="TEMemo6" runat="server" style="display:none" Text='<%# Eval("TEMemo6") %>' /></ItemTemplate></asp:TemplateField><asp:BoundField DataField="RowTotal" HeaderText="Total" /></Columns></asp:GridView>
<asp:ImageButton ID="cmdDummy" runat="server" AlternateText="Reload" />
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
<asp:DropDownList ID="cmbViewBy" runat="server" AutoPostBack="true"><asp:ListItem>Employee</asp:ListItem><asp:ListItem>Vendor</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblEmpProj" runat="server" />
<asp:TextBox ID="txtEmpProj" runat="server" />
<asp:Label ID="lblPeriod" Text="Period:" runat="server" />
<asp:DropDownList ID="cmbPeriod" runat="server"><asp:ListItem>Week</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblPeriodIncl" Text="Period includes:" runat="server" />
Month: <asp:DropDownList ID="ddMonth" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList>
Day: <asp:DropDownList ID="ddDay" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>13</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>15</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>17</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>19</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>21</asp:ListItem><asp:ListItem>22</asp:ListItem><asp:ListItem>23</asp:ListItem><asp:ListItem>24</asp:ListItem><asp:ListItem>25</asp:ListItem><asp:ListItem>26</asp:ListItem><asp:ListItem>27</asp:ListItem><asp:ListItem>28</asp:ListItem><asp:ListItem>29</asp:ListItem><asp:ListItem>30</asp:ListItem><asp:ListItem>31</asp:ListItem></asp:DropDownList>
Year: <asp:DropDownList ID="ddYear" runat="server"><asp:ListItem>1980</asp:ListItem><asp:ListItem>1981</asp:ListItem><asp:ListItem>1982</asp:ListItem><asp:ListItem>1983</asp:ListItem><asp:ListItem>1984</asp:ListItem><asp:ListItem>1985</asp:ListItem><asp:ListItem>1986</asp:ListItem><asp:ListItem>1987</asp:ListItem><asp:ListItem>1988</asp:ListItem><asp:ListItem>1989</asp:ListItem><asp:ListItem>1990</asp:ListItem><asp:ListItem>1991</asp:ListItem><asp:ListItem>1992</asp:ListItem><asp:ListItem>1993</asp:ListItem><asp:ListItem>1994</asp:ListItem><asp:ListItem>1995</asp:ListItem><asp:ListItem>1996</asp:ListItem><asp:ListItem>1997</asp:ListItem><asp:ListItem>1998</asp:ListItem><asp:ListItem>1999</asp:ListItem><asp:ListItem>2000</asp:ListItem><asp:ListItem>2001</asp:ListItem><asp:ListItem>2002</asp:ListItem><asp:ListItem>2003</asp:ListItem><asp:ListItem>2004</asp:ListItem><asp:ListItem>2005</asp:ListItem><asp:ListItem>2006</asp:ListItem><asp:ListItem>2007</asp:ListItem><asp:ListItem>2008</asp:ListItem><asp:ListItem>2009</asp:ListItem><asp:ListItem>2010</asp:ListItem><asp:ListItem>2011</asp:ListItem><asp:ListItem>2012</asp:ListItem><asp:ListItem>2013</asp:ListItem><asp:ListItem>2014</asp:ListItem><asp:ListItem>2015</asp:ListItem><asp:ListItem>2016</asp:ListItem><asp:ListItem>2017</asp:ListItem><asp:ListItem>2018</asp:ListItem><asp:ListItem>2019</asp:ListItem><asp:ListItem>2020</asp:ListItem><asp:ListItem>2021</asp:ListItem><asp:ListItem>2022</asp:ListItem><asp:ListItem>2023</asp:ListItem><asp:ListItem>2024</asp:ListItem><asp:ListItem>2025</asp:ListItem><asp:ListItem>2026</asp:ListItem><asp:ListItem>2027</asp:ListItem><asp:ListItem>2028</asp:ListItem><asp:ListItem>2029</asp:ListItem><asp:ListItem>2030</asp:ListItem><asp:ListItem>2031</asp:ListItem><asp:ListItem>2032</asp:ListItem><asp:ListItem>2033</asp:ListItem><asp:ListItem>2034</asp:ListItem><asp:ListItem>2035</asp:ListItem><asp:ListItem>2036</asp:ListItem><asp:ListItem>2037</asp:ListItem><asp:ListItem>2038</asp:ListItem><asp:ListItem>2039</asp:ListItem><asp:ListItem>2040</asp:ListItem></asp:DropDownList>
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Refresh" />
<asp:Image ID="lstcmbEmp1" runat="server" AlternateText="Pick employee or vendor from list" />
<asp:Panel ID="pnlSelection" runat="server"></asp:Panel>
Message: <asp:TextBox ID="txtMsg" runat="server" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:CheckBox ID="chkSubmitted" Text="Submitted only" runat="server" />
<asp:LinkButton ID="lnkSubmit" runat="server" Text="Submit" />
<asp:ImageButton ID="cmdSubmit" runat="server" AlternateText="Submit" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" />
<asp:CheckBox ID="chkFilters" Text="Filter the lists" runat="server" />
<asp:CheckBox ID="chkShowMemo" Text="Show memos" runat="server" />
<asp:CheckBox ID="chkMatchByName" Text="Match by name" runat="server" />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
<asp:LinkButton ID="lstActivity" runat="server" Text="Pick activity from list" />
<asp:LinkButton ID="lstProject" runat="server" Text="Pick project from list" />
<asp:Calendar ID="Calendar1" runat="server" />
<asp:Panel ID="pnlMemo" runat="server">Memo: <asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" /></asp:Panel>
<asp:HiddenField ID="txtDecPlaces" runat="server" />
<asp:HiddenField ID="txtHiddenIsDirty" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
