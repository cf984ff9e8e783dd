<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Estimate" %>
<html>
<head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Budget.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:LinkButton ID="lnkCreatebudget" runat="server" Text="Create budget" />
<asp:LinkButton ID="lnkInvoice" runat="server" Text="Create invoice" />
<asp:LinkButton ID="lnkAssign" runat="server" Text="Assign to projects" />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" />
<asp:LinkButton ID="lnkAddNewAct" runat="server" Text="Add activity" />
<asp:LinkButton ID="lnkAddNewExp" runat="server" Text="Add expense" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save line" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete line" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton ID="lnkNew" runat="server" Text="lnkNew" />
<asp:LinkButton ID="lnkDeleteEstimate" runat="server" Text="lnkDeleteEstimate" />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" />
<asp:ImageButton ID="imgaddAct" runat="server" AlternateText="Add activity" />
<asp:ImageButton ID="imgaddExp" runat="server" AlternateText="Add expense" />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save line" />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete line" />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New estimate" />
<asp:ImageButton ID="cmdConbudget" runat="server" AlternateText="Create budget" />
<asp:ImageButton ID="cmdInvoice" runat="server" AlternateText="Create invoice" />
<asp:ImageButton ID="cmdAssign" runat="server" AlternateText="Assign to projects" />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton ID="cmdDeletEstimate" runat="server" AlternateText="Delete estimate" />
<asp:Panel ID="pnlBottom" runat="server" />
<asp:DataGrid ID="gridService" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="BAID" HeaderText="ID" /><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="ActivityID" HeaderText="Activity" SortExpression="ActivityID" /><asp:BoundColumn DataField="BADescription" HeaderText="Description" /><asp:BoundColumn DataField="BAHours" HeaderText="Hours" SortExpression="BAHours" /><asp:BoundColumn DataField="BARate" HeaderText="Rate" SortExpression="BARate" /><asp:BoundColumn DataField="PercentComplete" HeaderText="% Done" /><asp:TemplateColumn HeaderText="Amount"><ItemTemplate><asp:TextBox ID="txtAmtSer" runat="server" ReadOnly="true" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:DataGrid ID="GridExpense" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="10" AllowCustomPaging="true"><Columns><asp:BoundColumn DataField="BEID" HeaderText="ID" /><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="ExpID" HeaderText="Expense" SortExpression="ExpID" /><asp:BoundColumn DataField="BEDescription" HeaderText="Description" /><asp:BoundColumn DataField="BEUnits" HeaderText="Units" SortExpression="BEUnits" /><asp:BoundColumn DataField="BEAmt" HeaderText="Cost" SortExpression="BEAmt" /><asp:BoundColumn DataField="BEMarkup" HeaderText="Markup" SortExpression="BEMarkup" /><asp:BoundColumn DataField="BETax1_Rate" HeaderText="Tax1" SortExpression="BETax1_Rate" /><asp:BoundColumn DataField="BETax2_Rate" HeaderText="Tax2" SortExpression="BETax2_Rate" /><asp:BoundColumn DataField="BETax3_Rate" HeaderText="Tax3" SortExpression="BETax3_Rate" /><asp:BoundColumn DataField="PercentComplete" HeaderText="% Done" /><asp:TemplateColumn HeaderText="Amount"><ItemTemplate><asp:TextBox ID="txtAmtExp" runat="server" ReadOnly="true" /></ItemTemplate></asp:TemplateColumn></Columns></asp:DataGrid>
<asp:Label ID="lblEstimateID" runat="server" />
<asp:DropDownList ID="ddEstimateId" runat="server" AutoPostBack="true" />
Description: <asp:TextBox ID="txEstimateDesc" runat="server" />
Created by: <asp:TextBox ID="txtcreatedby" runat="server" />
Status: <asp:DropDownList ID="ddStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label11" runat="server" />
<asp:Label ID="Label10" runat="server" />
<asp:Label ID="Label8" runat="server" />
<asp:LinkButton ID="lnkbtnshowbudget" runat="server" Text="lnkbtnshowbudget" />
<asp:CheckBox ID="chkApprove" runat="server" Text="Approved" />
<asp:Image ID="lstEmp" runat="server" AlternateText="Choose employee from list" />
<asp:Panel ID="pnlMain" runat="server" />
<asp:CustomValidator ID="CVMiscAmt" runat="server" />
<asp:LinkButton ID="lnkservices" runat="server" Text="Activities" />
<asp:Panel ID="Panel3" runat="server" />
<asp:LinkButton ID="lnkExpenses" runat="server" Text="Expenses" />
<asp:Panel ID="Panel4" runat="server" />
Grand total: <asp:TextBox ID="txtTotal" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:Label ID="Label2" runat="server" />
Misc amount: <asp:TextBox ID="txtMiscAmt" runat="server" />
Labor total: <asp:TextBox ID="txtLabTotal" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:Label ID="Label1" runat="server" />
Expense total: <asp:TextBox ID="txtExpTotal" runat="server" />
<asp:Panel ID="Panel1" runat="server" />
<asp:Label ID="lblHrs" runat="server" />
Units: <asp:TextBox ID="txtUnit" runat="server" />
<asp:Label ID="lblCost" runat="server" />
Rate: <asp:TextBox ID="txtRate" runat="server" />
<asp:Label ID="lblMU" runat="server" />
Markup %: <asp:TextBox ID="txtMU" runat="server" />
<asp:CustomValidator ID="CVDone" runat="server" />
<asp:CustomValidator ID="CVMu" runat="server" />
<asp:CustomValidator ID="CVTax3" runat="server" />
<asp:CustomValidator ID="CVTax2" runat="server" />
<asp:CustomValidator ID="CVTax1" runat="server" />
<asp:CustomValidator ID="CVCost" runat="server" />
<asp:CustomValidator ID="CVRate" runat="server" />
<asp:CustomValidator ID="CVUnit" runat="server" />
<asp:CustomValidator ID="CVHrs" runat="server" />
<asp:Label ID="lblTax3" runat="server" />
<asp:Label ID="lblTax2" runat="server" />
Tax 3 %: <asp:TextBox ID="txtTax3" runat="server" />
Tax 2 %: <asp:TextBox ID="txtTax2" runat="server" />
Line description: <asp:TextBox ID="txtDesc" runat="server" />
% done: <asp:TextBox ID="txtDone" runat="server" />
Tax 1 %: <asp:TextBox ID="txtTax1" runat="server" />
Cost: <asp:TextBox ID="txtCost" runat="server" AutoPostBack="true" />
Hours: <asp:TextBox ID="txtHrs" runat="server" />
<asp:Label ID="Label24" runat="server" />
<asp:Label ID="lblRate" runat="server" />
<asp:Label ID="lblUnit" runat="server" />
<asp:Label ID="lblTax1" runat="server" />
<asp:Label ID="Label17" runat="server" />
<asp:Label ID="lblAC" runat="server" />
<asp:TextBox ID="txtact" runat="server" AutoPostBack="true" />
<asp:Label ID="lblEC" runat="server" />
<asp:TextBox ID="txtExp" runat="server" AutoPostBack="true" />
<asp:Label ID="Label5" runat="server" />
<asp:Image ID="lstexp" runat="server" AlternateText="Choose expense from list" />
<asp:Image ID="lstact" runat="server" AlternateText="Choose activity from list" />
<asp:Panel ID="Panel2" runat="server" />
<asp:HiddenField ID="txtDecPlaces" runat="server" />
<select id="lstMatch" size="6" style="display:none"></select>
<input type="hidden" id="Hidden2" value="0" />
</form>
</body>
</html>
