<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Client_ClientContact" %>
<html>
<head runat="server" id="Head1"><title id="title1" runat="server"></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridClientContact" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="CliConID" HeaderText="CliConID" SortExpression="CliConID" /><asp:BoundColumn DataField="CliConCompany" HeaderText="CliConCompany" SortExpression="CliConCompany" /><asp:BoundColumn DataField="CliconFName" HeaderText="CliconFName" SortExpression="CliconFName" /><asp:BoundColumn DataField="CliConLName" HeaderText="CliConLName" SortExpression="CliConLName" /><asp:BoundColumn DataField="CliConMain" HeaderText="CliConMain" SortExpression="CliConMain" /></Columns></asp:DataGrid>
<asp:Label ID="Label57" runat="server" /><br />
<asp:CheckBox ID="chkCliMainContact" runat="server" /><br />
<asp:TextBox ID="txtCliCo" runat="server" /><br />
<asp:Label ID="lblCliID" runat="server" /><br />
<asp:Label ID="lblName" runat="server" /><br />
<asp:Label ID="lblCompany" runat="server" /><br />
<asp:Label ID="lblStreet" runat="server" /><br />
<asp:Label ID="lblMemo" runat="server" /><br />
<asp:TextBox ID="txtCliMemo" runat="server" /><br />
<asp:TextBox ID="txtCliSt" runat="server" /><br />
<asp:TextBox ID="txtCliConID" runat="server" /><br />
<asp:Label ID="LblTilte" runat="server" /><br />
<asp:Label ID="LblMobile" runat="server" /><br />
<asp:Label ID="LblCity" runat="server" /><br />
<asp:TextBox ID="txtCliMobile" runat="server" /><br />
<asp:Label ID="lblClientZip" runat="server" /><br />
<asp:TextBox ID="txtStreet2" runat="server" /><br />
<asp:Label ID="LblEmail" runat="server" /><br />
<asp:Label ID="LblDeptt" runat="server" /><br />
<asp:TextBox ID="txtcClientID" runat="server" AutoPostBack="True" /><br /><input type="hidden" id="Hidden1" name="Hidden1" value="0" /><input type="hidden" id="Hidden2" name="Hidden2" value="0" /><input type="hidden" id="HdnChkReportWinFocus" name="HdnChkReportWinFocus" value="0" />
<asp:Image ID="imgListCli" runat="server" /><br />
<asp:DropDownList ID="ddClientSalute" runat="server"><asp:ListItem></asp:ListItem><asp:ListItem>Mr.</asp:ListItem><asp:ListItem>Mrs.</asp:ListItem><asp:ListItem>Ms.</asp:ListItem><asp:ListItem>Miss</asp:ListItem><asp:ListItem>Dr.</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="LblFirstname" runat="server" /><br />
<asp:TextBox ID="txtFName" runat="server" /><br />
<asp:Label ID="LblMi" runat="server" /><br />
<asp:TextBox ID="txtMI" runat="server" /><br />
<asp:Label ID="LblLastname" runat="server" /><br />
<asp:TextBox ID="txtLastName" runat="server" /><br />
<asp:Label ID="Label3" runat="server" /><br />
<asp:Label ID="lblClientState" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="LblWork" runat="server" /><br />
<asp:TextBox ID="TxtCliWork" runat="server" /><br />
<asp:Label ID="Label12" runat="server" /><br />
<asp:TextBox ID="txtExt" runat="server" /><br />
<asp:Label ID="LblHome" runat="server" /><br />
<asp:TextBox ID="txtCliHomePhone" runat="server" /><br />
<asp:Label ID="LblFax" runat="server" /><br />
<asp:TextBox ID="txtFax" runat="server" /><br />
<asp:Label ID="LblHomeFax" runat="server" /><br />
<asp:TextBox ID="TxtCliHomeFax" runat="server" /><br />
<asp:Label ID="LblPagar" runat="server" /><br />
<asp:TextBox ID="TxtCliPager" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label21" runat="server" /><br />
<asp:TextBox ID="txtCliDeptt" runat="server" /><br />
<asp:TextBox ID="txtCliTitle" runat="server" /><br />
<asp:TextBox ID="txtCliCity" runat="server" /><br />
<asp:TextBox ID="txtCliState" runat="server" /><br />
<asp:TextBox ID="txtCliZip" runat="server" /><br />
<asp:TextBox ID="txtCliEmail" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:Label ID="LbLClient" runat="server" /><br />
<asp:Panel ID="ClientGeneral" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /><br />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" /><br />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" /><br />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /><br />
<asp:TextBox ID="txtFind" runat="server" /><br />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /><br />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" /><br />
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /><br />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" /><br />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /><br />
<asp:Button ID="cmdFind" runat="server" Text="Find" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:LinkButton ID="lnkClone" runat="server" Text="Clone" /><br />
<asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
</form>
</body>
</html>
