<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.SubmitForm" %>
<html>
<head><title></title><script type="text/javascript" src="../Script/TimeExpense.js"></script></head>
<body>
<form id="Form1" runat="server">
<asp:RadioButton ID="rbReject" runat="server" GroupName="Action" Text="Reject" />
<asp:LinkButton ID="lnkCancel" runat="server" Text="Cancel" />
<asp:RadioButton ID="rbApprove" runat="server" GroupName="Action" Text="Approve" />
<asp:RadioButton ID="rbUnSubmit" runat="server" GroupName="Action" Text="Unsubmit" />
<asp:RadioButton ID="rbSubmitTo" runat="server" GroupName="Action" Text="Submit to" />
<asp:RadioButton ID="rbEmpManager" runat="server" GroupName="Action" Text="Employee manager" />
<asp:RadioButton ID="rbClientmanager" runat="server" GroupName="Action" Text="Client manager" />
<asp:RadioButton ID="rbProjManager" runat="server" GroupName="Action" Text="Project manager" />
<asp:ImageButton ID="imgbtnOK" runat="server" AlternateText="OK" />
<asp:ImageButton ID="imgbtnCancel" runat="server" AlternateText="Cancel" />
Submit to employee: <asp:DropDownList ID="cmbEmp" runat="server" />
<asp:LinkButton ID="lnkOK" runat="server" Text="OK" />
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
</form>
</body>
</html>
