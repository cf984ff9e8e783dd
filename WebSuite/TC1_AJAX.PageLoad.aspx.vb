' Sets up a time-entry sheet page and handles its grid sorting, grid paging and view switching.
' Every load first rejects a session whose stored ID no longer matches, or a user without the page
' permission, by writing a message and ending the response. On first load the page clears and
' refetches the employee, vendor, project and activity tables into Session, applies custom labels,
' and builds the entry query from the Session keys TCSV_Select, TCSV_Where, gs_EmpFilter and
' TCSV_OrderBy. The sort and paging handlers reuse that stored query text, so the first-load setup
' must run before either can return rows. fp_GetCurrentIDs runs at the end of every load, postback
' or not.
#Region "Imports"

Imports System.Data.OleDb
Imports System.Web.UI.WebControls

#End Region

Partial Public Class TC1_AJAX
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    'View BY dropdown      0-Employee,   1-Project,  2-Vendor
    'DECLARATIONS

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    ''' <summary>
    ''' Context.ApplicationInstance is typed as HttpApplication, so returning it as ASP.global_asax
    ''' relies on an implicit narrowing conversion that is checked at run time.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property


    'END DECLARATIONS
    'PAGE LOAD
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stamped on every request, postbacks included, and before the session check below, so
        ' even a rejected request updates it.
        Session("Timercount") = Now()

        ' A session that has been replaced gets a new SessionID, so the stored ID no longer
        ' matches; a missing stored ID compares as an empty string and also fails. Response.End
        ' stops the page here, so nothing below runs for such a request.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' A missing permission value compares equal to False in this late-bound comparison, so a
        ' user with no stored permission is refused as well.
        If Session("MainSecurity_TC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have BillQuick Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        'This variable tells us if this page was loaded or not
        Session("IS_FRMTC1_LOADED") = True

        ' Refreshed on every load, postbacks included, so a label change in Session shows up
        ' without a first load.
        lblProjectName.Text = Session("gs_Project_CusLabels_0") & " Name:"
        lblActivityID.Text = Session("Activity_CustomLabel") & ":"

        ' The provider name is compared in upper case, so "jet" and "Jet" also pick the Access
        ' mode; every other provider name gets the SQL mode.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            ' A new helper is built on each load, so any properties set on it further down last
            ' only for the current request.
            obj_GetDataTable = New WebSuite.AJAXEngine.GetDataTables(CType(Session("cnGlobal"), OleDbConnection), WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New WebSuite.AJAXEngine.GetDataTables(CType(Session("cnGlobal"), OleDbConnection), WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        ' Hands the decimal-place count to the page so client-side formatting can use it.
        txtDecPlaces.Value = Session("No_Decimals")

        'New Global Client Variable
        gp_AddGlobalClientVar(Page)

        'If it is the first time the page is loaded
        If IsPostBack = False Then
            '*****
            'Reset the Project, Employee , Activity Arrays
            '*****
            Session("TcSVEmpVenTableAJAX") = Nothing
            ' These keys are filled again further down, only after the employee filter and the
            ' other fetch settings are known.
            Session("TcSVEmployeeTableAJAX") = Nothing
            Session("TcSVVendorTableAJAX") = Nothing
            Session("TcSVProjectTableAJAX") = Nothing
            Session("TcSVActivityTableAJAX") = Nothing

            lblCompany.Text = Session("CoName")

            'SELECTS ARRAY ELEMENTS
            Session("ReturnURL") = "TimeExpense\TC1_ajax.aspx"

            'Fill the custom labels for the Filter Options
            'View By radio buttons depended from user defined labels
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            ' Items are addressed by position, so the list must keep the order 0 Employee, 1
            ' Project, 2 Vendor for these labels and for the index checks later in the file.
            cmbViewBy.Items(1).Text = Session("gs_Project_CusLabels_0")
            cmbViewBy.Items(2).Text = Session("VNDRCustonLabel")

            'Custom check box labels
            chkFlag1.Text = Session("TECustomLabelFlag1")

            chkFlag2.Text = Session("TECustomLabelFlag2")

            chkFlag3.Text = Session("TECustomLabelFlag3")

            fp_ControlStylesforMAC()

            'Get Permissions on EE grid
            fp_GetTimeCardUserSecurity((Session("gs_UserID")))

            fp_GetOtherSettings()
            'Custom start time and end time
            Call PopulateStartTimeAndEndTimeCombos(ddStartTime, ddStopTime, Session("SSTimeIncr"))

            ' Client-side handlers are attached only on first load; postbacks rely on what this
            ' call already set up.
            fp_ControlAttributes()

            ' security to set the filter
            If Session("giTERUDNUrTEs") = False Then
                ' The user-only filter applies only when both flags are off. For a user ID of
                ' O'Neil it becomes " AND (EmployeeID='O''Neil') ", with the quote doubled so the
                ' literal stays intact.
                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                    Session("gs_EmpFilter") = ""
                Else
                    Session("gs_EmpFilter") = " AND (EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
                End If
            Else
                Session("gs_EmpFilter") = ""
            End If

            Dim bSortExpressSelected As Boolean
            bSortExpressSelected = chkFilters.Checked

            ' Starts with a WHERE clause for an empty employee ID, so until the user picks someone
            ' the query matches only rows whose EmployeeID is ''.
            Session("TCSV_Select") = "SELECT TEID, TEDate, ProjectID, EmployeeID, ActivityID, aHours, TEHours, TEDescription, ProjectName, TEBill, TEPosted, TEBillStatus, TEMemoExists FROM TimeEntry "
            Session("TCSV_Where") = "WHERE EmployeeID = '' "
            ' Pieces are joined in a fixed order: select, where, filter, order. If TCSV_OrderBy
            ' holds nothing yet, it adds nothing and the query ends with the filter and ";".
            Session("TCSV_sSQL") = Session("TCSV_Select") & Session("TCSV_Where") & Session("gs_EmpFilter") & Session("TCSV_OrderBy") & ";"

            'Setting to ignore overtime rates
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = CType(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_FRMTIMECARD_IGNORE_OT", "0", False, ""), Boolean)

            'Initialize the current ID fields
            Session("TCSV_CurrentProjectID") = ""
            Session("TCSV_CurrentEmployeeID") = ""
            Session("TCSV_CurrentActivityID") = ""
            ' Called after the current IDs are cleared, so anything it stores in those keys is not
            ' overwritten by the clearing above.
            fp_GetLastUserInfo()

            'There is a change in the selected radio button
            Session("TCSV_ReFillDDs") = True

            'Initialize the ID values of the last combos selection.
            Session("TCSV_LastProjectID") = ""
            Session("TCSV_LastEmployeeID") = ""
            Session("TCSV_LastActivityID") = ""

            '**************************
            'Get Data tables to populate the cmb2, cmb1D and the txt2 controls
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                ' The two text boxes swap meaning with the view. In Employee or Vendor view
                ' txtEmpProj holds the employee or vendor and txtEmpProj2 the project; in Project
                ' view it is the other way round.
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text
            Else
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            End If
            obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
            obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
            obj_GetDataTable.FiltersONOFF = chkFilters.Checked
            obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
            ' Falls back to 1000 rows when no limit is stored.
            If Session("MaximumRecords") IsNot Nothing Then
                obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
            Else
                obj_GetDataTable.MaximumRecords = 1000
            End If
            If Session("UseProjectCtrl") IsNot Nothing Then
                obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
            Else
                ' Writes the default back so later reads of UseProjectCtrl find False instead of
                ' nothing.
                Session("UseProjectCtrl") = False
                obj_GetDataTable.ProjectControl = False
            End If
            ' These three security flags are the same Session values used to build gs_EmpFilter
            ' above, so the fetched lists follow the same rules as the grid filter.
            obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
            obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
            obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")
            ' All five lists are fetched as active records for the time card page and stored under
            ' the Session keys cleared at the start of this branch.
            Session("TcSVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.EmpVen, _
                                                                            BQENUMS.DORVEDOR_Status.Active, _
                                                                            BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Employees, _
                                                                            WebSuite.BQENUMS.DORVEDOR_Status.Active, _
                                                                            WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSVVendorTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Vendors, _
                                                                            WebSuite.BQENUMS.DORVEDOR_Status.Active, _
                                                                            WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSVProjectTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Projects, _
                                                                            WebSuite.BQENUMS.DORVEDOR_Status.Active, _
                                                                            WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSVActivityTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Activities, _
                                                                                 WebSuite.BQENUMS.DORVEDOR_Status.Active, _
                                                                                  WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

            'Initialize the current calendar date.
            'FORMAT CURRENT DATE AND SAVE APPROPRIATE CURRENT DATE FORMAT
            'TODAY'S DATE BASED ON USER'S PREFERRED CULTURE.
            'Format the current date.
            On Error Resume Next
            ' On Error Resume Next above stays in effect only for the date and calendar settings
            ' below. A value missing from a date list is skipped silently.
            ddMonth2.SelectedValue = Month(Now())
            ddDay2.SelectedValue = Day(Now())


            ddYear2.SelectedValue = Year(Now())
            ' A stored "0" keeps the calendar default. Any other value is shifted down by one to
            ' fit the FirstDayOfWeek enum, which starts at Sunday = 0, so a stored "2" gives
            ' Monday.
            If Session("FirstDayOfWeek") <> "0" Then Calendar1.FirstDayOfWeek = CType(CInt(Session("FirstDayOfWeek")) - 1, System.Web.UI.WebControls.FirstDayOfWeek)
            ' Restores normal error handling, so failures in the rest of the load are raised
            ' again.
            On Error GoTo 0

            'Set these buttons to enabled

            cmdCancelAll.Enabled = True
            ' Every action button and its matching link start enabled; setSecurity runs afterwards
            ' and can narrow this.
            lnkCancelAll.Enabled = True
            cmdDelete.Enabled = True
            lnkDelete.Enabled = True
            cmdSubmit.Enabled = True
            lnkSubmit.Enabled = True
            cmdPrint.Enabled = True
            lnkPrint.Enabled = True
            cmdUpdate.Enabled = True
            lnkUpdate.Enabled = True
            cmdSave.Enabled = True
            lnkSave.Enabled = True

            ' Must run after the buttons are enabled above, or the enabling would undo whatever it
            ' restricts.
            setSecurity()


            ' All filter settings here are applied before fp_Refresh below, so the first refresh
            ' already shows the submitted entries.
            If Session("ShowSubmitted") = True Then

                ' Only the part before the first ";" is used as the employee, so "E01;Smith" puts
                ' "E01" in the box and switches to Employee view.
                If Session("ShowSubmittedEmpID").ToString.Length > 0 Then
                    cmbViewBy.SelectedIndex = 0
                    txtEmpProj.Text = Session("ShowSubmittedEmpID").ToString.Split(";"c)(0)
                End If

                Session("ShowSubmittedEmpID") = ""
                ' The user ID has its quotes doubled before it goes into this clause, the same way
                ' as in the employee filter.
                Session("ApprovedBy") = "AND ApprovedBy='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "'"
                cmbPeriod.SelectedValue = "All"
                chkSubmitted.Checked = True

            End If
            ' Runs only after the query, filters, lists and button states are all set.
            fp_Refresh(0)

            ' When the user may add entries, the page opens straight into a new entry by calling
            ' the click handler directly.
            If cmdNew.Enabled = True Then
                cmdNew_Click(cmdNew, Nothing)
            End If
            'Set rich calendar datetext box location
            gp_SetDDmonthDDdayLocation(ddMonth, ddDay)
            ' Both date picker pairs, the entry date and the second date set, are positioned.
            gp_SetDDmonthDDdayLocation(ddMonth2, ddDay2)

        Else
            ' On postback no data is refetched; only the cover image and the project name are
            ' restored.
            If Session("NewEntry") = True Then
                ImgCover.Visible = False


            End If
            'Refreshes the project name during postback
            txtProjectName.Text = Request.Form("txtProjectName")
        End If
        ' Runs on every load after either branch, so the current IDs reflect this request's
        ' control values.
        fp_GetCurrentIDs()

    End Sub
    ''' <summary>
    ''' Adds client-side script hooks as attributes: lookup behaviour for the three ID boxes, hover
    ''' images for the buttons, time and date recalculation, and number and length checks.
    ''' </summary>
    Private Sub fp_ControlAttributes()


        ' Each lookup box passes cmbViewBy so the client script can tell which kind of list to
        ' search; browser autocomplete is turned off so it does not cover the match list.
        txtActivity.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtActivity.Attributes.Add("autocomplete", "off")
        txtActivity.Attributes.Add("onblur", "javascript:hideListbox('lstMatch')")

        txtEmpProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj.Attributes.Add("autocomplete", "off")
        ' The two ID boxes also pass their own name when closing the match list, unlike the
        ' activity box.
        txtEmpProj.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj')")

        txtEmpProj2.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj2.Attributes.Add("autocomplete", "off")
        txtEmpProj2.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj2')")

        ' Each button swaps between a glow image on hover and its normal image on mouse out.
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/update.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/delete.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")
        cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
        cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")
        cmdCancelAll.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancelAll.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")
        lstcmbEmp1.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstcmbEmp1.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        lstcmbEmp2.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstcmbEmp2.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        lstActivity.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstActivity.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        ' Changing either time list recalculates the hours on the client.
        ddStartTime.Attributes.Add("onchange", "javascript:calculatetime()")
        ddStopTime.Attributes.Add("onchange", "javascript:calculatetime()")

        lnkFind.Attributes.Add("href", "javascript:FindScreen()")

        txtaHours.Attributes.Add("onblur", "javascript:ChangeAHrs()")
        txtTEHours.Attributes.Add("onblur", "javascript:ChangeBHrs()")

        ' Rates and tax amounts are checked as numbers when the field loses focus.
        txtTECostRate.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTEBillRate.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTETax1.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTETax2.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTETax3.Attributes.Add("onblur", "javascript:validateNumbers(this)")

        'Date format functions
        ddDay.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddMonth.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddYear.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")

        ddDay2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddMonth2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddYear2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")

        ' The today, next and previous links move the first date trio; the links ending in 2 move
        ' the second.
        lnkToday.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','today')")
        lnkNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','next')")
        lnkPreviousDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','previous')")
        lnkToday2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','today')")
        lnkNextDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','next')")
        lnkPreviousDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','previous')")

        ' Limits the description to 100 characters on the client.
        txtTEDescription.Attributes.Add("onblur", "javascript:checklength(this, '100')")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/time_and_expense/time_entry_sheet_view.htm','false')")

        ' The click handlers return the script's result, so a false result from PrintTEReport
        ' cancels the button's postback.
        lnkPrintTE.Attributes.Add("onclick", "javascript:return PrintTEReport('SheetView','TC1')")
        cmdPrint.Attributes.Add("onclick", "javascript:return PrintTEReport('SheetView','TC1')")
        lnkPrint.Attributes.Add("onclick", "javascript:return PrintTEReport('SheetView','TC1')")


        'Show Last Fifty Entries
        lnkLastTen.Attributes.Add("href", "javascript:OpenPage('LastFifty.aspx','LastFifty')")
    End Sub
    'END FORMS AND COMBOS

    'GRID EVENTS CODE
    'SORT
    Private Sub gridTE_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridTE.SortCommand
        ' Only a sort expression declared on one of gridTE's columns goes on into the ORDER BY
        ' text built below; any other value leaves the grid as it was.
        If Not fp_IsGridSortExpression(e.SortExpression.ToString) Then Exit Sub

        'set Sort Order to ASC first
        Dim strSortField As String
        ' Clicking the same column again flips its direction, and a new column always starts
        ' ascending. For example, TEDate gives "TEDate ASC", TEDate again gives "TEDate DESC",
        ' then ProjectID gives "ProjectID ASC".
        If Session("TCSV_LastSortField") = e.SortExpression.ToString Then
            'if this was the field clicked before then toggle the sort order
            If Session("TCSV_LastSortOrder") = "ASC" Then
                strSortField = e.SortExpression.ToString & " DESC"
                Session("TCSV_LastSortOrder") = "DESC"
            Else
                strSortField = e.SortExpression.ToString & " ASC"
                Session("TCSV_LastSortOrder") = "ASC"
            End If
        Else
            strSortField = e.SortExpression.ToString & " ASC"
            Session("TCSV_LastSortOrder") = "ASC"
        End If
        Session("TCSV_OrderBy") = "ORDER BY " & strSortField
        ' The stored query is rebuilt with the new order, so later paging keeps this sort.
        Session("TCSV_sSQL") = Session("TCSV_Select") & Session("TCSV_Where") & Session("gs_EmpFilter") & Session("TCSV_OrderBy") & ";"
        ' Fetches only the current page, with ddRows as the page size and the stored
        ' MaximumRecords as the row limit.
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("TCSV_sSQL")), CShort(gridTE.CurrentPageIndex), CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
        BindGrid(gridTE, dt)
        ' Columns 7 and 8 follow the visibility of the two hours boxes, so these indices must
        ' match the grid's column order.
        If txtaHours.Visible = False Then
            gridTE.Columns(7).Visible = False
        Else
            gridTE.Columns(7).Visible = True
        End If
        If txtTEHours.Visible = False Then
            gridTE.Columns(8).Visible = False
        Else
            gridTE.Columns(8).Visible = True
        End If

        ' Applied after the rebind, so it acts on the rows just bound.
        fp_ColorCoding()
        ' Stored only after the order is built, so the next click compares against this column.
        Session("TCSV_LastSortField") = e.SortExpression.ToString

        'Reset SLTEsIndex so that item is not selected in edit mode
        gridTE.SelectedIndex = -1

        'Save Sorting Field
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "TCSV_GRID_SORTFLD", strSortField, True, CStr(Session("gs_UserID").ToUpper))
    End Sub

    'Checks that the sort expression belongs to one of the grid's own columns
    Private Function fp_IsGridSortExpression(ByVal sortExpression As String) As Boolean
        ' Columns without a sort expression are skipped, so an empty expression never matches. The
        ' comparison is exact and case-sensitive.
        For Each column As DataGridColumn In gridTE.Columns
            If Not String.IsNullOrEmpty(column.SortExpression) AndAlso column.SortExpression = sortExpression Then
                Return True
            End If
        Next
        Return False
    End Function

    'going to a different page in a multi page grid layout
    Private Sub gridTE_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridTE.PageIndexChanged
        ' The new index is set before fetching, and the stored query text is reused, so the
        ' current sort and filters carry over to the new page.
        gridTE.CurrentPageIndex = e.NewPageIndex
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("TCSV_sSQL")), CShort(e.NewPageIndex), CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
        BindGrid(gridTE, dt)
        If txtaHours.Visible = False Then
            gridTE.Columns(7).Visible = False
        Else
            gridTE.Columns(7).Visible = True
        End If
        If txtTEHours.Visible = False Then
            gridTE.Columns(8).Visible = False
        Else
            gridTE.Columns(8).Visible = True
        End If

        fp_ColorCoding()
        'Sets the Currently selected grid item back to default, so that the grid can be reloaded and not be in edit mode
        gridTE.SelectedIndex = -1
    End Sub
    'EDIT LOAD FOR GRID VIEWS
    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        ' The entry fields are emptied because the two ID boxes swap meaning between views.
        txtEmpProj.Text = String.Empty
        txtEmpProj2.Text = String.Empty
        txtActivity.Text = String.Empty
        txtTEDescription.Text = String.Empty
        txtProjectName.Text = String.Empty

        ' Project view clears both the current project and the current employee; Employee and
        ' Vendor views clear only the project.
        If cmbViewBy.SelectedIndex = 0 Then
            'View by Employee Radio button
            Session("TCSV_CurrentProjectID") = ""
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            ' The last-entries link is hidden only in Project view.
            lnkLastTen.Visible = True
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            'View by Project
            Session("TCSV_CurrentProjectID") = ""
            Session("TCSV_CurrentEmployeeID") = ""
            lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"
            Session("ViewBy") = Session("gs_Project_CusLabels_0")
            lnkLastTen.Visible = False
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            'View by Vendors
            Session("TCSV_CurrentProjectID") = ""
            lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            Session("ViewBy") = Session("VNDRCustonLabel")
            lnkLastTen.Visible = True
        End If

        'There is a change in the selected radio button
        'Refill the empcmb and the projcmb at the next postback
        Session("TCSV_ReFillDDs") = True


        ' Runs after the labels and the refill flag are set for the new view.
        fp_Refresh(0)
    End Sub
    ''' <summary>
    ''' Loading the chosen entry is handed to FillTimeEntryDetails; sorting and paging reset
    ''' SelectedIndex to -1, so a new page does not fire this for a stale row.
    ''' </summary>
    Private Sub gridTE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridTE.SelectedIndexChanged
        FillTimeEntryDetails()
    End Sub

End Class
