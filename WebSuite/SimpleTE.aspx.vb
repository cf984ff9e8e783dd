Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Public Class TimeExpense_SimpleTE
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The WithEvents fields bind to the controls declared in the page markup. The grid has one row
    ''' per project, activity and description combination. As Page_Load and fp_Refresh index it,
    ''' column 0 holds the project ID, column 1 the activity ID, columns 3 through 9 the seven day
    ''' slots and column 10 the week total.
    ''' </summary>
    Protected WithEvents gridTESimple As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents cmdDummy As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrevious As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNext As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPreviousDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNextDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNext As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrevious As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LnkEmpProjFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblViewBy As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriod As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriodIncl As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRefresh As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmbViewBy As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtEmpProj As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmbPeriod As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkRefresh As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstcmbEmp1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents pnlSelection As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtMsg As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkSubmitted As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkSubmit As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSubmit As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkFilters As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkShowMemo As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkMatchByName As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlTB As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lstActivity As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstProject As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Calendar1 As Global.System.Web.UI.WebControls.Calendar
    Protected WithEvents txtMemo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlMemo As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Page_Load copies the session's No_Decimals value into this hidden field on every request, so
    ''' it is rendered with the form for browser-side code to read.
    ''' </summary>
    Protected WithEvents txtDecPlaces As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents txtHiddenIsDirty As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Backing table for the grid, with one DataRow per grid row and seven sets of day columns
    ''' built by DefineDataTable. The same instance is put in ViewState on first load and read back
    ''' from it on each postback. Rows added or cleared later in a request are therefore what
    ''' ViewState carries to the next one. fp_Save relies on row i of this table matching grid row
    ''' i.
    ''' </summary>
    Dim dtNew As New DataTable
    ''' <summary>
    ''' Rebuilt in every Page_Load for the current provider. gridPostBack and txtEmpProj_TextChanged
    ''' reconfigure it and reload the lookup tables that are cached in session.
    ''' </summary>
    Dim obj_GetDataTable As WebSuite.AJAXEngine.GetDataTables
    ''' <summary>
    ''' saveTimeEntry hands this field's value to the TimeEntry object. updateTimeEntry reads the
    ''' IGNORE_OTRatesFor_COMP_VAC_SICK_HOL session value that Page_Load sets instead.
    ''' </summary>
    Dim IGNORE_OTRatesFor_COMP_VAC_SICK_HOL As Boolean = False
    ''' <summary>
    ''' Comma-joined IDs reported by TimeEntry.InsertedGUIDArray for entries inserted during this
    ''' request. fp_Save clears it and saveTimeEntry appends to it. gridTESimple_RowCreated reads it
    ''' while fp_Refresh rebinds, so new cells can be marked, and fp_Refresh empties it once binding
    ''' is done.
    ''' </summary>
    Dim fs_InsertedGUIDArray As String = ""

    ''' <summary>
    ''' Runs on every request. It rejects expired sessions and users without access and rebuilds the
    ''' lookup helper. Then it either initializes the whole page on the first request, or restores
    ''' the grid table and handles postbacks raised from inside grid rows.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A session whose stored ID differs from the current SessionID is treated as expired.
        ' Response.End stops the request here, so neither the rest of Page_Load nor any event
        ' handler runs.
        If Not Session("ID") = Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Users whose MainSecurity_TC flag is False get a message, and Response.End ends the
        ' request before any handler can touch the grid.
        If Session("MainSecurity_TC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have Web Suite Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' for AJAX PageMethods
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            ' JET selects the Access flavour of the helper, and every other provider value is
            ' treated as SQL. The same split recurs in saveTimeEntry, updateTimeEntry and
            ' fp_Delete, so a new provider has to be handled in all of them.
            obj_GetDataTable = New WebSuite.AJAXEngine.GetDataTables(DirectCast(Session("cnGlobal"), OleDbConnection), WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New WebSuite.AJAXEngine.GetDataTables(DirectCast(Session("cnGlobal"), OleDbConnection), WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        ' IS_FRMST_LOADED marks this page as open for the session, and fp_NavigateToHome removes
        ' it again when the user leaves.
        Session("IS_FRMST_LOADED") = True
        Session("ViewBy") = Session("gs_Employee_CusLabels_0")

        txtDecPlaces.Value = Session("No_Decimals")
        gp_AddGlobalClientVar(Me.Page)
        If Not Page.IsPostBack Then
            ' Both autofill settings are read once per visit for the current user.
            ' AUTOFILL_SIMPLE_TC switches on pre-filling an empty week from the employee's recent
            ' entries in fp_Refresh. AUTOFILL_SIMPLE_ROWCOUNT is pasted into that query's TOP
            ' clause, with defaults of "1" and "10".
            Session("AUTOFILL_SIMPLE_TC") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "1", True, Session("gs_UserID").ToUpper))
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", "10", True, Session("gs_UserID").ToUpper)

            ' The four cached lookup tables are cleared before the first load, so lists left from
            ' an earlier visit are not served while the new ones are built further down.
            Session("TcSTEmployeeTableAJAX") = Nothing
            Session("TcSTVendorTableAJAX") = Nothing
            Session("TcSTProjectTableAJAX") = Nothing
            Session("TcSTActivityTableAJAX") = Nothing

            ' The column set is defined once, and the table goes into ViewState before it has any
            ' rows. Because ViewState holds this same instance, the five blank rows added next are
            ' serialized with it at the end of the request.
            DefineDataTable()
            ViewState.Add("CurrentTable", dtNew)
            Dim intRowCtr As Int32
            For intRowCtr = 0 To 4
                Dim drNew As DataRow
                drNew = dtNew.NewRow
                dtNew.Rows.Add(drNew)
            Next
            ' The ID headers use the custom labels from session. The day headers of columns 3 to 9
            ' are set later by fp_Refresh, once the week is known.
            gridTESimple.Columns(0).HeaderText = Session("gs_Project_CusLabels_0") & " ID"
            gridTESimple.Columns(1).HeaderText = Session("Activity_CustomLabel") & " ID"
            ' Binding five empty rows gives a blank card even when no employee has been chosen
            ' yet.
            gridTESimple.DataSource = dtNew
            gridTESimple.DataBind()
            Session("ReturnURL") = "TimeExpense\SimpleTE.aspx"
            ' Index 0 of cmbViewBy is the employee list and index 1 the vendor list. The rest of
            ' the page keys its behaviour on these indices, not on the item texts, which change
            ' with the custom labels.
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("VNDRCustonLabel")
            ' Security has to run first. The permission flags it writes to session are read by the
            ' filter logic below and by every save, delete and row-rendering step.
            ' fp_GetOtherSettings then loads FirstDayOfWeek, MaximumRecords and the date limits,
            ' which fp_Refresh and the save methods need.
            fp_GetTimeCardUserSecurity(Session("gs_UserID"))
            fp_GetOtherSettings()
            fp_ControlAttributes()

            ' When giTERUDNUrTEs is False and the user lacks gi_TEAllow_RUD_EmpMNGR, lookups are
            ' restricted to the user's own EmployeeID. In every other case the filter is empty.
            ' The user ID is quoted through fp_SqlText.
            If Session("giTERUDNUrTEs") = False Then
                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then ' must be employee's manager
                    Session("gs_EmpFilter") = ""
                Else
                    Session("gs_EmpFilter") = " AND (EmployeeID='" & fp_SqlText(Session("gs_UserID")) & "') "
                End If
            Else
                Session("gs_EmpFilter") = ""
            End If

            Dim bFilterOnOff As Boolean
            bFilterOnOff = chkFilters.Checked

            ' Defaults to "0", which is False, when MODULE_FRMTIMECARD_IGNORE_OT is not set.
            ' updateTimeEntry reads this session value.
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "MODULE_FRMTIMECARD_IGNORE_OT", "0", False, ""))

            ' This is Modify 3
            Session("TCST_CurrentProjectID") = ""
            ' The current and last project, employee and activity trackers start empty on each
            ' fresh visit. CurrentProjectID is copied into the helper from here.
            Session("TCST_CurrentEmployeeID") = ""
            Session("TCST_CurrentActivityID") = ""
            ' Only index 0, the employee view, or index 2 pass the typed ID to the helper as the
            ' current employee. In the vendor view, CurrentEmployeeID is not set here.
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
            End If
            obj_GetDataTable.CurrentProjectID = Session("TCST_CurrentProjectID")
            obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
            obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
            obj_GetDataTable.FiltersONOFF = chkFilters.Checked
            ' The helper gets a SQL concatenation of ProjectID, the literal ';.' and ProjectName
            ' as the project display expression. txtEmpProj_TextChanged and gridPostBack pass the
            ' same text.
            obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

            ' MaximumRecords falls back to 1000 when it was never set, and project control falls
            ' back to False. txtEmpProj_TextChanged and gridPostBack repeat the same defaults, so
            ' all three configure the helper alike.
            If Session("MaximumRecords") IsNot Nothing Then
                obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
            Else
                obj_GetDataTable.MaximumRecords = 1000
            End If

            If Session("UseProjectCtrl") IsNot Nothing Then
                obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
            Else
                obj_GetDataTable.ProjectControl = False
            End If


            ' These three flags come straight from fp_GetTimeCardUserSecurity, so they reflect the
            ' profile that was loaded just above.
            obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
            obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
            obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")

            ' All four active lists are fetched once per first load and kept in session.
            ' txtEmpProj_TextChanged later replaces the project and activity lists, and
            ' gridPostBack replaces all four.
            Session("TcSTEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSTVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSTProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSTActivityTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

            ' Restores the last view, ID, date and filter choice for this user. It must come
            ' before the refresh below, which reads txtEmpProj and the date dropdowns.
            fp_GetLastUserInfo()

            ' TCST_ReFillDDs is set and the previous-cell markers start at zero on every fresh
            ' visit.
            Session("TCST_ReFillDDs") = True
            Session("TCST_LastProjectID") = ""
            Session("TCST_LastEmployeeID") = ""
            Session("TCST_LastActivityID") = ""
            Session("PreviousTEIDCol") = 0
            Session("PreviousRow") = 0
            ' From here to the end of Page_Load, any runtime error moves on to the next statement
            ' instead of failing the page. This includes an error raised inside fp_Refresh and not
            ' handled there.
            On Error Resume Next

            ' Select a record from List form if user comes from that form
            If Not txtEmpProj.Text = "" Then
                ' A restored ID triggers a full load of that week. Otherwise the five blank rows
                ' bound above stay in place.
                fp_Refresh()
            Else
                gridTESimple.DataBind()
            End If

            gp_SetDDmonthDDdayLocation(ddMonth, ddDay)
        Else
            ' On postback, the grid's table comes back from ViewState. fp_Save can then compare
            ' the typed values with what was last loaded.
            dtNew = CType(ViewState("CurrentTable"), DataTable)
            ' Postbacks raised by a control inside a grid row carry a source ID that begins with
            ' the grid's naming prefix. For those, the event argument is taken as the project ID
            ' chosen in that row.
            If Request.Item(postEventSourceID).StartsWith("gridTESimple_ctl") Then
                gridPostBack(Request.Item(postEventArgumentID), Request.Item(postEventSourceID))
            End If
        End If
        ' The memo panel is hidden on every response, whichever handler ran.
        pnlMemo.Style.Item("visibility") = "hidden"
    End Sub

    Protected Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        ' When the client marks the postback with the event argument "Save", pending edits are
        ' written first. fp_Save ends with its own refresh, so this path loads the grid twice.
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_Refresh()
    End Sub

    Protected Sub lnkRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_Refresh()
    End Sub

    ''' <summary>
    ''' Builds the TEDate condition for the week that holds pDate. It returns the unformatted first
    ''' and last dates through fromDate and toDate. The period is read from cmbPeriod's text, and
    ''' for anything other than WEEK the wide default range set at the top stays. Example with
    ''' FirstDayOfWeek = 2: a Thursday has Weekday 5, so the offset is -(5-2) = -3 and the week
    ''' starts on the Monday before it. A Sunday has Weekday 1, so the offset is +1, which would be
    ''' the next day; 7 days are then taken off, giving the previous Monday.
    ''' </summary>
    Private Function GetDateFilter(ByVal pPeriod As String, ByVal pDate As Date, Optional ByVal RptPrint As Boolean = False, Optional ByRef fromDate As String = "", Optional ByRef toDate As String = "") As String
        Dim bDateFrom As String = "01/01/1900"
        Dim bDateTo As String = "01/01/2099"
        Select Case UCase(Trim(cmbPeriod.SelectedItem.Text))
            Case "WEEK"
                bDateFrom = pDate
                ' FirstDayOfWeek is compared with Weekday(..., vbSunday), so it is on the 1 =
                ' Sunday to 7 = Saturday scale. The slot mapping in fp_Refresh assumes the same
                ' scale.
                If Weekday(CDate(bDateFrom), vbSunday) <> CInt(Session("FirstDayOfWeek")) Then
                    Dim intDayOfWeek As Short
                    intDayOfWeek = -1 * (Weekday(CDate(bDateFrom), vbSunday) - CInt(Session("FirstDayOfWeek")))
                    bDateFrom = DateAdd(DateInterval.Day, intDayOfWeek, CDate(bDateFrom))
                    If intDayOfWeek > 0 Then
                        bDateFrom = DateAdd(DateInterval.Day, -7, CDate(bDateFrom))
                    End If
                End If
                ' The range is inclusive at both ends: the start day plus six gives seven days.
                bDateTo = DateAdd("d", 6, CDate(bDateFrom))
                Session("DateFrom") = bDateFrom
        End Select
        bDateFrom = bDateFrom
        bDateTo = bDateTo

        ' fromDate and toDate receive the dates before MakeUSDATE formats them. fp_Refresh uses
        ' fromDate to label the day columns.
        fromDate = bDateFrom
        toDate = bDateTo

        bDateFrom = MakeUSDATE(CDate(bDateFrom), False)
        bDateTo = MakeUSDATE(CDate(bDateTo), False)

        If RptPrint = False Then
            ' For SQL the dates are placed in quotes. Any other provider gets Access-style #date#
            ' literals around the same formatted text.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                Return "TEDate BETWEEN '" & bDateFrom & "' AND '" & bDateTo & "'"
            Else
                Return "TEDate BETWEEN #" & bDateFrom & "# AND #" & bDateTo & "#"
            End If
        ElseIf RptPrint = True Then
            fromDate = bDateFrom
            toDate = bDateTo
            Return ""
        Else
            Return String.Empty
        End If

    End Function


    ''' <summary>
    ''' Defines ProjectID, ActivityID, TEDescription and RowTotal. For each day slot 0 to 6 it adds
    ''' columns for hours (H), entry ID, billable flag, bill status, posted flag and memo. Columns
    ''' added by name alone are String columns, so every number stored here comes back as text. Slot
    ''' 0 lists TEMemo before TEPosted, unlike the others; every reader uses column names, so the
    ''' order has no effect.
    ''' </summary>
    Private Sub DefineDataTable()
        dtNew.Columns.Add("ProjectID")
        dtNew.Columns.Add("ActivityID")
        dtNew.Columns.Add("TEDescription")
        dtNew.Columns.Add("RowTotal")

        dtNew.Columns.Add("H0")
        dtNew.Columns.Add("TEID0")
        dtNew.Columns.Add("TEBill0")
        dtNew.Columns.Add("TEBillStatus0")
        dtNew.Columns.Add("TEMemo0")
        dtNew.Columns.Add("TEPosted0")

        dtNew.Columns.Add("H1")
        dtNew.Columns.Add("TEID1")
        dtNew.Columns.Add("TEBill1")
        dtNew.Columns.Add("TEBillStatus1")
        dtNew.Columns.Add("TEPosted1")
        dtNew.Columns.Add("TEMemo1")

        dtNew.Columns.Add("H2")
        dtNew.Columns.Add("TEID2")
        dtNew.Columns.Add("TEBill2")
        dtNew.Columns.Add("TEBillStatus2")
        dtNew.Columns.Add("TEPosted2")
        dtNew.Columns.Add("TEMemo2")

        dtNew.Columns.Add("H3")
        dtNew.Columns.Add("TEID3")
        dtNew.Columns.Add("TEBill3")
        dtNew.Columns.Add("TEBillStatus3")
        dtNew.Columns.Add("TEPosted3")
        dtNew.Columns.Add("TEMemo3")

        dtNew.Columns.Add("H4")
        dtNew.Columns.Add("TEID4")
        dtNew.Columns.Add("TEBill4")
        dtNew.Columns.Add("TEBillStatus4")
        dtNew.Columns.Add("TEPosted4")
        dtNew.Columns.Add("TEMemo4")

        dtNew.Columns.Add("H5")
        dtNew.Columns.Add("TEID5")
        dtNew.Columns.Add("TEBill5")
        dtNew.Columns.Add("TEBillStatus5")
        dtNew.Columns.Add("TEPosted5")
        dtNew.Columns.Add("TEMemo5")

        dtNew.Columns.Add("H6")
        dtNew.Columns.Add("TEID6")
        dtNew.Columns.Add("TEBill6")
        dtNew.Columns.Add("TEBillStatus6")
        dtNew.Columns.Add("TEPosted6")
        dtNew.Columns.Add("TEMemo6")
    End Sub

    ''' <summary>
    ''' Any pending save runs on the current week before the card moves back seven days.
    ''' </summary>
    Protected Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrevious.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_PreviousWeek()
    End Sub

    ''' <summary>
    ''' Moves the selected date back one week and reloads the grid. When the dropdowns already show
    ''' the floor values tested on the next line, nothing happens. The values are written back
    ''' through SelectedValue from integers, so the dropdown items must carry unpadded numbers such
    ''' as "5" rather than "05".
    ''' </summary>
    Private Sub fp_PreviousWeek()
        If ddMonth.SelectedValue = "1" And ddDay.SelectedValue = "1" And ddYear.SelectedValue = "1980" Then
            Exit Sub
        End If
        Dim dtDate As DateTime
        Dim strDate As String = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        ' DateAdd on the parsed date handles the month and year rollover. Going back from day 3 of
        ' a month lands four days before the end of the previous month, for example on day 27
        ' after a 31-day month.
        dtDate = DateAdd(DateInterval.Day, -7, DateValue(strDate))
        ddDay.SelectedValue = DateAndTime.Day(dtDate)
        ddMonth.SelectedValue = Month(dtDate)
        ddYear.SelectedValue = DateAndTime.Year(dtDate)
        fp_Refresh()
    End Sub

    ''' <summary>
    ''' Reloads the grid for the ID in txtEmpProj and the week that holds the selected date. It
    ''' relabels the day columns and reads that week's TimeEntry rows sorted by group and date. It
    ''' then folds them into one grid row per project, activity and description, with each entry
    ''' placed in its weekday slot. Finally it sets the day and week footers, pads or autofills a
    ''' short result, binds, and stores the display settings.
    ''' </summary>
    Private Sub fp_Refresh()

        Dim strEmployeeID As String = txtEmpProj.Text
        Dim strDate As String = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        Dim strDateFromToRange As String = ""
        Dim strDateTo As String = ""

        ' strDateFromToRange receives the unformatted first day of the week, which labels the
        ' seven day columns below.
        Dim DateFilter As String = GetDateFilter(strEmployeeID, strDate, False, strDateFromToRange, strDateTo)
        ' Relabelling the headers is best effort. Any failure is swallowed, and the data load
        ' below still runs.
        Try
            If Not strDateFromToRange = "" Then
                Dim dateCardDay As Date = strDateFromToRange
                ' Columns 3 to 9 hold slots H0 to H6. Each header shows the short day name and the
                ' day of the month on two lines, such as "Mon<BR>14".
                For weekDayNum As Short = 0 To 6
                    Dim DynamicDate As Date = DateAdd(DateInterval.Day, weekDayNum, dateCardDay)
                    gridTESimple.Columns(weekDayNum + 3).HeaderText = Format(DynamicDate, "ddd") & _
                        "<BR>" & DateAdd(DateInterval.Day, weekDayNum, dateCardDay).Day
                    ' Weekend headers are shown in firebrick. Setting the other headers to Nothing
                    ' removes a colour assigned during an earlier week's refresh.
                    If DynamicDate.DayOfWeek = DayOfWeek.Saturday Or DynamicDate.DayOfWeek = DayOfWeek.Sunday Then
                        gridTESimple.Columns(weekDayNum + 3).HeaderStyle.ForeColor = Drawing.Color.Firebrick
                    Else
                        gridTESimple.Columns(weekDayNum + 3).HeaderStyle.ForeColor = Nothing
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        Dim strQuery As String

        ' GrpFld concatenates project, activity and description. Ordering by it and then by date
        ' places all entries of one grid row next to each other, in date order, which the folding
        ' loop below depends on.
        strQuery = "SELECT ProjectID + ActivityID + TEDescription AS GrpFld, TimeEntry.TEDate, " & _
            "TimeEntry.ProjectID, TimeEntry.ActivityID, TimeEntry.TEDescription, " & _
            "TimeEntry.TEID, TimeEntry.aHours, TimeEntry.TEBill, TimeEntry.TEBillStatus, TimeEntry.TEPosted, TimeEntry.TEMemo " & _
            "FROM TimeEntry " & _
            "WHERE " & DateFilter & " " & _
            "AND (EmployeeID = '" & fp_SqlText(txtEmpProj.Text) & "') "

        ' With chkSubmitted ticked, only rows with ApprovalStatus 1 and TEPosted 0 are loaded.
        If chkSubmitted.Checked = True Then
            strQuery = strQuery & " AND (ApprovalStatus=1 and TEPosted=0) "
        End If

        strQuery = strQuery & "ORDER BY ProjectID + ActivityID + TEDescription,TimeEntry.TEDate;"

        ' TCST_Where keeps the date and ID condition without the submitted-only filter.
        Session("TCST_Where") = "WHERE " & DateFilter & " AND (EmployeeID = '" & fp_SqlText(txtEmpProj.Text) & "') "


        Session("ItemID") = txtEmpProj.Text


        Dim rsTemp As New DataTable
        rsTemp.BeginLoadData()
        ' The result is capped by the MaximumRecords session setting.
        rsTemp = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), strQuery, 0, 1000, CInt(Session("MaximumRecords")), True)
        rsTemp.EndLoadData()

        ' currentDate starts at an early sentinel, so the first entry compares as later.
        ' previousGroupField starts empty.
        Dim currentDate As String = "01/01/1920"
        Dim previousGroupField As String = ""
        Dim currentDateRead As String = ""
        Dim currenttGrpFld As String = ""
        Dim dtDate As Date
        Dim currentHValue As String
        ' Per-slot totals across all grid rows, indexed 0 to 6, used for the seven day footers and
        ' the week total.
        Dim currentDayHours(6) As Double
        Dim dailyCount As Integer

        ' Delete all previous records so that it doesnot appear in the grid
        If Not dtNew Is Nothing AndAlso dtNew.Rows.Count > 0 Then
            ' The DataTable instance that ViewState holds is cleared rather than replaced, so the
            ' grid and ViewState stay in step with the new week.
            dtNew.Clear()
        End If

        '##########################################################################################################
        '		Populate DataTable dtnew from the recordset rsTemp
        '##########################################################################################################
        Dim drCurrent As DataRow
        Dim rowCounter As Integer
        If Not rsTemp Is Nothing Then
            For rowCounter = 0 To rsTemp.Rows.Count - 1
                currentDateRead = rsTemp.Rows(rowCounter).Item("TEDate") & ""
                currenttGrpFld = rsTemp.Rows(rowCounter).Item("GrpFld") & ""

                ' An entry joins the current grid row only when it has the same group and a later
                ' date than the previous entry. A second entry for the same group on the same day
                ' fails the date test and opens a new grid row. With a Monday start, two 4-hour
                ' entries for one project on a Tuesday therefore show as two rows, each with 4 in
                ' H1.
                If currenttGrpFld = previousGroupField And CDate(currentDateRead) > CDate(currentDate) Then
                    ' RowTotal holds text, so it is converted with CDec before the hours are
                    ' added. For example, "7.5" plus 0.5 gives 8.
                    drCurrent.Item("RowTotal") = CDec(drCurrent.Item("RowTotal")) + rsTemp.Rows(rowCounter).Item("aHours")
                    dtDate = rsTemp.Rows(rowCounter).Item("TEDate")
                    ' DayOfWeek counts Sunday as 0, while FirstDayOfWeek counts Sunday as 1, hence
                    ' the +1. With a Monday start (2), Wednesday gives 3 - 2 + 1 = 2, which is
                    ' slot H2. Sunday gives 0 - 2 + 1 = -1, which wraps to 6.
                    currentHValue = dtDate.DayOfWeek() - CInt(Session("FirstDayOfWeek")) + 1
                    If currentHValue < 0 Then
                        currentHValue = currentHValue + 7
                    End If

                    ' Each slot gets the entry's hours, ID and status flags. fp_Save and
                    ' gridTESimple_RowCreated later use them to tell saved cells from empty ones
                    ' and to decide locks and colours.
                    drCurrent.Item("H" & currentHValue) = rsTemp.Rows(rowCounter).Item("aHours")
                    drCurrent.Item("TEID" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEID")
                    drCurrent.Item("TEBill" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEBill")
                    drCurrent.Item("TEBillStatus" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEBillStatus")
                    drCurrent.Item("TEPosted" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEPosted")
                    If Not IsDBNull(rsTemp.Rows(rowCounter).Item("TEMemo")) Then
                        ' Memos pass through CRTF2Text before they are stored in the slot. fp_Save
                        ' compares the memo box against this converted text to decide whether the
                        ' memo changed.
                        drCurrent.Item("TEMemo" & currentHValue) = CRTF2Text(rsTemp.Rows(rowCounter).Item("TEMemo"))
                    Else
                        drCurrent.Item("TEMemo" & currentHValue) = ""
                    End If

                    currentDate = rsTemp.Rows(rowCounter).Item("TEDate") & ""
                    previousGroupField = rsTemp.Rows(rowCounter).Item("GrpFld") & ""
                    currentDayHours(currentHValue) += rsTemp.Rows(rowCounter).Item("aHours")
                    ' The last record is never followed by a group change, so its row is added
                    ' here.
                    If rowCounter = rsTemp.Rows.Count - 1 Then
                        dtNew.Rows.Add(drCurrent)
                    End If
                Else
                    ' A group change, or a repeated date within a group, closes the row in
                    ' progress before a new one starts. On the very first record, drCurrent is
                    ' still Nothing and nothing is added.
                    If Not drCurrent Is Nothing Then
                        dtNew.Rows.Add(drCurrent)
                    End If

                    ' Fill First Part of Record form current Record
                    drCurrent = dtNew.NewRow

                    currentDate = rsTemp.Rows(rowCounter).Item("TEDate") & ""
                    previousGroupField = rsTemp.Rows(rowCounter).Item("GrpFld") & ""

                    drCurrent.Item("ProjectID") = rsTemp.Rows(rowCounter).Item("ProjectID") & ""
                    drCurrent.Item("ActivityID") = rsTemp.Rows(rowCounter).Item("ActivityID") & ""
                    drCurrent.Item("TEDescription") = rsTemp.Rows(rowCounter).Item("TEDescription") & ""
                    ' RowTotal starts as this entry's hours in text form. Later entries of the
                    ' same group add to it.
                    drCurrent.Item("RowTotal") = rsTemp.Rows(rowCounter).Item("aHours") & ""

                    dtDate = rsTemp.Rows(rowCounter).Item("TEDate")
                    currentHValue = dtDate.DayOfWeek() - CInt(Session("FirstDayOfWeek")) + 1
                    If currentHValue < 0 Then
                        currentHValue = currentHValue + 7
                    End If

                    drCurrent.Item("H" & currentHValue) = rsTemp.Rows(rowCounter).Item("aHours")
                    drCurrent.Item("TEID" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEID")
                    drCurrent.Item("TEBill" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEBill")
                    drCurrent.Item("TEBillStatus" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEBillStatus")
                    drCurrent.Item("TEPosted" & currentHValue) = rsTemp.Rows(rowCounter).Item("TEPosted")
                    If Not IsDBNull(rsTemp.Rows(rowCounter).Item("TEMemo")) Then
                        drCurrent.Item("TEMemo" & currentHValue) = CRTF2Text(rsTemp.Rows(rowCounter).Item("TEMemo"))
                    Else
                        drCurrent.Item("TEMemo" & currentHValue) = ""
                    End If
                    currentDayHours(currentHValue) += rsTemp.Rows(rowCounter).Item("aHours")
                    If rowCounter = rsTemp.Rows.Count - 1 Then
                        dtNew.Rows.Add(drCurrent)
                    End If
                End If
            Next
            ' The day footers use "###0.##", so 8 shows as "8" and 7.25 as "7.25". The week total
            ' in column 10 uses two fixed decimals, so 39.5 shows as "39.50".
            For dailyCount = 0 To 6
                gridTESimple.Columns(dailyCount + 3).FooterText = Format(currentDayHours(dailyCount), "###0.##")
            Next

            '###################################################################################################
            '				Fill Row Total
            '###################################################################################################
            Dim totalWeek As Double
            Dim loopCount As Int16

            For loopCount = 0 To 6
                totalWeek += currentDayHours(loopCount)
            Next
            gridTESimple.Columns(10).FooterText = Format(totalWeek, "###0.00")

            Dim intRowCount As Integer
            If rsTemp Is Nothing Then
                intRowCount = 0
            Else
                intRowCount = dtNew.Rows.Count
            End If
            ' Only rows built from real entries are counted here. A short week is padded to five
            ' lines, or filled from recent use when it is empty and autofill is on.
            If intRowCount < 5 Then
                If intRowCount = 0 Then
                    ' For an empty week with autofill on, the employee's most recently used
                    ' project, activity and description combinations are added as rows with no
                    ' hours. There are up to AUTOFILL_SIMPLE_ROWCOUNT of them, newest first. If
                    ' the employee has none, five blank rows are added instead.
                    If Session("AUTOFILL_SIMPLE_TC") = True Then
                        ' Grouping on the concatenated key lets MAX pick one project, activity and
                        ' description value per group. MAX(TEDate) orders the groups by their last
                        ' use.
                        strQuery = " SELECT TOP " & Session("AUTOFILL_SIMPLE_ROWCOUNT") & _
                            " (ProjectID + ActivityID + TEDescription) AS GrpFld, Max(ProjectID) as MaxofProjectID, "
                        strQuery = strQuery & " Max(ActivityID)  as MaxofActivityID , Max(TEDescription) as MaxofTEDescription , MAX(TEDate) AS MaxOfTEDate"
                        strQuery = strQuery & " FROM TimeEntry"
                        strQuery = strQuery & " WHERE EmployeeID = '" & fp_SqlText(txtEmpProj.Text.Trim) & "' "
                        strQuery = strQuery & " GROUP BY ProjectID + ActivityID + TEDescription "
                        strQuery = strQuery & " ORDER BY MAX(TEDate) DESC;"

                        Session("ItemID") = txtEmpProj.Text
                        rsTemp.BeginLoadData()
                        rsTemp = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), strQuery, 0, 1000, CInt(Session("MaximumRecords")), True)
                        rsTemp.EndLoadData()

                        If Not rsTemp Is Nothing Then
                            If rsTemp.Rows.Count > 0 Then
                                For rowCounter = 0 To rsTemp.Rows.Count - 1
                                    drCurrent = dtNew.NewRow
                                    drCurrent.Item("ProjectID") = rsTemp.Rows(rowCounter).Item("MaxofProjectID") & ""
                                    drCurrent.Item("ActivityID") = rsTemp.Rows(rowCounter).Item("MaxofActivityID") & ""
                                    drCurrent.Item("TEDescription") = rsTemp.Rows(rowCounter).Item("MaxofTEDescription") & ""
                                    dtNew.Rows.Add(drCurrent)
                                Next
                            Else
                                For rowCounter = intRowCount + 1 To 5
                                    Dim drNew As DataRow
                                    drNew = dtNew.NewRow
                                    dtNew.Rows.Add(drNew)
                                Next
                            End If
                        End If
                    Else
                        For rowCounter = intRowCount + 1 To 5
                            Dim drNew As DataRow
                            drNew = dtNew.NewRow
                            dtNew.Rows.Add(drNew)
                        Next
                    End If
                Else
                    ' The loop from intRowCount + 1 to 5 adds 5 - intRowCount rows, so 2 loaded
                    ' rows get 3 blank ones.
                    For rowCounter = intRowCount + 1 To 5
                        Dim drNew As DataRow
                        drNew = dtNew.NewRow
                        dtNew.Rows.Add(drNew)
                    Next
                End If
            End If
            ' Binding here raises gridTESimple_RowCreated for each row, which reads
            ' fs_InsertedGUIDArray before it is emptied below. When the query returned Nothing,
            ' this whole block is skipped and the grid keeps its previous binding.
            gridTESimple.DataSource = dtNew
            gridTESimple.DataBind()
        End If
        rsTemp = Nothing
        ' Each refresh stores the view, ID, date indices and checkboxes as this user's display
        ' settings.
        fp_SaveDisplaySettings()
        fs_InsertedGUIDArray = ""
    End Sub

    ''' <summary>
    ''' Writes grid edits back to TimeEntry. For each grid row and each of the seven day slots, it
    ''' compares the text boxes with the values last loaded into dtNew. When a row has project,
    ''' activity and description and something differs, it acts on the slot. A saved cell whose
    ''' hours were cleared is deleted, hours typed into an empty cell are inserted, and changed
    ''' hours on a saved cell are updated. Each action is gated by its session permission, problems
    ''' go to the browser status bar, and the method ends with fp_Refresh.
    ''' </summary>
    Private Sub fp_Save(Optional ByVal pFromControl As String = "")

        Dim sEmployeesGeneralLabel As String = "Employee"
        If Session("gs_Employee_CusLabels_0") IsNot Nothing Then
            sEmployeesGeneralLabel = CType(Session("gs_Employee_CusLabels_0"), String)
        End If
        ' Without an ID, nothing is saved and an alert names the customised employee label.
        If txtEmpProj.Text.Trim = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>alert('Please select " & sEmployeesGeneralLabel & " ID from the list.');</script>")
            Exit Sub
        End If
        ' The week start is derived the same way as in GetDateFilter, so slot n here maps to the
        ' date shown in grid header n. Changing one calculation without the other would save hours
        ' on the wrong day.
        Dim dtDate As Date = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        If Weekday(dtDate, vbSunday) <> CInt(Session("FirstDayOfWeek")) Then
            Dim intDayOfWeek As Short
            intDayOfWeek = -1 * (Weekday(dtDate, vbSunday) - CInt(Session("FirstDayOfWeek")))
            Dim bDateFrom As Date
            bDateFrom = DateAdd(DateInterval.Day, intDayOfWeek, dtDate)
            If intDayOfWeek > 0 Then
                bDateFrom = DateAdd(DateInterval.Day, -7, bDateFrom)
            End If
            dtDate = bDateFrom
        End If
        ' Cleared before the loop, so only entries inserted by this save are highlighted after the
        ' refresh.
        fs_InsertedGUIDArray = ""
        ' Grid row i is read alongside dtNew row i, which holds only while the grid stays bound
        ' from dtNew in the same order.
        For rowCounter As Int32 = 0 To dtNew.Rows.Count - 1
            Dim sProjID As String = CType(gridTESimple.Rows(rowCounter).FindControl("txtProjectID"), TextBox).Text
            Dim sActID As String = CType(gridTESimple.Rows(rowCounter).FindControl("txtActivityID"), TextBox).Text
            Dim sDesc As String = CType(gridTESimple.Rows(rowCounter).FindControl("txtTEDescription"), TextBox).Text
            ' A row with project and activity but a blank description takes the activity's
            ' ActivityDescription, so such rows can still be saved.
            If (Not sProjID = "") And (Not sActID = "") And (sDesc = "") Then
                sDesc = gf_ExecuteQueryScalar("SELECT ActivityDescription FROM Activity WHERE ActivityID = '" & fp_SqlText(sActID) & "';", DirectCast(Session("cnGlobal"), OleDbConnection))
            End If
            ' The stored project, activity and description are kept for comparison. Changing any
            ' of them counts as a change for every slot of the row that has hours, which then
            ' updates each of those entries.
            Dim TEProjID As String = dtNew.Rows(rowCounter).Item("ProjectID") & ""
            Dim TEActID As String = dtNew.Rows(rowCounter).Item("ActivityID") & ""
            Dim TEDesc As String = dtNew.Rows(rowCounter).Item("TEDescription") & ""
            For index As Int32 = 0 To 6
                ' H0 is used as hours
                Dim TEHourtxtCtrl As String = ""
                Dim TEHour As String = ""
                Dim currentMemo As String = ""
                Dim txtMemoText As String = ""
                Dim TEID As String = ""
                Dim strMessage As String = ""

                ' Slot index n pairs the hours box Hn with the stored Hn, TEIDn and TEMemon values
                ' and with the date start + n days.
                TEHourtxtCtrl = CType(gridTESimple.Rows(rowCounter).FindControl("H" & index), TextBox).Text
                TEHour = dtNew.Rows(rowCounter).Item("H" & index) & ""
                TEID = dtNew.Rows(rowCounter).Item("TEID" & index) & ""
                Dim tempDate As Date = dtDate.AddDays(index)
                currentMemo = dtNew.Rows(rowCounter).Item("TEMemo" & index) & ""
                txtMemoText = CType(gridTESimple.Rows(rowCounter).FindControl("TEMemo" & index), TextBox).Text
                Dim memoUpdated As Boolean
                ' The memo change is tracked separately, so updateTimeEntry writes the memo only
                ' when it was edited.
                If txtMemoText <> currentMemo Then
                    memoUpdated = True
                Else
                    memoUpdated = False
                End If

                ' Nothing happens unless the row is complete and some value differs. The
                ' comparison is textual, so values that differ only in formatting, such as "8" and
                ' "8.0", count as a change.
                If (Not sProjID = "") And (Not sActID = "") And (Not sDesc = "") And ((TEHourtxtCtrl <> TEHour) Or (TEProjID <> sProjID) Or (TEActID <> sActID) Or (TEDesc <> sDesc) Or (txtMemoText <> currentMemo)) Then
                    ' Cleared hours on a saved cell delete that entry. Without giTEAllowDelete,
                    ' the user only gets a status-bar note.
                    If TEHourtxtCtrl = "" And Not TEID = "" Then
                        If Session("giTEAllowDelete") = True Then
                            fp_Delete(TEID)
                        Else
                            ' Every message here is registered under the same type and the key
                            ' "Alert Message". The client script manager keeps only the first
                            ' block registered for a key, so later messages from the same request
                            ' are not emitted.
                            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='Your security settings do not allow to delete time entries.' </script>")
                        End If
                    End If
                    ' Hours in an empty slot create a new entry, dated the week start plus the
                    ' slot index.
                    If Not TEHourtxtCtrl = "" And TEID = "" Then
                        If Session("giTEAllowAddNew") = True Then
                            ' A False return with a message shows that message in the status bar.
                            ' A False return with an empty message passes silently.
                            If saveTimeEntry(tempDate, TEHourtxtCtrl, sActID, txtEmpProj.Text, sProjID, sDesc, strMessage, txtMemoText) = False Then
                                If Not strMessage = "" Then
                                    Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='" & strMessage & "' </script>")
                                End If
                            End If
                        Else
                            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='Your security settings do not allow to add new time entries.' </script>")
                        End If
                    End If
                    ' Hours on a saved slot update that entry. This also applies when only the
                    ' memo, project, activity or description changed.
                    If Not TEHourtxtCtrl = "" And Not TEID = "" Then
                        If Session("giTEAllowUpdate") = True Then
                            If updateTimeEntry(tempDate, TEHourtxtCtrl, sActID, txtEmpProj.Text, sProjID, sDesc, TEID, strMessage, memoUpdated, txtMemoText) = False Then
                                If Not strMessage = "" Then
                                    Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='" & strMessage & "' </script>")
                                End If
                            End If
                        Else
                            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='Your security settings do not allow to update existing time entries.' </script>")
                        End If
                    End If
                End If
            Next index
        Next rowCounter
        ' Reloads the week, so dtNew and the grid show what was stored and newly inserted cells
        ' are highlighted.
        fp_Refresh()
    End Sub

    Protected Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_Save()
    End Sub

    ''' <summary>
    ''' Pending edits are saved first, so typed hours are not lost when the card moves to the next
    ''' week.
    ''' </summary>
    Protected Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNext.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_NextWeek()
    End Sub

    ''' <summary>
    ''' Moves forward seven days, with no bound check. The year dropdown must contain the resulting
    ''' year, or the SelectedValue assignment throws.
    ''' </summary>
    Private Sub fp_NextWeek()
        Dim dtDate As DateTime
        Dim strDate As String = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        dtDate = DateAdd(DateInterval.Day, 7, DateValue(strDate))
        ddDay.SelectedValue = DateAndTime.Day(dtDate)
        ddMonth.SelectedValue = Month(dtDate)
        ddYear.SelectedValue = DateAndTime.Year(dtDate)
        fp_Refresh()
    End Sub

    ''' <summary>
    ''' Turns the user's stored time-card profile into session flags. Every flag starts True, and
    ''' the SUPERVISOR user keeps them all. For other users, the profile string from
    ''' gf_GetSecuritySettings(8, ...) is parsed into single digits. When gb_SecurityOn is True,
    ''' each mapped slot holding 0 switches its flag off. A second profile,
    ''' gf_GetSecuritySettings(31, ...), can switch off gi_AllowProjectControl. Users left without
    ''' giAllowToUseTC get a message, and the response ends.
    ''' </summary>
    Private Sub fp_GetTimeCardUserSecurity(ByVal UID As String)
        Dim Counter As Short
        Dim bytPermissions(23) As Byte
        Dim j As Short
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
        Session("giTE_SkipEmployeeControl") = True

        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            Exit Sub
        End If

        ' Slots the profile does not fill stay at 1, which means allowed. The string "1" converts
        ' to the byte 1.
        For Counter = 0 To bytPermissions.Length - 1
            bytPermissions(Counter) = "1"
        Next Counter
        ' The profile is pipe-separated single digits. The line after this one turns each empty
        ' slot into 1, so "|0||1|" becomes "|0|1|1|".
        Dim lsTEProfileID As String = gf_GetSecuritySettings(8, UID, DirectCast(Session("cnGlobal"), OleDbConnection), True)
        'Add four consecutive pipes to the string
        lsTEProfileID = lsTEProfileID.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        'Remove extra pipe at the beginning
        If Left(lsTEProfileID, 1) = "|" Then
            ' Mid(s, 2, Len - 2) drops the first and the last character, so "|0|1|1|" becomes
            ' "0|1|1". The digits then sit at the even positions 0, 2 and 4.
            lsTEProfileID = Mid(lsTEProfileID, 2, lsTEProfileID.Length - 2)
        End If
        'Create an array of numbers
        For Counter = 0 To Len(Trim(lsTEProfileID)) - 1 Step 2
            ' Stepping by 2 reads only the characters at even positions, one digit per slot, into
            ' slots 0, 1, 2 and so on. A profile with more than 24 slots runs past the array, and
            ' the Try blocks swallow that error, so the extra digits are ignored.
            Try
                bytPermissions(j) = "1"
            Catch
            End Try
            Try
                bytPermissions(j) = lsTEProfileID.Substring(Counter, 1)
            Catch
            End Try
            j += 1
        Next Counter
        ' Permission slots are applied only when gb_SecurityOn is True. With security off, every
        ' flag keeps its True default.
        If Session("gb_SecurityOn") = True Then
            If bytPermissions(0) = 0 Then Session("giAllowToUseTC") = False
            If bytPermissions(1) = 0 Then Session("giTEAllowUpdate") = False
            If bytPermissions(2) = 0 Then Session("giTEAllowDelete") = False
            If bytPermissions(3) = 0 Then Session("giTEAllowAddNew") = False
            ' Slot 4 controls giTERUDNUrTEs. When it is off and gi_TEAllow_RUD_EmpMNGR is not
            ' True, the ID box is fixed to the user's own ID, and the list image, filter link and
            ' view selector are hidden or disabled. Page_PreRender applies the ID lock again on
            ' every request.
            If bytPermissions(4) = 0 Then
                Session("giTERUDNUrTEs") = False
                If Session("gi_TEAllow_RUD_EmpMNGR") <> True Then
                    txtEmpProj.Text = Session("gs_UserID")
                    txtEmpProj.Enabled = False
                    txtEmpProj.BackColor = Drawing.Color.AliceBlue
                    lstcmbEmp1.Visible = False
                    LnkEmpProjFilters.Visible = False
                    cmbViewBy.Enabled = False
                End If
            End If

            If bytPermissions(6) = 0 Then Session("giAllowToApproveTEs") = False
            If bytPermissions(7) = 0 Then Session("giAllowBN_NB") = False
            If bytPermissions(9) = 0 Then Session("giTEAccesTopEval") = False
            If bytPermissions(10) = 0 Then Session("giTEAllowPrint") = False
            If bytPermissions(12) = 0 Then Session("giTEAdjustDateBeyondSystemSettings") = False
            If bytPermissions(13) = 0 Then Session("gi_TEAllowBilledEdit") = False
            If bytPermissions(14) = 0 Then Session("giTEAllowMemo") = False
            If bytPermissions(15) = 0 Then Session("gi_TEShowBill_CostRates") = False
            If bytPermissions(16) = 0 Then Session("gi_TEAllowPostedEdit") = False
            If bytPermissions(17) = 0 Then Session("gi_TEAllowDescriptionEdit") = False
            If bytPermissions(18) = 0 Then Session("gi_TEAllow_RUD_EmpMNGR") = False
            If bytPermissions(19) = 0 Then Session("gi_TEAllow_OT") = False
            If bytPermissions(21) = 0 Then Session("gi_TEAllowApproveOwnTime") = False
            ' While TimeLockRegLic.gvi_NumOfPaidUsers is below five, giTE_SkipEmployeeControl
            ' stays True whatever slot 22 holds. Otherwise slot 22 decides.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giTE_SkipEmployeeControl") = True
            Else
                If bytPermissions(22) = 0 Then
                    Session("giTE_SkipEmployeeControl") = False
                Else
                    Session("giTE_SkipEmployeeControl") = True
                End If
            End If
        End If

        ' This check follows the slot parsing. With security on, a profile whose slot 0 is 0 ends
        ' the response here.
        If Session("giAllowToUseTC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' Permissions for Project Control Settings
        Dim bytPermissions1(4) As Byte
        Dim i As Int16

        ' The project-control profile is parsed the same way into five slots. If either of the
        ' first two is 0, gi_AllowProjectControl becomes False.
        For Counter = 0 To bytPermissions1.Length - 1
            bytPermissions1(Counter) = "1"
        Next Counter
        lsTEProfileID = gf_GetSecuritySettings(31, UID, DirectCast(Session("cnGlobal"), OleDbConnection), True)
        'Add four consecutive pipes to the string
        lsTEProfileID = lsTEProfileID.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        'Remove extra pipe at the beginning
        If Left(lsTEProfileID, 1) = "|" Then
            lsTEProfileID = Mid(lsTEProfileID, 2, lsTEProfileID.Length - 2)
        End If
        'Create an array of numbers
        i = 0
        For Counter = 0 To Len(Trim(lsTEProfileID)) - 1 Step 2
            Try
                bytPermissions1(i) = "1"
            Catch
            End Try
            Try
                bytPermissions1(i) = lsTEProfileID.Substring(Counter, 1)
            Catch
            End Try
            i += 1
        Next Counter
        If bytPermissions1(0) = 0 Then Session("gi_AllowProjectControl") = False
        If bytPermissions1(1) = 0 Then Session("gi_AllowProjectControl") = False

    End Sub

    ''' <summary>
    ''' Loads time-card settings into session, then restores the view, filter, memo and name-match
    ''' choices from the user's saved display settings. Calls for user-level keys pass True with the
    ''' upper-cased user ID. The other calls pass False with an empty string.
    ''' </summary>
    Sub fp_GetOtherSettings()
        ' Any failing statement is skipped and the rest of the settings still load. One example is
        ' CBool on stored text that is not a boolean.
        On Error Resume Next
        Dim strUserID As String = UCase(Session("gs_UserID"))
        Dim sSort() As String = Nothing
        Dim sEmployeeSortOrderSetting As String = String.Empty

        'Get sort settings
        Session("TCWV_EmployeeListSortField") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCWV_EMP_SORTFLD", "EmployeeID", True, strUserID)
        sEmployeeSortOrderSetting = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCWV_GRD_SORTFLD", "ASC", True, strUserID)
        Session("TCWV_GridSortOrder") = sEmployeeSortOrderSetting
        Session("TCWV_ProjectListSortField") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCWV_PROJ_SORTFLD", "ProjectID", True, strUserID)
        Session("TCWV_ActivityListSortField") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCWV_ACTIVITY_SORTFLD", "ActivityID", True, strUserID)

        Session("ShowVendors") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCWV_SHOW_VENDORS", "True", True, strUserID))
        Session("RBAddNewModeTE") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_TE", "True", True, strUserID))
        Session("ShowAHrs") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "SHOW_A_HRS", "True", False, ""))
        Session("ShowBHrs") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "SHOW_B_HRS", "False", False, ""))
        Session("DoNotShowTotalsSys") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_SYS", "False", False, ""))
        Session("DoNotShowTotalsUser") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_USER", "0", True, Session("gs_UserID").ToUpper))
        ' MaximumRecords falls back to its current session value, so a value set earlier in the
        ' session survives when the setting is missing.
        Session("MaximumRecords") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "")
        ' UseProjectCtrl is set to False first, so False is the default passed to the lookup on
        ' the next line.
        Session("UseProjectCtrl") = False
        Session("UseProjectCtrl") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", Session("UseProjectCtrl"), False, ""))
        ' FirstDayOfWeek defaults to SUNDAY. GetDateFilter, fp_Save and the slot mapping in
        ' fp_Refresh all compute with this number.
        Session("FirstDayOfWeek") = gf_ConvertWeekDayToNumber(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "WEEK_WEEKBEGINDAY", "SUNDAY", False, ""))
        Session("MinTimeIncrement") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TIMEINCR", "0.25", False, "")
        Session("MinTimeIncrement") = gf_ConvertUSNumToGlobalDecimal(CStr(Session("MinTimeIncrement")))

        ' DATE_ENT_OLDER and DATE_ENT_GREATER default to 365 days. saveTimeEntry and
        ' updateTimeEntry compare entry dates against them unless
        ' giTEAdjustDateBeyondSystemSettings is True.
        Session("DATE_ENT_OLDER") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TEDATELIMIT", "365", False, "")
        Session("DATE_ENT_GREATER") = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TEDATELIMITFORWARD", "365", False, "")
        Session("ShowWeekEnds") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "SHOW_WEEKENDS", "0", True, Session("gs_UserID").ToUpper))
        Session("SHOW_START_STOP") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "SHOW_START_STOP", "0", True, strUserID))
        Session("AllowNegTE") = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_NEGATIVE_ENTRY", "0", False, ""))
        ' Get previous settings for this user

        Dim strDisplaySettings As String = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCST_DisplaySettings", "0", True, strUserID)
        ' UBound above 2 means the saved string has at least four fields. The default "0" has only
        ' one, so a user without saved settings keeps the control defaults. The fields are
        ' positional, as written by fp_SaveDisplaySettings: 0 is the view index, 5 the filters, 6
        ' show memo and 7 match by name.
        Dim arrDisplaySettings() As String = Split(strDisplaySettings, ",")
        If UBound(arrDisplaySettings) > 2 Then

            cmbViewBy.SelectedIndex = CInt(arrDisplaySettings(0))
            ' Stored as CInt of a Boolean, so the text is "-1" or "0", which converts back to True
            ' or False. When only four or five fields exist, this index fails and On Error Resume
            ' Next skips it.
            chkFilters.Checked = arrDisplaySettings(5)

            If UBound(arrDisplaySettings) > 5 Then
                chkShowMemo.Checked = arrDisplaySettings(6)
            End If
            If UBound(arrDisplaySettings) > 6 Then
                chkMatchByName.Checked = arrDisplaySettings(7)
            End If
        End If
    End Sub

    ' Mod 3
    Private Sub fp_ControlAttributes()
        ' Wires browser-side handlers to the toolbar, ID box, memo and date inputs once, on first
        ' load. Attributes added to web controls are kept in their view state across postbacks.
        Calendar1.Style.Add("visibility", "hidden")

        ' Typing in the ID box calls GetItems to find matches against the list chosen in
        ' cmbViewBy. Browser autocomplete is switched off for this box.
        txtEmpProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event,'false')")
        txtEmpProj.Attributes.Add("autocomplete", "off")
        txtEmpProj.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj')")

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
        ' Buttons that post back pass through BeforePostBack first. Its return value decides
        ' whether the postback goes ahead, because a false onclick result cancels it.
        cmdClose.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")
        lnkClose.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/new.gif')")
        cmdNew.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")
        lnkNew.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
        ' Save uses DisableSave instead, and a false result from it cancels the click.
        cmdSave.Attributes.Add("onclick", "javascript:return DisableSave()")
        lnkSave.Attributes.Add("onclick", "javascript:return DisableSave()")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")

        cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
        cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
        cmdSubmit.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")
        lnkSubmit.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")

        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")
        cmdRefresh.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")
        lnkRefresh.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")

        cmdNext.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/nextglow.gif')")
        cmdNext.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/next.gif')")
        cmdNext.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")
        lnkNext.Attributes.Add("onclick", "javascript:return BeforePostBack(this)")

        cmdPrevious.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/previousglow.gif')")
        cmdPrevious.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/previous.gif')")
        cmdPrevious.Attributes.Add("onclick", "javascript: return BeforePostBack(this); chkOnClick(this)")
        lnkPrevious.Attributes.Add("onclick", "javascript: return BeforePostBack(this); chkOnClick(this)")

        lstcmbEmp1.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstcmbEmp1.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        txtMemo.Attributes.Add("onchange", "javascript:txtMemoOnChange(this)")
        txtMemo.Attributes.Add("onfocus", "javascript:txtMemoOnFocus(this)")
        txtMemo.Attributes.Add("onblur", "javascript:txtMemoOnBlur(this)")

        ' Each of the three date dropdowns revalidates the day, month and year combination in the
        ' browser when it changes.
        ddDay.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddMonth.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddYear.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")

        ' The today, next-day and previous-day links run ChangeDate2 on the three dropdowns
        ' through their href.
        lnkToday.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','today')")
        lnkNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','next')")
        lnkPreviousDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','previous')")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/time_and_expense/simple_time_card.htm','false')")

        ' PrintTEReport handles printing. onclick returns its result, so false suppresses the
        ' postback.
        lnkPrint.Attributes.Add("onclick", "javascript:return PrintTEReport('SimpleTE','TC1')")
        cmdPrint.Attributes.Add("onclick", "javascript:return PrintTEReport('SimpleTE','TC1')")

    End Sub

    ''' <summary>
    ''' Runs for every grid row, including the header and footer rows, which have no txtProjectID
    ''' and are skipped. It attaches the browser handlers to the row's text boxes. When the row is
    ''' being data-bound and DataItem is set, it also locks and colours each day cell from that
    ''' slot's stored values. DataItem is set only during DataBind, so the per-cell checks happen
    ''' when fp_Refresh, fp_AddNewRow or Page_Load bind.
    ''' </summary>
    Protected Sub gridTESimple_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gridTESimple.RowCreated
        Dim bFieldIsActive As Boolean = False
        If Not e.Row.FindControl("txtProjectID") Is Nothing Then
            CType(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
            CType(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("autocomplete", "off")
            CType(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("onblur", "javascript:hideListbox('lstMatch','',this)")
            CType(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")
            CType(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("onchange", "javascript:SimpleTEOnChange(this)")

            CType(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event,'false')")
            CType(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("autocomplete", "off")
            CType(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("onblur", "javascript:hideListbox('lstMatch','',this)")
            CType(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")
            CType(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("onchange", "javascript:SimpleTEOnChange(this)")
            ' Without gi_TEAllowDescriptionEdit, the description box is read-only and gets no
            ' focus or change handlers.
            If Session("gi_TEAllowDescriptionEdit") = False Then
                CType(e.Row.FindControl("txtTEDescription"), TextBox).ReadOnly = True
            Else
                CType(e.Row.FindControl("txtTEDescription"), TextBox).ReadOnly = False
                CType(e.Row.FindControl("txtTEDescription"), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")
                CType(e.Row.FindControl("txtTEDescription"), TextBox).Attributes.Add("onblur", "javascript:BQOnBlur(this)")
                CType(e.Row.FindControl("txtTEDescription"), TextBox).Attributes.Add("onchange", "javascript:SimpleTEOnChange(this)")
            End If

            Dim intLoopCounter As Integer
            For intLoopCounter = 0 To 6
                CType(e.Row.FindControl("H" & intLoopCounter), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")
                CType(e.Row.FindControl("H" & intLoopCounter), TextBox).Attributes.Add("onblur", "javascript:SimpleTEOnBlur(this)")
                CType(e.Row.FindControl("H" & intLoopCounter), TextBox).Attributes.Add("onkeyup", "javascript:SimpleTEHrsOnKeyUp(this,event)")
                CType(e.Row.FindControl("H" & intLoopCounter), TextBox).Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
                CType(e.Row.FindControl("H" & intLoopCounter), TextBox).Attributes.Add("onchange", "javascript:SimpleTEOnChange(this)")

                If Not e.Row.DataItem Is Nothing Then
                    Dim rowView As DataRowView = DirectCast(e.Row.DataItem, DataRowView)
                    ' With either delete or update forbidden, a cell that already holds hours
                    ' becomes read-only. Empty cells stay editable for new entries.
                    If Session("giTEAllowDelete") = False Or Session("giTEAllowUpdate") = False Then
                        If rowView.Row("H" & intLoopCounter) & "" <> "" Then
                            bFieldIsActive = True
                        End If
                    End If
                    If Not IsDBNull(rowView.Row("TEPosted" & intLoopCounter)) Then
                        Dim strPostedStatus As String = rowView.Row("TEPosted" & intLoopCounter) & ""
                        ' A slot whose TEPosted text is "-1" is locked unless gi_TEAllowPostedEdit
                        ' is True.
                        If Session("gi_TEAllowPostedEdit") = False And strPostedStatus = "-1" Then
                            bFieldIsActive = True
                        End If
                    End If

                    If Not IsDBNull(rowView.Row("TEBillStatus" & intLoopCounter)) Then
                        Dim strBillStatus As String = rowView.Row("TEBillStatus" & intLoopCounter) & ""
                        ' A bill status of B or P locks the cell when gi_TEAllowBilledEdit is
                        ' False. Either way it paints the hours blue.
                        If Session("gi_TEAllowBilledEdit") = False And (strBillStatus = "B" Or strBillStatus = "P") Then
                            bFieldIsActive = True
                        End If
                        If strBillStatus = "B" Or strBillStatus = "P" Then
                            CType(e.Row.FindControl("H" & intLoopCounter), TextBox).ForeColor = Drawing.Color.Blue
                        End If
                    End If

                    If Not IsDBNull(rowView.Row("TEBill" & intLoopCounter)) Then
                        ' A TEBill of "0" paints the hours red. This check comes after the blue
                        ' bill-status colour, so a cell that meets both shows red.
                        If rowView.Row("TEBill" & intLoopCounter) = "0" Then
                            CType(e.Row.FindControl("H" & intLoopCounter), TextBox).ForeColor = Drawing.Color.Red
                        End If
                    End If

                    If Not IsDBNull(rowView.Row("TEID" & intLoopCounter)) Then
                        ' Contains is a substring test on the comma-joined list from the current
                        ' save. IDs inserted in this request get a blue border and a success
                        ' tooltip.
                        If fs_InsertedGUIDArray.Contains(rowView.Row("TEID" & intLoopCounter) & "") Then
                            CType(e.Row.FindControl("H" & intLoopCounter), TextBox).BorderColor = Drawing.Color.Blue
                            CType(e.Row.FindControl("H" & intLoopCounter), TextBox).ToolTip = "This Time Entry was Saved Successfully!"
                        End If
                    End If
                End If

                If bFieldIsActive Then
                    CType(e.Row.FindControl("H" & intLoopCounter), TextBox).ReadOnly = True
                End If
                ' Reset for each slot, so a locked day does not lock the next one.
                bFieldIsActive = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Saving first keeps typed values. fp_Save's refresh rebuilds dtNew before the blank row is
    ''' appended.
    ''' </summary>
    Protected Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_AddNewRow()
    End Sub

    Protected Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_AddNewRow()
    End Sub

    ''' <summary>
    ''' Appends one empty row to the table that ViewState holds and rebinds. The extra line lasts
    ''' until the next refresh rebuilds the table.
    ''' </summary>
    Private Sub fp_AddNewRow()
        Dim drNew As DataRow
        drNew = dtNew.NewRow
        dtNew.Rows.Add(drNew)
        gridTESimple.DataSource = dtNew
        gridTESimple.DataBind()
    End Sub

    ''' <summary>
    ''' Returns an error text, or an empty string when the checks pass. DiffValue counts the days
    ''' from now to pdate, positive for future dates. Each check sits in its own Try, so a failed
    ''' conversion skips only that check, and the outer Catch turns any other failure into an empty
    ''' string.
    ''' </summary>
    Private Function fp_ValidatebeforeSave(ByVal pdate As String, ByVal paHours As String, ByVal pTEHours As String) As String

        Dim DiffValue As Integer = DateDiff(DateInterval.Day, DateAndTime.Now, CDate(pdate))
        Try
            If CBool(Session("giTEAdjustDateBeyondSystemSettings")) Then
                Try
                    If Not Session("DATE_ENT_OLDER") = 0 Then
                        If DiffValue > CInt(Session("DATE_ENT_OLDER")) Then
                            Return "You are not allowed to record more than " & Session("DATE_ENT_GREATER") & " days past."
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    If Not Session("DATE_ENT_GREATER") = 0 Then
                        If DiffValue > CInt(Session("DATE_ENT_GREATER")) Then
                            Return "You are not allowed to record more than " & Session("DATE_ENT_GREATER") & " days ahead."
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            Try
                If (Session("AllowNegTE") = False And (paHours < 0 Or pTEHours < 0)) Then
                    Return "You are not allowed to record a negative time."
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Inserts one entry for pEmployee on pDate. The zero-hour, date-window and negative-hour rules
    ''' run first. Then a TimeEntry object is built with the activity, employee and project rows,
    ''' the budget membership check runs, and InsertTimeEntry stores the entry. It returns False
    ''' with rtnMessage set when a rule blocks the entry. Otherwise it returns the insert result
    ''' with the object's ReturnMessage, and appends the inserted IDs to fs_InsertedGUIDArray.
    ''' </summary>
    Private Function saveTimeEntry(ByVal pDate As String, ByVal pHours As String, ByVal pActivity As String, ByVal pEmployee As String, ByVal pProject As String, ByVal pTEDescription As String, ByRef rtnMessage As String, ByVal pMemo As String) As Boolean
        'Z______________________________ allow zero Z
        Dim tempDate As String = pDate
        ' When FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY is not set, the default "0" makes a zero-hour
        ' insert fail. updateTimeEntry uses "1" as its default.
        Dim bAllowZeroHour As Boolean = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "0", False, ""))
        If Not pHours = "" Then
            pHours = gf_ConvertUSNumToGlobalDecimal(pHours)
        Else
            ' Empty hours become 0, so they are caught by the zero-hour rule below.
            pHours = 0
        End If
        If bAllowZeroHour = False And (pHours = 0) Then
            rtnMessage = " Zero hour Time Entry is not allowed."
            Return False
        End If
        'Z______________________________ allow zero Z
        ' Perform All Time Checkings First
        Dim diffFromRightNow As Integer = DateDiff(DateInterval.Day, CType(tempDate, DateTime), CDate(Now.ToShortDateString()), Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
        ' diffFromRightNow is today minus the entry date, in days. An entry 10 days back gives 10
        ' and is refused when DATE_ENT_OLDER is 7. An entry 3 days ahead gives -3 and is checked
        ' as 3 against DATE_ENT_GREATER. Users with giTEAdjustDateBeyondSystemSettings skip the
        ' window entirely.
        If CBool(Session("giTEAdjustDateBeyondSystemSettings")) = False Then

            Dim intDateEntOlder As Integer = CType(Session("DATE_ENT_OLDER"), Integer)
            Dim intDateEntGreater As Integer = CType(Session("DATE_ENT_GREATER"), Integer)
            Select Case diffFromRightNow
                Case 0
                    'Nothings wrong. There is 0 difference in dates.
                Case Is > 0
                    'Difference is bigger than 0. Check if Difference is more than date entered for BackDating.
                    If diffFromRightNow > intDateEntOlder Then
                        ' The \n is kept literally in the VB text. It becomes a line break once
                        ' fp_Save places the message inside a script string literal.
                        Dim strOldMessage As String = "Your securtiy settings restrict you from recording a time entry \n" _
                            & "that is more than " & CStr(intDateEntOlder) & " days old."
                        rtnMessage = strOldMessage
                        Return False
                    End If
                Case Is < 0
                    'Difference is smaller than 0. Check and compare with the DateValue for "Date Entry Greater"
                    If -diffFromRightNow > CInt(intDateEntGreater) Then
                        Dim strAdvanceMessage As String = "Your securtiy settings restrict you from recording a time entry \n" _
                            & "that is more than " & CStr(intDateEntGreater) & " days in advance."
                        rtnMessage = strAdvanceMessage
                        Return False
                    End If
            End Select
        End If
        '###########################################################################################################################
        '2'
        If CBool(Session("AllowNegTE")) = False And (pHours < 0 Or pHours < 0) Then
            Return False
        End If

        '3'
        If rtnMessage <> "" Then
            Return False
        End If
        '###########################################################################################################################

        Dim tempActivity As String = pActivity

        ' The four general activity IDs are reloaded into session on every insert, with defaults
        ' GEN:VAC, GEN:SICK, GEN:HOL and GEN:COMP. A settings change therefore takes effect on the
        ' next save.
        Session("gs_DefaultGENVAC") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_VAC", "GEN:VAC", False, ""), String)

        Session("gs_DefaultGENSICK") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_SICK", "GEN:SICK", False, ""), String)

        Session("gs_DefaultGENHOL") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_HOL", "GEN:HOL", False, ""), String)

        Session("gs_DefaultGENCOMP") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_COMP", "GEN:COMP", False, ""), String)

        Dim objTimeEntryInsert As WebSuite.GALNOREX_TimeEntry.TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntryInsert = New GALNOREX_TimeEntry.TimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntryInsert = New GALNOREX_TimeEntry.TimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        ' Overtime use follows gi_TEAllow_OT from the security profile.
        objTimeEntryInsert.AllowOverTime = CType(Session("gi_TEAllow_OT"), Boolean)

        ' The activity, employee and project tables are looked up by exact ID with quotes doubled
        ' by fp_SqlText. Row 0 of the activity and project tables is read further down, so both
        ' IDs must exist.
        objTimeEntryInsert.ActivityTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & fp_SqlText(pActivity) & "'", 0, 10, 10, False)
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 1 Then
            objTimeEntryInsert.EmployeeTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            objTimeEntryInsert.ProjectTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        Else
            objTimeEntryInsert.EmployeeTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            objTimeEntryInsert.ProjectTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        End If
        objTimeEntryInsert.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = IGNORE_OTRatesFor_COMP_VAC_SICK_HOL


        ' If the security settings does not Allow employee which is not part of the Budget then stop.
        If cmbViewBy.SelectedIndex = "0" Or cmbViewBy.SelectedIndex = "1" Then
            Dim strBudgetID As String = objTimeEntryInsert.ProjectTable.Rows(0).Item("BudgetID") & ""
            Dim intUseEmpFromBudgetOnly As Int16 = objTimeEntryInsert.ProjectTable.Rows(0).Item("Use_EmpfromBudgetOnly") & ""
            If intUseEmpFromBudgetOnly = -1 And Not (strBudgetID = "") Then
                Dim strBudgetSQL As String = "SELECT EmployeeID FROM BudgetActivity WHERE "
                strBudgetSQL = strBudgetSQL & "BudgetID = '" & fp_SqlText(strBudgetID) & "' AND "
                strBudgetSQL = strBudgetSQL & "EmployeeID = '" & fp_SqlText(objTimeEntryInsert.EmployeeID) & "';"
                ' The command runs on the session connection, which ExecuteReader requires to be
                ' open already. The first reader is closed before the same command runs the group
                ' query.
                Dim cmdBudget As New OleDb.OleDbCommand(strBudgetSQL, DirectCast(Session("cnGlobal"), OleDbConnection))
                Dim rdrBudget As OleDb.OleDbDataReader = cmdBudget.ExecuteReader()
                If rdrBudget.Read() = False Then
                    rdrBudget.Close()
                    strBudgetSQL = "SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail "
                    strBudgetSQL = strBudgetSQL & "ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE "
                    ' The group query passes the employee ID as a positional ? parameter, added
                    ' after the text is replaced. OleDb binds such parameters by their order, not
                    ' by name.
                    strBudgetSQL = strBudgetSQL & "((BudgetActivity.BudgetID = '" & fp_SqlText(strBudgetID) & "') AND (EmployeeGroupDetail.EmployeeID = ?));"
                    cmdBudget.CommandText = strBudgetSQL
                    cmdBudget.Parameters.AddWithValue("EmployeeID", objTimeEntryInsert.EmployeeID & "")
                    rdrBudget = cmdBudget.ExecuteReader()
                    If rdrBudget.Read() = False Then
                        If rdrBudget.IsClosed = False Then rdrBudget.Close()
                        rdrBudget = Nothing
                        cmdBudget = Nothing
                        rtnMessage = "You are not allowed to record time against this " & Session("gs_Project_CusLabels_0") & ". REASON: The " & Session("gs_Project_CusLabels_0") & " has a " & Session("Budget_CustomLabel") & " associated to it. Also, the " & Session("gs_Project_CusLabels_0") & " settings have been restricted to time entry to those " & Session("gs_Employee_CusLabels_0") & " who are listed in the budget. Your " & Session("gs_Employee_CusLabels_0") & " id is not a part of that budget and therfore is restricted."
                        Return False
                    End If
                    rdrBudget.Close()
                End If
                If rdrBudget.IsClosed = False Then rdrBudget.Close()
                rdrBudget = Nothing
                cmdBudget = Nothing
            End If
        End If


        If CBool(Session("gi_TEAllowDescriptionEdit")) = True Then
            If Not pTEDescription = String.Empty Then
                ' Descriptions longer than 100 characters are cut to the first 100. When
                ' description editing is not allowed, Description is left unset here.
                If pTEDescription.Length > 100 Then
                    pTEDescription = pTEDescription.Substring(0, 100)
                End If
            End If
            objTimeEntryInsert.Description = pTEDescription
        End If

        objTimeEntryInsert.GeneralTimeEntry = New GALNOREX_TimeEntry.GeneralTimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection))
        objTimeEntryInsert.GetCorrectRates = New GALNOREX_TimeEntry.RatesForTimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection))
        objTimeEntryInsert.IsOverTime = False
        objTimeEntryInsert.ExtraWork = 0
        ' Billable comes from the activity's ActivityBillable, and the taxes start at 0. Start and
        ' stop are both 8:00 AM today, while the hours come from pHours.
        objTimeEntryInsert.Billable = CInt(objTimeEntryInsert.ActivityTable.Rows(0).Item("ActivityBillable"))
        objTimeEntryInsert.Tax1 = 0
        objTimeEntryInsert.Tax2 = 0
        objTimeEntryInsert.Tax3 = 0
        objTimeEntryInsert.StartTime = CDate(Now.ToShortDateString & " 8:00 AM")
        objTimeEntryInsert.StopTime = CDate(Now.ToShortDateString & " 8:00 AM")


        If Not pHours = "" Then
            objTimeEntryInsert.aHours = pHours
            objTimeEntryInsert.TEHours = pHours
        End If
        ' An empty MinTimeIncrement falls back to "0.25" before it is converted to a Double for
        ' the object.
        If CStr(Session("MinTimeIncrement")) = "" Then Session("MinTimeIncrement") = "0.25"
        objTimeEntryInsert.MinimumTimeIncrement = Decimal.ToDouble(CDec(gf_ConvertUSNumToGlobalDecimal(CStr(Session("MinTimeIncrement")))))
        ' New entries start unapproved, with IsApproved and ApprovalStatus both 0.
        objTimeEntryInsert.IsApproved = 0
        ' The date is handed over wrapped in #...#, the Access literal form, for both providers.
        objTimeEntryInsert.TEDate = "#" & tempDate & "#"
        objTimeEntryInsert.ApprovalStatus = 0

        ' VelroVio WebSuite WebTE Mod
        ' Description: This change is to insert time entries from VelroVio WebSite
        If pMemo <> "" Then
            ' An empty memo leaves Memo unset.
            objTimeEntryInsert.Memo = pMemo
        End If

        ' ReturnMessage replaces rtnMessage even on success. fp_Save shows it only when the call
        ' returned False.
        Dim strReturn As Boolean = objTimeEntryInsert.InsertTimeEntry()
        rtnMessage = objTimeEntryInsert.ReturnMessage

        ' IDs from several inserts in one save accumulate into one comma-separated list for
        ' gridTESimple_RowCreated.
        If fs_InsertedGUIDArray = "" Then
            fs_InsertedGUIDArray = objTimeEntryInsert.InsertedGUIDArray
        Else
            fs_InsertedGUIDArray = fs_InsertedGUIDArray & "," & objTimeEntryInsert.InsertedGUIDArray
        End If
        Return strReturn

    End Function

    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_Save()
    End Sub

    ''' <summary>
    ''' Runs after the event handlers on every request, so its settings of the ID box and
    ''' list-window links are the ones rendered. For users other than SUPERVISOR, it fixes the ID
    ''' box to the user when their flags require it. Under project control it reloads the project
    ''' and activity lists. It also switches the view to employee or vendor from Employee.isSub.
    ''' Then it builds the frmList.aspx URLs with the current ID and permissions.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        If Not Session("gs_UserID") = "" AndAlso Not Session("gs_UserID").ToString.ToUpper = "SUPERVISOR" Then    ' If TCST is loaded then set employeeid to current userid(not supervisor)
            If Session("giTERUDNUrTEs") = False Then
                If Session("gi_TEAllow_RUD_EmpMNGR") <> True Then ' Employee's manager keeps the selected id
                    ' Whatever ID was typed or posted is replaced by the user's own ID, and the
                    ' box becomes read-only.
                    txtEmpProj.Text = Session("gs_UserID")
                    txtEmpProj.ReadOnly = True
                End If
            End If

            If Not Session("UseProjectCtrl") Is Nothing Then
                If Session("UseProjectCtrl") = "True" Then
                    ' With project control on, the handler is called directly to reload the
                    ' project and activity lists for the current ID, even when the text did not
                    ' change.
                    txtEmpProj_TextChanged(txtEmpProj, Nothing)
                End If
            End If
        End If


        Dim strEmployeeID As String = String.Empty
        Dim strProjectID As String = String.Empty

        ' The ID is URL-encoded for the query string, then escaped for the JavaScript string
        ' literal it is placed in.
        strEmployeeID = System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(txtEmpProj.Text))
        strProjectID = ""

        If Not Session("gs_UserID") = "" AndAlso Not Session("gs_UserID").ToString.ToUpper = "SUPERVISOR" Then
            ' An isSub of "0" selects the employee view, and any other value the vendor view. An
            ' ID not found in Employee gives an empty result and leaves the selection as it is.
            Dim strSQLCmd As String = "SELECT isSub FROM Employee WHERE EmployeeID='" & fp_SqlText(txtEmpProj.Text) & "';"
            Dim strEmp As String = gf_ExecuteQueryScalar(strSQLCmd, DirectCast(Session("cnGlobal"), OleDbConnection))
            If Not strEmp = "" Then
                If strEmp = "0" Then
                    cmbViewBy.SelectedIndex = 0
                Else
                    cmbViewBy.SelectedIndex = 1
                End If
            End If
        End If

        If cmbViewBy.SelectedIndex = 0 Then
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0")
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=1&ReqObj=0" & _
                       "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & _
                        "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & strEmployeeID & _
                       "&CRul=True" & "&cPID=" & strProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            ' The ' + currentProjectCell + ' parts close and reopen the JavaScript string, so the
            ' target box name comes from a browser-side variable at click time.
            lstProject.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=2&ReqObj=0" & _
                       "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & _
                        "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & strEmployeeID & _
                       "&CRul=True" & "&cPID=" & strProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=' + currentProjectCell + '&flts=" & chkFilters.Checked & _
                       "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            lblEmpProj.Text = Session("VNDRCustonLabel")
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=1&ReqObj=2" & _
                       "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & _
                        "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & strEmployeeID & _
                       "&CRul=True" & "&cPID=" & strProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & _
                       "' ,'List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstProject.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=2&ReqObj=2" & _
                       "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & _
                        "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & strEmployeeID & _
                       "&CRul=True" & "&cPID=" & strProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=' + currentProjectCell + '&flts=" & chkFilters.Checked & _
                       "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        End If
        ' The activity window gets the current project from the browser-side currentProjectValue
        ' and the view index as ReqObj. The handler returns false so no postback follows.
        lstActivity.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?frm=st&txtBx=3&ReqObj=" & cmbViewBy.SelectedIndex & _
                       "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & _
                        "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & strEmployeeID & _
                       "&CRul=True" & "&cPID=' + currentProjectValue + '&PC=" & Session("UseProjectCtrl") & _
                       "&reqtextbxName=' + currentActivityCell + '&flts=" & chkFilters.Checked & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();return false;")
    End Sub

    ''' <summary>
    ''' Updates entry pTEID with the same zero, date-window and negative checks as saveTimeEntry. It
    ''' then loads the stored entry and replaces employee, project, activity, description, hours,
    ''' date and memo. Finally it calls UpdateTimeEntry with the hours the entry held before. An
    ''' approved entry is left untouched, returning False with no message, when gi_TEAllowPostedEdit
    ''' is False. Each update sets ApprovedBy to the editing user and resets ApprovalStatus to 0.
    ''' </summary>
    Private Function updateTimeEntry(ByVal pDate As String, ByVal pHours As String, ByVal pActivity As String, ByVal pEmployee As String, ByVal pProject As String, ByVal pTEDescription As String, ByVal pTEID As String, ByRef rtnMessage As String, ByVal pMemoUpdated As Boolean, ByVal pMemo As String) As Boolean
        'Z______________________________ allow zero Z
        Dim tempDate As String = pDate
        ' The default here is "1", so when the setting is missing a saved slot can be updated to
        ' zero hours.
        Dim bAllowZeroHour As Boolean = CBool(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "1", False, ""))
        If Not pHours = "" Then
            pHours = gf_ConvertUSNumToGlobalDecimal(pHours)
        Else
            pHours = 0
        End If
        If bAllowZeroHour = False And (pHours = 0) Then
            rtnMessage = " Zero hour Time Entry is not allowed."
            Return False
        End If
        'Z______________________________ allow zero Z
        ' Perform All Time Checkings First

        Dim diffFromRightNow As Integer = DateDiff(DateInterval.Day, CType(tempDate, DateTime), CDate(Now.ToShortDateString()), Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
        If CBool(Session("giTEAdjustDateBeyondSystemSettings")) = False Then

            Dim intDateEntOlder As Integer = CType(Session("DATE_ENT_OLDER"), Integer)
            Dim intDateEntGreater As Integer = CType(Session("DATE_ENT_GREATER"), Integer)
            Select Case diffFromRightNow
                Case 0
                    'Nothings wrong. There is 0 difference in dates.
                Case Is > 0
                    'Difference is bigger than 0. Check if Difference is more than date entered for BackDating.
                    If diffFromRightNow > intDateEntOlder Then
                        Dim strOldMessage As String = "Your securtiy settings restrict you from recording a time entry \n" _
                            & "that is more than " & CStr(intDateEntOlder) & " days old."
                        rtnMessage = strOldMessage
                        Return False
                    End If
                Case Is < 0
                    'Difference is smaller than 0. Check and compare with the DateValue for "Date Entry Greater"
                    If -diffFromRightNow > CInt(intDateEntGreater) Then
                        Dim strAdvanceMessage As String = "Your securtiy settings restrict you from recording a time entry \n" _
                            & "that is more than " & CStr(intDateEntGreater) & " days in advance."
                        rtnMessage = strAdvanceMessage
                        Return False
                    End If
            End Select
        End If
        '###########################################################################################################################
        '2'
        If CBool(Session("AllowNegTE")) = False And (pHours < 0 Or pHours < 0) Then
            Return False

        End If

        '3'
        If rtnMessage <> "" Then
            Return False
        End If
        '###########################################################################################################################

        Dim tempActivity As String = pActivity

        Session("gs_DefaultGENVAC") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_VAC", "GEN:VAC", False, ""), String)

        Session("gs_DefaultGENSICK") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_SICK", "GEN:SICK", False, ""), String)

        Session("gs_DefaultGENHOL") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_HOL", "GEN:HOL", False, ""), String)

        Session("gs_DefaultGENCOMP") = CType(gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "ACTIVITY_COMP", "GEN:COMP", False, ""), String)

        Dim objTimeEntryInsert As GALNOREX_TimeEntry.TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntryInsert = New GALNOREX_TimeEntry.TimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntryInsert = New GALNOREX_TimeEntry.TimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        objTimeEntryInsert.TEID = pTEID
        ' Loading the stored entry first provides previousHours and the old ActivityID compared
        ' below.
        objTimeEntryInsert.GetTimeEntryDetails("")

        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 1 Then
            objTimeEntryInsert.EmployeeTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            objTimeEntryInsert.ProjectTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        Else
            objTimeEntryInsert.EmployeeTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            objTimeEntryInsert.ProjectTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        End If
        'Updating Issue ( changing pHours from Activity mess up the pHours values )
        Dim previousHours As Double = objTimeEntryInsert.aHours

        ' An unchanged activity only reloads its row. A new activity also resets Tax1 to Tax3 from
        ' its Tax1_Rate to Tax3_Rate, with a null giving 0, and resets Billable from
        ' ActivityBillable.
        If objTimeEntryInsert.ActivityID = pActivity Then
            objTimeEntryInsert.ActivityTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & fp_SqlText(pActivity) & "'", 0, 10, 10, False)
        Else
            objTimeEntryInsert.ActivityTable = gf_GetDataTable(DirectCast(Session("cnGlobal"), OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & fp_SqlText(pActivity) & "'", 0, 10, 10, False)
            If Not objTimeEntryInsert.ActivityTable Is Nothing Then
                If Not IsDBNull(objTimeEntryInsert.ActivityTable.Rows(0).Item("Tax1_Rate")) Then
                    objTimeEntryInsert.Tax1 = objTimeEntryInsert.ActivityTable.Rows(0).Item("Tax1_Rate")
                Else
                    objTimeEntryInsert.Tax1 = 0
                End If
                If Not IsDBNull(objTimeEntryInsert.ActivityTable.Rows(0).Item("Tax2_Rate")) Then
                    objTimeEntryInsert.Tax2 = objTimeEntryInsert.ActivityTable.Rows(0).Item("Tax2_Rate")
                Else
                    objTimeEntryInsert.Tax2 = 0
                End If
                If Not IsDBNull(objTimeEntryInsert.ActivityTable.Rows(0).Item("Tax3_Rate")) Then
                    objTimeEntryInsert.Tax3 = objTimeEntryInsert.ActivityTable.Rows(0).Item("Tax3_Rate")
                Else
                    objTimeEntryInsert.Tax3 = 0
                End If
                objTimeEntryInsert.Billable = CInt(objTimeEntryInsert.ActivityTable.Rows(0).Item("ActivityBillable"))
            End If
        End If

        If CBool(Session("gi_TEAllowDescriptionEdit")) = True Then
            objTimeEntryInsert.Description = pTEDescription
        Else
            ' Without description editing, the description reverts to the activity's
            ' ActivityDescription.
            objTimeEntryInsert.Description = objTimeEntryInsert.ActivityTable.Rows(0).Item("ActivityDescription")
        End If

        objTimeEntryInsert.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = CBool(Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL"))
        If Not pHours = "" Then
            objTimeEntryInsert.aHours = pHours
            objTimeEntryInsert.TEHours = pHours
        End If
        If CStr(Session("MinTimeIncrement")) = "" Then Session("MinTimeIncrement") = "0.25"
        objTimeEntryInsert.MinimumTimeIncrement = Decimal.ToDouble(CDec(gf_ConvertUSNumToGlobalDecimal(CStr(Session("MinTimeIncrement")))))
        If objTimeEntryInsert.IsApproved Then
            If Session("gi_TEAllowPostedEdit") = False Then
                ' Exit Function returns False and leaves rtnMessage untouched.
                Exit Function
            End If
        End If
        ' ApprovedBy takes the upper-cased ID of the editing user.
        objTimeEntryInsert.ApprovedBy = UCase(Session("gs_UserID"))
        objTimeEntryInsert.TEDate = "#" & tempDate & "#"
        objTimeEntryInsert.ApprovalStatus = 0

        If pMemoUpdated Then
            objTimeEntryInsert.Memo = pMemo
        End If

        Dim strReturn As Boolean = objTimeEntryInsert.UpdateTimeEntry(previousHours)
        Return strReturn
    End Function

    ''' <summary>
    ''' Deletes by TEID through a TimeEntry object for the current provider. fp_Save checks
    ''' giTEAllowDelete before calling.
    ''' </summary>
    Private Sub fp_Delete(ByVal pTEID As String)

        Dim deleteTimeEntry As GALNOREX_TimeEntry.TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            deleteTimeEntry = New GALNOREX_TimeEntry.TimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            deleteTimeEntry = New GALNOREX_TimeEntry.TimeEntry(DirectCast(Session("cnGlobal"), OleDbConnection), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        deleteTimeEntry.DeleteTimeEntry(pTEID)
    End Sub

    ''' <summary>
    ''' Collects every saved entry ID on the card, across all rows and all seven slots. If there are
    ''' any, it hands them to SubmitForm.aspx through session.
    ''' </summary>
    Private Sub fp_SubmitAll()
        Me.MaintainScrollPositionOnPostBack = False

        Session("SubmitTEIDs") = Nothing
        Session("SubmitFilterOn") = Nothing
        ' The list starts with one slot per grid row and grows by ReDim Preserve when there are
        ' more entries than rows, so 2 rows with 5 entries grow it at the third ID. The final
        ' ReDim trims the list to the count. With no IDs, ReDim to -1 leaves an empty array, which
        ' triggers the alert.
        Dim TEIDList(dtNew.Rows.Count - 1) As String
        Dim TEListCounter As Integer

        For rowCounter As Int32 = 0 To dtNew.Rows.Count - 1
            Dim currentRow As DataRow = dtNew.Rows(rowCounter)
            For col As Int32 = 0 To 6
                If Not IsDBNull(currentRow("TEID" & col)) Then
                    If Not currentRow("TEID" & col) = "" Then
                        If TEListCounter > dtNew.Rows.Count - 1 Then
                            ReDim Preserve TEIDList(TEListCounter)
                        End If
                        TEIDList(TEListCounter) = currentRow("TEID" & col) & ""
                        TEListCounter += 1
                    End If
                End If
            Next
        Next
        ReDim Preserve TEIDList(TEListCounter - 1)
        If TEIDList.Length < 1 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript> alert('There are no saved time entries on this sheet.'); </script>")
        Else
            Session.Add("SubmitTEIDs", TEIDList)
            Session.Add("SubmitFilterOn", chkFilters.Checked)
            Session.Add("SIMPLETE", True)
            fp_SaveDisplaySettings()
            Me.MaintainScrollPositionOnPostBack = False
            ' SubmitTowhome is read from the Employee row of the typed ID unless the view's value
            ' equals the project label.
            If cmbViewBy.SelectedValue <> Session("gs_Project_CusLabels_0") Then
                Session("SubmitTowhome") = gf_ExecuteQueryScalar("SELECT SubmitTo FROM Employee WHERE EmployeeID = '" & fp_SqlText(txtEmpProj.Text.Trim) & "';", DirectCast(Session("cnGlobal"), OleDbConnection))
            End If
            ' Response.Redirect ends the current response.
            Response.Redirect("SubmitForm.aspx")
            Me.MaintainScrollPositionOnPostBack = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the user's view as one comma-separated string. The fields are the view index, the ID
    ''' text, the month, day and year dropdown indices, and then filters, show-memo and
    ''' match-by-name as CInt of the Boolean (-1 or 0). Readers split on commas and go by position.
    ''' Errors are swallowed, so a failed write does not interrupt the page.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Try
            Dim sUserId As String = Session("gs_UserID").ToUpper
            Dim sSettings As String = cmbViewBy.SelectedIndex
            sSettings += "," & txtEmpProj.Text
            sSettings += "," & ddMonth.SelectedIndex
            sSettings += "," & ddDay.SelectedIndex
            sSettings += "," & ddYear.SelectedIndex
            sSettings += "," & CInt(chkFilters.Checked)
            sSettings += "," & CInt(chkShowMemo.Checked)
            sSettings += "," & CInt(chkMatchByName.Checked)

            gf_WriteSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCST_DisplaySettings", sSettings, True, sUserId)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Pending edits are saved first, so newly typed entries get IDs from the refresh and are
    ''' included in the submission.
    ''' </summary>
    Protected Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_SubmitAll()
    End Sub

    Protected Sub lnkSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_SubmitAll()
    End Sub

    ''' <summary>
    ''' Restores the first-load state from TCST_DisplaySettings: view, label, ID, date dropdowns by
    ''' index, and the filter checkbox. Without a saved string, today's date is selected. The month
    ''' and day indices are computed as the number minus one, which assumes index 0 of each list is
    ''' 1. The year is set by value.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()
        On Error Resume Next
        Dim userID As String = UCase(Session("gs_UserID"))

        Dim strDisplaySettings As String = gf_GetSettings(DirectCast(Session("cnGlobal"), OleDbConnection), "TCST_DisplaySettings", "0", True, userID)
        Dim arrDisplaySettings() As String = Split(strDisplaySettings, ",")
        If UBound(arrDisplaySettings) > 2 Then
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("VNDRCustonLabel")
            cmbViewBy.SelectedIndex = CInt(arrDisplaySettings(0))
            If cmbViewBy.SelectedIndex = 0 Then
                lblEmpProj.Text = Session("gs_Employee_CusLabels_0")
            Else
                lblEmpProj.Text = Session("VNDRCustonLabel")
            End If
            ' Users with giTERUDNUrTEs False keep the ID set by the security step rather than the
            ' saved one.
            If Session("giTERUDNUrTEs") <> False Then
                txtEmpProj.Text = arrDisplaySettings(1)
            End If
            ddMonth.SelectedIndex = CInt(arrDisplaySettings(2))
            ddDay.SelectedIndex = CInt(arrDisplaySettings(3))
            ddYear.SelectedIndex = CInt(arrDisplaySettings(4))
            chkFilters.Checked = CBool(arrDisplaySettings(5))
        Else
            ' On Error Resume Next means a year missing from ddYear leaves the year unchanged
            ' instead of failing.
            ddMonth.SelectedIndex = System.DateTime.Now.Month - 1
            ddDay.SelectedIndex = System.DateTime.Now.Day - 1
            ddYear.SelectedValue = System.DateTime.Now.Year
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Picking a date copies it into the three dropdowns and hides the calendar. The grid is not
    ''' reloaded here.
    ''' </summary>
    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
        Dim dtDate As Date = Calendar1.SelectedDate
        ddMonth.SelectedValue = Month(dtDate)
        ddDay.SelectedValue = DateAndTime.Day(dtDate)
        ddYear.SelectedValue = DateAndTime.Year(dtDate)
        Calendar1.Style.Item("visibility") = "hidden"
    End Sub

    ''' <summary>
    ''' Month navigation posts back, and setting the calendar visible keeps it open while the user
    ''' pages through months.
    ''' </summary>
    Protected Sub Calendar1_VisibleMonthChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MonthChangedEventArgs) Handles Calendar1.VisibleMonthChanged
        Calendar1.Style.Item("visibility") = "visible"
    End Sub

    ''' <summary>
    ''' Reloads the project and activity lookups for the new ID and stores the display settings.
    ''' Page_PreRender also calls this handler directly when project control is on. When no focus
    ''' target is stored, the first grid row's project box becomes the default target.
    ''' </summary>
    Protected Sub txtEmpProj_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpProj.TextChanged
        Session("ItemID") = txtEmpProj.Text

        If Session("gs_STFocusID") = "" Then Session("gs_STFocusID") = "gridTESimple_ctl02_txtProjectID"

        ' Refreshing Employee/Project Filter..
        obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

        If Session("MaximumRecords") IsNot Nothing Then
            obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If

        If Session("UseProjectCtrl") IsNot Nothing Then
            obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
        Else
            obj_GetDataTable.ProjectControl = False
        End If

        obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
        obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")

        Session("TcSTProjectTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Projects, WebSuite.BQENUMS.DORVEDOR_Status.Active, WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTActivityTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Activities, WebSuite.BQENUMS.DORVEDOR_Status.Active, WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

        fp_SaveDisplaySettings()
    End Sub

    ''' <summary>
    ''' Called from Page_Load when a grid row posts back with its chosen project as the argument.
    ''' All four lookup lists are reloaded with that project set as CurrentProjectID and the typed
    ''' ID as the current employee.
    ''' </summary>
    Private Sub gridPostBack(ByVal pProjectID As String, ByVal pSenderID As String)

        ' Focus moves to the same row's activity box by swapping the control ID suffix.
        Session("gs_STFocusID") = pSenderID.Replace("txtProjectID", "txtActivityID")

        ' Refreshing Employee/Project Filter..
        obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
        obj_GetDataTable.CurrentProjectID = pProjectID
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

        If Session("MaximumRecords") IsNot Nothing Then
            obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If

        If Session("UseProjectCtrl") IsNot Nothing Then
            obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
        Else
            obj_GetDataTable.ProjectControl = False
        End If

        obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
        obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")

        Session("TcSTEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Employees, WebSuite.BQENUMS.DORVEDOR_Status.Active, WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTVendorTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Vendors, WebSuite.BQENUMS.DORVEDOR_Status.Active, WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTProjectTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Projects, WebSuite.BQENUMS.DORVEDOR_Status.Active, WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTActivityTableAJAX") = obj_GetDataTable.GetDataTable(WebSuite.BQENUMS.DORVEDOR_TableName.Activities, WebSuite.BQENUMS.DORVEDOR_Status.Active, WebSuite.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
    End Sub

    ''' <summary>
    ''' Pending edits are saved before the session state is cleaned up and the browser navigates
    ''' away.
    ''' </summary>
    Protected Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_NavigateToHome()
    End Sub

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_NavigateToHome()
    End Sub

    ''' <summary>
    ''' Permission and settings keys are removed only when none of the other time-card pages is
    ''' marked as loaded, so those pages keep them. Then the focus target and this page's loaded
    ''' flag go, the display settings are stored, and LogoutNavigator runs in the browser.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        If Session("IS_FRMTC2_LOADED") Is Nothing And Session("IS_FRMTC1_LOADED") Is Nothing And Session("IS_FRMTIMER_LOADED") Is Nothing Then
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
            Session.Remove("HideTaxFieldforTE")
            Session.Remove("gs_DefaultGENVAC")
            Session.Remove("gs_DefaultGENSICK")
            Session.Remove("gs_DefaultGENHOL")
            Session.Remove("gs_DefaultGENCOMP")
            Session.Remove("DATE_ENT_OLDER")
            Session.Remove("DATE_ENT_GREATER")
            Session.Remove("SHOW_START_STOP")
            Session.Remove("gi_allow_RUD_EmpMNGR")
            Session.Remove("gi_TEAllow_OT")

        End If
        Session.Remove("gs_STFocusID")
        fp_SaveDisplaySettings()
        Me.MaintainScrollPositionOnPostBack = False
        Session.Remove("IS_FRMST_LOADED")
        Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    ''' <summary>
    ''' Changing the list clears the ID typed for the previous list. ViewBy takes the matching
    ''' custom label.
    ''' </summary>
    Protected Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        txtEmpProj.Text = String.Empty
        If cmbViewBy.SelectedIndex = 0 Then
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
        Else
            Session("ViewBy") = Session("VNDRCustonLabel")
        End If
    End Sub

    Protected Sub lnkNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNext.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_NextWeek()
    End Sub

    Protected Sub lnkPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrevious.Click
        If Request.Item(postEventArgumentID) = "Save" Then
            fp_Save()
        End If
        fp_PreviousWeek()
    End Sub

    ''' <summary>
    ''' Passing True to Redirect ends this response at once.
    ''' </summary>
    Protected Sub LnkEmpProjFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LnkEmpProjFilters.Click
        Response.Redirect("../FilterPageEmployee.aspx", True)
    End Sub

    ' Doubles single quotes so a value can stand inside a quoted SQL literal
    Private Function fp_SqlText(ByVal pValue As String) As String
        ' Concatenating with "" turns a Nothing argument into an empty string before Replace runs.
        Return Replace(pValue & "", "'", "''")
    End Function
End Class
