<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Client_ClientContact" %>
<html>
<head runat="server" id="Head1"><title id="title1" runat="server"></title>
<script src="../Script/General.js" type="text/javascript"></script>
<script src="../Script/People.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="lnkNew" runat="server" Text="New" /> <asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /> <asp:LinkButton ID="lnkSave" runat="server" Text="Save" /> <asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /> <asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" /> <asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /> <asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" /> <asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" /> <asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /> <asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /> <asp:LinkButton ID="lnkPrint" runat="server" Text="Print" /> <asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /> <asp:LinkButton ID="lnkClone" runat="server" Text="Clone" /> <asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" /> <asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /> <asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /> <asp:LinkButton ID="lnkClose" runat="server" Text="Close" /> <asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
<asp:Label ID="Label1" Text="Find:" runat="server" /> <asp:TextBox ID="txtFind" runat="server" /> <asp:Button ID="cmdFind" runat="server" Text="Find" /><br />
<asp:Label ID="Label2" Text="Rows per page:" runat="server" /> <asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:DataGrid ID="gridClientContact" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="CliConID" HeaderText="Contact ID" SortExpression="CliConID" /><asp:BoundColumn DataField="CliConCompany" HeaderText="Company" SortExpression="CliConCompany" /><asp:BoundColumn DataField="CliconFName" HeaderText="First name" SortExpression="CliconFName" /><asp:BoundColumn DataField="CliConLName" HeaderText="Last name" SortExpression="CliConLName" /><asp:BoundColumn DataField="CliConMain" HeaderText="Main contact" SortExpression="CliConMain" /></Columns></asp:DataGrid><br />
<asp:Panel ID="ClientGeneral" runat="server">
<asp:Label ID="LbLClient" Text="Client ID:" runat="server" /> <asp:TextBox ID="txtcClientID" runat="server" AutoPostBack="True" /> <asp:Image ID="imgListCli" AlternateText="Choose the client from a list" runat="server" /><br />
<asp:Label ID="lblCliID" Text="Contact ID:" runat="server" /> <asp:TextBox ID="txtCliConID" runat="server" /><br />
<asp:CheckBox ID="chkCliMainContact" Text="Main contact" runat="server" /><br />
<asp:Label ID="Label7" Text="Salutation:" runat="server" /> <asp:DropDownList ID="ddClientSalute" runat="server"><asp:ListItem></asp:ListItem><asp:ListItem>Mr.</asp:ListItem><asp:ListItem>Mrs.</asp:ListItem><asp:ListItem>Ms.</asp:ListItem><asp:ListItem>Miss</asp:ListItem><asp:ListItem>Dr.</asp:ListItem></asp:DropDownList><br />
<asp:Label ID="LblFirstname" Text="First name:" runat="server" /> <asp:TextBox ID="txtFName" runat="server" /><br />
<asp:Label ID="LblMi" Text="Middle initial:" runat="server" /> <asp:TextBox ID="txtMI" runat="server" /><br />
<asp:Label ID="LblLastname" Text="Last name:" runat="server" /> <asp:TextBox ID="txtLastName" runat="server" /><br />
<asp:Label ID="LblTilte" Text="Title:" runat="server" /> <asp:TextBox ID="txtCliTitle" runat="server" /><br />
<asp:Label ID="LblDeptt" Text="Department:" runat="server" /> <asp:TextBox ID="txtCliDeptt" runat="server" /><br />
<asp:Label ID="lblCompany" Text="Company:" runat="server" /> <asp:TextBox ID="txtCliCo" runat="server" /><br />
<asp:Label ID="lblStreet" Text="Street:" runat="server" /> <asp:TextBox ID="txtCliSt" runat="server" /><br />
<asp:Label ID="Label3" Text="Street 2:" runat="server" /> <asp:TextBox ID="txtStreet2" runat="server" /><br />
<asp:Label ID="LblCity" Text="City:" runat="server" /> <asp:TextBox ID="txtCliCity" runat="server" /><br />
<asp:Label ID="lblClientState" Text="State:" runat="server" /> <asp:TextBox ID="txtCliState" runat="server" /><br />
<asp:Label ID="lblClientZip" Text="Zip:" runat="server" /> <asp:TextBox ID="txtCliZip" runat="server" /><br />
<asp:Label ID="LblEmail" Text="E-mail:" runat="server" /> <asp:TextBox ID="txtCliEmail" runat="server" /><br />
<asp:Label ID="LblWork" Text="Work phone:" runat="server" /> <asp:TextBox ID="TxtCliWork" runat="server" /> <asp:Label ID="Label12" Text="Ext:" runat="server" /> <asp:TextBox ID="txtExt" runat="server" /><br />
<asp:Label ID="LblHome" Text="Home phone:" runat="server" /> <asp:TextBox ID="txtCliHomePhone" runat="server" /><br />
<asp:Label ID="LblFax" Text="Work fax:" runat="server" /> <asp:TextBox ID="txtFax" runat="server" /><br />
<asp:Label ID="LblHomeFax" Text="Home fax:" runat="server" /> <asp:TextBox ID="TxtCliHomeFax" runat="server" /><br />
<asp:Label ID="LblMobile" Text="Mobile:" runat="server" /> <asp:TextBox ID="txtCliMobile" runat="server" /><br />
<asp:Label ID="LblPagar" Text="Pager:" runat="server" /> <asp:TextBox ID="TxtCliPager" runat="server" /><br />
<asp:Label ID="lblMemo" Text="Memo:" runat="server" /> <asp:TextBox ID="txtCliMemo" runat="server" /><br />
<asp:Label ID="lblName" runat="server" /> <asp:Label ID="Label57" runat="server" /> <asp:Label ID="Label6" runat="server" /> <asp:Label ID="Label21" runat="server" /> <asp:Label ID="Label18" runat="server" />
</asp:Panel>
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel><br />
<input type="hidden" id="Hidden1" name="Hidden1" value="0" /> <input type="hidden" id="Hidden2" name="Hidden2" value="0" /> <input type="hidden" id="HdnChkReportWinFocus" name="HdnChkReportWinFocus" value="0" />
<select id="lstMatch" size="6" style="display:none"></select>
</form>
</body>
</html>
