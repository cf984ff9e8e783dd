<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.CustomLabel" %>
<html>
<head><title>CustomLabel</title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/CustomLabel.js"></script></head>
<body><form id="form1" runat="server">
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="Update" />
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkDelete" runat="server" Text="Reset" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="Reset" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:Label id="lblMsg" runat="server" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="Help" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:HiddenField id="hidoprstatus" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="Label8" runat="server" />
Predefined masks: <asp:DropDownList id="cmbMask" runat="server" /><br />
Data type: <asp:DropDownList id="cmbDataType" runat="server" /><br />
Mask: <asp:TextBox id="txtMask" runat="server" /><br />
Caption: <asp:TextBox id="txtcaption" runat="server" /><br />
<asp:Label id="Label1" runat="server" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:Label id="Label3" runat="server" />
<asp:Label id="Label4" runat="server" />
Table: <asp:TextBox id="lblTableName" runat="server" /><br />
Field: <asp:TextBox id="lblFieldName" runat="server" /><br />
<asp:Image id="Image1" runat="server" />
Choose a label: <asp:TreeView id="trvCustomLabel" runat="server"><Nodes><asp:TreeNode Text="Custom Label">
<asp:TreeNode Text="Company"><asp:TreeNode Text="Caption" /><asp:TreeNode Text="Main Expense Tax (MET)" /><asp:TreeNode Text="Main Service Tax (MST)" /></asp:TreeNode>
<asp:TreeNode Text="Employee"><asp:TreeNode Text="Caption" /><asp:TreeNode Text="Custom1" /><asp:TreeNode Text="Custom2" /><asp:TreeNode Text="Custom3" /><asp:TreeNode Text="Custom4" /><asp:TreeNode Text="Custom5" /></asp:TreeNode>
<asp:TreeNode Text="Time Entry"><asp:TreeNode Text="Caption" /><asp:TreeNode Text="Flag1" /><asp:TreeNode Text="Flag2" /><asp:TreeNode Text="Flag3" /></asp:TreeNode>
<asp:TreeNode Text="Vendor"><asp:TreeNode Text="Caption" /><asp:TreeNode Text="Custom1" /><asp:TreeNode Text="Custom2" /><asp:TreeNode Text="Custom3" /><asp:TreeNode Text="Custom4" /><asp:TreeNode Text="Custom5" /></asp:TreeNode>
<asp:TreeNode Text="Expense Log"><asp:TreeNode Text="Caption" /></asp:TreeNode>
<asp:TreeNode Text="Project"><asp:TreeNode Text="Caption" /><asp:TreeNode Text="Custom1" /><asp:TreeNode Text="Custom2" /><asp:TreeNode Text="Custom3" /><asp:TreeNode Text="Custom4" /><asp:TreeNode Text="Custom5" /><asp:TreeNode Text="Custom6" /><asp:TreeNode Text="Custom7" /><asp:TreeNode Text="Code" /><asp:TreeNode Text="Phase" /><asp:TreeNode Text="Due Date" /></asp:TreeNode>
<asp:TreeNode Text="Expense Code"><asp:TreeNode Text="Caption" /></asp:TreeNode>
<asp:TreeNode Text="Client"><asp:TreeNode Text="Caption" /><asp:TreeNode Text="Custom1" /><asp:TreeNode Text="Custom2" /><asp:TreeNode Text="Custom3" /><asp:TreeNode Text="Custom4" /><asp:TreeNode Text="Custom5" /></asp:TreeNode>
<asp:TreeNode Text="Activity Code"><asp:TreeNode Text="Caption" /><asp:TreeNode Text="Tax1" /><asp:TreeNode Text="Tax2" /><asp:TreeNode Text="Tax3" /></asp:TreeNode>
<asp:TreeNode Text="Budget"><asp:TreeNode Text="Caption" /></asp:TreeNode>
<asp:TreeNode Text="Estimate"><asp:TreeNode Text="Caption" /></asp:TreeNode>
<asp:TreeNode Text="Client Contact"><asp:TreeNode Text="Caption" /></asp:TreeNode>
<asp:TreeNode Text="State Label" /><asp:TreeNode Text="Zip Label" /><asp:TreeNode Text="Phone" /><asp:TreeNode Text="Fax" />
</asp:TreeNode></Nodes></asp:TreeView>
<asp:Panel id="pnlTreeview" runat="server"></asp:Panel>
<asp:Panel id="Panel2" runat="server"></asp:Panel>
</form></body></html>
