<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ServiceFeeSchedule" %>
<html>
<head><title>ServiceFeeSchedule</title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Codes.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblScheduleID" runat="server" Text="Schedule ID:" /> <asp:DropDownList id="FSID" runat="server" AutoPostBack="true" />
<asp:Label id="lblScheduleStatus" runat="server" Text="Status:" /> <asp:DropDownList id="SFSStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem></asp:DropDownList>
<asp:Label id="lblScheduleDesc" runat="server" Text="Description:" /> <asp:TextBox id="TxtSFSName" runat="server" />
<asp:Panel id="pnlSchedule" runat="server"></asp:Panel>
<asp:DataGrid id="SFSGrid" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="EmployeeID" HeaderText="Employee" SortExpression="EmployeeID" />
<asp:BoundColumn DataField="EGID" HeaderText="Employee group" SortExpression="EGID" />
<asp:BoundColumn DataField="ActivityID" HeaderText="Activity" SortExpression="ActivityID" />
<asp:BoundColumn DataField="AGID" HeaderText="Activity group" SortExpression="AGID" />
<asp:BoundColumn DataField="FSBillRate" HeaderText="Bill rate" SortExpression="FSBillRate" />
<asp:BoundColumn DataField="FSBRMarkup" HeaderText="Bill rate mult." SortExpression="FSBRMarkup" />
<asp:BoundColumn DataField="FSCostRate" HeaderText="Cost rate" SortExpression="FSCostRate" />
<asp:BoundColumn DataField="FSDirectMulti" HeaderText="Cost rate mult." SortExpression="FSDirectMulti" />
<asp:BoundColumn DataField="FSOTMulti" HeaderText="OT mult." SortExpression="FSOTMulti" />
<asp:BoundColumn DataField="FSMinHours" HeaderText="Min hours" SortExpression="FSMinHours" />
<asp:BoundColumn DataField="FSMemo" HeaderText="Memo" SortExpression="FSMemo" />
<asp:BoundColumn DataField="FSCounter" HeaderText="Line ID" SortExpression="FSCounter" />
</Columns></asp:DataGrid>
<asp:Label id="lblWarning" runat="server" />
<asp:CheckBox id="chkFilters" runat="server" AutoPostBack="true" Text="Use my filters in the lists" />
<asp:Label id="lblBRMul" runat="server" Text="Bill rate multiplier:" /> <asp:TextBox id="txtNewBRMult" runat="server" />
<asp:Label id="lblEGID" runat="server" Text="Employee group:" /> <asp:DropDownList id="cboNewEmpGID" runat="server" />
<asp:Label id="lblAGID" runat="server" Text="Activity group:" /> <asp:DropDownList id="cboNewActivityGID" runat="server" />
<asp:Label id="lblBillRate" runat="server" Text="Bill rate:" /> <asp:TextBox id="txtNewBillRate" runat="server" />
<asp:Label id="LblEmp" runat="server" Text="Employee" /> <asp:TextBox id="txtEmp" runat="server" AutoPostBack="true" />
<asp:Image id="imgListEmp" runat="server" AlternateText="Choose employee from list" />
<asp:Label id="lblActivity" runat="server" Text="Activity" /> <asp:TextBox id="txtActivity" runat="server" />
<asp:Image id="ImgListActivity" runat="server" AlternateText="Choose activity from list" />
<select id="lstMatch" size="6" style="display:none"></select>
<input type="hidden" id="Hidden1" value="0" />
<asp:Label id="lblOTMul" runat="server" Text="Overtime multiplier:" /> <asp:TextBox id="txtNewOTMul" runat="server" />
<asp:Label id="lblMinHrs" runat="server" Text="Minimum hours:" /> <asp:TextBox id="txtNewMinHrs" runat="server" />
<asp:Label id="lblCostRate" runat="server" Text="Cost rate:" /> <asp:TextBox id="txtNewCostRate" runat="server" />
<asp:Label id="lblCostRateMult" runat="server" Text="Cost rate multiplier:" /> <asp:TextBox id="txtNewCostRateMult" runat="server" />
<asp:Label id="lblMemo" runat="server" Text="Memo:" /> <asp:TextBox id="txtNewMemo" runat="server" />
<asp:Panel id="PanelAdEditSFSdetail" runat="server"></asp:Panel>
<asp:LinkButton id="LnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton id="cmdDeleteSFS" runat="server" AlternateText="Delete schedule" />
<asp:ImageButton id="cmdAddNewSFS" runat="server" AlternateText="New schedule" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="Help" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="Delete" />
<asp:LinkButton id="lnkCancel" runat="server" Text="Cancel" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="Update" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton id="LnkAddNewSFS" runat="server" Text="New schedule" />
<asp:LinkButton id="LnkAssign" runat="server" Text="Assign to projects" />
<asp:LinkButton id="cmdAddNewRecord" runat="server" Text="New" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="Update" />
<asp:LinkButton id="lnkDeleteSFS" runat="server" Text="Delete schedule" />
<asp:LinkButton id="lnkDelete" runat="server" Text="Delete" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton id="LnlClose" runat="server" Text="Close" />
<asp:Label id="lblTip" runat="server" />
<asp:TextBox id="txtFind" runat="server" />
<asp:Button id="cmdFind" runat="server" Text="Find Employee" />
<asp:ImageButton id="cmdAssign" runat="server" AlternateText="Assign to projects" />
<asp:Panel id="CommandPanel" runat="server"></asp:Panel>
Assigned to projects: <asp:TextBox id="TxtFSAssigned" runat="server" />
Report to print: <asp:ListBox id="LstReports" runat="server" AutoPostBack="true"><asp:ListItem Value="Service Fee Schedule Report">Service Fee Schedule Report</asp:ListItem><asp:ListItem Value="Service Fee Schedule with cost">Service Fee Schedule with cost</asp:ListItem></asp:ListBox>
</form></body></html>
