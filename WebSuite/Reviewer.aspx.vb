Imports System.Web.UI.WebControls

Partial Public Class Reviewer
    Inherits System.Web.UI.Page

#Region "Global Variables"
    ''' <summary>
    ''' Set in Page_Load on every request, postbacks included, from the MAX_RECORDS setting. It is
    ''' passed to gf_GetDataTable each time the reviewer grid is filled, so it must be ready before
    ''' any event handler runs.
    ''' </summary>
    Private fs_MaxRecords As Integer
    ''' <summary>
    ''' Page-level table holding the rows last bound to grdReviewer. fp_PopulateTEReviewerGrid
    ''' replaces it with a sorted copy, so fp_BindSubmitImages can read row N of it beside grid item
    ''' N.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Working copy of the sort direction. The lasting value is kept in ViewState("bToggle")
    ''' because page fields are rebuilt on every request.
    ''' </summary>
    Dim bToggle As Boolean
    ''' <summary>
    ''' Column to sort by. Only grdReviewer_SortCommand sets it, so it is empty on every other
    ''' request and the grid keeps its default date order.
    ''' </summary>
    Dim sortField As String = String.Empty
    ''' <summary>
    ''' Date strings built by ff_getTEQuery from the From and To day, month and year drop-downs, in
    ''' the form gf_ConvertDateToString returns them.
    ''' </summary>
    Dim ls_tempdatefrom As String
    Dim ls_tempdateto As String
    Dim ls_SelectedListAll As String = String.Empty
#End Region
#Region "Page_Load"
    ''' <summary>
    ''' Everytime the page loads set security default.
    ''' </summary>
    ''' <param name="sender">	Object that raises the event </param>
    ''' <param name="e">  EventArgs  </param>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A session whose stored ID differs from the current SessionID, including one where ID was
        ' never set, gets the expiry message. Response.End then stops the request, so nothing
        ' below runs for it.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' This runs on postbacks too, because the paging, sorting and refresh handlers all reach
        ' gf_GetDataTable through fp_PopulateTEReviewerGrid and need fs_MaxRecords.
        fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "")
        ' First load only: security flags, drop-down contents, saved settings and the first grid
        ' fill. On postbacks the controls keep their state through ViewState and the flags stay in
        ' the session.
        If Not Page.IsPostBack Then
            ' Both security routines write their flags into the session. The approve buttons below
            ' and the grid queries read those flags, so these calls must come first.
            Call fp_GetTimeCardUserSecurity(Session("gs_UserID"))
            Call fp_GetExpenseLogUserSecurity(Session("gs_UserID"))

            ' Approval is enabled from giAllowToApproveTEs. When that is False, a user who may
            ' approve only their own time still gets the buttons, and fp_ApproveTEEL checks the
            ' flags again row by row.
            cmdApprove.Enabled = Session("giAllowToApproveTEs")
            lnkApprove.Enabled = Session("giAllowToApproveTEs")
            If cmdApprove.Enabled = False Then
                If Session("gi_TEAllowApproveOwnTime") = True Then
                    cmdApprove.Enabled = Session("gi_TEAllowApproveOwnTime")
                    lnkApprove.Enabled = Session("gi_TEAllowApproveOwnTime")
                End If
            End If

            ' Order matters here. The view list must exist before fp_GetLastUserInfo selects a
            ' saved index in it, and the column labels and the From/To controls read that
            ' selection, so they follow it.
            Call fp_FillCombos()
            gp_SetDDmonthDDdayLocation(ddFromMonth, ddFromDay)
            gp_SetDDmonthDDdayLocation(ddToMonth, ddToDay)
            ' Both date ranges start at today. fp_GetLastUserInfo may then overwrite them with the
            ' user's saved range.
            Call fp_SetDateToToday(ddFromMonth, ddFromDay, ddFromYear)
            Call fp_SetDateToToday(ddToMonth, ddToDay, ddToYear)
            Call fp_GetLastUserInfo()
            Call fp_SetCustumLabels()
            ' fp_FillFromToCombos clears txtFrom and txtTo, so the saved range is written back
            ' into them from the session just below, after that call.
            Call fp_FillFromToCombos()

            txtFrom.Text = CType(Session("TERevEmpFrom"), String)
            txtTo.Text = CType(Session("TERevEmpTo"), String)
            ' First fill of the grid. On first load fp_PopulateTEReviewerGrid always fetches with
            ' the count flag, because Page.IsPostBack is False.
            Call fp_PopulateTEReviewerGrid(grdReviewer.CurrentPageIndex)

            ' Hover handlers swap the list icon image between its glow and plain forms. They are
            ' added only on first load, and the onclick handlers are added later in PreRender.
            imgListFrom.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            imgListFrom.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
            imgListTo.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            imgListTo.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        End If
    End Sub
#End Region
#Region "Fill Combo Boxes"
    ''' <summary>
    ''' Fill Combo boxes
    ''' </summary>
    ''' <remarks>  </remarks>
    Private Sub fp_FillCombos()
        ' Seven view choices. Their positions 0 to 6 are relied on elsewhere by index: 3, 4 and 6
        ' are the group views, and 0, 1 and 3 use the employee label. They are also matched by
        ' text, since other methods rebuild the same strings to find the selected view.
        Dim lsa_items(6) As String
        lsa_items(0) = "All " & Session("gs_Employee_CusLabels_0") & "s and " & Session("VNDRCustonLabel") & "s"
        lsa_items(1) = Session("gs_Employee_CusLabels_0") & "s Only"
        lsa_items(2) = Session("VNDRCustonLabel") & "s Only"
        lsa_items(3) = Session("gs_Employee_CusLabels_0") & " Groups"
        lsa_items(4) = Session("VNDRCustonLabel") & " Groups"
        lsa_items(5) = Session("gs_Project_CusLabels_0") & "s"
        lsa_items(6) = Session("gs_Project_CusLabels_0") & " Groups"

        ' The string array is bound directly, so each item's text and value are the same string.
        With cmbViewBy
            .DataSource = lsa_items
            .DataBind()
        End With
    End Sub
#End Region
#Region "Set Custom Labels"
    ''' <summary>
    ''' Set Custom Labels
    ''' </summary>
    ''' <remarks>  </remarks>
    Private Sub fp_SetCustumLabels()
        ' Column 2 shows the employee custom label for views 0, 1 and 3 and the vendor label for
        ' the rest, projects included. An empty session label leaves the header as it was.
        ' Example: the label "Staff" in view 1 gives "Staff ID".
        Select Case cmbViewBy.SelectedIndex
            Case 0, 1, 3
                If Session("gs_Employee_CusLabels_0") & "" <> "" Then grdReviewer.Columns(2).HeaderText = Session("gs_Employee_CusLabels_0") & " ID"
            Case Else
                If Session("VNDRCustonLabel") & "" <> "" Then grdReviewer.Columns(2).HeaderText = Session("VNDRCustonLabel") & " ID"
        End Select
        ' Column 3 takes the project custom label whenever one is set, whatever the view.
        If Session("gs_Project_CusLabels_0") & "" <> "" Then grdReviewer.Columns(3).HeaderText = Session("gs_Project_CusLabels_0") & " ID"
    End Sub
