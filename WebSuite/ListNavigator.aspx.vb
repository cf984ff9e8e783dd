' Serves the list navigator page. Each request first checks that Session("ID") matches the current
' session ID. On the first load the page fills the tile labels with custom names held in session
' and wires the images and links to client-side scripts that open list, find and help windows.
' fp_ImplementMainSecurity then enables or disables tiles and labels from the MainSecurity session
' flags, and calls fp_GetClientSecurity to decide the client-contact tile from a per-user security
' string. Image clicks that post back only set session flags.
Imports System.Configuration.ConfigurationManager
Partial Public Class ListNavigator
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Session_Id validation for this Forms

        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        If Not Page.IsPostBack Then

            ' Runs only on the first load, since the label text, attributes and Enabled values set
            ' here are carried across postbacks by view state. Each of these session keys must be
            ' present or ToString throws.
            lblProject.Text = Session("gs_Project_CusLabels_0").ToString
            lblClient.Text = Session("Client_CustomLabel").ToString
            lbltnCliContact.Text = Session("ClientCon_CustomLabel").ToString
            lblEmployee.Text = Session("gs_Employee_CusLabels_0").ToString
            lblVendor.Text = Session("VNDRCustonLabel").ToString
            lblAC.Text = Session("Activity_CustomLabel").ToString & " Codes"
            lblEC.Text = Session("EC_CustomLabel").ToString & " Codes"


            ' Replaces the link's href with script, so clicking it opens the find screen in a
            ' popup window instead of posting back.
            lnkSearchRec.Attributes.Add("href", "javascript:OpenCustomizedPage('Wbfrm_Find.aspx','FindScreen','status=1,top=20,left=70,toolbar=0,width=589,height=500,scrollbars=1,resizable=1')")
            ' The arguments name the explorer page, the list type and the tab panel to show.
            imgEmployee.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','Employee','pnlTabEmployee')")
            imgVendor.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','Vendor','pnlTabVendor')")
            imgAC.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','Activity','pnlTabActivity')")
            imgECodes.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','Expense','pnlTabExpense')")
            imgClient.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','Client','pnlTabClient')")
            imgChartofAccounts.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','ChartofAccounts','pnlTabChartofAccounts')")
            ImgbtnCliContact.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','ClientContact','pnlTabClientContact')")
            imgProject.Attributes.Add("onclick", "javascript:OpenTabbedPage('ListExplorer.aspx','Project','pnlTabProject')")

            ' Each help link's href calls DisplayHelp with the help topic path.
            Linkbutton1.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_activity_codes.htm',true)")
            Linkbutton2.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_expense_codes.htm',true)")
            Linkbutton4.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_setup_web_users.htm',true)")
            Linkbutton5.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_setup_server_settings.htm',true)")

            ' Each image gets a pair of handlers: hovering shows the _Glow variant and leaving
            ' restores the plain image, both through btn_onmouseover.
            imgEmployee.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/employees_75x75_Glow.jpg')")
            imgEmployee.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/employees_75x75.jpg')")
            imgVendor.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Vendor_75x75_Glow.jpg')")
            imgVendor.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Vendor_75x75.jpg')")
            imgClient.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/client_75x75_Glow.jpg')")
            imgClient.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/client_75x75.jpg')")
            imgChartofAccounts.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ChartofAccounts_75x75_Glow.jpg')")
            imgChartofAccounts.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ChartofAccounts_75x75.jpg')")
            ImgbtnCliContact.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ClientContact_Glow.jpg')")
            ImgbtnCliContact.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ClientContact.jpg')")
            imgProject.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/project_75x75_Glow.jpg')")
            imgProject.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/project_75x75.jpg')")
            imgECodes.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/expense_codes_75x75_Glow.jpg')")
            imgECodes.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/expense_codes_75x75.jpg')")
            imgAC.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/activity_codes_75x75_Glow.jpg')")
            imgAC.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/activity_codes_75x75.jpg')")


            fp_ImplementMainSecurity()
        End If
    End Sub

    Private Sub fp_ImplementMainSecurity()
        ' A missing gb_SecurityOn value converts to False, so security counts as off and every
        ' control keeps its default enabled state.
        If Session("gb_SecurityOn") = False Then
            Exit Sub
        End If

        ' Session values are converted to Boolean as they are assigned, so a missing flag disables
        ' its control.
        imgEmployee.Enabled = Session("MainSecurity_EMPLOYEE")
        imgVendor.Enabled = Session("MainSecurity_Vendor")
        imgClient.Enabled = Session("MainSecurity_CLIENT")
        ImgbtnCliContact.Enabled = Session("MainSecurity_CLIENT")
        lbltnCliContact.Enabled = Session("MainSecurity_CLIENT")
        ' The client-contact tile and label need both the main client flag and the per-user
        ' setting that fp_GetClientSecurity stores in AllowToUse_ClientCon. That setting overrides
        ' the values set just above.
        If Session("MainSecurity_CLIENT") = True Then
            fp_GetClientSecurity(Session("gs_UserID"))
            ImgbtnCliContact.Enabled = Session("AllowToUse_ClientCon")
            lbltnCliContact.Enabled = Session("AllowToUse_ClientCon")
        End If
        imgProject.Enabled = Session("MainSecurity_PROJECT")
        imgECodes.Enabled = Session("MainSecurity_EC")
        imgAC.Enabled = Session("MainSecurity_AC")
        imgChartofAccounts.Enabled = Session("MainSecurity_CHARTOFACCOUNTS")
        lblChartofAccounts.Enabled = Session("MainSecurity_CHARTOFACCOUNTS")

        lblVendor.Enabled = Session("MainSecurity_Vendor")
        lblEmployee.Enabled = Session("MainSecurity_EMPLOYEE")
        lblClient.Enabled = Session("MainSecurity_CLIENT")
        lblProject.Enabled = Session("MainSecurity_PROJECT")
        lblEC.Enabled = Session("MainSecurity_EC")
        lblAC.Enabled = Session("MainSecurity_AC")
        ' A disabled link would still render the scripted href added in Page_Load, so the href is
        ' removed to stop the find popup from opening.
        lnkSearchRec.Enabled = Session("MainSecurity_SEARCH")
        If Not lnkSearchRec.Enabled Then
            lnkSearchRec.Attributes.Remove("href")
        End If

        If Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Or Session("giCompanyReports") = False Then
            Exit Sub
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' The script block is keyed by this page type and "Open Timer Window", so only one block
        ' with that key is emitted per response.
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ListNavigator), "Open Timer Window", "<script language=Javascript> window.open('ActivityCodes.aspx','_blank','status=1,top=20,left=70,toolbar=0,height=400,scrollbars=1,resizable=1,width =710');</script>")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ListNavigator), "Open Timer Window", "<script language=Javascript> window.open('TimeExpense/TC1_AJAX.aspx','_blank','status=1,top=20,left=70,toolbar=0,height=400,scrollbars=1,resizable=1,width =710');</script>")
    End Sub

    Protected Sub imgClient_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgClient.Click
        ' Sets a session flag on postback. Nothing in this page clears it, so it stays set for the
        ' rest of the session.
        Session("MainImageCover") = True
    End Sub

    Protected Sub imgEmployee_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgEmployee.Click
        Session("Emp_Img_cover") = True
    End Sub

    Protected Sub imgProject_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgProject.Click
        Session("Proj_Img_cover") = True
    End Sub

    ''' <summary>
    ''' Works out AllowToUse_Client and AllowToUse_ClientCon from a pipe-separated string of
    ''' single-character flags. Both stay True when security is off or the user is SUPERVISOR. Any
    ''' exception outside the inner Try blocks sets both to False; for example, if
    ''' gf_GetSecuritySettings returns Nothing, the Replace call throws.
    ''' </summary>
    Private Sub fp_GetClientSecurity(ByVal UID As String)
        ' The array has 17 slots, indexes 0 to 16. Each slot is first set to 1, with the string
        ' "1" converted to a Byte, so unread positions count as allowed.
        Dim laSecurity_Client(16) As Byte
        Dim lsSecurity As String
        Dim liInd As Short
        Dim llRetVal As Short
        Dim liSecurityInd As Short

        Try
            Session("AllowToUse_Client") = True
            Session("AllowToUse_ClientCon") = True
            For liInd = 0 To 16
                laSecurity_Client(liInd) = "1"
            Next
            If Session("gb_SecurityOn") = True And Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
                ' Get from the Database only if the UID is not Supervisor
                lsSecurity = gf_GetSecuritySettings(6, UID, Session("cnGlobal"), True)
                ' String.Replace does not overlap its matches, so runs of empty fields need more
                ' than one pass. For example, "|0|||" becomes "|0|1||" after the first pass and
                ' "|0|1|1|" after the second. Each empty field becomes 1.
                lsSecurity = lsSecurity.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
                If Left(lsSecurity, 1) = "|" Then
                    ' Drops the first and the last character, on the assumption that the string
                    ' both starts and ends with a pipe. For example, "|0|1|1|" (length 7) becomes
                    ' "0|1|1".
                    lsSecurity = Mid(lsSecurity, 2, lsSecurity.Length - 2)
                End If
                ' For "0|1|1" this gives 4, so the loop reads the characters at positions 0, 2 and
                ' 4 into slots 0, 1 and 2. An empty string gives -1, so the loop is skipped and
                ' all slots stay allowed.
                llRetVal = Len(Trim(lsSecurity)) - 1
                liSecurityInd = 0
                For liInd = 0 To llRetVal Step 2
                    Try
                        ' Resets the slot to allowed first. If the next read fails, for example
                        ' because a character does not convert to a Byte, the slot stays 1. Slots
                        ' past 16 throw here and again on the next assignment, and both errors are
                        ' swallowed.
                        laSecurity_Client(liSecurityInd) = "1"
                    Catch ex As Exception

                    End Try
                    Try
                        laSecurity_Client(liSecurityInd) = lsSecurity.Substring(liInd, 1)
                    Catch ex As Exception

                    End Try
                    liSecurityInd += 1
                Next liInd
                ' Slot 0 holds the client permission and slot 8 the client-contact permission.
                ' Only a 0 denies; any other digit allows.
                If laSecurity_Client(0) = 0 Then
                    Session("AllowToUse_Client") = False
                End If
                If laSecurity_Client(8) = 0 Then
                    Session("AllowToUse_ClientCon") = False
                End If

            End If
        Catch ex As Exception
            Session("AllowToUse_Client") = False
            Session("AllowToUse_ClientCon") = False
        End Try

    End Sub
End Class
