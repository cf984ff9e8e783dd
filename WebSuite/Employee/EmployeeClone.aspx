<%@ page language="C#" autoeventwireup="false" codebehind="EmployeeClone.aspx.vb" inherits="WebSuite.EmployeeClone" enableEventValidation="false" enableViewStateMac="False" %>


<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
    <link href="../../css/Small.css" type="text/css" rel="stylesheet"/>
    <link href="../../CSS/Grid.css" type="text/css" rel="stylesheet"/>
        <script src="../../Script/General.js" type="text/javascript"></script>
        <script src="../../Script/DatePicker.js" type="text/javascript"></script>
</head>
<body bgcolor="#FFFFFF" text="#000000">
<script language="JavaScript" src="../../Script/CalendarPopup.js"></script>
<script language="JavaScript">document.write(getCalendarStyles());</script>
<SCRIPT language="JavaScript" src="../../Script/popcalendar.js"></SCRIPT>
<SCRIPT language="JavaScript" src="../../Script/PopCalendar1.js"></SCRIPT>
    <form id="Form1" method="post" runat="server">
        <Script language="JavaScript" src="../../Script/EmployeeClone.js"></Script>
       <div id='main'>
        <asp:Panel ID="Panel1" runat="server" Width="100%">
            <TABLE class="tabtable">
                <tr>
                    <td class="tabbedtd" nowrap>
                        <asp:linkbutton id="lnkSave" runat="server" CssClass="linkbutton" Width="21px" Height="20"
									ToolTip="Save"
									ImageUrl="../../School/Images/save.gif" CommandName="save" CausesValidation="False"></asp:linkbutton>
                        <asp:linkbutton id="lnkCancel" runat="server" Width="20px" Height="20"
									CssClass="linkbutton" ToolTip="Cancel" ImageUrl="../../School/Images/cancel.gif"
									CommandName="Cancel" CausesValidation="False"></asp:linkbutton>
                    </td>
                </tr>
            </TABLE>
    <div class="divContents">
      <tr>
      <table class="contenttable" cellSpacing="0" cellPadding="0" width="100%" border="0">
        <TBODY>
          <TR>
            <TD></TD>
          </TR>
			<TR>
				<TD nowrap></TD>
			</TR>
			<TR><TD></TD></TR>
              <TR>
                  <td></td>
                  <td vAlign="top" colSpan="2">
                      <asp:Label ID="Label3" runat="server" CssClass="Small" Text="<%$Resources:LocalizedText, lblCloneFrom %>"></asp:Label></td>
                  <TD vAlign="top"></td>
                  <TD vAlign="top"></TD>
              </TR>
                    <tr>
                        <td nowrap></td>
                        <td nowrap>
                        </td>
                        <td Width='5%'>
                           <asp:TextBox ID="txtEmpClone" runat="server" CssClass="small" 
                            ToolTip="<%$Resources:LocalizedText, lblCloneFromTT %>"></asp:TextBox>
                        </td>
                        <td width="20%">
                            <asp:LinkButton ID="listlink" runat="server"> 
                            <asp:Image ID="imgList" runat="server" AlternateText="List" Border="0" 
                                CssClass="Image" ImageUrl="../../School/Images/List.gif" /></asp:LinkButton>
                        </td>
                        <td width="30%">
                        </td>
                        <td vAlign="top">
                        </td>
                        <td vAlign="top">
                        </td>
                        <td>
                            &nbsp; &nbsp; &nbsp;
                        </td>
                    </tr>
    <TR><TD HEIGHT="10"></TD></TR>
			<TR>
			<TD nowrap></TD>
			</TR>
			<TR><TD></TD></TR>
              <TR>
                  <td></td>
                  <td vAlign="top" colSpan="2">
                      <asp:Label ID="Label1" runat="server" CssClass="Small" Text="<%$Resources:LocalizedText, lblCloneTo %>"></asp:Label></td>
                  <TD vAlign="top">
                  </td>
                  <TD vAlign="top">
                  </TD>
              </TR>
          <TR>
            <TD></TD>
            <TD colSpan="2">
                <asp:Label ID="Label2" runat="server" CssClass="Small" ></asp:Label></td>
            <TD Width='5%'>
              <asp:textBox id="txtCloneID" runat="server" CssClass="Small" ToolTip="<%$Resources:LocalizedText, lblEmployeeNewIDTT %>"></asp:textBox>
            </TD>
            <TD width="20%">
              
              
            </TD>
            <TD width="30%">&nbsp;</TD>
            <TD vAlign="top">&nbsp;</TD>
            <TD vAlign="top">&nbsp;</TD>
            <td>&nbsp;&nbsp;&nbsp;
                  
            </td>
          </TR>
			<TR>
				<TD nowrap></TD>
			</TR>
			<TR><TD HEIGHT="12"></TD></TR>
          <TR>
            <TD></TD>
            <TD vAlign="top" colSpan="6">
              
              <asp:imagebutton id="cmbSave" runat="server" CausesValidation="False" 
                    ImageUrl="..\..\School\Images\Save.gif" Visible="False"></asp:imagebutton>&nbsp;
              <asp:imagebutton id="cmbCancel" runat="server" CausesValidation="False" 
                    ImageUrl="..\..\School\Images\Cancel.gif" Visible="False"></asp:imagebutton>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>
            
          </TR>
          <TR>
            <TD></TD>
            <TD vAlign="top" colSpan="6">&nbsp;</TD>
            
          </TR>
        </TBODY>
      </TABLE>
 </div>
        </asp:Panel>
       </div>
    </form>
</body>
</html>