#End Region
#Region "Fill From,To Combos"
    ''' <summary>
    ''' Fill Combo for From and To Employee dropdowns
    ''' </summary>
    ''' <remarks>  </remarks>
    Private Sub fp_FillFromToCombos()
        Try
            Dim dt As New DataTable
            Dim dt1 As New DataTable
            Dim ls_ViewBy As String
            ' The view is matched by its text, rebuilt from the same session labels as in
            ' fp_FillCombos. If two labels produce the same text, the first matching case wins.
            ' Any exception, such as having no selected item, is swallowed, leaving the controls
            ' as far as they were set.
            ls_ViewBy = cmbViewBy.SelectedItem.Text
            cmbFrom.DataValueField = "ID"
            cmbFrom.DataTextField = "ID"
            cmbTo.DataValueField = "ID"
            cmbTo.DataTextField = "ID"
            txtTo.Text = ""
            txtFrom.Text = ""

            ' For text-box views the returned table is not bound here. ff_Build_ddTables stores it
            ' in Session("RevEmpTable"), the same name the text boxes' keyup script passes to
            ' GetItems.
            Select Case ls_ViewBy
                Case "All " & Session("gs_Employee_CusLabels_0") & "s and " & Session("VNDRCustonLabel") & "s"
                    dt = ff_Build_ddTables("AllEmpAndVen", True, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
                Case Session("gs_Employee_CusLabels_0") & "s Only"
                    dt = ff_Build_ddTables("EmpOnly", True, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
                Case Session("VNDRCustonLabel") & "s Only"
                    dt = ff_Build_ddTables("VenOnly", True, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
                Case Session("gs_Employee_CusLabels_0") & " Groups"
                    dt = ff_Build_ddTables("EmpGroup", True, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
                Case Session("VNDRCustonLabel") & " Groups"
                    dt = ff_Build_ddTables("VenGroup", True, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
                Case Session("gs_Project_CusLabels_0") & "s"
                    dt = ff_Build_ddTables("Projects", True, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
                Case Session("gs_Project_CusLabels_0") & " Groups"
                    dt = ff_Build_ddTables("ProjectGroups", True, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
            End Select

            ' Group views (indexes 3, 4 and 6) pick a range from two bound drop-downs. Every other
            ' view uses free text boxes with list pop-up icons.
            If (cmbViewBy.SelectedIndex = 3) Or (cmbViewBy.SelectedIndex = 4) Or (cmbViewBy.SelectedIndex = 6) Then
                cmbFrom.Visible = True
                cmbTo.Visible = True
                txtTo.Visible = False
                txtFrom.Visible = False
                imgListFrom.Visible = False
                imgListTo.Visible = False

                ' Both drop-downs share one table whose ID column holds "group ID||name".
                ' ff_GetEmpQuery keeps only the text before the first bar.
                cmbFrom.DataSource = dt
                cmbFrom.DataBind()
                cmbTo.DataSource = dt
                cmbTo.DataBind()
            Else
                txtTo.Visible = True
                txtFrom.Visible = True
                cmbFrom.Visible = False
                cmbTo.Visible = False
                imgListFrom.Visible = True
                imgListTo.Visible = True

                ' When switching to a text-box view, the hidden drop-downs are emptied and
                ' deselected.
                cmbFrom.Items.Clear()
                cmbTo.Items.Clear()

                cmbFrom.SelectedIndex = -1
                cmbTo.SelectedIndex = -1
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Build Drop Down Tables"
    ''' <summary>
    ''' Filling datatable with data
    ''' </summary>
    ''' <param name="pTableName"> TableName </param>
    ''' <param name="FiltersOn"> Flag status,when there are filters in user's setting </param>
    ''' <param name="pUserID"> Current User </param>
    ''' <param name="MaxRecords"> Maximum records available </param>
    ''' <param name="pDataProvider">  </param>
    ''' <param name="CN"> Connection Object </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ff_Build_ddTables(ByVal pTableName As String, ByVal FiltersOn As Boolean, ByVal pUserID As String, ByVal MaxRecords As Integer, ByVal pDataProvider As String, ByRef CN As OleDb.OleDbConnection) As DataTable
        Dim ls_str As String = String.Empty
        Dim dtBuildDropDownData As New DataTable
        Dim ls_Filters As String

        ' Builds one SELECT per list type, runs it through gf_GetDataTable and returns the table.
        ' The employee, vendor, project and AllAssignedEmpAndVen lists are also stored in
        ' Session("RevEmpTable"); the three group lists are not.
        Select Case pTableName
            Case "AllEmpAndVen"
                If pDataProvider = "JET" Then
                    ' The ID column joins the ID, last name and first name with "||". JET needs
                    ' IIF(ISNULL(x),'',x), while other providers take ISNULL(x,''). Either way a
                    ' null name becomes empty, so the whole joined ID is not null. Example: E100
                    ' with last name "Lake" and a null first name gives "E100||Lake||".
                    ls_str = "SELECT EmployeeID + '||' + IIF(ISNULL(EmpLName),'',EmpLName) + '||' + IIF(ISNULL(EmpFName),'',EmpFName)  as ID, EmpLName,EmpFName, EmpMI FROM Employee "
                Else
                    ls_str = "SELECT EmployeeID + '||' + ISNULL(EmpLName,'') + '||' + ISNULL(EmpFName,'')  as ID , EmpLName,EmpFName, EmpMI FROM Employee "
                End If
                ' The user's EMP_FILTERS setting goes raw inside IN(...). A trailing comma is
                ' dropped first, so "A,B," becomes "A,B". An empty setting, or FiltersOn False,
                ' adds no condition.
                ls_Filters = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
                If ls_Filters.EndsWith(",") Then ls_Filters = ls_Filters.Substring(0, ls_Filters.Length - 1)
                If FiltersOn = True AndAlso ls_Filters <> "" Then
                    ls_str = ls_str & "WHERE EmployeeID IN(" & ls_Filters & ") "
                End If

                ls_str = ls_str & "ORDER BY EmployeeID;"

                ' The table comes back already ordered by EmployeeID, the order used for both the
                ' autocomplete list and the range pickers.
                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Session("RevEmpTable") = dtBuildDropDownData
                Return dtBuildDropDownData
            Case "EmpOnly"
                If pDataProvider = "JET" Then
                    ls_str = "SELECT EmployeeID + '||' + IIF(ISNULL(EmpLName),'',EmpLName) + '||' + IIF(ISNULL(EmpFName),'',EmpFName)  as ID, EmpLName,EmpFName, EmpMI FROM Employee "
                Else
                    ls_str = "SELECT EmployeeID + '||' + ISNULL(EmpLName,'') + '||' + ISNULL(EmpFName,'')  as ID , EmpLName,EmpFName,EmpMI FROM Employee "
                End If
                ' EmpOnly keeps rows with isSub = 0 and VenOnly those with isSub <> 0. Because a
                ' WHERE is already present in these two cases, the filter is joined with AND
                ' rather than WHERE.
                ls_str = ls_str & "WHERE((isSub = 0)) "
                ls_Filters = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
                If ls_Filters.EndsWith(",") Then ls_Filters = ls_Filters.Substring(0, ls_Filters.Length - 1)
                If FiltersOn = True AndAlso ls_Filters <> "" Then
                    ls_str = ls_str & "AND EmployeeID IN(" & ls_Filters & ") "
                End If

                ls_str = ls_str & "ORDER BY EmployeeID;"

                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Session("RevEmpTable") = dtBuildDropDownData
                Return dtBuildDropDownData
            Case "VenOnly"
                If pDataProvider = "JET" Then
                    ls_str = "SELECT EmployeeID + '||' + IIF(ISNULL(EmpLName),'',EmpLName) + '||' + IIF(ISNULL(EmpFName),'',EmpFName)  as ID, EmpLName,EmpFName, EmpMI FROM Employee "
                Else
                    ls_str = "SELECT EmployeeID + '||' + ISNULL(EmpLName,'') + '||' + ISNULL(EmpFName,'')  as ID , EmpLName,EmpFName,EmpMI FROM Employee "
                End If
                ls_str = ls_str & "WHERE((isSub <> 0)) "
                ls_Filters = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
                If ls_Filters.EndsWith(",") Then ls_Filters = ls_Filters.Substring(0, ls_Filters.Length - 1)
                If FiltersOn = True AndAlso ls_Filters <> "" Then
                    ls_str = ls_str & "AND EmployeeID IN(" & ls_Filters & ") "
                End If

                ls_str = ls_str & "ORDER BY EmployeeID;"

                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Session("RevEmpTable") = dtBuildDropDownData
                Return dtBuildDropDownData
            Case "EmpGroup"
                ' The group lists read the provider from the session instead of pDataProvider.
                ' They leave out rows with isInactive = -1 and are split on whether IsVendorGroup
                ' is 0.
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    ls_str = "SELECT EGID + '||' + IIF(ISNULL(EGName),'',EGName) AS ID FROM EmployeeGroup WHERE IsVendorGroup=0 and isInactive<>-1 ORDER BY EGID;"
                Else
                    ls_str = "SELECT EGID + '||' + ISNULL(EGName,'') AS ID FROM EmployeeGroup WHERE IsVendorGroup=0 and isInactive<>-1 ORDER BY EGID;"
                End If

                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Return dtBuildDropDownData
            Case "VenGroup"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    ls_str = "SELECT EGID + '||' + IIF(ISNULL(EGName),'',EGName) AS ID FROM EmployeeGroup WHERE IsVendorGroup<>0 and isInactive<>-1 ORDER BY EGID;"
                Else
                    ls_str = "SELECT EGID + '||' + ISNULL(EGName,'') AS ID FROM EmployeeGroup WHERE IsVendorGroup<>0 and isInactive<>-1 ORDER BY EGID;"
                End If

                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Return dtBuildDropDownData
            Case "Projects"
                If pDataProvider = "JET" Then
                    ls_str = "SELECT ProjectID + '||' + IIF(ISNULL(ProjectName),'',ProjectName) + '||' + IIF(ISNULL(ClientID),'',ClientID)  as ID, ProjectName,ClientID, EmployeeID FROM Project "
                Else
                    ls_str = "SELECT ProjectID + '||' + ISNULL(ProjectName,'') + '||' + ISNULL(ClientID,'')  as ID , ProjectName,ClientID,EmployeeID FROM Project "
                End If
                ' Only projects whose ProjectStatus is 'Active' are listed, and no per-user filter
                ' applies.
                ls_str = ls_str & "WHERE ((ProjectStatus = 'Active')) "
                ls_str = ls_str & "ORDER BY ProjectID;"

                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Session("RevEmpTable") = dtBuildDropDownData
                Return dtBuildDropDownData
            Case "ProjectGroups"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    ls_str = "SELECT PGID + '||' + IIF(ISNULL(PGName),'',PGName) AS ID FROM ProjectGroup WHERE isInactive<>-1 ORDER BY PGID;"
                Else
                    ls_str = "SELECT PGID + '||' + ISNULL(PGName,'') AS ID FROM ProjectGroup WHERE isInactive<>-1 ORDER BY PGID;"
                End If

                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Return dtBuildDropDownData
            Case "AllAssignedEmpAndVen"

                ' Union of rows with BQUser = -1 and employees joined to WebUsers. UNION drops
                ' rows repeated between the two parts. Here ID is the plain EmployeeID, with no
                ' name parts.
                ls_str = " Select  Employee.EmployeeID AS ID, Employee.EmpLName,  Employee.EmpFName,  Employee.EmpMI" & _
                         " FROM Employee  where  Employee.BQUser=-1  UNION" & _
                         " (SELECT DISTINCT Employee.EmployeeID AS ID,  Employee.EmpLName, Employee.EmpFName, Employee.EmpMI " & _
                         " FROM Employee RIGHT JOIN WebUsers ON Employee.EmployeeID  = WebUsers.EmployeeID)" & _
                         "ORDER BY EmployeeID;"
                dtBuildDropDownData = gf_GetDataTable(CN, ls_str, 0, 10, MaxRecords, True)
                Session("RevEmpTable") = dtBuildDropDownData
                Return dtBuildDropDownData
            ' Any other name returns Nothing.
            Case Else
                Return Nothing
        End Select
    End Function
#End Region
#Region "Set Date To Today"
    ''' <summary>
    ''' Set the month, day and year drop downs to today's date
    ''' </summary>
    ''' <param name="ddMM">Drop down Month</param>
    ''' <param name="ddDD">Drop down Days</param>
    ''' <param name="ddYY">Drop down Years</param>
    Private Sub fp_SetDateToToday(ByVal ddMM As DropDownList, ByVal ddDD As DropDownList, ByVal ddYY As DropDownList)
        ' SelectedValue receives the number as plain text ("3" for March, no padding). The
        ' drop-downs must hold items with those exact values for today's date to be selected.
        ddMM.SelectedValue = Today.Month
        ddDD.SelectedValue = Today.Day
        ddYY.SelectedValue = Today.Year
    End Sub
#End Region
    ''' <summary>
    ''' Changing the view rebuilds the From/To controls, which clears any entered range, and
    ''' relabels the columns. It then refetches from page 0 with a fresh row count, since the set of
    ''' rows changes.
    ''' </summary>
    Protected Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        Call fp_FillFromToCombos()
        Call fp_SetCustumLabels()
        Call fp_PopulateTEReviewerGrid(0, True)

    End Sub
    ''' <summary>
    ''' Attributes are added at PreRender, after every event handler, so the list icons' pop-up
    ''' targets match the view as it stands after this postback.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Call fp_SetControlAttributes()
    End Sub
#Region "Add onblur"
    ''' <summary>
    ''' Adding Javascript
    ''' </summary>
    Private Sub fp_SetControlAttributes()
        ' Each keystroke in the From and To boxes calls GetItems with 'RevEmpTable', the session
        ' key ff_Build_ddTables fills. Browser autocomplete is switched off for both boxes, and
        ' leaving a box hides lstMatch for that box.
        txtTo.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'RevEmpTable',false)")
        txtTo.Attributes.Add("autocomplete", "off")
        txtTo.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtTo')")
        txtFrom.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'RevEmpTable',false)")
        txtFrom.Attributes.Add("autocomplete", "off")
        txtFrom.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtFrom')")

        ' A change to any day, month or year drop-down runs validateDates2 on that date's three
        ' controls.
        ddFromDay.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
        ddFromMonth.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
        ddFromYear.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
        ddToDay.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
        ddToMonth.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
        ddToYear.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/refresh.gif')")
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
        cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
        cmdApprove.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/DraftGlow.gif')")
        cmdApprove.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/Draft.gif')")

        ' The help link's href is replaced with a script call, so it opens the reviewer help page
        ' through DisplayHelp.
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/time_and_expense/reviewer.htm',false)")

        Dim ls_ViewBy As String
        ls_ViewBy = cmbViewBy.SelectedItem.Text

        ' Each text-box view opens frmList with its own query values and names the target box in
        ' reqtextbxName. The project view passes flts=False and the others flts=True. The group
        ' views get no handler here because their icons are hidden.
        Select Case ls_ViewBy
            Case "All " & Session("gs_Employee_CusLabels_0") & "s and " & Session("VNDRCustonLabel") & "s"
                imgListFrom.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtFrom&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
                imgListTo.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtTo&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            Case Session("gs_Employee_CusLabels_0") & "s Only"
                imgListFrom.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtFrom&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
                imgListTo.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtTo&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            Case Session("VNDRCustonLabel") & "s Only"
                imgListFrom.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=2&reqtextbxName=txtFrom&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
                imgListTo.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=2&reqtextbxName=txtTo&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")

            Case Session("gs_Project_CusLabels_0") & "s"
                imgListFrom.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtFrom&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
                imgListTo.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtTo&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        End Select
    End Sub
#End Region
#Region "Get Security"
    Private Sub fp_GetTimeCardUserSecurity(ByVal UID As String)
        ' Loads the time-card permission flags into the session. All flags start True, and a
        ' position holding 0 switches its flag off only when gb_SecurityOn is True. Slots default
        ' to 1, so a security string shorter than the array leaves the remaining permissions
        ' granted.
        Dim ByteUserSecArray(23) As Byte
        Dim ls_Security As String
        Dim li_SecCounter As Short

        Session("giAllowToUseTC") = True
        Session("giTEAllowUpdate") = True
        Session("giTEAllowDelete") = True
        Session("giTEAllowAddNew") = True
        Session("giTERUDNUrTEs") = True
        Session("giAllowToApproveTEs") = True
        Session("giAllowBN_NB") = True
        Session("giTEAllowPrint") = True
        Session("giTEAdjustDateBeyondSystemSettings") = True
        Session("gi_TEAllowBilledEdit") = True
        Session("giTEAllowMemo") = True
        Session("gi_TEShowBill_CostRates") = True
        Session("gi_TEAllowPostedEdit") = True
        Session("gi_TEAllowDescriptionEdit") = True
        Session("gi_TEAllow_RUD_EmpMNGR") = True
        Session("gi_TEAllow_OT") = True
        Session("giTEAccesTopEval") = True
        Session("gi_TEAllowApproveOwnTime") = True
        Session("TEAllowRead") = True

        'For Supervisor, no security is applied
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            ' Both reads below are skipped for SUPERVISOR, so every time flag, TEAllowRead
            ' included, stays True.
            Exit Sub
        End If
        ' Assigning the string "1" to a Byte element relies on implicit conversion, giving the
        ' number 1.
        For li_SecCounter = 0 To ByteUserSecArray.Length - 1
            ByteUserSecArray(li_SecCounter) = "1"
        Next

        'Obtain security settings from DB
        ls_Security = gf_GetSecuritySettings(8, UID, CType(Session("cnGlobal"), OleDb.OleDbConnection), True)

        'Replacing two bars with placeholders
        ls_Security = ls_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

        'Checking if the first character contains a bar. If it does remove it.
        If Left(ls_Security, 1) = "|" Then
            ' Mid(s, 2, Len - 2) drops both the first and the last character, so "|1|0|1|" becomes
            ' "1|0|1". A string that starts with a bar is expected to end with one too.
            ls_Security = Mid(ls_Security, 2, ls_Security.Length - 2)
        End If

        'Populate Array
        Dim li_Counter As Short
        li_SecCounter = 0
        ' Values sit at the even positions of the bar-separated string, one character each:
        ' "1|0|1" gives positions 0, 2 and 4, read as 1, 0 and 1. A character whose Byte
        ' conversion fails leaves its slot at 1. Positions past the end of the array throw, and
        ' the empty Catch ignores them.
        For li_Counter = 0 To Len(Trim(ls_Security)) - 1 Step 2
            Try
                ByteUserSecArray(li_SecCounter) = "1"
            Catch
            End Try

            Try
                ByteUserSecArray(li_SecCounter) = ls_Security.Substring(li_Counter, 1)
            Catch

            End Try
            li_SecCounter = li_SecCounter + 1
        Next

        ' With gb_SecurityOn False, every time flag stays True whatever the string holds. Only the
        ' listed positions are read, and a 0 at one of them clears the matching flag.
        If Session("gb_SecurityOn") = True Then
            'Check security
            If ByteUserSecArray(0) = 0 Then Session("giAllowToUseTC") = False
            If ByteUserSecArray(1) = 0 Then Session("giTEAllowUpdate") = False
            If ByteUserSecArray(2) = 0 Then Session("giTEAllowDelete") = False
            If ByteUserSecArray(3) = 0 Then Session("giTEAllowAddNew") = False
            If ByteUserSecArray(4) = 0 Then Session("giTERUDNUrTEs") = False
            If ByteUserSecArray(6) = 0 Then Session("giAllowToApproveTEs") = False
            If ByteUserSecArray(7) = 0 Then Session("giAllowBN_NB") = False
            If ByteUserSecArray(9) = 0 Then Session("giTEAccesTopEval") = False
            If ByteUserSecArray(10) = 0 Then Session("giTEAllowPrint") = False
            If ByteUserSecArray(12) = 0 Then Session("giTEAdjustDateBeyondSystemSettings") = False
            If ByteUserSecArray(13) = 0 Then Session("gi_TEAllowBilledEdit") = False
            If ByteUserSecArray(14) = 0 Then Session("giTEAllowMemo") = False
            If ByteUserSecArray(15) = 0 Then Session("gi_TEShowBill_CostRates") = False
            If ByteUserSecArray(16) = 0 Then Session("gi_TEAllowPostedEdit") = False
            If ByteUserSecArray(17) = 0 Then Session("gi_TEAllowDescriptionEdit") = False
            If ByteUserSecArray(18) = 0 Then Session("gi_TEAllow_RUD_EmpMNGR") = False
            If ByteUserSecArray(19) = 0 Then Session("gi_TEAllow_OT") = False
            If ByteUserSecArray(21) = 0 Then Session("gi_TEAllowApproveOwnTime") = False
            ' TEAllowRead ends False when time cards are disallowed or MainSecurity_TC is False.
            ' fp_PopulateTEReviewerGrid uses it to decide whether the time query joins the grid.
            If Session("giAllowToUseTC") = False Or Session("MainSecurity_TC") = False Then
                Session("TEAllowRead") = False
            End If
        End If

        ' ReDim without Preserve makes a fresh five-slot array of zeros, which the loop then sets
        ' to 1 before the second read.
        ReDim ByteUserSecArray(4)
        'FOR CONTROLS
        For li_SecCounter = 0 To ByteUserSecArray.Length - 1
            ByteUserSecArray(li_SecCounter) = "1"
        Next

        ' Second read, with 31, parsed the same way; a 0 at position 0 or 1 clears
        ' gi_AllowProjectControl. This block runs even when gb_SecurityOn is False. It only ever
        ' sets the flag False, so any earlier session value survives otherwise.
        ls_Security = gf_GetSecuritySettings(31, UID, CType(Session("cnGlobal"), OleDb.OleDbConnection), True)
        ' Three passes are used because Replace does not rescan its own output. "|||" becomes
        ' "|1||" after one pass and "|1|1|" after two, so a run of empty fields needs more than
        ' one pass to be filled.
        ls_Security = ls_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        If Left(ls_Security, 1) = "|" Then
            ls_Security = Mid(ls_Security, 2, ls_Security.Length - 2)
        End If
        'Populate Array
        li_SecCounter = 0
        For li_Counter = 0 To Len(Trim(ls_Security)) - 1 Step 2
            Try
                ByteUserSecArray(li_SecCounter) = "1"
            Catch
            End Try

            Try
                ByteUserSecArray(li_SecCounter) = ls_Security.Substring(li_Counter, 1)
            Catch

            End Try
            li_SecCounter = li_SecCounter + 1
        Next

        If ByteUserSecArray(0) = 0 Then Session("gi_AllowProjectControl") = False
        If ByteUserSecArray(1) = 0 Then Session("gi_AllowProjectControl") = False

    End Sub

#Region "Get EL User Security"
    ''' <summary>
    ''' Get user security and sets all variables that we need to hide
    ''' objects on the webpage.
    ''' </summary>
    ''' <param name="UID">User ID</param>
    ''' <returns>Always False; the settings are stored in the session.</returns>
    Private Function fp_GetExpenseLogUserSecurity(ByVal UID As String) As Boolean
        ' Same parsing as the time-card routine, but with 10, and the results go to the expense
        ' flags in the session.
        Dim ByteUserSecArray(23) As Byte
        Dim ls_Security As String
        Dim li_SecCounter As Short

        Session("giAllowToUseEL") = True
        Session("giELAllowUpdate") = True
        Session("giELAllowDelete") = True
        Session("giELReadAllEmpData") = True
        Session("giELAccesTopEval") = True
        Session("giELAllowPrint") = True
        Session("giELAccesBillCol") = True
        Session("giELAllowRemb") = True
        Session("giELAllowMarkPaid") = True
        Session("giELAllowPost") = True
        Session("giELAllowMemo") = True
        Session("gi_ELAllowBilledEdit") = True
        Session("gi_ELAllowPostedEdit") = True
        Session("giELAllowAddNew") = True
        ' These two flags start False instead of True. When security is on they are set from
        ' positions 5 and 13 both ways, so a nonzero value turns them on. With security off, or
        ' for SUPERVISOR, they stay False.
        Session("giELAllowAdjustDate") = False
        Session("giELPostWhenEmpIsMgr") = False
        Session("gi_ELAllowDescriptionEdit") = True
        Session("gi_ELAllow_RUD_EmpMNGR") = True
        Session("gi_ELAllowApproveOwnTime") = True
        Session("ELAllowRead") = True

        'For Supervisor, no security is applied
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            Exit Function
        End If
        For li_SecCounter = 0 To ByteUserSecArray.Length - 1
            ByteUserSecArray(li_SecCounter) = "1"
        Next

        'Obtain security settings from DB
        ls_Security = gf_GetSecuritySettings(10, UID, CType(Session("cnGlobal"), OleDb.OleDbConnection), True)

        'Replacing two bars with placeholders
        ls_Security = ls_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

        'Checking if the first character contains a bar. If it does remove it.
        If Left(ls_Security, 1) = "|" Then
            ls_Security = Mid(ls_Security, 2, ls_Security.Length - 2)
        End If

        'Populate Array
        Dim li_Counter As Short
        li_SecCounter = 0
        ' Same even-position walk as in the time-card routine: each character of the cleaned
        ' string becomes one slot, and a failed conversion leaves the slot at 1.
        For li_Counter = 0 To Len(Trim(ls_Security)) - 1 Step 2
            Try
                ByteUserSecArray(li_SecCounter) = "1"
            Catch ex As Exception

            End Try

            Try

                ByteUserSecArray(li_SecCounter) = ls_Security.Substring(li_Counter, 1)
            Catch ex As Exception

            End Try
            li_SecCounter = li_SecCounter + 1
        Next

        ' With gb_SecurityOn False the function leaves here, so every expense flag keeps its
        ' default and ELAllowRead stays True.
        If Not Session("gb_SecurityOn") = True Then
            Exit Function
        End If
        'Check security
        If ByteUserSecArray(0) = 0 Then Session("giAllowToUseEL") = False
        If ByteUserSecArray(1) = 0 Then Session("giELAllowUpdate") = False
        If ByteUserSecArray(2) = 0 Then Session("giELAllowDelete") = False
        If ByteUserSecArray(3) = 0 Then Session("giELAllowAddNew") = False
        If ByteUserSecArray(4) = 0 Then Session("giELReadAllEmpData") = False

        ' Position 5 sets giELPostWhenEmpIsMgr both ways, unlike most positions, which can only
        ' clear their flag.
        If ByteUserSecArray(5) = 0 Then Session("giELPostWhenEmpIsMgr") = False Else Session("giELPostWhenEmpIsMgr") = True
        If ByteUserSecArray(6) = 0 Then Session("giELAllowPost") = False
        If ByteUserSecArray(7) = 0 Then Session("giELAccesBillCol") = False
        If ByteUserSecArray(9) = 0 Then Session("giELAllowRemb") = False
        If ByteUserSecArray(10) = 0 Then Session("giELAllowMarkPaid") = False
        If ByteUserSecArray(12) = 0 Then Session("giELAccesTopEval") = False
        If ByteUserSecArray(13) = 0 Then
            Session("giELAllowAdjustDate") = False
        Else
            Session("giELAllowAdjustDate") = True
        End If
        If ByteUserSecArray(14) = 0 Then Session("gi_ELAllowBilledEdit") = False
        If ByteUserSecArray(15) = 0 Then Session("gi_ELAllowPostedEdit") = False
        If ByteUserSecArray(16) = 0 Then Session("giELAllowMemo") = False
        If ByteUserSecArray(17) = 0 Then Session("giELAllowPrint") = False
        If ByteUserSecArray(18) = 0 Then Session("gi_ELAllowDescriptionEdit") = False
        If ByteUserSecArray(19) = 0 Then Session("gi_ELAllow_RUD_EmpMNGR") = False
        If ByteUserSecArray(21) = 0 Then Session("gi_ELAllowApproveOwnTime") = False
        ' ELAllowRead ends False when expense logs are disallowed or MainSecurity_EL is False. The
        ' grid then drops the expense query.
        If Session("giAllowToUseEL") = False Or Session("MainSecurity_EL") = False Then
            Session("ELAllowRead") = False
        End If
    End Function
#End Region
#End Region
#Region " Populate Reviewer Grid "
    ''' <summary>
    ''' Fills grdReviewer with time entries and expense logs for the current filters. With
    ''' lb_AllRows True, or on first load, it fetches with the count flag and stores a new row
    ''' count. Otherwise, as for paging and sorting, the count in the session is reused. Any
    ''' exception is swallowed.
    ''' </summary>
    Sub fp_PopulateTEReviewerGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal lb_AllRows As Boolean = False)
        Dim ls_Query As String = String.Empty
        Try
            If PageNumber = 0 Then
                grdReviewer.CurrentPageIndex = 0
            Else
                grdReviewer.CurrentPageIndex = PageNumber
            End If
            ' The page size follows the rows drop-down on every call, so a new choice there takes
            ' effect at once.
            grdReviewer.PageSize = CType(ddRows.SelectedValue, Integer)

            ' The union is built only when both read flags are True, and its two SELECTs must list
            ' the same number of columns in the same order. With both flags False the query stays
            ' empty and the method returns without rebinding.
            If Session("TEAllowRead") = True And Session("ELAllowRead") = True Then
                ls_Query = ff_getTEQuery() & " UNION " & ff_getELQuery()
            ElseIf Session("TEAllowRead") = False And Session("ELAllowRead") = True Then
                ls_Query = ff_getELQuery()
            ElseIf Session("ELAllowRead") = False And Session("TEAllowRead") = True Then
                ls_Query = ff_getTEQuery()
            End If

            If ls_Query = String.Empty Then Exit Sub

            If lb_AllRows = True Or Page.IsPostBack = False Then
                dt = Nothing
                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), ls_Query, PageNumber, CType(ddRows.SelectedValue, Short), fs_MaxRecords, True)
                ' At least 1 is stored, so VirtualItemCount is never zero: 0 rows stores 1, and 37
                ' rows stores 37.
                Session("VirtualItemCount") = IIf(dt.Rows.Count > 0, dt.Rows.Count, 1)
            Else
                dt = Nothing
                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), ls_Query, PageNumber, CType(ddRows.SelectedValue, Short), fs_MaxRecords, False)
            End If

            ' If the session holds no count yet, 1 is used.
            grdReviewer.VirtualItemCount = IIf(Session("VirtualItemCount") Is Nothing, 1, Session("VirtualItemCount"))

            Dim dv As DataView = Nothing
            dv = dt.DefaultView

            ' The default order is newest date first; a sort request replaces it below.
            dv.Sort = "dDate DESC "

            If sortField <> "" Then
                dv.Sort = ""
                ' The direction alternates on each click through ViewState. The first sort gives
                ' ASC and stores True; the next gives DESC and stores False. The flag is shared by
                ' all columns, so moving to another column continues the alternation rather than
                ' restarting at ASC.
                bToggle = CBool(ViewState("bToggle"))
                If bToggle Then
                    dv.Sort = sortField & " DESC "
                Else
                    dv.Sort = sortField & " ASC "
                End If

                'Simply toggle the bToggle search flag
                bToggle = Not bToggle
                ViewState("bToggle") = bToggle
            End If

            grdReviewer.DataSource = Nothing
            dt = Nothing
            ' ToTable copies the rows in view order, so dt now matches the grid item order that
            ' fp_BindSubmitImages relies on.
            dt = dv.ToTable()
            grdReviewer.DataSource = dt
            grdReviewer.DataBind()
            ' This must run after DataBind, when the grid items exist to be searched.
            fp_BindSubmitImages()
        Catch ex As Exception
        End Try
    End Sub
