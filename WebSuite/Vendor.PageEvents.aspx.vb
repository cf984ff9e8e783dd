#Region "   Class Options and Imports"
Option Explicit On

Imports System.Drawing

#End Region

Partial Public Class Vendor_Vendor
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region "  Controls"

    ''' <summary>
    ''' Deletes the employee whose ID is in Session("txtEmpID"), first from Employee and then from
    ''' WebUsers, SecurityTable and EmployeeGroupDetail. The dependent deletes run only after
    ''' gf_DeleteRecord reports 0 for the Employee row. The Finally block calls fp_CancelCP on every
    ''' path, including the early exit and the error path.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim intStatus As Short

        Try

            intStatus = gf_DeleteRecord(Session("txtEmpID").ToString, "EmployeeID", "Employee", Session("gs_DataProvider"), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))

            ' A status of 0 means the Employee row was deleted, so the grid reloads the current
            ' page and clears its selection. Any other status leaves all the dependent tables
            ' untouched.
            If intStatus = 0 Then
                fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
                gridEmp.SelectedIndex = -1
            Else
                Exit Sub
            End If

            'Delete employee from table WebUsers as well
            Dim deleteEmpStr As String
            ' OleDb binds ? placeholders by position, so the parameters below must be added as
            ' EmployeeID first and Misc1 second. The names given to AddWithValue are not matched
            ' against the SQL.
            deleteEmpStr = "Delete from WebUsers Where EmployeeID = ? AND Misc1 = ?"

            Dim cmdDeleteEmp As New System.Data.OleDb.OleDbCommand(deleteEmpStr, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            cmdDeleteEmp.Parameters.AddWithValue("EmployeeID", Session("txtEmpID").Trim())
            cmdDeleteEmp.Parameters.AddWithValue("Misc1", Session("ProdCode").Trim())
            cmdDeleteEmp.ExecuteNonQuery()

            'Delete from security table
            intStatus = gf_DeleteRecord(Session("txtEmpID"), "EmployeeID", "SecurityTable", Session("gs_DataProvider"), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))

            'Delete from EmployeeGroupDetail
            intStatus = gf_DeleteRecord(Session("txtEmpID"), "EmployeeID", "EmployeeGroupDetail", Session("gs_DataProvider"), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))

            ' A logging failure is swallowed here so that, once the deletes have succeeded, it
            ' cannot reach the outer handler and show the "could not be deleted completely" alert.
            Try
                WriteToEventLogFile(Session("gs_UserID").ToString, "Vendor", "Delete", txtEmpID.Text.Trim & " ")
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' This handler does not undo deletes that completed before the exception. It only
            ' queues a browser alert for the response.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Delete Error", "<script language=Javascript> alert('The record could not be deleted completely.'); </script>")
        Finally
            intStatus = 0
            fp_CancelCP()
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when strID is found in neither the Client nor the Project EmployeeID
    ''' column. Client is checked first, and a match there alerts and returns False without querying
    ''' Project. Single quotes are doubled before embedding, so O'Neil becomes 'O''Neil'. An empty
    ''' string from gf_ExecuteQueryScalar is read as "not a manager".
    ''' </summary>
    Private Function lf_IsEmpManager(ByVal strID As String) As Boolean
        Dim strSQLstring As String  'SQL string

        strSQLstring = "SELECT EmployeeID FROM Client WHERE EmployeeID = '" & Replace(strID, "'", "''") & "';"
        Dim lvar_mgr As String = gf_ExecuteQueryScalar(strSQLstring, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))

        If lvar_mgr <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('The Employee is currently assigned as Client Manager :It is recommended that you make this employee as Inactive instead of deleting the record.'); </script>")
            Return False
        Else
            strSQLstring = "SELECT EmployeeID FROM Project WHERE EmployeeID = '" & Replace(strID, "'", "''") & "';"
            lvar_mgr = gf_ExecuteQueryScalar(strSQLstring, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            If lvar_mgr <> "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('The Employee is currently assigned as Project Manager :It is recommended that you make this employee as Inactive instead of deleting the record.'); </script>")
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' The image button and link clone handlers do the same work: they clear the edit mode and
    ''' redirect to the clone page without restoring scroll position.
    ''' </summary>
    Private Sub cmdClone_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClone.Click

        Session("EmpMode") = ""
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("EmployeeClone.aspx")

    End Sub

    Private Sub lnkClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClone.Click

        Session("EmpMode") = ""
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("EmployeeClone.aspx")

    End Sub

    ''' <summary>
    ''' The grid is reset to page 0 so the old page index cannot point past the new page count. For
    ''' example, page 4 of 10-row pages no longer exists once 100 rows are shown per page.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        gridEmp.CurrentPageIndex = 0

        gridEmp.PageSize = CInt(ddRows.SelectedValue)

        fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)

        fp_ProcessSessionVariables(True, False, "")

    End Sub

    ''' <summary>
    ''' Filters active employees with a LIKE match on the current sort column, which defaults to
    ''' EmployeeID. It counts the matches, then rebinds page 0 either with the filter or, when
    ''' nothing matches, without it.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        If Session("EmpSortField") = "" Then
            Session("EmpSortField") = "EmployeeID"
        End If

        Session("EmpMode") = ""

        ' A lone [ or ' is cleared, so it falls into the empty-search branch. That branch resets
        ' fs_EmpWhere and exits without rebinding the grid.
        If txtFind.Text = "[" Or txtFind.Text = "'" Then
            txtFind.Text = ""
        End If

        If txtFind.Text <> "" Then
            ' For sort field EmpLName and text O'B, this yields " AND (EmpLName Like '%O''B%') ",
            ' which is then appended to the Status = 'Active' count query.
            Session("fs_EmpWhere") = (" AND (" & Session("EmpSortField") & " Like '%" & txtFind.Text.Replace("'", "''") & "%') ")
        Else
            Session("fs_EmpWhere") = ""
            Exit Sub
        End If

        Dim txtSQLstring As String = ("SELECT COUNT(*) FROM Employee where Status = 'Active'" & Session("fs_EmpWhere"))
        Dim cntCmd As New System.Data.OleDb.OleDbCommand(txtSQLstring, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
        Try
            ' The count query is executed once for the DBNull test and a second time to read the
            ' value.
            If Not IsDBNull(cntCmd.ExecuteScalar()) Then
                Dim intCnt As Integer = CInt(cntCmd.ExecuteScalar())
                If intCnt = 0 Then
                    cntCmd.Dispose()
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")

                    ' With zero matches, fs_EmpsSQL is saved without fs_EmpWhere. Later paging
                    ' therefore runs the unfiltered query, even though fs_EmpWhere still holds the
                    ' filter.
                    Session("fs_EmpsSQL") = (Session("fs_EmpSelect") & Session("fs_EmpOrderBy") & ";")
                    gridEmp.CurrentPageIndex = 0
                    dt = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), CType(Session("fs_EmpsSQL"), String), 0, CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
                    BindGrid(gridEmp, dt)
                    gridEmp.SelectedIndex = -1
                    txtFind.Text = ""

                    Exit Sub
                Else
                    ' The pager takes its page count from VirtualItemCount when the grid uses
                    ' custom paging. For example, 23 matches at 10 rows per page gives 3 pages.
                    gridEmp.VirtualItemCount = intCnt
                    Session("fs_EmpsSQL") = (Session("fs_EmpSelect") & Session("fs_EmpWhere") & Session("fs_EmpOrderBy") & ";")
                    gridEmp.CurrentPageIndex = 0
                    dt = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), CType(Session("fs_EmpsSQL"), String), 0, CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
                    BindGrid(gridEmp, dt)
                    gridEmp.SelectedIndex = -1
                End If

            Else
                ' A DBNull count is treated as one item and only an alert is shown. The grid's
                ' rows are not reloaded.
                Dim intCnt As Integer = 1
                gridEmp.VirtualItemCount = intCnt
                gridEmp.SelectedIndex = -1
                Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
            End If

            cntCmd.Dispose()
            cntCmd = Nothing
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Search Error", "<script language=Javascript> alert('The search could not be completed.'); </script>")
        Finally
            ' On the zero-match exit the command was already disposed, and a second Dispose is
            ' harmless. On the normal path cntCmd is Nothing by this point.
            If cntCmd IsNot Nothing Then cntCmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Stores the new page number in the session and fetches only that page from fs_EmpsSQL. Paging
    ''' therefore reuses whichever query the last find, sort or populate step saved.
    ''' </summary>
    Private Sub gridEmp_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridEmp.PageIndexChanged
        gridEmp.CurrentPageIndex = e.NewPageIndex
        Session("emp_PageNumber") = e.NewPageIndex

        dt = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), CType(Session("fs_EmpsSQL"), String), CShort(e.NewPageIndex), CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
        BindGrid(gridEmp, dt)
        gridEmp.SelectedIndex = -1

        fp_ProcessSessionVariables(True, False, "")

    End Sub

    ''' <summary>
    ''' Clicking the same column again flips ASC and DESC, while a different column always starts at
    ''' ASC. Clicking EmpLName twice gives "EmpLName ASC" and then "EmpLName DESC". The sorted
    ''' column also becomes the column Find searches, and any column not listed below is captioned
    ''' "Find ID".
    ''' </summary>
    Private Sub gridEmp_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridEmp.SortCommand
        Dim strSortExp As String
        If Session("fs_EmpLastSortField") = e.SortExpression.ToString() Then
            If Session("fs_EmpLastSortOrder") = "ASC" Then
                strSortExp = e.SortExpression.ToString() & " DESC"
                Session("fs_EmpLastSortOrder") = "DESC"
            Else
                strSortExp = e.SortExpression.ToString() & " ASC"
                Session("fs_EmpLastSortOrder") = "ASC"
            End If
        Else
            strSortExp = e.SortExpression.ToString() & " ASC"
            Session("fs_EmpLastSortOrder") = "ASC"
        End If

        Session("EmpSortField") = e.SortExpression.ToString()

        Select Case CStr(Session("EmpSortField"))
            Case "EmpLName"
                cmdFind.Text = "Find LastName"
            Case "EmpFName"
                cmdFind.Text = "Find FirstName"
            Case "EmpDepartment"
                cmdFind.Text = "Find Department"
            Case "EmpTitle"
                cmdFind.Text = "Find Title"
            Case Else
                cmdFind.Text = "Find ID"
        End Select

        Session("fs_EmpOrderBy") = " ORDER BY " & strSortExp

        ' The filter is rebuilt against the newly sorted column using the current search text.
        ' Text typed while searching one column therefore applies to the new column after a sort.
        If txtFind.Text <> "" Then
            Session("fs_EmpWhere") = (" AND (" & Session("EmpSortField") & " Like '%" & txtFind.Text.Replace("'", "''") & "%') ")
        Else
            Session("fs_EmpWhere") = ""
        End If

        Session("fs_EmpsSQL") = (Session("fs_EmpSelect") & Session("fs_EmpWhere") & Session("fs_EmpOrderBy") & ";")

        ' Unlike Find, sorting rebinds at the current page index instead of returning to page 0.
        dt = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), CType(Session("fs_EmpsSQL"), String), CShort(gridEmp.CurrentPageIndex), CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
        BindGrid(gridEmp, dt)

        ' This is recorded after the rebind and is what the next click compares against to decide
        ' whether to toggle.
        Session("fs_EmpLastSortField") = e.SortExpression.ToString()
        gridEmp.SelectedIndex = -1

        ' Persists the full sort expression, including its direction, under EMP_GRID_SORTFLD for
        ' the upper-cased user ID.
        gf_WriteSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "EMP_GRID_SORTFLD", strSortExp, True, CType(Session("gs_UserID").ToUpper, String))

        fp_ProcessSessionVariables(True, False, "")

    End Sub

    ''' <summary>
    ''' The image button and link print handlers both open VendorReport with the same arguments.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click

        gp_OpenReport("VendorReport", Session, Me.Page, True, False)

    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click

        gp_OpenReport("VendorReport", Session, Me.Page, True, False)

    End Sub

    ''' <summary>
    ''' The help handlers only clear the edit mode and do nothing else on the server.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click

        Session("EmpMode") = ""

    End Sub

    Private Sub lnkHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkHelp.Click

        Session("EmpMode") = ""

    End Sub

