<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ExpenseCodes" %>
<html>
<head id="Head1" runat="server"><title></title><script type="text/javascript" src="Script/General.js"></script><script type="text/javascript" src="Script/Codes.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Image id="imgCover" runat="server" />
<asp:DataGrid id="gridExp" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="ExpID" HeaderText="ID" SortExpression="ExpID" />
<asp:BoundColumn DataField="ExpCode" HeaderText="Code" SortExpression="ExpCode" />
<asp:BoundColumn DataField="ExpSub" HeaderText="Sub" SortExpression="ExpSub" />
<asp:BoundColumn DataField="ExpDescription" HeaderText="Description" SortExpression="ExpDescription" />
<asp:BoundColumn DataField="ExpCost" HeaderText="Cost" SortExpression="ExpCost" />
<asp:BoundColumn DataField="ExpMarkup" HeaderText="Markup" SortExpression="ExpMarkup" />
<asp:BoundColumn DataField="ExpBillable" HeaderText="Billable" SortExpression="ExpBillable" />
<asp:BoundColumn DataField="Reimbursable" HeaderText="Reimbursable" SortExpression="Reimbursable" />
<asp:BoundColumn DataField="Tax1_Rate" HeaderText="Tax1" SortExpression="Tax1_Rate" />
<asp:BoundColumn DataField="Tax2_Rate" HeaderText="Tax2" SortExpression="Tax2_Rate" />
<asp:BoundColumn DataField="Tax3_Rate" HeaderText="Tax3" SortExpression="Tax3_Rate" />
<asp:BoundColumn DataField="IsInActive" HeaderText="Inactive" SortExpression="IsInActive" />
<asp:BoundColumn DataField="IsProduct" HeaderText="Product" SortExpression="IsProduct" />
<asp:BoundColumn DataField="ExpType" HeaderText="Type" SortExpression="ExpType" />
</Columns></asp:DataGrid>
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtExpCode" EnableClientScript="false" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="txtExpDesc" EnableClientScript="false" />
Memo: <asp:TextBox id="txtExpMemo" runat="server" />
<asp:Label id="lblExpCodeTax3" runat="server" Text="Tax3:" />
<asp:TextBox id="txtExpTax3" runat="server" />
Markup: <asp:TextBox id="txtExpMark" runat="server" AutoPostBack="true" />
<asp:Label id="lblExpCodeTax2" runat="server" Text="Tax2:" /> <asp:TextBox id="txtExpTax2" runat="server" />
<asp:Label id="Label7" runat="server" />
<asp:Label id="lblExpCodeTax1" runat="server" Text="Tax1:" /> <asp:TextBox id="txtExpTax1" runat="server" />
<asp:Label id="Label6" runat="server" />
Expense code: <asp:TextBox id="txtExpCode" runat="server" />
<asp:CheckBox id="chkExpProd" runat="server" Text="Product" />
<asp:CheckBox id="chkExpInActive" runat="server" Text="Inactive" />
<asp:CheckBox id="chkExpRem" runat="server" Text="Reimbursable" />
<asp:CheckBox id="chkExpBillable" runat="server" Text="Billable" />
<asp:Label id="Label5" runat="server" />
Description: <asp:TextBox id="txtExpDesc" runat="server" />
Sub code: <asp:TextBox id="txtExpSub" runat="server" />
<asp:Label id="Label4" runat="server" />
Cost: <asp:TextBox id="txtExpCost" runat="server" />
<asp:Label id="Label3" runat="server" />
Expense ID: <asp:TextBox id="txtExpID" runat="server" />
<asp:Label id="lblMemo" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label8" runat="server" />
Expense account: <asp:DropDownList id="DDExpnseAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
Income account: <asp:DropDownList id="DDIncAccntID" runat="server" DataValueField="ID" DataTextField="ActName" />
<asp:Label id="Label9" runat="server" />
Type: <asp:DropDownList id="ddExpenseType" runat="server"><asp:ListItem Value="0">Other Charge Item</asp:ListItem><asp:ListItem Value="1">Inventory</asp:ListItem><asp:ListItem Value="2">Non-Inventory</asp:ListItem></asp:DropDownList>
<asp:Panel id="pnlOther" runat="server"></asp:Panel>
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
