<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ExpenseFeeSchedule" %>
<html>
<head><title>ExpenseFeeSchedule</title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Codes.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblstatus" runat="server" Text="Status:" /> <asp:DropDownList id="ddStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem></asp:DropDownList>
<asp:Label id="lblShID" runat="server" Text="Schedule ID:" /> <asp:DropDownList id="ddScheduleID" runat="server" AutoPostBack="true" />
<asp:Label id="lblDesc" runat="server" Text="Description:" /> <asp:TextBox id="txtDescription" runat="server" />
<asp:Panel id="pnlSchedule" runat="server"></asp:Panel>
<asp:Label id="Label11" runat="server" />
<asp:Label id="Label13" runat="server" />
Employee group: <asp:DropDownList id="ddEGID" runat="server" />
Expense group: <asp:DropDownList id="ddXGID" runat="server" />
<asp:Label id="Label10" runat="server" Text="Employee" /> <asp:TextBox id="txtEmp" runat="server" />
<asp:Image id="imgListEmp" runat="server" AlternateText="Choose employee from list" />
<asp:Label id="Label12" runat="server" Text="Expense" /> <asp:TextBox id="txtExp" runat="server" />
<asp:Image id="ImgListExpense" runat="server" AlternateText="Choose expense from list" />
<select id="lstMatch" size="6" style="display:none"></select>
Markup: <asp:TextBox id="txtMarkup" runat="server" />
Tax3: <asp:TextBox id="txttax3" runat="server" />
Tax2: <asp:TextBox id="txttax2" runat="server" />
Tax1: <asp:TextBox id="txttax1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
Cost: <asp:TextBox id="txtcost" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:CheckBox id="chkReimb" runat="server" Text="Reimbursable" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkNew" runat="server" Text="New" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="Update" />
<asp:LinkButton id="lnkCancel" runat="server" Text="Cancel" />
<asp:LinkButton id="lnkDelete" runat="server" Text="Delete" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="Update" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="Delete" />
<asp:ImageButton id="cmdAssign" runat="server" AlternateText="Assign to projects" />
<asp:LinkButton id="LnkAssign" runat="server" Text="Assign to projects" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="Help" />
<asp:LinkButton id="lnkNewScheduleID" runat="server" Text="New schedule" />
<asp:ImageButton id="cmdNewScheduleID" runat="server" AlternateText="New schedule" />
<asp:ImageButton id="cmdDelScheduleID" runat="server" AlternateText="Delete schedule" />
<asp:LinkButton id="lnkdelsched" runat="server" Text="Delete schedule" />
<asp:CheckBox id="chkFilters" runat="server" AutoPostBack="true" Text="Use my filters in the lists" />
<asp:Button id="cmdFind" runat="server" Text="Find Employee" />
<asp:Label id="lblTip" runat="server" />
<asp:TextBox id="txtFind" runat="server" />
<asp:Panel id="pnlCommands" runat="server"></asp:Panel>
<asp:DataGrid id="grdExpenseFeeSchedule" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="EmployeeID" HeaderText="Employee" SortExpression="EmployeeID" />
<asp:BoundColumn DataField="EGID" HeaderText="Employee group" SortExpression="EGID" />
<asp:BoundColumn DataField="ExpID" HeaderText="Expense" SortExpression="ExpID" />
<asp:BoundColumn DataField="XGID" HeaderText="Expense group" SortExpression="XGID" />
<asp:BoundColumn DataField="ExpCost" HeaderText="Cost" SortExpression="ExpCost" />
<asp:BoundColumn DataField="Amount" HeaderText="Amount" SortExpression="Amount" />
<asp:BoundColumn DataField="FSExpMarkup" HeaderText="Markup" SortExpression="FSExpMarkup" />
<asp:BoundColumn DataField="Reimbursable" HeaderText="Reimbursable" SortExpression="Reimbursable" />
<asp:BoundColumn DataField="Tax1_Rate" HeaderText="Tax1" SortExpression="Tax1_Rate" />
<asp:BoundColumn DataField="Tax2_Rate" HeaderText="Tax2" SortExpression="Tax2_Rate" />
<asp:BoundColumn DataField="Tax3_Rate" HeaderText="Tax3" SortExpression="Tax3_Rate" />
<asp:BoundColumn DataField="FSCounter" HeaderText="Line ID" SortExpression="FSCounter" />
</Columns></asp:DataGrid>
Assigned to projects: <asp:TextBox id="TxtFSAssigned" runat="server" />
<asp:Label id="lblWarning" runat="server" />
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