#End Region

    ''' <summary>
    ''' The ID is copied to the session before fp_SaveRecord runs. The ID box is locked only if it
    ''' is non-empty afterwards, and the New buttons follow the AddNew permission.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click

        Session("txtEmpID") = txtEmpID.Text
        fp_SaveRecord()
        If txtEmpID.Text <> "" Then
            txtEmpID.Enabled = False
        End If
        cmdNew.Enabled = CBool(Session("AllowAddNew_Vendor"))
        lnkNew.Enabled = CBool(Session("AllowAddNew_Vendor"))

    End Sub

    ''' <summary>
    ''' Toggling the status checkbox cancels any edit and reloads the grid from page 0.
    ''' </summary>
    Protected Sub chk_Status_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Status.CheckedChanged
        fp_CancelCP()
        gridEmp.CurrentPageIndex = 0
        fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
    End Sub

    Protected Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles form1.Load

    End Sub

    Protected Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Form2.Load

    End Sub

    Protected Sub cmdGroup_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdGroup.Click

    End Sub

    ''' <summary>
    ''' After the update the current page is refreshed and the ID field is locked and greyed. Save
    ''' is disabled so the shown record cannot be saved again as new.
    ''' </summary>
    Protected Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click

        Session("txtEmpID") = txtEmpID.Text

        fp_GeneralUpdate()

        fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)

        txtEmpID.Enabled = False
        txtEmpID.BackColor = Color.LightGray
        cmdSave.Enabled = False
        lnkSave.Enabled = False

    End Sub

