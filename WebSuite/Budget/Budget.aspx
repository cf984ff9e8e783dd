<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Budget" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Budget.js"></script></head>
<body>
<form id="Form1" runat="server">
<input type="hidden" id="Hidden2" value="0" />
<asp:DataGrid ID="gridService" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="BAID" HeaderText="ID" /><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="EmployeeID" HeaderText="Employee" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EGID" HeaderText="Employee group" SortExpression="EGID" /><asp:BoundColumn DataField="ActivityID" HeaderText="Activity" SortExpression="ActivityID" /><asp:BoundColumn DataField="AGID" HeaderText="Activity group" SortExpression="AGID" /><asp:BoundColumn DataField="BADescription" HeaderText="Description" /><asp:BoundColumn DataField="BAHours" HeaderText="Hours" SortExpression="BAHours" /><asp:BoundColumn DataField="BARate" HeaderText="Rate" SortExpression="BARate" /><asp:BoundColumn DataField="PercentComplete" HeaderText="% Done" /><asp:TemplateColumn HeaderText="Amount"><ItemTemplate><asp:TextBox ID="txtAmtSer" runat="server" ReadOnly="true" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:DataGrid ID="GridExpense" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="BEID" HeaderText="ID" /><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="EmployeeID" HeaderText="Employee" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EGID" HeaderText="Employee group" SortExpression="EGID" /><asp:BoundColumn DataField="ExpID" HeaderText="Expense" SortExpression="ExpID" /><asp:BoundColumn DataField="XGID" HeaderText="Expense group" SortExpression="XGID" /><asp:BoundColumn DataField="BEDescription" HeaderText="Description" /><asp:BoundColumn DataField="BEUnits" HeaderText="Units" SortExpression="BEUnits" /><asp:BoundColumn DataField="BEAmt" HeaderText="Cost" SortExpression="BEAmt" /><asp:BoundColumn DataField="BEMarkup" HeaderText="Markup" SortExpression="BEMarkup" /><asp:BoundColumn DataField="BETax1_Rate" HeaderText="Tax1" SortExpression="BETax1_Rate" /><asp:BoundColumn DataField="BETax2_Rate" HeaderText="Tax2" SortExpression="BETax2_Rate" /><asp:BoundColumn DataField="BETax3_Rate" HeaderText="Tax3" SortExpression="BETax3_Rate" /><asp:BoundColumn DataField="PercentComplete" HeaderText="% Done" /><asp:TemplateColumn HeaderText="Amount"><ItemTemplate><asp:TextBox ID="txtAmtExp" runat="server" ReadOnly="true" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:Label ID="Label8" runat="server" />
<asp:Label ID="Label11" runat="server" />
<asp:Label ID="Label10" runat="server" />
<asp:Label ID="Label9" runat="server" />
Created by: <asp:TextBox ID="txtCreatedby" runat="server" />
<asp:Label ID="Label12" runat="server" />
Status: <asp:DropDownList ID="ddStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblBudgetID" runat="server" />
<asp:DropDownList ID="ddBudgetId" runat="server" AutoPostBack="true" />
Description: <asp:TextBox ID="txtBudgetDesc" runat="server" />
Expense fee schedule: <asp:DropDownList ID="ddEFS" runat="server" AutoPostBack="true" />
Service fee schedule: <asp:DropDownList ID="ddSFS" runat="server" AutoPostBack="true" />
<asp:CheckBox ID="chkApprove" runat="server" Text="Approved" />
<asp:CheckBox ID="chkShowVendors" runat="server" AutoPostBack="true" />
<asp:LinkButton ID="lnkbtnshowEst" runat="server" Text="lnkbtnshowEst" />
<asp:Image ID="lstEmp" runat="server" AlternateText="Choose employee from list" />
<asp:Panel ID="pnlMain" runat="server" />
Grand total: <asp:TextBox ID="txtTotal" runat="server" />
<asp:Label ID="Label1" runat="server" />
Labor total: <asp:TextBox ID="txtLabTotal" runat="server" />
Misc amount: <asp:TextBox ID="txtMiscAmt" runat="server" />
Expense total: <asp:TextBox ID="txtExpTotal" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:LinkButton ID="btnExpense" runat="server" Text="Expenses" />
<asp:Panel ID="pnlExpense" runat="server" />
<asp:LinkButton ID="btnService" runat="server" Text="Activities" />
<asp:Panel ID="pnlService" runat="server" />
<asp:CheckBox ID="chkGetRatesFromActivity" runat="server" Text="Get rates from activity" AutoPostBack="true" />
<asp:Panel ID="Panel1" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:TextBox ID="txtEmp" runat="server" AutoPostBack="true" />
<asp:Label ID="lblAC" runat="server" />
<asp:TextBox ID="txtact" runat="server" AutoPostBack="true" />
<asp:Label ID="lblEC" runat="server" />
<asp:TextBox ID="txtExp" runat="server" AutoPostBack="true" />
<asp:Label ID="Label14" runat="server" />
<asp:DropDownList ID="ddEmpGroupId" runat="server" AutoPostBack="true" />
<asp:Label ID="lblXGID" runat="server" />
<asp:DropDownList ID="ddXGID" runat="server" AutoPostBack="true" />
<asp:Label ID="lblAGID" runat="server" />
<asp:DropDownList ID="ddAGID" runat="server" AutoPostBack="true" />
<asp:Label ID="Label5" runat="server" />
<asp:Label ID="Label17" runat="server" />
Tax 3 %: <asp:TextBox ID="txtTax3" runat="server" />
<asp:Label ID="lblTax3" runat="server" />
Tax 2 %: <asp:TextBox ID="txtTax2" runat="server" />
<asp:Label ID="lblTax2" runat="server" />
<asp:Label ID="lblHrs" runat="server" />
Units: <asp:TextBox ID="txtUnit" runat="server" />
<asp:Label ID="lblCost" runat="server" />
Rate: <asp:TextBox ID="txtRate" runat="server" />
<asp:Label ID="lblMU" runat="server" />
Markup %: <asp:TextBox ID="txtMU" runat="server" />
Line description: <asp:TextBox ID="txtDesc" runat="server" />
% done: <asp:TextBox ID="txtDone" runat="server" />
Tax 1 %: <asp:TextBox ID="txtTax1" runat="server" />
Cost: <asp:TextBox ID="txtCost" runat="server" />
Hours: <asp:TextBox ID="txtHrs" runat="server" />
<asp:Label ID="Label24" runat="server" />
<asp:Label ID="lblRate" runat="server" />
<asp:Label ID="lblUnit" runat="server" />
<asp:Label ID="lblTax1" runat="server" />
<asp:Image ID="lnkEmpList" runat="server" AlternateText="Choose employee from list" />
<asp:Image ID="lnkactList" runat="server" AlternateText="Choose activity from list" />
<asp:Image ID="lnkExpList" runat="server" AlternateText="Choose expense from list" />
<asp:Panel ID="Panel7" runat="server" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:LinkButton ID="lnkAddNewAct" runat="server" Text="Add activity" />
<asp:LinkButton ID="lnkAddNewExp" runat="server" Text="Add expense" />
<asp:ImageButton ID="imgaddExp" runat="server" AlternateText="Add expense" />
<asp:ImageButton ID="imgaddAct" runat="server" AlternateText="Add activity" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save line" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save line" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete line" />
<asp:LinkButton ID="lnkNew" runat="server" Text="lnkNew" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:LinkButton ID="lnkDeleteBudget" runat="server" Text="lnkDeleteBudget" />
<asp:LinkButton ID="lnkCreateEst" runat="server" Text="Create estimate" />
<asp:LinkButton ID="lnkInvoice" runat="server" Text="Create invoice" />
<asp:LinkButton ID="lnkAssign" runat="server" Text="Assign to projects" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete line" />
<asp:ImageButton ID="cmdDeleteBudget" runat="server" AlternateText="Delete budget" />
<asp:ImageButton ID="cmdEstimate" runat="server" AlternateText="Create estimate" />
<asp:ImageButton ID="cmdInvoice" runat="server" AlternateText="Create invoice" />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New budget" />
<asp:ImageButton ID="cmdAssign" runat="server" AlternateText="Assign to projects" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:Panel ID="pnlBottom" runat="server" />
<asp:Image ID="imgBudget" runat="server" AlternateText="Budget" />
<asp:HiddenField ID="txtDecPlaces" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