#Region "Bind Submit Image buttons"
    ''' <summary>
    ''' Changing our submit status buttons according to status. 
    ''' </summary>
    Private Sub fp_BindSubmitImages()
        Dim strSubmit As String = ""
        Dim intCtr As Integer
        Dim newimg As System.Web.UI.WebControls.Image

        ' Row N of dt is paired with grid item N, so dt must hold no more rows than the grid
        ' shows.
        For intCtr = 0 To dt.Rows.Count - 1
            newimg = CType(grdReviewer.Items(intCtr).FindControl("imgSubmit"), Image)
            ' Appending "" turns a null status into an empty string, so it falls to Case Else.
            ' Statuses "1" to "4" show the image named after them, for example "3" gives
            ' ~/ImagesButton2007/3.png.
            Select Case dt.Rows(intCtr).Item("ApprovalStatus") & ""
                Case "1", "2", "3", "4"
                    If Not newimg Is Nothing Then newimg.ImageUrl = "~/ImagesButton2007/" & dt.Rows(intCtr).Item("ApprovalStatus") & "" & ".png"
                Case Else
                    ' Any other status hides the submit image for that row.
                    If Not newimg Is Nothing Then CType(grdReviewer.Items(intCtr).FindControl("imgSubmit"), Image).Visible = False
            End Select
        Next
    End Sub
#End Region

#End Region
#Region "Querys for Datagrid"
    ''' <summary>
    ''' Set the dataset querey to menow which timeEntries the user would like 
    ''' </summary>
    ''' <returns></returns>

#Region "GetTeQuery"
    ''' <summary>
    ''' Builds the time-entry SELECT plus a WHERE clause from the date range, the six filter check
    ''' boxes and the user's read rights. The WHERE part alone is also saved in
    ''' Session("TERevSqlWhere"). Any exception, such as a date CDate cannot parse, makes it return
    ''' an empty string.
    ''' </summary>
    Private Function ff_getTEQuery() As String
        Dim ls_str As String = String.Empty
        Dim ls_Select As String

        Try
            ls_Select = "  SELECT" & _
                  " 'Time' as TYPE,TimeEntry.TEID as ID," & _
                  " TimeEntry.EmployeeID as EmployeeID, " & _
                  " TimeEntry.ProjectID as ProjectID," & _
                  " TimeEntry.ActivityID as ItemID, " & _
                  " TimeEntry.TEHours  as Units," & _
                  " TimeEntry.TEDescription as Description, " & _
                  " TimeEntry.TEDate as dDate," & _
                  " TimeEntry.TEBill as Billed, " & _
                  " TimeEntry.TECostRate as CRate," & _
                  " TimeEntry.TEBillRate as BRate," & _
                  " TimeEntry.ApprovalStatus  as ApprovalStatus," & _
                  " TimeEntry.ApprovedBy as ApprovedBy," & _
                  " TimeEntry.TEPosted as Approved, " & _
                  " TransactionTable.TransactionInvNum as InvNum," & _
                  " TimeEntry.TEBillStatus as BillStatus," & _
                  " TEMemoExists as MemoExists, ShowMemoOnInvoice, ShowMemoOnJournal" & _
                  " FROM TimeEntry " & _
                  " LEFT JOIN TransactionTable ON TimeEntry.TransactionID = " & _
                  " TransactionTable.TransactionID "
            ' BETWEEN includes both ends, so entries dated on the From and To days are shown.
            ls_str = " WHERE (TimeEntry.TEDate BETWEEN "

            ls_tempdatefrom = gf_ConvertDateToString(ddFromDay.SelectedValue.Trim(), ddFromMonth.SelectedValue.Trim(), ddFromYear.SelectedValue.Trim())
            ls_tempdateto = gf_ConvertDateToString(ddToDay.SelectedValue.Trim(), ddToMonth.SelectedValue.Trim(), ddToYear.SelectedValue.Trim())
            ' Non-SQL providers need #date# literals, while SQL takes quoted strings. Both pass
            ' through MakeUSDATE.
            If UCase(Session("gs_DataProvider")) <> "SQL" Then
                ls_str = ls_str & "#" & MakeUSDATE(CDate(ls_tempdatefrom), False) & "# AND #" & MakeUSDATE(CDate(ls_tempdateto), False) & "#)"
            Else
                ls_str = ls_str & "'" & MakeUSDATE(CDate(ls_tempdatefrom), False) & "' AND '" & MakeUSDATE(CDate(ls_tempdateto), False) & "')"
            End If

            ' Each check box adds one AND condition. Checking both boxes of a pair (billed and
            ' unbilled, approved and unapproved, submitted and unsubmitted) makes the conditions
            ' exclude each other, and the grid comes back empty.
            If chkBilledOnly.Checked = True Then
                ls_str = ls_str & " AND (TimeEntry.TEBillStatus = 'P') "
            End If
            If chkUnBilledOnly.Checked = True Then
                ls_str = ls_str & " AND (TimeEntry.TEBillStatus IS NULL OR TimeEntry.TEBillStatus <> 'P') "
            End If

            '' 11 jan 10 Approved only
            If chkApprovedOnly.Checked = True Then
                ' Rows with a null TEPosted match neither this test nor the <> -1 test below,
                ' since comparisons with null are not true in SQL.
                ls_str = ls_str & " AND (TimeEntry.TEPosted = -1) "
            End If
            If chkUnApprovedOnly.Checked = True Then
                ls_str = ls_str & " AND (TimeEntry.TEPosted <> -1) "
            End If


            ' Submitted means ApprovalStatus is exactly 1. Unsubmitted covers null or 0, so
            ' statuses 2 to 4 match neither box.
            If chkSubmittedOnly.Checked = True Then
                ls_str = ls_str & " AND (TimeEntry.ApprovalStatus = 1 ) "
            End If
            If chkUnSubmittedOnly.Checked = True Then
                ls_str = ls_str & " AND ((TimeEntry.ApprovalStatus IS NULL) OR (TimeEntry.ApprovalStatus = 0)) "
            End If


            '31st August 2011, this code added for Manager access to TEs and ELs 
            If Session("giTERUDNUrTEs") = False Then
                ' Without rights to read everyone's entries, the user sees their own rows. When
                ' the manager flag is set, they also see rows of employees whose EmpManager is the
                ' user.
                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                    ls_str = ls_str & " AND ((TimeEntry.EmployeeID = '" & Session("gs_UserID").ToString & "') OR (TimeEntry.EmployeeID IN (SELECT EmployeeID FROM Employee WHERE EmpManager='" & Session("gs_UserID").ToString & "'))) "
                Else
                    ls_str = ls_str & " AND (TimeEntry.EmployeeID = '" & Session("gs_UserID").ToString & "') "
                End If
            Else
                ' With full read rights the range comes from ff_GetEmpQuery as a subquery. The
                ' project views filter on ProjectID and all others on EmployeeID.
                If cmbViewBy.Text = Session("gs_Project_CusLabels_0") & "s" Or cmbViewBy.Text = Session("gs_Project_CusLabels_0") & " Groups" Then
                    ls_str = ls_str & " AND TimeEntry.ProjectID IN (" & ff_GetEmpQuery() & ") "
                Else
                    ls_str = ls_str & " AND TimeEntry.EmployeeID IN (" & ff_GetEmpQuery() & ") "
                End If
            End If

            Session("TERevSqlWhere") = ls_str
            ls_Select = ls_Select + ls_str
            Return ls_Select
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
#End Region
#Region "GetELQuery"
    'Datagrid query''
    Private Function ff_getELQuery() As String
        Dim ls_str As String = String.Empty
        Dim ls_Select As String
        Dim ls_tempdatefrom As String
        Dim ls_tempdateto As String
        Try

            ' Mirrors ff_getTEQuery for ExpenseLog, with columns in the same order so the two can
            ' be joined with UNION. Its WHERE part goes to Session("ELRevSqlWhere"), and it uses
            ' its own local date strings rather than the page fields.
            ls_Select = "SELECT 'Expense' as TYPE," & _
                  " ExpenseLog.ELID as ID," & _
                  " ExpenseLog.EmployeeID as EmployeeID," & _
                  " ExpenseLog.ProjectID  as ProjectID," & _
                  " ExpenseLog.ExpID as ItemID," & _
                  " ExpenseLog.ELUnits  as Unit," & _
                  " ExpenseLog.ELDescription as Description, " & _
                  " ExpenseLog.ELDate as dDate," & _
                  " ExpenseLog.ELBillable as  Billed," & _
                  " ExpenseLog.ELCost as CRate," & _
                  "ExpenseLog.ELChgAmt  as BRate," & _
                  " ExpenseLog.ApprovalStatus  as ApprovalStatus," & _
                  " ExpenseLog.ApprovedBy  as ApprovedBy," & _
                  " ExpenseLog.ELPosted as Approved, " & _
                  " TransactionTable.TransactionInvNum as InvNum," & _
                  " ExpenseLog.ELBilled as BillStatus," & _
                  " ELMemoFlag as MemoExists, ShowMemoOnInvoice, ShowMemoOnJournal" & _
                  " FROM ExpenseLog " & _
                  " LEFT JOIN TransactionTable ON ExpenseLog.TransactionID = " & _
                  " TransactionTable.TransactionID "
            ls_str = " WHERE (ExpenseLog.ELDate BETWEEN "

            ls_tempdatefrom = gf_ConvertDateToString(ddFromDay.SelectedValue.Trim(), ddFromMonth.SelectedValue.Trim(), ddFromYear.SelectedValue.Trim())
            ls_tempdateto = gf_ConvertDateToString(ddToDay.SelectedValue.Trim(), ddToMonth.SelectedValue.Trim(), ddToYear.SelectedValue.Trim())
            ' Same inclusive date range and provider-dependent date literal as the time query, so
            ' both halves of the union cover the same days.
            If UCase(Session("gs_DataProvider")) <> "SQL" Then
                ls_str = ls_str & "#" & MakeUSDATE(CDate(ls_tempdatefrom), False) & "# AND #" & MakeUSDATE(CDate(ls_tempdateto), False) & "#)"
            Else
                ls_str = ls_str & "'" & MakeUSDATE(CDate(ls_tempdatefrom), False) & "' AND '" & MakeUSDATE(CDate(ls_tempdateto), False) & "')"
            End If

            If chkBilledOnly.Checked = True Then
                ls_str = ls_str & " AND (ExpenseLog.ELBilled = 'P') "
            End If
            If chkUnBilledOnly.Checked = True Then
                ls_str = ls_str & " AND (ExpenseLog.ELBilled IS NULL OR ExpenseLog.ELBilled <> 'P') "
            End If
            '' 11 jan 10 Approved only
            If chkApprovedOnly.Checked = True Then
                ls_str = ls_str & " AND (ExpenseLog.ELPosted = -1) "
            End If
            If chkUnApprovedOnly.Checked = True Then
                ls_str = ls_str & " AND (ExpenseLog.ELPosted <> -1) "
            End If

            If chkSubmittedOnly.Checked = True Then
                ls_str = ls_str & " AND (ExpenseLog.ApprovalStatus = 1) "
            End If
            If chkUnSubmittedOnly.Checked = True Then
                ls_str = ls_str & " AND ((ExpenseLog.ApprovalStatus IS NULL) OR (ExpenseLog.ApprovalStatus = 0)) "
            End If

            '31st August 2011, this code added for Manager access to TEs and ELs 
            If Session("giELReadAllEmpData") = False Then
                ' The access rule here comes from giELReadAllEmpData and gi_ELAllow_RUD_EmpMNGR,
                ' both set by fp_GetExpenseLogUserSecurity.
                If Session("gi_ELAllow_RUD_EmpMNGR") = True Then
                    ls_str = ls_str & " AND ((ExpenseLog.EmployeeID = '" & Session("gs_UserID").ToString & "') OR (ExpenseLog.EmployeeID in (Select EmployeeID from Employee where EmpManager='" & Session("gs_UserID").ToString & "'))) "
                Else
                    ls_str = ls_str & " AND (ExpenseLog.EmployeeID = '" & Session("gs_UserID").ToString & "') "
                End If
            Else

                If cmbViewBy.Text = Session("gs_Project_CusLabels_0") & "s" Or cmbViewBy.Text = Session("gs_Project_CusLabels_0") & " Groups" Then
                    ls_str = ls_str & " AND ExpenseLog.ProjectID IN (" & ff_GetEmpQuery() & ")"
                Else
                    ls_str = ls_str & " AND ExpenseLog.EmployeeID IN (" & ff_GetEmpQuery() & ")"
                End If
            End If

            Session("ELRevSqlWhere") = ls_str

            ls_Select = ls_Select + ls_str
            Return ls_Select
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region
#End Region
#Region "Employees,Groups,Projects Sub query based on user selection"
    ''' <summary>
    ''' Set the employee query.  Had to figure out which type of information the 
    ''' user wanted.  Group, All, Employee or Vendor.  Time consuming function. 
    ''' </summary>
    ''' <returns></returns> 
    Private Function ff_GetEmpQuery() As String
        Dim ls_ViewBy As String
        Dim ls_str As String

        Try
            ' Returns a subquery of EmployeeIDs, or of ProjectIDs in the two project views, for
            ' the IN (...) filter of both grid queries. A range applies only when both ends are
            ' filled; otherwise the whole set for that view is returned. Exceptions return an
            ' empty string.
            ls_ViewBy = cmbViewBy.Text
            ls_str = "SELECT EmployeeID FROM Employee"

            ' Reads permissions with 16, parsed like the other security strings into 16 slots.
            ' Only position 14 is used below.
            Dim ByteUserSecArray(15) As Byte
            Dim li_SecCounter As Short
            For li_SecCounter = 0 To ByteUserSecArray.Length - 1
                ByteUserSecArray(li_SecCounter) = "1"
            Next

            Dim li_Counter As Short
            Dim ls_Security As String
            ls_Security = gf_GetSecuritySettings(16, CType(Session("gs_UserID"), String), CType(Session("cnGlobal"), OleDb.OleDbConnection), True)
            ls_Security = ls_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            If Left(ls_Security, 1) = "|" Then
                ls_Security = Mid(ls_Security, 2, ls_Security.Length - 2)
            End If
            'Populate Array
            li_SecCounter = 0
            For li_Counter = 0 To Len(Trim(ls_Security)) - 1 Step 2
                Try
                    ByteUserSecArray(li_SecCounter) = "1"
                Catch
                End Try

                Try
                    ByteUserSecArray(li_SecCounter) = ls_Security.Substring(li_Counter, 1)
                Catch

                End Try
                li_SecCounter = li_SecCounter + 1
            Next

            ' lb_LicAllow stays True when there are fewer than 5 paid users or when position 14
            ' holds exactly 1. When it is False, the project views are limited to projects linked
            ' to the user in EmployeeControl with ControlType = 1, unless security is off or the
            ' user is SUPERVISOR.
            Dim lb_LicAllow As Boolean = True
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                lb_LicAllow = True
            ElseIf ByteUserSecArray(14) = 1 Then
                lb_LicAllow = True
            Else
                lb_LicAllow = False
            End If

            Select Case cmbViewBy.SelectedItem.Text
                Case "All " & Session("gs_Employee_CusLabels_0") & "s and " & Session("VNDRCustonLabel") & "s"
                    ' Text ranges compare IDs as strings and include both ends, and single quotes
                    ' are doubled so an ID like O'Neil stays one literal. Example: From "E100" and
                    ' To "E200" keeps everything between them in text order, so "E1500" is
                    ' included.
                    If txtFrom.Text = "" Or txtTo.Text = "" Then
                        ls_str = "SELECT EmployeeID  FROM Employee "
                    Else
                        ls_str = "SELECT EmployeeID FROM Employee where EmployeeID Between '" & txtFrom.Text.Replace("'", "''") & "' AND '" & txtTo.Text.Replace("'", "''") & "'"
                    End If
                Case Session("gs_Employee_CusLabels_0") & "s Only"
                    If txtFrom.Text = "" Or txtTo.Text = "" Then
                        ls_str = "SELECT EmployeeID FROM Employee where isSub=0"
                    Else
                        ls_str = "SELECT EmployeeID  FROM Employee where EmployeeID Between '" & txtFrom.Text.Replace("'", "''") & "' AND '" & txtTo.Text.Replace("'", "''") & "' AND isSub=0"
                    End If
                Case Session("VNDRCustonLabel") & "s Only"
                    If txtFrom.Text = "" Or txtTo.Text = "" Then
                        ls_str = "SELECT EmployeeID FROM Employee where isSub=-1"
                    Else
                        ls_str = "SELECT EmployeeID   FROM Employee where EmployeeID Between '" & txtFrom.Text.Replace("'", "''") & "' AND '" & txtTo.Text.Replace("'", "''") & "' AND isSub=-1"
                    End If
                Case Session("gs_Employee_CusLabels_0") & " Groups"
                    ' In group views the drop-down text is "ID||name", and Split("|")(0) keeps the
                    ' group ID, so "G01||Sales" compares as "G01". Employees match through
                    ' EmployeeGroupDetail, with EGID in range and IsSub = 0.
                    If cmbFrom.Text = "" Or cmbTo.Text = "" Then
                        ls_str = "SELECT EmployeeID  FROM Employee"
                    Else
                        ls_str = "SELECT Distinct Employee.EmployeeID FROM Employee LEFT JOIN employeeGroupDetail ON " & _
                 " employeeGroupDetail.EmployeeID=Employee.EmployeeID " & _
                 " WHERE EGID between '" & cmbFrom.Text.Split("|")(0).Replace("'", "''") & "' AND '" & cmbTo.Text.Split("|")(0).Replace("'", "''") & "' AND Employee.IsSub=0"
                    End If
                Case Session("VNDRCustonLabel") & " Groups"
                    If cmbFrom.Text = "" Or cmbTo.Text = "" Then
                        ' Without a group range the vendor-group view returns only isSub = -1
                        ' rows, while the employee-group view above returns every employee.
                        ls_str = "SELECT EmployeeID  FROM Employee where isSub=-1"
                    Else
                        ls_str = "SELECT Distinct Employee.EmployeeID FROM Employee LEFT JOIN EmployeeGroupDetail ON " & _
                 " EmployeeGroupDetail.EmployeeID=Employee.EmployeeID " & _
                 " WHERE EGID between '" & cmbFrom.Text.Split("|")(0).Replace("'", "''") & "' AND '" & cmbTo.Text.Split("|")(0).Replace("'", "''") & "' AND Employee.IsSub<>0"
                    End If
                Case Session("gs_Project_CusLabels_0") & "s"
                    Dim lb_WhereSet As Boolean = True
                    If txtFrom.Text = "" Or txtTo.Text = "" Then
                        ls_str = "SELECT ProjectID "
                        ls_str = ls_str & "FROM Project "

                        ' The EmployeeControl join goes in before any WHERE, so the licence limit
                        ' and a typed range combine on the same query.
                        If lb_LicAllow = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                            ls_str = ls_str & "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                            ls_str = ls_str & "ON Project.ProjectID = EC.ControlID "
                        End If

                    Else
                        ls_str = "SELECT ProjectID  "
                        ls_str = ls_str & "FROM Project "
                        If lb_LicAllow = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                            ls_str = ls_str & "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                            ls_str = ls_str & "ON Project.ProjectID = EC.ControlID "
                        End If

                        ls_str = ls_str & "WHERE ProjectID BETWEEN '" & txtFrom.Text.Replace("'", "''") & "' AND '" & txtTo.Text.Replace("'", "''") & "' "

                    End If

                Case Session("gs_Project_CusLabels_0") & " Groups"
                    Dim lb_WhereSet As Boolean = True
                    If cmbFrom.Text = "" Or cmbTo.Text = "" Then
                        ls_str = "SELECT ProjectID  FROM Project "
                        If lb_LicAllow = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                            ls_str = ls_str & "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                            ls_str = ls_str & "ON Project.ProjectID = EC.ControlID "
                        End If
                    Else
                        ' DISTINCT keeps a project listed once even when it belongs to several
                        ' groups in the range.
                        ls_str = "SELECT DISTINCT Project.ProjectID FROM Project "
                        ls_str = ls_str & "LEFT JOIN ProjectGroupDetail ON "
                        ls_str = ls_str & " ProjectGroupDetail.ProjectID=Project.ProjectID "
                        If lb_LicAllow = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                            ls_str = ls_str & "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE ControlType = 1 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                            ls_str = ls_str & "ON Project.ProjectID = EC.ControlID "
                        End If
                        ls_str = ls_str & " WHERE PGID between "
                        ls_str = ls_str & "'" & cmbFrom.Text.Split("|")(0).Replace("'", "''") & "' " & "AND " & "'" & cmbTo.Text.Split("|")(0).Replace("'", "''") & "' "

                    End If
            End Select

            ' The SELECT is returned without a terminator, so callers can embed it inside IN
            ' (...).
            Return ls_str
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
#End Region
#Region "data grid events"
    Protected Sub grdReviewer_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdReviewer.ItemDataBound
        ' This is always True, so the ElseIf branch below runs exactly when chkBilled is checked.
        Dim lb_DollarsOn As Boolean = True 'Set it to the appropriate value.
        Select Case e.Item.ItemType
            Case ListItemType.Header
                ' The header check box calls selectAllChk with its own client ID and the grid
                ' name, so one click sets every chkSelected box.
                If Not e.Item.FindControl("chkSelectHeader") Is Nothing Then
                    CType(e.Item.FindControl("chkSelectHeader"), CheckBox).Attributes.Add("onclick", "javascript:selectAllChk('" & CType(e.Item.FindControl("chkSelectHeader"), CheckBox).ClientID & "','chkSelected','grdReviewer',3)")
                End If
            Case ListItemType.Item, ListItemType.AlternatingItem
                Try
                    With e
                        '**********************************
                        'CHECKING BILLED ITEMS
                        '**********************************
                        Dim lbl_DG_Billed As Boolean _
                            = CType(.Item.FindControl("chkBilled"), CheckBox).Checked
                        ' Cell 14 holds the bill status text, and an empty value counts as "N".
                        ' "B" and "P" show "Yes" in RGB 0,0,255 (blue). Anything else shows "No":
                        ' in red when chkBilled is unchecked, and in black when it is checked.
                        ' Exceptions, such as a row without chkBilled, leave the row unchanged.
                        Dim ls_Billed As String = .Item.Cells(14).Text & ""

                        If ls_Billed = "" Then ls_Billed = "N"
                        If lbl_DG_Billed = False Then
                            Select Case ls_Billed
                                Case "B", "P"
                                    .Item.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0, 255)
                                    .Item.Cells(14).Text = "Yes"
                                Case Else
                                    .Item.ForeColor = System.Drawing.Color.FromArgb(0, 255, 0, 0)
                                    .Item.Cells(14).Text = "No"
                            End Select
                        ElseIf lbl_DG_Billed = lb_DollarsOn Then
                            Select Case ls_Billed
                                Case "B", "P"
                                    .Item.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0, 255)
                                    .Item.Cells(14).Text = "Yes"
                                Case Else
                                    .Item.Cells(14).Text = "No"
                                    .Item.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0, 0)
                            End Select
                        End If

                    End With

                Catch ex As Exception
                End Try


            Case Else
        End Select
    End Sub
    Private Sub grdReviewer_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdReviewer.PageIndexChanged
        Try
            ' Paging reuses the stored row count (lb_AllRows False) and clears the grid selection.
            grdReviewer.CurrentPageIndex = e.NewPageIndex
            Call fp_PopulateTEReviewerGrid(grdReviewer.CurrentPageIndex, False)
            grdReviewer.SelectedIndex = -1
        Catch
        End Try
    End Sub
    Private Sub grdReviewer_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdReviewer.SortCommand
        Try
            ' sortField lives only for this request, and the sort applies to the current page
            ' index.
            sortField = e.SortExpression
            Call fp_PopulateTEReviewerGrid(grdReviewer.CurrentPageIndex, False)
            grdReviewer.SelectedIndex = -1
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        grdReviewer.SelectedIndex = -1
        ' Refresh restarts at page 0 with a full refetch and recount, then saves the filters to
        ' the user's settings.
        Call fp_PopulateTEReviewerGrid(0, True)
        'save display settings
        Call fp_SaveDisplaySettings()
    End Sub
    Protected Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        grdReviewer.SelectedIndex = -1
        ' A page size change restarts at page 0 but keeps the stored row count, which does not
        ' depend on page size.
        Call fp_PopulateTEReviewerGrid(0, False)
    End Sub
