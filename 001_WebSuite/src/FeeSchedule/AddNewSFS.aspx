<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.AddNewSFS" %>
<html>
<head><title>AddNewSFS</title></head>
<body><form id="Form1" runat="server">
<asp:TextBox id="txtNewScheduleID" runat="server" />
<asp:TextBox id="txtNewScheduleDesc" runat="server" />
<asp:ImageButton id="img_Nsave" runat="server" AlternateText="img_Nsave" />
</form></body></html>
