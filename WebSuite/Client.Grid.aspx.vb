' Loads, pages, sorts and selects rows of the Client data grid, and drives the toolbar state for
' the client form around them. fp_PopulateClientGrid builds the count and select SQL, optionally
' joining through Project and EmployeeControl so that restricted users see only their clients. It
' stores the pieces in session keys (fs_ClieSelect, fs_ClieOrderBy, fs_CliesSQL, fs_ClieWhere).
' The paging and sort handlers then rebuild or reuse those keys. Selection, New, Cancel and Delete
' switch the command buttons and their link twins between browse, edit and new states, mostly by
' copying the session permission flags into Enabled.
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Partial Public Class Client
    Inherits System.Web.UI.Page

#Region " Global Declarations "

#End Region

#Region "Datagrid Functions"

    ''' <summary>
    ''' Rebuilds the grid from the database. It counts the matching rows for the pager, builds the
    ''' select text, appends the saved or default ORDER BY, and hands the result to gf_GetDataTable
    ''' for one page. Any exception is reduced to a generic browser alert. A PageNumber of 0 resets
    ''' the grid to its first page.
    ''' </summary>
    Sub fp_PopulateClientGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal NotAllRows As Boolean = False)
        Dim ds As DataSet = New DataSet
        Dim cmdTmp As OleDb.OleDbCommand
        Dim sCountSQL As String
        Dim sSQLCmd As String
        Dim iRecordCount As Integer

        Try

            If PageNumber = 0 Then
                gridClient.CurrentPageIndex = 0
            Else
                gridClient.CurrentPageIndex = PageNumber
            End If
            ' The page size comes from the rows dropdown, so the pager and the fetched page agree
            ' on how many rows a page holds.
            gridClient.PageSize = ddRows.SelectedValue

            'Check to determine whether All or Active Clients are to be displayed
            If chk_Status.Checked = True Then
                sCountSQL = "SELECT COUNT(*) FROM Client "
                ' The employee filter applies only when all three hold: skip control is off,
                ' security is on, and the user is not SUPERVISOR (compared in upper case).
                ' DISTINCT on ClientID keeps a client with several controlled projects from being
                ' counted more than once.
                If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True _
                        And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    sCountSQL += "INNER JOIN (SELECT DISTINCT CLIENTID FROM Project INNER JOIN "
                    sCountSQL += "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    ' Single quotes in the user ID are doubled so the value stays inside the SQL
                    ' string literal.
                    sCountSQL += "EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID"), "'", "''") & "') EC2 "
                    sCountSQL += "ON Project.ProjectID = EC2.ControlID) EC "
                    sCountSQL += "ON Client.ClientID = EC.ClientID "
                End If
                ' With the checkbox ticked, only Active clients are counted. Otherwise the count
                ' has no WHERE clause.
                sCountSQL += " WHERE Status='Active';"
            Else
                sCountSQL = "SELECT COUNT(*) FROM Client "
                If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True _
                        And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    sCountSQL += "INNER JOIN (SELECT DISTINCT CLIENTID FROM Project INNER JOIN "
                    sCountSQL += "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    sCountSQL += "EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID"), "'", "''") & "') EC2 "
                    sCountSQL += "ON Project.ProjectID = EC2.ControlID) EC "
                    sCountSQL += "ON Client.ClientID = EC.ClientID "
                End If
            End If
            cmdTmp = New OleDb.OleDbCommand(sCountSQL, Session("cnGlobal"))
            ' A DBNull count is treated as one row, which keeps the grid visible.
            If IsDBNull(cmdTmp.ExecuteScalar) = False Then
                iRecordCount = cmdTmp.ExecuteScalar
            Else
                iRecordCount = 1
            End If
            cmdTmp.Dispose()
            ' VirtualItemCount lets the DataGrid pager work out the page count without loading
            ' every row. For example, 53 rows at 25 per page give 3 pages.
            gridClient.VirtualItemCount = iRecordCount
            If iRecordCount > 0 Then
                gridClient.Visible = True
            Else
                gridClient.Visible = False
            End If

            'Check to determine whether All or Active Clients are to be displayed
            If chk_Status.Checked = True Then
                ' This select must carry the same joins and status filter as the count above, or
                ' the pager total and the rows shown will disagree.
                sSQLCmd = "SELECT Client.ClientID,Client.ClientCompany,Client.ClientFName,Client.ClientLName, Client.Status FROM Client "
                If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True _
                        And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    sSQLCmd += "INNER JOIN (SELECT DISTINCT CLIENTID FROM Project INNER JOIN "
                    sSQLCmd += "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    sSQLCmd += "EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID"), "'", "''") & "') EC2 "
                    sSQLCmd += "ON Project.ProjectID = EC2.ControlID) EC "
                    sSQLCmd += "ON Client.ClientID = EC.ClientID "
                End If
                sSQLCmd += " WHERE Status='Active' "
            Else
                sSQLCmd = "SELECT Client.ClientID,Client.ClientCompany,Client.ClientFName,Client.ClientLName, Client.Status FROM Client "
                If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True _
                        And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    sSQLCmd += "INNER JOIN (SELECT DISTINCT CLIENTID FROM Project INNER JOIN "
                    sSQLCmd += "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    sSQLCmd += "EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID"), "'", "''") & "') EC2 "
                    sSQLCmd += "ON Project.ProjectID = EC2.ControlID) EC "
                    sSQLCmd += "ON Client.ClientID = EC.ClientID "
                End If
            End If

            ' The select without ORDER BY is saved so that the sort handler can attach a new ORDER
            ' BY to it.
            Session("fs_ClieSelect") = sSQLCmd

            Dim sOrderBy As String
            ' A missing session value compares equal to an empty string here, so the grid falls
            ' back to newest LastUpdated first until a sort has been chosen.
            If Session("fs_ClieOrderBy") <> "" Then
                sOrderBy = Session("fs_ClieOrderBy")
            Else
                sOrderBy = " ORDER BY LastUpdated DESC"
            End If
            ' The full statement is kept in session because the page-change handler reruns it
            ' without rebuilding it.
            Session("fs_CliesSQL") = sSQLCmd + sOrderBy + ";"
            ' The two calls differ only in the last argument passed to gf_GetDataTable, which
            ' follows NotAllRows.
            If NotAllRows = True Then
                dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_CliesSQL"), PageNumber, ddRows.SelectedValue, fs_MaxRecords, False)
            Else
                dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_CliesSQL"), PageNumber, ddRows.SelectedValue, fs_MaxRecords, True)
            End If

            BindGrid(gridClient, dt)
        Catch objException As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Grid Error", "<script language=Javascript> alert('The client list could not be loaded.'); </script>")
        Finally
            sCountSQL = Nothing
            sSQLCmd = Nothing
            iRecordCount = Nothing
            ds.Dispose()
            ds = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Cell 5 holds the status text. The match is exact and case-sensitive, so only the literal
    ''' "InActive" is grayed.
    ''' </summary>
    Protected Sub gridClient_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridClient.ItemDataBound
        '*****************************************************************
        '*
        '*  Sub-Routine Name:  gridClient_ItemDataBound
        '*
        '*  Returns:  Nothing
        '*
        '*  Grays out the row if the Client is InActive
        '*****************************************************************


        If e.Item.Cells(5).Text = "InActive" Then
            e.Item.ToolTip = "InActive"
            ' Grays the row's text with RGB components of 128 each.
            e.Item.ForeColor = System.Drawing.Color.FromArgb(0, &H80, &H80, &H80)
        End If

    End Sub

    ''' <summary>
    ''' Moving to another page reruns the saved fs_CliesSQL, so the current sort order carries over.
    ''' The new index is also kept in clie_PageNumber, and the selection is cleared because row
    ''' positions change between pages.
    ''' </summary>
    Private Sub gridClient_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridClient.PageIndexChanged
        Try
            gridClient.CurrentPageIndex = e.NewPageIndex
            Session("clie_PageNumber") = e.NewPageIndex
            dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_CliesSQL"), e.NewPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)

            BindGrid(gridClient, dt)
            gridClient.SelectedIndex = -1
            SetGridEditMode()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A new page size moves page boundaries, so the grid restarts at page 0 before it is
    ''' repopulated. Errors are ignored silently.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        Try
            gridClient.CurrentPageIndex = 0
            gridClient.PageSize = ddRows.SelectedValue

            'Section to Determine Which Grid should be populated 
            fp_PopulateClientGrid(gridClient.CurrentPageIndex)

            gridClient.SelectedIndex = -1
            SetGridEditMode()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the same column twice toggles its direction. For example, ClientLName first sorts
    ''' ASC, then DESC on the next click. Clicking a different column always starts ASC. The chosen
    ''' order is also saved as the user's CLIENT_GRID_SORTFLD setting.
    ''' </summary>
    Private Sub gridClient_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridClient.SortCommand
        Dim strSortOrder As String
        Try
            ' The sort expression is concatenated into ORDER BY, so anything other than letters,
            ' digits and underscores ends the handler before any SQL is built.
            If Not fp_IsColumnName(e.SortExpression.ToString()) Then
                Exit Sub
            End If
            If Session("fs_ClieLastSortField") = e.SortExpression.ToString() Then
                If Session("fs_ClieLastSortOrder") = "ASC" Then
                    strSortOrder = "Client." + e.SortExpression.ToString() + " DESC"
                    Session("fs_ClieLastSortOrder") = "DESC"
                Else
                    strSortOrder = "Client." + e.SortExpression.ToString() + " ASC"
                    Session("fs_ClieLastSortOrder") = "ASC"
                End If
            Else
                strSortOrder = "Client." + e.SortExpression.ToString() + " ASC"
                Session("fs_ClieLastSortOrder") = "ASC"
            End If
            Session("ClieSortField") = "Client." + e.SortExpression.ToString()
            ' The Find button's caption follows the sorted column. Any column not listed falls
            ' back to "Find ID".
            Select Case CStr(Session("ClieSortField"))
                Case "Client.ClientCompany"
                    cmdFind.Text = "Find Company"
                Case "Client.ClientLName"
                    cmdFind.Text = "Find Last Name"
                Case "Client.ClientFName"
                    cmdFind.Text = "Find First Name"
                Case Else
                    cmdFind.Text = "Find ID"
            End Select

            Session("fs_ClieOrderBy") = " ORDER BY " + strSortOrder
            ' The statement is rebuilt from the saved select, any saved WHERE fragment and the new
            ' ORDER BY.
            Session("fs_CliesSQL") = Session("fs_ClieSelect") & Session("fs_ClieWhere") & Session("fs_ClieOrderBy") & ";"

            dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_CliesSQL"), gridClient.CurrentPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
            ' If the saved WHERE fragment leaves no rows, the query is rerun without it, so the
            ' grid is not left empty by a stale filter.
            If dt.Rows.Count = 0 Then
                Session("fs_CliesSQL") = Session("fs_ClieSelect") & Session("fs_ClieOrderBy") & ";"
                dt = Nothing
                dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_CliesSQL"), gridClient.CurrentPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
            End If

            BindGrid(gridClient, dt)

            ' The last sort field is recorded only after binding succeeds. A failure earlier means
            ' the next click on that column starts again at ASC.
            Session("fs_ClieLastSortField") = e.SortExpression.ToString()
            gridClient.SelectedIndex = -1
            gf_WriteSettings(Session("cnGlobal"), "CLIENT_GRID_SORTFLD", strSortOrder, True, Session("gs_UserID").ToUpper)
            SetGridEditMode()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only non-empty names made entirely of letters, digits or underscores. For example,
    ''' "ClientLName" passes, but "ClientLName DESC" fails because of the space.
    ''' </summary>
    Private Function fp_IsColumnName(ByVal sName As String) As Boolean
        If String.IsNullOrEmpty(sName) Then Return False
        For Each c As Char In sName
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Puts the form into edit mode for the clicked row. Each permission-controlled button follows
    ''' its session flag, while New and Save are turned off.
    ''' </summary>
    Private Sub gridClient_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridClient.SelectedIndexChanged
        Try
            Dim sClientID As String

            Session("MainImageCover") = False
            'Added to Handle User Security 
            cmdDelete.Enabled = Session("AllowDelete_Client")
            lnkDelete.Enabled = Session("AllowDelete_Client")
            cmdClone.Enabled = Session("AllowAddNew_Client")
            lnkClone.Enabled = Session("AllowAddNew_Client")
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdGroup.Enabled = Session("AllowGroupToUse_Client")
            lnkGroup.Enabled = Session("AllowGroupToUse_Client")
            cmdNew.Enabled = False
            lnkNew.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = Session("AllowUpdate_Client")
            lnkUpdate.Enabled = Session("AllowUpdate_Client")
            cmdContact.Enabled = True
            LnkContact.Enabled = True

            ' Cell 1 of the row holds the ClientID, which is passed on to load that client's
            ' session values.
            sClientID = gridClient.SelectedItem.Cells(1).Text

            fp_ProcessSessionVariables(True, True, sClientID)

            '*******************************************************
            'Do not Remove the call to 'fp_CalcClientTotals
            '*******************************************************
            Try
                ' Wrapped in its own Try so that a failure in the totals does not skip the field
                ' resets below.
                Call fp_CalcClientTotals()
            Catch objException As Exception
            End Try

            ' The ID box is locked for an existing client, since the ID is the key used for update
            ' and delete.
            txtCliID.Enabled = False
            txtCliCo.Focus()
            chkAutoAdd.Checked = False
            txtcProjectID.Text = ""
            txtProjCode.Text = ""
            txtProjPhase.Text = ""
        Catch objException As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the row index on the current page whose cell 1 equals CliID. For example, a match on
    ''' the fourth row returns 3. A missing ID also returns 0, the same as a match on the first row.
    ''' </summary>
    Function fp_setSelectedIndex(ByVal grdpagesize As Integer, ByVal CliID As String) As Integer
        Dim i, rowpos As Integer
        rowpos = 0
        For i = 0 To grdpagesize - 1
            If CliID = gridClient.Items(i).Cells(1).Text Then
                rowpos = i
                Exit For
            End If
        Next
        fp_setSelectedIndex = rowpos
    End Function
#End Region

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_ClickNew()
    End Sub

    ''' <summary>
    ''' Switches the form into new-record mode. Save follows the add permission, while Update,
    ''' Delete, Contact and New are disabled, so only saving or cancelling remains.
    ''' </summary>
    Private Sub fp_ClickNew()
        '*******************************************************
        'Do not Remove the call to 'fp_CalcClientTotals
        '*******************************************************
        Try
            Session("MainImageCover") = False
            'Added to Handle User Security
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdSave.Enabled = Session("AllowAddNew_Client")
            lnkSave.Enabled = Session("AllowAddNew_Client")
            cmdContact.Enabled = False
            LnkContact.Enabled = False
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdNew.Enabled = False
            lnkNew.Enabled = False

            fp_ProcessSessionVariables(True, False, "")
            ' ClientMode "New" and an empty cClientID together mark that no existing client is
            ' being edited.
            Session("ClientMode") = "New"

            Session("cClientID") = ""
            ' Unlike selection, the ID box is unlocked here so that a new key can be typed.
            txtCliID.Enabled = True

            txtCliID.Focus()
            chkAutoAdd.Checked = False
            txtcProjectID.Text = ""
            txtProjCode.Text = ""
            txtProjPhase.Text = ""

            ' Clears the grid selection so that no row looks tied to the blank form.
            gridClient.SelectedIndex = -1
            fp_CalcClientTotals()
        Catch objException As Exception
        End Try

    End Sub

    Private Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_ClickNew()
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets each cleanup step run even if an earlier one fails. The cached
    ''' table and the two Ajax session tables are dropped before the browser is told to run
    ''' LogoutNavigator.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        On Error Resume Next

        dt = Nothing

        Session.Remove("cProjectTableAjax")
        Session.Remove("cEmployeeTableAjax")

        Me.MaintainScrollPositionOnPostBack = False
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")

        fp_KillSessionVariables()

    End Sub

    Private Sub fp_KillSessionVariables()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteCP()
    End Sub

    ''' <summary>
    ''' Deletes the current client only when no Project rows reference its ClientID. The Finally
    ''' block always calls fp_CancelCP, so the toolbar returns to browse state whether the delete
    ''' ran, was refused or failed.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim iReturnCode As Int16
        Dim cmdTmp As OleDb.OleDbCommand
        Dim iCount As Int16

        Try
            'Verify that there are no Projects associated with the Client being Deleted
            cmdTmp = New OleDb.OleDbCommand("SELECT Count(*) FROM Project WHERE ClientID = ?;", Session("cnGlobal"))
            cmdTmp.Parameters.AddWithValue("@ClientID", Trim(Session("cClientID")))

            iCount = cmdTmp.ExecuteScalar

            If iCount > 0 Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('You cannot delete this client. There are project(s) associated with this client. You must delete the associated Project(s) prior to deleting the Client information.'); </script>")
            Else
                'Make Call to delete Item From Database
                'Accepts (Key Value,Key Field,Table Name,Provider, DBConnection) returns Integer
                iReturnCode = gf_DeleteRecord(Session("cClientID"), "ClientID", "Client", Session("gs_DataProvider"), _
                                              Session("cnGlobal"))
                ' The event log is written after the delete whatever its return code. Its own Try
                ' keeps a logging failure from reaching the outer error alert.
                Try
                    Call WriteToEventLogFile(Session("gs_UserID").ToString, "Client", "Delete", _
                                            Session("cClientID"))
                Catch objException As Exception
                End Try

                ' A zero return code is treated as success. Only then is the status-bar message
                ' shown and the grid reloaded at page 0.
                If iReturnCode = 0 Then
                    Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript>window.status='Data Deleted Successfully';</script>")

                    fp_PopulateClientGrid(0)
                    gridClient.SelectedIndex = -1
                End If
            End If    'iCount > 0
        Catch objException As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Delete Error", "<script language=Javascript> alert('The client could not be deleted.'); </script>")
        Finally
            cmdTmp.Dispose()
            cmdTmp = Nothing
            iReturnCode = Nothing
            iCount = Nothing
            fp_CancelCP()
        End Try
    End Sub

    ''' <summary>
    ''' Resets the toolbar to browse state: Delete and Cancel are off, Clone is on, and New and
    ''' Group follow their permission flags. It then reloads page 0 with no selection.
    ''' </summary>
    Sub fp_CancelCP()
        Try
            'enable btns strip
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdClone.Enabled = True
            lnkClone.Enabled = True
            cmdNew.Enabled = Session("AllowAddNew_Client")
            lnkNew.Enabled = Session("AllowAddNew_Client")
            cmdCancel.Enabled = False
            lnkCancel.Enabled = False
            cmdGroup.Enabled = Session("AllowGroupToUse_Client")
            lnkGroup.Enabled = Session("AllowGroupToUse_Client")

            'Clear screen after deletion
            fp_PopulateClientGrid(0)
            gridClient.SelectedIndex = -1
            SetGridEditMode()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the grid, then reuses fp_ClickNew to blank the form. The lines after it override
    ''' part of that state so that New is available again and Cancel is off. Clearing fs_ClieWhere
    ''' stops the next sort from reapplying an old filter.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_PopulateClientGrid()
        fp_ClickNew()

        'Added to Handle User Security
        'Were set to False Incase Session Variable are Not set
        'Protects Form.
        cmdNew.Enabled = Session("AllowAddNew_Client")
        lnkNew.Enabled = Session("AllowAddNew_Client")
        cmdContact.Enabled = False
        LnkContact.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False

        Session("fs_ClieWhere") = ""
    End Sub

    ''' <summary>
    ''' Follows the same steps as the image Cancel button. Contact stays disabled here because
    ''' fp_ClickNew already turned it off.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_PopulateClientGrid()

        fp_ClickNew()

        'Added to Handle User Security
        'Were set to False Incase Session Variable are Not set
        'Protects Form.
        cmdNew.Enabled = Session("AllowAddNew_Client")
        lnkNew.Enabled = Session("AllowAddNew_Client")
        Session("fs_ClieWhere") = ""
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False

    End Sub

    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteCP()
    End Sub

End Class
