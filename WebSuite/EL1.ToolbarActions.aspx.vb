Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, System.Web.UI.ICallbackEventHandler


#Region "Common Procedures"

    Private Function ff_GetRatesFromExpenseTable(ByVal pExpenseID As String) As Double
        Dim lsSQL As String
        Dim lsExpCost As String
        Dim lexpcost As Double

        'can pull the other rates too, but we only need the Expense Cost for this AddItem screen
        lsSQL = "SELECT ExpCost FROM Expense WHERE ExpID = '" & pExpenseID.Trim.Replace("'", "''") & "';"
        lsExpCost = gf_ExecuteQueryScalar(lsSQL, Session("cnGlobal"))
        If lsExpCost = "" Then lsExpCost = "0"
        lexpcost = CDec(lsExpCost)
        txtCost.Text = lexpcost

        ff_GetRatesFromExpenseTable = lexpcost
    End Function

    Private Sub ShowHideEditPanel(ByVal bln_Show As Boolean)

        If bln_Show = True Then
            ImgCover.Visible = False
            'Affix the hideable buttons to the edit grid
            ddDay2.Visible = True
            ddMonth2.Visible = True
            ddYear2.Visible = True
            txtExpense.Visible = True
            txtEmpProj2.Visible = True
            txtProjectName.Visible = True
            txtELDescription.Visible = True
            lnkExpenseFilters.Visible = True
            lblExpenseID.Visible = True
            lblEmpProj2.Visible = True
            lblProjectName.Visible = True
            lnkNextDay2.Visible = True
            lnkPreviousDay2.Visible = True
            lnkToday2.Visible = True
            lblTEDate.Visible = True
        Else
            ImgCover.Visible = True
        End If

    End Sub
#End Region

