' Loads display and time-entry settings into session state and shows, hides or enables the
' time-entry form's controls to match them. It also decides whether a proposed time entry is
' overtime or comp time, by summing the hours already recorded for the employee on that day and in
' that week. Both methods share state through Session keys: fp_CompOTCheck reads "FirstDayOfWeek"
' and "cnGlobal", so fp_GetOtherSettings, or other code that sets those keys, must run first.
' Results leave fp_CompOTCheck only through the page fields fi_isOT and fi_isComp.
Imports System
Imports System.Web
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Math
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Imports Jayrock.Json
Imports Jayrock.Json.Conversion

Partial Public Class TC1_AJAX
    Inherits System.Web.UI.Page

#Region " Common "
    ''' <summary>
    ''' Each value is read once through gf_GetSettings and cached in Session, so other page code
    ''' reads the session key instead of querying again. Tax fields also need an application-level
    ''' switch to be on.
    ''' </summary>
    Private Sub fp_GetOtherSettings()
        Dim ls_UserID, ls_Sort, ls_grid_Locations As String
        ' Calls that pass True as the fourth argument also pass this upper-cased ID. Calls that
        ' pass False pass an empty string instead.
        ls_UserID = UCase(Session.Item("gs_UserID"))

        'GridView sort field
        ls_grid_Locations = "TCSV_GRID_SORTFLD"
        ls_Sort = gf_GetSettings(Session.Item("cnGlobal"), ls_grid_Locations, "TEDate", True, ls_UserID)
        ' The stored value is a full clause with a trailing space, ready to append to a query. A
        ' sort setting of "TEDate" becomes "ORDER BY TEDate ".
        Session("TCSV_OrderBy") = "ORDER BY " & ls_Sort & " "

        'Employee sort field
        ls_grid_Locations = "TCSV_EMP_SORTFLD"
        ' The list sort settings are stored as bare field names, without the ORDER BY prefix used
        ' for the grid.
        Session("TCSV_EmployeeListSortField") = gf_GetSettings(Session.Item("cnGlobal"), ls_grid_Locations, "EmployeeID", True, ls_UserID)
        'Project sort field
        ls_grid_Locations = "TCSV_PROJ_SORTFLD"
        Session("TCSV_ProjectListSortField") = gf_GetSettings(Session.Item("cnGlobal"), ls_grid_Locations, "ProjectID", True, ls_UserID)
        'Activity sort field
        ls_grid_Locations = "TCSV_ACTIVITY_SORTFLD"
        Session("TCSV_ActivityListSortField") = gf_GetSettings(Session.Item("cnGlobal"), ls_grid_Locations, "ActivityID", True, ls_UserID)

        'show venors
        Session("ShowVendors") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_VENDORS", "True", True, ls_UserID))

        ' CBool accepts "True"/"False" and numeric text such as "0", so settings stored either way
        ' convert.
        Session("RBAddNewModeTE") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "RETURN_NEW_MODE_TE", "True", True, ls_UserID))

        'Tax1
        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX1", Session("gs_SettingPath")) = -1 Then
            ' -1 is VB's numeric value of True, so the user's SHOW_TAX1_FLD_TE setting is
            ' consulted only when the application setting is on.
            Session("ShowTax1FieldforTE") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_TAX1_FLD_TE", "False", True, ls_UserID))

            ' The textbox and its label are always switched together so no orphan caption is left
            ' on the form.
            If (Session("ShowTax1FieldforTE") = True) Then
                Me.txtTETax1.Visible = True
                Me.lblTETax1.Visible = True
            Else
                Me.txtTETax1.Visible = False
                Me.lblTETax1.Visible = False
            End If
        Else
            ' Forcing the session flag to False keeps later code that reads it consistent with the
            ' hidden controls.
            Session("ShowTax1FieldforTE") = False
            Me.txtTETax1.Visible = False
            Me.lblTETax1.Visible = False
        End If

        'Tax2
        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX2", Session("gs_SettingPath")) = -1 Then
            ' Same rule as Tax1: the application switch gates the user setting.
            Session("ShowTax2FieldforTE") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_TAX2_FLD_TE", "False", True, ls_UserID))

            If (Session("ShowTax2FieldforTE") = True) Then
                Me.txtTETax2.Visible = True
                Me.lblTETax2.Visible = True
            Else
                Me.txtTETax2.Visible = False
                Me.lblTETax2.Visible = False
            End If
        Else
            ' The application switch is off, so the field is hidden whatever the user setting
            ' says.
            Session("ShowTax2FieldforTE") = False
            Me.txtTETax2.Visible = False
            Me.lblTETax2.Visible = False
        End If

        'Tax3
        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX3", Session("gs_SettingPath")) = -1 Then
            ' Same rule as Tax1 and Tax2 for the third tax field.
            Session("ShowTax3FieldforTE") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_TAX3_FLD_TE", "False", True, ls_UserID))

            If (Session("ShowTax3FieldforTE") = True) Then
                Me.txtTETax3.Visible = True
                Me.lblTETax3.Visible = True
            Else
                Me.txtTETax3.Visible = False
                Me.lblTETax3.Visible = False
            End If
        Else
            Session("ShowTax3FieldforTE") = False
            Me.txtTETax3.Visible = False
            Me.lblTETax3.Visible = False
        End If

        ' The approval checkbox stays visible but is disabled unless the session grants approval
        ' rights.
        If Session("giAllowToApproveTEs") = True Then
            Me.chkApproved.Enabled = True
        Else
            Me.chkApproved.Enabled = False
        End If

        ' Both flags are read with False and an empty user ID, unlike the user-keyed settings
        ' above.
        Session("ShowAHrs") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_A_HRS", "True", False, ""))
        Session("ShowBHrs") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_B_HRS", "False", False, ""))

        ' Controls are only ever hidden here, never re-shown, so a true flag leaves their existing
        ' visibility as it was. The B-hours flag governs txtTEHours.
        If Session("ShowAHrs") = False Then
            Me.txtaHours.Visible = False
            Me.lblaHours.Visible = False
        End If
        If Session("ShowBHrs") = False Then
            Me.txtTEHours.Visible = False
            Me.lblTEHours.Visible = False
        End If

        Session("DoNotShowTotalsSys") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_TOTALS_SYS", "False", False, ""))
        ' The "0" fallback converts to False through CBool.
        Session("DoNotShowTotalsUser") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_TOTALS_USER", "0", True, Session.Item("gs_UserID").ToUpper))

        ' The current session value is passed as the third argument, and the result overwrites
        ' that same key.
        Session("MaximumRecords") = gf_GetSettings(Session.Item("cnGlobal"), "MAX_RECORDS", Session("MaximumRecords"), False, "")

        ' The session key is set to False first because that value is then passed as the third
        ' argument on the next line.
        Session("UseProjectCtrl") = False
        Session("UseProjectCtrl") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "USE_PROJECT_CONTROL", Session("UseProjectCtrl"), False, ""))

        ' fp_CompOTCheck compares this number with VB's Weekday() of the entry date, so the
        ' conversion must yield the same 1-to-7 numbering.
        Session("FirstDayOfWeek") = gf_ConvertWeekDayToNumber(gf_GetSettings(Session.Item("cnGlobal"), "WEEK_WEEKBEGINDAY", "SUNDAY", False, ""))

        Session("MinTimeIncrement") = gf_GetSettings(Session.Item("cnGlobal"), "FRMTIMECARD_TIMEINCR", "0.25", False, "")
        ' The key is overwritten in place, so readers only ever see the converted increment.
        Session("MinTimeIncrement") = gf_ConvertUSNumToGlobalDecimal(Session("MinTimeIncrement"))
        Session("SSTimeIncr") = gf_GetSettings(Session.Item("cnGlobal"), "MODULE_FRMTIMECARD_SSTIMEINCR", "15", False, "")
        Session("DATE_ENT_OLDER") = gf_GetSettings(Session.Item("cnGlobal"), "FRMTIMECARD_TEDATELIMIT", "365", False, "")
        Session("DATE_ENT_GREATER") = gf_GetSettings(Session.Item("cnGlobal"), "FRMTIMECARD_TEDATELIMITFORWARD", "365", False, "")

        'show start stop time buttons
        Session("SHOW_START_STOP") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "SHOW_START_STOP", "0", True, ls_UserID))

        'AllowNegTE - Whether the user can use negative values in the a and b hrs, tax1, tax2, tax3, and advance fields
        Session("AllowNegTE") = CBool(gf_GetSettings(Session.Item("cnGlobal"), "FRMTIMECARD_ALLOW_NEGATIVE_ENTRY", "0", False, ""))

        Dim ls_DisplaySettings As String

        ' The setting is a comma-separated list. Position 0 holds the view-by index and positions
        ' 7 and 8 hold the two checkbox states.
        ls_DisplaySettings = gf_GetSettings(Session.Item("cnGlobal"), "TCSV_DisplaySettings", "0", True, ls_UserID)

        Dim aryArray As String() = Split(ls_DisplaySettings, ",", , CompareMethod.Binary)

        ' At least four elements are needed. With the fallback "0", Split yields one element
        ' (UBound 0), so nothing is applied. With "2,a,b,c", the combo gets index 2, then
        ' aryArray(7) throws, the exception is swallowed, and both checkboxes keep their current
        ' state. If element 7 converts but element 8 fails, only chkFilters changes.
        If UBound(aryArray) > 2 Then
            Me.cmbViewBy.SelectedIndex = aryArray(0)
            Try
                Me.chkFilters.Checked = CBool(aryArray(7))
                Me.chkMatchByName.Checked = CBool(aryArray(8))
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets fi_isOT when existing hours already pass the employee's daily or weekly limit and
    ''' AutoOTCheck is on. Sets fi_isComp when existing weekly hours reach the weekly limit,
    ''' whatever AutoOTCheck holds. fi_isComp is only ever set to True here, so an earlier True
    ''' value persists unless the caller clears it.
    ''' </summary>
    Private Sub fp_CompOTCheck(ByVal ls_TEDate As Date, ByVal pEmployeeID As String, ByVal pHours As Decimal, ByVal pActivityID As String)
        Dim sSQLCmd As String = String.Empty
        Dim cmdQuery As New System.Data.OleDb.OleDbCommand
        Dim ls_AutoOTCheck As String = String.Empty
        Dim ls_hrs As String = String.Empty
        ' Doubling single quotes lets IDs such as O'Neil sit inside the quoted SQL literals as
        ' O''Neil.
        Dim ls_EmployeeID As String = Replace(pEmployeeID, "'", "''")
        Dim ln_Hrs As Single
        Dim ln_EmplHrs As Single
        Dim sngSumHrsWeekTE As Single
        Dim sngSumHrsWeekTE2 As Single
        Dim ldtWeekFirstDate As Date
        Dim ldtWeekLastDate As Date
        Dim lincDecFirstDay As Short

        ' The command borrows the shared session connection, which must be an open OleDbConnection
        ' for ExecuteScalar to work.
        cmdQuery.Connection = Session("cnGlobal")

        sSQLCmd = "SELECT AutoOTCheck FROM Employee " & _
                "WHERE EmployeeID = '" & ls_EmployeeID & "';"
        cmdQuery.CommandText = sSQLCmd
        ' When no employee row exists, ExecuteScalar returns Nothing rather than DBNull, so the
        ' assignment runs. ls_AutoOTCheck then equals "" under VB string comparison and is turned
        ' into "False" below.
        If Not IsDBNull(cmdQuery.ExecuteScalar) Then
            ls_AutoOTCheck = cmdQuery.ExecuteScalar
        End If

        sSQLCmd = "SELECT StandardHours FROM Employee " & _
                "WHERE EmployeeID = '" & ls_EmployeeID & "';"
        ' gf_ExecuteQueryScalar returns text; an empty result is treated as 0 standard hours,
        ' which later disables the weekly checks.
        ls_hrs = gf_ExecuteQueryScalar(sSQLCmd, Session("cnGlobal"))

        If ls_hrs = "" Then
            ls_hrs = "0"
        End If

        ' CSng keeps fractional standard hours, so "37.5" stays 37.5.
        ln_EmplHrs = CSng(ls_hrs)
        If ls_AutoOTCheck = "" Then
            ls_AutoOTCheck = "False"
        End If
        ' The daily check and the first weekly check run only for employees with AutoOTCheck on.
        If CBool(ls_AutoOTCheck) = True Then
            sSQLCmd = "SELECT StandardDayHours FROM Employee " & _
                    "WHERE EmployeeID = '" & ls_EmployeeID & "';"
            ls_hrs = gf_ExecuteQueryScalar(sSQLCmd, Session("cnGlobal"))

            If ls_hrs = "" Then
                ls_hrs = "0"
            End If

            ln_Hrs = CSng(ls_hrs)
            ' A daily limit of 0 or less skips the daily test entirely.
            If ln_Hrs > 0 Then
                'OT check. See if more than X hrs a day
                ldtWeekLastDate = ls_TEDate
                ' SQL Server gets a quoted ISO 8601 literal and other providers get a #MM/dd/yyyy#
                ' literal. The invariant culture keeps the separators fixed regardless of server
                ' locale. Equality matches only entries stored with that exact date and time.
                If UCase(Session.Item("gs_DataProvider")) = "SQL" Then
                    sSQLCmd = "SELECT SUM(TimeEntry.aHours) " & _
                            "FROM TimeEntry " & _
                            "WHERE EmployeeID = '" & ls_EmployeeID & _
                            "' AND TimeEntry.TEDate = '" & ldtWeekLastDate.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "';"
                Else
                    sSQLCmd = "SELECT SUM(TimeEntry.aHours) " & _
                            "FROM TimeEntry " & _
                            "WHERE EmployeeID = '" & ls_EmployeeID & _
                            "' AND TimeEntry.TEDate = #" & ldtWeekLastDate.ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#;"
                End If
                cmdQuery.CommandText = sSQLCmd
                ' SUM yields DBNull when no entries match. The local Single is still 0 at this
                ' point, so the existing total counts as 0.
                If Not IsDBNull(cmdQuery.ExecuteScalar) Then
                    sngSumHrsWeekTE = cmdQuery.ExecuteScalar
                End If

                sngSumHrsWeekTE2 = sngSumHrsWeekTE
                ' Adding pHours and then subtracting it again means the inner test compares only
                ' the hours already recorded. With a limit of 8, existing 9 and new 2 sets
                ' fi_isOT, while existing 7 and new 2 does not.
                sngSumHrsWeekTE = sngSumHrsWeekTE + CSng(pHours)

                'See if OT 
                If sngSumHrsWeekTE > ln_Hrs And (pActivityID <> Session.Item("gs_DefaultGENVAC") And _
                        pActivityID <> Session.Item("gs_DefaultGENSICK") And _
                        pActivityID <> Session.Item("gs_DefaultGENHOL") And _
                        pActivityID <> Session.Item("gs_DefaultGENCOMP")) Then
                    If (sngSumHrsWeekTE - CSng(pHours)) > ln_Hrs Then
                        fi_isOT = True
                    End If
                End If
            End If

            'OT check. See if more than X hrs a week
            If ln_EmplHrs > 0 Then
                ldtWeekLastDate = ls_TEDate
                ' Moves ldtWeekLastDate back to the week's first day. With FirstDayOfWeek 1 and a
                ' Wednesday (Weekday 4), the offset is -3, landing on Sunday. With FirstDayOfWeek
                ' 2 and a Sunday (Weekday 1), the offset is +1, which lands on the next Monday, so
                ' 7 days are subtracted to reach the previous Monday.
                If Weekday(ldtWeekLastDate) <> CInt(Session.Item("FirstDayOfWeek")) Then
                    lincDecFirstDay = (-1 * (Weekday(ldtWeekLastDate) - CInt(Session.Item("FirstDayOfWeek"))))
                    ldtWeekLastDate = DateAdd(DateInterval.Day, lincDecFirstDay, ldtWeekLastDate)
                    If lincDecFirstDay > 0 Then
                        ldtWeekLastDate = DateAdd(DateInterval.Day, -7, ldtWeekLastDate)
                    End If
                End If
                ' Despite the names, ldtWeekLastDate holds the week's first day and
                ' ldtWeekFirstDate that day plus 6, giving a seven-day BETWEEN range inclusive at
                ' both ends.
                ldtWeekFirstDate = DateAdd("d", 6, ldtWeekLastDate)
                If UCase(Session.Item("gs_DataProvider")) = "SQL" Then
                    ' FormatDateTime returns text that is converted back into a Date. When
                    ' concatenated into the query, the dates use the current culture's text form
                    ' rather than the invariant formats of the daily query.
                    ldtWeekLastDate = FormatDateTime(ldtWeekLastDate, DateFormat.GeneralDate)
                    ldtWeekFirstDate = FormatDateTime(ldtWeekFirstDate, DateFormat.GeneralDate)
                    sSQLCmd = "SELECT SUM(TimeEntry.aHours) " & _
                            "FROM TimeEntry " & _
                            "WHERE EmployeeID = '" & ls_EmployeeID & _
                            "' AND TimeEntry.TEDate BETWEEN '" & ldtWeekLastDate & "' AND '" & ldtWeekFirstDate & "';"
                Else
                    ldtWeekLastDate = FormatDateTime(ldtWeekLastDate, DateFormat.ShortDate)
                    ldtWeekFirstDate = FormatDateTime(ldtWeekFirstDate, DateFormat.ShortDate)
                    sSQLCmd = "SELECT SUM(TimeEntry.aHours) " & _
                            "FROM TimeEntry " & _
                            "WHERE EmployeeID = '" & ls_EmployeeID & _
                            "' AND TimeEntry.TEDate BETWEEN #" & ldtWeekLastDate & "# AND #" & _
                            ldtWeekFirstDate & "#;"
                End If
                cmdQuery.CommandText = sSQLCmd
                ' Here a null sum is explicitly reset to 0, because sngSumHrsWeekTE may still hold
                ' the daily total from above.
                If Not IsDBNull(cmdQuery.ExecuteScalar) Then
                    sngSumHrsWeekTE = cmdQuery.ExecuteScalar
                Else
                    sngSumHrsWeekTE = 0
                End If

                sngSumHrsWeekTE2 = sngSumHrsWeekTE
                sngSumHrsWeekTE = sngSumHrsWeekTE + CSng(pHours)

                ' Uses strict greater-than against the weekly standard hours. With 40 standard
                ' hours, existing 41 and new 1 sets fi_isOT, while existing 40 does not.
                If sngSumHrsWeekTE > ln_EmplHrs And (pActivityID <> Session.Item("gs_DefaultGENVAC") And _
                        pActivityID <> Session.Item("gs_DefaultGENSICK") And _
                        pActivityID <> Session.Item("gs_DefaultGENHOL") And _
                        pActivityID <> Session.Item("gs_DefaultGENCOMP")) Then
                    If (sngSumHrsWeekTE - CSng(pHours)) > ln_EmplHrs Then
                        If CBool(ls_AutoOTCheck) Then
                            fi_isOT = True
                        Else
                            fi_isOT = False
                        End If
                    End If
                End If
            End If
        End If

        'OT check.  See if more than X hrs a week
        ldtWeekLastDate = ls_TEDate
        ' This weekly check runs for every employee with standard hours above 0, whatever
        ' AutoOTCheck holds. It rebuilds the same week range as above.
        If ln_EmplHrs > 0 Then
            If Weekday(ldtWeekLastDate) <> CInt(Session.Item("FirstDayOfWeek")) Then
                lincDecFirstDay = (-1 * (Weekday(ldtWeekLastDate) - CInt(Session.Item("FirstDayOfWeek"))))
                ldtWeekLastDate = DateAdd(DateInterval.Day, lincDecFirstDay, ldtWeekLastDate)
                If lincDecFirstDay > 0 Then
                    ldtWeekLastDate = DateAdd(DateInterval.Day, -7, ldtWeekLastDate)
                End If
            End If
            ldtWeekFirstDate = DateAdd("d", 6, ldtWeekLastDate)
            If UCase(Session.Item("gs_DataProvider")) = "SQL" Then
                ldtWeekLastDate = FormatDateTime(ldtWeekLastDate, DateFormat.GeneralDate)
                ldtWeekFirstDate = FormatDateTime(ldtWeekFirstDate, DateFormat.GeneralDate)
                sSQLCmd = "SELECT SUM(TimeEntry.aHours) " & _
                        "FROM TimeEntry " & _
                        "WHERE EmployeeID = '" & ls_EmployeeID & _
                        "' AND TimeEntry.TEDate BETWEEN '" & ldtWeekLastDate & "' AND '" & ldtWeekFirstDate & "';"
            Else
                ldtWeekLastDate = FormatDateTime(ldtWeekLastDate, DateFormat.ShortDate)
                ldtWeekFirstDate = FormatDateTime(ldtWeekFirstDate, DateFormat.ShortDate)
                sSQLCmd = "SELECT SUM(TimeEntry.aHours) " & _
                        "FROM TimeEntry " & _
                        "WHERE EmployeeID = '" & ls_EmployeeID & _
                        "' AND TimeEntry.TEDate BETWEEN #" & ldtWeekLastDate & "# AND #" & _
                        ldtWeekFirstDate & "#;"
            End If
            cmdQuery.CommandText = sSQLCmd
            ' As above, a null sum counts as 0 hours already recorded.
            If Not IsDBNull(cmdQuery.ExecuteScalar) Then
                sngSumHrsWeekTE = cmdQuery.ExecuteScalar
            Else
                sngSumHrsWeekTE = 0
            End If

            sngSumHrsWeekTE2 = sngSumHrsWeekTE
            sngSumHrsWeekTE = sngSumHrsWeekTE + CSng(pHours)

            ' Uses greater-or-equal, unlike the overtime test. With 40 standard hours, existing 40
            ' and new 1 sets fi_isComp, while existing 39 and new 1 does not.
            If sngSumHrsWeekTE >= ln_EmplHrs And (pActivityID <> Session.Item("gs_DefaultGENVAC") And _
                    pActivityID <> Session.Item("gs_DefaultGENSICK") And _
                    pActivityID <> Session.Item("gs_DefaultGENHOL") And _
                    pActivityID <> Session.Item("gs_DefaultGENCOMP")) Then
                If (sngSumHrsWeekTE - CSng(pHours)) >= ln_EmplHrs Then
                    fi_isComp = True
                End If
            End If
        End If

        ' Only the command is disposed; the shared session connection stays open for other
        ' callers.
        cmdQuery.Dispose()
    End Sub
#End Region


End Class
