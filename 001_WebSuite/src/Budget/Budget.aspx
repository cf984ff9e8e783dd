<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Budget" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/Budget.js"></script></head>
<body>
<form id="Form1" runat="server">
<input type="hidden" id="Hidden2" value="0" />
<asp:DataGrid ID="gridService" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="BAID" HeaderText="ID" /><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EGID" HeaderText="EGID" SortExpression="EGID" /><asp:BoundColumn DataField="ActivityID" HeaderText="ActivityID" SortExpression="ActivityID" /><asp:BoundColumn DataField="AGID" HeaderText="AGID" SortExpression="AGID" /><asp:BoundColumn DataField="BADescription" HeaderText="Description" /><asp:BoundColumn DataField="BAHours" HeaderText="Hours" SortExpression="BAHours" /><asp:BoundColumn DataField="BARate" HeaderText="Rate" SortExpression="BARate" /><asp:BoundColumn DataField="PercentComplete" HeaderText="% Done" /><asp:TemplateColumn HeaderText="Amount"><ItemTemplate><asp:TextBox ID="txtAmtSer" runat="server" ReadOnly="true" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:DataGrid ID="GridExpense" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="BEID" HeaderText="ID" /><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EGID" HeaderText="EGID" SortExpression="EGID" /><asp:BoundColumn DataField="ExpID" HeaderText="ExpID" SortExpression="ExpID" /><asp:BoundColumn DataField="XGID" HeaderText="XGID" SortExpression="XGID" /><asp:BoundColumn DataField="BEDescription" HeaderText="Description" /><asp:BoundColumn DataField="BEUnits" HeaderText="Units" SortExpression="BEUnits" /><asp:BoundColumn DataField="BEAmt" HeaderText="Cost" SortExpression="BEAmt" /><asp:BoundColumn DataField="BEMarkup" HeaderText="MU" SortExpression="BEMarkup" /><asp:BoundColumn DataField="BETax1_Rate" HeaderText="Tax1" SortExpression="BETax1_Rate" /><asp:BoundColumn DataField="BETax2_Rate" HeaderText="Tax2" SortExpression="BETax2_Rate" /><asp:BoundColumn DataField="BETax3_Rate" HeaderText="Tax3" SortExpression="BETax3_Rate" /><asp:BoundColumn DataField="PercentComplete" HeaderText="% Done" /><asp:TemplateColumn HeaderText="Amount"><ItemTemplate><asp:TextBox ID="txtAmtExp" runat="server" ReadOnly="true" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:Label ID="Label8" runat="server" />
<asp:Label ID="Label11" runat="server" />
<asp:Label ID="Label10" runat="server" />
<asp:Label ID="Label9" runat="server" />
<asp:Label ID="lblBudgetID" runat="server" />
<asp:TextBox ID="txtCreatedby" runat="server" />
<asp:Label ID="Label12" runat="server" />
<asp:DropDownList ID="ddStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem></asp:DropDownList>
<asp:DropDownList ID="ddBudgetId" runat="server" AutoPostBack="true" />
<asp:TextBox ID="txtBudgetDesc" runat="server" />
<asp:DropDownList ID="ddEFS" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="ddSFS" runat="server" AutoPostBack="true" />
<asp:CheckBox ID="chkApprove" runat="server" />
<asp:CheckBox ID="chkShowVendors" runat="server" AutoPostBack="true" />
<asp:LinkButton ID="lnkbtnshowEst" runat="server" Text="lnkbtnshowEst" />
<asp:Image ID="lstEmp" runat="server" />
<asp:Panel ID="pnlMain" runat="server" />
<asp:TextBox ID="txtTotal" runat="server" />
<asp:Label ID="Label1" runat="server" />
<asp:TextBox ID="txtLabTotal" runat="server" />
<asp:TextBox ID="txtMiscAmt" runat="server" />
<asp:TextBox ID="txtExpTotal" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:LinkButton ID="btnExpense" runat="server" Text="btnExpense" />
<asp:Panel ID="pnlExpense" runat="server" />
<asp:LinkButton ID="btnService" runat="server" Text="btnService" />
<asp:Panel ID="pnlService" runat="server" />
<asp:CheckBox ID="chkGetRatesFromActivity" runat="server" AutoPostBack="true" />
<asp:Panel ID="Panel1" runat="server" />
<asp:TextBox ID="txtEmp" runat="server" AutoPostBack="true" />
<asp:TextBox ID="txtact" runat="server" AutoPostBack="true" />
<asp:TextBox ID="txtExp" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="ddEmpGroupId" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="ddXGID" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="ddAGID" runat="server" AutoPostBack="true" />
<asp:Label ID="Label5" runat="server" />
<asp:Label ID="Label17" runat="server" />
<asp:Label ID="lblXGID" runat="server" />
<asp:Label ID="lblAC" runat="server" />
<asp:Label ID="Label14" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:TextBox ID="txtTax3" runat="server" />
<asp:Label ID="lblTax3" runat="server" />
<asp:TextBox ID="txtTax2" runat="server" />
<asp:Label ID="lblTax2" runat="server" />
<asp:Label ID="lblHrs" runat="server" />
<asp:TextBox ID="txtUnit" runat="server" />
<asp:Label ID="lblCost" runat="server" />
<asp:TextBox ID="txtRate" runat="server" />
<asp:Label ID="lblMU" runat="server" />
<asp:TextBox ID="txtMU" runat="server" />
<asp:TextBox ID="txtDesc" runat="server" />
<asp:Label ID="lblAGID" runat="server" />
<asp:Label ID="lblEC" runat="server" />
<asp:TextBox ID="txtDone" runat="server" />
<asp:TextBox ID="txtTax1" runat="server" />
<asp:TextBox ID="txtCost" runat="server" />
<asp:TextBox ID="txtHrs" runat="server" />
<asp:Label ID="Label24" runat="server" />
<asp:Label ID="lblRate" runat="server" />
<asp:Label ID="lblUnit" runat="server" />
<asp:Label ID="lblTax1" runat="server" />
<asp:Image ID="lnkEmpList" runat="server" />
<asp:Image ID="lnkactList" runat="server" />
<asp:Image ID="lnkExpList" runat="server" />
<asp:Panel ID="Panel7" runat="server" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="lnkCancel" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:LinkButton ID="lnkAddNewAct" runat="server" Text="lnkAddNewAct" />
<asp:LinkButton ID="lnkAddNewExp" runat="server" Text="lnkAddNewExp" />
<asp:ImageButton ID="imgaddExp" runat="server" AlternateText="imgaddExp" />
<asp:ImageButton ID="imgaddAct" runat="server" AlternateText="imgaddAct" />
<asp:LinkButton ID="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="lnkPrint" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="lnkDelete" />
<asp:LinkButton ID="lnkNew" runat="server" Text="lnkNew" />
<asp:LinkButton ID="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton ID="lnkDeleteBudget" runat="server" Text="lnkDeleteBudget" />
<asp:LinkButton ID="lnkCreateEst" runat="server" Text="lnkCreateEst" />
<asp:LinkButton ID="lnkInvoice" runat="server" Text="lnkInvoice" />
<asp:LinkButton ID="lnkAssign" runat="server" Text="lnkAssign" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:ImageButton ID="cmdDeleteBudget" runat="server" AlternateText="cmdDeleteBudget" />
<asp:ImageButton ID="cmdEstimate" runat="server" AlternateText="cmdEstimate" />
<asp:ImageButton ID="cmdInvoice" runat="server" AlternateText="cmdInvoice" />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:ImageButton ID="cmdAssign" runat="server" AlternateText="cmdAssign" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:Panel ID="pnlBottom" runat="server" />
<asp:Image ID="imgBudget" runat="server" />
<asp:HiddenField ID="txtDecPlaces" runat="server" />
</form>
</body>
</html>
