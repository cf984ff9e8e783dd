' Builds the billing area's navigation shell: a row of tab links whose client-side handlers call
' showBillingPages with a link ID and a page URL, plus hover handlers that swap each tab panel's
' background image. Page_Load first rejects requests whose session does not carry the current
' session ID. On the first load it fills labels from session entries and wires the script
' attributes. When a tabname value arrives with the request, callJS registers a startup script so
' the matching tab's page is opened as soon as the page renders in the browser.
Imports System.Data.SqlClient
Public Class Billing_Billing
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The script strings in Page_Load pass these controls' IDs by name, such as 'lnkBR' and
    ''' 'pnlTabBR', so renaming a control here means changing those strings too.
    ''' </summary>
    Protected WithEvents lblCompany As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVersion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlHdrTop As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrLogo As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrBottom As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabBR As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabMI As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabIR As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabPayment As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabClient As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabProject As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabReports As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTabSettings As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lnkBR As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkMI As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkIR As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPayment As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClient As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkProject As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkReports As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkLogout As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlLogOut As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnliFrame As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents [Billing] As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' Casts the request's profile to the default profile type; a profile object of any
            ' other type makes this cast throw.
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ' Same pattern for the application object, typed as the site's global class.
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The login step is expected to store the session ID under "ID"; any request whose stored
        ' value differs gets the expiry message instead of the page.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Ending the response stops the page here, so none of the setup below runs for a
            ' rejected session.
            Response.End()
        End If
        ' Text and attributes set on the first load are kept across postbacks by view state, so
        ' they are not set again.
        If Not IsPostBack Then
            lblVersion.Text = Session("ls_Version")
            ' These session entries must exist before this page is reached, because calling
            ' ToString on a missing entry raises an exception.
            lnkProject.Text = Session.Item("gs_Project_CusLabels_0").ToString
            lnkClient.Text = Session.Item("Client_CustomLabel").ToString

            ' Each handler returns the script's result, so the link's own postback is skipped
            ' whenever showBillingPages returns false. The URLs are relative to this page's
            ' folder.
            lnkBR.Attributes.Add("onclick", "javascript:return showBillingPages('lnkBR','BReview.aspx')")
            lnkMI.Attributes.Add("onclick", "javascript:return showBillingPages('lnkMI','ManualInvoice.aspx')")
            lnkIR.Attributes.Add("onclick", "javascript:return showBillingPages('lnkIR','InvReview.aspx')")
            lnkPayment.Attributes.Add("onclick", "javascript:return showBillingPages('lnkPayment','../Payments/Payment.aspx')")
            lnkClient.Attributes.Add("onclick", "javascript:return showBillingPages('lnkClient','../Client/Client.aspx')")
            lnkProject.Attributes.Add("onclick", "javascript:return showBillingPages('lnkProject','../Project/Project.aspx')")
            lnkSettings.Attributes.Add("onclick", "javascript:return showBillingPages('lnkSettings','../SettingsNavigator.aspx')")
            lnkReports.Attributes.Add("onclick", "javascript:return showBillingPages('lnkReports','../ReportsNavigator.aspx')")
            ' Logout is wired without a return, so the link's normal postback still follows the
            ' script.
            lnkLogout.Attributes.Add("onclick", "javascript:Logout()")

            ' Each tab gets a pair of handlers: mouseover shows the highlighted slice image, and
            ' mouseout restores the plain tab image on that tab's panel.
            lnkBR.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabBR','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkBR.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabBR','../images_Navigator/images2007/Tab2.jpg')")

            lnkMI.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabMI','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkMI.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabMI','../images_Navigator/images2007/Tab2.jpg')")

            lnkIR.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabIR','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkIR.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabIR','../images_Navigator/images2007/Tab2.jpg')")

            lnkPayment.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabPayment','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkPayment.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabPayment','../images_Navigator/images2007/Tab2.jpg')")

            lnkClient.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabClient','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkClient.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabClient','../images_Navigator/images2007/Tab2.jpg')")

            lnkProject.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabProject','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkProject.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabProject','../images_Navigator/images2007/Tab2.jpg')")

            lnkReports.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabReports','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkReports.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabReports','../images_Navigator/images2007/Tab2.jpg')")

            lnkSettings.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabSettings','../images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkSettings.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabSettings','../images_Navigator/images2007/Tab2.jpg')")

            lblCompany.Text = Session("gs_CoNameLoginInfo")

            ' Request searches the query string, form, cookies and server variables in turn, so a
            ' missing or empty tabname leaves the page without any preselected tab.
            If Request("tabname") <> "" Then
                Dim strTab As String = Request("tabname")
                ' For example, a request with tabname=pnlTabMI reaches callJS("lnkMI",
                ' "ManualInvoice.aspx") and opens the manual invoice tab on load.
                Select Case strTab
                    Case "pnlTabIR"
                        callJS("lnkIR", "InvReview.aspx")
                    Case "pnlTabMI"
                        callJS("lnkMI", "ManualInvoice.aspx")
                    Case "pnlTabPayment"
                        callJS("lnkPayment", "../Payments/Payment.aspx")
                    Case "pnlTabClient"
                        callJS("lnkClient", "../Client/Client.aspx")
                    Case "pnlTabProject"
                        callJS("lnkProject", "../Project/Project.aspx")
                    Case "pnlTabReports"
                        callJS("lnkReports", "../ReportsNavigator.aspx")
                    Case "pnlTabSettings"
                        callJS("lnkSettings", "../SettingsNavigator.aspx")
                    ' Every other value, including pnlTabBR or an unknown name, falls back to the
                    ' billing review tab.
                    Case Else
                        callJS("lnkBR", "BReview.aspx")
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wraps a single showBillingPages call in a script block, using the same arguments that the
    ''' matching link's onclick handler passes.
    ''' </summary>
    Private Sub callJS(ByVal objID As String, ByVal url As String)
        Dim strjs As String = "<script language='javascript'>" + _
                        "showBillingPages('" + objID + "','" + url + "');" + _
                      "</script>"
        ' The script already carries its own tags, which this overload does not add. A second
        ' registration with the same type and key in one request would be ignored, and Page_Load
        ' makes at most one.
        Page.ClientScript.RegisterStartupScript(GetType(Object), "SelectTabScript", strjs)
    End Sub
End Class
