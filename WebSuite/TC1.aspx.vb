Option Strict Off
Option Explicit On

Imports WebSuite.GALNOREX_TimeEntry
Imports System.Math


Partial Class TC1_AJAX
    Inherits System.Web.UI.Page

    Protected WithEvents txtTEID As System.Web.UI.WebControls.TextBox
    Protected WithEvents gridTE As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lnkCancelAll As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdCancelAll As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As System.Web.UI.WebControls.ImageButton

   
    ''' <summary>
    ''' Returns False and leaves the stored entry unchanged when any check fails: the date is beyond
    ''' the allowed range, the hours are negative, edit rights are missing or a new activity is not
    ''' found. Otherwise it reloads the entry by txtTEID, copies the form onto it, saves through
    ''' UpdateTimeEntry and shows the object's ReturnMessage in an alert.
    ''' </summary>
    Private Function updateTimeEntry() As Boolean


        ' The same string is checked against today below and later becomes TEDate, so the range
        ' check and the saved date always agree.
        Dim sNewTEDate As String = gf_ConvertDateToString(ddDay2.SelectedValue, ddMonth2.SelectedValue, ddYear2.SelectedValue)

        ' The difference runs from the entry date to today, so an entry dated 3 days ago gives 3,
        ' today gives 0 and 2 days ahead gives -2.
        Dim intInterval As Integer = 4  ' 4 = Calculate days  
        'Get number of days that this entry is older than or newer than today
        Dim intDaysDiff As Integer = DateDiff(CType(intInterval, DateInterval), CType(sNewTEDate, Date), CType(Now.ToShortDateString, Date))
        'Use system settings to determine if this entry is allowed based on days older or newer
        If Session("giTEAdjustDateBeyondSystemSettings") = False Then
            ' A missing setting converts to 0, so in that direction only today's date passes.
            Dim iDaysOlder As Integer = CType(Session("DATE_ENT_OLDER"), Integer)
            Dim iDaysNewer As Integer = CType(Session("DATE_ENT_GREATER"), Integer)
            ' With DATE_ENT_OLDER at 7, an entry 7 days old is accepted and one 8 days old is
            ' refused. The limits are inclusive.
            Select Case intDaysDiff
                Case 0 'Date is today: No need to validate
                Case Is > 0 'Date is a date prior to today
                    If intDaysDiff > iDaysOlder Then
                        ' The \n is written into a single-quoted JavaScript string, so the browser
                        ' shows the alert on two lines.
                        Dim sMsg As String = "Your securtiy settings restrict you from recording a time entry \n"
                        sMsg = sMsg & "that is more than " & iDaysOlder & " days old."
                        Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & sMsg & "') </script>")
                        Return False
                    End If
                Case Is < 0 'Date is a date later than today
                    ' The sign is flipped so the future case compares a positive count, e.g. -2
                    ' becomes 2, against iDaysNewer.
                    intDaysDiff = -intDaysDiff
                    If intDaysDiff > iDaysNewer Then
                        Dim sMsg As String = "Your securtiy settings restrict you from recording a time entry \n"
                        sMsg = sMsg & "that is more than " & iDaysNewer & " days in advance."
                        Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & sMsg & "') </script>")
                        Return False
                    End If
            End Select
        End If

        If Session("AllowNegTE") = False And ((txtaHours.Text.Trim <> "" AndAlso Convert.ToDouble(txtaHours.Text.Trim) < 0) Or (txtTEHours.Text.Trim <> "" AndAlso Convert.ToDouble(txtTEHours.Text.Trim) < 0)) Then
            Return False
        End If

        ' Each hours box takes the other's value when it is empty, so aHours "" with TEHours "2.5"
        ' saves 2.5 in both. If both are empty, both stay empty and the stored hours are kept.
        If txtaHours.Text = "" Then
            txtaHours.Text = txtTEHours.Text
        End If

        If txtTEHours.Text = "" Then
            txtTEHours.Text = txtaHours.Text
        End If

        'Objects
        Dim sNewActivityID As String = txtActivity.Text

        ' The vacation, sick, holiday and comp activity IDs are read fresh on every save and kept
        ' in session for the comparison below.
        Session("gs_DefaultGENVAC") = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ACTIVITY_COMP", "GEN:COMP", False, "")

        ' The page-level ignore flag becomes True only when the activity is one of these four,
        ' overtime is checked and the session flag is already True. In every other case it is
        ' False, and the session flag itself is never cleared here.
        If (sNewActivityID = Session("gs_DefaultGENVAC") Or sNewActivityID = Session("gs_DefaultGENSICK") _
               Or sNewActivityID = Session("gs_DefaultGENHOL") Or sNewActivityID = Session("gs_DefaultGENCOMP")) _
               And chkOT.Checked And Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True Then
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = True
        Else
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = False
        End If

        Dim aTimeEntries As TimeEntry
        ' A missing gs_DataProvider throws on ToString. "JET" in any letter case selects MSAccess,
        ' and every other value selects SQL.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            aTimeEntries = New TimeEntry(CType(Session("cnGlobal"), OleDb.OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            aTimeEntries = New TimeEntry(CType(Session("cnGlobal"), OleDb.OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        ' The stored entry is loaded first, so fields the form does not set keep their stored
        ' values.
        aTimeEntries.TEID = txtTEID.Text
        aTimeEntries.GetTimeEntryDetails("")

        'Apply the same edit rights to the stored entry as when it is selected for editing
        Dim bAllowEdit As Boolean = (Session("giTEAllowUpdate") = True)
        ' These are the same rights FillTimeEntryDetails uses to enable the buttons. They are
        ' checked again against the stored entry, so a postback cannot update a billed or approved
        ' entry the user may not edit.
        If aTimeEntries.BillStatus = "P" AndAlso Session("gi_TEAllowBilledEdit") = False Then
            bAllowEdit = False
        End If
        If CType(aTimeEntries.IsApproved, Boolean) AndAlso Session("gi_TEAllowPostedEdit") = False Then
            bAllowEdit = False
        End If
        If Not bAllowEdit Then
            Return False
        End If

        ' The stored hours are captured before the form overwrites aHours below. For example,
        ' stored 4 with 6 entered passes 4 to UpdateTimeEntry.
        Dim dAdjust As Double = aTimeEntries.aHours

        ' For an unchanged activity, only non-empty tax boxes override the stored rates. A changed
        ' activity must exist, and its Tax1_Rate to Tax3_Rate become the taxes, with DBNull giving
        ' 0.
        If aTimeEntries.ActivityID = txtActivity.Text Then
            If txtTETax1.Text <> "" Then aTimeEntries.Tax1 = CType(txtTETax1.Text, Double)
            If txtTETax2.Text <> "" Then aTimeEntries.Tax2 = CType(txtTETax2.Text, Double)
            If txtTETax3.Text <> "" Then aTimeEntries.Tax3 = CType(txtTETax3.Text, Double)
            aTimeEntries.ActivityTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & txtActivity.Text.Replace("'", "''") & "'", 0, 10, 10, False)
        Else
            Dim dtActivity As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & txtActivity.Text.Replace("'", "''") & "'", 0, 10, 10, False)
            If dtActivity.Rows.Count = 0 Then Return False
            aTimeEntries.ActivityTable = dtActivity

            If Not IsDBNull(aTimeEntries.ActivityTable.Rows(0)("Tax1_Rate")) Then
                aTimeEntries.Tax1 = aTimeEntries.ActivityTable.Rows(0)("Tax1_Rate")
            Else : aTimeEntries.Tax1 = 0
            End If
            If Not IsDBNull(aTimeEntries.ActivityTable.Rows(0)("Tax2_Rate")) Then
                aTimeEntries.Tax2 = aTimeEntries.ActivityTable.Rows(0)("Tax2_Rate")
            Else : aTimeEntries.Tax2 = 0
            End If
            If Not IsDBNull(aTimeEntries.ActivityTable.Rows(0)("Tax3_Rate")) Then
                aTimeEntries.Tax3 = aTimeEntries.ActivityTable.Rows(0)("Tax3_Rate")
            Else : aTimeEntries.Tax3 = 0
            End If
        End If
        ' View indexes 0 and 2 put the employee in txtEmpProj and the project in txtEmpProj2.
        ' Other indexes swap them, matching the mapping in FillTimeEntryDetails. Quotes are
        ' doubled to keep each ID a single SQL literal.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            aTimeEntries.EmployeeTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" _
                                                   & txtEmpProj.Text.Replace("'", "''") & "'", 0, 10, 10, False)
            aTimeEntries.ProjectTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Project WHERE ProjectID='" _
                                                & txtEmpProj2.Text.Replace("'", "''") & "'", 0, 10, 10, False)
        Else
            aTimeEntries.EmployeeTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" _
                                                   & txtEmpProj2.Text.Replace("'", "''") & "'", 0, 10, 10, False)
            aTimeEntries.ProjectTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Project WHERE ProjectID='" _
                                                & txtEmpProj.Text.Replace("'", "''") & "'", 0, 10, 10, False)
        End If

        'Set source object properties from form
        If Session("gi_TEAllowDescriptionEdit") = True Then
            ' Descriptions are cut to 100 characters. Without gi_TEAllowDescriptionEdit, the
            ' stored description is kept.
            If txtTEDescription.Text <> String.Empty Then
                If txtTEDescription.Text.Length > 100 Then txtTEDescription.Text = txtTEDescription.Text.Substring(0, 100)
            End If
            aTimeEntries.Description = txtTEDescription.Text
        End If

        aTimeEntries.IsOverTime = chkOT.Checked
        ' CShort turns True into -1 and False into 0, the same convention the Flag fields use
        ' below.
        aTimeEntries.ExtraWork = CShort(chkXtra.Checked)
        aTimeEntries.Billable = CShort(chkBillable.Checked)
        ' A missing SSTimeIncr falls back to 15.
        aTimeEntries.SSTimeIncr = CType(IIf(Session("SSTimeIncr") Is Nothing, "15", Session("SSTimeIncr")), String)

        ' Start and stop times are joined to today's date, not to TEDate. With the time lists
        ' hidden, both are cleared.
        If ddStartTime.Visible Then
            aTimeEntries.StartTime = String.Concat(Now.ToShortDateString, " ", ddStartTime.SelectedItem.Text).ToString
            aTimeEntries.StopTime = String.Concat(Now.ToShortDateString, " ", ddStopTime.SelectedItem.Text).ToString
        Else
            aTimeEntries.StartTime = Nothing
            aTimeEntries.StopTime = Nothing
        End If


        ' Empty rate boxes keep the stored rates. Non-numeric text throws an InvalidCastException
        ' from CType.
        If txtTEBillRate.Text <> "" Then aTimeEntries.BillRate = CType(txtTEBillRate.Text, Double)
        If txtTECostRate.Text <> "" Then aTimeEntries.CostRate = CType(txtTECostRate.Text, Double)
        aTimeEntries.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = IGNORE_OTRatesFor_COMP_VAC_SICK_HOL

        If txtaHours.Text <> "" Then aTimeEntries.aHours = CType(txtaHours.Text, Double)
        If txtTEHours.Text <> "" Then aTimeEntries.TEHours = CType(txtTEHours.Text, Double)

        If chkFlag1.Checked = True Then
            aTimeEntries.Flag1 = -1
        Else : aTimeEntries.Flag1 = 0
        End If

        If chkFlag2.Checked = True Then
            aTimeEntries.Flag2 = -1
        Else : aTimeEntries.Flag2 = 0
        End If

        If chkFlag3.Checked = True Then
            aTimeEntries.Flag3 = -1
        Else : aTimeEntries.Flag3 = 0
        End If


        ' A missing session value compares equal to "", so the increment defaults to 0.25. It is
        ' then converted through gf_ConvertUSNumToGlobalDecimal and Decimal to Double.
        If Session("MinTimeIncrement") = "" Then
            Session("MinTimeIncrement") = "0.25"
        End If
        aTimeEntries.MinimumTimeIncrement = CType(CType(gf_ConvertUSNumToGlobalDecimal(CType(Session("MinTimeIncrement"), String)), Decimal), Double)
        aTimeEntries.IsApproved = CShort(chkApproved.Checked)

        ' ApprovedBy is set to the upper-cased current user on every save, whether or not
        ' chkApproved is checked.
        aTimeEntries.ApprovedBy = UCase(Session("gs_UserID"))
        aTimeEntries.TEDate = CType(String.Concat("#", sNewTEDate, "#"), Date)
        aTimeEntries.Memo = txtTEMemo.Text
        ' Submitted entries get ApprovalStatus 1 and all others get 0. FillTimeEntryDetails reads
        ' this back into chkSubmit.
        If chkSubmit.Checked = True Then
            aTimeEntries.ApprovalStatus = 1
        Else
            aTimeEntries.ApprovalStatus = 0
        End If


        ' The session flag is compared as the string "True". Without it, TEOther1 keeps its stored
        ' value.
        If Session("HasCustomField1") = "True" Then
            aTimeEntries.TEOther1 = txtTEOther1.Text
        End If
        ' The alert is shown whether the save succeeded or not. ReturnMessage is placed inside a
        ' single-quoted script string.
        Dim iAddOnly As Boolean = aTimeEntries.UpdateTimeEntry(dAdjust)

        Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript>alert('" _
                                                    & aTimeEntries.ReturnMessage & "') </script>")
        Return iAddOnly

    End Function
    ''' <summary>
    ''' Loads the grid's selected entry, whose ID sits in cell 2, into the edit fields, then enables
    ''' Update and Delete by the user's rights. gridTE must have a selected item, or the first
    ''' access throws a NullReferenceException.
    ''' </summary>
    Public Sub FillTimeEntryDetails()

        If gridTE.SelectedItem.Cells(2).Text = String.Empty Then
            Exit Sub
        End If

        txtTEID.Text = gridTE.SelectedItem.Cells(2).Text
        txtActivity.Visible = True
        txtEmpProj2.Visible = True
        ddMonth2.Visible = True
        ddDay2.Visible = True
        ddYear2.Visible = True

        setSecurity()

        Dim aTimeEntries As TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            aTimeEntries = New TimeEntry(CType(Session("cnGlobal"), OleDb.OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            aTimeEntries = New TimeEntry(CType(Session("cnGlobal"), OleDb.OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        aTimeEntries.TEID = gridTE.SelectedItem.Cells(2).Text

        ' If loading fails, txtTEID already holds the new ID while the other fields still show the
        ' previous entry.
        If Not aTimeEntries.GetTimeEntryDetails("") Then Exit Sub

        ' Day and month are set without leading zeros, e.g. 5 March gives "5" and "3". A value
        ' missing from a list throws an ArgumentOutOfRangeException.
        ddDay2.SelectedValue = CType(aTimeEntries.TEDate.Day, String)
        ddMonth2.SelectedValue = CType(aTimeEntries.TEDate.Month, String)
        ddYear2.SelectedValue = CType(aTimeEntries.TEDate.Year, String)


        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtEmpProj2.Text = aTimeEntries.ProjectID
            txtEmpProj.Text = aTimeEntries.EmployeeID
        Else
            txtEmpProj.Text = aTimeEntries.ProjectID
            txtEmpProj2.Text = aTimeEntries.EmployeeID
        End If


        txtProjectName.Text = aTimeEntries.ProjectName
        txtActivity.Text = aTimeEntries.ActivityID
        txtaHours.Text = CType(aTimeEntries.aHours, String)
        txtTEHours.Text = CType(aTimeEntries.TEHours, String)
        Dim StartTime As Object = Nothing
        If Not IsDBNull(aTimeEntries.StartTime) Then
            ' A found ListItem's ToString returns its Text, which then serves as the selected
            ' value. The stop time below is also looked up in ddStartTime's items, so this relies
            ' on both lists holding the same times.
            StartTime = Me.ddStartTime.Items.FindByValue(aTimeEntries.StartTime.ToShortTimeString)
            If Not StartTime Is Nothing Then
                ddStartTime.SelectedValue = StartTime.ToString
            End If
        End If

        If Not IsDBNull(aTimeEntries.StopTime) Then
            StartTime = Me.ddStartTime.Items.FindByValue(aTimeEntries.StopTime.ToShortTimeString)
            If Not StartTime Is Nothing Then
                ddStopTime.SelectedValue = StartTime.ToString
            End If
        End If


        txtTECostRate.Text = CType(aTimeEntries.CostRate, String)
        txtTEBillRate.Text = CType(aTimeEntries.BillRate, String)
        txtTETax1.Text = CType(aTimeEntries.Tax1, String)
        txtTETax2.Text = CType(aTimeEntries.Tax2, String)
        txtTETax3.Text = CType(aTimeEntries.Tax3, String)
        txtTEMemo.Text = aTimeEntries.Memo
        txtTEDescription.Text = aTimeEntries.Description
        chkBillable.Checked = CType(aTimeEntries.Billable, Boolean)
        chkApproved.Checked = CType(aTimeEntries.IsApproved, Boolean)
        chkOT.Checked = aTimeEntries.IsOverTime
        chkXtra.Checked = CType(aTimeEntries.ExtraWork, Boolean)
        chkComp.Checked = CType(aTimeEntries.IsCompTime, Boolean)
        chkSubmit.Checked = CType(aTimeEntries.ApprovalStatus, Boolean)
        If Session("HasCustomField1") = "True" Then
            txtTEOther1.Text = aTimeEntries.TEOther1
        End If
        chkFlag1.Checked = CType(aTimeEntries.Flag1, Boolean)
        chkFlag2.Checked = CType(aTimeEntries.Flag2, Boolean)
        chkFlag3.Checked = CType(aTimeEntries.Flag3, Boolean)
        ' The buttons are set in order: first enabled, then by bill status, then overridden when
        ' approved. For example, a billed entry with billed edit, update and no delete rights gets
        ' Update on and Delete off. If it is also approved without gi_TEAllowPostedEdit, all four
        ' turn off.
        cmdUpdate.Enabled = True
        lnkUpdate.Enabled = True
        cmdDelete.Enabled = True
        lnkDelete.Enabled = True
        If aTimeEntries.BillStatus = "P" And aTimeEntries.BillStatus <> "" Then
            chkBillStatus.Checked = True
            If Session("gi_TEAllowBilledEdit") = False Then
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            Else
                If Session("giTEAllowUpdate") = True Then
                    cmdUpdate.Enabled = True
                    lnkUpdate.Enabled = True
                Else
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                End If
                If Session("giTEAllowDelete") = True Then
                    cmdDelete.Enabled = True
                    lnkDelete.Enabled = True
                Else
                    cmdDelete.Enabled = False
                    lnkDelete.Enabled = False
                End If

            End If
        Else
            chkBillStatus.Checked = False
            If Session("giTEAllowUpdate") = True Then
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
            Else
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
            End If
            If Session("giTEAllowDelete") = True Then
                cmdDelete.Enabled = True
                lnkDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            End If

        End If
        ' The approved block runs last, so its rights decide the final button state for approved
        ' entries.
        chkApproved.Checked = aTimeEntries.IsApproved
        If chkApproved.Checked = True Then
            If Session("gi_TEAllowPostedEdit") = True Then
                If Session("giTEAllowUpdate") = True Then
                    cmdUpdate.Enabled = True
                    lnkUpdate.Enabled = True
                Else
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                End If
                If Session("giTEAllowDelete") = True Then
                    cmdDelete.Enabled = True
                    lnkDelete.Enabled = True
                Else
                    cmdDelete.Enabled = False
                    lnkDelete.Enabled = False
                End If
            Else
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            End If
        End If
        ' An existing entry is changed through Update, so Save stays off while it is loaded and
        ' Cancel lets the user leave the edit.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancelAll.Enabled = True
        lnkCancelAll.Enabled = True
    End Sub

    ''' <summary>
    ''' Stores the view as one comma-joined string under TCSV_DisplaySettings for the current user.
    ''' Any reader must split it in this exact order. For example, view 1, employee EMP1 and filters
    ''' checked give "1,EMP1,…,-1,…", with CInt turning True into -1. Any exception is swallowed, so
    ''' a failed write leaves no trace.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Try

            Dim sUser As String = Session("gs_UserID").ToUpper
            Dim sSettings As String = cmbViewBy.SelectedIndex
            sSettings += "," & txtEmpProj.Text
            sSettings += "," & cmbPeriod.SelectedIndex
            sSettings += "," & ddMonth.SelectedIndex
            sSettings += "," & ddDay.SelectedIndex
            sSettings += "," & ddYear.SelectedIndex
            sSettings += "," & ddRows.SelectedIndex
            sSettings += "," & CInt(chkFilters.Checked)
            sSettings += "," & CInt(chkMatchByName.Checked)

            gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "TCSV_DisplaySettings", sSettings, True, sUser)
        Catch ex As Exception

        End Try
    End Sub


End Class
