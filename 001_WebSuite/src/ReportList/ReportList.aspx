<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ReportList" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body><form id="Form1" runat="server">
<asp:Image id="imgCover" runat="server" />
<asp:DataGrid id="gridReportList" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="ReportID" HeaderText="ReportID" SortExpression="ReportID" />
<asp:BoundColumn DataField="ReportName" HeaderText="ReportName" SortExpression="ReportName" />
<asp:BoundColumn DataField="ReportFileName" HeaderText="ReportFileName" SortExpression="ReportFileName" />
<asp:BoundColumn DataField="ReportGroup" HeaderText="ReportGroup" SortExpression="ReportGroup" />
</Columns></asp:DataGrid>
<asp:TextBox id="txtReportName" runat="server" />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label1" runat="server" />
<asp:TextBox id="txtGroupName" runat="server" />
<asp:TextBox id="txtReportFile" runat="server" />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:Button id="cmdBrowse" runat="server" Text="cmdBrowse" />
<asp:TextBox id="Textbox1" runat="server" />
<asp:FileUpload id="FileUpload1" runat="server" />
<asp:Label id="Label2" runat="server" />
<asp:Panel id="pnlOther" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="lnkClose" />
<asp:LinkButton id="lnkCancel" runat="server" Text="lnkCancel" />
<asp:LinkButton id="lnkHelp" runat="server" Text="lnkHelp" />
<asp:LinkButton id="lnkPrint" runat="server" Text="lnkPrint" />
<asp:LinkButton id="lnkDelete" runat="server" Text="lnkDelete" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="cmdClose" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="cmdCancel" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="cmdPrint" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="cmdDelete" />
<asp:LinkButton id="lnkNew" runat="server" Text="lnkNew" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="cmdNew" />
<asp:LinkButton id="lnkSave" runat="server" Text="lnkSave" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="cmdSave" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="cmdUpdate" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="lnkUpdate" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
<asp:Panel id="pnlHeader" runat="server"></asp:Panel>
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
