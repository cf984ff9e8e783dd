<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.AddNewEFS" %>
<html>
<head><title>AddNewEFS</title></head>
<body><form id="Form1" runat="server">
<asp:Label id="lblSchedID" runat="server" />
<asp:Label id="lblSchedDesc" runat="server" />
<asp:CheckBox id="chkBasedOn" runat="server" />
<asp:DropDownList id="ddbasedOn" runat="server" />
<asp:TextBox id="txtNewScheduleDesc" runat="server" />
<asp:TextBox id="txtNewScheduleID" runat="server" />
<asp:Panel id="pnlNewScheduleID" runat="server"></asp:Panel>
<asp:Label id="Label4" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="img_NHelp" runat="server" AlternateText="img_NHelp" />
<asp:ImageButton id="img_NCancel" runat="server" AlternateText="img_NCancel" />
<asp:ImageButton id="img_Nsave" runat="server" AlternateText="img_Nsave" />
<asp:LinkButton id="lnk_Nsave" runat="server" Text="lnk_Nsave" />
<asp:LinkButton id="lnk_NCancel" runat="server" Text="lnk_NCancel" />
<asp:LinkButton id="lnk_NHelp" runat="server" Text="lnk_NHelp" />
<asp:Panel id="Panel2" runat="server"></asp:Panel>
</form></body></html>
