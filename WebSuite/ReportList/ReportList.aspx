<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.ReportList" %>
<html>
<head id="Head1" runat="server"><title></title><script type="text/javascript" src="../Script/General.js"></script></head>
<body><form id="Form1" runat="server">
<asp:Image id="imgCover" runat="server" />
<asp:DataGrid id="gridReportList" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" AllowSorting="true"><Columns>
<asp:ButtonColumn CommandName="Select" Text="Select" />
<asp:BoundColumn DataField="ReportID" HeaderText="ReportID" SortExpression="ReportID" />
<asp:BoundColumn DataField="ReportName" HeaderText="ReportName" SortExpression="ReportName" />
<asp:BoundColumn DataField="ReportFileName" HeaderText="ReportFileName" SortExpression="ReportFileName" />
<asp:BoundColumn DataField="ReportGroup" HeaderText="ReportGroup" SortExpression="ReportGroup" />
</Columns></asp:DataGrid>
Report name: <asp:TextBox id="txtReportName" runat="server" /><br />
<asp:Label id="Label5" runat="server" />
<asp:Label id="Label1" runat="server" />
Report group: <asp:TextBox id="txtGroupName" runat="server" /><br />
Report file name: <asp:TextBox id="txtReportFile" runat="server" /><br />
<asp:Label id="Label4" runat="server" />
<asp:Label id="Label3" runat="server" />
<asp:Button id="cmdBrowse" runat="server" Text="Browse for a report file" />
Report file chosen by browsing: <asp:TextBox id="Textbox1" runat="server" /><br />
Upload a report file: <asp:FileUpload id="FileUpload1" runat="server" /><br />
<asp:Label id="Label2" runat="server" />
<asp:Panel id="pnlOther" runat="server"></asp:Panel>
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkCancel" runat="server" Text="Cancel" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:LinkButton id="lnkDelete" runat="server" Text="Delete" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:ImageButton id="cmdCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:ImageButton id="cmdDelete" runat="server" AlternateText="Delete" />
<asp:LinkButton id="lnkNew" runat="server" Text="New" />
<asp:ImageButton id="cmdNew" runat="server" AlternateText="New" />
<asp:LinkButton id="lnkSave" runat="server" Text="Save" />
<asp:ImageButton id="cmdSave" runat="server" AlternateText="Save" />
<asp:ImageButton id="cmdUpdate" runat="server" AlternateText="Update" />
<asp:LinkButton id="lnkUpdate" runat="server" Text="Update" />
<asp:Panel id="pnlTB" runat="server"></asp:Panel>
<asp:Panel id="pnlHeader" runat="server"></asp:Panel>
<asp:HiddenField id="txtDecPlaces" runat="server" />
</form></body></html>
