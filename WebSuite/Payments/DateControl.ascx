<%@ Control Language="C#" AutoEventWireup="false" Inherits="DateControl" %>
<asp:TextBox ID="txtDate" runat="server" />
