<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ActivityGroup" %>
<html>
<head><title>ActivityGroup</title><script type="text/javascript" src="../Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblNoGroup" runat="server" />
<asp:DataGrid id="gridActGrp" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="1000"><PagerStyle Visible="false" /><Columns>
<asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkSel" runat="server" />
</ItemTemplate></asp:TemplateColumn><asp:BoundColumn DataField="AGID" HeaderText="Group ID" SortExpression="AGID" />
<asp:BoundColumn DataField="AGDesc" HeaderText="Group name" SortExpression="AGDesc" />
</Columns></asp:DataGrid>
<asp:Label id="lblTitle" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="cmdNewHelp" runat="server" AlternateText="Help" />
<asp:LinkButton id="lnkNewHelp" runat="server" Text="Help" />
<asp:ImageButton id="cmdClearAll" runat="server" AlternateText="Clear all" />
<asp:LinkButton id="lnkClearAll" runat="server" Text="Clear all" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdReturn" runat="server" AlternateText="Return" />
<asp:LinkButton id="LnkReturn" runat="server" Text="Return" />
<asp:LinkButton id="lnkNew" runat="server" Text="New group" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New group" />
New group description: <asp:TextBox id="txtExpDesc" runat="server" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:CheckBox id="chkShowActiveOnly" runat="server" AutoPostBack="true" Text="Active codes only" />
<asp:Label id="Label1" runat="server" />
<asp:TextBox id="txtcActivityIDGr" runat="server" AutoPostBack="true" />
<asp:Image id="imgListActID" runat="server" AlternateText="Choose activity from list" />
<select id="lstMatch" size="6" style="display:none"></select>
<input type="hidden" id="Hidden1" value="0" />
Code: <asp:Label id="lblActCode" runat="server" />
Sub code: <asp:Label id="lblActSub" runat="server" />
<asp:Label id="lblSub" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Label id="lblNewGroupID" runat="server" />
Description: <asp:TextBox id="txtActivityDesc" runat="server" />
<asp:Panel id="pnlNewScheduleID" runat="server"></asp:Panel>
</form></body></html>
