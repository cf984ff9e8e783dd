#Region " Imports "
Imports System
Imports System.Web.UI
Imports System.Web.SessionState
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports Microsoft.VisualBasic
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
#End Region
Partial Class Employee_Employee
    Inherits System.Web.UI.Page

    '********************************************************************************
    ' Form ID/Name : Employee_Employee  / Employee records
    '********************************************************************************



    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub
    Public Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub
    ''' <summary>
    ''' Both close handlers end here. The error handler lets the session cleanup and the client
    ''' redirect still happen if clearing the grid data or removing a session key throws.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        On Error Resume Next

        dt = Nothing
        fp_KillSessionVariables()
        MaintainScrollPositionOnPostBack = False
        ' Leaving is done on the client, so LogoutNavigator must exist in the page's script. This
        ' call only registers the script; nothing is sent until the response renders.
        Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub
    ''' <summary>
    ''' Removes every session key the employee form uses to carry field values between postbacks, so
    ''' reopening the form does not show the last record. Removing a key that was never set does
    ''' nothing.
    ''' </summary>
    Private Sub fp_KillSessionVariables()

        Session.Remove("txtEmpID")
        Session.Remove("IsVendor")
        Session.Remove("txtEmpSS")
        Session.Remove("ddEmpSalute")
        Session.Remove("txtEmpFName")
        Session.Remove("txtEmpMI")
        Session.Remove("txtEmpLName")
        Session.Remove("ddEmpDep")
        Session.Remove("ddEmpTitle")
        Session.Remove("txtEmpStreet")
        Session.Remove("txtEmpstreet2")
        Session.Remove("txtEmpCity")
        Session.Remove("txtEmpState")
        Session.Remove("txtEmpZip")
        Session.Remove("txtEmpCountry")
        Session.Remove("txtEmpPhone")
        Session.Remove("txtMobNo")
        Session.Remove("txtEmpExt")
        Session.Remove("txtEmpFax")
        Session.Remove("txtEmpEmail")
        Session.Remove("txtEmpOther1")
        Session.Remove("txtEmpOther2")
        Session.Remove("ddEmpManager")
        Session.Remove("ddEmpStatus")
        Session.Remove("ddEmpSecurity")
        Session.Remove("chkEmpBQUser")
        Session.Remove("txtEmpMemo")
        Session.Remove("ddEmpRole")
        Session.Remove("ddSubmitTo")
        'Pay Rates
        Session.Remove("txtEmpBR")
        Session.Remove("txtEmpBROT")
        Session.Remove("txtEmpCR")
        Session.Remove("txtEmpCROT")
        Session.Remove("txtOverHeadMult")
        Session.Remove("ddEmpPayPeriod")
        Session.Remove("txtEmpPayAmt")
        Session.Remove("chkEmpAutoDep")
        Session.Remove("txtEmpAccNo")
        Session.Remove("txtEmpBankRoute")
        'History

        Session.Remove("ddHireMonth")
        Session.Remove("ddHireDay")
        Session.Remove("ddHireYear")
        Session.Remove("ddRaiseMonth")
        Session.Remove("ddRaiseDay")
        Session.Remove("ddRaiseYear")
        Session.Remove("ddReleaseMonth")
        Session.Remove("ddReleaseDay")
        Session.Remove("ddReleaseYear")
        'Pension Tab
        Session.Remove("txtEmpPensPerc")
        Session.Remove("txtEmpPensAmt")
        Session.Remove("txtEmpMedPens")
        Session.Remove("txtEmpMedAmt")
        Session.Remove("txtEmpDentalPens")
        Session.Remove("txtEmpDentalAmt")
        Session.Remove("txtEmpVisionPerc")
        Session.Remove("txtEmpVisionAmt")
        Session.Remove("txtEmpDeferPerc")
        Session.Remove("txtEmpDeferAmt")
        Session.Remove("txtEmpCafPerc")
        Session.Remove("txtEmpCafAmt")
        Session.Remove("txtEmpDedAmt1Perc")
        Session.Remove("txtEmpDedAmt1Amt")
        Session.Remove("txtEmpDedAmt2Perc")
        Session.Remove("txtEmpDedAmt2Amt")

        'Tax Tab

        Session.Remove("txtEmpFedStatus")
        Session.Remove("txtEmpFedAllow")
        Session.Remove("txtEmpFedExtra")
        Session.Remove("chkEmpDeffered")
        Session.Remove("chkEmpFuta")
        Session.Remove("chkEmpIncTax")
        Session.Remove("chkEmpMEdicare")
        Session.Remove("chkEmpSocSec")
        Session.Remove("chkEmpPension")
        Session.Remove("txtEmpStateStatus")
        Session.Remove("txtEmpStateAllow")
        Session.Remove("txtEmpStateExtra")
        Session.Remove("txtEmpStateDI")
        Session.Remove("txtStateUnemp")
        Session.Remove("txtEmpStateW2")
        Session.Remove("txtStateWith")
        Session.Remove("txtEmpLocalStatus")
        Session.Remove("txtEmpLocalAllow")
        Session.Remove("txtEmpLocalW2")
        Session.Remove("txtEmpStateDis")
        Session.Remove("txtEmpStateUnemp")
        Session.Remove("txtEmpStateWith")
        Session.Remove("txtEmpStateMisc")
        'Details Tab
        Session.Remove("txtEmpDetFName")
        Session.Remove("txtempRelation")
        Session.Remove("txtEmpPh")
        'Availability Tab
        Session.Remove("txtEmpVacc")
        Session.Remove("txtEmpHol")
        Session.Remove("txtEmpSick")
        Session.Remove("txtEmpOthHour1")
        Session.Remove("txtEmpOthHour2")
        Session.Remove("txtEmpPerDay")
        Session.Remove("txtEmpPerWeek")
        Session.Remove("chkEmpAutoOvertime")
        'Reminder Tab
        Session.Remove("chkEmpDate")
        Session.Remove("ddRemindMonth")
        Session.Remove("ddRemindDay")
        Session.Remove("ddRemindYear")
        Session.Remove("ddNxtRemindMonth")
        Session.Remove("ddNxtRemindDay")
        Session.Remove("ddNxtRemindYearh")
        Session.Remove("chkEmpRemind")
        Session.Remove("txtEmpRemindMess")
        ' Vendor Tab
        Session.Remove("txtEmpOther3")
        Session.Remove("txtEmpOther4")
        'Report
        Session.Remove("txtEmpOther5")
        'OverFlow
        Session.Remove("EmpMode")

        Session.Remove("txtCTHrs")
        Session.Remove("ddCTFreq")

        ' Custom labels 1 to 12 are removed, but gs_Employee_CusLabels_0 is kept, because other
        ' pages such as the expense log read it for their captions.
        Session.Remove("gs_Employee_CusLabels_1")
        Session.Remove("gs_Employee_CusLabels_2")
        Session.Remove("gs_Employee_CusLabels_3")
        Session.Remove("gs_Employee_CusLabels_4")
        Session.Remove("gs_Employee_CusLabels_5")
        Session.Remove("gs_Employee_CusLabels_6")
        Session.Remove("gs_Employee_CusLabels_7")
        Session.Remove("gs_Employee_CusLabels_8")
        Session.Remove("gs_Employee_CusLabels_9")
        Session.Remove("gs_Employee_CusLabels_10")
        Session.Remove("gs_Employee_CusLabels_11")
        Session.Remove("gs_Employee_CusLabels_12")

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_CancelCP()
    End Sub
    Private Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_CancelCP()
    End Sub
    ''' <summary>
    ''' Resets the form to an empty new-record state. Buttons follow the user's AllowAddNew_Emp,
    ''' AllowGroupToUse_Emp and AllowUpdate_Emp session rights, and the grid goes back to its first
    ''' page with no row selected.
    ''' </summary>
    Public Sub fp_CancelCP()
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdClone.Enabled = Session("AllowAddNew_Emp")
        lnkClone.Enabled = Session("AllowAddNew_Emp")
        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        cmdNew.Enabled = Session("AllowAddNew_Emp")
        lnkNew.Enabled = Session("AllowAddNew_Emp")
        cmdUpdate.Enabled = Session("AllowUpdate_Emp")
        lnkUpdate.Enabled = Session("AllowUpdate_Emp")
        lnkSave.Enabled = Session("AllowAddNew_Emp")
        cmdSave.Enabled = Session("AllowAddNew_Emp")
        ' These later lines leave Update disabled whatever AllowUpdate_Emp holds, because no
        ' record is selected after a reset.
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False

        fp_PopulateEmpGrid(0)
        gridEmp.SelectedIndex = -1
        ' Called with True, False and "" as in the other reset paths, which leaves the fields
        ' empty for a new entry.
        fp_ProcessSessionVariables(True, False, "")

        ' EmpMode "New" together with an empty txtEmpID marks the form as holding an unsaved
        ' record rather than an existing one.
        Session("EmpMode") = "New"
        Session("txtEmpID") = ""
        ' The standard week and day hours come from stored settings, with "0" when no setting
        ' exists, so a new employee starts with the company defaults.
        txtEmpPerWeek.Text = gf_GetSettings(Session("cnGlobal"), "FRMEMP_STDWEEKHRS", "0", False, "")
        txtEmpPerDay.Text = gf_GetSettings(Session("cnGlobal"), "FRMEMP_STDDAYHRS", "0", False, "")


    End Sub

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_ClickNew()
    End Sub
    Private Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_ClickNew()
        cmdNew.Enabled = False
        lnkNew.Enabled = False
    End Sub


    Private Sub fp_ClickNew()
        ' Resets through fp_CancelCP first, then turns on the buttons a new entry needs: Save and
        ' Cancel on, Update off.
        fp_CancelCP()
        fsLastNSS = ""
        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")
        cmdSave.Enabled = True
        lnkSave.Enabled = True
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        fp_ProcessSessionVariables(True, False, "")
        Session("EmpMode") = "New"
        Session("txtEmpID") = ""
        ' Only a new record can have its ID typed. Update and a successful Save lock the box
        ' again, so an existing record's key cannot be changed.
        txtEmpID.Enabled = True
        txtEmpID.BackColor = System.Drawing.Color.White
        fp_chkMask()
        fp_chkMaskMob()
        txtEmpID.Focus()
        txtEmpPerWeek.Text = gf_GetSettings(Session("cnGlobal"), "FRMEMP_STDWEEKHRS", "0", False, "")
        txtEmpPerDay.Text = gf_GetSettings(Session("cnGlobal"), "FRMEMP_STDDAYHRS", "0", False, "")

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        ' The delete path reads the ID from session, so the ID in the text box is copied there
        ' first.
        Session("txtEmpID") = txtEmpID.Text
        fp_DeleteCP()
    End Sub
    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteCP()
    End Sub


    ''' <summary>
    ''' Deletes an employee and its linked web login, security and group rows. It stops early if the
    ''' employee is still assigned as a client or project manager, or if the main delete does not
    ''' return 0.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim lintRetVal As Short = 0

        Try

            ' A False result means the employee is still referenced as a manager. The alert is
            ' already registered, and the Finally block still resets the form.
            If Not lf_IsEmpManager(Session("txtEmpID")) Then Exit Sub

            lintRetVal = gf_DeleteRecord(Session("txtEmpID"), "EmployeeID", "Employee", Session("gs_DataProvider"), Session("cnGlobal"))
            ' A return of 0 is the only value that continues. The grid is reloaded on its current
            ' page before the dependent rows are removed.
            If lintRetVal = 0 Then
                fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
                gridEmp.SelectedIndex = -1
            Else
                Exit Sub
            End If

            ' The web login row is matched on both EmployeeID and the session's ProdCode through
            ' parameters, so only the login for this product is removed.
            Dim cmdLocal As New OleDb.OleDbCommand("Delete from WebUsers Where EmployeeID = ? AND Misc1 = ?", Session("cnGlobal"))
            cmdLocal.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID").Trim)
            cmdLocal.Parameters.AddWithValue("@Misc1", Session("ProdCode").Trim)
            cmdLocal.ExecuteNonQuery()
            ' Only the result of the last delete is kept, so a failure in the security-table
            ' delete is not seen here.
            lintRetVal = gf_DeleteRecord(Session("txtEmpID"), "EmployeeID", "SecurityTable", Session("gs_DataProvider"), Session("cnGlobal"))
            lintRetVal = gf_DeleteRecord(Session("txtEmpID"), "EmployeeID", "EmployeeGroupDetail", Session("gs_DataProvider"), Session("cnGlobal"))

            If lintRetVal = 0 Then
            End If
            ' Event logging has its own handler, so a logging failure does not raise the alert
            ' about an incomplete delete.
            Try
                WriteToEventLogFile(Session("gs_UserID").ToString(), "Employee", "Delete", txtEmpID.Text.Trim() & " ")
            Catch ex As Exception
            End Try


        Catch ex As Exception
            ' An error after the Employee row is gone can leave the dependent rows in place, and
            ' this message is all the user sees.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('The employee record could not be deleted completely.'); </script>")
        Finally
            lintRetVal = 0
            ' Finally runs on every exit, including the early Exit Sub paths, so the form always
            ' ends in the reset new-record state.
            fp_CancelCP()

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the ID appears in neither Client.EmployeeID nor Project.EmployeeID,
    ''' meaning deletion may go ahead. Client is checked first, and only the first match gets an
    ''' alert.
    ''' </summary>
    Private Function lf_IsEmpManager(ByVal strID As String) As Boolean
        Dim strSql As String
        Dim strRetval As String

        ' Single quotes are doubled before the ID goes into the SQL text. For example, O'Hara
        ' becomes 'O''Hara'.
        strSql = "SELECT EmployeeID FROM Client WHERE EmployeeID = '" & Replace(strID, "'", "''") & "';"
        strRetval = gf_ExecuteQueryScalar(strSql, Session("cnGlobal"))
        ' An empty scalar result means no row matched.
        If strRetval <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('The Employee is currently assigned as Client Manager :It is recommended that you make this employee as Inactive instead of deleting the record.'); </script>")
            lf_IsEmpManager = False
            Exit Function
        End If
        strSql = "SELECT EmployeeID FROM Project WHERE EmployeeID = '" & Replace(strID, "'", "''") & "';"
        strRetval = gf_ExecuteQueryScalar(strSql, Session("cnGlobal"))
        If strRetval <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('The Employee is currently assigned as Project Manager :It is recommended that you make this employee as Inactive instead of deleting the record.'); </script>")
            lf_IsEmpManager = False
            Exit Function
        End If

        lf_IsEmpManager = True
    End Function

    Private Sub cmdClone_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClone.Click
        ' Clearing EmpMode before redirecting keeps the clone page from seeing a New or Edit state
        ' left by this form.
        Session("EmpMode") = ""
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("EmployeeClone.aspx")
    End Sub
    Private Sub lnkClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClone.Click
        Session("EmpMode") = ""
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("EmployeeClone.aspx")
    End Sub


    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        ' The page index returns to 0 before the page size changes, because the old index can be
        ' past the last page of the larger size. For example, page 5 of 10 rows does not exist at
        ' 50 rows per page when there are 120 rows.
        gridEmp.CurrentPageIndex = 0
        gridEmp.PageSize = ddRows.SelectedValue
        fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
        fp_ProcessSessionVariables(True, False, "")
    End Sub

    ''' <summary>
    ''' Filters active employees on whichever column the grid is sorted by. It counts matches first,
    ''' then loads the first page and stores the full query for paging and sorting.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        Dim lstrSQL As String
        Dim lintTotCount As Integer
        Dim lcmdCount As OleDb.OleDbCommand

        ' EmployeeID is the default search column when no sort has been chosen yet.
        If Session("EmpSortField") = "" Then
            Session("EmpSortField") = "EmployeeID"
        End If

        If Session("EmpSortField") = "" Then
            Session("EmpSortField") = "EmployeeID"
        End If
        Session("EmpMode") = ""

        ' A single "[" or "'" typed on its own counts as an empty search and shows all records.
        If txtFind.Text = "[" Or txtFind.Text = "'" Then txtFind.Text = ""


        If txtFind.Text <> "" Then
            ' Builds a contains-match on the sort column. For example, sort field EmpLName with
            ' text Mac gives " AND (EmpLName Like '%Mac%') ".
            Session("fs_EmpWhere") = " AND (" & Session("EmpSortField") & " Like '%" & Replace(txtFind.Text, "'", "''") & "%') "

        Else
            Session("fs_EmpWhere") = ""
        End If

        ' The count query always includes Status = 'Active' and then appends the same WHERE
        ' fragment that the grid query uses.
        lstrSQL = "SELECT COUNT(*) FROM Employee where Status = 'Active'" & Session("fs_EmpWhere")

        lcmdCount = New OleDb.OleDbCommand(lstrSQL, Session("cnGlobal"))

        Try

            If IsDBNull(lcmdCount.ExecuteScalar) = False Then
                lintTotCount = lcmdCount.ExecuteScalar
                ' With no matches, the grid is reloaded without the search filter and the box is
                ' cleared, so the user sees all records and not an empty grid.
                If lintTotCount = 0 Then
                    lcmdCount.Dispose()
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
                    Session("fs_EmpsSQL") = Session("fs_EmpSelect") & Session("fs_EmpOrderBy") & ";"

                    gridEmp.CurrentPageIndex = 0
                    dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_EmpsSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)
                    BindGrid(gridEmp, dt)
                    gridEmp.SelectedIndex = -1
                    txtFind.Text = ""
                    Exit Sub
                Else

                    ' VirtualItemCount lets the grid compute its page count from the total, while
                    ' gf_GetDataTable fetches only one page of rows.
                    gridEmp.VirtualItemCount = lintTotCount
                    Session("fs_EmpsSQL") = Session("fs_EmpSelect") & Session("fs_EmpWhere") & Session("fs_EmpOrderBy") & ";"

                    gridEmp.CurrentPageIndex = 0
                    dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_EmpsSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)
                    BindGrid(gridEmp, dt)
                    gridEmp.SelectedIndex = -1
                End If
            Else
                ' A null count leaves the grid contents unchanged. The total is set to 1 so the
                ' pager still renders a single page.
                lintTotCount = 1
                gridEmp.VirtualItemCount = lintTotCount
                gridEmp.SelectedIndex = -1
                Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
            End If

            lcmdCount.Dispose()
            lcmdCount = Nothing
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('The search could not be completed.'); </script>")
        End Try

    End Sub

    Private Sub gridEmp_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridEmp.PageIndexChanged
        gridEmp.CurrentPageIndex = e.NewPageIndex
        Session("emp_PageNumber") = e.NewPageIndex
        ' Paging reuses the query stored in fs_EmpsSQL, so the current search filter and sort
        ' order carry over to each page.
        dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_EmpsSQL"), e.NewPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
        BindGrid(gridEmp, dt)
        gridEmp.SelectedIndex = -1
        fp_ProcessSessionVariables(True, False, "")
    End Sub

    ''' <summary>
    ''' Clicking a column header toggles its order. For example, the first click on EmpLName gives
    ''' "EmpLName ASC", a second click gives "EmpLName DESC", and clicking another column starts
    ''' that column at ASC.
    ''' </summary>
    Private Sub gridEmp_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridEmp.SortCommand
        Dim lstrSortExpr As String


        If Session("fs_EmpLastSortField") = e.SortExpression.ToString() Then
            If Session("fs_EmpLastSortOrder") = "ASC" Then
                lstrSortExpr = e.SortExpression.ToString() & " DESC"
                Session("fs_EmpLastSortOrder") = "DESC"
            Else
                lstrSortExpr = e.SortExpression.ToString() & " ASC"
                Session("fs_EmpLastSortOrder") = "ASC"
            End If
        Else
            lstrSortExpr = e.SortExpression.ToString() & " ASC"
            Session("fs_EmpLastSortOrder") = "ASC"
        End If
        Session("EmpSortField") = e.SortExpression.ToString()

        ' The Find button's caption names the column the search will use, since the search filters
        ' on the current sort field. Unlisted fields show "Find ID".
        Select Case Session("EmpSortField")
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
        

        ' The ORDER BY is kept in session, so paging and Find reuse it.
        Session("fs_EmpOrderBy") = " ORDER BY " & lstrSortExpr

        ' The WHERE fragment is rebuilt for the new sort column, so existing search text now
        ' matches against that column.
        If txtFind.Text <> "" Then
            Session("fs_EmpWhere") = " AND (" & Session("EmpSortField") & " Like '%" & Replace(txtFind.Text, "'", "''") & "%') "
        Else
            Session("fs_EmpWhere") = ""
        End If

        Session("fs_EmpsSQL") = Session("fs_EmpSelect") & Session("fs_EmpWhere") & Session("fs_EmpOrderBy") & ";"
        dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_EmpsSQL"), gridEmp.CurrentPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
        BindGrid(gridEmp, dt)

        ' This is stored only after the query runs, so the toggle test above compares the click
        ' against the previous sort.
        Session("fs_EmpLastSortField") = e.SortExpression.ToString()
        gridEmp.SelectedIndex = -1
        ' The sort is saved as a per-user setting keyed by the upper-cased user ID.
        gf_WriteSettings(Session("cnGlobal"), "EMP_GRID_SORTFLD", lstrSortExpr, True, Session("gs_UserID").ToUpper)
        ' Sorting leaves the ID box locked, whatever mode the form was in.
        txtEmpID.Enabled = False

    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        gp_OpenReport("Employee Master File(Details)", Session, Page, True, False)
    End Sub
    Private Sub lnkPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Employee Master File(Details)", Session, Page, True, False)
    End Sub

    ''' <summary>
    ''' Help only clears EmpMode. It does no other work on the server.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click
        Session("EmpMode") = ""
    End Sub
    Private Sub lnkHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkHelp.Click
        Session("EmpMode") = ""
    End Sub

    ''' <summary>
    ''' On a successful save the grid stays on its page and the ID is locked. On failure the grid
    ''' returns to page 0 with nothing selected.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click

        Session("txtEmpID") = txtEmpID.Text
        If fp_SaveRecord() = True Then
            fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
            txtEmpID.Enabled = False
        Else
            fp_PopulateEmpGrid(0)
            gridEmp.SelectedIndex = -1
        End If
        
        ' New is enabled again per AllowAddNew_Emp, which undoes the disable done by the New link.
        cmdNew.Enabled = Session("AllowAddNew_Emp")
        lnkNew.Enabled = Session("AllowAddNew_Emp")

    End Sub

    ''' <summary>
    ''' Changing the status filter resets the form and starts the grid at its first page, since the
    ''' old page may not exist in the new result set.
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

    Protected Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        Session("txtEmpID") = txtEmpID.Text
        fp_GeneralUpdate()
        txtEmpID.Enabled = False
        ' The gray background shows that the ID is read-only for the record that was just updated.
        txtEmpID.BackColor = System.Drawing.Color.LightGray
        cmdSave.Enabled = False
        lnkSave.Enabled = False
    End Sub

End Class
