<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ActivityGroup" %>
<html>
<head><title>ActivityGroup</title></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblNoGroup" runat="server" />
<asp:DataGrid id="gridActGrp" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="1000"><PagerStyle Visible="false" /><Columns>
<asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkSel" runat="server" />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="AGID" HeaderText="AGID" SortExpression="AGID" />
<asp:BoundColumn DataField="AGDesc" HeaderText="AGDesc" SortExpression="AGDesc" />
</Columns></asp:DataGrid>
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="cmdNewHelp" runat="server" AlternateText="cmdNewHelp" />
<asp:LinkButton id="lnkNewHelp" runat="server" Text="lnkNewHelp" />
<asp:ImageButton id="cmdClearAll" runat="server" AlternateText="cmdClearAll" />
<asp:LinkButton id="lnkClearAll" runat="server" Text="lnkClearAll" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdReturn" runat="server" AlternateText="cmdReturn" />
<asp:LinkButton id="LnkReturn" runat="server" Text="LnkReturn" />
<asp:LinkButton id="lnkNew" runat="server" Text="lnkNew" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:TextBox id="txtExpDesc" runat="server" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:CheckBox id="chkShowActiveOnly" runat="server" AutoPostBack="true" />
<asp:TextBox id="txtcActivityIDGr" runat="server" AutoPostBack="true" />
<asp:Image id="imgListActID" runat="server" />
<asp:Label id="lblActCode" runat="server" />
<asp:Label id="lblActSub" runat="server" />
<asp:Label id="lblSub" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="lblNewGroupID" runat="server" />
<asp:TextBox id="txtActivityDesc" runat="server" />
<asp:Panel id="pnlNewScheduleID" runat="server"></asp:Panel>
</form></body></html>
