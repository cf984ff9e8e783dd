' Handles the time-entry page's toolbar buttons, links and small controls. Paired image-button and
' link handlers call the same private fp_ helpers. The filter links save the display settings,
' clear the cached lookup tables in session, and redirect to a filter page. Submit collects the
' checked grid rows into session for SubmitForm.aspx. Save and Update share one sequence: check
' the three lookup fields and the hours, read the zero-hour setting, call saveTimeEntry or
' updateTimeEntry, then either start a blank entry through fp_NewTE or disable Save, then call
' fp_Refresh(0). Most state moves between requests through Session keys.
Option Strict Off
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Data.OleDb
Imports System.IO.Directory
Imports System.IO.File
Imports System.Web.UI.WebControls

Partial Public Class TC1_AJAX
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Opens the filter page for the kind of record the first lookup box holds. In views 0 and 2
    ''' that box lists employees, so the employee filter opens; in any other view the project filter
    ''' opens. Display settings are saved and the matching cached tables are cleared before leaving,
    ''' and ReturnURL tells the filter page where to come back.
    ''' </summary>
    Private Sub LnkEmpProjFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkEmpProjFilters.Click
        Session("ReturnURL") = "TimeExpense/TC1_AJAX.aspx"
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            fp_SaveDisplaySettings()
            Session("TcWVEmpVenTableAJAX") = Nothing
            Session("TcWVEmployeeTableAJAX") = Nothing
            Session("TcWVVendorTableAJAX") = Nothing
            Response.Redirect("../FilterPageEmployee.aspx", True)
        Else
            fp_SaveDisplaySettings()
            Session("ProjectTableAJAX") = Nothing
            Response.Redirect("../FilterPageProjectBI.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the handler above for the second lookup box, so the view indexes map the other
    ''' way: views 0 and 2 open the project filter and the other views open the employee filter.
    ''' </summary>
    Private Sub lnkEmpProj2Filters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkEmpProj2Filters.Click
        Session("ReturnURL") = "TimeExpense/TC1_AJAX.aspx"
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            fp_SaveDisplaySettings()
            Session("ProjectTableAJAX") = Nothing
            Response.Redirect("../filterpageprojectBI.aspx")
        Else
            fp_SaveDisplaySettings()
            Session("EmpVenTableAJAX") = Nothing
            Session("EmployeeTableAJAX") = Nothing
            Session("VendorTableAJAX") = Nothing
            Response.Redirect("../filterpageemployee.aspx")
        End If
    End Sub


    ''' <summary>
    ''' The activity filter does not depend on the view order; it uses the same save, clear and
    ''' redirect sequence.
    ''' </summary>
    Private Sub lnkActivityFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkActivityFilters.Click
        Session("ReturnURL") = "TimeExpense/TC1_AJAX.aspx"
        fp_SaveDisplaySettings()
        Session("ActivityTableAJAX") = Nothing
        Response.Redirect("../filterpageactivity.aspx")

    End Sub
    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        fp_SubmitAll()
    End Sub
    Private Sub lnkSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        fp_SubmitAll()
    End Sub
    Private Sub fp_SubmitAll()

        Dim i As Integer
        Dim SubmitCount As Integer
        Dim SubmitTEIDs() As String
        Dim nextItem As DataGridItem
        Dim MyCheckbox As CheckBox

        MaintainScrollPositionOnPostBack = False

        If gridTE.Items.Count = 0 Then Exit Sub


        ' These keys are cleared before the selection is checked, so IDs from an earlier submit do
        ' not linger when this attempt ends in the alert.
        Session("SubmitTEIDs") = Nothing
        Session("SubmitFilterOn") = Nothing

        SubmitCount = 0
        ' The array is sized for every row checked. DataGrid.Items holds only the rows of the page
        ' being shown, so checked rows on other grid pages are not collected.
        ReDim SubmitTEIDs(gridTE.Items.Count() - 1)

        For Each nextItem In gridTE.Items
            ' The cast expects the checkbox at control index 1 of cell 1, and the entry ID as the
            ' text of cell 2. Reordering the grid columns or the template breaks both lookups.
            MyCheckbox = CType(nextItem.Cells(1).Controls(1), CheckBox)
            If MyCheckbox.Checked Then
                SubmitTEIDs(SubmitCount) = nextItem.Cells(2).Text
                SubmitCount = SubmitCount + 1
            End If
            'increment the submit TC counter
        Next
        ' Trims the array to the number found. With 5 rows and 2 checked, the upper bound becomes
        ' 1, giving two elements. With none checked the bound is -1, which is an empty array, and
        ' the Length test below catches that case.
        ReDim Preserve SubmitTEIDs(SubmitCount - 1)

        If SubmitTEIDs.Length < 1 Then
            'check the count of the array variable
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('None of the time records have been selected.'); </script>")
        Else
            ' The filter state and the AJAX flag travel with the IDs so the submit page can read
            ' them from session.
            Session.Add("SubmitTEIDs", SubmitTEIDs)
            Session.Add("SubmitFilterOn", chkFilters.Checked)
            Session.Add("AJAX", True)
            fp_SaveDisplaySettings()
            MaintainScrollPositionOnPostBack = False
            Response.Redirect("SubmitForm.aspx")
            MaintainScrollPositionOnPostBack = True
        End If
    End Sub
    ''' <summary>
    ''' Updates the loaded entry. It needs a loaded ID, all three lookup fields and non-empty hours;
    ''' the zero-hour setting then decides whether zero values may be stored.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click

        Dim blnZeroHours As Boolean

        If txtTEID.Text.Trim.Equals(String.Empty) Then Exit Sub
        ' The result is used as a Boolean, and with Option Strict Off any conversion happens at
        ' run time.
        blnZeroHours = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1", False, "")
        ' Only one hours box may be visible. Copying the shown value into the hidden one lets the
        ' checks below and the update see the same hours in both.
        If Not txtaHours.Visible Then txtaHours.Text = txtTEHours.Text
        If Not txtTEHours.Visible Then txtTEHours.Text = txtaHours.Text
        'If hours are blank prompt the user and exit subroutine

        If txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty) Or txtActivity.Text.Trim.Equals(String.Empty) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Sub
        End If


        If txtaHours.Text.Trim.Length <= 0 Or txtTEHours.Text.Trim.Length <= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Exit Sub
        End If

        If blnZeroHours Then
            ' After a successful update, add-new mode opens a blank entry; otherwise Save stays
            ' disabled until a new entry is started.
            If updateTimeEntry() Then
                'add new
                If Session("RBAddNewModeTE") = True Then
                    fp_NewTE()
                Else
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                End If
            End If
        Else
            ' Only the exact strings "", "0" and "0.0" count as zero here, so a value such as
            ' "0.00" goes on to updateTimeEntry. On a match, Save is disabled and the method ends
            ' with no message and no refresh.
            If txtaHours.Text = "" Or txtaHours.Text = "0" Or txtaHours.Text = "0.0" Or txtTEHours.Text = "" Or txtTEHours.Text = "0" Or txtTEHours.Text = "0.0" Then
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                Exit Sub
            End If

            If updateTimeEntry() Then
                'add new
                If Session("RBAddNewModeTE") = True Then
                    fp_NewTE()
                Else
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                End If
            End If
        End If

        ' Runs whenever validation was passed, whether or not updateTimeEntry reported success.
        fp_Refresh(0)



    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        fp_CallRefresh()
    End Sub
    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        fp_CallRefresh()
    End Sub
    ''' <summary>
    ''' A refresh needs a value in the first lookup box; when that box is empty, nothing happens.
    ''' </summary>
    Private Sub fp_CallRefresh()

        If txtEmpProj.Text = String.Empty Then
            Exit Sub
        End If

        fp_Refresh(0)

    End Sub

    ''' <summary>
    ''' Repeats the steps of cmdUpdate_Click for the link version of the button; a change to either
    ''' handler has to be made in both.
    ''' </summary>
    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        Dim blnZeroHours As Boolean


        If txtTEID.Text.Trim.Equals(String.Empty) Then Exit Sub
        blnZeroHours = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1", False, "")
        If Not txtaHours.Visible Then txtaHours.Text = txtTEHours.Text
        If Not txtTEHours.Visible Then txtTEHours.Text = txtaHours.Text
        'If hours are blank prompt the user and exit subroutine

        If txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty) Or txtActivity.Text.Trim.Equals(String.Empty) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Sub
        End If


        If txtaHours.Text.Trim.Length <= 0 Or txtTEHours.Text.Trim.Length <= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Exit Sub
        End If

        If blnZeroHours Then
            If updateTimeEntry() Then
                'add new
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

            If updateTimeEntry() Then
                'add new
                If Session("RBAddNewModeTE") = True Then
                    fp_NewTE()
                Else
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                End If
            End If
        End If
        fp_Refresh(0)

    End Sub

    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        ' The page index is reset first because a new page size can leave fewer pages than the
        ' current index, and binding with an index past the last page makes the DataGrid throw.
        gridTE.CurrentPageIndex = 0
        ' With Option Strict Off, the selected string value is converted to the Integer page size.
        gridTE.PageSize = ddRows.SelectedValue
        BindGrid(gridTE, dt)

        ' Columns 7 and 8 follow the visibility of txtaHours and txtTEHours respectively, so the
        ' grid shows only the columns whose edit box is shown.
        If Not txtaHours.Visible Then
            gridTE.Columns(7).Visible = False
        Else
            gridTE.Columns(7).Visible = True
        End If
        If Not txtTEHours.Visible Then
            gridTE.Columns(8).Visible = False
        Else
            gridTE.Columns(8).Visible = True
        End If

        fp_Refresh(0)

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()

    End Sub
    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        ' The sender is kept in _RequestingControl and the NewEntry flag is set in session before
        ' the form is cleared.
        _RequestingControl = sender
        Session("NewEntry") = True
        fp_NewTE()
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        _RequestingControl = sender
        Session("NewEntry") = True
        fp_NewTE()
    End Sub

    ''' <summary>
    ''' blnMissing is worked out before fp_Save runs. When a required field is blank, fp_Save shows
    ''' the alert and re-enables Save, and this handler stops so that state stays as it is.
    ''' </summary>
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click

        Dim blnMissing As Boolean = txtActivity.Text.Trim.Equals(String.Empty) Or txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty)
        fp_Save()
        If blnMissing Then Exit Sub
        ' From here Save is disabled and the grid refreshed whether or not saveTimeEntry
        ' succeeded, because fp_Save returns no result.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        fp_Refresh(0)
        ' In add-new mode fp_NewTE runs again after the refresh, clearing the form for the next
        ' entry. Otherwise the form is covered by ImgCover and only New is left enabled.
        If Session("RBAddNewModeTE") = True Then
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
            cmdNew.Enabled = True
            lnkNew.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Same sequence as lnkSave_Click, for the image button.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click

        Dim blnMissing As Boolean = txtActivity.Text.Trim.Equals(String.Empty) Or txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty)
        fp_Save()
        If blnMissing Then Exit Sub
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        fp_Refresh(0)
        If Session("RBAddNewModeTE") = True Then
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
            cmdNew.Enabled = True
            lnkNew.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Shared save path: it checks the required fields, mirrors the hours, reads the zero-hour
    ''' setting and then calls saveTimeEntry.
    ''' </summary>
    Private Sub fp_Save()
        Dim blnZeroHours As Boolean


        If txtActivity.Text.Trim.Equals(String.Empty) Or txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty) Then
            cmdSave.Enabled = True
            lnkSave.Enabled = True
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Sub
        End If

        ' Mirroring comes after the required-field check, and unlike the update path there is no
        ' separate empty-hours test. When zero-hour entries are barred, empty hours are caught by
        ' the zero test below.
        If Not txtaHours.Visible Then txtaHours.Text = txtTEHours.Text
        If Not txtTEHours.Visible Then txtTEHours.Text = txtaHours.Text

        blnZeroHours = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1", False, "")

        If blnZeroHours Then
            If saveTimeEntry() Then
                'add new
                If Session("RBAddNewModeTE") = True Then
                    fp_NewTE()
                Else
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                End If
            End If

        Else
            ' Uses the same exact-string zero test as the update path, but here an alert tells the
            ' user why the save did not happen.
            If txtaHours.Text = "" Or txtaHours.Text = "0" Or txtaHours.Text = "0.0" Or txtTEHours.Text = "" Or txtTEHours.Text = "0" Or txtTEHours.Text = "0.0" Then
                cmdSave.Enabled = False
                lnkSave.Enabled = False

                Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Zero Hour Time entry is not allowed.'); </script>")
                Exit Sub
            End If

            If saveTimeEntry() Then
                'add new
                If Session("RBAddNewModeTE") = True Then
                    fp_NewTE()
                Else
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the five cached lookup tables (employee/vendor, employee, vendor, project,
    ''' activity) with the new filter on/off state applied.
    ''' </summary>
    Private Sub chkFilters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        Dim blnFiltersOn As Boolean

        ' Under On Error Resume Next a failing statement is skipped. Because all five keys are
        ' cleared first, a failed GetDataTable call leaves its key as Nothing instead of keeping
        ' the old table.
        On Error Resume Next

        blnFiltersOn = chkFilters.Checked

        Session("TcSVEmpVenTableAJAX") = Nothing
        Session("TcSVEmployeeTableAJAX") = Nothing
        Session("TcSVVendorTableAJAX") = Nothing
        Session("TcSVProjectTableAJAX") = Nothing
        Session("TcSVActivityTableAJAX") = Nothing

        ' The loader is configured entirely from session values before any table is requested.
        ' MaximumRecords falls back to 1000 and ProjectControl to False when their session keys
        ' are missing.
        obj_GetDataTable.CurrentEmployeeID = Session("TCSV_CurrentEmployeeID")
        obj_GetDataTable.CurrentProjectID = Session("TCSV_CurrentProjectID")
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

        If Not Session("MaximumRecords") Is Nothing Then
            obj_GetDataTable.MaximumRecords = Session("MaximumRecords")
        Else
            obj_GetDataTable.MaximumRecords = 1000

        End If

        If Not Session("UseProjectCtrl") Is Nothing Then
            obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")
        Else
            obj_GetDataTable.ProjectControl = False
        End If

        obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
        obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")


        Session("TcSVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSVVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSVProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSVActivityTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        ' Current IDs are re-read from the lookup boxes after the tables are rebuilt.
        fp_GetCurrentIDs()
    End Sub
    ''' <summary>
    ''' Copies the picked date into whichever set of dropdowns is active: the second set when
    ''' rViewBy2 is checked, the first set otherwise. Month and Day return unpadded integers, such
    ''' as 3 and not 03, so the dropdown item values must use that form; setting a value that has no
    ''' matching item throws.
    ''' </summary>
    Private Sub Calendar1_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged

        Dim d As DateTime

        d = Calendar1.SelectedDate

        If rViewBy2.Checked = True Then

            ddMonth2.SelectedValue = Month(d)
            ddDay2.SelectedValue = Day(d)
            ddYear2.SelectedValue = Year(d)

        Else

            ddMonth.SelectedValue = Month(d)
            ddDay.SelectedValue = Day(d)
            ddYear.SelectedValue = Year(d)

        End If

    End Sub

    ''' <summary>
    ''' A delete needs a loaded entry; with no ID in txtTEID, nothing happens.
    ''' </summary>
    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        If txtTEID.Text.Trim.Equals(String.Empty) Then Exit Sub

        fp_DeleteTE()
    End Sub
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        If txtTEID.Text.Trim.Equals(String.Empty) Then Exit Sub

        fp_DeleteTE()

    End Sub
    ''' <summary>
    ''' Parses the IDs out of the lookup box text into session. The old current values are first
    ''' copied to the Last keys, so the previous selection stays readable.
    ''' </summary>
    Private Sub fp_GetCurrentIDs()

        Dim ThisText As String
        Session("TCSV_LastProjectID") = Session("TCSV_CurrentProjectID")
        Session("TCSV_LastEmployeeID") = Session("TCSV_CurrentEmployeeID")
        Session("TCSV_LastActivityID") = Session("TCSV_CurrentActivityID")
        ' In views 0 and 2 the first box holds the employee and the second the project; view 1
        ' reverses that and also reads the activity. Any other index changes only the Last keys.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            If Not txtEmpProj2 Is Nothing Then
                If txtEmpProj2.Text <> "" Then
                    ThisText = txtEmpProj2.Text
                    ' The ID is the text before the first ";. ", so "A1;. Some name" gives "A1",
                    ' and text without that separator is taken whole. An empty box leaves the
                    ' current ID unchanged.
                    If ThisText.IndexOf(";. ") <> -1 Then Session("TCSV_CurrentProjectID") = ThisText.Substring(0, ThisText.IndexOf(";. "))
                    If ThisText.IndexOf(";. ") = -1 Then Session("TCSV_CurrentProjectID") = ThisText
                End If
            End If
            If Not txtEmpProj Is Nothing Then
                If txtEmpProj.Text <> "" Then
                    ThisText = txtEmpProj.Text
                    If ThisText.IndexOf(";. ") <> -1 Then Session("TCSV_CurrentEmployeeID") = ThisText.Substring(0, ThisText.IndexOf(";. "))
                    If ThisText.IndexOf(";. ") = -1 Then Session("TCSV_CurrentEmployeeID") = ThisText
                End If
            End If
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            If Not txtEmpProj Is Nothing Then
                If txtEmpProj.Text <> "" Then
                    ThisText = txtEmpProj.Text
                    If ThisText.IndexOf(";. ") <> -1 Then Session("TCSV_CurrentProjectID") = ThisText.Substring(0, ThisText.IndexOf(";. "))
                    If ThisText.IndexOf(";. ") = -1 Then Session("TCSV_CurrentProjectID") = ThisText
                End If
            End If
            If Not txtEmpProj2 Is Nothing Then
                If txtEmpProj2.Text <> "" Then
                    ThisText = txtEmpProj2.Text
                    If ThisText.IndexOf(";. ") <> -1 Then Session("TCSV_CurrentEmployeeID") = ThisText.Substring(0, ThisText.IndexOf(";. "))
                    If ThisText.IndexOf(";. ") = -1 Then Session("TCSV_CurrentEmployeeID") = ThisText
                End If
            End If
            If Not txtActivity Is Nothing Then
                If txtActivity.Text <> "" Then
                    ThisText = txtActivity.Text
                    If ThisText.IndexOf(";. ") <> -1 Then Session("TCSV_CurrentActivityID") = ThisText.Substring(0, ThisText.IndexOf(";. "))
                    If ThisText.IndexOf(";. ") = -1 Then Session("TCSV_CurrentActivityID") = ThisText
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Checks that the project, employee and activity exist, in that order, with one COUNT query
    ''' each, and returns False at the first missing one. The parameter order (Proj, Act, Emp)
    ''' differs from the check order. Single quotes are doubled so each value stays inside its SQL
    ''' string literal.
    ''' </summary>
    Private Function ReqFieldVal(ByVal Proj As String, ByVal Act As String, ByVal Emp As String) As Boolean
        Dim strSQLProjects As String
        Dim strSQLActivity As String
        Dim strSQLEmployee As String
        Dim objCount As Object

        'Project Validation
        strSQLProjects = "SELECT COUNT(*) FROM PROJECT WHERE PROJECTID = '" & Strings.Replace(Proj, "'", "''") & "'"
        objCount = gf_ExecuteQueryScalar(strSQLProjects, Session("CnGlobal"))
        If objCount = "" Or objCount = 0 Then Return False

        'Employee Validation
        strSQLEmployee = "SELECT COUNT(*) FROM EMPLOYEE WHERE EMPLOYEEID = '" & Strings.Replace(Emp, "'", "''") & "'"
        objCount = gf_ExecuteQueryScalar(strSQLEmployee, Session("CnGlobal"))
        If objCount = "" Or objCount = 0 Then Return False

        strSQLActivity = "SELECT COUNT(*) FROM ACTIVITY WHERE ACTIVITYID = '" & Strings.Replace(Act, "'", "''") & "'"
        objCount = gf_ExecuteQueryScalar(strSQLActivity, Session("CnGlobal"))
        If objCount = "" Or objCount = 0 Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Prepares the form for a new entry. The first lookup box is kept, so consecutive entries
    ''' share its employee or project, and the other entry fields are blanked.
    ''' </summary>
    Private Sub fp_NewTE()

        ImgCover.Visible = False

        txtEmpProj2.Text = String.Empty
        txtActivity.Text = String.Empty
        txtTEDescription.Text = ""
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtProjectName.Text = ""
        Else
            ' In view 1 the first box holds the project, so its name is looked up when it is not
            ' already shown. In views 0 and 2 the name is cleared, because the project comes from
            ' the second box, which was just emptied.
            If Not (txtEmpProj.Text.Trim = "") And txtProjectName.Text.Trim = "" Then
                Dim SQL As String
                SQL = "SELECT ProjectName FROM Project WHERE ProjectID = '" & txtEmpProj.Text.Trim.Replace("'", "''") & "';"
                txtProjectName.Text = gf_ExecuteQueryScalar(SQL, Session("cnGlobal"))
            End If
        End If


        txtaHours.Text = ""
        txtTEHours.Text = ""
        txtTECostRate.Text = ""
        txtTEBillRate.Text = ""

        ' Each tax box starts at "0" only when it is shown; a hidden box keeps whatever text it
        ' had.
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
        chkOT.Checked = False
        chkXtra.Checked = False
        chkSubmit.Checked = False
        chkApproved.Checked = False
        txtTEMemo.Text = ""
        txtTEID.Text = ""
        cmdSave.Enabled = True
        lnkSave.Enabled = True
        chkComp.Checked = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdPrint.Enabled = True
        lnkPrint.Enabled = True
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdCancelAll.Enabled = True
        lnkCancelAll.Enabled = True
        ' setSecurity runs after the buttons are enabled. The lines after it leave New and Update
        ' disabled whatever it set.
        setSecurity()

        cmdNew.Enabled = False
        lnkNew.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False


        ' The session value is compared with the string "True".
        If Session("HasCustomField1") = "True" Then
            txtTEOther1.Text = ""
        End If

    End Sub

End Class