#End Region
#Region "Approve selected TEEL"
    ''' <summary>
    ''' This Function is used to Approve the selected TimeEntry Or ExpenseLogs
    ''' </summary>
    Private Sub fp_ApproveTEEL()
        ' Walks the grid items and collects the IDs of checked rows the user may approve into one
        ' UPDATE per table. It then runs the updates and refills the grid with a full fetch. Time
        ' rows go to ls_ApproveUpdateQuery and expense rows to ls_RejectUpdateQuery. Both
        ' statements set ApprovalStatus=2, set the posted flag to -1 and record the user in
        ' ApprovedBy.
        Try
            Dim ls_etype As String = String.Empty
            Dim ls_ApproveUpdateQuery As String = String.Empty
            Dim ls_RejectUpdateQuery As String = String.Empty
            Dim ls_ApproveELList As String = String.Empty
            Dim ls_SelectedApproveList As String = String.Empty

            Dim cb As CheckBox
            Dim i As Integer
            Dim j As ApprovalTypes


            For i = 0 To grdReviewer.Items.Count - 1
                'SET LICENSE BASED SECURITY HERE
                If Session("gi_TEAllowApproveOwnTime") = False And (grdReviewer.Items(i).Cells(2).Text.ToUpper = Session("gs_UserID").ToString.ToUpper) Then
                    ' When the user may not approve their own time, rows whose column 2 equals the
                    ' user ID, compared without case, are skipped entirely.
                    Continue For
                End If
                cb = CType(grdReviewer.Items(i).FindControl("chkSelected"), CheckBox)

                If Not cb Is Nothing Then
                    If (cb.Checked = True) Then
                        j = ApprovalTypes.APPROVE
                    Else
                        ' 9 is outside ApprovalTypes, so unchecked rows match no Case below and
                        ' add nothing.
                        j = 9
                    End If
                Else
                    ' A row without chkSelected ends the loop, so no later rows are looked at.
                    Exit For
                End If
                ' Column 17 is compared with the TYPE values 'Time' and 'Expense', and column 15
                ' supplies the row's ID.
                ls_etype = grdReviewer.Items(i).Cells(17).Text

                Select Case ls_etype
                    Case "Expense"
                        ' Expense rows need giELAllowPost, or, for the user's own rows,
                        ' gi_ELAllowApproveOwnTime.
                        If Session("giELAllowPost") = True Then
                            Select Case j
                                Case ApprovalTypes.APPROVE
                                    ' Each checked row rebuilds the whole statement from
                                    ' ff_getSelectedTEID's growing list. After the loop the string
                                    ' holds every selected ID of that type, ending ", )" until it
                                    ' is trimmed below.
                                    ls_RejectUpdateQuery = "UPDATE ExpenseLog SET ApprovalStatus=2,ELPosted=-1, " & _
                                                    "Approvedby='" & Session("gs_UserID").ToString & "' WHERE ELID in ( " & _
                                                    ff_getSelectedTEID(grdReviewer.Items(i).Cells(15).Text, "Expense", ApprovalTypes.APPROVE) & " )"
                            End Select

                        ElseIf Session("gi_ELAllowApproveOwnTime") = True And (grdReviewer.Items(i).Cells(2).Text.ToUpper = Session("gs_UserID").ToString.ToUpper) Then
                            Select Case j
                                Case ApprovalTypes.APPROVE
                                    ls_RejectUpdateQuery = "UPDATE ExpenseLog SET ApprovalStatus=2,ELPosted=-1, " & _
                                                    "Approvedby='" & Session("gs_UserID").ToString & "' WHERE ELID in ( " & _
                                                    ff_getSelectedTEID(grdReviewer.Items(i).Cells(15).Text, "Expense", ApprovalTypes.APPROVE) & " )"
                            End Select

                        End If
                    Case "Time"
                        ' Time rows need giAllowToApproveTEs, or, for the user's own rows,
                        ' gi_TEAllowApproveOwnTime.
                        If Session("giAllowToApproveTEs") = True Then
                            Select Case j
                                Case ApprovalTypes.APPROVE
                                    ls_ApproveUpdateQuery = "UPDATE TimeEntry SET ApprovalStatus=2,TEPosted=-1, " & _
                                                            "Approvedby='" & Session("gs_UserID").ToString & "' WHERE TEID IN ( " & _
                                                            ff_getSelectedTEID(grdReviewer.Items(i).Cells(15).Text, "Time", ApprovalTypes.APPROVE) & " )"
                            End Select

                        ElseIf Session("gi_TEAllowApproveOwnTime") = True And (grdReviewer.Items(i).Cells(2).Text.ToUpper = Session("gs_UserID").ToString.ToUpper) Then

                            Select Case j
                                Case ApprovalTypes.APPROVE
                                    ls_ApproveUpdateQuery = "UPDATE TimeEntry SET ApprovalStatus=2,TEPosted=-1, " & _
                                                            "Approvedby='" & Session("gs_UserID").ToString & "' WHERE TEID IN ( " & _
                                                            ff_getSelectedTEID(grdReviewer.Items(i).Cells(15).Text, "Time", ApprovalTypes.APPROVE) & " )"
                            End Select
                        End If
                End Select
            Next


            ' The IN list ends with a comma before " )". Mid up to LastIndexOf(",") cuts just
            ' before that comma, and " )" is added back. Example: "IN ( '{a}','{b}', )" becomes
            ' "IN ( '{a}','{b}' )".
            If Not String.IsNullOrEmpty(ls_ApproveUpdateQuery) Then
                ls_ApproveUpdateQuery = Mid(ls_ApproveUpdateQuery, 1, ls_ApproveUpdateQuery.LastIndexOf(",")) & " )"
            End If
            If Not String.IsNullOrEmpty(ls_ApproveELList) Then
                ls_ApproveELList = Mid(ls_ApproveELList, 1, ls_ApproveELList.LastIndexOf(",")) & " )"
            End If
            If Not String.IsNullOrEmpty(ls_RejectUpdateQuery) Then
                ls_RejectUpdateQuery = Mid(ls_RejectUpdateQuery, 1, ls_RejectUpdateQuery.LastIndexOf(",")) & " )"
            End If
            If Not String.IsNullOrEmpty(ls_SelectedApproveList) Then
                ls_SelectedApproveList = Mid(ls_SelectedApproveList, 1, ls_SelectedApproveList.LastIndexOf(",")) & " )"
            End If

            ' Each string goes to gf_ExecuteQuery in turn: time first, then expense.
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), ls_ApproveUpdateQuery)
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), ls_ApproveELList)
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), ls_RejectUpdateQuery)
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), ls_SelectedApproveList)

        Catch ex As Exception
            ' A failure anywhere in building or running the updates shows one alert.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Reviewer), "Approve Message", "<script language=Javascript> alert('The selected records could not be approved.'); </script>")
        End Try

        ' The grid is refilled whether or not the updates succeeded, so it shows the database as
        ' it now stands.
        Call fp_PopulateTEReviewerGrid(grdReviewer.CurrentPageIndex, True)
    End Sub
    ''' <summary>
    ''' This function will filter out which Time Entry that should be approved/rejected. 
    ''' </summary>
    ''' <param name="ls_SelectedList">Selected entry ID</param>
    ''' <param name="strType">Time Or Expense</param>
    ''' <param name="approvalType">ApprovalTypes(Approve/Reject/Forward)</param>
    ''' <returns>Appropriate TimeEntry or ExpenseLog</returns>
    Private Function ff_getSelectedTEID(ByVal ls_SelectedList As String, ByVal strType As String, _
                                        ByVal approvalType As ApprovalTypes) As String
        ' Static locals keep their value between calls on the same page instance, which lasts for
        ' one request. Each call appends one ID and returns the whole list so far. Four lists are
        ' kept: approve and reject, for both Time and Expense.
        Static ls_SelectedTEList As String = String.Empty
        Static ls_SelectedTERejectList As String = String.Empty
        Static ls_SelectedApproveList As String = String.Empty
        Static ls_SelectedRejectList As String = String.Empty

        Select Case strType
            Case "Expense"
                Select Case approvalType
                    Case ApprovalTypes.APPROVE
                        If UCase(Session("gs_DataProvider")) = "JET" Then
                            ' JET takes the literal {guid {id}}, while other providers take a
                            ' quoted '{id}'. Every entry ends with a comma that the caller trims.
                            ls_SelectedApproveList = ls_SelectedApproveList & "{guid {" & ls_SelectedList & "}},"
                        Else
                            ls_SelectedApproveList = ls_SelectedApproveList & "'{" & ls_SelectedList & "}',"
                        End If
                        Return ls_SelectedApproveList

                    Case ApprovalTypes.REJECT
                        If UCase(Session("gs_DataProvider")) = "JET" Then
                            ls_SelectedRejectList = ls_SelectedRejectList & "{guid {" & ls_SelectedList & "}},"
                        Else
                            ls_SelectedRejectList = ls_SelectedRejectList & "'{" & ls_SelectedList & "}',"
                        End If
                        Return ls_SelectedRejectList

                End Select
            Case "Time"
                Select Case approvalType
                    Case ApprovalTypes.APPROVE
                        If UCase(Session("gs_DataProvider")) = "JET" Then
                            ls_SelectedTEList = ls_SelectedTEList & "{guid {" & ls_SelectedList & "}},"
                        Else
                            ls_SelectedTEList = ls_SelectedTEList & "'{" & ls_SelectedList & "}',"
                        End If
                        Return ls_SelectedTEList

                    Case ApprovalTypes.REJECT
                        If UCase(Session("gs_DataProvider")) = "JET" Then
                            ls_SelectedTERejectList = ls_SelectedTERejectList & "{guid {" & ls_SelectedList & "}},"
                        Else
                            ls_SelectedTERejectList = ls_SelectedTERejectList & "'{" & ls_SelectedList & "}',"
                        End If
                        Return ls_SelectedTERejectList

                End Select
        End Select
        ' Other types or approval kinds return an empty string and leave the lists unchanged.
        Return String.Empty
    End Function

