<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.DORVEDOR_Payments.Payment" %>
<%@ Register TagPrefix="uc" TagName="DateControl" Src="DateControl.ascx" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
Earlier references (click one to use it): <asp:ListBox ID="lstbxReference" runat="server" /><br />
<asp:CheckBox ID="chkHidePaidInvoices" runat="server" Text="Hide paid invoices" AutoPostBack="true" />
Apply the payment by: <asp:DropDownList ID="ddViewBy" runat="server" AutoPostBack="true"><asp:ListItem Value="1">Client</asp:ListItem><asp:ListItem Value="2">Project</asp:ListItem><asp:ListItem Value="3">Invoice</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="chkShowActiveClientOnly" runat="server" Text="Active clients only" AutoPostBack="true" />
<asp:CheckBox ID="chkShowActiveProjectIDonly" runat="server" Text="Active projects only" AutoPostBack="true" />
<asp:CheckBox ID="chkApplyRet" runat="server" Text="Record the payment as a retainer" />
<asp:Label ID="lblPaymethod" runat="server" Text="Payment method:" />
<asp:DropDownList ID="ddPayMethod" runat="server"><asp:ListItem Value="1">Check</asp:ListItem><asp:ListItem Value="2">Cash</asp:ListItem><asp:ListItem Value="3">Credit</asp:ListItem><asp:ListItem Value="4">Writeoff</asp:ListItem><asp:ListItem Value="5">Other</asp:ListItem><asp:ListItem Value="6">Debit</asp:ListItem><asp:ListItem Value="7">Credit Card</asp:ListItem><asp:ListItem Value="8">EFT</asp:ListItem><asp:ListItem Value="9">Money Order</asp:ListItem><asp:ListItem Value="10">Use Retainer</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="chkAutoApply" runat="server" Text="Apply the amount to the invoices automatically" />
<asp:Label ID="lblAmount" runat="server" Text="Amount:" />
<asp:TextBox ID="txtAmount" runat="server" /><br />
Payment date: <uc:DateControl ID="Payment_DateControl" runat="server" /><br />
<asp:Panel ID="DatePannel" runat="server"></asp:Panel>
<asp:Label ID="lblClientRetainerAvailable" runat="server" />
<asp:TextBox ID="txtClientRetainerAvailable" runat="server" /><br />
<asp:Label ID="lblProjectRetainerAvailable" runat="server" />
<asp:TextBox ID="txtProjectRetainerAvailable" runat="server" /><br />
<asp:Label ID="lblBalance" runat="server" Text="Balance:" />
<asp:TextBox ID="txtBalance" runat="server" /><br />
<asp:Label ID="lblUnUsedPayment" runat="server" Text="Amount not applied:" />
<asp:TextBox ID="txtrem" runat="server" /><br />
<asp:Label ID="lblprojname" runat="server" />
<asp:Image ID="lstproject" runat="server" AlternateText="Choose a project from a list" />
Selected payment ID: <asp:TextBox ID="txtPreviousPayment" runat="server" /><br />
<asp:Label ID="lblReference" runat="server" Text="Reference:" />
<asp:TextBox ID="txtReference" runat="server" /><br />
<asp:Label ID="lblMemo" runat="server" Text="Memo:" />
<asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" /><br />
<asp:Label ID="lblClient_Inv_ID" runat="server" />
<asp:TextBox ID="txtInv_ClientID" runat="server" AutoPostBack="true" /><br />
<asp:Label ID="lblProjectID" runat="server" />
<asp:TextBox ID="txtProjectID" runat="server" AutoPostBack="true" /><br />
<asp:ImageButton ID="cmdRefresh" runat="server" AlternateText="Show invoices" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="Show invoices" />
<asp:Label ID="lblPreviousPayments" runat="server" Text="Previous payments:" />
<asp:DataGrid ID="gridPreviousPayments" runat="server" AutoGenerateColumns="false" AllowPaging="true">
<Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="TransactionInvNum" />
<asp:BoundColumn DataField="PaymentID" />
<asp:BoundColumn DataField="ClientID" />
<asp:BoundColumn DataField="PayDate" />
<asp:BoundColumn DataField="PayAmt" />
<asp:BoundColumn DataField="TransactionPayAmtApplied" />
<asp:BoundColumn DataField="PayID" Visible="false" />
<asp:BoundColumn DataField="PayRef" HeaderText="Reference" />
<asp:BoundColumn DataField="PayMethod" HeaderText="Method" />
<asp:BoundColumn DataField="PayMemo" HeaderText="Memo" />
<asp:BoundColumn DataField="PayRetainer" HeaderText="Retainer" />
</Columns>
</asp:DataGrid>
<asp:Image ID="lstclient" runat="server" AlternateText="Choose a client from a list" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
Earlier memos (click one to use it): <asp:ListBox ID="lstbxmemo" runat="server" /><br />
<asp:DataGrid ID="grdApplyPayments" runat="server" AutoGenerateColumns="false" AllowPaging="true" PagerStyle-Position="TopAndBottom">
<Columns>
<asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="chkSelInv" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate> <asp:TextBox ID="txtAmntApp" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate> <asp:TextBox ID="txtLateFeeApp" runat="server" Text="0" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="ProjectID" />
<asp:BoundColumn DataField="InvNum" />
<asp:BoundColumn DataField="InvDate" />
<asp:BoundColumn DataField="NetBill" />
<asp:BoundColumn DataField="Paid" />
<asp:BoundColumn DataField="Bal" />
<asp:BoundColumn DataField="LateFee" />
<asp:BoundColumn DataField="Foreign" />
<asp:TemplateColumn HeaderText="Journal"><ItemTemplate><asp:LinkButton ID="lstProjJournal" runat="server" Text="Journal" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
Retainer applied by the selected payment: <asp:TextBox ID="lblJsRtn" runat="server" /><br />
<asp:ImageButton ID="imgcover" runat="server" AlternateText="Page cover" />
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete the selected payment" />
<asp:ImageButton ID="btnClose" runat="server" AlternateText="Close" />
<asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnPrint" runat="server" AlternateText="Print" />
<asp:ImageButton ID="btnDelete" runat="server" AlternateText="Delete the selected payment" />
<asp:LinkButton ID="lnkNew" runat="server" Text="New payment" />
<asp:ImageButton ID="btnNew" runat="server" AlternateText="New payment" />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save the payment" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save the payment" />
<asp:Label ID="lblRows" runat="server" Text="Rows per page:" />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList><br />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
</form></body></html>
