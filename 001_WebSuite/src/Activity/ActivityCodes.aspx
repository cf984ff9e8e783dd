<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ActivityCodes" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body><form id="Form1" runat="server">
<asp:DataGrid id="gridActivity" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="ActivityID" HeaderText="ActivityID" SortExpression="ActivityID" />
<asp:BoundColumn DataField="ActivityCode" HeaderText="ActivityCode" SortExpression="ActivityCode" />
<asp:BoundColumn DataField="ActivitySub" HeaderText="ActivitySub" SortExpression="ActivitySub" />
<asp:BoundColumn DataField="ActivityDescription" HeaderText="ActivityDescription" SortExpression="ActivityDescription" />
<asp:BoundColumn DataField="ActivityBillable" HeaderText="ActivityBillable" SortExpression="ActivityBillable" />
<asp:BoundColumn DataField="Tax1_Rate" HeaderText="Tax1_Rate" SortExpression="Tax1_Rate" />
<asp:BoundColumn DataField="Tax2_Rate" HeaderText="Tax2_Rate" SortExpression="Tax2_Rate" />
<asp:BoundColumn DataField="Tax3_Rate" HeaderText="Tax3_Rate" SortExpression="Tax3_Rate" />
<asp:BoundColumn DataField="AC_BillRate" HeaderText="AC_BillRate" SortExpression="AC_BillRate" />
<asp:BoundColumn DataField="AC_CostRate" HeaderText="AC_CostRate" SortExpression="AC_CostRate" />
<asp:BoundColumn DataField="OTBR" HeaderText="OTBR" SortExpression="OTBR" />
<asp:BoundColumn DataField="AC_MinHours" HeaderText="AC_MinHours" SortExpression="AC_MinHours" />
<asp:BoundColumn DataField="IsInActive" HeaderText="IsInActive" SortExpression="IsInActive" />
</Columns></asp:DataGrid>
<asp:Label id="Label10" runat="server" />
<asp:Label id="Label9" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="lbtax1" runat="server" />
<asp:Label id="lbtax2" runat="server" />
<asp:Label id="lbtax3" runat="server" />
<asp:TextBox id="txtactrate3" runat="server" />
<asp:TextBox id="txtactcostrate" runat="server" />
<asp:TextBox id="txtactcode" runat="server" />
<asp:TextBox id="txtactsub" runat="server" />
<asp:TextBox id="txtactrat1" runat="server" />
<asp:TextBox id="txtactrat2" runat="server" />
<asp:TextBox id="txtactdesc" runat="server" />
<asp:TextBox id="txtactbillrate" runat="server" />
<asp:TextBox id="txtminhrs" runat="server" />
<asp:TextBox id="txtactmemo" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:TextBox id="txtactotbillrate" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtactcode" EnableClientScript="false" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="txtactdesc" EnableClientScript="false" />
<asp:Label id="Label12" runat="server" />
<asp:CheckBox id="chkBillable" runat="server" />
<asp:CheckBox id="chkinactive" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:DropDownList id="DDIncAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
<asp:DropDownList id="DDExpnseAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
<asp:Panel id="pnlCtrls" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkCancel" runat="server" Text="lnkCancel" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:LinkButton id="lnkNew" runat="server" Text="lnkNew" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:LinkButton id="lnkGroup" runat="server" Text="lnkGroup" />
<asp:ImageButton id="cmdGroup" runat="server" AlternateText="cmdGroup" />
<asp:Label id="lblExample" runat="server" />
<asp:Button id="cmdFind" runat="server" Text="cmdFind" />
<asp:TextBox id="txtFind" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:CheckBox id="chk_Status" runat="server" AutoPostBack="true" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
