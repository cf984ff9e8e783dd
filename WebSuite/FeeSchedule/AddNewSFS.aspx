<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.AddNewSFS" %>
<html>
<head><title>AddNewSFS</title></head>
<body><form id="Form1" runat="server">
Schedule ID: <asp:TextBox id="txtNewScheduleID" runat="server" />
Description: <asp:TextBox id="txtNewScheduleDesc" runat="server" />
<asp:ImageButton id="img_Nsave" runat="server" AlternateText="Save" />
</form></body></html>
