<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ExpenseFeeSchedule" %>
<html>
<head><title>ExpenseFeeSchedule</title><script type="text/javascript" src="../Script/Budget.js"></script></head>
<body><form id="Form1" runat="server">
<asp:DropDownList id="ddStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem></asp:DropDownList>
<asp:Label id="lblstatus" runat="server" />
<asp:DropDownList id="ddScheduleID" runat="server" AutoPostBack="true" />
<asp:TextBox id="txtDescription" runat="server" />
<asp:Label id="lblDesc" runat="server" />
<asp:Label id="lblShID" runat="server" />
<asp:Panel id="pnlSchedule" runat="server"></asp:Panel>
<asp:Label id="Label10" runat="server" />
<asp:Label id="Label11" runat="server" />
<asp:Label id="Label12" runat="server" />
<asp:Label id="Label13" runat="server" />
<asp:DropDownList id="ddEGID" runat="server" />
<asp:DropDownList id="ddXGID" runat="server" />
<asp:TextBox id="txtEmp" runat="server" />
<asp:Image id="imgListEmp" runat="server" />
<asp:TextBox id="txtExp" runat="server" />
<asp:Image id="ImgListExpense" runat="server" />
<asp:TextBox id="txtMarkup" runat="server" />
<asp:TextBox id="txttax3" runat="server" />
<asp:TextBox id="txttax2" runat="server" />
<asp:TextBox id="txttax1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:TextBox id="txtcost" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:CheckBox id="chkReimb" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkNew" runat="server" Text="lnkNew" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:LinkButton id="lnkCancel" runat="server" Text="lnkCancel" />
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:ImageButton id="cmdAssign" runat="server" AlternateText="cmdAssign" />
<asp:LinkButton id="LnkAssign" runat="server" Text="LnkAssign" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:LinkButton id="lnkNewScheduleID" runat="server" Text="lnkNewScheduleID" />
<asp:ImageButton id="cmdNewScheduleID" runat="server" AlternateText="cmdNewScheduleID" />
<asp:ImageButton id="cmdDelScheduleID" runat="server" AlternateText="cmdDelScheduleID" />
<asp:LinkButton id="lnkdelsched" runat="server" Text="lnkdelsched" />
<asp:CheckBox id="chkFilters" runat="server" AutoPostBack="true" />
<asp:Button id="cmdFind" runat="server" Text="cmdFind" />
<asp:Label id="lblTip" runat="server" />
<asp:TextBox id="txtFind" runat="server" />
<asp:Panel id="pnlCommands" runat="server"></asp:Panel>
<asp:DataGrid id="grdExpenseFeeSchedule" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" />
<asp:BoundColumn DataField="EGID" HeaderText="EGID" SortExpression="EGID" />
<asp:BoundColumn DataField="ExpID" HeaderText="ExpID" SortExpression="ExpID" />
<asp:BoundColumn DataField="XGID" HeaderText="XGID" SortExpression="XGID" />
<asp:BoundColumn DataField="ExpCost" HeaderText="ExpCost" SortExpression="ExpCost" />
<asp:BoundColumn DataField="Amount" HeaderText="Amount" SortExpression="Amount" />
<asp:BoundColumn DataField="FSExpMarkup" HeaderText="FSExpMarkup" SortExpression="FSExpMarkup" />
<asp:BoundColumn DataField="Reimbursable" HeaderText="Reimbursable" SortExpression="Reimbursable" />
<asp:BoundColumn DataField="Tax1_Rate" HeaderText="Tax1_Rate" SortExpression="Tax1_Rate" />
<asp:BoundColumn DataField="Tax2_Rate" HeaderText="Tax2_Rate" SortExpression="Tax2_Rate" />
<asp:BoundColumn DataField="Tax3_Rate" HeaderText="Tax3_Rate" SortExpression="Tax3_Rate" />
<asp:BoundColumn DataField="FSCounter" HeaderText="FSCounter" SortExpression="FSCounter" />
</Columns></asp:DataGrid>
<asp:TextBox id="TxtFSAssigned" runat="server" />
<asp:Label id="lblWarning" runat="server" />
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