#Region "Button Procedures"

    Private Sub fp_NewEL()
        Dim sSQL As String

        If gridEL.VirtualItemCount = 0 Then
            'If close button was clicked to view new EL then refresh grid
            fp_Refresh(0)
        End If

        ShowHideEditPanel(True)

        txtEmpProj2.Text = String.Empty
        txtProjectName.Text = String.Empty
        txtExpense.Text = String.Empty
        txtELDescription.Text = ""
        txtUnits.Text = "1"
        txtCost.Text = ""
        txtMU.Text = ""
        txtchgAmt.Text = ""
        txtELTax1.Text = "0"
        txtELTax2.Text = "0"
        txtELTax3.Text = "0"
        chkSubmit.Checked = False 'always uncheck the submit checkbox, because this is a new record
        chkApproved.Checked = False
        txtELMemo.Text = ""
        txtELID.Text = ""
        cmdSave.Enabled = True
        lnkSave.Enabled = True
        chkBillable.Checked = True
        fp_SetSecurity()
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdPrint.Enabled = False
        lnkPrint.Enabled = False
        cmdCancelAll.Enabled = True
        lnkCancelAll.Enabled = True
        cmdNew.Enabled = False
        lnkNew.Enabled = False

        '*************************************************************************
        '   ******    Set control data based on current user inputs    *******
        '*************************************************************************

        'If viewby is Projects then set the default values for the project id, project name, and phase id
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtProjectName.Text = ""
        Else
            If txtEmpProj.Text.Trim() <> "" And txtProjectName.Text.Trim() = "" Then
                'User selected new project so we need to update the project name
                sSQL = "SELECT ProjectName FROM Project WHERE ProjectID = '" & txtEmpProj.Text.Trim().Replace("'", "''") & "';"
                txtProjectName.Text = gf_ExecuteQueryScalar(sSQL, Session("cnGlobal"))
            End If
        End If


        'Disable tax fields if applicable.  Should not be default to 0 when going to new mode
        If Session("ShowTax1FieldforEE") = True Then
            txtELTax1.Text = "0"
            txtELTax1.Visible = True
            lblELTax1.Visible = True
        Else
            txtELTax1.Visible = False
            lblELTax1.Visible = False
        End If
        If Session("ShowTax2FieldforEE") = True Then
            txtELTax2.Text = "0"
            txtELTax2.Visible = True
            lblELTax2.Visible = True
        Else
            txtELTax2.Visible = False
            lblELTax2.Visible = False
        End If
        If Session("ShowTax3FieldforEE") = True Then
            txtELTax3.Text = "0"
            txtELTax3.Visible = True
            lblELTax3.Visible = True
        Else
            txtELTax3.Visible = False
            lblELTax3.Visible = False
        End If

        'Remove the following session variables
        'so we won't get a JS error at fp_CheckMarkUP
        Session.Remove("PreviousEmpID")
        Session.Remove("PreviousEID")
        Session.Remove("PreviousELUnits")
        Session.Remove("PreviousELCost")
        Session.Remove("PreviousMarkUP")

    End Sub
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_NewEL()
    End Sub
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_NewEL()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        If fp_updateEL(False) = False Then
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
                Exit Sub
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
                Exit Sub
            End If
        Else
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
                Exit Sub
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
                Exit Sub
            End If
        End If
    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        If fp_updateEL(False) = False Then
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
                Exit Sub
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
                Exit Sub
            End If
        Else
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
                Exit Sub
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
                Exit Sub
            End If
        End If
    End Sub

    Private Sub lnkEmpProj2Filters_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles lnkEmpProj2Filters.Click
        Session("ReturnURL") = "TimeExpense/EL1.aspx"

        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageProjectBI.aspx")
        Else
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageEmployee.aspx")
        End If
    End Sub

    Private Sub LnkEmpProjFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkEmpProjFilters.Click
        Session("ReturnURL") = "TimeExpense/EL1.aspx"

        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageEmployee.aspx")
        Else
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageProjectBI.aspx")
        End If
    End Sub

    Private Sub lnkExpenseFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkExpenseFilters.Click
        Session("ReturnURL") = "TimeExpense/EL1.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageExpense.aspx")
    End Sub

    Private Sub chkFilters_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFilters.CheckedChanged
        On Error Resume Next

        Dim blnValue As Boolean = chkFilters.Checked
        fp_GetCurrentIDs()

    End Sub

    Private Sub fp_GetCurrentIDs()
        Session("EL_LastProjectID") = Session("EL_CurrentProjectID")
        Session("EL_LastEmployeeID") = Session("EL_CurrentEmployeeID")
        Session("EL_LastExpenseID") = Session("EL_CurrentExpenseID")
    End Sub

    Private Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Calendar1.SelectionChanged
        Dim dtPickedDate As Date

        dtPickedDate = Calendar1.SelectedDate

        If rViewBy2.Checked = True Then
            ddMonth2.SelectedValue = Month(dtPickedDate)
            ddDay2.SelectedValue = Day(dtPickedDate)
            ddYear2.SelectedValue = Year(dtPickedDate)
        Else

            ddMonth.SelectedValue = Month(dtPickedDate)
            ddDay.SelectedValue = Day(dtPickedDate)
            ddYear.SelectedValue = Year(dtPickedDate)

        End If
    End Sub
    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteTE()
        ShowHideEditPanel(False)

    End Sub

    Private Sub fp_DeleteTE()
        Dim nRecordDeleteID As Short 'Or -1 if no record was deleted 0 = successful deletion
        Dim strELID As String = CType(txtELID.Text, String)

        nRecordDeleteID = gf_DeleteRecord(strELID, "GUID", "ELID", "ExpenseLog", Session("gs_DataProvider"), Session("cnGlobal"))

        If nRecordDeleteID = 0 Then
            fp_Refresh(gridEL.CurrentPageIndex)
            gridEL.SelectedIndex = -1
        End If
        ShowHideEditPanel(True)
    End Sub
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteTE()
        ShowHideEditPanel(False)
    End Sub

    Private Sub fp_SetSecurity()
        'This subroutine will apply the security settings in the current recordset

        If Session("gb_SecurityOn") = True Then

            'Update button (write rights)
            If Session("giELAllowUpdate") = False Then
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
                lnkSubmit.Enabled = False
                cmdSubmit.Enabled = False
            Else
                lnkUpdate.Enabled = True
                cmdUpdate.Enabled = True
                lnkSubmit.Enabled = True
                cmdSubmit.Enabled = True
            End If

            'Delete button (own data rights)
            If Session("giELAllowDelete") = False Then
                lnkDelete.Enabled = False
                cmdDelete.Enabled = False
            Else
                lnkDelete.Enabled = True
                cmdDelete.Enabled = True
            End If

            'Approved checkbox (Post right)
            If Session("giELAllowPost") = False Then
                chkApproved.Enabled = False
            Else
                chkApproved.Enabled = True
            End If

            'Billable checkbox (allow access to billing field right)
            If Session("giELAccesBillCol") = False Then
                chkBillable.Enabled = False
            Else
                chkBillable.Enabled = True
            End If

            'Print button (allow print right)
            If Session("giELAllowPrint") = False Then
                lnkPrint.Enabled = False
                cmdPrint.Enabled = False
                lnkPrintEL.Enabled = False
            Else
                lnkPrint.Enabled = True
                cmdPrint.Enabled = True
                lnkPrintEL.Enabled = True
            End If

            'Expense Memo textbox (allow memo right)
            If Session("giELAllowMemo") = False Then
                txtELMemo.Enabled = False
            Else
                txtELMemo.Enabled = True
            End If

            'Add New Expense button (allow add new right)
            If Session("giELAllowAddNew") = False Then
                lnkNew.Enabled = False
                cmdNew.Enabled = False
            Else
                lnkNew.Enabled = True
                cmdNew.Enabled = True
            End If

            'Reimbursable checkbox (Allow Reimbursable right)
            If Session("giELAllowRemb") = False Then
                chkReimb.Enabled = False
            Else
                chkReimb.Enabled = True
            End If

            'Mark Paid checkbox (Allow Mark Paid right)
            If Session("giELAllowMarkPaid") = False Then
                chkPaid.Enabled = False
            Else
                chkPaid.Enabled = True
            End If

            ' Allow Editing Description.
            If Session("gi_ELAllowDescriptionEdit") = False Then
                txtELDescription.ReadOnly = True
            Else
                txtELDescription.ReadOnly = False
            End If
        Else    'If security is off then enable all fields on the form
            cmdPrint.Enabled = True
            lnkPrint.Enabled = True

            'Activate submit button (write rights now)
            cmdSubmit.Enabled = True
            lnkSubmit.Enabled = True

            ' Always enable on post right if Weblink Security is off
            chkApproved.Enabled = True
        End If

    End Sub

