Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb

Partial Class TC2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Refreshes only when the first box holds an ID; with it empty, nothing happens and the grid
    ''' is left as it was. A stored TCWV_TC2GridSortOrder is passed straight to fp_Refresh as the
    ''' ProjectID sort direction, and "ASC" is used when none is stored.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        If txtEmpProj.Text <> String.Empty Then
            If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
                fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
            Else
                fp_Refresh(0, "ASC")
            End If
        End If
    End Sub
    ''' <summary>
    ''' This repeats cmdRefresh_Click for the link button, so the two must be changed together.
    ''' </summary>
    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        If txtEmpProj.Text <> String.Empty Then
            If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
                fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
            Else
                fp_Refresh(0, "ASC")
            End If
        End If
    End Sub
    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        ' The first box means employee or vendor in views 0 and 2 and project in view 1, so values
        ' typed under the old view are cleared rather than read with the wrong meaning.
        txtEmpProj.Text = String.Empty
        txtEmpProj2.Text = String.Empty
        txtActivity.Text = String.Empty
        txtTEDescription.Text = String.Empty
        txtProjectName.Text = String.Empty
        If cmbViewBy.SelectedIndex = 0 Then
            ' Views 0 and 1 reset TCWV_CurrentProjectID, while the view 2 branch keeps whatever
            ' value it had.
            Session("TCWV_CurrentProjectID") = ""
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            ' The Last Ten link is offered in views 0 and 2 and hidden in view 1.
            lnkLastTen.Visible = True
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            Session("TCWV_CurrentProjectID") = ""
            Session("ViewBy") = Session("gs_Project_CusLabels_0")
            lnkLastTen.Visible = False
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            Session("ViewBy") = Session("VNDRCustonLabel")
            lnkLastTen.Visible = True
        End If
        ' The boxes were just cleared, so the refresh below stops at its empty-ID check before it
        ' reaches the code that resets this flag. The flag stays True until a later refresh runs
        ' with an ID in the first box.
        Session("TCWV_ReFillDDs") = True
        If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
            fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
        Else
            fp_Refresh(0, "ASC")
        End If
    End Sub
    ''' <summary>
    ''' Saves changes to the loaded entry, then refreshes the grid. The order of checks matters:
    ''' entry ID, required fields, hour copying, and then the zero-hour rule.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        ' Update applies only to an entry already loaded into txtTEID. With no ID, the click does
        ' nothing and shows no message.
        If txtTEID.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        End If
        If txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty) Or txtActivity.Text.Trim.Equals(String.Empty) Then
            ' RegisterClientScriptBlock ignores a second block with the same type and key, so only
            ' one "Alert Message" script is emitted per request.
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Sub
        End If
        ' Whichever hour box is hidden takes the visible one's text, so both hold the same value.
        ' For example, with aHours hidden and "7.5" in txtTEHours, both become "7.5".
        If Not txtaHours.Visible Then
            txtaHours.Text = txtTEHours.Text
        End If
        If Not txtTEHours.Visible Then
            txtTEHours.Text = txtaHours.Text
        End If
        ' Both hour texts must be non-blank after trimming. Otherwise the alert at the end is
        ' shown and neither the update nor the refresh runs.
        If txtaHours.Text.Trim().Length > 0 And txtTEHours.Text.Trim().Length > 0 Then
            ' The setting is read with "1" as its default before being converted to Boolean.
            Dim bAllowZeroHour As Boolean = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1", False, "")
            If bAllowZeroHour = True Then
                ' updateTimeEntry reports success as a Boolean. On False nothing else happens in
                ' this branch, but the grid is still refreshed below.
                If updateTimeEntry() = False Then
                Else
                    ' In add-new mode a successful update goes straight to a blank entry through
                    ' fp_NewTE. Otherwise Save is turned off until another entry is chosen.
                    If Session("RBAddNewModeTE") = True Then
                        fp_NewTE()
                    Else
                        cmdSave.Enabled = False
                        lnkSave.Enabled = False
                    End If
                End If
            Else
                ' The test compares exact text, so only "", "0" and "0.0" are caught here. A
                ' rejected entry disables Save and leaves without an alert or a refresh.
                If txtaHours.Text = "" Or txtaHours.Text = "0" Or txtaHours.Text = "0.0" Or txtTEHours.Text = "" Or txtTEHours.Text = "0" Or txtTEHours.Text = "0.0" Then
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                    Exit Sub
                End If
                If updateTimeEntry() = False Then
                Else
                    If Session("RBAddNewModeTE") = True Then
                        fp_NewTE()
                    Else
                        cmdSave.Enabled = False
                        lnkSave.Enabled = False
                    End If
                End If
            End If
            ' Reached after every update attempt not stopped above. It returns to page 0 in
            ' ascending order, whatever sort order was stored.
            fp_Refresh(0, "ASC")
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
        End If

    End Sub
    ''' <summary>
    ''' This repeats cmdUpdate_Click for the link button, so the two must be changed together.
    ''' </summary>
    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        If txtTEID.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        End If
        If txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty) Or txtActivity.Text.Trim.Equals(String.Empty) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Sub

        End If
        If Not txtaHours.Visible Then
            txtaHours.Text = txtTEHours.Text
        End If
        If Not txtTEHours.Visible Then
            txtTEHours.Text = txtaHours.Text
        End If
        If txtaHours.Text.Trim().Length > 0 And txtTEHours.Text.Trim().Length > 0 Then
            Dim bAllowZeroHour As Boolean = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1", False, "")
            If bAllowZeroHour = True Then
                If updateTimeEntry() = False Then
                Else
                    If Session("RBAddNewModeTE") = True Then
                        fp_NewTE()
                    Else
                        cmdSave.Enabled = False
                        lnkSave.Enabled = False
                    End If
                End If
            Else
                If txtaHours.Text = "" Or txtaHours.Text = "0" Or txtaHours.Text = "0.0" Or txtTEHours.Text = "" Or txtTEHours.Text = "0" Or txtTEHours.Text = "0.0" Then
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                    Exit Sub
                End If
                If updateTimeEntry() = False Then
                Else
                    If Session("RBAddNewModeTE") = True Then
                        fp_NewTE()
                    Else
                        cmdSave.Enabled = False
                        lnkSave.Enabled = False
                    End If
                End If
            End If
            fp_Refresh(0, "ASC")
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
        End If

    End Sub
    '**********************************************************************************************************
    '* fp_Refresh method is used to bind the datagrid. It needs two parameters.
    '* 1. PageNumber : This parameter provides information of the current page number of datagrid
    '* 2. SortOrder :  It provides the sort information of datagrid
    '* Whenever required to refresh the datagrid call this function passing the current page sumber 
    '* and sort order like fp_Refresh(0, "ASC")
    '**********************************************************************************************************
    Private Sub fp_Refresh(Optional ByVal PageNumber As Integer = 0, Optional ByVal SortOrder As String = "ASC")
        ' Page 0 and any other number both end up as the grid's current page index.
        If PageNumber = 0 Then
            gridTE.CurrentPageIndex = 0
        Else
            gridTE.CurrentPageIndex = PageNumber
        End If
        ' The rows dropdown's value sets the page size, and the same value is passed below as the
        ' fetch size.
        gridTE.PageSize = CInt(ddRows.SelectedValue)
        ' With no ID in the first box there is nothing to query. The grid is hidden, txtMsg is
        ' shown, and no SQL is built or stored.
        If txtEmpProj.Text = String.Empty Then
            gridTE.Visible = False
            txtMsg.Visible = True
            Exit Sub
        End If
        Dim sEmpProj As String
        sEmpProj = txtEmpProj.Text
        ' The queried ID is kept in Session under ItemID.
        Session("ItemID") = sEmpProj
        Dim sDay As String
        Dim sDtFilter As String
        ' The day, month and year dropdowns are combined into one date string. That date drives
        ' both the date filter and the calendar's visible month.
        sDay = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        ' The filter text from GetDateFilter is ANDed into the WHERE clause exactly as returned.
        sDtFilter = GetDateFilter(sEmpProj, CDate(sDay), False, "", "")
        Calendar1.VisibleDate = CDate(sDay)
        '* Set the select statement
        Session("TCWV_Select") = "SELECT TEID, TEDate, ProjectID, EmployeeID, ActivityID, aHours " & _
                    "FROM TimeEntry "
        ' Views 0 and 2 filter TimeEntry on EmployeeID and view 1 on ProjectID, matching the first
        ' box's meaning. Quotes are doubled, so an ID of O'Neil is written as 'O''Neil'.
        If cmbViewBy.SelectedIndex = 0 Then
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            '* Set the where clause
            Session("TCWV_Where") = " WHERE EmployeeID = '" & sEmpProj.Replace("'", "''") & "' AND " & sDtFilter & " "
            ' With Submitted checked, only entries that are approved and not yet posted are
            ' listed.
            If chkSubmitted.Checked Then
                Session("TCWV_Where") = Session("TCWV_Where") & "AND (ApprovalStatus=1 and TEPosted=0) "
            End If
            fp_GetCurrentIDs()
            ' After fp_GetCurrentIDs, this only clears the refill flag, whether it was set or the
            ' current and last IDs differ.
            If (Session("TCWV_ReFillDDs") = True Or Session("TCWV_CurrentProjectID") <> Session("TCWV_LastProjectID") Or Session("TCWV_CurrentEmployeeID") <> Session("TCWV_LastEmployeeID")) Then
                Session("TCWV_ReFillDDs") = False
            End If
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            Session("ViewBy") = Session("gs_Project_CusLabels_0")
            '* Set the where clause
            Session("TCWV_Where") = " WHERE ProjectID = '" & sEmpProj.Replace("'", "''") & "' AND " & sDtFilter & " "
            If chkSubmitted.Checked Then
                Session("TCWV_Where") = Session("TCWV_Where") & "AND (ApprovalStatus=1 and TEPosted=0) "
            End If
            fp_GetCurrentIDs()
            If (Session("TCWV_ReFillDDs") = True Or Session("TCWV_CurrentProjectID") <> Session("TCWV_LastProjectID") Or Session("TCWV_CurrentEmployeeID") <> Session("TCWV_LastEmployeeID")) Then
                Session("TCWV_ReFillDDs") = False
            End If

        ElseIf cmbViewBy.SelectedIndex = 2 Then
            Session("ViewBy") = Session("VNDRCustonLabel")
            '* Set the where clause
            Session("TCWV_Where") = " WHERE EmployeeID = '" & sEmpProj.Replace("'", "''") & "' AND " & sDtFilter & " "
            If chkSubmitted.Checked Then
                Session("TCWV_Where") = Session("TCWV_Where") & "AND (ApprovalStatus=1 and TEPosted=0) "
            End If
            fp_GetCurrentIDs()
            If (Session("TCWV_ReFillDDs") = True Or Session("TCWV_CurrentProjectID") <> Session("TCWV_LastProjectID") Or Session("TCWV_CurrentEmployeeID") <> Session("TCWV_LastEmployeeID")) Then
                Session("TCWV_ReFillDDs") = False
            End If

        End If
        '* Set the order by clause 
        Session("TCWV_OrderBy") = "ORDER BY  TEDate, ProjectID " & SortOrder
        ' The parts are joined in a fixed order: select, where, the session employee filter, then
        ' order by. TEDate always sorts ascending and the direction applies only to ProjectID. For
        ' example, " DESC" gives "ORDER BY  TEDate, ProjectID  DESC;". The SQL is stored so that
        ' ddRows_SelectedIndexChanged can reuse it.
        Session("TCWV_sSQL") = Session("TCWV_Select") & Session("TCWV_Where") & Session("gs_EmpFilter") & Session("TCWV_OrderBy") & ";"
        ' dt is the page-level table that ddRows_SelectedIndexChanged also replaces and
        ' fp_NavigateToHome releases.
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("TCWV_sSQL"), CShort(PageNumber), CShort(ddRows.SelectedValue), Session("MaximumRecords"), True)
        If dt.Rows.Count <= 0 Then
        End If
        '* Fill the view datagrid
        fp_FillWeekView(dt, CShort(cmbViewBy.SelectedIndex), Session("DateFrom"))
        ' setSecurity runs first, and Update and Delete are then forced off, because no entry is
        ' selected right after a refresh.
        setSecurity()
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
    End Sub
    ''' <summary>
    ''' Changing the page size reruns the last stored SQL from page 0 and binds it directly. The SQL
    ''' is not rebuilt, so filters and sort stay as in the last fp_Refresh.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        gridTE.CurrentPageIndex = 0
        gridTE.PageSize = CInt(ddRows.SelectedValue)
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("TCWV_sSQL"), 0, CShort(ddRows.SelectedValue), Session("MaximumRecords"), False)
        BindGrid(gridTE, dt)
    End Sub
    ''' <summary>
    ''' Stores the view, first-box ID, period, date indexes, row count and two checkboxes as one
    ''' comma-separated string per upper-cased user ID. fp_GetLastUserInfo reads it back by
    ''' position.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        ' The whole body is in one Try with an empty Catch. A failure, such as a missing user ID,
        ' drops the save silently and never reaches the caller.
        Try
            Dim sKey As String
            Dim sValue As String
            sKey = Session("gs_UserID").ToUpper
            sValue = cmbViewBy.SelectedIndex
            sValue = sValue & "," & txtEmpProj.Text
            sValue = sValue & "," & cmbPeriod.SelectedIndex
            sValue = sValue & "," & ddMonth.SelectedIndex
            sValue = sValue & "," & ddDay.SelectedIndex
            sValue = sValue & "," & ddYear.SelectedIndex
            sValue = sValue & "," & ddRows.SelectedIndex
            ' CInt(True) is -1 in VB. View 0, ID E1, period 2, month 4, day 9, year 3, rows 1,
            ' filters on and match off give "0,E1,2,4,9,3,1,-1,0".
            sValue = sValue & "," & CInt(chkFilters.Checked)
            sValue = sValue & "," & CInt(chkMatchByName.Checked)
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_DisplaySettings", sValue, True, sKey)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub fp_NavigateToHome()
        ' With On Error Resume Next, any failing statement is skipped and the rest still runs. The
        ' settings save and the client script are therefore reached even if a step before them
        ' fails.
        On Error Resume Next
        dt = Nothing
        dt_Emp = Nothing
        dt_Proj = Nothing
        dt_Activity = Nothing
        dt_Vendor = Nothing
        ' These permission keys are removed only when none of the TC1, ST or timer pages has its
        ' loaded flag set. They are left in place while another of those pages is open.
        If Session("IS_FRMTC1_LOADED") Is Nothing And Session("IS_FRMST_LOADED") Is Nothing And Session("IS_FRMTIMER_LOADED") Is Nothing Then
            Session.Remove("giTEAllowUpdate")
            Session.Remove("giTEAllowDelete")
            Session.Remove("giTERUDNUrTEs")
            Session.Remove("giTEAccesTopEval")
            Session.Remove("giAllowPostTEs")
            Session.Remove("giAllowBN_NB")
            Session.Remove("giTEAllowPrint")
            Session.Remove("giTEAllowMemo")
            Session.Remove("giTEAllowAddNew")
            Session.Remove("gi_TEAllowPostedEdit")
            Session.Remove("gi_TEAllowBilledEdit")
            Session.Remove("gi_TEShowBill_CostRates")
            Session.Remove("gi_TEAllowDescriptionEdit")
            Session.Remove("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL")
            Session.Remove("gs_DefaultGENVAC")
            Session.Remove("gs_DefaultGENSICK")
            Session.Remove("gs_DefaultGENHOL")
            Session.Remove("gs_DefaultGENCOMP")
            Session.Remove("HideTaxFieldforTE")
            Session.Remove("DATE_ENT_OLDER")
            Session.Remove("DATE_ENT_GREATER")
            Session.Remove("SHOW_START_STOP")
            Session.Remove("gi_allow_RUD_EmpMNGR")
            Session.Remove("gi_TEAllow_OT")
        End If
        Session.Remove("gs_TC2FocusID")
        ' Display settings are saved before this page's loaded flag is removed, and the client
        ' script is registered last.
        fp_SaveDisplaySettings()
        MaintainScrollPositionOnPostBack = False
        Session.Remove("IS_FRMTC2_LOADED")
        Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    ''' <summary>
    ''' Restores the layout saved by fp_SaveDisplaySettings for the upper-cased user ID, falling
    ''' back to today's date when too little was saved.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()
        Dim sKey As String
        Dim sValues As String
        Dim aValues() As String
        sKey = UCase(Session("gs_UserID"))
        '* Read User Profile 
        sValues = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_DisplaySettings", "0", True, sKey)
        aValues = gf_SplitDisplaySettings(sValues)
        ' At least four values are needed to restore anything. Positions beyond those present fail
        ' inside their own Try blocks and are skipped.
        If UBound(aValues) > 2 Then
            cmbViewBy.SelectedIndex = CInt(aValues(0))
            ' The saved first-box ID is restored only when giTERUDNUrTEs is not False.
            If Session("giTERUDNUrTEs") = False Then

            Else
                Try
                    txtEmpProj.Text = aValues(1)
                Catch
                End Try
            End If
            ' Each value sits in its own Try, so a bad or out-of-range index leaves that one
            ' control as it was without stopping the rest.
            Try
                cmbPeriod.SelectedIndex = CInt(aValues(2))
            Catch
            End Try
            Try
                ddMonth.SelectedIndex = CInt(aValues(3))
            Catch
            End Try
            Try
                ddDay.SelectedIndex = CInt(aValues(4))
            Catch
            End Try
            Try
                ddYear.SelectedIndex = CInt(aValues(5))
            Catch
            End Try
            Try
                ddRows.SelectedIndex = CInt(aValues(6))
            Catch
            End Try
            Try
                ' The value was saved by CInt, so CBool("-1") restores True and CBool("0")
                ' restores False.
                chkFilters.Checked = CBool(aValues(7))
            Catch ex As Exception

            End Try

        Else
            Try
                ' The month and day dropdowns are set by index and the year by value. For 15 March
                ' this gives month index 2 and day index 14.
                ddMonth.SelectedIndex = DateTime.Now.Month - 1
                ddDay.SelectedIndex = DateTime.Now.Day - 1
                ddYear.SelectedValue = DateTime.Now.Year
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' The close button and link both run fp_NavigateToHome.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub
    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub
    ''' <summary>
    ''' Prepares the form for a new entry. Fields are blanked and the button states end with only
    ''' Save and Cancel available.
    ''' </summary>
    Private Sub fp_NewTE()
        ' Hiding ImgCover undoes what the cancel handlers set, and PreRender checks ImgCover when
        ' deciding whether to clear fields.
        ImgCover.Visible = False
        ' An empty grid is refreshed first. With a stored sort order this always uses page 0,
        ' otherwise the current page index.
        If gridTE.VirtualItemCount = 0 Then
            If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
                fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
            Else
                fp_Refresh(gridTE.CurrentPageIndex, "ASC")
            End If
        End If
        ' The project name is cleared only in views 0 and 2. In view 1 the project is the first
        ' box, which is kept.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtProjectName.Text = ""
        End If
        txtTEDescription.Text = ""
        txtEmpProj2.Text = String.Empty
        txtActivity.Text = String.Empty
        txtaHours.Text = ""
        txtTEHours.Text = ""
        txtTECostRate.Text = ""
        txtTEBillRate.Text = ""
        ' Tax fields start at "0" rather than blank.
        txtTETax1.Text = "0"
        txtTETax2.Text = "0"
        txtTETax3.Text = "0"
        chkOT.Checked = False
        chkXtra.Checked = False
        chkSubmit.Checked = False
        chkApproved.Checked = False
        txtTEMemo.Text = ""
        txtTEID.Text = ""
        cmdSave.Enabled = True
        lnkSave.Enabled = True
        chkComp.Checked = False
        ' setSecurity runs here, so the Save state set above may be changed by it. The tax
        ' visibility and button states set below override it.
        setSecurity()
        If Session("ShowTax1FieldforTE") = True Then
            txtTETax1.Text = "0"
            txtTETax1.Visible = True
            lblTETax1.Visible = True
        Else
            txtTETax1.Visible = False
            lblTETax1.Visible = False
        End If
        If Session("ShowTax2FieldforTE") = True Then
            txtTETax2.Text = "0"
            txtTETax2.Visible = True
            lblTETax2.Visible = True
        Else
            txtTETax2.Visible = False
            lblTETax2.Visible = False
        End If
        If Session("ShowTax3FieldforTE") = True Then
            txtTETax3.Text = "0"
            txtTETax3.Visible = True
            lblTETax3.Visible = True
        Else
            txtTETax3.Visible = False
            lblTETax3.Visible = False
        End If
        chkFlag1.Checked = False
        chkFlag2.Checked = False
        chkFlag3.Checked = False
        ' The custom field is cleared only when HasCustomField1 holds the string "True".
        If Session("HasCustomField1") = "True" Then
            txtTEOther1.Text = ""
        End If
        ' Delete, Update, Print and New are turned off and Cancel on, which cmdCancelAll_Click
        ' later reverses.
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdPrint.Enabled = False
        lnkPrint.Enabled = False
        lnkNew.Enabled = False
        cmdNew.Enabled = False
        cmdCancelAll.Enabled = True
        lnkCancelAll.Enabled = True
    End Sub
    ''' <summary>
    ''' The sender is recorded before fp_NewTE, so PreRender in this request shows the second set of
    ''' date dropdowns.
    ''' </summary>
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        _RequestingControl = sender
        fp_NewTE()

    End Sub
    ''' <summary>
    ''' This repeats lnkNew_Click for the image button, so the two must be changed together.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        _RequestingControl = sender
        fp_NewTE()
    End Sub
End Class