#Region "  Page Load"

    ''' <summary>
    ''' Each request is rejected unless Session("ID") matches the current SessionID, and
    ''' Response.End stops all further processing. A first load applies security, labels, settings
    ''' and the grid, then enters New mode. A postback reloads the grid only when a clone ID is
    ''' pending. Button states are reset at the end of every request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        Me.txtDecPlaces.Value = Session("No_Decimals")
        gp_AddGlobalClientVar(Me.Page)

        If Not Page.IsPostBack Then
            Session("EmpMode") = ""
            fp_GetVendorSecurity(Session("gs_UserID").ToString)
            fp_ImplementVendorSecurity()    'Implement Security

            'ControlAttributes
            fp_ControlAttributes()

            txtFind.Style.Add("width", "112px")

            Session("fs_EmpLastSortOrder") = "ASC"

            'Apply Custom Label
            fp_GetVendorCustomLabel()        'Gets all labels
            ' Appending "" turns a missing session value into an empty string, so an unset label
            ' skips the header change.
            If Session("VNDRCustonLabel") & "" <> "" Then
                gridEmp.Columns(1).HeaderText = Session("VNDRCustonLabel") & " ID:"
            End If

            'Get General Employee settings
            fp_GetEmployeeSettings()
            fp_HideShowControls()
            'Populate Employee Grid
            fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)

            'Set form to start up in Add/New mode
            fp_ClickNew()

            'set popup locations
            gp_SetDDmonthDDdayLocation(ddHireMonth, ddHireDay)
            gp_SetDDmonthDDdayLocation(ddReleaseMonth, ddReleaseDay)
            gp_SetDDmonthDDdayLocation(ddRemindMonth, ddRemindDay)
            gp_SetDDmonthDDdayLocation(ddNxtRemindMonth, ddNxtRemindDay)
        Else
            ' A pending clone ID triggers one grid refresh, then it is cleared so later postbacks
            ' skip the reload.
            If Session("NewECloneID") <> "" Then
                fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
                Session("NewECloneID") = ""
            End If
        End If

        ' On a postback Page_Load runs before the control event handlers, so the states set in
        ' cmdSave_Click and cmdUpdate_Click override these for that response.
        cmdNew.Enabled = CBool(Session("AllowAddNew_Vendor"))
        lnkNew.Enabled = CBool(Session("AllowAddNew_Vendor"))

        txtEmpID.Enabled = False

        If Session("EmpMode") = "Edit" Then
            cmdUpdate.Enabled = CBool(Session("AllowUpdate_Vendor"))
            lnkUpdate.Enabled = CBool(Session("AllowUpdate_Vendor"))
        End If

        cmdSave.Enabled = CBool(Session("AllowAddNew_Vendor"))
        lnkSave.Enabled = CBool(Session("AllowAddNew_Vendor"))

        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        ' Outside Edit mode, New is disabled and the ID box re-enabled, which reverses the earlier
        ' line that disables txtEmpID.
        If Session("EmpMode") <> "Edit" Then
            cmdNew.Enabled = False
            lnkNew.Enabled = False
            txtEmpID.Enabled = True
        End If

        ' A posted Hidden3 value of 1 skips moving focus to the ID box.
        If Request.Form("Hidden3") <> 1 Then
            txtEmpID.Focus()
        End If

        ' "2" is passed as the default when reading the setting. The result is stored as
        ' Decimal_Places, separately from the No_Decimals value copied to txtDecPlaces above.
        Dim intDecPlaces As Short = CShort(gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "MODULE_MISC_DECIMAL_PLACES", "2", False, ""))
        Session("Decimal_Places") = intDecPlaces

    End Sub

#End Region

End Class
