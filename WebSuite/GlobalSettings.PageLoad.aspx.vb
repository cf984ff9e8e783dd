' Loads the settings page only for a live session whose user has the system-settings permission,
' stopping with a message otherwise, then on first request applies setting security, control
' attributes, activity data and bindings.
Option Explicit On

Imports lm.mdlGeneric.ListManager


Imports WebSuite.mdlGProc

Partial Public Class GlobalSettings
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.End stops the request here, so nothing below runs for a stale session.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        If Session("MainSecurity_SYS_SETTINGS") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        mdlGProc.gp_AddGlobalClientVar(Me.Page)

        If Not Me.Page.IsPostBack Then
            fp_GetSettingSecurity(Session("gs_UserID").ToString)
            fp_ImplementSettingSecurity()
            fp_ControlAttributes()
            fp_populateActivity()
            fp_BindControlsToPage()


            ' Preselects the current thread culture's name, such as "en-US", which must match a
            ' dropdown item's value.
            ddCulture.SelectedValue = System.Globalization.CultureInfo.CurrentCulture.Name
            gp_SetDDmonthDDdayLocation(ddFDOYMonth, ddFDOYDay)
            gp_SetDDmonthDDdayLocation(ddLDOYMonth, ddLDOYDay)

        End If
    End Sub

End Class
