Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports System.DateTime
Imports System.Web.Mail


Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Cancels the current edit and then starts a blank entry. fp_CancelCP switches Clone and Group
    ''' off, so the lines after it switch them back on according to the user's session permissions.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_CancelCP()
        fp_ClickNew()
        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")

        ' This startup script is registered after fp_CancelCP's "Group Cancel" script, which
        ' always disables cmdGroup. Startup scripts are emitted in the order they are registered,
        ' so this one runs later and sets the final client-side state of the button.
        If Session("AllowGroupToUse_Proj") = True Then
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Button", "<script language=Javascript> document.getElementById('cmdGroup').disabled = false; </script>")
        Else
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Button", "<script language=Javascript> document.getElementById('cmdGroup').disabled = true; </script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")
    End Sub

    ''' <summary>
    ''' Returns the page to its browse state. Edit and delete commands are disabled, New and Save
    ''' follow the AllowAddNew_Proj permission, the grid is reloaded at page 0 with no selection,
    ''' and the computed totals are replaced by placeholder text.
    ''' </summary>
    Public Sub fp_CancelCP()
        btnGeneral.Visible = True
        btnBilling.Visible = True
        btnAccount.Visible = True
        btnOptions.Visible = True
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdClone.Enabled = False
        lnkClone.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        ' cmdGroup is disabled twice: once in the browser through script and once on the server
        ' through Enabled. Callers that re-enable it must change both, as cmdCancel_Click and
        ' lnkCancel_Click do.
        Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Cancel", "<script language=Javascript> document.getElementById('cmdGroup').disabled = true; </script>")
        cmdGroup.Enabled = False
        lnkGroup.Enabled = False

        ' The session value is converted implicitly to Boolean. A missing (Nothing) entry converts
        ' to False, which leaves these commands disabled.
        cmdNew.Enabled = Session("AllowAddNew_Proj")
        lnkNew.Enabled = Session("AllowAddNew_Proj")
        cmdSave.Enabled = Session("AllowAddNew_Proj")
        lnkSave.Enabled = Session("AllowAddNew_Proj")
        gridProject.Enabled = True

        fp_PopulateProjectGrid(0)
        gridProject.SelectedIndex = -1
        fp_ProcessControlData(True, False, "")
        Session("ProjectMode") = ""
        txtCode.BackColor = System.Drawing.Color.White
        txtPhase.BackColor = System.Drawing.Color.White
        txtClientAjax.BackColor = System.Drawing.Color.White
        txtMangr.BackColor = System.Drawing.Color.White
        txtName.BackColor = System.Drawing.Color.White

        ' Each figure shows the text "Refresh" instead of a stale value from the previous project.
        ' Real amounts appear only after the user asks for them again.
        lblNetLaborCost.Text = "Refresh"
        lblExtraLaborCost.Text = "Refresh"
        lblTotLbrCostAmt.Text = "Refresh"
        lblNetLaborBillAmt.Text = "Refresh"
        lblExtraLaborAmt.Text = "Refresh"
        lblTotLbrBillAmt.Text = "Refresh"
        lblNonReimbExpCost.Text = "Refresh"
        lblReimbExpCost.Text = "Refresh"
        lblTotExpCostAmt.Text = "Refresh"
        lblTotalCost.Text = "Refresh"
        lblTotExpBillAmt.Text = "Refresh"
        lblTotAmtBillable.Text = "Refresh"
        lblTotAmtBilled.Text = "Refresh"
        LblTotalAHours.Text = "Refresh"
        LblTotalBHours.Text = "Refresh"
        lblTotAmtPaid.Text = "Refresh"
        lblRetainerPaid.Text = "Refresh"
        lblTotalAmtOwed.Text = "Refresh"
        lblCliRetainerAvl.Text = "Refresh"
        lblProjRetainerAvl.Text = "Refresh"
        lblRetUsed.Text = "Refresh"
        lblEarnedValue.Text = "Refresh"
        lblEarnedValuePercent.Text = "Refresh"
        lblServiceAmtBilledToDt.Text = "Refresh"
        lblExpenseAmtBilledToDt.Text = "Refresh"
        lblBillAmt.Text = "Refresh"
        lblGrossBilled.Text = "Refresh"
        txtpnl.Text = 1

    End Sub

    ''' <summary>
    ''' Deletes the project only if four checks pass: no time entries, no expense log rows, no
    ''' transactions and no phase children. Each failed check shows an alert, clears ProjectMode and
    ''' returns. Because those returns are inside the Try, the Finally block still disposes the
    ''' command.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim iReturn As Short
        iReturn = 0
        Dim sMsg As String

        ' OleDb uses positional "?" placeholders, so the single parameter added below fills this
        ' one marker.
        Dim sSQL As String = "SELECT TimeEntry.ProjectID"
        sSQL = sSQL & " FROM TimeEntry"
        sSQL = sSQL & " WHERE TimeEntry.ProjectID = ?;"

        Dim oCmd As OleDbCommand
        oCmd = New OleDbCommand(sSQL, Session("cnGlobal"))
        oCmd.Parameters.AddWithValue("?", Trim(Session("ProjectID")))
        Try
            ' ExecuteScalar returns the first column of the first matching row, or Nothing when no
            ' row matches. VB compares Nothing as an empty string, so only an existing row blocks
            ' the delete.
            If (oCmd.ExecuteScalar <> "") Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because possible time entries, expense entries or Invoices are associated with this project. It is recommended to delete the associated data first.'); </script>")
                Session("ProjectMode") = ""
                Exit Sub
            End If

            oCmd.Dispose()
            sSQL = "SELECT ExpenseLog.ProjectID"
            sSQL = sSQL & " FROM ExpenseLog"
            sSQL = sSQL & " WHERE ExpenseLog.ProjectID = ?;"
            oCmd = New OleDbCommand(sSQL, Session("cnGlobal"))
            oCmd.Parameters.AddWithValue("?", Trim(Session("ProjectID")))
            If (oCmd.ExecuteScalar <> "") Then
                ' All three alerts use the same key under the same type. ClientScript keeps only
                ' the first block registered for a key, but each path exits right after
                ' registering, so only one alert is ever emitted.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because possible Expense entries or entries or Invoices are associated with this" & Session("gs_Project_CusLabels_0") & ". It is recommended to use the Archive module or delete the associated data first.'); </script>")
                Session("ProjectMode") = ""
                Exit Sub
            End If

            oCmd.Dispose()
            sSQL = "SELECT TransactionTable.ProjectID"
            sSQL = sSQL & " FROM TransactionTable"
            sSQL = sSQL & " WHERE TransactionTable.ProjectID = ?;"
            oCmd = New OleDbCommand(sSQL, Session("cnGlobal"))
            oCmd.Parameters.AddWithValue("?", Trim(Session("ProjectID")))
            If (oCmd.ExecuteScalar <> "") Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because possible Expense entries or entries or Invoices are associated with this " & Session("gs_Project_CusLabels_0") & ".It is recommended to use the Archive module or delete the associated Transactions first.'); </script>")
                Session("ProjectMode") = ""
                Exit Sub
            End If

            oCmd.Dispose()
            ' This check counts rather than fetching a row. For example, a project with two child
            ' rows marked ProjectIsPhase = -1 returns 2 and stops the delete.
            sSQL = "SELECT Count(ProjectID) FROM Project WHERE ParentProjectID = ? AND ProjectIsPhase = -1;"
            oCmd = New OleDbCommand(sSQL, Session("cnGlobal"))
            oCmd.Parameters.AddWithValue("?", Trim(Session("ProjectID")))
            If (oCmd.ExecuteScalar > 0) Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because It is recommended to first delete the phases for this " & Session("gs_Project_CusLabels_0") & ".'); </script>")
                Session("ProjectMode") = ""
                Exit Sub
            End If


            oCmd.Dispose()

            ' The ProjectGroupDetail rows are deleted only when the Project delete returned 0, and
            ' the grid is refreshed only when both calls returned 0.
            iReturn = gf_DeleteRecord(Session("ProjectID"), "ProjectID", "Project", Session("gs_DataProvider"), CType(Session("cnGlobal"), OleDbConnection))
            If iReturn = 0 Then
                iReturn = gf_DeleteRecord(Session("ProjectID"), "ProjectID", "ProjectGroupDetail", Session("gs_DataProvider"), CType(Session("cnGlobal"), OleDbConnection))
            End If

            If iReturn = 0 Then
                fp_PopulateProjectGrid(0)
                gridProject.SelectedIndex = -1
            End If

            ' Runs whatever gf_DeleteRecord returned, so the page always returns to browse state
            ' after a delete attempt.
            fp_CancelCP()
            Try
                ' Errors from writing the event log are swallowed, so a logging failure is never
                ' reported as a failed delete.
                mdlGProc.WriteToEventLogFile(Session("gs_UserID").ToString, "Project", "Delete", lblID.Text.Trim & " ")

            Catch ex As Exception

            End Try
            Exit Sub

        Catch ex As Exception
            ' Any exception from the checks or the deletes ends up here with one generic message.
            ' The specific messages above are shown only for the expected blocking cases.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: The record could not be deleted.'); </script>")
            Session("ProjectMode") = ""
            Exit Sub
        Finally
            If oCmd IsNot Nothing Then oCmd.Dispose()
            oCmd = Nothing
            iReturn = 0
            sSQL = Nothing
            sMsg = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Takes the project ID from the displayed label before deleting. lnkDelete_Click below deletes
    ''' whatever Session("ProjectID") already holds.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        Session("ProjectID") = lblID.Text
        fp_DeleteCP()
    End Sub
    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteCP()
    End Sub
    ''' <summary>
    ''' Changing the page size changes the number of pages. The index is reset to 0 before the
    ''' reload so that an old page index cannot point past the new last page.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        gridProject.CurrentPageIndex = 0
        cmbContact2.Items.Clear()
        fp_PopulateProjectGrid(gridProject.CurrentPageIndex)

        fp_ProcessControlData(True, False, "")
        Session("ProjectMode") = ""
    End Sub

    ''' <summary>
    ''' Stops the whole response with a message when no active employees or no active clients exist.
    ''' A NULL Status counts as active. Response.End ends the request, which is why the command is
    ''' disposed just before it.
    ''' </summary>
    Private Sub ff_Emp_Cli_Exists()
        Dim sSQL As String
        Dim oCmd As OleDbCommand

        sSQL = "SELECT COUNT(EmployeeID) FROM Employee WHERE Status Is NULL OR Status='Active';"
        oCmd = New OleDbCommand(sSQL, Session("cnGlobal"))
        ' VB's Or evaluates both operands, so ExecuteScalar runs twice for each check here.
        If IsDBNull(oCmd.ExecuteScalar) Or (oCmd.ExecuteScalar < 1) Then
            Response.Write("<P><P><B><CENTER><FONT Face= 'Arial' color ='Blue'>There are no Employees in your BillQuick data file.</B></FONT><br><P><P>If Employee(s) exist then make sure at least one Employee is having Status: Active prior to using Webi Project<BR> <P><A href ='wbfrmMain.aspx'>Try Again</A></CENTER>")
            oCmd.Dispose()
            Response.End()
        End If


        sSQL = "SELECT COUNT(ClientID) FROM Client WHERE Status IS Null OR Status='Active';"
        ' Reuses the same command object by changing only its text. It has not been disposed on
        ' this path, because the first check passed.
        oCmd.CommandText = sSQL
        If IsDBNull(oCmd.ExecuteScalar) Or (oCmd.ExecuteScalar < 1) Then
            Response.Write("<P><P><B><CENTER><FONT Face= 'Arial' color ='Blue'>There are no Clients in your BillQuick data file.</B></FONT><br><P><P>If Client(s) exist then make sure at least one Client is having Status: Active prior to using Webi Project<BR> <P><A href ='wbfrmMain.aspx'>Try Again</A></CENTER>")
            oCmd.Dispose()
            Response.End()
        End If
        oCmd.Dispose()

    End Sub
    ''' <summary>
    ''' Starts a new entry and disables New, so it cannot be started again while that entry is open.
    ''' </summary>
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_ClickNew()
        cmdNew.Enabled = False
        lnkNew.Enabled = False

    End Sub

    ''' <summary>
    ''' Does the same as cmdCancel_Click for the text-link version of the Cancel command. It
    ''' registers its script under a different key, "Group Link".
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click

        fp_CancelCP()
        fp_ClickNew()
        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")
        If Session("AllowGroupToUse_Proj") = True Then
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Link", "<script language=Javascript> document.getElementById('cmdGroup').disabled = false; </script>")
        Else
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Link", "<script language=Javascript> document.getElementById('cmdGroup').disabled = true; </script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")

    End Sub
