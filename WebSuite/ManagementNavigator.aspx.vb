' Builds a navigator page whose image buttons, labels and links lead to the project, control,
' budget, estimate, fee schedule, journal and assignment areas and to several reports. Each load
' checks that the session is still valid, fills label texts from custom labels held in Session,
' attaches client-side script handlers, and then enables or disables controls from Session
' permission flags. The image buttons and help links act in the browser through script functions.
' The report links post back and pass a report name with the Session and page to gp_OpenReport or
' gp_OpenReportSelection. The page only reads Session values and never writes them.
Imports LMS_WebApp
Imports System.IO
Imports System.Data.SqlClient
Partial Public Class ManagementNavigator
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The order matters: the session check must come first, because every later step reads Session
    ''' values. Security runs last so it works on controls that are already labelled and wired.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A session whose stored ID differs from the current session id, including one where ID
        ' was never set, gets a plain message. Response.End stops the request, so nothing below
        ' runs against a session without its values.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        '**********************************************
        '*  Get Custom Lables                         *
        '**********************************************
        fp_getCustomLables()

        '**********************************************
        '*  Add Java Script                           *
        '**********************************************
        fp_JavaScriptFunction()

        fp_ImplementMainSecurity()
    End Sub

    Private Sub fp_ImplementMainSecurity()
        ' With security off, every control keeps the enabled state set in markup. A missing
        ' gb_SecurityOn value compares equal to False here, so it also skips the checks.
        If Session("gb_SecurityOn") = False Then Exit Sub

        ' Each assignment converts the Session object to Boolean late-bound, so a missing
        ' permission value becomes False and disables the control.
        imgProject.Enabled = Session("MainSecurity_PROJECT")
        imgProjectControl.Enabled = Session("MainSecurity_PROJECTCONTROL")
        imgBudget.Enabled = Session("MainSecurity_BUDGET")
        imgEstimate.Enabled = Session("MainSecurity_ESTIMATE")
        imgSFS.Enabled = Session("MainSecurity_SFS")
        imgEFS.Enabled = Session("MainSecurity_EFS")
        ' The assign button and its label have no flag of their own and follow the PROJECT
        ' permission.
        imgprojectAssign.Enabled = Session("MainSecurity_PROJECT")
        lblprojectA.Enabled = Session("MainSecurity_PROJECT")
        imgprojectJournal.Enabled = Session("MainSecurity_PROJECTJOURNAL")

        lblProject.Enabled = Session("MainSecurity_PROJECT")
        lblProjectControl.Enabled = Session("MainSecurity_PROJECTCONTROL")
        lblBudget.Enabled = Session("MainSecurity_BUDGET")
        lblEstimate.Enabled = Session("MainSecurity_ESTIMATE")
        lblSFS.Enabled = Session("MainSecurity_SFS")
        lblEFS.Enabled = Session("MainSecurity_EFS")
        lblprojectJ.Enabled = Session("MainSecurity_PROJECTJOURNAL")

        ' Or, not OrElse, evaluates all three flags. If any one is False, all five report links
        ' are disabled.
        If Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Or Session("giProjectReports") = False Then
            lnkrptProjMasterList.Enabled = False
            lnkrptSFS.Enabled = False
            lnkrptEFS.Enabled = False
            lnkMoreReports.Enabled = False
            lnkrptSPByProj.Enabled = False
        End If
        ' This block can override the one above for three links. For example, with REPORTS True,
        ' giAllowRead False and giCompanyReports True, the first block disables all five links,
        ' and this block then re-enables SFS, EFS and staff performance, while the master list and
        ' more-reports links stay disabled.
        If Session("MainSecurity_REPORTS") = True Then
            If Session("giCompanyReports") = False Then
                lnkrptSFS.Enabled = False
                lnkrptEFS.Enabled = False
                lnkrptSPByProj.Enabled = False
            Else 'enable reports if permission is true for CO reports
                lnkrptSFS.Enabled = True
                lnkrptEFS.Enabled = True
                lnkrptSPByProj.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every image button opens the same explorer page through OpenTabbedPage, with a section key
    ''' and the id of the panel to show. The help links and mouse handlers are set here as well.
    ''' </summary>
    Private Sub fp_JavaScriptFunction()
        imgProject.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','Project','pnlTabProject')")
        imgProjectControl.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','ProjectControl','pnlTabProjectControl')")
        imgBudget.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','Budget','pnlTabBudget')")
        imgEstimate.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','Estimate','pnlTabEstimate')")
        imgSFS.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','ServiceFeeSchedule','pnlTabSFS')")
        imgEFS.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','ExpenseFeeSchedule','pnlTabEFS')")
        imgprojectJournal.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','ProjectJournal','pnlTabProjectJournal')")
        imgprojectAssign.Attributes.Add("onclick", "javascript:OpenTabbedPage('ManagementNavExplorer.aspx','Assign','pnlTabAssign')")

        ImgLogOut.Attributes.Add("onclick", "javascript:LogoutNavigator()")

        ' Replacing href with a javascript: URL makes a click run DisplayHelp with the help topic
        ' path instead of navigating.
        lnkCreateProject.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_projects.htm',true)")
        lnkCreateProjectControl.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_assign_items_to_projects.htm',true)")
        lnkCreateBudget.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_budgets.htm',true)")
        lnkCreateEstimate.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_estimate.htm',true)")
        lnkCreateSFS.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_sfs.htm',true)")
        lnkCreateEFS.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_create_efs.htm',true)")
        lnkRestTimeExp.Attributes.Add("href", "javascript:DisplayHelp('/how_do_i/how_do_i_restrict_time_and_expense_entries.htm',true)")

        ' Each button gets a pair of handlers that swap between its normal image and a _Glow
        ' image. The onmouseout path must be the button's normal image, or hovering leaves the
        ' wrong picture in place.
        imgProject.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/project_75x75.jpg')")
        imgProject.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/project_75x75_Glow.jpg')")

        imgprojectJournal.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/ProjectJournal_76x76.jpg')")
        imgprojectJournal.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/ProjectJournal_76x76_Glow.jpg')")

        imgprojectAssign.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/Assign75x75.jpg')")
        imgprojectAssign.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/Assign75x75_Glow.jpg')")

        imgProjectControl.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/project_control_75x75.jpg')")
        imgProjectControl.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/project_control_75x75_Glow.jpg')")

        imgBudget.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/budget_75x75.jpg')")
        imgBudget.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/budget_75x75_Glow.jpg')")

        imgEstimate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/Estimate_75x75.jpg')")
        imgEstimate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/Estimate_75x75_Glow.jpg')")

        imgSFS.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/service_fee_sch_75x75.jpg')")
        imgSFS.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/service_fee_sch_75x75_Glow.jpg')")

        imgEFS.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/expense_fee_sch_75x75.jpg')")
        imgEFS.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/expense_fee_sch_75x75_Glow.jpg')")
    End Sub

    ''' <summary>
    ''' Label texts are built from the custom terms stored in Session, so the page shows whatever
    ''' names were configured for project, budget, estimate, time and expense.
    ''' </summary>
    Private Sub fp_getCustomLables()
        ' Calling .ToString on a missing Session value throws, whereas the & concatenations below
        ' turn a missing value into an empty string.
        lblProject.Text = Session("gs_Project_CusLabels_0").ToString
        ' If the project label is "Job", this shows "Job Control", and the lines below give "Job
        ' Journal" and "Create Job".
        lblProjectControl.Text = Session("gs_Project_CusLabels_0").ToString & " Control"
        lblBudget.Text = Session("Budget_CustomLabel").ToString
        lblEstimate.Text = Session("Estimate_CustomLabel").ToString

        lblprojectJ.Text = Session("gs_Project_CusLabels_0") & " Journal"
        lnkrptProjMasterList.Text = Session("gs_Project_CusLabels_0") & " Master File (List)"

        lnkCreateProject.Text = "Create " & Session("gs_Project_CusLabels_0")
        lnkCreateProjectControl.Text = "Assign Items To " & Session("gs_Project_CusLabels_0")
        lnkCreateBudget.Text = "Create " & Session("Budget_CustomLabel")
        lnkCreateEstimate.Text = "Create " & Session("Estimate_CustomLabel")
        ' This combines two separate Session labels, for example "Restrict Time And Expenses" when
        ' those are the stored values.
        lnkRestTimeExp.Text = "Restrict " & Session("TECustomLabel") & " And " & Session("ELCustomLabel")
    End Sub

    ''' <summary>
    ''' Each report link is a server-side click. The handler passes a fixed report name, the
    ''' Session, this page and two False arguments to gp_OpenReport.
    ''' </summary>
    Private Sub lnkrptProjMasterList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkrptProjMasterList.Click
        ' The report name here stays "Project Master File (List)" even though the link text uses
        ' the custom project label.
        gp_OpenReport("Project Master File (List)", Session, Me.Page, False, False)
    End Sub
    Protected Sub lnkrptSFS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkrptSFS.Click
        gp_OpenReport("Service Fee Schedule Report", Session, Me.Page, False, False)
    End Sub
    Protected Sub lnkrptEFS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkrptEFS.Click
        gp_OpenReport("Expense Fee Schedule Report", Session, Me.Page, False, False)
    End Sub
    Protected Sub lnkrptSPByProj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkrptSPByProj.Click
        gp_OpenReport("Staff Performance by Project", Session, Me.Page, False, False)
    End Sub
    Protected Sub lnkMoreReports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkMoreReports.Click
        ' Instead of one report, this opens a selection of reports keyed by "project_ReportItems".
        gp_OpenReportSelection("project_ReportItems", Session, Me.Page)
    End Sub
End Class
