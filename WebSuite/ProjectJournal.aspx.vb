Imports System.Data.OleDb
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ProjectJournal
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents title1 As Global.System.Web.UI.HtmlControls.HtmlTitle
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents lblProjectID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblJournalType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddJournalType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblPeriod As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddPeriod As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkActiveJournals As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtProjectID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddToYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddToDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddToMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddFromYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddFromDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddFromMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlFromTo As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lstProjID As Global.System.Web.UI.WebControls.Image
    Protected WithEvents PnlProjCtlFilters As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtJournalNotes As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblJournalNotes As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lstReporttypes As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents grdProjectJournal As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdHelp As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdRefresh As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkRefresh As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddRows As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlBottom As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlProjJournal1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lnkNewJournalClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNewJournalHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNewJournalClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNewJournalSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNewJournalSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNewJournalHelp As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmbDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtProjID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmployee As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtEmployee As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNewJournalNote As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblJournalNote As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkNewJournalActive As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents panel2 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlNewProjJoornal As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim dt As New DataTable
    Private fs_MaxRecords As Integer

    Dim sortField As String = String.Empty
    Dim bToggle As Boolean
    Private fb_isNew As Boolean
    Private fb_isNewUpdate As Boolean
    Dim ls_tempdatefrom, ls_tempdateto As String

    ''' <summary>
    ''' Keeps the two new-note flags with the page's view state across its postbacks, so each
    ''' user's page has its own.
    ''' </summary>
    Protected Overrides Function SaveViewState() As Object
        Return New Object() {MyBase.SaveViewState(), fb_isNew, fb_isNewUpdate}
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        Dim lo_State() As Object = savedState
        MyBase.LoadViewState(lo_State(0))
        fb_isNew = lo_State(1)
        fb_isNewUpdate = lo_State(2)
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Page Methods "