#Region " Drop down Events "
    ''' <summary>
    ''' Builds a LIKE filter on the current sort column and stores it in Session("fs_ProjectWhere").
    ''' The rows are counted first, and the first page of results is loaded into the grid. If
    ''' nothing matches, the grid falls back to the unfiltered list.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFind.Click
        Dim sSQL As String
        If Session("ProjectSortField") = "" Then
            Session("ProjectSortField") = "ProjectID"
        End If
        Session("ProjectMode") = ""

        If Not txtFind.Text = "" Then
            ' Single quotes are doubled so the search text stays inside the SQL literal. For
            ' example, O'Neil with sort field ProjectID gives WHERE (ProjectID Like '%O''Neil%').
            Session("fs_ProjectWhere") = " WHERE (" & Session("ProjectSortField") & " Like '%" & txtFind.Text.Replace("'", "''") & "%') "
        Else
            Session("fs_ProjectWhere") = ""
        End If


        Dim oCmd As OleDbCommand
        oCmd = New OleDbCommand("SELECT COUNT(*) FROM Project " & Session("fs_ProjectWhere"), Session("cnGlobal"))
        Try
            Dim iHold As Integer
            If Not IsDBNull(oCmd.ExecuteScalar) Then
                iHold = oCmd.ExecuteScalar
                ' With zero matches, the query is rebuilt without the WHERE clause, and the search
                ' box and the stored filter are cleared. The user then sees the full list again.
                If iHold = 0 Then
                    oCmd.Dispose()
                    Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please search again for an item in Code:Sub format. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
                    Session("pfs_sSQL") = Session("pfs_Select") & Session("pfs_OrderBy") & ";"
                    gridProject.CurrentPageIndex = 0
                    dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("pfs_sSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)
                    BindGrid(gridProject, dt)

                    gridProject.SelectedIndex = -1
                    txtFind.Text = ""
                    Session("fs_ProjectWhere") = ""
                    Exit Sub

                Else
                    ' VirtualItemCount tells the DataGrid how many rows the whole filtered result
                    ' has, so its pager can show every page while only one page of rows is bound.
                    gridProject.VirtualItemCount = iHold

                End If
                ' The final statement is formed in the order select, filter, order by and then
                ' ";". The same pieces are stored in Session for later reloads of the grid.
                Session("pfs_sSQL") = Session("pfs_Select") & Session("fs_ProjectWhere") & Session("pfs_OrderBy") & ";"

                gridProject.CurrentPageIndex = 0
                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("pfs_sSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)

                BindGrid(gridProject, dt)
                gridProject.SelectedIndex = -1
            Else
                ' A DBNull count is treated like a failed search. VirtualItemCount is set to 1 and
                ' the grid is not reloaded.
                iHold = 1
                gridProject.VirtualItemCount = iHold
                gridProject.SelectedIndex = -1
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")

            End If
            oCmd.Dispose()
            oCmd = Nothing
        Catch ex As Exception
            ' Any database error during the count or the reload shows only this message. The
            ' filter already stored in Session("fs_ProjectWhere") stays in place.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: The search could not be completed.'); </script>")
        End Try
    End Sub
#End Region


End Class
