' Serves a settings hub page that opens each administration screen in its own popup window.
' Page_Load first checks that the stored session ID matches the current session and stops the
' response if it does not. On the first request it fills link captions from session labels,
' attaches client-side click and hover scripts, and enables controls from session security flags.
' The filter links post back, record "Navigator" in Session("FilterCalledFrom") and register a
' script that opens the matching filter page. Page_PreRender runs on every request and enables the
' company file links only for SUPERVISOR.
Imports System.Web

Partial Public Class SettingsNavigator
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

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
        'Put user code to initialize the page here

        If Not Session("ID") = Session.SessionID Then   'Check for Session expiration  
            ' A Nothing Session("ID") compares as an empty string in Visual Basic, so a fresh
            ' session whose ID was never stored also counts as expired.
            Dim strScript As String
            Me.MaintainScrollPositionOnPostBack = False
            strScript = "<center><font face=Arial><b>Session has been expired<br>Please login again."
            Response.Write(strScript)
            ' Response.End aborts the request, so the rest of Page_Load, any click handler and
            ' Page_PreRender do not run for an expired session.
            Response.End()
        End If

        ' Captions, scripts and Enabled states are set only on the first request; postbacks keep
        ' whatever the controls restore from view state.
        If Not Page.IsPostBack Then

            ' If any label key is missing from the session, ToString on Nothing throws here.
            lnkProjectFilter.Text = Session("gs_Project_CusLabels_0").ToString
            lnkClientFilter.Text = Session("Client_CustomLabel").ToString
            lnkEmployeeFilter.Text = Session("gs_Employee_CusLabels_0").ToString
            lnkCompany.Text = Session("CompanyCustomLabel").ToString

            ' For example, an activity label of "Activity" gives the caption "Activity Codes".
            lnkACFilter.Text = Session("Activity_CustomLabel").ToString + " Codes"
            lnkECFilter.Text = Session("EC_CustomLabel").ToString + " Codes"

            ' These popups open entirely in the browser without a postback; each uses a fixed
            ' window name, so clicking again reuses the same window.
            btnWebUsers.Attributes.Add("onclick", "javascript:OpenPageFixed('UserManagement.aspx','UserManagement',588,600,1)")
            btnSystemSettings.Attributes.Add("onclick", "javascript:window.open('GlobalSettings.aspx','GlobalSettings','status=0,top=100,left=100,toolbar=0,height=444,scrollbars=0,resizable=0, width=804')")
            btnUserPref.Attributes.Add("onclick", "javascript:window.open('UserPreference.aspx','UserPreference','status=0,top=100,left=100,toolbar=0,height=470,scrollbars=0,resizable=0, width=566')")
            btnchangeP.Attributes.Add("onclick", "JavaScript:window.open('changePwd.aspx','ChangePassword','status=1,top=300,left=200,toolbar=0,height=340,scrollbars=0,resizable=0, width=354')")
            btncustomL.Attributes.Add("onclick", "javascript:window.open('CustomLabel/CustomLabel.aspx','CustomLabel','status=0,top=40,left=200,toolbar=0,height=530,scrollbars=0,resizable=1, width=580')")
            btnsecurity.Attributes.Add("onclick", "JavaScript:window.open('Security/FrmSecurity.aspx','Security','status=1,top=100,left=100,toolbar=0,height=700,scrollbars=1,resizable=1, width=854')")
            lnkLogViewer.Attributes.Add("onclick", "JavaScript:window.open('Logviewer/Logviewer.aspx','Logviewer','status=1,top=100,left=200,toolbar=0,height=640,scrollbars=1,resizable=0, width=820')")
            lnkReportList.Attributes.Add("onclick", "JavaScript:window.open('ReportList/ReportList.aspx','ReportList','status=1,top=100,left=200,toolbar=0,height=460,scrollbars=1,resizable=0, width=824')")
            lnkCompany.Attributes.Add("onclick", "JavaScript:window.open('frmComp.aspx','frmComp','status=1,top=100,left=200,toolbar=0,height=460,scrollbars=0,resizable=0, width=703')")

            Dim strWebAppPath As String = Request.Url.GetLeftPart(UriPartial.Path).Substring(0, Request.Url.GetLeftPart(UriPartial.Path).LastIndexOf("/")).Replace("'", "%27")
            Dim strAbsWebAppPath As String = strWebAppPath + "/default.aspx"
            ' ReturnPath is the page's physical folder with forward slashes, e.g. C:\inetpub\app
            ' becomes C:/inetpub/app.
            Dim strPassedValues As String = "ReturnURL=" + strAbsWebAppPath + "&ReturnPath=" + Server.MapPath(".").Replace("\", "/")
            Dim strNewPage As String = strWebAppPath + "/Admin/frmStartupOptions.aspx?" + strPassedValues

            ' The three startup links share strNewPage and differ only in OpenAs and window name,
            ' so each mode opens in its own window.
            lnkNewCompanyFile.Attributes.Add("onclick", "JavaScript:window.open('" + strNewPage + "&OpenAs=NEW','frmStartupOptionsNew','status=1,top=100,left=200,toolbar=1,height=640,scrollbars=1,resizable=1, width=820')")
            lnkOpenCompanyFile.Attributes.Add("onclick", "JavaScript:window.open('" + strNewPage + "&OpenAs=OPEN','frmStartupOptionsOpen','status=1,top=100,left=200,toolbar=1,height=640,scrollbars=1,resizable=1, width=820')")
            lnkOpenSampleFile.Attributes.Add("onclick", "JavaScript:window.open('" + strNewPage + "&OpenAs=SAMPLE','frmStartupOptionsSample','status=1,top=100,left=200,toolbar=1,height=640,scrollbars=1,resizable=1, width=820')")

            ' CBool of a missing session flag (Nothing) is False, so an absent permission disables
            ' the control and its label.
            btnSystemSettings.Enabled = CBool(Session("MainSecurity_SYS_SETTINGS"))
            lblSystemSettings.Enabled = CBool(Session("MainSecurity_SYS_SETTINGS"))

            btnUserPref.Enabled = CBool(Session("MainSecurity_USER_SETTINGS"))
            lblUserPref.Enabled = CBool(Session("MainSecurity_USER_SETTINGS"))

            btncustomL.Enabled = CBool(Session("MainSecurity_CL"))
            lblCustomL.Enabled = CBool(Session("MainSecurity_CL"))

            btnsecurity.Enabled = CBool(Session("MainSecurity_SECURITY"))
            lblsecurity.Enabled = CBool(Session("MainSecurity_SECURITY"))

            lnkCompany.Enabled = CBool(Session("MainSecurity_COMPANY"))

            lnkLogViewer.Enabled = CBool(Session("MainSecurity_LOGVIEWER"))

            ' These help links call DisplayHelp through href rather than onclick, so clicking them
            ' runs the script instead of posting back.
            LinkButton10.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_setup_web_users.htm',true)")
            LinkButton11.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_apply_filters.htm',true)")
            LinkButton1.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_setup_server_settings.htm',true)")

            ' Each button swaps to its glow image on mouseover and back to the plain image on
            ' mouseout through the same client function.
            btnSystemSettings.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/GlobalSettings_96x96_Glow.jpg')")
            btnSystemSettings.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/GlobalSettings_96x96.jpg')")
            btnUserPref.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/UserPreferences_76x76_Glow.jpg')")
            btnUserPref.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/UserPreferences_76x76.jpg')")
            btnWebUsers.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ManageWebUsers_96x96_Glow.jpg')")
            btnWebUsers.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ManageWebUsers_96x96.jpg')")
            btnchangeP.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ChangePassword_96x96_Glow.jpg')")
            btnchangeP.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/ChangePassword_96x96.jpg')")
            btncustomL.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/custom_label_75x75_Glow.jpg')")
            btncustomL.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/custom_label_75x75.jpg')")
            btnsecurity.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Permissions_75x75_Glow.jpg')")
            btnsecurity.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Permissions_75x75.jpg')")
            imgLogout.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Logout_75x75_Glow.jpg')")
            imgLogout.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Logout_75x75.jpg')")
            imgLogout.Attributes.Add("onclick", "javascript:LogoutNavigator()")

            ' This test compares the user ID exactly, while Page_PreRender uppercases it first.
            ' For SUPERVISOR the web users button and the filter links keep their markup state;
            ' for any other user the button is always disabled and each filter link follows its
            ' own flag.
            If Not Session("gs_UserID") = "SUPERVISOR" Then
                btnWebUsers.Enabled = False
                lblWebUsers.Enabled = False
                lnkEmployeeFilter.Enabled = CBool(Session("MainSecurity_EMPLOYEE"))
                lnkClientFilter.Enabled = CBool(Session("MainSecurity_CLIENT"))
                lnkProjectFilter.Enabled = CBool(Session("MainSecurity_PROJECT"))
                lnkECFilter.Enabled = CBool(Session("MainSecurity_EC"))
                lnkACFilter.Enabled = CBool(Session("MainSecurity_AC"))
            End If

        End If

    End Sub

    Private Sub lnkClientFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClientFilter.Click
        ' Registering the script under this page type and key "1" emits it once in the returned
        ' page, where it opens the filter popup after the postback.
        Session("FilterCalledFrom") = "Navigator"
        Page.ClientScript.RegisterClientScriptBlock(GetType(SettingsNavigator), "1", "<script language=Javascript> OpenPage('FilterPageClient.aspx','FilterPageClient') </script>")
    End Sub

    ''' <summary>
    ''' Same pattern as the client filter, opening the project filter page.
    ''' </summary>
    Private Sub lnkProjectFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkProjectFilter.Click
        Session("FilterCalledFrom") = "Navigator"
        Page.ClientScript.RegisterClientScriptBlock(GetType(SettingsNavigator), "1", "<script language=Javascript> OpenPage('FilterPageProjectBI.aspx','FilterPageProjectBI')</script>")
    End Sub

    ''' <summary>
    ''' Same pattern, opening the employee filter page.
    ''' </summary>
    Private Sub lnkEmployeeFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkEmployeeFilter.Click
        Session("FilterCalledFrom") = "Navigator"
        Page.ClientScript.RegisterClientScriptBlock(GetType(SettingsNavigator), "1", "<script language=Javascript> OpenPage('FilterPageEmployee.aspx','FilterPageEmployee')</script>")
    End Sub

    ''' <summary>
    ''' Same pattern, opening the activity filter page.
    ''' </summary>
    Private Sub lnkACFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkACFilter.Click
        Session("FilterCalledFrom") = "Navigator"
        Page.ClientScript.RegisterClientScriptBlock(GetType(SettingsNavigator), "1", "<script language=Javascript> OpenPage('FilterPageActivity.aspx','FilterPageActivity')</script>")
    End Sub


    ''' <summary>
    ''' Same pattern, opening the expense filter page.
    ''' </summary>
    Private Sub lnkECFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkECFilter.Click
        Session("FilterCalledFrom") = "Navigator"
        Page.ClientScript.RegisterClientScriptBlock(GetType(SettingsNavigator), "1", "<script language=Javascript> OpenPage('FilterPageExpense.aspx','FilterPageExpense')</script>")
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        ' Runs on every request, postbacks included, and sets both branches explicitly, so the
        ' company file links always match the current user, whatever view state restored;
        ' uppercasing means "supervisor" in any case is enabled.
        If Not Session("gs_UserID").ToString.ToUpper = "SUPERVISOR" Then
            lnkNewCompanyFile.Enabled = False
            lnkOpenCompanyFile.Enabled = False
            lnkOpenSampleFile.Enabled = False
        Else
            lnkNewCompanyFile.Enabled = True
            lnkOpenCompanyFile.Enabled = True
            lnkOpenSampleFile.Enabled = True
        End If
    End Sub
End Class
