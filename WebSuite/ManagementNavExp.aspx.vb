' Builds a tabbed management navigator. On the first request it fills the link captions and the
' version and company labels from session values. It then wires each tab link's client click and
' hover handlers, and can preselect a tab named in the request. A click calls the client function
' showManagementExpPages with the link id and a relative page path, and hovering swaps the
' background image of the matching tab panel. callJS replays the same id and path pairs, so a tab
' chosen on the server opens the same way a click would.
Imports System.Data.SqlClient

Partial Public Class ManagementNavExp_ManagementNavExp
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' All setup runs only on the initial request, and postbacks skip it entirely.
        If Not IsPostBack Then
            lblVersion.Text = CType(Session("ls_Version"), String)
            ' ToString on a missing session value throws, whereas the concatenations on the next
            ' line and on the Journal caption treat a missing value as an empty string.
            lnkProject.Text = Session("gs_Project_CusLabels_0").ToString
            lnkProjectControl.Text = Session("gs_Project_CusLabels_0") & " Control"
            lnkBudget.Text = Session("Budget_CustomLabel").ToString()
            lnkEstimate.Text = Session("Estimate_CustomLabel").ToString()
            lnkProjectJournal.Text = Session("gs_Project_CusLabels_0") & " Journal"

            ' Each onclick returns the client function's result, so a false return cancels the
            ' link's own default action. The id and path pairs here must stay identical to those
            ' in the Select Case below.
            lnkBudget.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkBudget','Budget/Budget.aspx')")
            lnkProjectControl.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkProjectControl','Project/ProjectControl.aspx')")
            lnkProjectJournal.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkProjectJournal','Project/ProjectJournal.aspx')")
            lnkAssign.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkAssign','Project/assign.aspx')")
            lnkSFS.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkSFS','FeeSchedule/ServiceFeeSchedule.aspx')")
            lnkProject.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkProject','Project/Project.aspx')")
            lnkEFS.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkEFS','FeeSchedule/ExpenseFeeSchedule.aspx')")
            lnkSettings.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkSettings','SettingsNavigator.aspx')")
            lnkEstimate.Attributes.Add("onclick", "javascript:return showManagementExpPages('lnkEstimate','Estimate/Estimate.aspx')")
            ' This handler returns nothing, so it does not cancel the link's default action.
            lnkLogout.Attributes.Add("onclick", "javascript:Logout()")


            ' Hover handlers come in pairs: mouseover sets the highlighted image on the tab's
            ' panel and mouseout restores the normal one. The panel id is pnlTab followed by the
            ' link's suffix, for example lnkEFS goes with pnlTabEFS.
            lnkBudget.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabBudget','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkBudget.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabBudget','images_Navigator/images2007/Tab2.jpg')")
            lnkProjectControl.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabProjectControl','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkProjectControl.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabProjectControl','images_Navigator/images2007/Tab2.jpg')")
            lnkSFS.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabSFS','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkSFS.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabSFS','images_Navigator/images2007/Tab2.jpg')")
            lnkProjectJournal.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabProjectJournal','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkProjectJournal.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabProjectJournal','images_Navigator/images2007/Tab2.jpg')")
            lnkAssign.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabAssign','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkAssign.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabAssign','images_Navigator/images2007/Tab2.jpg')")
            lnkProject.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabProject','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkProject.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabProject','images_Navigator/images2007/Tab2.jpg')")
            lnkEFS.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabEFS','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkEFS.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabEFS','images_Navigator/images2007/Tab2.jpg')")
            lnkEstimate.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabEstimate','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkEstimate.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabEstimate','images_Navigator/images2007/Tab2.jpg')")
            lnkSettings.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabSettings','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkSettings.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabSettings','images_Navigator/images2007/Tab2.jpg')")
            ' This assigns the session Object straight to a String property, which depends on VB's
            ' implicit conversion.
            lblCompany.Text = Session("gs_CoNameLoginInfo")

            ' When the tabname key is absent, Request returns Nothing, and Nothing <> "" is False
            ' in VB, so preselection is skipped just as it is for an empty value.
            If Request("tabname") <> "" Then
                Select Case Request("tabname")
                    Case "pnlTabProjectControl"

                        callJS("lnkProjectControl", "Project/ProjectControl.aspx")

                    Case "pnlTabProjectJournal"

                        callJS("lnkProjectJournal", "Project/ProjectJournal.aspx")

                    Case "pnlTabAssign"
                        callJS("lnkAssign", "Project/assign.aspx")
                    Case "pnlTabSFS"
                        callJS("lnkSFS", "FeeSchedule/ServiceFeeSchedule.aspx")
                    Case "pnlTabEFS"
                        callJS("lnkEFS", "FeeSchedule/ExpenseFeeSchedule.aspx")
                    Case "pnlTabBudget"
                        callJS("lnkBudget", "Budget/Budget.aspx")
                    Case "pnlTabEstimate"
                        callJS("lnkEstimate", "Estimate/Estimate.aspx")
                    Case "pnlTabSettings"
                        callJS("lnkSettings", "SettingsNavigator.aspx")
                    ' Any unrecognised name, pnlTabProject included, falls back to the project
                    ' tab.
                    Case Else
                        callJS("lnkProject", "Project/Project.aspx")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers a startup script that calls the same client function as the click handlers, so the
    ''' chosen tab opens once the page has loaded.
    ''' </summary>
    Private Sub callJS(ByVal objID As String, ByVal url As String)
        ' The key is fixed, so a second registration in one request would be ignored. Page_Load
        ' calls this at most once.
        Dim csname1 As String = "SelectTabScript"
        Dim cstext1 As String = ""
        ' Both values sit inside single-quoted JavaScript literals, so they must not contain
        ' quotes. Every caller passes fixed literals.
        cstext1 = "<script language='javascript'>showManagementExpPages('" & objID & "','" & url & "');</script>"
        ' The script tags are already in cstext1, so the overload without addScriptTags is used.
        ' Startup scripts render near the end of the form, after the link elements exist.
        Page.ClientScript.RegisterStartupScript(GetType(Object), csname1, cstext1)
    End Sub

End Class
