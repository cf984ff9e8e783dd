' Wires browser-side script handlers onto the project page's controls and fills a paged, sortable
' project grid. The grid query is built from session permission and security flags and stored in
' session, so paging and sorting can reuse it without rebuilding it. Population first counts
' matching rows to set the grid's virtual item count, then builds the matching SELECT, stores both
' the select part and the fully ordered query, and binds one page. Selecting a row enables buttons
' by permission flags, loads the record through fp_ProcessControlData, refreshes totals and fills
' the contact list for the selected client.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only attaches client-side handlers, apart from storing the zip mask in Session("Pro_Zip").
    ''' The billing and options buttons get their panel handlers only if they are already enabled
    ''' when this runs, so their Enabled state must be set first. Most text boxes run
    ''' RemoveInvalidChrs on blur, while amount and rate boxes pair Focused on focus with a
    ''' per-field recalculation on blur.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        ' The trailing "return false" cancels the postback, so the group window opens without
        ' reloading this page; the link and the button open the same window name and size.
        cmdGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('ProjectGroup.aspx','ProjectGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('ProjectGroup.aspx','ProjectGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        If btnBilling.Enabled = True Then
            btnBilling.Attributes.Add("onclick", "javascript:return showBillingPanel()")
        End If
        If btnOptions.Enabled = True Then
            btnOptions.Attributes.Add("onclick", "javascript:return showOptionsPanel()")
        End If
        btnGeneral.Attributes.Add("onclick", "javascript:return showGeneralPanel()")
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/master_information/project.htm',false);return false;")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/master_information/project.htm',false)")
        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFind.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")
        ' The clone link and the clone button open the same page with different window sizes
        ' (200x358 against 244x442); the link sets href, so it needs no "return false".
        lnkClone.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Project/ProjectClone.aspx','ProjectClone','status=0,top=300,left=200,toolbar=0,height=200,scrollbars=0,resizable=0, width=358');Nwnd.focus();")
        cmdClone.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/ProjectClone.aspx','ProjectClone','status=0,top=300,left=200,toolbar=0,height=244,scrollbars=0,resizable=0, width=442');Nwnd.focus();return false;")
        ' When gf_SetMaskAttributes returns False for this mask, the zip box falls back to the
        ' checkPhoneFax keypress filter.
        Session("Pro_Zip") = gf_chkMask("Project", "Zip")
        If Not gf_SetMaskAttributes(txtZip, Session("Pro_Zip")) Then
            txtZip.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If
        txtProjectSettelementAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtProjectSettelementAmt.Attributes.Add("onblur", "javascript:SettelementAmt();")
        cmbContractType.Attributes.Add("onchange", "javascript:settlementVis();")
        txtContractAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtLaborAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtExpAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtContractAmt.Attributes.Add("onblur", "javascript:contractAmt();")
        txtLaborAmt.Attributes.Add("onblur", "javascript:laborAmt();")
        txtExpAmt.Attributes.Add("onblur", "javascript:expenseAmt();")
        txtCode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCode.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtPhase.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtStreet.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtStreet2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCity.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtState.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCountry.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther1.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther3.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther4.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtMemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        cmbStatus.Attributes.Add("onchange", "javascript:StatusMain();")
        txtProfileCode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        mskRetainerAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        mskRetainerAmt.Attributes.Add("onblur", "javascript:ValidRetainer(this)")
        mskRecurring.Attributes.Add("onfocus", "javascript:Focused(this)")
        mskRecurring.Attributes.Add("onblur", "javascript:RatesEdited('mskRecurring')")
        txtInterestDays.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtInterestDays.Attributes.Add("onblur", "javascript:RatesEdited('txtInterestDays')")
        txtInterestMonthly.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtInterestMonthly.Attributes.Add("onblur", "javascript:RatesEdited('txtInterestMonthly')")
        MainServiceTax.Attributes.Add("onfocus", "javascript:Focused(this)")
        MainServiceTax.Attributes.Add("onblur", "javascript:RatesEdited('MainServiceTax')")
        MainExpenseTax.Attributes.Add("onfocus", "javascript:Focused(this)")
        MainExpenseTax.Attributes.Add("onblur", "javascript:RatesEdited('MainExpenseTax')")
        txtPhasePercent.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtPhasePercent.Attributes.Add("onblur", "javascript:RatesEdited('txtPhasePercent')")
        txtPhaseDescription.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther5.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther6.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther7.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        'COMMON BUTTONS
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        ' Each common button swaps between its "glow" image on hover and its plain image when the
        ' pointer leaves.
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
        cmdGroup.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/groupsglow.gif')")
        cmdGroup.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/groups.gif')")
        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")
        cmdClone.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cloneglow.gif')")
        cmdClone.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/clone.gif')")
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

        ' Changing the phase box runs setphase in the browser.
        txtProjPhase.Attributes.Add("onchange", "javascript:setphase();")

        ' All three start-date combos call the same validator with the same three IDs, so changing
        ' the day, month or year revalidates the whole date.
        cmbStartDay.Attributes.Add("onchange", "javascript:validateDates2('cmbStartDay', 'cmbStartMonth', 'cmbStartYear')")
        cmbStartMonth.Attributes.Add("onchange", "javascript:validateDates2('cmbStartDay', 'cmbStartMonth', 'cmbStartYear')")
        cmbStartYear.Attributes.Add("onchange", "javascript:validateDates2('cmbStartDay', 'cmbStartMonth', 'cmbStartYear')")

    End Sub

    ''' <summary>
    ''' Runs the same filter logic twice: first as a COUNT for the pager, then as the row SELECT
    ''' that is stored in session and bound. PageNumber defaults to 0, the first page, and page size
    ''' comes from ddRows.
    ''' </summary>
    Private Sub fp_PopulateProjectGrid(Optional ByVal PageNumber As Integer = 0)
        Dim ssql As String


        If PageNumber = 0 Then
            gridProject.CurrentPageIndex = 0
        Else
            gridProject.CurrentPageIndex = PageNumber
        End If

        gridProject.PageSize = ddRows.SelectedValue
        ' Users with the read-all flag see every project, or only Active and Main ones when
        ' chkShowActive is ticked; everyone else sees only rows whose EmployeeID equals their own
        ' user ID.
        If Session("AllowReadUpdateDeleteAll_Proj") = True Then
            ssql = "SELECT COUNT(*) FROM Project "
            ' The EmployeeControl join narrows the rows to projects listed for this user when
            ' employee control is not skipped, security is on and the user is not SUPERVISOR;
            ' ToUpper makes that name check case-insensitive.
            If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                ' Doubling single quotes keeps the user ID inside the SQL string literal; for
                ' example, O'Neil becomes O''Neil.
                ssql += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC "
                ssql += "ON Project.ProjectID = EC.ControlID "
            End If
            If chkShowActive.Checked = True Then
                ssql = ssql & " WHERE ProjectStatus = 'Active' or ProjectStatus = 'Main';"
            Else
                ssql = ssql & ";"
            End If
        Else
            ssql = "SELECT COUNT(*) FROM Project "
            If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                ssql += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC "
                ssql += "ON Project.ProjectID = EC.ControlID "
            End If
            ssql = ssql & " WHERE EmployeeID= '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "';"
        End If

        Dim intRecordCount As Integer
        Dim iCmd As System.Data.OleDb.OleDbCommand

        Try
            iCmd = New System.Data.OleDb.OleDbCommand(ssql, Session("cnGlobal"))
            ' ExecuteScalar is run once for the DBNull test and again to read the value. A DBNull
            ' result is treated as 1, so the grid stays visible. If the command throws, the empty
            ' Catch leaves intRecordCount at 0, which hides the grid below.
            If IsDBNull(iCmd.ExecuteScalar) = False Then
                intRecordCount = iCmd.ExecuteScalar()
            Else
                intRecordCount = 1
            End If
            iCmd.Dispose()
            iCmd = Nothing
        Catch ex As Exception

        End Try

        ' VirtualItemCount gives the grid the total row count that it uses for the pager when
        ' custom paging is on, even though only one page of rows is bound.
        gridProject.VirtualItemCount = intRecordCount
        If intRecordCount > 0 Then
            gridProject.Visible = True
        Else
            gridProject.Visible = False
        End If

        ' The filters are the same as in the count query, but there is no trailing semicolon, so
        ' an ORDER BY can be appended later.
        If Session("AllowReadUpdateDeleteAll_Proj") = True Then
            ssql = "SELECT Project.ProjectID,Project.ProjectName,Project.EmployeeID,Project.ClientID,Project.LastUpdated,Project.ProjectStatus FROM Project "
            If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                ssql += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC "
                ssql += "ON Project.ProjectID = EC.ControlID "
            End If
            If chkShowActive.Checked = True Then
                ssql = ssql & " WHERE ProjectStatus = 'Active' or ProjectStatus = 'Main' "
            Else
                ssql = ssql & ""
            End If
        Else
            ssql = "SELECT Project.ProjectID,Project.ProjectName,Project.EmployeeID,Project.ClientID,Project.LastUpdated,Project.ProjectStatus FROM Project "
            If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                ssql += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC "
                ssql += "ON Project.ProjectID = EC.ControlID "
            End If
            ssql = ssql & " WHERE EmployeeID= '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "'"
        End If

        ' The SELECT is stored without ORDER BY so that gridProject_SortCommand can append a new
        ' order to it.
        Session("pfs_Select") = ssql

        Dim strDefaultOrderBy As String
        ' The order last chosen in gridProject_SortCommand is reused; without one, the newest
        ' LastUpdated rows come first.
        If Session("pfs_OrderBy") <> "" Then
            strDefaultOrderBy = Session("pfs_OrderBy")

        Else
            strDefaultOrderBy = " ORDER BY Project.LastUpdated DESC"

        End If


        ' This full query is what the paging and sorting handlers rerun.
        Session("pfs_sSQL") = ssql & strDefaultOrderBy & ";"

        ' This call passes fs_MaxRecords and True, whereas the paging and sorting handlers pass
        ' Session("MaximumRecords") and False.
        dt = gf_GetDataTable(Session("cnGlobal"), Session("pfs_sSQL"), CShort(PageNumber), CShort(ddRows.SelectedValue), fs_MaxRecords, True)

        BindGrid(gridProject, dt)

    End Sub

    Protected Sub gridProject_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridProject.DeleteCommand
    End Sub

    Protected Sub gridProject_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridProject.EditCommand
    End Sub

    Protected Sub gridProject_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridProject.ItemDataBound
        ' Rows whose sixth cell reads exactly "Inactive" get a tooltip and gray text (RGB
        ' 128,128,128). Any other status keeps the default styling.
        If e.Item.Cells(5).Text = "Inactive" Then
            e.Item.ToolTip = "InActive"
            e.Item.ForeColor = Color.FromArgb(0, 128, 128, 128)
        End If
    End Sub


    ''' <summary>
    ''' Reruns the stored Session("pfs_sSQL") for the new page instead of rebuilding the filters,
    ''' and records the page in Session("pPageNumber"). The selection is cleared because its index
    ''' referred to a row on the old page.
    ''' </summary>
    Private Sub gridProject_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridProject.PageIndexChanged
        gridProject.CurrentPageIndex = e.NewPageIndex
        Session("pPageNumber") = e.NewPageIndex
        dt = gf_GetDataTable(Session("cnGlobal"), Session("pfs_sSQL"), e.NewPageIndex, CShort(ddRows.SelectedValue), Session("MaximumRecords"), False)
        BindGrid(gridProject, dt)
        gridProject.SelectedIndex = -1
        fp_ProcessControlData(True, False, "")

    End Sub

    ''' <summary>
    ''' Clicking the same column again flips its direction, and a different column starts ascending.
    ''' For example, ProjectName gives "ProjectName ASC", a second click gives "ProjectName DESC",
    ''' and LastUpdated then gives "LastUpdated ASC".
    ''' </summary>
    Private Sub gridProject_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridProject.SortCommand

        Dim strCUrrentOrderBy As String

        ' This compares against the field saved at the end of the previous sort, so a first-ever
        ' sort takes the ascending branch.
        If Session("pfs_LastSortField") = e.SortExpression.ToString Then
            If Session("pfs_LastSortOrder") = "ASC" Then
                strCUrrentOrderBy = e.SortExpression.ToString + " DESC"
                Session("pfs_LastSortOrder") = "DESC"
            Else
                strCUrrentOrderBy = e.SortExpression.ToString + " ASC"
                Session("pfs_LastSortOrder") = "ASC"
            End If
        Else
            strCUrrentOrderBy = e.SortExpression.ToString + " ASC"
            Session("pfs_LastSortOrder") = "ASC"
        End If

        Session("ProjectSortField") = e.SortExpression.ToString
        Session("pfs_OrderBy") = " ORDER BY " & strCUrrentOrderBy
        ' Rebuilds the query from the stored select part, Session("fs_ProjectWhere") and the new
        ' order, and keeps the current page index.
        Session("pfs_sSQL") = Session("pfs_Select") & Session("fs_ProjectWhere") & Session("pfs_OrderBy") & ";"

        dt = gf_GetDataTable(Session("cnGlobal"), Session("pfs_sSQL"), gridProject.CurrentPageIndex, CShort(ddRows.SelectedValue), Session("MaximumRecords"), False)
        BindGrid(gridProject, dt)

        ' This is saved only after the query runs, so the next click compares against this column.
        Session("pfs_LastSortField") = e.SortExpression.ToString
        gridProject.SelectedIndex = -1

        ' The order is also written as the user's PROJ_GRID_SORTFLD setting, keyed by the
        ' upper-cased user ID.
        gf_WriteSettings(Session("cnGlobal"), "PROJ_GRID_SORTFLD", strCUrrentOrderBy, True, Session("gs_UserID").ToUpper)

    End Sub

    ''' <summary>
    ''' cmbFS2 is cleared before fp_PopulateCombos refills the combos, and then the selected row is
    ''' loaded. Delete, clone, new and update follow the session permission flags, while cancel and
    ''' print are always enabled.
    ''' </summary>
    Private Sub gridProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridProject.SelectedIndexChanged
        cmbFS2.Items.Clear()
        fp_PopulateCombos()

        cmdDelete.Enabled = Session("AllowDelete_Proj")
        lnkDelete.Enabled = Session("AllowDelete_Proj")

        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")

        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        cmdPrint.Enabled = True
        lnkPrint.Enabled = True
        cmdNew.Enabled = Session("AllowAddNew_Proj")
        lnkNew.Enabled = Session("AllowAddNew_Proj")

        If Session("AllowGroupToUse_Proj") = True Then
            ' Both branches register under the same "Group Select" key, so only one of the two
            ' scripts is emitted. It sets cmdGroup's disabled state in the browser, alongside the
            ' server-side Enabled below.
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Select", "<script language=Javascript> document.getElementById('cmdGroup').disabled = false; </script>")
        Else
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Select", "<script language=Javascript> document.getElementById('cmdGroup').disabled = true; </script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")

        Dim strName As String
        ' The text of the second cell of the selected row is the key passed to
        ' fp_ProcessControlData, with both flags True.
        strName = gridProject.SelectedItem.Cells(1).Text
        fp_ProcessControlData(True, True, strName)
        ' For an existing record Save stays disabled, and changes go through Update when the user
        ' has update permission.
        cmdSave.Enabled = False
        lnkSave.Enabled = False

        cmdUpdate.Enabled = Session("AllowUpdate_Proj")
        lnkUpdate.Enabled = Session("AllowUpdate_Proj")

        ' An existing record shows its ID label and hides the code and phase entry fields that are
        ' used when creating a project.
        lblID.Visible = True
        lblProject.Visible = True
        lblProjCode.Visible = False
        txtPhase.Visible = False
        lblProjPhase.Visible = False
        txtCode.Visible = False

        ' These session values are read from the controls after fp_ProcessControlData has filled
        ' them. Session("pClientID") also drives the contact query below.
        Session("ProjectID") = lblID.Text
        Session("ProjectName") = txtName.Text : Session("PMGR") = txtMangr.Text
        txtTemp.Text = Session("pClientID")

        ' A failure while loading totals shows a browser alert but does not stop the rest of the
        ' selection from loading.
        Try
            fp_RefreshProjectTotals()
        Catch exp As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Totals Error", "<script language=Javascript> alert('Project totals could not be loaded.'); </script>")
        End Try
        ' The settlement amount and its label are hidden for Recurring contracts and shown for
        ' every other contract type.
        If cmbContractType.SelectedValue = "Recurring" Then
            txtProjectSettelementAmt.Visible = False
            lblProjSettelement.Visible = False
        Else
            txtProjectSettelementAmt.Visible = True
            lblProjSettelement.Visible = True
        End If

        ' A project with Main status cannot be marked as a phase, so the phase checkbox and phase
        ' box are disabled.
        If cmbStatus.Text = "Main" Then
            chkProjectIsPhase.Enabled = False
            txtProjPhase.Enabled = False
        Else
            chkProjectIsPhase.Enabled = True
            txtProjPhase.Enabled = True
        End If

        Try
            Dim strSQL As String = String.Empty
            ' The SQL provider builds the text with + and coalesce; the other provider uses & and
            ' has no null handling. For example, ID C1, last name Smith and first name Ann display
            ' as "C1 || Smith || Ann".
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                strSQL = "SELECT CliConID, CliConID + ' || ' + coalesce(CliConLName,'') + ' || ' + coalesce(CliConFName,'') as myText "
            Else
                strSQL = "SELECT CliConID, CliConID & "" || ""  & CliConLName & "" || ""  &  CliConFName as myText "
            End If
            strSQL += " FROM ClientContact WHERE ClientID = '" & Replace(CStr(Session("pClientID")), "'", "''") & "' ORDER BY CliConID;"

            cmbContact2.DataValueField = "CliConID"
            cmbContact2.DataTextField = "myText"
            cmbContact2.DataSource = gf_GetDataTable(Session("cnGlobal"), strSQL, 0, 10, 1000, True)
            ' gf_GetDataTable returns Nothing when the query fails.
            If cmbContact2.DataSource Is Nothing Then Throw New Exception("Contacts could not be loaded.")
            cmbContact2.DataBind()

            ' A blank item is appended after binding, so an empty contact choice is available at
            ' the end of the list.
            cmbContact2.Items.Add("")
        Catch exp As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Contact Error", "<script language=Javascript> alert('Contacts could not be loaded.'); </script>")
        End Try
    End Sub

    ''' <summary>
    ''' Combos are filled before fp_ClickNew runs, New is disabled while the entry is in progress,
    ''' and focus moves to the code box.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_PopulateCombos()
        fp_ClickNew()
        cmdNew.Enabled = False
        lnkNew.Enabled = False
        txtCode.Focus()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    ''' <summary>
    ''' On Error Resume Next skips any failing step and continues to the next one. The routine
    ''' releases the page's DataTable, stops scroll restoration, and queues LogoutNavigator to run
    ''' in the browser.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        On Error Resume Next
        dt = Nothing
        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

End Class
