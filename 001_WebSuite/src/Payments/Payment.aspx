<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.DORVEDOR_Payments.Payment" %>
<%@ Register TagPrefix="uc" TagName="DateControl" Src="DateControl.ascx" %>
<html><head runat="server"><title></title><script type="text/javascript" src="../Script/Billing.js"></script></head><body>
<form id="Form1" runat="server">
<asp:ListBox ID="lstbxReference" runat="server" />
<asp:CheckBox ID="chkHidePaidInvoices" runat="server" AutoPostBack="true" />
<asp:Label ID="lblReference" runat="server" />
<asp:DropDownList ID="ddViewBy" runat="server" AutoPostBack="true"><asp:ListItem Value="1">Client</asp:ListItem><asp:ListItem Value="2">Project</asp:ListItem><asp:ListItem Value="3">Invoice</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblClient_Inv_ID" runat="server" />
<asp:Label ID="lblProjectID" runat="server" />
<asp:CheckBox ID="chkShowActiveClientOnly" runat="server" AutoPostBack="true" />
<asp:CheckBox ID="chkShowActiveProjectIDonly" runat="server" AutoPostBack="true" />
<asp:CheckBox ID="chkApplyRet" runat="server" />
<asp:DropDownList ID="ddPayMethod" runat="server"><asp:ListItem Value="1">Check</asp:ListItem><asp:ListItem Value="2">Cash</asp:ListItem><asp:ListItem Value="3">Credit</asp:ListItem><asp:ListItem Value="4">Writeoff</asp:ListItem><asp:ListItem Value="5">Other</asp:ListItem><asp:ListItem Value="6">Debit</asp:ListItem><asp:ListItem Value="7">Credit Card</asp:ListItem><asp:ListItem Value="8">EFT</asp:ListItem><asp:ListItem Value="9">Money Order</asp:ListItem><asp:ListItem Value="10">Use Retainer</asp:ListItem></asp:DropDownList>
<asp:CheckBox ID="chkAutoApply" runat="server" />
<asp:TextBox ID="txtAmount" runat="server" />
<asp:Label ID="lblMemo" runat="server" />
<uc:DateControl ID="Payment_DateControl" runat="server" />
<asp:Panel ID="DatePannel" runat="server"></asp:Panel>
<asp:Label ID="lblClientRetainerAvailable" runat="server" />
<asp:Label ID="lblProjectRetainerAvailable" runat="server" />
<asp:TextBox ID="txtClientRetainerAvailable" runat="server" />
<asp:TextBox ID="txtProjectRetainerAvailable" runat="server" />
<asp:Label ID="lblBalance" runat="server" />
<asp:Label ID="lblUnUsedPayment" runat="server" />
<asp:TextBox ID="txtBalance" runat="server" />
<asp:TextBox ID="txtrem" runat="server" />
<asp:Label ID="lblprojname" runat="server" />
<asp:Image ID="lstproject" runat="server" />
<asp:Label ID="lblPreviousPayments" runat="server" />
<asp:Label ID="lblPaymethod" runat="server" />
<asp:Label ID="lblAmount" runat="server" />
<asp:TextBox ID="txtPreviousPayment" runat="server" />
<asp:TextBox ID="txtReference" runat="server" />
<asp:TextBox ID="txtMemo" runat="server" TextMode="MultiLine" />
<asp:TextBox ID="txtInv_ClientID" runat="server" AutoPostBack="true" />
<asp:TextBox ID="txtProjectID" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="cmdRefresh" runat="server" />
<asp:LinkButton ID="lnkRefresh" runat="server" Text="lnkRefresh" />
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
<asp:Image ID="lstclient" runat="server" />
<asp:Panel ID="pnlMain" runat="server"></asp:Panel>
<asp:ListBox ID="lstbxmemo" runat="server" />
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
<asp:TextBox ID="lblJsRtn" runat="server" />
<asp:ImageButton ID="imgcover" runat="server" />
<asp:LinkButton ID="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="lnkCancel" />
<asp:LinkButton ID="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton ID="lnkPrint" runat="server" Text="lnkPrint" />
<asp:LinkButton ID="lnkDelete" runat="server" Text="lnkDelete" />
<asp:ImageButton ID="btnClose" runat="server" />
<asp:ImageButton ID="btnCancel" runat="server" />
<asp:ImageButton ID="btnPrint" runat="server" />
<asp:ImageButton ID="btnDelete" runat="server" />
<asp:LinkButton ID="lnkNew" runat="server" Text="lnkNew" />
<asp:ImageButton ID="btnNew" runat="server" />
<asp:LinkButton ID="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton ID="btnSave" runat="server" />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="true"><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="50">50</asp:ListItem><asp:ListItem Value="100">100</asp:ListItem></asp:DropDownList>
<asp:Label ID="lblRows" runat="server" />
<asp:Panel ID="pnlTB" runat="server"></asp:Panel>
</form></body></html>
