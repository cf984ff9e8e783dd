' Loads an existing time entry into the form, writes edits back through the TimeEntry class, and
' builds a date filter for a week period. FillTimeEntryDetails reads the record named by txtTEID
' and copies its date, IDs, hours, rates, taxes, text and flags into the controls. It then enables
' or disables the update, delete and save buttons from session permissions, bill status and
' approval. updateTimeEntry goes the other way: it checks the date and hours against session
' limits, reloads the same record, overlays the form values and saves. Both methods read the
' connection and data provider from session and map txtEmpProj/txtEmpProj2 by the same cmbViewBy
' rule.
#Region "Imports"
Imports System.Data.OleDb
Imports System.Math
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.Shared
Imports WebSuite.GALNOREX_TimeEntry
#End Region
Partial Class TC2
    Inherits System.Web.UI.Page

    '********************************************
    '* Insert of update the time entry
    '********************************************
    Private Function updateTimeEntry() As Boolean
        ' Holds the entry date text built from the three date dropdowns; it feeds both the
        ' day-limit check and the TEDate assigned before saving.
        Dim WhereSQLAndCriteria As String
        Dim FromControlsInterval As DateInterval
        Dim FromControlsTimeEntryDate As Date
        Dim today As DateTime
        Dim lztmptxt As String

        ' The returned string is passed straight to CDate, so it must be a form CDate accepts
        ' under the current culture, or the conversion throws.
        WhereSQLAndCriteria = mdlGProc.gf_ConvertDateToString(Me.ddDay2.SelectedValue, Me.ddMonth2.SelectedValue, Me.ddYear2.SelectedValue)

        FromControlsInterval = DateInterval.Day


        FromControlsTimeEntryDate = CDate(WhereSQLAndCriteria)
        today = Now

        ' Counts days from the entry date to today, so past entries are positive and future ones
        ' negative: an entry three days ago gives 3, one two days ahead gives -2. Rebuilding today
        ' from its short date string drops the time part, so the count is whole calendar days.
        Dim diff As Integer = DateDiff(FromControlsInterval, _
                                        FromControlsTimeEntryDate, _
                                        CDate(today.ToShortDateString), _
                                        Microsoft.VisualBasic.FirstDayOfWeek.Sunday, _
                                        Microsoft.VisualBasic.FirstWeekOfYear.Jan1)

        ' Day limits apply only when the session does not allow dates beyond the system settings;
        ' otherwise any date passes to the hours check.
        If Me.Session("giTEAdjustDateBeyondSystemSettings") = False Then
            'DATE_ENT_OLDER
            Dim TEOlder As Integer = Me.Session("DATE_ENT_OLDER")
            ' TEOlder is the largest allowed age in days and TEGreater the largest allowed
            ' distance into the future.
            Dim TEGreater As Integer = Me.Session("DATE_ENT_GREATER")
            Select Case diff
                Case 0 'date of time entry = to today's date
                    ' A same-day entry jumps past the limit checks; this has the same effect as
                    ' falling out of the Select.
                    GoTo skip
                Case Is > 0
                    ' The limit is inclusive: with TEOlder 30, an entry 30 days old passes and one
                    ' 31 days old is rejected.
                    If diff > TEOlder Then
                        lztmptxt = "Your securtiy settings restrict you from recording a time entry \n"
                        lztmptxt = lztmptxt & "that is more than " & TEOlder & " days old."
                        ' The \n inside the JavaScript string literal becomes a line break in the
                        ' alert; the text has no apostrophes, so it fits in the single-quoted
                        ' alert argument.
                        Page.ClientScript.RegisterStartupScript(GetType(TC2), "Alert1Message", "<script language=Javascript>alert('" & lztmptxt & "') </script>")
                        Return False
                    End If
                Case Is < 0
                    ' Flips the sign so the future distance compares against TEGreater: an entry 5
                    ' days ahead gives diff -5 and diff2 5, which is rejected when TEGreater is 4.
                    Dim diff2 As Integer = diff * -1
                    If diff2 > TEGreater Then
                        lztmptxt = "Your securtiy settings restrict you from recording a time entry \n"
                        lztmptxt = lztmptxt & "that is more than " & TEGreater & " days in advance."
                        Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & lztmptxt & "') </script>")
                        Return False
                    End If

            End Select
        End If
