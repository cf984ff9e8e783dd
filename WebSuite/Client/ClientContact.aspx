<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Client_ClientContact" %>
<html>
<head runat="server" id="Head1"><title id="title1" runat="server"></title>
<script src="../Script/General.js" type="text/javascript"></script>
<script src="../Script/People.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="gridClientContact" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="CliConID" HeaderText="Contact ID" SortExpression="CliConID" /><asp:BoundColumn DataField="CliConCompany" HeaderText="Company" SortExpression="CliConCompany" /><asp:BoundColumn DataField="CliconFName" HeaderText="First name" SortExpression="CliconFName" /><asp:BoundColumn DataField="CliConLName" HeaderText="Last name" SortExpression="CliConLName" /><asp:BoundColumn DataField="CliConMain" HeaderText="Main contact" SortExpression="CliConMain" /></Columns></asp:DataGrid>
<asp:Label ID="Label57" runat="server" /><br />
<asp:CheckBox ID="chkCliMainContact" Text="Main contact" runat="server" /><br />
<asp:Label ID="lblCompany" Text="Company:" runat="server" /> <asp:TextBox ID="txtCliCo" runat="server" /><br />
<asp:Label ID="lblCliID" runat="server" /><br />
<asp:Label ID="lblName" runat="server" /><br />
<asp:Label ID="lblStreet" runat="server" /><br />
<asp:Label ID="lblMemo" Text="Memo:" runat="server" /> <asp:TextBox ID="txtCliMemo" runat="server" /><br />
Street: <asp:TextBox ID="txtCliSt" runat="server" /><br />
Contact ID: <asp:TextBox ID="txtCliConID" runat="server" /><br />
<asp:Label ID="LblTilte" runat="server" /><br />
<asp:Label ID="LblMobile" runat="server" /><br />
<asp:Label ID="LblCity" runat="server" /><br />
Mobile: <asp:TextBox ID="txtCliMobile" runat="server" /><br />
Street 2: <asp:TextBox ID="txtStreet2" runat="server" /><br />
<asp:Label ID="LblEmail" runat="server" /><br />
<asp:Label ID="LblDeptt" runat="server" /><br />
<asp:Label ID="LbLClient" Text="Client ID:" runat="server" /> <asp:TextBox ID="txtcClientID" runat="server" AutoPostBack="True" /><br /><input type="hidden" id="Hidden1" name="Hidden1" value="0" /><input type="hidden" id="Hidden2" name="Hidden2" value="0" /><input type="hidden" id="HdnChkReportWinFocus" name="HdnChkReportWinFocus" value="0" />
<asp:Image ID="imgListCli" AlternateText="Choose the client from a list" runat="server" /><br />
Salutation: <asp:DropDownList ID="ddClientSalute" runat="server"><asp:ListItem></asp:ListItem><asp:ListItem>Mr.</asp:ListItem><asp:ListItem>Mrs.</asp:ListItem><asp:ListItem>Ms.</asp:ListItem><asp:ListItem>Miss</asp:ListItem><asp:ListItem>Dr.</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="LblFirstname" Text="First name:" runat="server" /> <asp:TextBox ID="txtFName" runat="server" /><br />
<asp:Label ID="LblMi" Text="Middle initial:" runat="server" /> <asp:TextBox ID="txtMI" runat="server" /><br />
<asp:Label ID="LblLastname" Text="Last name:" runat="server" /> <asp:TextBox ID="txtLastName" runat="server" /><br />
<asp:Label ID="Label3" runat="server" /><br />
<asp:Label ID="Label7" runat="server" /><br />
<asp:Label ID="LblWork" Text="Work phone:" runat="server" /> <asp:TextBox ID="TxtCliWork" runat="server" /><br />
<asp:Label ID="Label12" Text="Ext:" runat="server" /> <asp:TextBox ID="txtExt" runat="server" /><br />
<asp:Label ID="LblHome" Text="Home phone:" runat="server" /> <asp:TextBox ID="txtCliHomePhone" runat="server" /><br />
<asp:Label ID="LblFax" Text="Work fax:" runat="server" /> <asp:TextBox ID="txtFax" runat="server" /><br />
<asp:Label ID="LblHomeFax" Text="Home fax:" runat="server" /> <asp:TextBox ID="TxtCliHomeFax" runat="server" /><br />
<asp:Label ID="LblPagar" Text="Pager:" runat="server" /> <asp:TextBox ID="TxtCliPager" runat="server" /><br />
<asp:Label ID="Label6" runat="server" /><br />
<asp:Label ID="Label21" runat="server" /><br />
Department: <asp:TextBox ID="txtCliDeptt" runat="server" /><br />
Title: <asp:TextBox ID="txtCliTitle" runat="server" /><br />
City: <asp:TextBox ID="txtCliCity" runat="server" /><br />
<asp:Label ID="lblClientState" Text="State:" runat="server" /> <asp:TextBox ID="txtCliState" runat="server" /><br />
<asp:Label ID="lblClientZip" Text="Zip:" runat="server" /> <asp:TextBox ID="txtCliZip" runat="server" /><br />
E-mail: <asp:TextBox ID="txtCliEmail" runat="server" /><br />
<asp:Label ID="Label18" runat="server" /><br />
<asp:Panel ID="ClientGeneral" runat="server"></asp:Panel>
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /><br />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" /><br />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" /><br />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /><br />
Find: <asp:TextBox ID="txtFind" runat="server" /><br />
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
<asp:Label ID="Label2" Text="Rows per page:" runat="server" /> <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