#End Region
    ''' <summary>
    ''' Is NUll checks to see if the value is null or checks if conversion was possible
    ''' </summary>
    ''' <param name="objParam">Your parameter</param>
    ''' <returns>A boolean value indicating if the parameter is null or not.</returns>
    ''' <remarks></remarks>
    Protected Function ff_IsNull(ByVal objParam As Object) As Boolean
        Try
            ' DBNull gives False. Any other value is returned converted to Boolean, so a True
            ' value gives True, and a value that cannot be converted gives False.
            If IsDBNull(objParam) Then Return False
            Return CType(objParam, Boolean)
        Catch ex As Exception
            Return False
        End Try
    End Function
#Region "Approving Reject"
    ''' <summary>
    ''' The image button and the link both approve through fp_ApproveTEEL.
    ''' </summary>
    Protected Sub cmdApprove_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdApprove.Click
        Call fp_ApproveTEEL()
    End Sub
    Protected Sub lnkApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkApprove.Click
        Call fp_ApproveTEEL()
    End Sub
    ''' <summary>
    ''' Same as cmdRefresh_Click: page 0, full recount, then the settings are saved.
    ''' </summary>
    Protected Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        grdReviewer.SelectedIndex = -1
        Call fp_PopulateTEReviewerGrid(0, True)
        'save displayu settings
        Call fp_SaveDisplaySettings()
    End Sub

