<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ServiceFeeSchedule" %>
<html>
<head><title>ServiceFeeSchedule</title><script type="text/javascript" src="../Script/Budget.js"></script></head>
<body><form id="Form1" runat="server">
<asp:DropDownList id="FSID" runat="server" AutoPostBack="true" />
<asp:DropDownList id="SFSStatus" runat="server"><asp:ListItem Value="Active">Active</asp:ListItem><asp:ListItem Value="Inactive">Inactive</asp:ListItem></asp:DropDownList>
<asp:TextBox id="TxtSFSName" runat="server" />
<asp:Label id="lblScheduleID" runat="server" />
<asp:Label id="lblScheduleDesc" runat="server" />
<asp:Label id="lblScheduleStatus" runat="server" />
<asp:Panel id="pnlSchedule" runat="server"></asp:Panel>
<asp:DataGrid id="SFSGrid" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" />
<asp:BoundColumn DataField="EGID" HeaderText="EGID" SortExpression="EGID" />
<asp:BoundColumn DataField="ActivityID" HeaderText="ActivityID" SortExpression="ActivityID" />
<asp:BoundColumn DataField="AGID" HeaderText="AGID" SortExpression="AGID" />
<asp:BoundColumn DataField="FSBillRate" HeaderText="FSBillRate" SortExpression="FSBillRate" />
<asp:BoundColumn DataField="FSBRMarkup" HeaderText="FSBRMarkup" SortExpression="FSBRMarkup" />
<asp:BoundColumn DataField="FSCostRate" HeaderText="FSCostRate" SortExpression="FSCostRate" />
<asp:BoundColumn DataField="FSDirectMulti" HeaderText="FSDirectMulti" SortExpression="FSDirectMulti" />
<asp:BoundColumn DataField="FSOTMulti" HeaderText="FSOTMulti" SortExpression="FSOTMulti" />
<asp:BoundColumn DataField="FSMinHours" HeaderText="FSMinHours" SortExpression="FSMinHours" />
<asp:BoundColumn DataField="FSMemo" HeaderText="FSMemo" SortExpression="FSMemo" />
<asp:BoundColumn DataField="FSCounter" HeaderText="FSCounter" SortExpression="FSCounter" />
</Columns></asp:DataGrid>
<asp:Label id="lblWarning" runat="server" />
<asp:CheckBox id="chkFilters" runat="server" AutoPostBack="true" />
<asp:TextBox id="txtNewBRMult" runat="server" />
<asp:DropDownList id="cboNewEmpGID" runat="server" />
<asp:DropDownList id="cboNewActivityGID" runat="server" />
<asp:TextBox id="txtNewBillRate" runat="server" />
<asp:Label id="lblEGID" runat="server" />
<asp:Label id="lblActivity" runat="server" />
<asp:Label id="lblAGID" runat="server" />
<asp:Label id="lblBRMul" runat="server" />
<asp:Label id="lblBillRate" runat="server" />
<asp:Label id="LblEmp" runat="server" />
<asp:TextBox id="txtEmp" runat="server" AutoPostBack="true" />
<asp:Image id="imgListEmp" runat="server" />
<asp:TextBox id="txtActivity" runat="server" />
<asp:Image id="ImgListActivity" runat="server" />
<asp:TextBox id="txtNewOTMul" runat="server" />
<asp:TextBox id="txtNewMinHrs" runat="server" />
<asp:Label id="lblOTMul" runat="server" />
<asp:TextBox id="txtNewCostRate" runat="server" />
<asp:Label id="lblCostRate" runat="server" />
<asp:Label id="lblMinHrs" runat="server" />
<asp:TextBox id="txtNewCostRateMult" runat="server" />
<asp:Label id="lblCostRateMult" runat="server" />
<asp:TextBox id="txtNewMemo" runat="server" />
<asp:Label id="lblMemo" runat="server" />
<asp:Panel id="PanelAdEditSFSdetail" runat="server"></asp:Panel>
<asp:LinkButton id="LnkSave" runat="server" Text="LnkSave" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:ImageButton id="cmdDeleteSFS" runat="server" AlternateText="cmdDeleteSFS" />
<asp:ImageButton id="cmdAddNewSFS" runat="server" AlternateText="cmdAddNewSFS" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:LinkButton id="lnkCancel" runat="server" Text="lnkCancel" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:LinkButton id="LnkAddNewSFS" runat="server" Text="LnkAddNewSFS" />
<asp:LinkButton id="LnkAssign" runat="server" Text="LnkAssign" />
<asp:LinkButton id="cmdAddNewRecord" runat="server" Text="cmdAddNewRecord" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:LinkButton id="lnkDeleteSFS" runat="server" Text="lnkDeleteSFS" />
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:LinkButton id="LnlClose" runat="server" Text="LnlClose" />
<asp:Label id="lblTip" runat="server" />
<asp:TextBox id="txtFind" runat="server" />
<asp:Button id="cmdFind" runat="server" Text="cmdFind" />
<asp:ImageButton id="cmdAssign" runat="server" AlternateText="cmdAssign" />
<asp:Panel id="CommandPanel" runat="server"></asp:Panel>
<asp:TextBox id="TxtFSAssigned" runat="server" />
<asp:ListBox id="LstReports" runat="server" AutoPostBack="true"><asp:ListItem Value="Service Fee Schedule Report">Service Fee Schedule Report</asp:ListItem><asp:ListItem Value="Service Fee Schedule with cost">Service Fee Schedule with cost</asp:ListItem></asp:ListBox>
</form></body></html>