#End Region

#Region "Filtering Feature"

#End Region

#Region "Submit Procedures"
    Private Sub fp_SubmitAll()
        'This subroutine will open the Submit form and set the submitted record id list
        ' to the records selected in the grid

        Dim intSubmitIndex As Integer 'stores index to the submission array
        Dim arrSelectedIDs() As String 'Holds all of the selected records
        Dim tmpItem As DataGridItem
        Dim chkSelected As CheckBox

        'To enable Select / Unselect all checkboxes
        MaintainScrollPositionOnPostBack = False

        If gridEL.Items.Count = 0 Then
            Exit Sub
        Else
            'Clear out id list from prevous passes
            Session("SubmitELIDs") = Nothing
            Session("SubmitFilterOn") = Nothing

            intSubmitIndex = 0
            ReDim arrSelectedIDs(gridEL.Items.Count - 1)

            'Loop thru each row in the datagrid looking for selected items
            For Each tmpItem In gridEL.Items
                chkSelected = CType(tmpItem.Cells(1).Controls(1), CheckBox)
                If chkSelected.Checked = True Then
                    arrSelectedIDs(intSubmitIndex) = tmpItem.Cells(2).Text
                    intSubmitIndex = intSubmitIndex + 1
                End If
            Next

            ReDim Preserve arrSelectedIDs(intSubmitIndex - 1)

            'check to see if they have selected at least one expense record
            If arrSelectedIDs.Length < 1 Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(EL1), "Alert Message", _
                      "<script language=Javascript> alert('None of the expense records have been selected.'); </script>")
                Exit Sub
            Else
                Session.Add("SubmitELIDs", arrSelectedIDs)
                Session.Add("SubmitFilterOn", chkFilters.Checked)

                'Sets which fields in submit form can be visible
                Session("FROM_TCSV1") = False
                Session("FROM_EL1") = False
                Session("FROM_TCWV1") = False
                Session("FROM_TCSV2") = False
                Session("FROM_EL2") = False
                Session("FROM_TCWV2") = False
                Session("FROM_TCSV3") = False
                Session("FROM_EL3") = True
                Session("FROM_TCWV3") = False

                fp_SaveDisplaySettings()
                Response.Redirect("SubmitForm.aspx")
            End If
        End If

    End Sub

    Private Sub lnkSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        fp_SubmitAll()
    End Sub
    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        fp_SubmitAll()
    End Sub