#End Region
#Region "Submit all TE/EL"
    ''' <summary>
    ''' Event handler that submits everything back through Bottom TimeEntryform to parent if clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        Call fp_SubmitAll()
    End Sub
    Protected Sub lnkSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        Call fp_SubmitAll()
    End Sub
    ''' <summary>
    ''' Collects the IDs of checked rows into a time array and an expense array, stores them in the
    ''' session and redirects to SubmitForm.aspx. The three keys are cleared first, so a later empty
    ''' selection leaves no IDs from an earlier one.
    ''' </summary>
    Private Sub fp_SubmitAll()
        Me.MaintainScrollPositionOnPostBack = False

        'CHECK FOR GRID EMPTY
        If grdReviewer.Items.Count = 0 Then Exit Sub

        'CLEAR ANY SUBMIT DATA
        Session("SubmitTEIDs") = Nothing
        Session("SubmitFilterOn") = Nothing
        Session("SubmitELIDs") = Nothing

        'ADDING THE TIMEENTRY IDS AND EXPENSELOG IDS TO THE ARRAY 
        Dim litotCount As Integer = 0
        Dim li_ELCounter As Integer = 0

        ' Both arrays are sized to all grid items and shrunk after the loop.
        Dim ls_SelectedIDs(grdReviewer.Items.Count - 1) As String
        Dim ls_SelectedELIDs(grdReviewer.Items.Count - 1) As String

        For Each selItem As DataGridItem In grdReviewer.Items

            ' The select check box is taken as the second control in the first cell. Any type
            ' other than "Time" counts as expense.
            Dim cb As CheckBox = CType(selItem.Cells(0).Controls(1), CheckBox)
            If cb.Checked = True Then

                If selItem.Cells(17).Text.Trim = "Time" Then
                    ls_SelectedIDs(litotCount) = selItem.Cells(15).Text
                    litotCount += 1
                Else
                    ls_SelectedELIDs(li_ELCounter) = selItem.Cells(15).Text
                    li_ELCounter += 1
                End If
            End If
        Next
        ' ReDim Preserve to count - 1 gives an empty array when the count is 0. Example: 3 time
        ' rows and no expense rows give lengths 3 and 0.
        ReDim Preserve ls_SelectedIDs(litotCount - 1)
        ReDim Preserve ls_SelectedELIDs(li_ELCounter - 1)

        ' With nothing checked in either array the user gets an alert, and no session key is set.
        If ls_SelectedIDs.Length < 1 And ls_SelectedELIDs.Length < 1 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Reviewer), "Alert Message", "<script language=Javascript> alert('None of the time or expense records have been selected.'); </script>")
            Exit Sub
        End If
        Session.Add("SubmitTEIDs", ls_SelectedIDs)
        Session.Add("SubmitELIDs", ls_SelectedELIDs)
        Session.Add("SubmitFilterOn", True)
        Session.Add("TEReviewer", True)

        Me.MaintainScrollPositionOnPostBack = False
        fp_SaveDisplaySettings()
        ' The settings are saved before Response.Redirect, which ends the current response.
        Response.Redirect("SubmitForm.aspx")
    End Sub

#End Region
#Region "Save filter settings in the DB.T,E_Settings"
    ''' <summary>
    ''' We save the user history information here in the Reviewer. Saving their last settings for the next time they login. 
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        ' Writes the filters to the session and, as one comma-separated string, to the user's
        ' TEREV_Setting. fp_GetLastUserInfo reads the fields back by position, so this order must
        ' match its order. Errors are swallowed.
        Try
            Session("TERevViewBy") = CType(cmbViewBy.SelectedIndex, Integer)
            Session("TERevEmpFrom") = txtFrom.Text.Trim
            Session("TERevEmpTo") = txtTo.Text.Trim
            Session("TERevDateFrom") = gf_ConvertDateToString(ddFromDay.SelectedValue.Trim(), ddFromMonth.SelectedValue.Trim(), ddFromYear.SelectedValue.Trim())
            Session("TERevDateTo") = gf_ConvertDateToString(ddToDay.SelectedValue.Trim(), ddToMonth.SelectedValue.Trim(), ddToYear.SelectedValue.Trim())
            Session("TERevddRows") = CType(ddRows.SelectedValue, String) & ""
            Dim ls_UserID As String = Session("gs_UserID").ToUpper()

            Dim ls_Setting As String
            ' Field order: view index, From, To, date from, date to, rows, then six check boxes.
            ' CType of a Boolean to Int32 gives -1 for True and 0 for False. Example:
            ' "1,E100,E200,d1,d2,25,-1,0,0,0,0,0". Fields are split on commas, so a value
            ' containing a comma shifts every later position.
            ls_Setting = CInt(Session("TERevViewBy"))
            ls_Setting = ls_Setting + "," + Session("TERevEmpFrom")
            ls_Setting = ls_Setting + "," + Session("TERevEmpTo")
            ls_Setting = ls_Setting + "," + Session("TERevDateFrom")
            ls_Setting = ls_Setting + "," + Session("TERevDateTo")
            ls_Setting = ls_Setting + "," + Session("TERevddRows")
            ls_Setting = ls_Setting + "," + CType(chkApprovedOnly.Checked, Int32).ToString
            ls_Setting = ls_Setting + "," + CType(chkUnApprovedOnly.Checked, Int32).ToString
            ls_Setting = ls_Setting + "," + CType(chkSubmittedOnly.Checked, Int32).ToString
            ls_Setting = ls_Setting + "," + CType(chkUnSubmittedOnly.Checked, Int32).ToString
            ls_Setting = ls_Setting + "," + CType(chkBilledOnly.Checked, Int32).ToString
            ls_Setting = ls_Setting + "," + CType(chkUnBilledOnly.Checked, Int32).ToString
            ' The string is stored per user, keyed by the upper-cased user ID that
            ' fp_GetLastUserInfo also uses.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "TEREV_Setting", ls_Setting, True, ls_UserID)
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Get Employee UserId last settings for Reviewer Grid"
    ''' <summary>
    ''' Fill Reviewer History settings
    ''' </summary>
    ''' <remarks>  </remarks>
    Private Sub fp_GetLastUserInfo()
        ' On Error Resume Next skips any failing line and continues with the next. A bad date or
        ' an absent drop-down value therefore skips only that assignment.
        On Error Resume Next
        Dim li_ViewBy As Int32
        Dim ls_SavedSettings As String
        Dim lsa_SavedSettings() As String
        Dim ls_UserID As String

        ls_UserID = UCase(Session("gs_UserID"))

        ' The default "0" splits into one element, and UBound > 1 needs at least three. A user
        ' with no saved settings keeps today's dates and the other defaults.
        ls_SavedSettings = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "TEREV_Setting", "0", True, ls_UserID)
        lsa_SavedSettings = Split(ls_SavedSettings, ",")

        If UBound(lsa_SavedSettings) > 1 Then
            Session("TERevViewBy") = lsa_SavedSettings(0)
            ' Selecting the saved view here is what fp_SetCustumLabels and fp_FillFromToCombos
            ' read next in Page_Load.
            cmbViewBy.SelectedIndex = Session("TERevViewBy")
            Session("TERevEmpFrom") = lsa_SavedSettings(1)
            txtFrom.Text = Session("TERevEmpFrom")
            Session("TERevEmpTo") = lsa_SavedSettings(2)
            txtTo.Text = Session("TERevEmpTo")
            Session("TERevDateFrom") = lsa_SavedSettings(3)
            Dim ldt_Temp As DateTime
            ' CDate parses the stored date string with the current culture, and its parts then
            ' select the drop-down items.
            ldt_Temp = CDate(Session("TERevDateFrom"))
            ddFromDay.SelectedValue = ldt_Temp.Day
            ddFromMonth.SelectedValue = ldt_Temp.Month
            ddFromYear.SelectedValue = ldt_Temp.Year
            Session("TERevDateTo") = lsa_SavedSettings(4)
            ldt_Temp = CDate(Session("TERevDateTo"))
            ddToDay.SelectedValue = ldt_Temp.Day
            ddToMonth.SelectedValue = ldt_Temp.Month
            ddToYear.SelectedValue = ldt_Temp.Year
            Session("TERevddRows") = lsa_SavedSettings(5)
            ddRows.SelectedValue = Session("TERevddRows")

            ' The stored -1 and 0 convert back to True and False.
            chkApprovedOnly.Checked = CType(lsa_SavedSettings(6), Boolean)
            chkUnApprovedOnly.Checked = CType(lsa_SavedSettings(7), Boolean)
            chkSubmittedOnly.Checked = CType(lsa_SavedSettings(8), Boolean)
            chkUnSubmittedOnly.Checked = CType(lsa_SavedSettings(9), Boolean)
            chkBilledOnly.Checked = CType(lsa_SavedSettings(10), Boolean)
            chkUnBilledOnly.Checked = CType(lsa_SavedSettings(11), Boolean)

        End If
    End Sub
#End Region
#Region "Close button with durred settings"
    Protected Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_SaveDisplaySettings()
        ' Saves the settings, then registers a script that calls LogoutNavigator when the page
        ' reaches the browser.
        Page.ClientScript.RegisterClientScriptBlock(GetType(Reviewer), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    Protected Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_SaveDisplaySettings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(Reviewer), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    ''' <summary>
    ''' Values used by ff_getSelectedTEID. fp_ApproveTEEL passes APPROVE, or 9 for unchecked rows,
    ''' which is outside this enum.
    ''' </summary>
    Private Enum ApprovalTypes
        SUBMIT = 1
        APPROVE = 2
        FORWARD = 3
        REJECT = 4
        UNSUBMIT = 0
    End Enum
#End Region
End Class
