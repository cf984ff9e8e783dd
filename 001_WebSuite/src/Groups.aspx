<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Groups" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body><form id="Form1" runat="server">
<asp:DataGrid id="gridGrps" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="GID" HeaderText="GID" SortExpression="GID" />
<asp:BoundColumn DataField="GNAME" HeaderText="GNAME" SortExpression="GNAME" />
<asp:BoundColumn DataField="IsInActive" HeaderText="IsInActive" SortExpression="IsInActive" />
</Columns></asp:DataGrid>
<asp:Label id="LblGroupId" runat="server" />
<asp:Label id="Label8" runat="server" />
<asp:TextBox id="txtGrpID" runat="server" />
<asp:TextBox id="txtGrpName" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtGrpID" ValidationGroup="Save" ErrorMessage="Enter a group ID." />
<asp:CheckBox id="chkinactive" runat="server" />
<asp:Panel id="pnlCtrls" runat="server"></asp:Panel>
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkCancel" runat="server" Text="lnkCancel" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:LinkButton id="lnkNew" runat="server" Text="lnkNew" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" ValidationGroup="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" ValidationGroup="Save" OnClientClick="return Page_ClientValidate('Save');" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="cmdHelp" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
</form></body></html>
