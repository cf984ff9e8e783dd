<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Report_View" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="WebSuite" %>
<html>
<head><title>Report_View</title><script type="text/javascript" src="../Script/General.js"></script><script type="text/javascript" src="../Script/Settings.js"></script></head>
<body><form id="Form1" runat="server">
<asp:LinkButton id="lnkExport" runat="server" Text="Export" />
as <asp:DropDownList id="cmbExportType" runat="server" />
<asp:ImageButton id="cmdClose" runat="server" AlternateText="Close" />
<asp:LinkButton id="lnkPrint" runat="server" Text="Print" />
<asp:ImageButton id="cmdPrint" runat="server" AlternateText="Print" />
<asp:LinkButton id="lnkHelp" runat="server" Text="Help" />
<asp:LinkButton id="lnkClose" runat="server" Text="Close" />
<asp:LinkButton id="lnkfirst" runat="server" Text="First page" />
<asp:LinkButton id="lnknext" runat="server" Text="Next page" />
<asp:LinkButton id="lnkprev" runat="server" Text="Previous page" />
<asp:LinkButton id="lnklnklast" runat="server" Text="Last page" />
<asp:Label id="Label3" runat="server" />
<asp:Panel id="Panel3" runat="server"></asp:Panel>
<asp:Label id="Label1" runat="server" />
<asp:Panel id="pnlHeaderLeft" runat="server"></asp:Panel>
<CR:CrystalReportViewer id="CrystalReportViewer1" runat="server" />
<asp:Panel id="pnlHeaderRight" runat="server"></asp:Panel>
<asp:Panel id="pnlReportViewer" runat="server"></asp:Panel>
<asp:Panel id="Panel1" runat="server"></asp:Panel>
<asp:Button id="Button1" runat="server" Text="Button1" />
<asp:Label id="Label2" runat="server" />
</form></body></html>
