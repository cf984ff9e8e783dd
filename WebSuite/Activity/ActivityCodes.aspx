<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ActivityCodes" %>
<html>
<head id="Head1" runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:DataGrid id="gridActivity" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="ActivityID" HeaderText="ID" SortExpression="ActivityID" />
<asp:BoundColumn DataField="ActivityCode" HeaderText="Code" SortExpression="ActivityCode" />
<asp:BoundColumn DataField="ActivitySub" HeaderText="Sub" SortExpression="ActivitySub" />
<asp:BoundColumn DataField="ActivityDescription" HeaderText="Description" SortExpression="ActivityDescription" />
<asp:BoundColumn DataField="ActivityBillable" HeaderText="Billable" SortExpression="ActivityBillable" />
<asp:BoundColumn DataField="Tax1_Rate" HeaderText="Tax1" SortExpression="Tax1_Rate" />
<asp:BoundColumn DataField="Tax2_Rate" HeaderText="Tax2" SortExpression="Tax2_Rate" />
<asp:BoundColumn DataField="Tax3_Rate" HeaderText="Tax3" SortExpression="Tax3_Rate" />
<asp:BoundColumn DataField="AC_BillRate" HeaderText="Bill rate" SortExpression="AC_BillRate" />
<asp:BoundColumn DataField="AC_CostRate" HeaderText="Cost rate" SortExpression="AC_CostRate" />
<asp:BoundColumn DataField="OTBR" HeaderText="OT bill rate" SortExpression="OTBR" />
<asp:BoundColumn DataField="AC_MinHours" HeaderText="Min hours" SortExpression="AC_MinHours" />
<asp:BoundColumn DataField="IsInActive" HeaderText="Inactive" SortExpression="IsInActive" />
</Columns></asp:DataGrid>
<asp:Label id="Label10" runat="server" />
<asp:Label id="Label9" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="lbtax3" runat="server" Text="Tax3:" /> <asp:TextBox id="txtactrate3" runat="server" />
Cost rate: <asp:TextBox id="txtactcostrate" runat="server" />
Activity code: <asp:TextBox id="txtactcode" runat="server" />
Sub code: <asp:TextBox id="txtactsub" runat="server" />
<asp:Label id="lbtax1" runat="server" Text="Tax1:" /> <asp:TextBox id="txtactrat1" runat="server" />
<asp:Label id="lbtax2" runat="server" Text="Tax2:" /> <asp:TextBox id="txtactrat2" runat="server" />
Description: <asp:TextBox id="txtactdesc" runat="server" />
Bill rate: <asp:TextBox id="txtactbillrate" runat="server" />
Minimum hours: <asp:TextBox id="txtminhrs" runat="server" />
Memo: <asp:TextBox id="txtactmemo" runat="server" />
<asp:Label id="Label2" runat="server" />
Overtime bill rate: <asp:TextBox id="txtactotbillrate" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtactcode" EnableClientScript="false" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="txtactdesc" EnableClientScript="false" />
<asp:Label id="Label12" runat="server" />
<asp:CheckBox id="chkBillable" runat="server" Text="Billable" />
<asp:CheckBox id="chkinactive" runat="server" Text="Inactive" />
<asp:Label id="Label3" runat="server" />
<asp:Label id="Label4" runat="server" />
Income account: <asp:DropDownList id="DDIncAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
Expense account: <asp:DropDownList id="DDExpnseAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
<asp:Panel id="pnlCtrls" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkCancel" runat="server" Text="Cancel" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton id="lnkDelete" runat="server" Text="Delete" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="Delete" />
<asp:LinkButton id="lnkNew" runat="server" Text="New" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="Update" />
<asp:LinkButton id="lnkGroup" runat="server" Text="Groups" />
<asp:ImageButton id="cmdGroup" runat="server" AlternateText="Groups" />
<asp:Button id="cmdFind" runat="server" Text="Find Code" />
<asp:TextBox id="txtFind" runat="server" /> <asp:Label id="lblExample" runat="server" Text="e.g Code" />
<asp:Label id="Label1" runat="server" />
<asp:CheckBox id="chk_Status" runat="server" AutoPostBack="true" Text="Active codes only" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