''' <summary>
''' On the first request only, it loads permissions into session flags, applies them to the buttons,
''' sets labels and the date pickers, then chooses a mode. With a JType query value it shows the
''' single-journal panel for a linked record; otherwise it loads the project list, restores the
''' user's last filters and fills the grid. Postbacks skip all of this and rely on view state and
''' the event handlers.
''' </summary>
Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            ' Reached when the session's stored ID does not match the current SessionID;
            ' Response.End ends the request here, so nothing below runs for an expired session.
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' The title uses the custom project label kept in session, e.g. a label of "Job" gives
        ' "Job Journal".
        Me.Page.Title = Me.Session("gs_Project_CusLabels_0") & " Journal"

        If Page.IsPostBack = False Then

            ' Order matters: the security step fills the Allow*_ProjectJournal session flags that
            ' fp_ImplementClientSecurity then reads to enable buttons.
            fp_GetProjectJournalSecurity(Session("gs_UserID").ToString())
            fp_ImplementClientSecurity()
            fp_SetCustomLabels()

            'Max Records

            fs_MaxRecords = gf_GetSettings(Session("cnGlobal"), "MAX_RECORDS", Session("MaximumRecords"), False, "")

            ' The same helper is applied to each month/day pair: the From and To filter pickers
            ' and the cmbMonth/cmbDay pair of the single-journal panel.
            gp_SetDDmonthDDdayLocation(Me.ddFromMonth, Me.ddFromDay)

            gp_SetDDmonthDDdayLocation(Me.ddToMonth, Me.ddToDay)

            gp_SetDDmonthDDdayLocation(Me.cmbMonth, Me.cmbDay)

            ' A JType query value means the page was opened for one linked journal entry rather
            ' than for the browsing grid.
            If (Request.QueryString("JType") Is Nothing) = False Then

                Me.pnlProjJournal1.Visible = False
                Me.pnlNewProjJoornal.Visible = True
                ' The single-journal panel takes the grid panel's position, so it appears in the
                ' same place once the grid panel is hidden.
                Me.pnlNewProjJoornal.Style.Item("left") = Me.pnlProjJournal1.Style.Item("left")
                Me.pnlNewProjJoornal.Style.Item("top") = Me.pnlProjJournal1.Style.Item("top")

                ' Each query value is concatenated with "" so a missing value becomes an empty
                ' string; the user ID from session is recorded as the journal's employee.
                fp_fillControls(Request.QueryString("jProjectID") & "", (Session("gs_UserID").ToString()) & "", Request.QueryString("jLinkID") & "", Request.QueryString("JType") & "")

            Else
                ' The project list must be in session before the client lookup script on
                ' txtProjectID asks for it.
                fp_FillProjectID()
                ' Both filter date ranges start at today; fp_GetLastUserInfo may then overwrite
                ' them with the saved search.
                fp_SetDateToToday(Me.ddFromMonth, Me.ddFromDay, Me.ddFromYear)
                fp_SetDateToToday(Me.ddToMonth, Me.ddToDay, Me.ddToYear)
                fp_GetLastUserInfo()
                ' CurrentPageIndex is still 0 on a first request, so the first page is shown.
                fp_PopulateProjectJournalGrid(grdProjectJournal.CurrentPageIndex)

            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds the project list offered by the client-side lookup and stores it in
    ''' Session("ProjectJournalTableAjax"), the key the onkeyup script in Page_PreRender asks for.
    ''' Projects with status Main or Inactive are left out. Any error is swallowed, leaving the
    ''' session entry as it was.
    ''' </summary>
    Private Sub fp_FillProjectID()

        Try
            Dim ls_statusCriteria As String
            ' SQL Server concatenates with + and needs coalesce so that a null ProjectName does
            ' not null the whole label; the other provider branch builds the same "ID || Name"
            ' label with &.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ls_statusCriteria = "SELECT  ProjectID, ProjectID + ' || ' + coalesce(ProjectName,'')  as ID "
            Else
                ls_statusCriteria = "SELECT ProjectID, ProjectID & "" || "" & ProjectName  as ID "
            End If

            ls_statusCriteria &= " FROM Project WHERE (( ProjectStatus <> 'Main') And (ProjectStatus <> 'Inactive')) "
            ' Per-user project filter list. A trailing comma is trimmed first, so "x,y," becomes
            ' "x,y" before it is placed inside IN(...); an empty setting adds no filter.
            Dim myString As String = gf_GetSettings(Session("cnGlobal"), "PROJ_FILTERS", "", True, UCase(Session("gs_UserID")))

            If myString.EndsWith(",") Then
                myString = myString.Substring(0, myString.Length - 1)
            End If
            If Not myString = "" Then
                ls_statusCriteria &= "AND ProjectID IN(" & myString & ") "
            End If
            ls_statusCriteria &= " ORDER BY ProjectID;"

            ' The result is cached in session and rebuilt only on a first request, so projects
            ' changed later in the session appear only after the page is opened again.
            Dim table As DataTable = gf_GetDataTable(Session("CnGlobal"), ls_statusCriteria, 1, 10, Session("MaximumRecords"), True)
            Session("ProjectJournalTableAjax") = table
        Catch ex As Exception
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Restores the filter controls from the comma-separated "ProjectJ_Settings" value written by
    ''' fp_SaveDisplaySettings, in this order: project ID, journal-type index, period index, rows
    ''' index, active flag, from date, to date. A failed read falls back to "0", which splits into a
    ''' single field and is ignored.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()

        Try
            Dim ls_userID As String = UCase(Session("gs_UserID"))
            Dim ls_result As String
            Try
                ls_result = gf_GetSettings(Session("cnGlobal"), "ProjectJ_Settings", "0", True, ls_userID)
            Catch ex As Exception
                ls_result = "0"
            End Try

            Dim ls_sLastSearch() As String = Split(ls_result, ",")
            ' Requires more than three fields, but the reads below go up to index 6. A missing
            ' field or an unparsable value raises an exception that the outer Catch swallows, so
            ' controls already set keep their restored values and the rest keep their defaults.
            If UBound(ls_sLastSearch) > 2 Then

                Me.txtProjectID.Text = ls_sLastSearch(0)
                Me.ddJournalType.SelectedIndex = CInt(ls_sLastSearch(1))
                Me.ddPeriod.SelectedIndex = CInt(ls_sLastSearch(2))
                Me.ddRows.SelectedIndex = CInt(ls_sLastSearch(3))
                ' The flag was written as CInt(Checked), which is -1 for True and 0 for False;
                ' CInt then CBool turns "-1" back into True.
                Me.chkActiveJournals.Checked = CBool(CInt(ls_sLastSearch(4)))
                ' Dates were written with CStr and are read back with CDate, so both steps depend
                ' on the same server culture; only the day, month and year are used.
                Dim ldt_from As Date = CDate(ls_sLastSearch(5))
                Me.ddFromDay.SelectedValue = ldt_from.Day
                Me.ddFromMonth.SelectedValue = ldt_from.Month
                Me.ddFromYear.SelectedValue = ldt_from.Year
                Dim ldt_to As Date = CDate(ls_sLastSearch(6))
                Me.ddToDay.SelectedValue = ldt_to.Day
                Me.ddToMonth.SelectedValue = ldt_to.Month
                Me.ddToYear.SelectedValue = ldt_to.Year
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Serialises the current filters in the order fp_GetLastUserInfo reads them and stores them
    ''' under the upper-cased user ID. Called when the page is closed and when fp_refresh receives a
    ''' target name. Exceptions are rethrown to the caller.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Try
            Dim ls_UID As String = Session("gs_UserID").ToUpper
            Dim ls_sSearch As String
            ls_sSearch = Me.txtProjectID.Text.Trim
            ls_sSearch = ls_sSearch & "," & CStr(Me.ddJournalType.SelectedIndex)
            ls_sSearch = ls_sSearch & "," & CStr(Me.ddPeriod.SelectedIndex)
            ls_sSearch = ls_sSearch & "," & CStr(Me.ddRows.SelectedIndex)
            ' CInt of a Boolean gives -1 for checked and 0 for unchecked.
            ls_sSearch = ls_sSearch & "," & CInt(Me.chkActiveJournals.Checked)
            ' The helper's result is assigned to a Date, so the day, month and year picker values
            ' must form a valid date or the conversion throws.
            Dim ld_fromdate As Date = gf_ConvertDateToString(Me.ddFromDay.SelectedValue.Trim(), Me.ddFromMonth.SelectedValue.Trim(), Me.ddFromYear.SelectedValue.Trim())
            Dim ld_todate As Date = gf_ConvertDateToString(Me.ddToDay.SelectedValue.Trim(), Me.ddToMonth.SelectedValue.Trim(), Me.ddToYear.SelectedValue.Trim())
            ls_sSearch = ls_sSearch & "," & CStr(ld_fromdate)
            ls_sSearch = ls_sSearch & "," & CStr(ld_todate)
            gf_WriteSettings(Session("cnGlobal"), "ProjectJ_Settings", ls_sSearch, True, ls_UID)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Sizes the single-journal panel and its inner panels to 555 pixels and lines up its buttons
    ''' 40 pixels apart, starting from the help button.
    ''' </summary>
    Private Sub fp_AllignControls()
        Me.pnlNewProjJoornal.Width = Unit.Pixel(555)
        Me.Panel1.Width = Me.pnlNewProjJoornal.Width
        Me.panel2.Width = Me.Panel1.Width
        Me.txtNewJournalNote.Width = Me.panel2.Width


        cmdNewJournalHelp.Style.Item("left") = "424px"
        lnkNewJournalHelp.Style.Item("left") = Me.cmdNewJournalHelp.Style.Item("left")
        ' Takes the text before "px" and adds 40. From "424px" it takes "424", which VB converts
        ' to 464 for the addition, and & appends "px", so Save lands at 464px and Close at 504px.
        cmdNewJournalSave.Style.Item("left") = Mid(Me.cmdNewJournalHelp.Style.Item("left"), 1, Me.cmdNewJournalHelp.Style.Item("left").IndexOf("px")) + 40 & "px"
        lnkNewJournalSave.Style.Item("left") = Me.cmdNewJournalSave.Style.Item("left")

        cmdNewJournalClose.Style.Item("left") = Mid(Me.cmdNewJournalSave.Style.Item("left"), 1, Me.cmdNewJournalSave.Style.Item("left").IndexOf("px")) + 40 & "px"
        lnkNewJournalClose.Style.Item("left") = Me.cmdNewJournalClose.Style.Item("left")

        chkNewJournalActive.Style.Item("left") = "490px"
    End Sub
    ''' <summary>
    ''' Turns the period choice into the string bounds ls_tempdatefrom and ls_tempdateto, and shows
    ''' the From/To pickers only for Custom. Both bounds pass through MakeUSDATE at the end, so
    ''' every branch must leave values that method accepts. A period that matches no branch leaves
    ''' the previous values in place.
    ''' </summary>
    Private Sub fp_SetDate()

        Dim ls_str As String
        Me.pnlFromTo.Visible = False
        ls_str = Me.ddPeriod.SelectedValue.Trim
        If ls_str = "This Month" Then
            ls_tempdatefrom = Now.ToString
            ls_tempdateto = Now.ToString
            Dim li_day As Short
            ' Day of month minus one; subtracting it moves the date back to day 1. On day 17,
            ' li_day is 16 and the start becomes day 1 of the same month, keeping the current time
            ' of day.
            li_day = Val(DatePart(DateInterval.Day, CDate(ls_tempdatefrom), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) - 1
            ls_tempdatefrom = DateAdd(DateInterval.Day, -1 * li_day, CDate(ls_tempdatefrom))

            '******Last day of Month*****
            ls_tempdateto = DateAdd(DateInterval.Month, 1, CDate(ls_tempdatefrom))
            ' One month after the first day, minus one day, is the month's last day: from day 1 of
            ' a 30-day month this gives day 30.
            ls_tempdateto = DateAdd(DateInterval.Day, -1, CDate(ls_tempdateto))
        ElseIf ls_str = "Last Month" Then
            ' Same computation as This Month, applied to the date one month earlier.
            ls_tempdatefrom = DateAdd(DateInterval.Month, -1, Now).ToString
            ls_tempdateto = DateAdd(DateInterval.Month, -1, Now).ToString
            Dim li_day As Short
            li_day = Val(DatePart(DateInterval.Day, CDate(ls_tempdatefrom), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) - 1
            ls_tempdatefrom = DateAdd(DateInterval.Day, -1 * li_day, CDate(ls_tempdatefrom))

            '******Last day of Month*****
            ls_tempdateto = DateAdd(DateInterval.Month, 1, CDate(ls_tempdatefrom))
            ls_tempdateto = DateAdd(DateInterval.Day, -1, CDate(ls_tempdateto))
        ElseIf ls_str = "All To End Of Last Month" Then
            ' The fixed lower bound is written in the form each provider's date literal accepts:
            ' quoted text for SQL Server, a #-delimited value for the other provider.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ls_tempdatefrom = "Jan 01 1900"
            Else
                ls_tempdatefrom = "1/1/1900"
            End If
            ' The upper bound starts one month back and is then moved to day 1 of that month by
            ' the same day-minus-one step.
            ls_tempdateto = DateAdd(DateInterval.Month, -1, Now).ToString
            Dim li_day As Short
            li_day = Val(DatePart(DateInterval.Day, CDate(ls_tempdateto), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) - 1
            ls_tempdateto = DateAdd(DateInterval.Day, -1 * li_day, CDate(ls_tempdateto))
        ElseIf ls_str = "All" Then
            ' Fixed outer bounds keep the BETWEEN clause in the query while spanning the full
            ' range these literals cover.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ls_tempdatefrom = "Jan 01 1900"
                ls_tempdateto = "Jan 01 2099"
            Else
                ls_tempdatefrom = "1/1/1900"
                ls_tempdateto = "1/1/2099"
            End If
        ElseIf ls_str = "Custom" Then
            Me.pnlFromTo.Visible = True
            ' Custom reads the picker values directly, and the helper's result is stored in the
            ' string bounds.
            ls_tempdatefrom = gf_ConvertDateToString(Me.ddFromDay.SelectedValue.Trim(), Me.ddFromMonth.SelectedValue.Trim(), Me.ddFromYear.SelectedValue.Trim())
            ls_tempdateto = gf_ConvertDateToString(Me.ddToDay.SelectedValue.Trim(), Me.ddToMonth.SelectedValue.Trim(), Me.ddToYear.SelectedValue.Trim())
        End If
        ls_tempdatefrom = MakeUSDATE(ls_tempdatefrom, False)
        ls_tempdateto = MakeUSDATE(ls_tempdateto, False)
    End Sub
    ''' <summary>
    ''' Selects today's month, day and year; each value must already exist in its list.
    ''' </summary>
    Private Sub fp_SetDateToToday(ByVal ddMM As DropDownList, ByVal ddDD As DropDownList, ByVal ddYY As DropDownList)
        ddMM.SelectedValue = Today.Month
        ddDD.SelectedValue = Today.Day
        ddYY.SelectedValue = Today.Year
    End Sub
    ''' <summary>
    ''' Builds the grid's row query with the same filters as the count query in
    ''' fp_PopulateProjectJournalGrid: project ID, journal type, date range and, optionally, active
    ''' status. It calls fp_SetDate itself, so the date bounds match the current period selection.
    ''' </summary>
    Private Function fnGetQuery() As String
        Dim ls_sql As String
        ls_sql = "SELECT JournalID,jDate, EmployeeID,Notes,jTYPE"
        ls_sql &= " ,LinkID,Status,LastUpdated FROM ProjectJournal WHERE ProjectID='"
        ' Single quotes are doubled so that an ID such as AB'C stays inside the quoted literal.
        ls_sql &= Me.txtProjectID.Text.Trim.Replace("'", "''")
        ls_sql &= "'"
        Call fp_SetDate()
        ' Display names map to the stored jType codes 1 to 5. The same mapping appears in the
        ' count query, in grdProjectJournal_ItemDataBound and in fp_SaveRecord, so a new type must
        ' be added in each place.
        If Me.ddJournalType.SelectedValue.Trim <> "All" Then
            ls_sql &= " AND JType="
            Dim ls_str As String
            ls_str = Me.ddJournalType.SelectedValue.Trim
            If ls_str = "Billing Review" Then
                ls_sql &= "1"
            ElseIf ls_str = "Invoice Review" Then
                ls_sql &= "2"
            ElseIf ls_str = "Payment" Then
                ls_sql &= "3"
            ElseIf ls_str = "General" Then
                ls_sql &= "4"
            ElseIf ls_str = "Manual Invoice" Then
                ls_sql &= "5"

            End If
        End If
        ' SQL Server takes dates in quotes; the other provider takes them in # delimiters.
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            ls_sql &= " AND (ProjectJournal.JDate Between '" & ls_tempdatefrom & "' And '" & ls_tempdateto & "')  "
        Else
            ls_sql &= " AND (ProjectJournal.JDate Between #" & ls_tempdatefrom & "# And #" & ls_tempdateto & "# ) "
        End If
        ' Status 0 marks an inactive journal; ticking the box limits the list to rows with a
        ' nonzero status.
        If Me.chkActiveJournals.Checked = True Then
            ls_sql &= " AND ProjectJournal.Status<>0"
        End If

        Return ls_sql

    End Function
    ''' <summary>
    ''' Fills the single-journal panel for the record linked by ls_linkID. Types 1, 2, 3 and 5 look
    ''' for an existing journal of that type with the same LinkID through fp_open_reader; type 4
    ''' (General) always starts a new entry dated today. Afterwards the save buttons follow the
    ''' add-new or the update permission, depending on fb_isNew.
    ''' </summary>
    Private Sub fp_fillControls(ByVal ls_ProjectID As String, ByVal ls_EmployeeID As String, ByVal ls_linkID As String, ByVal Jtype As String)
        Dim ls_searchSql As String
        ' CInt throws if JType is not numeric; Page_Load calls this only when the JType value is
        ' present.
        Dim Ji_Type As Integer = CInt(Jtype)
        ls_searchSql = String.Empty
        ' The project ID is HTML-encoded for display; fp_SaveRecord decodes it again before
        ' inserting.
        Me.txtProjID.Text = Server.HtmlEncode(ls_ProjectID)
        Me.txtEmployee.Text = ls_EmployeeID
        ' Cleared so that a journal ID left from an earlier record is not picked up by
        ' fp_SaveRecord's update path.
        Session("ls_JournalID") = ""
        Select Case Ji_Type
            Case 1
                Me.txtType.Text = "Billing Review"

                ls_searchSql = "SELECT * FROM ProjectJournal Where LinkID='" & ls_linkID.Replace("'", "''") & "'"
                ls_searchSql &= " AND jTYPE=1"

                Call fp_open_reader(ls_searchSql)
            Case 2
                Me.txtType.Text = "Invoice Review"

                ls_searchSql = "SELECT * FROM ProjectJournal Where LinkID='" & ls_linkID.Replace("'", "''") & "'"
                ls_searchSql &= " AND jTYPE=2"

                Call fp_open_reader(ls_searchSql)
            Case 3
                Me.txtType.Text = "Payment"

                ls_searchSql = "SELECT * FROM ProjectJournal Where LinkID='" & ls_linkID.Replace("'", "''") & "'"
                ls_searchSql &= " AND jTYPE=3"

                Call fp_open_reader(ls_searchSql)
            Case 4
                Me.txtType.Text = "General"
                fb_isNewUpdate = False
                Me.cmbDay.SelectedValue = Today.Day
                Me.cmbMonth.SelectedValue = Today.Month
                gf_HandleMissingComboItem(cmbYear, Today.Year)
                Me.cmbYear.SelectedValue = Today.Year
                fb_isNew = True
                fb_isNewUpdate = False
            Case 5
                Me.txtType.Text = "Manual Invoice"

                ls_searchSql = "SELECT * FROM ProjectJournal Where LinkID='" & ls_linkID.Replace("'", "''") & "'"
                ls_searchSql &= " AND jTYPE=5"

                Call fp_open_reader(ls_searchSql)
        End Select
        ' When fp_open_reader found a record, fb_isNew is not set and keeps its first-request
        ' default of False, so the update permission applies.
        If fb_isNew = True Then
            Me.cmdNewJournalSave.Enabled = Session("AllowAddNew_ProjectJournal")
            Me.lnkNewJournalSave.Enabled = Session("AllowAddNew_ProjectJournal")
        Else
            Me.cmdNewJournalSave.Enabled = Session("AllowUpdate_ProjectJournal")
            Me.lnkNewJournalSave.Enabled = Session("AllowUpdate_ProjectJournal")
        End If

    End Sub
    ''' <summary>
    ''' Runs the lookup on the session connection and reads only the first matching row into the
    ''' panel. It remembers that row's JournalID in session and sets fb_isNewUpdate, so the next
    ''' save updates that row. With no match, the panel is prepared for a new entry dated today.
    ''' </summary>
    Private Sub fp_open_reader(ByVal strsql As String)
        Dim cmd As OleDbCommand = New OleDbCommand(strsql, Session("CnGlobal"))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows = True Then

            dr.Read()
            Me.txtNewJournalNote.Text = dr("Notes") & ""
            ' Status is read as text and parsed, so a null Status becomes "" and Integer.Parse
            ' throws; any nonzero value checks the box.
            Me.chkNewJournalActive.Checked = CBool(Integer.Parse(dr("Status") & ""))
            Dim dt As Date = CDate(dr("JDate") & "")
            Me.cmbMonth.SelectedValue = dt.Month
            Me.cmbDay.SelectedValue = dt.Day
            ' Setting SelectedValue to a value with no matching list item raises an exception, so
            ' the year is passed to gf_HandleMissingComboItem before it is selected.
            gf_HandleMissingComboItem(cmbYear, dt.Year)
            Me.cmbYear.SelectedValue = dt.Year

            ' Kept in session so that fp_SaveRecord can narrow its update to this exact JournalID.
            Session("ls_JournalID") = dr("JournalID").ToString
            fb_isNewUpdate = True
            dr.Close()

        Else
            dr.Close()

            fb_isNewUpdate = False
            Me.cmbDay.SelectedValue = Today.Day
            Me.cmbMonth.SelectedValue = Today.Month
            gf_HandleMissingComboItem(cmbYear, Today.Year)
            Me.cmbYear.SelectedValue = Today.Year
            fb_isNew = True
            fb_isNewUpdate = False
        End If

    End Sub

#End Region

#Region " Security "

    'Check Security for this Form
    Private Sub fp_GetProjectJournalSecurity(ByVal UID As String)
        ' Builds six permission bytes that default to 1 (allowed) and maps them to session flags:
        ' index 0 use, 1 update, 2 delete, 3 print, 4 add new. They are read from
        ' gf_GetSecuritySettings(42, ...) only when security is on and the user is not SUPERVISOR.
        ' A denied use permission writes a message and ends the request.
        Dim lb_Security(5) As Byte
        Try
            Session("AllowToUse_ProjectJournal") = True
            Session("AllowUpdate_ProjectJournal") = True
            Session("AllowDelete_ProjectJournal") = True
            Session("AllowAddNew_ProjectJournal") = True
            Session("AllowPrint_ProjectJournal") = True
            Dim i As Short
            'Set security to 1 to allow access
            For i = 0 To lb_Security.Length - 1
                ' The string "1" is converted to the Byte 1.
                lb_Security(i) = "1"
            Next
            If Session("gb_SecurityOn") = True And Not UID.ToUpper = "SUPERVISOR" Then
                Dim ls_Temp As String
                ls_Temp = gf_GetSecuritySettings(42, UID, Session("cnGlobal"), True)
                ' Empty fields between pipes are filled with 1. A single pass cannot fill adjacent
                ' empty fields because matches do not overlap: "|||" becomes "|1||", and a second
                ' pass gives "|1|1|".
                ls_Temp = ls_Temp.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
                If Left(ls_Temp, 1) = "|" Then
                    ' Drops the first and last characters, e.g. "|1|0|1|" becomes "1|0|1".
                    ls_Temp = Mid(ls_Temp, 2, ls_Temp.Length - 2)
                End If
                Dim r As Short = 0
                ' Reads every second character as one flag, so each field must be a single digit
                ' followed by one separator. "1|0|1|1|1" yields 1, 0, 1, 1, 1 from positions 0, 2,
                ' 4, 6 and 8.
                For i = 0 To Len(Trim(ls_Temp)) - 1 Step 2
                    ' The slot is preset to 1, so an unparsable character leaves that permission
                    ' allowed. Fields past index 5 fall outside the array, and the exception is
                    ' discarded.
                    Try : lb_Security(r) = ("1") : Catch : End Try
                    Try : lb_Security(r) = CByte(ls_Temp.Substring(i, 1)) : Catch : End Try
                    r = r + 1
                Next

                If lb_Security(0) = 0 Then Session("AllowToUse_ProjectJournal") = False
                If Session("AllowToUse_ProjectJournal") = False Then
                    Me.MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                    ' Response.End raises ThreadAbortException, which the Catch below also
                    ' receives while security is on, so all flags are set to False as the request
                    ' ends.
                    Response.End()
                End If
                If lb_Security(1) = 0 Then Session("AllowUpdate_ProjectJournal") = False
                If lb_Security(2) = 0 Then Session("AllowDelete_ProjectJournal") = False
                ' Index 4 is add new and index 3 is print.
                If lb_Security(4) = 0 Then Session("AllowAddNew_ProjectJournal") = False
                If lb_Security(3) = 0 Then Session("AllowPrint_ProjectJournal") = False
            End If
        Catch ex As Exception
            ' Any other failure with security on denies every action; with security off, the allow
            ' defaults set above remain.
            If Session("gb_SecurityOn") = True Then
                Session("AllowToUse_ProjectJournal") = False
                Session("AllowUpdate_ProjectJournal") = False
                Session("AllowDelete_ProjectJournal") = False
                Session("AllowAddNew_ProjectJournal") = False
                Session("AllowPrint_ProjectJournal") = False
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Copies the session permission flags onto the toolbar and single-panel buttons. Delete is not
    ''' enabled here; it is enabled only when a grid row is selected.
    ''' </summary>
    Private Sub fp_ImplementClientSecurity()
        Try
            Me.cmdNew.Enabled = Session("AllowAddNew_ProjectJournal")
            Me.lnkNew.Enabled = Session("AllowAddNew_ProjectJournal")


            Me.cmdSave.Enabled = Session("AllowUpdate_ProjectJournal")
            Me.lnkSave.Enabled = Session("AllowUpdate_ProjectJournal")

            Me.cmdPrint.Enabled = Session("AllowPrint_ProjectJournal")
            Me.lnkPrint.Enabled = Session("AllowPrint_ProjectJournal")
            ' The single-panel save starts from the update permission; fp_fillControls switches it
            ' to the add-new permission for new entries.
            Me.cmdNewJournalSave.Enabled = Session("AllowUpdate_ProjectJournal")
            Me.lnkNewJournalSave.Enabled = Session("AllowUpdate_ProjectJournal")

        Catch
        End Try
    End Sub

#End Region

#Region " Custom Labels "


    ''' <summary>
    ''' Applies the custom employee and project labels. The employee label changes only when one is
    ''' set, while the project label is always written, so an empty project label gives " ID:".
    ''' Column 4 of the grid receives the employee header.
    ''' </summary>
    Private Sub fp_SetCustomLabels()
        If Session("gs_Employee_CusLabels_0") & "" <> "" Then
            Me.grdProjectJournal.Columns(4).HeaderText = Session("gs_Employee_CusLabels_0") & " ID:"
            Me.lblEmployee.Text = Session("gs_Employee_CusLabels_0") & " ID:"
        End If
        Me.lblProjectID.Text = Session("gs_Project_CusLabels_0") & " ID:"
        Me.lblProjID.Text = Session("gs_Project_CusLabels_0") & " ID:"
    End Sub

#End Region


#Region " Page Variables "


#End Region

#Region " Populate Grid "

    '************************************************************************************************
    'Procedure:		fp_PopulateProjectJournalGrid
    'Description:	Populates the Project Journal datagrid
    'Created:		2/17/06
    'Modified:		-
    '************************************************************************************************

    Public Sub fp_PopulateProjectJournalGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal NotAllRows As Boolean = False)
        ' Refreshes the grid in three steps. It removes journals whose LinkID ends in "{}", counts
        ' the matching rows for custom paging through VirtualItemCount, then fetches the requested
        ' page with fnGetQuery and binds it through a sorted DataView. Selection-dependent buttons
        ' are disabled and the notes box is cleared each time. Every error is swallowed, leaving
        ' the grid as it was.
        Dim ls_sqlcode As String
        Dim ls_Sql As String
        Dim li_Count As Integer


        Try

            If PageNumber = 0 Then
                grdProjectJournal.CurrentPageIndex = 0
            Else
                grdProjectJournal.CurrentPageIndex = PageNumber
            End If
            ' Page size comes from the rows drop-down; the same value is passed to
            ' gf_GetDataTable, so both agree on page boundaries.
            grdProjectJournal.PageSize = Me.ddRows.SelectedValue

            ' LIKE '%{}' matches any LinkID ending in the two characters "{}"; such rows are
            ' deleted on every grid refresh, before counting.
            ls_sqlcode = "DELETE FROM ProjectJournal WHERE LinkID Like '%{}'"
            gf_ExecuteQuery(Session("cnGlobal"), ls_sqlcode)


            ' These filters must stay identical to those in fnGetQuery, otherwise the page count
            ' and the rows shown disagree.
            ls_sqlcode = "SELECT COUNT(*) FROM ProjectJournal Where ProjectID='" & Me.txtProjectID.Text.Trim.Replace("'", "''") & "'"
            If Me.ddJournalType.SelectedValue.Trim <> "All" Then
                ls_sqlcode &= " AND jTYPE="
                Dim ls_str As String
                ls_str = Me.ddJournalType.SelectedValue.Trim
                If ls_str = "Billing Review" Then
                    ls_sqlcode &= "1"
                ElseIf ls_str = "Invoice Review" Then
                    ls_sqlcode &= "2"
                ElseIf ls_str = "Payment" Then
                    ls_sqlcode &= "3"
                ElseIf ls_str = "General" Then
                    ls_sqlcode &= "4"
                ElseIf ls_str = "Manual Invoice" Then
                    ls_sqlcode &= "5"

                End If
            End If
            ' fp_SetDate runs again inside fnGetQuery; both calls read the same controls, so the
            ' two queries use the same range.
            Call fp_SetDate()
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ls_sqlcode &= " AND (ProjectJournal.JDate Between '" & ls_tempdatefrom & "' And '" & ls_tempdateto & "') "
            Else
                ls_sqlcode &= " AND (ProjectJournal.JDate Between #" & ls_tempdatefrom & "# And #" & ls_tempdateto & "# ) "
            End If
            If Me.chkActiveJournals.Checked = True Then
                ls_sqlcode &= " AND ProjectJournal.Status<>0"
            End If

            ls_sqlcode &= ";"
            Dim lcmd_Count As New OleDbCommand(ls_sqlcode, Session("cnGlobal"))
            ' ExecuteScalar runs twice, once for the null test and once for the value; a null
            ' result counts as 1.
            If Not IsDBNull(lcmd_Count.ExecuteScalar()) Then
                li_Count = lcmd_Count.ExecuteScalar()
            Else
                li_Count = 1
            End If
            lcmd_Count.Dispose()

            ' With custom paging, the DataGrid works out the number of pages from this total
            ' rather than from the bound row count: 45 rows at 20 per page gives 3 pages.
            grdProjectJournal.VirtualItemCount = li_Count

            Me.grdProjectJournal.Visible = True
            Me.txtJournalNotes.Visible = True
            Me.lblJournalNotes.Visible = True
            Me.txtJournalNotes.Text = ""

            ' Delete and Save act on a selected row, and rebinding clears the selection, so they
            ' stay disabled until grdProjectJournal_SelectedIndexChanged enables them.
            Me.cmdDelete.Enabled = False
            Me.lnkDelete.Enabled = False
            Me.cmdSave.Enabled = False
            Me.lnkSave.Enabled = False

            ls_Sql = fnGetQuery()
            ' The last argument of gf_GetDataTable differs between the first request and
            ' postbacks; the other arguments are the same.
            If Page.IsPostBack = False Then
                dt = gf_GetDataTable(Session("cnGlobal"), ls_Sql, PageNumber, ddRows.SelectedValue, fs_MaxRecords, True)
            Else
                dt = gf_GetDataTable(Session("cnGlobal"), ls_Sql, PageNumber, ddRows.SelectedValue, fs_MaxRecords, False)
            End If

            Dim dvProjectJournal As DataView = dt.DefaultView
            ' The default order is newest update first; a column sort from
            ' grdProjectJournal_SortCommand replaces it.
            dvProjectJournal.Sort = "LastUpdated DESC"

            If Not sortField = "" Then
                dvProjectJournal.Sort = ""
                ' The direction read from view state is used, then inverted and written back. An
                ' empty view state gives False, so the first click on a header sorts ascending and
                ' the next one descending.
                bToggle = CBool(ViewState("bToggle"))
                If (bToggle) Then
                    dvProjectJournal.Sort = sortField & " DESC "
                Else
                    dvProjectJournal.Sort = sortField & " ASC "
                End If
                bToggle = Not bToggle
                ViewState("bToggle") = bToggle
            End If


            grdProjectJournal.DataSource = dvProjectJournal
            grdProjectJournal.DataBind()

        Catch ex As Exception

        Finally
            ls_Sql = Nothing
            ls_sqlcode = Nothing
            li_Count = Nothing
        End Try

    End Sub


    Protected Sub gridProjectJournal_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdProjectJournal.ItemDataBound
        ''do nothing
    End Sub

    '************************************************************************************************
    'Procedure:		grdProjectJournal_PageIndexChanged
    'Description: 	Handles clicking of other pages. Repopulate the datagrid based on the correct page number.
    'Created:		2/17/06
    'Modified:		-
    'Input Parameters: 	sender, e 
    '************************************************************************************************
    Private Sub grdProjectJournal_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdProjectJournal.PageIndexChanged
        Try
            ' The new index is set first and passed on to the fetch. The selection is cleared
            ' because row indexes now refer to a different page.
            grdProjectJournal.CurrentPageIndex = e.NewPageIndex

            Call fp_PopulateProjectJournalGrid(grdProjectJournal.CurrentPageIndex)

            grdProjectJournal.SelectedIndex = -1

        Catch
            'do nothing
        End Try
    End Sub


    ''' <summary>
    ''' Passing the control ID makes fp_refresh also save the display settings, so the new row count
    ''' is remembered.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        Try
            fp_refresh(CType(sender, DropDownList).ID.ToString)
        Catch
            'do nothing
        End Try
    End Sub
    '************************************************************************************************
    'Procedure:		grdProjectJournal_SortCommand
    'Description: 	User clicked on a datagrid column header to sort.  Repopulate the datagrid showing the newly sorted field.
    'Created:		2/17/06
    'Modified:		-
    'input Parameters: 	sender, e as system
    '************************************************************************************************
    Private Sub grdProjectJournal_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdProjectJournal.SortCommand

        Try
            ' The field is held only for this request; fp_PopulateProjectJournalGrid reads it and
            ' toggles the direction kept in view state.
            sortField = e.SortExpression

            fp_PopulateProjectJournalGrid(grdProjectJournal.CurrentPageIndex)
            grdProjectJournal.SelectedIndex = -1

        Catch ex As Exception
            'do nothing
        End Try

    End Sub

    ''' <summary>
    ''' Converts a bound value to Boolean for display. DBNull and any value CBool cannot convert
    ''' give False; e.g. 0 gives False and -1 gives True.
    ''' </summary>
    Protected Function ff_IsNull(ByVal objParam As Object) As Boolean
        Try
            If IsDBNull(objParam) = True Then
                Return False
            Else
                Return CBool(objParam)
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    '************************************************************************************************
    'Procedure:		grdProjectJournal_SelectedIndexChanged
    'Description: 	User selects an item in the datagrid.  Handle the select.
    'Created:		2/17/06
    'Modified:		-
    'input Parameters: sender, e as System.EventArgs
    '************************************************************************************************
    Private Sub grdProjectJournal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdProjectJournal.SelectedIndexChanged

        Try

            ' Selecting a row enables Delete and Save according to permission, and copies the
            ' row's notes from column 2 into txtJournalNotes. The DataGrid renders an empty cell
            ' as "&nbsp;", which becomes ""; other text passes through CRTF2Text.
            Me.cmdDelete.Enabled = Session("AllowDelete_ProjectJournal")
            Me.lnkDelete.Enabled = Session("AllowDelete_ProjectJournal")

            Me.cmdSave.Enabled = Session("AllowUpdate_ProjectJournal")
            Me.lnkSave.Enabled = Session("AllowUpdate_ProjectJournal")
            ''to reflect in the textbox

            txtJournalNotes.Text = IIf(grdProjectJournal.SelectedItem.Cells(2).Text.Trim = "&nbsp;", "", CRTF2Text(grdProjectJournal.SelectedItem.Cells(2).Text.Trim))

            txtJournalNotes.Focus()

            ' Clearing both flags routes the next Save click to the branch that edits the selected
            ' grid row.
            fb_isNew = False
            fb_isNewUpdate = False


        Catch ex As Exception
            'do nothing
        End Try


    End Sub
    ''' <summary>
    ''' Returns the index of the first row among the first grdpagesize rows whose column 1
    ''' (JournalID) equals CliID; with no match it returns 0. grdpagesize must not exceed the number
    ''' of items on the page, because Items(i) is read directly.
    ''' </summary>
    Public Function fp_setSelectedIndex(ByVal grdpagesize As Integer, ByVal CliID As String) As Integer

        Dim i As Integer
        Dim idxRow As Integer
        For i = 0 To grdpagesize - 1
            If CliID = grdProjectJournal.Items(i).Cells(1).Text Then
                idxRow = i
                Exit For
            End If
        Next
        Return idxRow


    End Function
#End Region

#Region "Navigation Buttons "


    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        Call fp_ClickNew()


    End Sub

    ''' <summary>
    ''' Switches from the grid to the single-journal panel for a new General entry dated today,
    ''' using the project ID typed in the filter and the current user. Setting fb_isNew to True and
    ''' fb_isNewUpdate to False makes the first save an insert.
    ''' </summary>
    Private Sub fp_ClickNew()
        Try
            Me.pnlNewProjJoornal.Visible = True
            Me.grdProjectJournal.Visible = False
            pnlProjJournal1.Visible = False
            Me.pnlNewProjJoornal.Style.Item("left") = "8px"
            Me.pnlNewProjJoornal.Style.Item("top") = "5px"
            Me.cmdNew.Enabled = False
            Me.lnkNew.Enabled = False
            ' Save follows the add-new permission here, because the save creates a record.
            Me.cmdSave.Enabled = Session("AllowAddNew_ProjectJournal")
            Me.lnkSave.Enabled = Session("AllowAddNew_ProjectJournal")
            txtProjID.Text = Server.HtmlEncode(txtProjectID.Text.Trim)
            txtNewJournalNote.Text = ""
            txtNewJournalNote.Focus()
            txtEmployee.Text = Session("gs_UserID").ToString
            cmbDay.SelectedValue = Today.Day
            cmbMonth.SelectedValue = Today.Month
            gf_HandleMissingComboItem(cmbYear, Today.Year)
            cmbYear.SelectedValue = Today.Year
            fb_isNew = True
            fb_isNewUpdate = False
            ' The type label is taken from the filter list's General item; if that item is
            ' missing, FindByValue returns Nothing and the exception is swallowed.
            txtType.Text = ddJournalType.Items.FindByValue("General").ToString()
            lstReporttypes.Visible = False
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        Call fp_ClickNew()
    End Sub


    Private Sub fp_NavigateToHome()
        ' Registers a client call to LogoutNavigator, which runs when the response loads in the
        ' browser.
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        ' Filters are saved before leaving, so the next visit restores them.
        Call fp_SaveDisplaySettings()
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Call fp_SaveDisplaySettings()
        fp_NavigateToHome()
    End Sub

#End Region

#Region " Commandpost Button Code "


    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        If grdProjectJournal.SelectedIndex <> -1 Then

            Call fp_DeleteCP()

        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected journal by the JournalID in column 1 through gf_DeleteRecord. A return
    ''' of 0 means success and triggers a refresh from the first page. Exceptions show an error in
    ''' the browser status bar.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim li_ret As Short = 0

        Try
            Dim ls_Cur_Prev_Status As String

            ls_Cur_Prev_Status = grdProjectJournal.SelectedItem.Cells(1).Text

            li_ret = gf_DeleteRecord(ls_Cur_Prev_Status, "JournalID", "ProjectJournal", Session("gs_DataProvider"), Session("cnGlobal"))

            If li_ret = 0 Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Data Deleted Successfully';</script>")


                fp_PopulateProjectJournalGrid()
                grdProjectJournal.SelectedIndex = -1

            End If


        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Error occured while trying to delete  data';</script>")
        End Try
    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        If grdProjectJournal.SelectedIndex <> -1 Then

            Call fp_DeleteCP()

        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        fp_PrintReport()
    End Sub
    
    Private Sub lnkPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        fp_PrintReport()
    End Sub
    
    ''' <summary>
    ''' Works in two clicks: the first shows the report list; the next, with the list visible, opens
    ''' the selected report and hides the list again. With no project ID nothing happens.
    ''' </summary>
    Private Sub fp_PrintReport()
        If Me.txtProjectID.Text.Trim = "" Then Exit Sub
        ' The project ID is placed in session before any report is opened.
        Session("ProjJourProjectID") = Me.txtProjectID.Text.Trim
        If Me.lstReporttypes.Visible = True Then
            gp_OpenReport(lstReporttypes.SelectedValue.Trim(), Session, Me.Page, True, False)
        End If
        Me.lstReporttypes.Visible = Not Me.lstReporttypes.Visible
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click

    End Sub

    Private Sub lnkHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkHelp.Click

    End Sub

    ''' <summary>
    ''' Takes one of three paths depending on the flags. If fb_isNew is False, it edits the selected
    ''' grid row's notes and refreshes. If fb_isNewUpdate is True, it updates the panel's existing
    ''' record. Otherwise it inserts a new one. Exceptions from fp_SaveRecord show an error status.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        Try

            If fb_isNew = False Then
                If grdProjectJournal.SelectedIndex <> -1 Then

                    Call fp_SaveRecord(True)

                    grdProjectJournal.SelectedIndex = -1
                    Call fp_PopulateProjectJournalGrid()
                End If
            ElseIf fb_isNewUpdate = True Then
                Me.cmdSave.Enabled = Session("AllowUpdate_ProjectJournal")
                Me.lnkSave.Enabled = Session("AllowUpdate_ProjectJournal")
                Call fp_SaveRecord(True)

            Else
                Call fp_SaveRecord(False)
            End If

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Data saved Successfully';</script>")
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Error occured while trying to save data';</script>")
        End Try


    End Sub

    ''' <summary>
    ''' Shared refresh used by the filter controls and refresh buttons. It rebinds from page 0,
    ''' hides the single-journal panel, restores saved top positions, resets the flags and buttons,
    ''' and shows the From/To pickers only for Custom. A non-empty target also saves the display
    ''' settings; only the rows drop-down, the active box and the refresh buttons pass one.
    ''' </summary>
    Private Sub fp_refresh(Optional ByVal target As String = "")
        Try
            Call fp_PopulateProjectJournalGrid()
            grdProjectJournal.SelectedIndex = -1
            pnlNewProjJoornal.Visible = False
            txtJournalNotes.Text = ""

            ' pnlInitialTop and grdInitialTop are custom attributes; each is applied only when
            ' present.
            If Not String.IsNullOrEmpty(pnlBottom.Attributes.Item("pnlInitialTop")) Then
                pnlBottom.Style.Item("top") = pnlBottom.Attributes.Item("pnlInitialTop")
            End If
            If Not String.IsNullOrEmpty(grdProjectJournal.Attributes.Item("grdInitialTop")) Then
                grdProjectJournal.Style.Item("top") = grdProjectJournal.Attributes.Item("grdInitialTop")
            End If
            lstReporttypes.Visible = False
            fb_isNew = False
            fb_isNewUpdate = False
            cmdNew.Enabled = Session("AllowAddNew_ProjectJournal")

            lnkNew.Enabled = Session("AllowAddNew_ProjectJournal")

            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            If Me.ddPeriod.SelectedValue.Trim = "Custom" Then
                Me.pnlFromTo.Visible = True
            Else
                Me.pnlFromTo.Visible = False
            End If
            If target <> "" Then
                Call fp_SaveDisplaySettings()
            End If

        Catch ex As Exception

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Error occured!';</script>")

        End Try
    End Sub
    ''' <summary>
    ''' Same flow as cmdSave_Click; changes to one should be made in both.
    ''' </summary>
    Protected Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        Try
            If fb_isNew = False Then
                If grdProjectJournal.SelectedIndex <> -1 Then

                    Call fp_SaveRecord(True)

                    grdProjectJournal.SelectedIndex = -1
                    Call fp_PopulateProjectJournalGrid()
                End If
            ElseIf fb_isNewUpdate = True Then
                Me.cmdSave.Enabled = Session("AllowUpdate_ProjectJournal")
                Me.lnkSave.Enabled = Session("AllowUpdate_ProjectJournal")
                Call fp_SaveRecord(True)

            Else
                Call fp_SaveRecord(False)
            End If

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Data saved Successfully';</script>")
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Error occured while trying to save data';</script>")
        End Try
    End Sub
    ''' <summary>
    ''' Adds client-side behaviour before rendering: lookup and postback hooks on the project box,
    ''' image swaps on hover for the buttons, and help links.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender

        'Specific changes to text boxes - set row with focus and clear lookup value
        txtProjectID.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event,'ProjectJournalTableAjax',true)")
        ' The onkeyup script above clears any value containing "[" and asks GetItems for matches
        ' from the 'ProjectJournalTableAjax' list that fp_FillProjectID stored.
        txtProjectID.Attributes.Add("autocomplete", "off")
        txtProjectID.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtProjectID')")
        ''Close
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        ''cmdNew
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        'cmdSave
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        'cmdDelete
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdNewJournalSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdNewJournalSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        cmdNewJournalClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdNewJournalClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        ''Print
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
       

        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

        ''cmdNewJournalHelp
        cmdNewJournalHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdNewJournalHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/refresh.gif')")

        ' The list window is opened with txtProjectID as its target, and Hidden2 is set to 1. When
        ' focus returns to the box, the onfocus script below posts back, so the chosen ID reaches
        ' the server and the grid is refreshed.
        lstProjID.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        txtProjectID.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtProjectID','');")

        lstProjID.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstProjID.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        ' The help button and link open the same help page through DisplayHelp; the server-side
        ' cmdHelp_Click and lnkHelp_Click do nothing.
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/management/project_journal.htm',false)")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/management/project_journal.htm',false)")
        cmdNewJournalHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/management/project_journal.htm',false)")
        lnkNewJournalHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/management/project_journal.htm',false)")
    End Sub

    ''' <summary>
    ''' Greys rows whose chkActive template box is unchecked, and replaces the stored jType code in
    ''' column 5 with its display name; unknown codes are left as they are.
    ''' </summary>
    Protected Sub grdProjectJournal_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdProjectJournal.ItemDataBound
        If Not CType(e.Item.FindControl("chkActive"), CheckBox) Is Nothing Then
            If CType(e.Item.FindControl("chkActive"), CheckBox).Checked = False Then
                e.Item.ForeColor = System.Drawing.Color.FromArgb(0, 128, 128, 128)
            End If
        End If

        Dim JType As String
        ' Column 5 holds the jType number at bind time, e.g. "3" becomes "Payment".
        JType = e.Item.Cells(5).Text

        If JType = "1" Then
            e.Item.Cells(5).Text = "Billing Review"

        ElseIf JType = "2" Then
            e.Item.Cells(5).Text = "Invoice Review"
        ElseIf JType = "3" Then
            e.Item.Cells(5).Text = "Payment"
        ElseIf JType = "4" Then
            e.Item.Cells(5).Text = "General"
        ElseIf JType = "5" Then
            e.Item.Cells(5).Text = "Manual Invoice"
        End If
    End Sub
    ''' <summary>
    ''' When the page was opened for a linked journal there is no grid to return to, so closing
    ''' leaves through fp_NavigateToHome. Otherwise the grid panel returns and is rebound from page
    ''' 0.
    ''' </summary>
    Protected Sub cmdNewJournalClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNewJournalClose.Click
        If (Request.QueryString("JType") Is Nothing = False) Then
            fp_NavigateToHome()
        Else
            Me.pnlNewProjJoornal.Visible = False
            Me.grdProjectJournal.Visible = True
            pnlProjJournal1.Visible = True
            Me.pnlProjJournal1.Style.Item("left") = "8px"
            Me.pnlProjJournal1.Style.Item("top") = "5px"
            grdProjectJournal.SelectedIndex = -1
            Call fp_PopulateProjectJournalGrid()
        End If
    End Sub

    ''' <summary>
    ''' Same as cmdNewJournalClose_Click, except that the grid selection is not reset.
    ''' </summary>
    Protected Sub lnkNewJournalClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNewJournalClose.Click
        If (Request.QueryString("JType") Is Nothing = False) Then
            fp_NavigateToHome()
        Else
            Me.pnlNewProjJoornal.Visible = False
            Me.grdProjectJournal.Visible = True
            pnlProjJournal1.Visible = True
            Me.pnlProjJournal1.Style.Item("left") = "8px"
            Me.pnlProjJournal1.Style.Item("top") = "5px"
            Call fp_PopulateProjectJournalGrid()
        End If
    End Sub

    ''' <summary>
    ''' Writes one journal. With lb_update False it inserts a new row. With True it updates either
    ''' the selected grid row's notes (when fb_isNewUpdate is False) or the single-panel record
    ''' matched by LinkID, type and, when known, JournalID. Placeholder date selections are replaced
    ''' by today first. Errors are rethrown for the caller to report.
    ''' </summary>
    Private Sub fp_SaveRecord(Optional ByVal lb_update As Boolean = False)
        Try
            Dim ls_Sql As String = ""
            Dim ls_JournalID As String = String.Empty
            Dim ls_tempLinkID As String
            ' The link comes from the query string; it is empty when the page was not opened for a
            ' linked record.
            ls_tempLinkID = (Request.QueryString("jLinkID") & "").Replace("'", "''")

            ' "MM", "DD" and "YYYY" are the unselected placeholders; any one of them resets the
            ' whole date to today.
            If Me.cmbMonth.SelectedValue.Trim = "MM" Or Me.cmbDay.SelectedValue.Trim = "DD" Or Me.cmbYear.SelectedValue.Trim = "YYYY" Then
                Me.cmbMonth.SelectedValue = Today.Month
                Me.cmbDay.SelectedValue = Today.Day
                gf_HandleMissingComboItem(cmbYear, Today.Year)
                Me.cmbYear.SelectedValue = Today.Year
            End If
            Dim ls_jdate As String
            Try
                ls_jdate = gf_ConvertDateToString(Me.cmbDay.SelectedValue.Trim(), Me.cmbMonth.SelectedValue.Trim(), Me.cmbYear.SelectedValue.Trim())
            Catch ex As Exception
                ' If the pickers do not form a valid date, today's short date is used instead.
                ls_jdate = Now.ToShortDateString
            End Try
            If lb_update = True Then
                If fb_isNewUpdate = False Then
                    ' Column 1 of the selected row is the JournalID; this UPDATE changes only
                    ' Notes, taken from txtJournalNotes.
                    ls_JournalID = "" & grdProjectJournal.SelectedItem.Cells(1).Text

                    ls_Sql = "UPDATE ProjectJournal SET Notes='" & gf_CleanString(Me.txtJournalNotes.Text) & "'"
                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        ' Jet reads a GUID literal in the {guid {...}} form; other providers
                        ' compare against the braced string.
                        ls_Sql &= " WHERE (JournalID = {guid {" & ls_JournalID & "}})"
                    Else
                        ls_Sql &= " WHERE (JournalID = '{" & ls_JournalID & "}')"
                    End If
                    gf_ExecuteQuery(Session("cnGlobal"), ls_Sql)

                Else

                    ' CInt(Checked) writes -1 for active and 0 for inactive; the grid treats any
                    ' nonzero Status as active.
                    ls_Sql = "UPDATE ProjectJournal Set Notes='" & gf_CleanString(Me.txtNewJournalNote.Text) & "',Status=" & CInt(Me.chkNewJournalActive.Checked)

                    If UCase(Session("gs_DataProvider")) = "SQL" Then
                        ls_Sql = ls_Sql & ",JDate='" & MakeUSDATE(CDate(ls_jdate), False) & "'"
                    Else
                        ls_Sql = ls_Sql & ",JDate=#" & MakeUSDATE(CDate(ls_jdate), False) & "#"
                    End If


                    ' The type code is derived from the displayed label, using the same names
                    ' fp_fillControls writes.
                    ls_Sql = ls_Sql & " WHERE  LinkID='" & ls_tempLinkID & "' AND JType="

                    Dim ls_journeType As String
                    ls_journeType = Me.txtType.Text.Trim

                    If ls_journeType = "Billing Review" Then
                        ls_Sql &= "1"
                    ElseIf ls_journeType = "Invoice Review" Then
                        ls_Sql &= "2"
                    ElseIf ls_journeType = "Payment" Then
                        ls_Sql &= "3"
                    ElseIf ls_journeType = "General" Then
                        ls_Sql &= "4"
                    ElseIf ls_journeType = "Manual Invoice" Then
                        ls_Sql &= "5"
                    End If

                    ' Without a stored JournalID, the update applies to every row with this LinkID
                    ' and type.
                    If (Session("ls_JournalID") Is Nothing = False) Then
                        ls_JournalID = Session("ls_JournalID").ToString

                        If ls_JournalID <> "" Then
                            If UCase(Session("gs_DataProvider")) = "JET" Then
                                ls_Sql &= " AND (JournalID = {guid {" & ls_JournalID & "}})"
                             Else
                                ls_Sql &= " AND (JournalID = '{" & ls_JournalID & "}')"
                            End If
                        End If
                    End If

                    gf_ExecuteQuery(Session("cnGlobal"), ls_Sql)

                End If
            Else
                ' txtProjID holds the HTML-encoded project ID shown on the panel; an empty one
                ' stops the insert with a browser alert.
                If Me.txtProjID.Text.Trim = "" Then
                    Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "AlertMsg", "<script language=Javascript> alert('Please enter a " & Session("gs_Project_CusLabels_0") & " ID.')</script>")
                    Exit Sub
                End If
                ' A new GUID is generated as the JournalID, so each insert creates a distinct row.
                Dim ls_jID As Guid = Guid.NewGuid()
                ls_JournalID = ls_jID.ToString()
                ls_Sql = "INSERT INTO ProjectJournal(JournalID,ProjectID,JDate,EmployeeID,Notes,Status,JType,"
                ls_Sql &= "LinkID,LastUpdated) VALUES("
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    ls_Sql &= " {guid {" & ls_JournalID & "}},'"
                Else
                    ls_Sql &= " '{" & ls_JournalID & "}','"
                End If

                ' Decoded back from the displayed HTML-encoded form, then single quotes are
                ' doubled.
                ls_Sql &= Server.HtmlDecode(Me.txtProjID.Text.Trim).Replace("'", "''") & "',"

                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    ls_Sql &= "'" & MakeUSDATE(CDate(ls_jdate), False) & "','"
                Else
                    ls_Sql &= "#" & MakeUSDATE(CDate(ls_jdate), False) & "#,'"
                End If

                ls_Sql &= Me.txtEmployee.Text.Trim.Replace("'", "''") & "','"
                ls_Sql &= gf_CleanString(Me.txtNewJournalNote.Text) & "',"
                ls_Sql &= CInt(Me.chkNewJournalActive.Checked) & ","


                Dim ls_Txt As String
                ls_Txt = Me.txtType.Text.Trim
                If ls_Txt = "Billing Review" Then
                    ls_Sql &= "1,'"
                ElseIf ls_Txt = "Invoice Review" Then
                    ls_Sql &= "2,'"
                ElseIf ls_Txt = "Payment" Then
                    ls_Sql &= "3,'"
                ElseIf ls_Txt = "General" Then
                    ls_Sql &= "4,'"
                ElseIf ls_Txt = "Manual Invoice" Then
                    ls_Sql &= "5,'"
                End If

                ls_Sql &= ls_tempLinkID & "',"

                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    ' LastUpdated is the current time converted to UTC and formatted with its time
                    ' part (second argument True), unlike JDate.
                    ls_Sql &= "'" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "')"
                Else
                    ls_Sql &= "#" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#)"
                End If

                gf_ExecuteQuery(Session("cnGlobal"), ls_Sql)
                ' Remembering the new ID and setting fb_isNewUpdate makes a second save in the
                ' same panel update this row rather than insert another.
                Session("ls_JournalID") = ls_JournalID
                fb_isNewUpdate = True
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Passing the ID makes fp_refresh save the settings too.
    ''' </summary>
    Protected Sub chkActiveJournals_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkActiveJournals.CheckedChanged
        Call fp_refresh(CType(sender, CheckBox).ID.ToString)
    End Sub

    ''' <summary>
    ''' On the single-journal panel, the first save inserts and later saves update, because
    ''' fb_isNewUpdate turns True once a record exists.
    ''' </summary>
    Protected Sub cmdNewJournalSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNewJournalSave.Click
        Try
            If fb_isNewUpdate = True Then
                Call fp_SaveRecord(True)
            Else
                Call fp_SaveRecord(False)
            End If

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Data saved Successfully';</script>")
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Error occured while trying to save data';</script>")
        End Try

    End Sub

    ''' <summary>
    ''' Same as cmdNewJournalSave_Click.
    ''' </summary>
    Protected Sub lnkNewJournalSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNewJournalSave.Click
        Try
            If fb_isNewUpdate = True Then
                Call fp_SaveRecord(True)
            Else
                Call fp_SaveRecord(False)
            End If

            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Data saved Successfully';</script>")
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectJournal), "Alert Message", "<script language=Javascript>window.status='Error occured while trying to save data';</script>")
        End Try
    End Sub

    Protected Sub chkNewJournalActive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNewJournalActive.CheckedChanged
        'do nothing
    End Sub

    ''' <summary>
    ''' Also raised by the postback from the list window's onfocus hook; the settings are not saved
    ''' on this path.
    ''' </summary>
    Protected Sub txtProjectID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProjectID.TextChanged
        fp_refresh()
    End Sub

    Protected Sub ddJournalType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddJournalType.SelectedIndexChanged
        fp_refresh()
    End Sub

    Protected Sub ddPeriod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddPeriod.SelectedIndexChanged
        fp_refresh()
    End Sub

    ''' <summary>
    ''' Refresh passes its ID, so the current filters are saved as well.
    ''' </summary>
    Protected Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        fp_refresh(CType(sender, ImageButton).ID.ToString)
    End Sub

    Protected Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        fp_refresh(CType(sender, LinkButton).ID.ToString)
    End Sub

    Protected Sub lstReporttypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstReporttypes.SelectedIndexChanged

    End Sub

#End Region
End Class
