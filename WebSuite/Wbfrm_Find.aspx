<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.Wbfrm_Find" %>
<html>
<head runat="server"><title></title>
<script src="Script/General.js" type="text/javascript"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblStatus1" runat="server" /><br />
<asp:Label ID="lblTitle" runat="server" Text="Find" /><br />
<asp:Panel ID="Panel3" runat="server"></asp:Panel>
<asp:Label ID="lbl_DataTables" runat="server" Text="Look in" /><br />
<asp:ListBox ID="lb_DataTables" runat="server" AutoPostBack="True"><asp:ListItem Selected="True">Activity</asp:ListItem><asp:ListItem>Expense</asp:ListItem><asp:ListItem>Client</asp:ListItem><asp:ListItem>Project</asp:ListItem><asp:ListItem>Time Entry</asp:ListItem><asp:ListItem>Expense Log</asp:ListItem></asp:ListBox><br />
<asp:Panel ID="Panel2" runat="server"></asp:Panel>
<asp:Label ID="lbl_keyword" runat="server" Text="Keywords" /><br />
<asp:Label ID="lbl_match" runat="server" Text="Match" /><br />
<asp:CheckBox ID="ckb_1" runat="server" Text="Keyword 1" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:TextBox ID="txt_keyword1" runat="server" /><br />
<asp:DropDownList ID="cmbMatch1" runat="server"><asp:ListItem>Any Part of Field</asp:ListItem><asp:ListItem>Whole Field</asp:ListItem><asp:ListItem>Start of Field</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="ckb_2" runat="server" Text="Keyword 2" /><br />
<asp:RadioButtonList ID="chk1" runat="server"><asp:ListItem Selected="True">And</asp:ListItem><asp:ListItem>Or</asp:ListItem></asp:RadioButtonList><br />
<asp:TextBox ID="txt_keyword2" runat="server" /><br />
<asp:DropDownList ID="cmbMatch2" runat="server"><asp:ListItem>Any Part of Field</asp:ListItem><asp:ListItem>Whole Field</asp:ListItem><asp:ListItem>Start of Field</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="ckb_3" runat="server" Text="Keyword 3" /><br />
<asp:RadioButtonList ID="chk2" runat="server"><asp:ListItem Selected="True">And</asp:ListItem><asp:ListItem>Or</asp:ListItem></asp:RadioButtonList><br />
<asp:TextBox ID="txt_keyword3" runat="server" /><br />
<asp:DropDownList ID="cmbMatch3" runat="server"><asp:ListItem>Any Part of Field</asp:ListItem><asp:ListItem>Whole Field</asp:ListItem><asp:ListItem>Start of Field</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="ckb_4" runat="server" Text="Keyword 4" /><br />
<asp:RadioButtonList ID="chk3" runat="server"><asp:ListItem Selected="True">And</asp:ListItem><asp:ListItem>Or</asp:ListItem></asp:RadioButtonList><br />
<asp:TextBox ID="txt_keyword4" runat="server" /><br />
<asp:DropDownList ID="cmbMatch4" runat="server"><asp:ListItem>Any Part of Field</asp:ListItem><asp:ListItem>Whole Field</asp:ListItem><asp:ListItem>Start of Field</asp:ListItem></asp:DropDownList><br />
<asp:CheckBox ID="ckb_5" runat="server" Text="Keyword 5" /><br />
<asp:RadioButtonList ID="chk4" runat="server"><asp:ListItem Selected="True">And</asp:ListItem><asp:ListItem>Or</asp:ListItem></asp:RadioButtonList><br />
<asp:TextBox ID="txt_keyword5" runat="server" /><br />
<asp:DropDownList ID="cmbMatch5" runat="server"><asp:ListItem>Any Part of Field</asp:ListItem><asp:ListItem>Whole Field</asp:ListItem><asp:ListItem>Start of Field</asp:ListItem></asp:DropDownList><br />
<asp:RadioButtonList ID="chk_optall" runat="server"><asp:ListItem>All Fields</asp:ListItem><asp:ListItem Selected="True">Selected Field</asp:ListItem></asp:RadioButtonList><br />
<asp:Label ID="Label1" runat="server" Text="Field" /><br />
<asp:DropDownList ID="ddl_values" runat="server" /><br />
<asp:Panel ID="Pnl_Right" runat="server"></asp:Panel>
<asp:Label ID="Label3" runat="server" Text="Table" /><br />
<asp:TextBox ID="TextBox1" runat="server" Text="Activity" /><br />
<asp:ImageButton ID="cmdClear2" runat="server" AlternateText="Clear" /><br />
<asp:ImageButton ID="cmdFind" runat="server" AlternateText="Find" /><br />
<asp:LinkButton ID="cmdClose" runat="server" Text="Close" /><br />
<asp:LinkButton ID="cmdSearch" runat="server" Text="Search" /><br />
<asp:LinkButton ID="cmdClear" runat="server" Text="Clear" /><br />
<asp:LinkButton ID="cmdHelp" runat="server" Text="Help" /><br />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