#End Region

#Region "Page Navigation Methods"

    Private Sub fp_GetOtherSettings()
        'Description:   This code retrieves and applies the user settings that are not handled
        '               in the 2 other get settings functions (fp_GetGridDisplay() and 
        '               fp_GetDisplaySettings.)   The settings the need to be applied here have
        '               to do with the tax rates and the settings from the Finance tab of the setup.
        'Parameters:    none
        'Called From:   fp_Initialize

        On Error Resume Next
        Dim strUID As String 'Holds user id for gf_GetSettings function call

        strUID = UCase(Session("gs_UserID"))

        '*********************************************************************
        '** Get settings from GlobalTemplate table that are not displayed in
        '** the Expense Sheet by form and that are not forced settings
        '*********************************************************************

        'Get Sort by field under Expense Sheet options
        Session("EL_OrderByEL") = "ORDER BY " & gf_GetSettings(Session("cnGlobal"), "EL_GRID_SORTFLD", "ELDate", True, "EL" & strUID) & " "

        'Get the employee sort field
        Session("EL_EmployeeListSortField") = gf_GetSettings(Session("cnGlobal"), "EL_EMP_SORTFLD", "EmployeeID", True, strUID)

        'Get the project sort field
        Session("EL_ProjectListSortField") = gf_GetSettings(Session("cnGlobal"), "EL_PROJ_SORTFLD", "ProjectID", True, strUID)

        'Get the expense code list sort field
        Session("EL_ExpenseListSortField") = gf_GetSettings(Session("cnGlobal"), "EXPENSE_SORTFLD", "ExpID", True, strUID)

        'Get the vendor display option
        Session("ShowVendors") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_VENDORS", "True", True, strUID))

        'Get the returntonewmodeEE option
        Session("RBAddNewModeEE") = CBool(gf_GetSettings(Session("cnGlobal"), "RETURN_NEW_MODE_EE", "False", True, strUID))

        'Handle the case of registry entries showing Tax settings for expenses - if OFF then nothing to show.
        'If the registry entry is ON, then retrieve user settings from the DB
        If ff_GetSettings("APPSETTINGS", "SHOWEXPTAX1", Session("gs_SettingPath")) = True Then
            'Get the setting for displaying the Tax1 field
            Session("ShowTax1FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_EE", "False", True, strUID))
            If Session("ShowTax1FieldforEE") = True Then
                txtELTax1.Visible = True
                lblELTax1.Visible = True
            Else
                txtELTax1.Visible = False
                lblELTax1.Visible = False
            End If
        Else
            Session("ShowTax1FieldforEE") = False
            txtELTax1.Visible = False
            lblELTax1.Visible = False
        End If

        If ff_GetSettings("APPSETTINGS", "SHOWEXPTAX2", Session("gs_SettingPath")) = True Then
            Session("ShowTax2FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_EE", "False", True, strUID))
            If Session("ShowTax2FieldforEE") = True Then
                txtELTax2.Visible = True
                lblELTax2.Visible = True
            Else
                txtELTax2.Visible = False
                lblELTax2.Visible = False
            End If
        Else
            Session("ShowTax2FieldforEE") = False
            txtELTax2.Visible = False
            lblELTax2.Visible = False
        End If

        If ff_GetSettings("APPSETTINGS", "SHOWEXPTAX3", Session("gs_SettingPath")) = True Then
            Session("ShowTax3FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_EE", "False", True, strUID))
            If Session("ShowTax3FieldforEE") = True Then
                txtELTax3.Visible = True
                lblELTax3.Visible = True
            Else
                txtELTax3.Visible = False
                lblELTax3.Visible = False
            End If
        Else
            Session("ShowTax3FieldforEE") = False
            txtELTax3.Visible = False
            lblELTax3.Visible = False
        End If

        If Session("giELAllowPost") = True Then
            chkApproved.Enabled = True
        Else
            chkApproved.Enabled = False
        End If

        'Get display preferences for page
        Dim strDisplaySettings = CType(gf_GetSettings(Session("cnGlobal"), "EL_DisplaySettings", "0", True, strUID), String)
        Dim arrSettings() As String = Split(strDisplaySettings, ",")

        'Default the UseProjectCtrl session variable to False else it throws an error.
        Session("UseProjectCtrl") = False
        Session("UseProjectCtrl") = CBool(gf_GetSettings(Session("cnGlobal"), "USE_PROJECT_CONTROL", Session("UseProjectCtrl"), False, ""))

        ' sets the value of the text box for the allowable date limit
        Session("DATE_ENT_OLDER_EXP") = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_ELDATELIMIT", "365", False, "")

        Session("DATE_ENT_GREATER_EXP") = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_ELDATELIMITFORWARD", "365", False, "")

        Session("FirstDayOfWeek") = gf_ConvertWeekDayToNumber(gf_GetSettings(Session("cnGlobal"), "WEEK_WEEKBEGINDAY", "SUNDAY", False, ""))

        If UBound(arrSettings) > 2 Then
            cmbViewBy.SelectedIndex = arrSettings(0)
            If UBound(arrSettings) > 6 Then
                chkFilters.Checked = arrSettings(7)
            End If
            If UBound(arrSettings) > 7 Then
                chkMatchByName.Checked = arrSettings(8)
            End If
        End If

    End Sub
    Private Sub fp_ColorCoding()

        Dim intGridRow As Short 'row index for datagrid
        Dim intGridCol As Integer 'col index for datagrid
        Dim intGridCount As Integer
        Dim strInvoiceNumber As String
        Dim strSubmissionStatus As String

        intGridCount = gridEL.Items.Count

        For intGridRow = 0 To intGridCount - 1 Step 1

            ' find the cell index of Invoice number
            intGridCol = 11

            'Set the color of the control
            strInvoiceNumber = gridEL.Items(intGridRow).Cells(intGridCol).Text
            If strInvoiceNumber = "No" Then
                gridEL.Items(intGridRow).ForeColor = System.Drawing.Color.Red
            Else
                intGridCol = 13
                strSubmissionStatus = gridEL.Items(intGridRow).Cells(intGridCol).Text


                ' only checks if record has been invoiced 
                ' if it hasn't been checked and submitted  status is correct
                If (strSubmissionStatus = "N" Or strSubmissionStatus = "L" Or strSubmissionStatus = "&nbsp;") Then
                    gridEL.Items(intGridRow).ForeColor = System.Drawing.Color.Black
                Else
                    'blue for Submitted expense records
                    gridEL.Items(intGridRow).ForeColor = Drawing.Color.Blue
                End If
            End If

        Next intGridRow
    End Sub
#End Region
End Class
