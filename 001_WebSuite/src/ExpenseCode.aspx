<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ExpenseCodes" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body><form id="Form1" runat="server">
<asp:Image id="imgCover" runat="server" />
<asp:DataGrid id="gridExp" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="ExpID" HeaderText="ExpID" SortExpression="ExpID" />
<asp:BoundColumn DataField="ExpCode" HeaderText="ExpCode" SortExpression="ExpCode" />
<asp:BoundColumn DataField="ExpSub" HeaderText="ExpSub" SortExpression="ExpSub" />
<asp:BoundColumn DataField="ExpDescription" HeaderText="ExpDescription" SortExpression="ExpDescription" />
<asp:BoundColumn DataField="ExpCost" HeaderText="ExpCost" SortExpression="ExpCost" />
<asp:BoundColumn DataField="ExpMarkup" HeaderText="ExpMarkup" SortExpression="ExpMarkup" />
<asp:BoundColumn DataField="ExpBillable" HeaderText="ExpBillable" SortExpression="ExpBillable" />
<asp:BoundColumn DataField="Reimbursable" HeaderText="Reimbursable" SortExpression="Reimbursable" />
<asp:BoundColumn DataField="Tax1_Rate" HeaderText="Tax1_Rate" SortExpression="Tax1_Rate" />
<asp:BoundColumn DataField="Tax2_Rate" HeaderText="Tax2_Rate" SortExpression="Tax2_Rate" />
<asp:BoundColumn DataField="Tax3_Rate" HeaderText="Tax3_Rate" SortExpression="Tax3_Rate" />
<asp:BoundColumn DataField="IsInActive" HeaderText="IsInActive" SortExpression="IsInActive" />
<asp:BoundColumn DataField="IsProduct" HeaderText="IsProduct" SortExpression="IsProduct" />
<asp:BoundColumn DataField="ExpType" HeaderText="ExpType" SortExpression="ExpType" />
</Columns></asp:DataGrid>
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtExpCode" EnableClientScript="false" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="txtExpDesc" EnableClientScript="false" />
<asp:TextBox id="txtExpMemo" runat="server" />
<asp:Label id="lblExpCodeTax3" runat="server" />
<asp:TextBox id="txtExpTax3" runat="server" />
<asp:Label id="lblExpCodeTax2" runat="server" />
<asp:TextBox id="txtExpMark" runat="server" AutoPostBack="true" />
<asp:Label id="lblExpCodeTax1" runat="server" />
<asp:TextBox id="txtExpTax2" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:TextBox id="txtExpTax1" runat="server" />
<asp:Label id="Label6" runat="server" />
<asp:TextBox id="txtExpCode" runat="server" />
<asp:CheckBox id="chkExpProd" runat="server" />
<asp:CheckBox id="chkExpInActive" runat="server" />
<asp:CheckBox id="chkExpRem" runat="server" />
<asp:CheckBox id="chkExpBillable" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:TextBox id="txtExpDesc" runat="server" />
<asp:TextBox id="txtExpSub" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:TextBox id="txtExpCost" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:TextBox id="txtExpID" runat="server" />
<asp:Label id="lblMemo" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:DropDownList id="DDExpnseAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
<asp:DropDownList id="DDIncAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
<asp:Label id="Label9" runat="server" />
<asp:DropDownList id="ddExpenseType" runat="server"><asp:ListItem Value="0">Other Charge Item</asp:ListItem><asp:ListItem Value="1">Inventory</asp:ListItem><asp:ListItem Value="2">Non-Inventory</asp:ListItem></asp:DropDownList>
<asp:Panel id="pnlOther" runat="server"></asp:Panel>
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
