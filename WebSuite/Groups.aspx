<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Groups" %>
<html>
<head id="Head1" runat="server"><title></title><script type="text/javascript" src="Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:DataGrid id="gridGrps" runat="server" AutoGenerateColumns="false" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="GID" HeaderText="Group ID" SortExpression="GID" />
<asp:BoundColumn DataField="GNAME" HeaderText="Group name" SortExpression="GNAME" />
<asp:BoundColumn DataField="IsInActive" HeaderText="Inactive" SortExpression="IsInActive" />
</Columns></asp:DataGrid>
<asp:Label id="LblGroupId" runat="server" />
<asp:Label id="Label8" runat="server" />
Group ID: <asp:TextBox id="txtGrpID" runat="server" />
Group name: <asp:TextBox id="txtGrpName" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtGrpID" ValidationGroup="Save" ErrorMessage="Enter a group ID." />
<asp:CheckBox id="chkinactive" runat="server" Text="Inactive" />
<asp:Panel id="pnlCtrls" runat="server"></asp:Panel>
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkCancel" runat="server" Text="Cancel" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkDelete" runat="server" Text="Delete" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="Delete" />
<asp:LinkButton id="lnkNew" runat="server" Text="New" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" ValidationGroup="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" ValidationGroup="Save" OnClientClick="return Page_ClientValidate('Save');" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="Update" />
<asp:ImageButton id="cmdHelp" runat="server" AlternateText="Help" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
</form></body></html>
