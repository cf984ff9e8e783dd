' Handles the time card page's save and delete actions, its filter links, its calendar and its
' filter checkbox, plus an overtime and comp-time check against the Employee and TimeEntry tables.
' Saving first validates the text boxes, then calls saveTimeEntry and either resets the form with
' fp_NewTE or locks the page, and finally reloads the grid with fp_Refresh. Deleting removes the
' entry named in txtTEID, clears the detail fields and refreshes the grid on its current page and
' sort. Session state is shared throughout, including the connection in "cnGlobal", the provider
' in "gs_DataProvider" and the current and last IDs. The selected index of cmbViewBy decides which
' of txtEmpProj and txtEmpProj2 holds the employee and which holds the project.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Information
Imports System.Web
Imports System.Web.Mail
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Class TC2
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Checks fields in a fixed order: the four required fields, then the hours boxes, then the
    ''' zero-hour setting, and only then saves. Each failed check registers a client alert and saves
    ''' nothing. cmdSave_Click repeats this logic step for step, so any change here must be made in
    ''' both handlers.
    ''' </summary>
    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click

        If txtActivity.Text.Trim.Equals(String.Empty) Or _
        txtEmpProj.Text.Trim.Equals(String.Empty) Or _
        txtEmpProj2.Text.Trim.Equals(String.Empty) Or _
        txtTEDescription.Text.Trim.Equals(String.Empty) Then

            Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")

            ' Turns both save controls back on so the user can fix the fields and try again.
            cmdSave.Enabled = True
            lnkSave.Enabled = True


        Else

            ' Only one hours box may be visible. Copying the visible box into the hidden one lets
            ' the empty and zero checks below test the same value in both.
            If txtaHours.Visible = False Then txtaHours.Text = txtTEHours.Text
            If txtTEHours.Visible = False Then txtTEHours.Text = txtaHours.Text
            If txtaHours.Text.Trim.Length <= 0 Or txtTEHours.Text.Trim.Length <= 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Else

                ' The setting is read on every click and converted to Boolean. True allows entries
                ' with zero hours.
                Dim pbChkZeroHourEntry As Boolean = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1")

                If pbChkZeroHourEntry = True Then
                    'allow zero hour entry
                    If saveTimeEntry() = False Then
                    ElseIf Session("RBAddNewModeTE") = True Then
                        ' If saveTimeEntry returns False, nothing more is done here apart from the
                        ' grid refresh. In add-new mode the form is reset for the next entry. In
                        ' any other mode the cover image is shown and every action button is
                        ' disabled.
                        fp_NewTE()
                    Else
                        ImgCover.Visible = True
                        cmdCancelAll.Enabled = False
                        lnkCancelAll.Enabled = False
                        cmdDelete.Enabled = False
                        lnkDelete.Enabled = False
                        lnkUpdate.Enabled = False
                        cmdUpdate.Enabled = False
                        cmdSave.Enabled = False
                        lnkSave.Enabled = False
                    End If
                Else
                    ' The test compares exact text, so a value such as "0.00" or "00" does not
                    ' match and goes on to saveTimeEntry.
                    If txtaHours.Text = "" Or txtaHours.Text = "0" Or txtaHours.Text = "0.0" Or _
                         txtTEHours.Text = "" Or txtTEHours.Text = "0" Or txtTEHours.Text = "0.0" Then
                        Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Zero Hour Time entry is not allowed.'); </script>")
                        ' Leaving here also skips the fp_Refresh call below, so the grid is not
                        ' reloaded after this alert.
                        Exit Sub
                    Else
                        If saveTimeEntry() = False Then
                        ElseIf Session("RBAddNewModeTE") = True Then
                            fp_NewTE()
                        Else
                            ImgCover.Visible = True
                            cmdCancelAll.Enabled = False
                            lnkCancelAll.Enabled = False
                            cmdDelete.Enabled = False
                            lnkDelete.Enabled = False
                            lnkUpdate.Enabled = False
                            cmdUpdate.Enabled = False
                            cmdSave.Enabled = False
                            lnkSave.Enabled = False
                        End If
                    End If
                End If
                ' Runs whether or not the save succeeded, and reloads the grid at page 0 in
                ' ascending order.
                fp_Refresh(0, "ASC")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Image-button version of lnkSave_Click, with the same validation, save and lock-out steps.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click

        If txtActivity.Text.Trim.Equals(String.Empty) Or _
            txtEmpProj.Text.Trim.Equals(String.Empty) Or _
            txtEmpProj2.Text.Trim.Equals(String.Empty) Or _
            txtTEDescription.Text.Trim.Equals(String.Empty) Then

            Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")

            cmdSave.Enabled = True
            lnkSave.Enabled = True

        Else

            If txtaHours.Visible = False Then txtaHours.Text = txtTEHours.Text
            If txtTEHours.Visible = False Then txtTEHours.Text = txtaHours.Text

            If txtaHours.Text.Trim.Length <= 0 Or txtTEHours.Text.Trim.Length <= 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Else
                Dim pbChkZeroHourEntry As Boolean = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1")

                If pbChkZeroHourEntry = True Then
                    'allow zero hour entry
                    If saveTimeEntry() = False Then
                    ElseIf Session("RBAddNewModeTE") = True Then
                        fp_NewTE()
                    Else
                        ImgCover.Visible = True
                        cmdCancelAll.Enabled = False
                        lnkCancelAll.Enabled = False
                        cmdDelete.Enabled = False
                        lnkDelete.Enabled = False
                        lnkUpdate.Enabled = False
                        cmdUpdate.Enabled = False
                        cmdSave.Enabled = False
                        lnkSave.Enabled = False
                    End If
                Else
                    If txtaHours.Text = "" Or txtaHours.Text = "0" Or txtaHours.Text = "0.0" Or _
                         txtTEHours.Text = "" Or txtTEHours.Text = "0" Or txtTEHours.Text = "0.0" Then
                        Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Zero Hour Time entry is not allowed.'); </script>")
                        Exit Sub
                    Else
                        If saveTimeEntry() = False Then
                        ElseIf Session("RBAddNewModeTE") = True Then
                            fp_NewTE()
                        Else
                            ImgCover.Visible = True
                            cmdCancelAll.Enabled = False
                            lnkCancelAll.Enabled = False
                            cmdDelete.Enabled = False
                            lnkDelete.Enabled = False
                            lnkUpdate.Enabled = False
                            cmdUpdate.Enabled = False
                            cmdSave.Enabled = False
                            lnkSave.Enabled = False
                        End If
                    End If
                End If
                fp_Refresh(0, "ASC")
            End If
        End If

    End Sub
    ''' <summary>
    ''' When the view index is 0 or 2, txtEmpProj2 holds the project, so this link opens the project
    ''' filter page; index 1 opens the employee filter page. For any other index ReturnURL is still
    ''' set but no redirect happens.
    ''' </summary>
    Private Sub lnkEmpProj2Filters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkEmpProj2Filters.Click
        Session("ReturnURL") = "TimeExpense\TC2.aspx"

        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            ' Display settings are saved before the redirect because Response.Redirect ends the
            ' current response.
            fp_SaveDisplaySettings()
            Response.Redirect("../filterpageprojectBI.aspx")
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            fp_SaveDisplaySettings()
            Response.Redirect("../filterpageemployee.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Mirror of lnkEmpProj2Filters_Click: txtEmpProj holds the employee in views 0 and 2 and the
    ''' project in view 1.
    ''' </summary>
    Private Sub LnkEmpProjFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LnkEmpProjFilters.Click
        Session("ReturnURL") = "TimeExpense\TC2.aspx"

        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            fp_SaveDisplaySettings()
            Response.Redirect("../filterpageemployee.aspx")

        ElseIf cmbViewBy.SelectedIndex = 1 Then
            fp_SaveDisplaySettings()
            Response.Redirect("../filterpageprojectBI.aspx")
        End If
    End Sub
    ''' <summary>
    ''' The activity filter does not depend on the view mode, so this always redirects to the
    ''' activity filter page.
    ''' </summary>
    Private Sub lnkActivityFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkActivityFilters.Click

        Session("ReturnURL") = "TimeExpense\TC2.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../filterpageactivity.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds the five cached lookup tables in session with the new filter setting. Under On
    ''' Error Resume Next, any failing step is skipped silently and the rest still run.
    ''' </summary>
    Private Sub chkFilters_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        On Error Resume Next

        Dim lbFilters As Boolean

        lbFilters = chkFilters.Checked '12/6/2004

        ' fp_GetCurrentIDs is called here and again at the end. After the second call, the Last
        ' and Current session IDs both hold the text box values.
        fp_GetCurrentIDs()

        On Error Resume Next

        ' The tables are cleared first, so a GetDataTable call that fails under Resume Next leaves
        ' Nothing in session rather than the earlier table.
        Session("TcWVEmpVenTableAJAX") = Nothing
        Session("TcWVEmployeeTableAJAX") = Nothing
        Session("TcWVVendorTableAJAX") = Nothing
        Session("TcWVProjectTableAJAX") = Nothing
        Session("TcWVActivityTableAJAX") = Nothing

        obj_GetDataTable.CurrentEmployeeID = Session("TCWV_CurrentEmployeeID")
        obj_GetDataTable.CurrentProjectID = Session("TCWV_CurrentProjectID")

        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked '12/6/2004
        ' A field expression that joins each project's ID and name with ";." between them.
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

        'Maximum Records Filter
        If Not Session("MaximumRecords") Is Nothing Then
            obj_GetDataTable.MaximumRecords = Session("MaximumRecords") '4/18/2005
        Else
            obj_GetDataTable.MaximumRecords = 1000 '4/18/2005
        End If

        If Not Session("UseProjectCtrl") Is Nothing Then
            obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")
        Else
            obj_GetDataTable.ProjectControl = False
        End If

        obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
        obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")

        ' Each table is loaded as active rows for the time card page, using the properties set
        ' above.
        Session("TcWVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVActivityTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

        fp_GetCurrentIDs()

    End Sub


    ''' <summary>
    ''' Moves the current project, employee and activity IDs into the Last keys, then reads new
    ''' current values from the text boxes. For a view index other than 0, 1 or 2, the project and
    ''' employee current values stay as they were.
    ''' </summary>
    Private Sub fp_GetCurrentIDs()

        Session("TCWV_LastProjectID") = Session("TCWV_CurrentProjectID")
        Session("TCWV_LastEmployeeID") = Session("TCWV_CurrentEmployeeID")
        Session("TCWV_LastActivityID") = Session("TCWV_CurrentActivityID")

        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            Session("TCWV_CurrentProjectID") = txtEmpProj2.Text
            Session("TCWV_CurrentEmployeeID") = txtEmpProj.Text

        ElseIf cmbViewBy.SelectedIndex = 1 Then
            Session("TCWV_CurrentProjectID") = txtEmpProj.Text
            Session("TCWV_CurrentEmployeeID") = txtEmpProj2.Text

        End If
        Session("TCWV_CurrentActivityID") = txtActivity.Text


    End Sub
    ''' <summary>
    ''' Copies the picked date into whichever dropdown set matches the view mode. Values are plain
    ''' numbers, so day 5 of month 3 selects "3" and "5", not "03" and "05". Setting a SelectedValue
    ''' that is not in a list throws.
    ''' </summary>
    Private Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged

        Dim dayDate As DateTime
        dayDate = Calendar1.SelectedDate

        If rViewBy2.Checked Then

            ddMonth2.SelectedValue = CStr(Month(dayDate))
            ddDay2.SelectedValue = CStr(Day(dayDate))
            ddYear2.SelectedValue = CStr(Year(dayDate))

        Else

            ddMonth.SelectedValue = CStr(Month(dayDate))
            ddDay.SelectedValue = CStr(Day(dayDate))
            ddYear.SelectedValue = CStr(Year(dayDate))

        End If

    End Sub

    ''' <summary>
    ''' Does nothing when no entry is loaded in txtTEID.
    ''' </summary>
    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        If txtTEID.Text.Trim.Equals(String.Empty) Then Exit Sub

        fp_DeleteTE()
    End Sub
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        If txtTEID.Text.Trim.Equals(String.Empty) Then Exit Sub

        fp_DeleteTE()
    End Sub
    ''' <summary>
    ''' Deletes the loaded entry through the TimeEntry class, using the session connection and the
    ''' database type.
    ''' </summary>
    Private Sub fp_DeleteTE()

        Dim oTimeEntry As GALNOREX_TimeEntry.TimeEntry

        ' Only the provider value "JET" selects MS Access; any other value selects SQL.
        If Session("gs_DataProvider") = "JET" Then
            oTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            oTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        oTimeEntry.DeleteTimeEntry(txtTEID.Text)


        ' In views 0 and 2 this clears the project box and the project name; in view 1 it clears
        ' the employee box. txtEmpProj is kept in both cases.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtProjectName.Text = String.Empty
            txtEmpProj2.Text = String.Empty
        Else
            txtEmpProj2.Text = String.Empty
        End If

        txtTEBillRate.Text = String.Empty
        txtTECostRate.Text = String.Empty
        txtTEDescription.Text = String.Empty
        txtTEMemo.Text = String.Empty
        txtTETax1.Text = String.Empty
        txtTETax2.Text = String.Empty
        txtTETax3.Text = String.Empty
        txtActivity.Text = String.Empty

        ' Refreshes on the same grid page, using the stored sort order or "ASC" when none is
        ' stored.
        If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
            fp_Refresh(gridTE.CurrentPageIndex, Session("TCWV_TC2GridSortOrder"))
        Else
            fp_Refresh(gridTE.CurrentPageIndex, "ASC")
        End If

        ' Clears the grid selection so no row points at the deleted entry.
        gridTE.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Checks whether hours already logged reach the employee's daily or weekly standard, and sets
    ''' fi_isOT or fi_isComp. Entries with activity "GEN:COMP" are never flagged. fi_isComp is only
    ''' ever set to True here.
    ''' </summary>
    Private Sub fp_CompOTCheck(ByVal ls_TEDate As Date, ByVal pEmployeeID As String, ByVal pHours As Decimal, ByVal pActivityID As String)
        Dim rsOTCheck As New OleDbCommand
        Dim lbOTCheck As String = String.Empty
        Dim lsSQL As String

        ' Doubles any single quotes, because the ID is placed inside quoted literals in every
        ' query below.
        pEmployeeID = Replace(pEmployeeID, "'", "''")

        rsOTCheck.Connection = Session("cnGlobal")
        lsSQL = "SELECT AutoOTCheck FROM Employee WHERE EmployeeID = '" & pEmployeeID & "';"
        rsOTCheck.CommandText = lsSQL

        ' The same scalar query runs twice: once for the null test and once to read the value.
        If Not IsDBNull(rsOTCheck.ExecuteScalar) Then
            lbOTCheck = rsOTCheck.ExecuteScalar
        End If


        lsSQL = "SELECT StandardHours FROM Employee WHERE EmployeeID = '" & pEmployeeID & "';"

        Dim lsStd As String = gf_ExecuteQueryScalar(lsSQL, Session("cnGlobal"))

        ' A missing value counts as 0, which turns the weekly checks off. CInt rounds a fractional
        ' value, so "37.5" becomes 38.
        If lsStd = "" Then lsStd = "0"
        Dim lHr As Single = CInt(lsStd)
        Dim lsDHr As Single
        Dim lsDate As Date
        Dim ltotal As Single
        Dim lsumhour As Single
        Dim li_FirstDayOffset As Short
        Dim lsDateEnd As Date

        ' The daily and weekly overtime checks run only when the employee has AutoOTCheck set.
        If CBool(lbOTCheck) Then
            lsSQL = "SELECT StandardDayHours FROM Employee WHERE EmployeeID = '" & pEmployeeID & "';"

            lsStd = gf_ExecuteQueryScalar(lsSQL, Session("cnGlobal"))

            If lsStd = "" Then lsStd = "0"
            lsDHr = CInt(lsStd)

            If lsDHr > 0 Then
                lsDate = ls_TEDate

                ' The SQL provider takes a quoted date literal and the other provider takes
                ' #date#. In both, the date becomes text through VB's default conversion.
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    lsSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = '" & pEmployeeID & "' AND TimeEntry.TEDate = '" & lsDate & "';"
                Else
                    lsSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = '" & pEmployeeID & "' AND TimeEntry.TEDate = #" & lsDate & "#;"
                End If
                rsOTCheck.CommandText = lsSQL
                If Not IsDBNull(rsOTCheck.ExecuteScalar) Then
                    ltotal = CSng(rsOTCheck.ExecuteScalar)
                End If
                lsumhour = ltotal

                ltotal += pHours
                ' Overtime is flagged only when the day was already over before this entry. With a
                ' daily standard of 8, existing hours of 9 plus 2 set the flag; existing hours of
                ' 7 plus 2 do not.
                If ltotal > lsDHr And pActivityID <> "GEN:COMP" Then
                    If ltotal - pHours > lsDHr Then
                        fi_isOT = True  'meaning there was a time entry here and this is over.
                    End If
                End If
            End If

            If lHr > 0 Then
                lsDate = ls_TEDate
                ' Moves back to the configured first day of the week, both numbered 1 = Sunday.
                ' For a Wednesday (4) with a Friday start (6) the offset is +2, so it jumps
                ' forward to Friday and then back 7 days to the previous Friday.
                If Weekday(lsDate, vbSunday) <> CInt(Session("FirstDayOfWeek")) Then
                    li_FirstDayOffset = (-1 * (Weekday(lsDate, vbSunday) - CInt(Session("FirstDayOfWeek"))))
                    lsDate = DateAdd(DateInterval.Day, li_FirstDayOffset, lsDate)
                    If li_FirstDayOffset > 0 Then lsDate = DateAdd(DateInterval.Day, -7, lsDate)
                End If

                ' The week covers six more days, and BETWEEN includes both ends, so seven days are
                ' summed.
                lsDateEnd = DateAdd("d", 6, CDate(lsDate))

                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    lsDate = FormatDateTime(lsDate, DateFormat.GeneralDate)
                    lsDateEnd = FormatDateTime(lsDateEnd, DateFormat.GeneralDate)
                    lsSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = '" & pEmployeeID & "' AND TimeEntry.TEDate BETWEEN '" & lsDate & "' AND '" & lsDateEnd & "';"
                Else
                    lsDate = FormatDateTime(lsDate, DateFormat.ShortDate)
                    lsDateEnd = FormatDateTime(lsDateEnd, DateFormat.ShortDate)
                    lsSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = '" & pEmployeeID & "' AND TimeEntry.TEDate BETWEEN #" & lsDate & "# AND #" & lsDateEnd & "#;"
                End If

                rsOTCheck.CommandText = lsSQL
                If Not IsDBNull(rsOTCheck.ExecuteScalar) Then
                    ltotal = CSng(rsOTCheck.ExecuteScalar)
                End If
                lsumhour = ltotal

                ltotal += pHours

                ' The weekly overtime rule works like the daily one, comparing existing hours in
                ' the week with StandardHours.
                If ltotal > lHr And pActivityID <> "GEN:COMP" Then
                    If ltotal - pHours > lHr Then
                        If CBool(lbOTCheck) Then
                            fi_isOT = True
                        Else
                            fi_isOT = False
                        End If
                    End If
                End If
            End If

        End If

        ' The comp check runs whatever AutoOTCheck says, and it uses >= instead of >. With a
        ' weekly standard of 40, existing hours of 40 plus 1 set fi_isComp.
        lsDate = ls_TEDate
        If lHr > 0 Then
            If Weekday(lsDate, vbSunday) <> CInt(Session("FirstDayOfWeek")) Then
                li_FirstDayOffset = (-1 * (Weekday(lsDate, vbSunday) - CInt(Session("FirstDayOfWeek"))))
                lsDate = DateAdd(DateInterval.Day, li_FirstDayOffset, lsDate)
                If li_FirstDayOffset > 0 Then lsDate = DateAdd(DateInterval.Day, -7, lsDate)
            End If

            lsDateEnd = DateAdd("d", 6, CDate(lsDate))

            If UCase(Session("gs_DataProvider")) = "SQL" Then
                lsDate = FormatDateTime(lsDate, DateFormat.GeneralDate)
                lsDateEnd = FormatDateTime(lsDateEnd, DateFormat.GeneralDate)
                lsSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = '" & pEmployeeID & "' AND TimeEntry.TEDate BETWEEN '" & lsDate & "' AND '" & lsDateEnd & "';"
            Else
                lsDate = FormatDateTime(lsDate, DateFormat.ShortDate)
                lsDateEnd = FormatDateTime(lsDateEnd, DateFormat.ShortDate)
                lsSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = '" & pEmployeeID & "' AND TimeEntry.TEDate BETWEEN #" & lsDate & "# AND #" & lsDateEnd & "#;"
            End If

            rsOTCheck.CommandText = lsSQL
            If Not IsDBNull(rsOTCheck.ExecuteScalar) Then
                ltotal = CSng(rsOTCheck.ExecuteScalar)
            End If
            lsumhour = ltotal


            ltotal += pHours

            If ltotal >= lHr And pActivityID <> "GEN:COMP" Then
                If ltotal - pHours >= lHr Then
                    fi_isComp = True
                End If
            End If
        End If
        ' Releases the command; the session connection it used is left open.
        rsOTCheck.Dispose()
    End Sub

End Class