skip:
        ' When negative time is not allowed and either hours box holds a negative number, the
        ' function returns its default False without saving or showing an alert. CDbl throws if a
        ' non-blank box is not numeric.
        If Me.Session("AllowNegTE") = False And _
            ((txtaHours.Text.Trim <> "" AndAlso CDbl(txtaHours.Text.Trim) < 0) Or (txtTEHours.Text.Trim <> "" AndAlso CDbl(txtTEHours.Text.Trim) < 0)) Then
            'User is not allowed to insert negative time entries
            Exit Function
        End If

        'somehow stored procedures set 0 as blank
        If txtaHours.Text = "" Then
            ' A blank hours box is filled from the other one, so a single entered value sets both;
            ' if both are blank, both stay blank and the stored hours are kept.
            txtaHours.Text = txtTEHours.Text
        End If

        ' Runs after the copy above, so when only actual hours were entered they also become the
        ' entry hours.
        If txtTEHours.Text = "" Then
            txtTEHours.Text = txtaHours.Text
        End If

        '****************************************************************************************
        'Issue 1790: ability to remove a check from OT tickbox.
        'Logic to check if IGNORE_OTRatesFor_COMP_VAC_SICK_HOL is to be set

        Dim strActivityID As String = txtActivity.Text
        ' Each of the four leave activity IDs is read from settings on every call and kept in
        ' session, defaulting to the GEN codes when no setting exists.
        Session("gs_DefaultGENVAC") = gf_GetSettings(Me.Session("cnGlobal"), "ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = gf_GetSettings(Me.Session("cnGlobal"), "ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = gf_GetSettings(Me.Session("cnGlobal"), "ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = gf_GetSettings(Me.Session("cnGlobal"), "ACTIVITY_COMP", "GEN:COMP", False, "")

        ' The flag stays True only when the activity is one of the four leave types, overtime is
        ' checked and the session setting is True. The session setting itself is left as it is.
        If (strActivityID = Session("gs_DefaultGENVAC") Or strActivityID = Session("gs_DefaultGENSICK") _
            Or strActivityID = Session("gs_DefaultGENHOL") Or strActivityID = Session("gs_DefaultGENCOMP")) _
            And chkOT.Checked = True And Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True Then

            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = True
        Else
            ' Any other combination clears the page-level flag that is later passed to the
            ' TimeEntry object.
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = False
        End If

        Dim objTimeEntry As WebSuite.GALNOREX_TimeEntry.TimeEntry
        ' A provider of "JET" selects Access mode and any other value selects SQL; the session
        ' value must exist, or ToString throws.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntry = New WebSuite.GALNOREX_TimeEntry.TimeEntry(Me.Session("cnGlobal"), WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntry = New WebSuite.GALNOREX_TimeEntry.TimeEntry(Me.Session("cnGlobal"), WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        '*************************************************************
        'FUTURE MODEL:
        'with our new GALNOREX_TimeEntry.TimeEntry
        '1. populate all properites (you'll have to fille pass through values in from other controls)
        '2. Call objTiimeEntry.IsValid()iseries, activity Valid...etc
        '3. if objTimeEntry.IsValid then objTimeEntry.UpdateTimeEntry...finished
        '*************************************************************
        'FIRSTLY: GET STANDARD VALUES FROM CLASS
        '*************************************************************
        objTimeEntry.TEID = txtTEID.Text
        ' Loads the stored record by ID so fields not overlaid from the form keep their saved
        ' values; its aHours is captured next as the previous actual hours for UpdateTimeEntry.
        ' The return value is not checked.
        objTimeEntry.GetTimeEntryDetails("")
        '************* Save off the OLD Actual Hours *********************
        Dim lastAHours As Double = objTimeEntry.aHours

        '*************************************************************
        'IF activity has NOT changed we must use the old activity taxes
        '*************************************************************
        If objTimeEntry.ActivityID = txtActivity.Text Then
            ' With the activity unchanged, the record's stored taxes are kept unless the form tax
            ' boxes hold values.
            If txtTETax1.Text <> "" Then objTimeEntry.Tax1 = CDbl(txtTETax1.Text)
            If txtTETax2.Text <> "" Then objTimeEntry.Tax2 = CDbl(txtTETax2.Text)
            If txtTETax3.Text <> "" Then objTimeEntry.Tax3 = CDbl(txtTETax3.Text)

            With objTimeEntry
                ' Single quotes in the ID are doubled so the text stays inside the SQL string
                ' literal.
                .ActivityTable = gf_GetDataTable(Me.Session("cnGlobal"), "Select * FROM Activity WHERE ActivityID='" & Replace(txtActivity.Text, "'", "''") & "'", 0, 10, 10, False)
            End With
        Else
            With objTimeEntry
                .ActivityTable = gf_GetDataTable(Me.Session("cnGlobal"), "Select * FROM Activity WHERE ActivityID='" & Replace(txtActivity.Text, "'", "''") & "'", 0, 10, 10, False)

                ' With a new activity, taxes come from its Tax rate columns, with DBNull read as
                ' 0. Rows(0) requires the activity to exist, or this throws.
                If Not IsDBNull(.ActivityTable.Rows(0).Item("Tax1_Rate")) Then
                    .Tax1 = CDbl(.ActivityTable.Rows(0).Item("Tax1_Rate"))
                Else
                    .Tax1 = 0.0
                End If

                If Not IsDBNull(.ActivityTable.Rows(0).Item("Tax2_Rate")) Then
                    .Tax2 = CDbl(.ActivityTable.Rows(0).Item("Tax2_Rate"))
                Else
                    .Tax2 = 0.0
                End If

                If Not IsDBNull(.ActivityTable.Rows(0).Item("Tax3_Rate")) Then
                    .Tax3 = CDbl(.ActivityTable.Rows(0).Item("Tax3_Rate"))
                Else
                    .Tax3 = 0.0
                End If

            End With
        End If

        '*****************************************************'
        'Changing the code within the if/then to add results
        'of failed QER resport of Viewable by employee
        'issue 1353
        '*****************************************************'
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            ' For cmbViewBy index 0 or 2, txtEmpProj holds the employee and txtEmpProj2 the
            ' project; other indexes swap them. FillTimeEntryDetails fills the boxes the same way.
            With objTimeEntry
                .EmployeeTable = gf_GetDataTable(Me.Session("cnGlobal"), "Select * FROM Employee WHERE EmployeeID='" & Replace(txtEmpProj.Text, "'", "''") & "'", 0, 10, 10, False)
                .ProjectTable = gf_GetDataTable(Me.Session("cnGlobal"), "Select * FROM Project WHERE ProjectID='" & Replace(txtEmpProj2.Text, "'", "''") & "'", 0, 10, 10, False)
            End With
        Else
            With objTimeEntry
                .EmployeeTable = gf_GetDataTable(Me.Session("cnGlobal"), "Select * FROM Employee WHERE EmployeeID='" & Replace(txtEmpProj2.Text, "'", "''") & "'", 0, 10, 10, False)
                .ProjectTable = gf_GetDataTable(Me.Session("cnGlobal"), "Select * FROM Project WHERE ProjectID='" & Replace(txtEmpProj.Text, "'", "''") & "'", 0, 10, 10, False)
            End With
        End If

        '************* Next- ALWAYS Update 
        If Session("gi_TEAllowDescriptionEdit") = True Then
            ' When description editing is off, the stored description is left as loaded.
            If txtTEDescription.Text <> String.Empty Then
                ' The box itself is cut to 100 characters, so the page afterwards shows the same
                ' text that is saved.
                If txtTEDescription.Text.Length > 100 Then txtTEDescription.Text = txtTEDescription.Text.Substring(0, 100)
            End If
            objTimeEntry.Description = txtTEDescription.Text
        End If

        objTimeEntry.IsOverTime = chkOT.Checked
        ' CInt of a True Boolean is -1 in Visual Basic, so ExtraWork and Billable get -1 or 0,
        ' like the Flag fields below.
        objTimeEntry.ExtraWork = CInt(chkXtra.Checked)
        objTimeEntry.Billable = CInt(chkBillable.Checked)
        'Fix for issue 00006230
        'Calculated taxes for Time Entries use the old Unit Cost
        If Not txtTETax1.Text = "" Then
            ' These run after the activity branch, so a filled tax box always overrides the rate
            ' just read for a changed activity.
            objTimeEntry.Tax1 = CDbl(txtTETax1.Text)
        End If

        If Not txtTETax2.Text = "" Then
            objTimeEntry.Tax2 = CDbl(txtTETax2.Text)
        End If

        If Not txtTETax3.Text = "" Then
            objTimeEntry.Tax3 = CDbl(txtTETax3.Text)
        End If

        ' The time increment defaults to "15" when the session has no value.
        objTimeEntry.SSTimeIncr = IIf(Session("SSTimeIncr") Is Nothing, "15", Session("SSTimeIncr"))
        If ddStartTime.Visible = True Then
            ' Start and stop combine today's date with the time text from the dropdowns, so only
            ' their time of day carries meaning; the entry's own date is kept in TEDate.
            objTimeEntry.StartTime = CDate((Now.ToShortDateString _
                                                 & " " _
                                                         & ddStartTime.SelectedItem.Text).ToString)
            objTimeEntry.StopTime = CDate((Now.ToShortDateString _
                                                 & " " _
                                                        & ddStopTime.SelectedItem.Text).ToString)
        Else
            objTimeEntry.StartTime = Nothing
            objTimeEntry.StopTime = Nothing
        End If
        If Not txtTEBillRate.Text = "" Then
            objTimeEntry.BillRate = CDbl(txtTEBillRate.Text)
        End If

        If Not txtTECostRate.Text = "" Then
            objTimeEntry.CostRate = CDbl(txtTECostRate.Text)
        End If
        objTimeEntry.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = IGNORE_OTRatesFor_COMP_VAC_SICK_HOL
        ' A blank box keeps the hours loaded from the stored record.
        If Not txtaHours.Text = "" Then
            objTimeEntry.aHours = CDbl(txtaHours.Text)
        End If

        If Not txtTEHours.Text = "" Then
            objTimeEntry.TEHours = CDbl(txtTEHours.Text)
        End If

        If chkFlag1.Checked Then
            ' -1 and 0 match the numeric values of True and False in Visual Basic.
            objTimeEntry.Flag1 = -1
        Else
            objTimeEntry.Flag1 = 0
        End If
        If chkFlag2.Checked Then
            objTimeEntry.Flag2 = -1
        Else
            objTimeEntry.Flag2 = 0
        End If
        If chkFlag3.Checked Then
            objTimeEntry.Flag3 = -1
        Else
            objTimeEntry.Flag3 = 0
        End If

        ' An empty increment setting is replaced with "0.25" and written back to session for later
        ' calls.
        If Session("MinTimeIncrement") = "" Then Session("MinTimeIncrement") = "0.25"

        '****************************************************
        'issue 00005375 - show formatted MinimumTimeIncrement on popup
        'NOTE this setting is used as a Format Shortcut by the Time Entry Class
        '****************************************************
        objTimeEntry.MinimumTimeIncrement = CDec(gf_ConvertUSNumToGlobalDecimal(Session("MinTimeIncrement")))
        objTimeEntry.IsApproved = CInt(chkApproved.Checked)
        objTimeEntry.ApprovedBy = UCase(Session("gs_UserID"))
        ' Uses the same date text that passed the day-limit check above.
        objTimeEntry.TEDate = CDate("#" & WhereSQLAndCriteria & "#")

        objTimeEntry.Memo = txtTEMemo.Text
        'Fix for issue 00006085
        'Time entries submitted are incorrectly reflecting that they have been approved
        objTimeEntry.ApprovalStatus = IIf(chkSubmit.Checked, 1, 0)

        If Me.Session("HasCustomField1") = "True" Then
            objTimeEntry.TEOther1 = txtTEOther1.Text
        End If


        Dim boolIsValid As Boolean
        ' Receives the actual hours as stored before the form values were applied, along with the
        ' updated properties.
        boolIsValid = objTimeEntry.UpdateTimeEntry(lastAHours)

        ' The returned message is shown as an alert whether the save succeeded or failed; it is
        ' placed inside a single-quoted JavaScript string.
        Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), _
                                                    "Alert Message", _
                                                    "<script language=Javascript>" & _
                                                    "alert('" & objTimeEntry.ReturnMessage & "') </script>")

        Return boolIsValid

    End Function

    '********************************************************************
    'FUNCTION the Fills in the Employee/Project Name textBox
    'DESCRIPTION:
    'Fills in the Name for the project/employee that matchs 
    'the ID in the textbox
    Public Sub FillTimeEntryDetails()

        ' With no entry ID, nothing is loaded and the form is left unchanged.
        If txtTEID.Text = "" Then Exit Sub

        ' These controls are revealed even when the lookup below finds no record.
        Me.ImgCover.Visible = False
        txtActivity.Visible = True
        txtEmpProj2.Visible = True

        'issue 00005696
        Me.ddMonth2.Visible = True
        Me.ddDay2.Visible = True
        Me.ddYear2.Visible = True
        ' set the controls for the users Security settings
        Me.setSecurity() ' if they can aggreagate hrs or access rates
        '*************************************************************'
        'Instantiate a new Time Entry Class with the ID
        '*************************************************************'
        Dim objTimeEntry As WebSuite.GALNOREX_TimeEntry.TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntry = New WebSuite.GALNOREX_TimeEntry.TimeEntry(Me.Session("cnGlobal"), WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntry = New WebSuite.GALNOREX_TimeEntry.TimeEntry(Me.Session("cnGlobal"), WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        objTimeEntry.TEID = Me.txtTEID.Text
        ' All copying and button setup happen only when the record is found.
        If objTimeEntry.GetTimeEntryDetails("") = True Then

            ' Date parts are assigned as unpadded numbers, so the dropdown item values must match
            ' them (for example "5", not "05"); setting a SelectedValue with no matching item
            ' throws.
            Me.ddDay2.SelectedValue = objTimeEntry.TEDate.Day
            Me.ddMonth2.SelectedValue = objTimeEntry.TEDate.Month
            Me.ddYear2.SelectedValue = objTimeEntry.TEDate.Year

            ' Same employee/project mapping that updateTimeEntry reads back.
            If Me.cmbViewBy.SelectedIndex = 0 Or _
             Me.cmbViewBy.SelectedIndex = 2 Then
                Me.txtEmpProj2.Text = objTimeEntry.ProjectID
                Me.txtEmpProj.Text = objTimeEntry.EmployeeID
            Else
                Me.txtEmpProj.Text = objTimeEntry.ProjectID
                Me.txtEmpProj2.Text = objTimeEntry.EmployeeID
            End If
            Me.txtProjectName.Text = objTimeEntry.ProjectName
            Me.txtActivity.Text = objTimeEntry.ActivityID

            Me.txtaHours.Text = objTimeEntry.aHours
            Me.txtTEHours.Text = objTimeEntry.TEHours

            Dim mystartitem As System.Object = Nothing
            If Not IsDBNull(objTimeEntry.StartTime) Then
                ' The stored time is matched by its short time string; when no item matches, the
                ' dropdown keeps its current selection.
                mystartitem = Me.ddStartTime.Items.FindByValue(objTimeEntry.StartTime.ToShortTimeString)
                If Not mystartitem Is Nothing Then
                    Me.ddStartTime.SelectedValue = mystartitem.ToString
                End If

            End If
            If Not IsDBNull(objTimeEntry.StopTime) Then
                mystartitem = Me.ddStopTime.Items.FindByValue(objTimeEntry.StopTime.ToShortTimeString)
                If Not mystartitem Is Nothing Then
                    ddStopTime.SelectedValue = mystartitem.ToString
                End If
            End If
            Me.txtTECostRate.Text = objTimeEntry.CostRate

            Me.txtTEBillRate.Text = objTimeEntry.BillRate

            Me.txtTETax1.Text = objTimeEntry.Tax1
            Me.txtTETax2.Text = objTimeEntry.Tax2
            Me.txtTETax3.Text = objTimeEntry.Tax3

            Me.txtTEMemo.Text = objTimeEntry.Memo
            Me.txtTEDescription.Text = objTimeEntry.Description

            ' Numeric -1/0 values from the record convert to True/False; any nonzero value is
            ' True.
            Me.chkBillable.Checked = objTimeEntry.Billable
            Me.chkApproved.Checked = objTimeEntry.IsApproved
            Me.chkOT.Checked = objTimeEntry.IsOverTime
            Me.chkXtra.Checked = objTimeEntry.ExtraWork
            Me.chkComp.Checked = objTimeEntry.IsCompTime
            Me.chkSubmit.Checked = objTimeEntry.ApprovalStatus 'issue 00005777

            If Me.Session("HasCustomField1") = "True" Then
                Me.txtTEOther1.Text = objTimeEntry.TEOther1
            End If

            Me.chkFlag1.Checked = objTimeEntry.Flag1
            Me.chkFlag2.Checked = objTimeEntry.Flag2
            Me.chkFlag3.Checked = objTimeEntry.Flag3

            'Set Interface elements to reflect security settings for editing existing TE

            Me.cmdUpdate.Enabled = True
            ' All four buttons start enabled and are narrowed by the checks below.
            Me.lnkUpdate.Enabled = True
            Me.cmdDelete.Enabled = True
            Me.lnkDelete.Enabled = True

            'If Time Entry has already been billed

            If objTimeEntry.BillStatus = "P" And objTimeEntry.BillStatus <> "" Then
                'Load Bill Status
                Me.chkBillStatus.Checked = True

                'Check to see if User is allowed to Edit posted Time entries
                If Session("gi_TEAllowBilledEdit") = False Then
                    ' An entry with bill status "P" locks update and delete unless billed editing
                    ' is allowed; when it is, the user's update and delete permissions decide each
                    ' pair of buttons.
                    Me.cmdUpdate.Enabled = False
                    Me.lnkUpdate.Enabled = False
                    Me.cmdDelete.Enabled = False
                    Me.lnkDelete.Enabled = False
                Else
                    '***************************************************
                    'If allowed to edit, lets just double chedk to see is 
                    'we should allow UPDATE and DELETE btw if billed
                    ' Situation 3 (we do the DELETE in LoadGrid)
                    '***************************************************
                    If Session("giTEAllowUpdate") = True Then
                        Me.cmdUpdate.Enabled = True
                        Me.lnkUpdate.Enabled = True
                    Else
                        Me.cmdUpdate.Enabled = False
                        Me.lnkUpdate.Enabled = False
                    End If

                    If Session("giTEAllowDelete") = True Then
                        Me.cmdDelete.Enabled = True
                        Me.lnkDelete.Enabled = True
                    Else
                        Me.cmdDelete.Enabled = False
                        Me.lnkDelete.Enabled = False
                    End If

                End If
            Else
                'Load Bill Status
                Me.chkBillStatus.Checked = False
                ' An entry not marked "P" follows the user's update and delete permissions alone.
                If Session("giTEAllowUpdate") = True Then
                    Me.cmdUpdate.Enabled = True
                    Me.lnkUpdate.Enabled = True
                Else
                    Me.cmdUpdate.Enabled = False
                    Me.lnkUpdate.Enabled = False
                End If

                If Session("giTEAllowDelete") = True Then
                    Me.cmdDelete.Enabled = True
                    Me.lnkDelete.Enabled = True
                Else
                    Me.cmdDelete.Enabled = False
                    Me.lnkDelete.Enabled = False
                End If
            End If

            'Load Bill Status
            Me.chkApproved.Checked = objTimeEntry.IsApproved

            'Check to see if time entry has been posted
            If Me.chkApproved.Checked = True Then

                'Check to see if Allow Post edit is turned on

                If Session("gi_TEAllowPostedEdit") = True Then
                    ' This check runs last, so for approved entries its result overrides the
                    ' bill-status result: a billed entry locked above is enabled again here when
                    ' posted editing and the matching permission are on.
                    If Session("giTEAllowUpdate") = True Then
                        Me.cmdUpdate.Enabled = True
                        Me.lnkUpdate.Enabled = True
                    Else
                        Me.cmdUpdate.Enabled = False
                        Me.lnkUpdate.Enabled = False
                    End If

                    If Session("giTEAllowDelete") = True Then
                        Me.cmdDelete.Enabled = True
                        Me.lnkDelete.Enabled = True
                    Else
                        Me.cmdDelete.Enabled = False
                        Me.lnkDelete.Enabled = False
                    End If
                Else
                    ' Approved entries with posted editing off lose update and delete, whatever
                    ' the bill status allowed.
                    Me.lnkUpdate.Enabled = False
                    Me.cmdUpdate.Enabled = False
                    Me.cmdDelete.Enabled = False
                    Me.lnkDelete.Enabled = False
                End If
            End If

            'Set Interface elements to reflect security settings for adding new TE

            Me.cmdSave.Enabled = False
            ' Save stays disabled and Cancel enabled while a loaded entry is being edited.
            Me.lnkSave.Enabled = False

            Me.cmdCancelAll.Enabled = True
            Me.lnkCancelAll.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Builds a TEDate BETWEEN clause. Only a "WEEK" selection in cmbPeriod changes the range; any
    ''' other selection keeps the 1900 to 2099 defaults. fromDate and toDate receive the range
    ''' before formatting, unless RptPrint is True.
    ''' </summary>
    Private Function GetDateFilter(ByVal pPeriod As String, ByVal pDate As Date, _
                    Optional ByVal RptPrint As Boolean = False, Optional ByRef fromDate As String = "", Optional ByRef toDate As String = "") As String

        'Use period to restrict data to selected days retrieved
        Dim fd As String = "01/01/1900"
        Dim ed As String = "01/01/2099"
        Dim DateTo As String
        Dim i As Short

        'select case filter value to retrieve dates for period selected
        Select Case UCase(Trim(Me.cmbPeriod.SelectedItem.Text))
            Case "WEEK"

                'find Sunday at beginning of week containing pDate
                fd = CStr(pDate)
                ' Session FirstDayOfWeek is compared as a Weekday number with Sunday as 1; when
                ' pDate already falls on that day, it is the start.
                If Weekday(fd, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) <> CInt(Session("FirstDayOfWeek")) Then
                    ' Example: pDate a Wednesday (4) with Monday (2) as first day gives i = -2,
                    ' the Monday before. pDate a Sunday (1) gives i = 1, the next Monday.
                    i = -1 * (Weekday(fd, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) - CInt(Session("FirstDayOfWeek")))
                    fd = DateAdd(DateInterval.Day, i, CDate(fd))
                    If i > 0 Then
                        ' A positive shift would land after pDate, so a week is taken back: the
                        ' Sunday example above moves to the previous Monday, keeping pDate inside
                        ' the week.
                        fd = DateAdd(DateInterval.Day, -7, CDate(fd))
                    End If
                End If
                ' The range covers seven days, from the start day to six days later.
                ED = DateAdd("d", 6, CDate(fd))
                ' Only the week case stores the start date in session.
                Session("DateFrom") = fd
        End Select
        fromDate = fd
        toDate = ed

        ' The formatted strings go straight into the SQL text below.
        fd = MakeUSDATE(CDate(fd), False)
        ED = MakeUSDATE(CDate(ED), False)

        If RptPrint = False Then
            ' A "SQL" provider gets quoted date literals; any other provider gets Access #
            ' delimiters.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                DateTo = "TEDate BETWEEN '" & fd & "' AND '" & ED & "'"
            Else
                DateTo = "TEDate BETWEEN #" & fd & "# AND #" & ED & "#"
            End If
        ElseIf RptPrint = True Then
            ' For report printing, the ByRef outputs are replaced with the formatted dates and no
            ' clause is returned.
            fromDate = fd
            toDate = ed
            DateTo = ""
        Else
            DateTo = String.Empty
        End If
        Return DateTo


    End Function

End Class
