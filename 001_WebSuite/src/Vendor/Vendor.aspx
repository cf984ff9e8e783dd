<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Vendor_Vendor" %>
<html>
<head runat="server"><title></title>
<script src="../Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:ImageButton ID="cmdNew" runat="server" AlternateText="New" /><br />
<asp:LinkButton ID="lnkSave" runat="server" Text="Save" /><br />
<asp:ImageButton ID="cmdSave" runat="server" AlternateText="Save" /><br />
<asp:ImageButton ID="cmdUpdate" runat="server" AlternateText="Update" /><br />
<asp:LinkButton ID="lnkUpdate" runat="server" Text="Update" /><br />
<asp:ImageButton ID="cmdHelp" runat="server" AlternateText="Help" /><br />
<asp:TextBox ID="txtFind" runat="server" /><br />
<asp:Label ID="Label1" runat="server" /><br />
<asp:LinkButton ID="lnkClone" runat="server" Text="Clone" /><br />
<asp:ImageButton ID="cmdClone" runat="server" AlternateText="Clone" /><br />
<asp:LinkButton ID="lnkGroup" runat="server" Text="Group" /><br />
<asp:ImageButton ID="cmdGroup" runat="server" AlternateText="Group" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:CheckBox ID="chk_Status" runat="server" AutoPostBack="True" Text="Active only" /><br />
<asp:DropDownList ID="ddRows" runat="server" AutoPostBack="True"><asp:ListItem>10</asp:ListItem><asp:ListItem>20</asp:ListItem><asp:ListItem>50</asp:ListItem><asp:ListItem>100</asp:ListItem></asp:DropDownList><br />
<asp:Button ID="cmdFind" runat="server" Text="Find" /><br />
<asp:Panel ID="pnlBottom" runat="server"></asp:Panel>
<asp:TextBox ID="txtMobNo" runat="server" /><br />
<asp:Label ID="lblMobNo" runat="server" /><br />
<asp:Label ID="lblEmpRole" runat="server" /><br />
<asp:DropDownList ID="ddEmpRole" runat="server" /><br />
<asp:Label ID="lblSubmitTo" runat="server" /><br />
<asp:DropDownList ID="ddSubmitTo" runat="server" /><br />
<asp:TextBox ID="txtCompany" runat="server" /><br />
<asp:CheckBox ID="chkWebUser" runat="server" /><br />
<asp:Label ID="lblEmpDep" runat="server" /><br />
<asp:Label ID="lblEmpSecurity" runat="server" /><br />
<asp:DropDownList ID="ddEmpSecurity" runat="server" /><br />
<asp:TextBox ID="txtEmpExt" runat="server" /><br />
<asp:Label ID="lblEmpExt" runat="server" /><br />
<asp:Label ID="lblEmpMI" runat="server" /><br />
<asp:TextBox ID="txtEmpMI" runat="server" /><br />
<asp:TextBox ID="txtEmpSS" runat="server" /><br />
<asp:Label ID="lblEmpName" runat="server" /><br />
<asp:DropDownList ID="ddEmpName" runat="server" /><br />
<asp:Label ID="lblEmpSS" runat="server" /><br />
<asp:TextBox ID="txtEmpLName" runat="server" /><br />
<asp:Label ID="lblEmpLName" runat="server" /><br />
<asp:DropDownList ID="ddEmpStatus" runat="server" /><br />
<asp:TextBox ID="txtEmpFName" runat="server" /><br />
<asp:Label ID="lblEmpFName" runat="server" /><br />
<asp:TextBox ID="txtEmpCity" runat="server" /><br />
<asp:Label ID="lblEmpCity" runat="server" /><br />
<asp:Label ID="lblEmpState" runat="server" /><br />
<asp:TextBox ID="txtEmpState" runat="server" /><br />
<asp:Label ID="lblEmpZip" runat="server" /><br />
<asp:TextBox ID="txtEmpZip" runat="server" /><br />
<asp:Label ID="lblEmpCountry" runat="server" /><br />
<asp:TextBox ID="txtEmpCountry" runat="server" /><br />
<asp:Label ID="lblEmpPhone" runat="server" /><br />
<asp:TextBox ID="txtEmpPhone" runat="server" /><br />
<asp:Label ID="lblEmpFax" runat="server" /><br />
<asp:TextBox ID="txtEmpFax" runat="server" /><br />
<asp:Label ID="lblEmpEmail" runat="server" /><br />
<asp:TextBox ID="txtEmpEmail" runat="server" /><br />
<asp:TextBox ID="txtEmpOther1" runat="server" /><br />
<asp:Label ID="lblEmpOther1" runat="server" /><br />
<asp:TextBox ID="txtEmpOther2" runat="server" /><br />
<asp:Label ID="lblEmpOther2" runat="server" /><br />
<asp:Label ID="lblEmpStatus" runat="server" /><br />
<asp:CheckBox ID="chkEmpBQUser" runat="server" /><br />
<asp:TextBox ID="txtEmpStreet" runat="server" /><br />
<asp:Label ID="lblEmpID" runat="server" /><br />
<asp:Label ID="lblEmpStreet" runat="server" /><br />
<asp:TextBox ID="txtEmpID" runat="server" /><br />
<asp:TextBox ID="txtEmpstreet2" runat="server" /><br />
<asp:Label ID="lblEmpStreet2" runat="server" /><br />
<asp:RequiredFieldValidator ID="rfEmpID" runat="server" ControlToValidate="txtEmpID" ErrorMessage="*" /><br />
<asp:TextBox ID="txtEmpTitle" runat="server" /><br />
<asp:Label ID="lblEmpTitle" runat="server" /><br />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:DropDownList ID="ddHireDay" runat="server" /><br />
<asp:DropDownList ID="ddHireMonth" runat="server" /><br />
<asp:DropDownList ID="ddReleaseYear" runat="server" /><br />
<asp:DropDownList ID="ddReleaseDay" runat="server" /><br />
<asp:DropDownList ID="ddReleaseMonth" runat="server" /><br />
<asp:DropDownList ID="ddHireYear" runat="server" /><br />
<asp:Label ID="Label35" runat="server" /><br />
<asp:TextBox ID="txtEmpBROT" runat="server" /><br />
<asp:DataGrid ID="gridEmp" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowCustomPaging="True" AllowSorting="True"><Columns><asp:ButtonColumn CommandName="Select" Text="Select" /><asp:BoundColumn DataField="EmployeeID" HeaderText="EmployeeID" SortExpression="EmployeeID" /><asp:BoundColumn DataField="EmpFName" HeaderText="EmpFName" SortExpression="EmpFName" /><asp:BoundColumn DataField="EmpLName" HeaderText="EmpLName" SortExpression="EmpLName" /><asp:BoundColumn DataField="Status" HeaderText="Status" SortExpression="Status" /></Columns></asp:DataGrid>
<asp:LinkButton ID="lnkClose" runat="server" Text="Close" /><br />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" /><br />
<asp:LinkButton ID="lnkHelp" runat="server" Text="Help" /><br />
<asp:LinkButton ID="lnkPrint" runat="server" Text="Print" /><br />
<asp:LinkButton ID="lnkDelete" runat="server" Text="Delete" /><br />
<asp:ImageButton ID="cmdClose" runat="server" AlternateText="Close" /><br />
<asp:ImageButton ID="cmdCancel" runat="server" AlternateText="Cancel" /><br />
<asp:ImageButton ID="cmdPrint" runat="server" AlternateText="Print" /><br />
<asp:ImageButton ID="cmdDelete" runat="server" AlternateText="Delete" /><br />
<asp:LinkButton ID="lnkNew" runat="server" Text="New" /><br />
<asp:LinkButton ID="lnkCovertToEmp" runat="server" Text="CovertToEmp" /><br />
<asp:Label ID="Label5" runat="server" /><br />
<asp:Label ID="Label3" runat="server" /><br />
<asp:Label ID="Label24" runat="server" /><br />
<asp:Label ID="Label36" runat="server" /><br />
<asp:TextBox ID="txtEmpBR" runat="server" /><br />
<asp:Label ID="Label37" runat="server" /><br />
<asp:Label ID="Label38" runat="server" /><br />
<asp:TextBox ID="txtEmpCR" runat="server" /><br />
<asp:Label ID="Label39" runat="server" /><br />
<asp:TextBox ID="txtEmpCROT" runat="server" /><br />
<asp:Label ID="Label43" runat="server" /><br />
<asp:Label ID="Label54" runat="server" /><br />
<asp:Label ID="lblOverHeadMult" runat="server" /><br />
<asp:TextBox ID="txtOverHeadMult" runat="server" /><br />
<asp:Label ID="Label27" runat="server" /><br />
<asp:Label ID="Label28" runat="server" /><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="Label64" runat="server" /><br />
<asp:DropDownList ID="ddNxtRemindYear" runat="server" /><br />
<asp:DropDownList ID="ddNxtRemindDay" runat="server" /><br />
<asp:DropDownList ID="ddRemindMonth" runat="server" /><br />
<asp:DropDownList ID="ddNxtRemindMonth" runat="server" /><br />
<asp:DropDownList ID="ddRemindDay" runat="server" /><br />
<asp:DropDownList ID="ddRemindYear" runat="server" /><br />
<asp:Label ID="Label65" runat="server" /><br />
<asp:Label ID="Label66" runat="server" /><br />
<asp:CheckBox ID="chkEmpRemind" runat="server" /><br />
<asp:Label ID="Label69" runat="server" /><br />
<asp:Label ID="Label70" runat="server" /><br />
<asp:TextBox ID="txtEmpDetFName" runat="server" /><br />
<asp:Label ID="Label71" runat="server" /><br />
<asp:TextBox ID="txtEmpRelation" runat="server" /><br />
<asp:Label ID="Label72" runat="server" /><br />
<asp:TextBox ID="txtEmpPh" runat="server" /><br />
<asp:Label ID="Label80" runat="server" /><br />
<asp:Label ID="Label81" runat="server" /><br />
<asp:TextBox ID="txtEmpOther5" runat="server" /><br />
<asp:Label ID="lblEmpOther3" runat="server" /><br />
<asp:Label ID="lblEmpOther4" runat="server" /><br />
<asp:TextBox ID="txtEmpOther4" runat="server" /><br />
<asp:TextBox ID="txtEmpOther3" runat="server" /><br />
<asp:Label ID="lblEmpOther5" runat="server" /><br />
<asp:CheckBox ID="chkEmpDate" runat="server" /><br />
<asp:TextBox ID="txtEmpRemindMess" runat="server" /><br />
<asp:Panel ID="Panel5" runat="server"></asp:Panel>
<asp:Panel ID="btnEmpRate" runat="server"></asp:Panel>
<asp:Panel ID="btnEmpDetail" runat="server"></asp:Panel>
<asp:Panel ID="btnEmpGeneral" runat="server"></asp:Panel>
<asp:Panel ID="Panel4" runat="server"></asp:Panel>
<asp:HiddenField ID="Hidden3" runat="server" /><br />
<asp:HiddenField ID="txtDecPlaces" runat="server" /><br />
</form>
</body>
</html>
