''' <summary>
''' Serves as the tabbed shell page for time and expense work, where each header link button acts as
''' a tab. Most tabs are wired on the client: onclick calls showTEPages with the tab's link id and
''' target page, and hover handlers swap the tab panel's background image. On the first request,
''' Page_Load fills the header labels from Session and reads an optional tabname value, handing it
''' to callShowTEPages so the matching tab opens once the browser renders the page. The timer tab
''' instead posts back to lnkTimer_Click, which checks Session flags before it either shows an alert
''' or opens the timer page in a new window.
''' </summary>
Public Class TimeExpense_TimeandExpense
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents pnlHdrTop As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrLogo As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrBottom As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabSheetView As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabCalView As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabEL As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabTimer As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabSimpleTE As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabReviewer As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabReports As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabSettings As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lnkSheetView As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCalView As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkEL As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkTimer As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkSimpleTE As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkReviewer As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkReports As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkLogout As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlLogOut As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblCompany As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVersion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlHdrMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnliFrame As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents objiframe As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents pnlMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents TimeandExpense As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Casts the request's profile to DefaultProfile; CType throws if the context holds a profile
    ''' of another type.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    ''' <summary>
    ''' Casts the running application object to the generated global_asax type, so its members can
    ''' be used with static typing.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the first GET builds the labels, the script attributes and the tab preselection;
        ' postbacks such as the timer click skip all of it.
        If Not IsPostBack Then
            lblVersion.Text = Session("ls_Version")
            ' Needs ELCustomLabel to be present in Session, because calling ToString on a missing
            ' value throws, unlike the plain assignment above it.
            lnkEL.Text = Session("ELCustomLabel").ToString
            ' Each onclick returns what showTEPages returns, and a false return stops the link's
            ' own postback. lnkTimer gets no onclick, so its click reaches lnkTimer_Click on the
            ' server.
            lnkSheetView.Attributes.Add("onclick", "javascript:return showTEPages('lnkSheetView','TC1_AJAX.aspx')")
            lnkCalView.Attributes.Add("onclick", "javascript:return showTEPages('lnkCalView','TC2.aspx')")
            lnkEL.Attributes.Add("onclick", "javascript:return showTEPages('lnkEL','EL1.aspx')")
            lnkSimpleTE.Attributes.Add("onclick", "javascript:return showTEPages('lnkSimpleTE','SimpleTE.aspx')")
            lnkSettings.Attributes.Add("onclick", "javascript:return showTEPages('lnkSettings','../SettingsNavigator.aspx')")
            lnkReports.Attributes.Add("onclick", "javascript:return showTEPages('lnkReports','../ReportsNavigator.aspx')")
            lnkReviewer.Attributes.Add("onclick", "javascript:return showTEPages('lnkReviewer','Reviewer.aspx')")
            lnkLogout.Attributes.Add("onclick", "javascript:Logout()")
            'Mouse over and Mouse out
            lnkSheetView.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabSheetView','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            ' Hover handlers come in pairs: mouseover sets the highlighted slice image and
            ' mouseout restores Tab2.jpg on the panel wrapping the same link.
            lnkSheetView.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabSheetView','../images_Navigator/images2007/Tab2.jpg')")
            lnkCalView.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabCalView','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkCalView.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabCalView','../images_Navigator/images2007/Tab2.jpg')")
            lnkEL.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabEL','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkEL.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabEL','../images_Navigator/images2007/Tab2.jpg')")
            lnkTimer.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabTimer','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkTimer.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabTimer','../images_Navigator/images2007/Tab2.jpg')")
            lnkSimpleTE.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabSimpleTE','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkSimpleTE.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabSimpleTE','../images_Navigator/images2007/Tab2.jpg')")
            lnkReviewer.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabReviewer','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkReviewer.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabReviewer','../images_Navigator/images2007/Tab2.jpg')")
            lnkReports.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabReports','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkReports.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabReports','../images_Navigator/images2007/Tab2.jpg')")
            lnkSettings.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabSettings','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkSettings.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabSettings','../images_Navigator/images2007/Tab2.jpg')")
            'end
            lblCompany.Text = Session("gs_CoNameLoginInfo")

            ' Request searches the query string, form, cookies and server variables. A missing key
            ' compares equal to "" in VB, so no tab is preselected. For example, tabname=pnlTabEL
            ' registers showTEPages('lnkEL','EL1.aspx').
            If Request("tabname") <> "" Then
                Select Case Request("tabname")
                    Case "pnlTabCalView"
                        callShowTEPages("lnkCalView", "TC2.aspx")
                    Case "pnlTabEL"
                        callShowTEPages("lnkEL", "EL1.aspx")
                    Case "pnlTabTimer"
                        ' The timer tab has no page to preselect, so the method ends with no
                        ' startup script registered.
                        Exit Sub
                    Case "pnlTabReports"
                        callShowTEPages("lnkReports", "../ReportsNavigator.aspx")
                    Case "pnlTabSettings"
                        callShowTEPages("lnkSettings", "../SettingsNavigator.aspx")
                    Case "pnlTabSimpleTE"
                        callShowTEPages("lnkSimpleTE", "SimpleTE.aspx")
                    Case "pnlTabReviewer"
                        callShowTEPages("lnkReviewer", "Reviewer.aspx")
                    ' Any other value, including pnlTabSheetView or an unknown name, falls back to
                    ' the sheet view page.
                    Case Else
                        callShowTEPages("lnkSheetView", "TC1_AJAX.aspx")
                End Select
            End If

        End If
    End Sub

    ''' <summary>
    ''' Wraps a single showTEPages call in a startup script, which is emitted near the end of the
    ''' form after the tab elements. The type and key are fixed, so only the first registration on a
    ''' request takes effect.
    ''' </summary>
    Private Sub callShowTEPages(ByVal objID As String, ByVal url As String)
        Dim StartupScript As String
        StartupScript = "<script language='javascript'>" & _
         "showTEPages('" + objID + "','" + url + "');" & _
         "</script>"
        Page.ClientScript.RegisterStartupScript(GetType(System.Object), "SelectTabScript", StartupScript)
    End Sub

    Protected Sub lnkTimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkTimer.Click
        Dim strTimerMsg As String
        ' With Option Strict off, a missing Session value compared to False is treated as False.
        ' For example, if giAllowMutipleTimer is absent, this test is True and the single-timer
        ' check applies.
        If Session("giAllowMutipleTimer") = False Then
            ' An absent IS_FRMTIMER_LOADED compares unequal to True, so it counts as no timer
            ' already open.
            If Session("IS_FRMTIMER_LOADED") = True Then
                strTimerMsg = "<script language=Javascript> alert('You are not allowed to run multiple Timers.'); </script>"
                ' A client script block is written at the start of the form, so the alert runs as
                ' the postback response loads, and the Exit Sub keeps a second window from
                ' opening.
                Page.ClientScript.RegisterClientScriptBlock(GetType(System.Object), "Alert Message", strTimerMsg)
                Exit Sub
            End If
        End If

        ' When gb_SecurityOn is not True, including when it is absent, the timer opens with no
        ' permission check; otherwise giTimerAllowRun must be True.
        If Session("gb_SecurityOn") = True Then
            If Session("giTimerAllowRun") = True Then
                ' Opens the timer page in a new 540 by 360 window with no toolbar, status bar or
                ' scrollbars, and with resizing turned off.
                Page.ClientScript.RegisterClientScriptBlock(GetType(System.Object), "Open Timer Window", "<script language=Javascript> window.open('WbfrmTimer.aspx','_blank','status=0,top=20,left=70,toolbar=0,height=360,scrollbars=0,resizable=0,width =540');</script>")
            Else
                ' The \n stays as backslash-n in the VB literal, and JavaScript turns it into a
                ' line break inside the alert text.
                strTimerMsg = "<script language=Javascript> alert('You are not authorized to use BillQuick Web Timer.\nPlease contact your system administrator'); </script>"
                Page.ClientScript.RegisterClientScriptBlock(GetType(System.Object), "Alert Message", strTimerMsg)
                Exit Sub
            End If
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(System.Object), "Open Timer Window", "<script language=Javascript> window.open('WbfrmTimer.aspx','_blank','status=0,top=20,left=70,toolbar=0,height=360,scrollbars=0,resizable=0,width =540');</script>")
        End If


    End Sub



End Class
