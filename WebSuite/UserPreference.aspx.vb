' Lets a signed-in user view and change their personal time-entry and expense-entry display
' preferences. Each request first checks that the session is still valid and that the user has the
' user-settings permission, then applies per-user read and update rights from fp_GetSecurity
' through fp_ImplementSecurity. On the first load, fp_BindControlsToPage fills the checkboxes and
' the row-count list, preferring values already cached in Session and otherwise reading stored
' settings with defaults. The save handlers call fp_SaveSettings, which writes each preference for
' the upper-cased user ID and updates the matching Session key, so later pages and later binds use
' the new values without reading the store again.
Imports System.Data.OleDb
Partial Class UserPreference
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Runs the checks in a fixed order: session validity, then the page permission, then the
    ''' per-user security string. Each check can end the response before any control is bound.
    ''' Binding happens only when the page is not a postback, so on a save postback the controls
    ''' still hold what the user edited rather than being reset from Session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

#Region " Session validation "
        ' Session("ID") is compared with the current ASP.NET session ID; a mismatch, including a
        ' session where ID was never set, ends the request with a message instead of rendering the
        ' page.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired" & "<br>Please login again.")
            Response.End()
        End If
#End Region

        ' The flag comes from the session. Response.End stops processing, so none of the later
        ' security or binding code runs for a user without this permission.
        If Session("MainSecurity_USER_SETTINGS") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page" & "<br>Please contact your System Administrator." & "<br>Thank You!")
            Response.End()
        End If

        ' fp_GetSecurity must run before fp_ImplementSecurity because it sets the
        ' AllowUpdate_UPref session flag that fp_ImplementSecurity reads.
        Call fp_GetSecurity(Session("gs_UserID").ToString)
        Call fp_ImplementSecurity()

        ' The client-side attributes are added only on the first request; they are kept in view
        ' state and survive later postbacks.
        If Page.IsPostBack = False Then
            Call fp_BindControlsToPage()

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/settings/user_preferences.htm',true)")

            cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/saveglow.gif')")
            cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/save.gif')")

            cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/closeglow.gif')")
            cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/close.gif')")

        End If
    End Sub

    ''' <summary>
    ''' Both the image button and the link button lead to the same save routine.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        Call fp_SaveSettings()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        'save button's click event
        Call fp_SaveSettings()
    End Sub

    Private Sub cmdSave1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        'save button's click event
        Call fp_SaveSettings()
    End Sub


    Private Sub lnkSave1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        'save button's click event
        Call fp_SaveSettings()
    End Sub


#Region " Security option "


    ''' <summary>
    ''' Builds a small array of one-character permission flags from a pipe-delimited string and
    ''' turns its first two entries into the read and update session flags. Every flag starts as
    ''' "1", allowed, so without security turned on, or with a short string, the missing entries
    ''' grant access.
    ''' </summary>
    Private Sub fp_GetSecurity(ByVal UID As String)
        Dim lb_bt_Security(3) As Byte
        Dim lb_Str As String
        Dim li_Temp As Short
        Dim li_Counter As Short
        'default option when no security setup
        Session("AllowRead_UPref") = True
        Session("AllowUpdate_UPref") = True
        ' The String "1" is converted to the Byte 1 when it is stored.
        For li_Counter = 0 To lb_bt_Security.Length - 1
            lb_bt_Security(li_Counter) = "1"
        Next

        'retrieving security settings
        If Session("gb_SecurityOn") = True Then
            lb_Str = mdlGProc.gf_GetSecuritySettings(15, UID, Session("cnGlobal"), True)

            'fill empty entries between | with 1
            lb_Str = lb_Str.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")


            'remove first and last | char if there is
            If Left(lb_Str, 1) = "|" Then lb_Str = Mid(lb_Str, 2, lb_Str.Length - 2)

            'set securitysettings into array
            For li_Counter = 0 To Len(Trim(lb_Str)) - 1 Step 2
                ' Storing "1" first means that if the next conversion fails, for example on a
                ' non-digit character, the slot stays "allowed". When there are more than four
                ' entries, li_Temp passes index 3 and both assignments throw, and the empty Catch
                ' blocks skip those extra entries.
                Try
                    lb_bt_Security(li_Temp) = "1"
                Catch
                End Try
                Try
                    lb_bt_Security(li_Temp) = lb_Str.Substring(li_Counter, 1)
                Catch
                End Try
                li_Temp = li_Temp + 1
            Next


            ' Index 0 is the read right. When it is 0, the page is refused below and the request
            ' ends.
            If lb_bt_Security(0) = 0 Then Session("AllowRead_UPref") = False


            If Session("AllowRead_UPref") = False Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page" & "<br>Please contact your System Administrator." & "<br>Thank You!")
                Response.End()
            Else
                If Session("AllowRead_UPref") = False Then
                End If
            End If

            ' Index 1 is the update right. Only the session flag changes here;
            ' fp_ImplementSecurity then disables the save controls.
            If lb_bt_Security(1) = 0 Then Session("AllowUpdate_UPref") = False
        End If
    End Sub


    ''' <summary>
    ''' Without update rights the user can still see their preferences but cannot submit them,
    ''' because both save controls are disabled.
    ''' </summary>
    Private Sub fp_ImplementSecurity()
        cmdSave.Enabled = Session("AllowUpdate_UPref")
        lnkSave.Enabled = Session("AllowUpdate_UPref")
    End Sub

#End Region

    ''' <summary>
    ''' Writes every preference through gf_WriteSettings for the upper-cased user ID and then
    ''' updates the matching Session key. fp_BindControlsToPage reads Session first, so the Session
    ''' write is what makes a new value show on the next bind without reading the store again.
    ''' Checkbox states are stored as "1" or "0", except the autofill flag.
    ''' </summary>
    Private Sub fp_SaveSettings()

        'Save user preference into sd_setting table 

        'Show Weekends
        If ichkShowWeekends.Checked = True Then
            ' The user ID is upper-cased here and also when reading in fp_BindControlsToPage, so
            ' one user's settings are written and read under the same key whatever case the login
            ' used.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_WEEKENDS", "1", True, UCase(Session("gs_UserID")))
            Session("ShowWeekends") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_WEEKENDS", "0", True, UCase(Session("gs_UserID")))
            Session("ShowWeekends") = False
        End If

        'Return to new entry mode TE
        If ichkRBAddNewModeTE.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_TE", "1", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeTE") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_TE", "0", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeTE") = False
        End If

        'Do Not Show Totals'
        If ichkDoNotShowTotals.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_USER", "1", True, UCase(Session("gs_UserID")))
            Session("DoNotShowTotalsUser") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_USER", "0", True, UCase(Session("gs_UserID")))
            Session("DoNotShowTotalsUser") = False
        End If

        'Show start/stop time
        If chkStartStopTime.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_START_STOP", "1", True, UCase(Session("gs_UserID")))
            Session("SHOW_START_STOP") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_START_STOP", "0", True, UCase(Session("gs_UserID")))
            Session("SHOW_START_STOP") = False
        End If

        'Return to new entry mode EE
        If ichkRBAddNewModeEE.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_EE", "1", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeEE") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_EE", "0", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeEE") = False
        End If

        'Autofill row count TE
        Dim tlb_Value As String

        ' An empty selection is replaced with "10", the same default that fp_BindControlsToPage
        ' uses when reading, so the stored row count is never blank.
        tlb_Value = ddAutoFillSimpleTECount.SelectedValue
        If tlb_Value <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", tlb_Value, True, UCase(Session("gs_UserID")))
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = tlb_Value

        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", "10", True, UCase(Session("gs_UserID")))
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = "10"
        End If

        'AutoFill TC
        Session("AUTOFILL_SIMPLE_TC") = True

        ' The checked state is stored as "-1" rather than "1". CBool in fp_BindControlsToPage
        ' turns any non-zero numeric string into True, so both forms read back as checked.
        If chkAutoFillSimpleTE.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "-1", True, UCase(Session("gs_UserID")))
            Session("AUTOFILL_SIMPLE_TC") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "0", True, UCase(Session("gs_UserID")))
            Session("AUTOFILL_SIMPLE_TC") = False
        End If

        'Show Tax1,2,3 in TE 
        If ichkTax1FieldforTE.Enabled = True Then
            If ichkTax1FieldforTE.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX1_FLD_TE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforTE") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX1_FLD_TE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforTE") = False
            End If
        End If

        If ichkTax2FieldforTE.Enabled = True Then
            If ichkTax2FieldforTE.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX2_FLD_TE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforTE") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX2_FLD_TE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforTE") = False
            End If
        End If

        If ichkTax3FieldforTE.Enabled = True Then
            If ichkTax3FieldforTE.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX3_FLD_TE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforTE") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX3_FLD_TE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforTE") = False
            End If
        End If

        'Shw Tax1,2,3 in EE
        If ichkTax1FieldforEE.Enabled = True Then
            If ichkTax1FieldforEE.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX1_FLD_EE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforEE") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX1_FLD_EE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforEE") = False
            End If
        End If

        If ichkTax2FieldforEE.Enabled = True Then
            If ichkTax2FieldforEE.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX2_FLD_EE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforEE") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX2_FLD_EE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforEE") = False
            End If
        End If

        If ichkTax3FieldforEE.Enabled = True Then
            If ichkTax3FieldforEE.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX3_FLD_EE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforEE") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX3_FLD_EE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforEE") = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills each control from Session when the key is already present, and otherwise reads the
    ''' stored per-user setting with a default, converts it with CBool and stores it in Session for
    ''' later requests. Defaults are "0" except return-to-new-entry-mode for time entries and the
    ''' autofill flag, which default to "1", and the row count, which defaults to "10".
    ''' </summary>
    Private Sub fp_BindControlsToPage()

        'Show Weekends'
        If Session("ShowWeekends") Is Nothing = False Then
            If Session("ShowWeekends") = True Then
                ichkShowWeekends.Checked = True
            Else
                ichkShowWeekends.Checked = False
            End If
        Else
            ' CBool turns the numeric string from the store into a Boolean: "0" gives False and
            ' "1" or "-1" gives True. A non-numeric stored value would throw here.
            Session("ShowWeekends") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_WEEKENDS", "0", True, Session("gs_UserID").ToUpper))
            ichkShowWeekends.Checked = Session("ShowWeekends")
        End If

        'Return to new entry mode TE
        If Session("RBAddNewModeTE") Is Nothing = False Then
            If Session("RBAddNewModeTE") = True Then
                ichkRBAddNewModeTE.Checked = True
            Else
                ichkRBAddNewModeTE.Checked = False
            End If
        Else
            Session("RBAddNewModeTE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_TE", "1", True, Session("gs_UserID").ToUpper))
            ichkRBAddNewModeTE.Checked = Session("RBAddNewModeTE")
        End If

        'Do Not Show Totals'
        If Session("DoNotShowTotalsUser") Is Nothing = False Then
            If Session("DoNotShowTotalsUser") = True Then
                ichkDoNotShowTotals.Checked = True
            Else
                ichkDoNotShowTotals.Checked = False
            End If
        Else
            Session("DoNotShowTotalsUser") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_USER", "0", True, Session("gs_UserID").ToUpper))
            ichkDoNotShowTotals.Checked = Session("DoNotShowTotalsUser")

        End If

        'Return to new entry mode EE'
        If Session("RBAddNewModeEE") Is Nothing = False Then
            If Session("RBAddNewModeEE") = True Then
                ichkRBAddNewModeEE.Checked = True
            Else
                ichkRBAddNewModeEE.Checked = False
            End If
        Else
            Session("RBAddNewModeEE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_EE", "0", True, Session("gs_UserID").ToUpper))
            ichkRBAddNewModeEE.Checked = Session("RBAddNewModeEE")
        End If

        'Show start/stop time'
        Session("SHOW_START_STOP") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_START_STOP", "0", True, Session("gs_UserID").ToUpper))
        If Session("SHOW_START_STOP") = True Then
            chkStartStopTime.Checked = True
        Else
            chkStartStopTime.Checked = False
        End If

        'Tax1,2,3 Fields allow to enter in time entry screen
        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX1", Session("gs_SettingPath")) = -1 Then
            ichkTax1FieldforTE.Enabled = True
            If Session("ShowTax1FieldforTE") Is Nothing = False Then
                If Session("ShowTax1FieldforTE") = True Then
                    ichkTax1FieldforTE.Checked = True
                Else
                    ichkTax1FieldforTE.Checked = False
                End If
            Else
                Session("ShowTax1FieldforTE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX1_FLD_TE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax1FieldforTE.Checked = Session("ShowTax1FieldforTE")
            End If
        Else
            ichkTax1FieldforTE.Enabled = False
            Session("ShowTax1FieldforTE") = False
        End If

        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX2", Session("gs_SettingPath")) = -1 Then
            ichkTax2FieldforTE.Enabled = True
            If Session("ShowTax2FieldforTE") Is Nothing = False Then
                If Session("ShowTax2FieldforTE") = True Then
                    ichkTax2FieldforTE.Checked = True
                Else
                    ichkTax2FieldforTE.Checked = False
                End If
            Else
                Session("ShowTax2FieldforTE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX2_FLD_TE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax2FieldforTE.Checked = Session("ShowTax2FieldforTE")
            End If
        Else
            ichkTax2FieldforTE.Enabled = False
            Session("ShowTax2FieldforTE") = False
        End If

        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX3", Session("gs_SettingPath")) = -1 Then
            ichkTax3FieldforTE.Enabled = True
            If Session("ShowTax3FieldforTE") Is Nothing = False Then
                If Session("ShowTax3FieldforTE") = True Then
                    ichkTax3FieldforTE.Checked = True
                Else
                    ichkTax3FieldforTE.Checked = False
                End If
            Else
                Session("ShowTax3FieldforTE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX3_FLD_TE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax3FieldforTE.Checked = Session("ShowTax3FieldforTE")
            End If
        Else
            ichkTax3FieldforTE.Enabled = False
            Session("ShowTax3FieldforTE") = False
        End If


        'AutoFill TC
        If Session("AUTOFILL_SIMPLE_TC") Is Nothing = False Then
            If Session("AUTOFILL_SIMPLE_TC") = True Then
                chkAutoFillSimpleTE.Checked = True
            Else
                chkAutoFillSimpleTE.Checked = False
            End If
        Else
            Session("AUTOFILL_SIMPLE_TC") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "1", True, Session("gs_UserID").ToUpper))
            chkAutoFillSimpleTE.Checked = Session("AUTOFILL_SIMPLE_TC")
        End If

        'AutoFill Row Count
        If Session("AUTOFILL_SIMPLE_ROWCOUNT") Is Nothing = False Then
            ' The Session value is assigned straight to SelectedValue, so it has to match one of
            ' the list's item values, such as the fallback 10 used when the cached value is empty.
            If Session("AUTOFILL_SIMPLE_ROWCOUNT") <> "" Then
                ddAutoFillSimpleTECount.SelectedValue = Session("AUTOFILL_SIMPLE_ROWCOUNT")
            Else
                ddAutoFillSimpleTECount.SelectedValue = 10
            End If
        Else
            ' The row count stays a string and is not passed through CBool, because it is a count
            ' rather than a flag.
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", "10", True, Session("gs_UserID").ToUpper)
            ddAutoFillSimpleTECount.SelectedValue = Session("AUTOFILL_SIMPLE_ROWCOUNT")
        End If

        'Tax1,2,3 Fields allow to enter in expenses screen 
        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWEXPTAX1", Session("gs_SettingPath")) = -1 Then
            ichkTax1FieldforEE.Enabled = True
            If Session("ShowTax1FieldforEE") Is Nothing = False Then
                If Session("ShowTax1FieldforEE") = True Then
                    ichkTax1FieldforEE.Checked = True
                Else
                    ichkTax1FieldforEE.Checked = False
                End If
            Else
                Session("ShowTax1FieldforEE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX1_FLD_EE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax1FieldforEE.Checked = Session("ShowTax1FieldforEE")
            End If
        Else
            ichkTax1FieldforEE.Enabled = False
            Session("ShowTax1FieldforEE") = False
        End If

        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWEXPTAX2", Session("gs_SettingPath")) = -1 Then
            ichkTax2FieldforEE.Enabled = True
            If Session("ShowTax2FieldforEE") Is Nothing = False Then
                If Session("ShowTax2FieldforEE") = True Then
                    ichkTax2FieldforEE.Checked = True
                Else
                    ichkTax2FieldforEE.Checked = False
                End If
            Else
                Session("ShowTax2FieldforEE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX2_FLD_EE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax2FieldforEE.Checked = Session("ShowTax2FieldforEE")
            End If
        Else
            ichkTax2FieldforEE.Enabled = False
            Session("ShowTax2FieldforEE") = False
        End If

        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWEXPTAX3", Session("gs_SettingPath")) = -1 Then
            ichkTax3FieldforEE.Enabled = True
            If Session("ShowTax3FieldforEE") Is Nothing = False Then
                If Session("ShowTax3FieldforEE") = True Then
                    ichkTax3FieldforEE.Checked = True
                Else
                    ichkTax3FieldforEE.Checked = False
                End If
            Else
                Session("ShowTax3FieldforEE") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TAX3_FLD_EE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax3FieldforEE.Checked = Session("ShowTax3FieldforEE")
            End If
        Else
            ichkTax3FieldforEE.Enabled = False
            Session("ShowTax3FieldforEE") = False
        End If

    End Sub
    ''' <summary>
    ''' Removes the AllowToUse_Emp session entry at the end of every request for this page,
    ''' postbacks included.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        Session.Remove("AllowToUse_Emp")
    End Sub

    ''' <summary>
    ''' The registered script runs when the postback response is rendered, which closes the browser
    ''' window the page is in.
    ''' </summary>
    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(UserPreference), "Alert Message", "<script language=Javascript> window.close(); </script>")

    End Sub

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(UserPreference), "Alert Message", "<script language=Javascript> window.close(); </script>")

    End Sub
End Class
