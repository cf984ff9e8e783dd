<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.AddNewEFS" %>
<html>
<head><title>AddNewEFS</title><script type="text/javascript" src="../Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:CheckBox id="chkBasedOn" runat="server" Text="Based on schedule:" />
<asp:DropDownList id="ddbasedOn" runat="server" />
<asp:Label id="lblSchedDesc" runat="server" Text="Description:" /> <asp:TextBox id="txtNewScheduleDesc" runat="server" />
<asp:Label id="lblSchedID" runat="server" Text="Schedule ID:" /> <asp:TextBox id="txtNewScheduleID" runat="server" />
<asp:Panel id="pnlNewScheduleID" runat="server"></asp:Panel>
<asp:Label id="Label4" runat="server" />
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:ImageButton id="img_NHelp" runat="server" AlternateText="Help" />
<asp:ImageButton id="img_NCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton id="img_Nsave" runat="server" AlternateText="Save" />
<asp:LinkButton id="lnk_Nsave" runat="server" Text="Save" />
<asp:LinkButton id="lnk_NCancel" runat="server" Text="Cancel" />
<asp:LinkButton id="lnk_NHelp" runat="server" Text="Help" />
<asp:Panel id="Panel2" runat="server"></asp:Panel>
</form></body></html>
