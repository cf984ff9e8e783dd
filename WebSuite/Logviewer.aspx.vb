' Shows a supervisor-only web page that reads monthly text log files, filters their entries by
' user, module or action and by a date period, and binds them to a pageable, sortable grid. On
' each request, Page_Load checks the session and the user, rebuilds the empty LogTable and calls
' fp_PopulateGrid. fp_PopulateGrid calls lp_ReadFromFile, which splits the file text into
' five-field records and passes each one through lp_AddToLogView and lp_addToDataTable into
' LogTable. The grid is then bound to a sorted view of that table. Filter choices are stored in
' session state when the page closes and restored on the next first load, while the sort column
' and direction are kept in ViewState across postbacks.
Imports System.Web
Imports System.Text
Imports System.Math
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Globalization

Public Class Logviewer : Inherits System.Web.UI.Page


    ''' <summary>
    ''' Holds the parsed log rows for the current request only. fp_MakeLogDataTables replaces it on
    ''' every load, and lp_ReadFromFile clears it before each read.
    ''' </summary>
    Dim LogTable As New DataTable
    ''' <summary>
    ''' Bounds of the week that holds the from-date. lp_weekSettings sets them, and the "Week"
    ''' branch of lp_AddToLogView reads them right afterwards.
    ''' </summary>
    Dim weekdayStart, weekdayEnd As Date

    ''' <summary>
    ''' Set from the MAX_RECORDS setting on the first load only; nothing shown here reads it.
    ''' </summary>
    Dim fs_MaxRecords As Integer
    ''' <summary>
    ''' Column name used to sort the grid's view. It must match a LogTable column name, and
    ''' ViewState replaces it on postbacks after a header click.
    ''' </summary>
    Dim sortfield As String = "DateTime"
    ''' <summary>
    ''' Sort direction, where True means ascending. It starts as False, so the first load shows
    ''' DateTime descending, newest first.
    ''' </summary>
    Dim toggle As Boolean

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
    ''' <summary>
    ''' Sets the caption next to the filter list and hides the grid column for the chosen view-by
    ''' dimension, since every filtered row would show the same value there. Index 0 shows columns 2
    ''' to 4, and indexes 1, 2 and 3 hide column 2, 3 and 4 respectively.
    ''' </summary>
    Private Sub fp_ToggleLabels()
        Select Case cmbViewBy.SelectedIndex
            Case 0
                lblAction.Text = ""
                gridLogviewer.Columns(2).Visible = True
                gridLogviewer.Columns(3).Visible = True
                gridLogviewer.Columns(4).Visible = True
            Case 1
                lblAction.Text = "User"
                gridLogviewer.Columns(2).Visible = False
                gridLogviewer.Columns(3).Visible = True
                gridLogviewer.Columns(4).Visible = True
            Case 2
                lblAction.Text = "Module"
                gridLogviewer.Columns(3).Visible = False
                gridLogviewer.Columns(2).Visible = True
                gridLogviewer.Columns(4).Visible = True
            Case 3
                lblAction.Text = "Action"
                gridLogviewer.Columns(4).Visible = False
                gridLogviewer.Columns(2).Visible = True
                gridLogviewer.Columns(3).Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' Reloads the log from disk on every call, so each paging, sorting or filter change re-reads
    ''' and re-filters the files. PageNumber 0 and any other value both become the grid's current
    ''' page index. NotAllRows is not read.
    ''' </summary>
    Public Sub fp_PopulateGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal NotAllRows As Boolean = False)
        Dim myDataSet As New DataSet
        Try
            If PageNumber = 0 Then
                gridLogviewer.CurrentPageIndex = 0
            Else
                gridLogviewer.CurrentPageIndex = PageNumber
            End If
            ' The page size comes from the rows-per-page list, so a change there takes effect on
            ' the next bind.
            gridLogviewer.PageSize = CInt(ddRows.SelectedValue)

            lp_ReadFromFile()
            Dim lL_RecordCount As Integer
            If LogTable.Rows.Count > 0 Then lL_RecordCount = LogTable.Rows.Count Else lL_RecordCount = 0
            ' With no matching rows the method leaves early and shows the status label instead of
            ' the grid, so the grid keeps whatever it was last bound to but is hidden.
            If lL_RecordCount > 0 Then
                gridLogviewer.Visible = True
                lblStatus.Visible = False
            Else
                gridLogviewer.Visible = False
                lblStatus.Visible = True
                Exit Sub
            End If
            Dim myView As DataView = LogTable.DefaultView()

            ' The toggle turns the stored sort field into a DataView sort string, for example
            ' "DateTime DESC" when toggle is False.
            If sortfield <> "" Then
                If toggle Then
                    myView.Sort = sortfield & " ASC"
                Else
                    myView.Sort = sortfield & " DESC"
                End If

            End If

            gridLogviewer.DataSource = myView
            gridLogviewer.DataBind()

        Catch ex As Exception
            ' Any failure in reading, parsing or binding ends up here. lp_ReadFromFile clears the
            ' table and rethrows, so the user gets a browser alert instead of partial data.
            gridLogviewer.Visible = False
            Page.ClientScript.RegisterStartupScript(GetType(Logviewer), "LogError", "<script language=Javascript>alert('The log could not be displayed.');</script>")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current filter choices to session before closing the browser window, so the next
    ''' first load of this page can restore them.
    ''' </summary>
    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkClose.Click
        fp_SaveSetings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(Logviewer), "MyWin", "<script language=Javascript>window.close();</script>")
    End Sub

    ''' <summary>
    ''' Fills the second list, cmbAction, with the values that fit the chosen view-by mode, then
    ''' re-binds the grid. The selected view-by item is also kept in session under "ViewBy". All
    ''' errors are swallowed, so a failed fill leaves the list as it was and skips the grid refresh.
    ''' </summary>
    Private Sub fp_FillList()
        Try
            Session("ViewBy") = cmbViewBy.SelectedItem
            Select Case cmbViewBy.SelectedIndex
                Case 0       'All
                    cmbAction.Visible = False
                Case 1       'User
                    cmbAction.Visible = True

                    ' User mode lists employees from the session's shared OLE DB connection whose
                    ' BQUser column equals -1. It then adds a SUPERVISOR row that is not in that
                    ' table, so the supervisor's own log entries can be selected too.
                    Dim myTable As New DataTable
                    Try
                        Dim lcCmd As String
                        lcCmd = "Select EmployeeID FROM Employee WHERE BQUser=-1 ORDER BY EmployeeID;"
                        Dim orderDataAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(lcCmd, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                        ' The data source and text field are cleared before rebinding, so a text
                        ' field left from the user list does not apply to the plain string lists
                        ' of the other modes.
                        cmbAction.DataSource = Nothing
                        cmbAction.DataTextField = Nothing

                        If myTable IsNot Nothing Then myTable.Rows.Clear()
                        orderDataAdapter.Fill(myTable)
                        Dim myNewrow As DataRow = myTable.NewRow()
                        myNewrow("EmployeeID") = "SUPERVISOR"
                        myTable.Rows.Add(myNewrow)

                        cmbAction.DataSource = myTable
                        cmbAction.DataTextField = "EmployeeID"
                        cmbAction.DataBind()
                    Catch ex As Exception
                    End Try
                Case 2       'Module
                    cmbAction.Visible = True
                    ' Module mode offers the custom display labels kept in session plus fixed
                    ' module names. Each label chosen here must be one that lf_getCustomName can
                    ' map back to the module name stored in the log file, or that it passes
                    ' through unchanged.
                    Dim ArrayList As New ArrayList
                    ArrayList.Clear()
                    cmbAction.DataSource = Nothing
                    cmbAction.DataTextField = Nothing
                    ArrayList.Add(Session("gs_Employee_CusLabels_0"))
                    ArrayList.Add(Session("VNDRCustonLabel"))
                    ArrayList.Add(Session("Client_CustomLabel"))
                    ArrayList.Add(Session("gs_Project_CusLabels_0"))
                    ArrayList.Add(Session("TECustomLabel"))
                    ArrayList.Add(Session("ELCustomLabel"))
                    ArrayList.Add(Session("Budget_CustomLabel"))
                    ArrayList.Add(Session("Estimate_CustomLabel"))
                    ArrayList.Add(Session("Activity_CustomLabel"))
                    ArrayList.Add(Session("EC_CustomLabel"))
                    ArrayList.Add(Session("CompanyCustomLabel"))
                    ArrayList.Add(Session("ClientCon_CustomLabel"))
                    ArrayList.Add("Invoice Review")
                    ArrayList.Add("Billing Review")
                    ArrayList.Add("Payment")
                    ArrayList.Add("Manual Invoice")
                    ArrayList.Add("Expense Fee Schedule")
                    ArrayList.Add("Service Fee Schedule")
                    ArrayList.Add("Billing Schedule")
                    ArrayList.Add("Currency Manager")
                    ArrayList.Add("Terms")
                    ArrayList.Add("Settings")
                    ArrayList.Add("Currency Manager")
                    ' Group entries are built as "<label> Group". lf_getCustomName detects the "
                    ' Group" suffix and looks for the label inside it to find the stored group
                    ' name.
                    ArrayList.Add(Session("Client_CustomLabel") & " Group")
                    ArrayList.Add(Session("gs_Employee_CusLabels_0") & " Group")
                    ArrayList.Add(Session("gs_Project_CusLabels_0") & " Group")
                    ArrayList.Add(Session("Activity_CustomLabel") & " Group")
                    ArrayList.Add(Session("VNDRCustonLabel") & " Group")
                    ArrayList.Add(Session("EC_CustomLabel") & " Group")
                    ArrayList.Add("Security")
                    ArrayList.Add("Credit Memo")
                    ArrayList.Add("Retainer History")
                    ' Matches the "<project label> Control" check in lf_getCustomName, which maps
                    ' it back to "Project Control".
                    ArrayList.Add(Session("gs_Project_CusLabels_0") & " Control")
                    ArrayList.Add("Login")
                    cmbAction.DataSource = ArrayList
                    cmbAction.DataBind()
                Case 3       'Action
                    ' Action mode lists the fixed action words, which are compared exactly (after
                    ' trimming) with the fourth field of each log record.
                    Dim ArrayListAction As New ArrayList
                    cmbAction.Visible = True
                    cmbAction.DataSource = Nothing
                    cmbAction.DataTextField = Nothing
                    ArrayListAction.Add("New")
                    ArrayListAction.Add("Modify")
                    ArrayListAction.Add("Delete")
                    ArrayListAction.Add("Bill")
                    ArrayListAction.Add("Reverse")
                    ArrayListAction.Add("Started")
                    ArrayListAction.Add("Stopped")
                    cmbAction.DataSource = ArrayListAction
                    cmbAction.DataBind()
            End Select
            fp_PopulateGrid()

        Catch ex As Exception

        End Try
    End Sub


    Private Sub fp_ImplementSecurity()
    End Sub

    Private Sub fp_SetControlSizes()
        cmbViewBy.Style.Add("width", "120px")
        cmbAction.Style.Add("width", "185px")

    End Sub
    ''' <summary>
    ''' Runs on every request before any control event handler. Those handlers call fp_PopulateGrid
    ''' again after this, so a changed filter is applied on the second bind.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The session must carry its own session ID under "ID". Otherwise the page writes an
        ' expiry message and Response.End stops all further processing.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' LogTable is an instance field, so it is rebuilt on each request before any read fills
        ' it.
        fp_MakeLogDataTables()

        ' Runs on postbacks as well as on the first load, so a non-supervisor is stopped on every
        ' request.
        fp_SetLogViewerSecurity()
        If Not IsPostBack Then

            ' The date dropdowns are set up and defaulted to today only on the first load.
            ' Postbacks keep what the user picked through view state.
            mdlGProc.gp_SetDDmonthDDdayLocation(ddFromMonth, ddFromDay)
            mdlGProc.gp_SetDDmonthDDdayLocation(ddToMonth, ddToDay)


            fp_SetDateToToday(ddFromMonth, ddFromDay, ddFromYear)
            fp_SetDateToToday(ddToMonth, ddToDay, ddToYear)

            ' Runs after the dates are set to today, so saved settings, when present, overwrite
            ' those defaults.
            fp_getLastSettings()
            fs_MaxRecords = CInt(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, ""))
        End If

        ' Restores the sort column and direction that gridLogviewer_SortCommand stored, since the
        ' fields reset to their defaults on each request.
        If ViewState("sortfield") IsNot Nothing Then sortfield = CStr(ViewState("sortfield"))
        If ViewState("toggle") IsNot Nothing Then toggle = CBool(ViewState("toggle"))

        fp_PopulateGrid()
    End Sub

    ''' <summary>
    ''' Wires client-side date checks and button image swaps. Page_Load does not call it; it runs
    ''' from PreRender on every request.
    ''' </summary>
    Private Sub fp_AddControlAttributes()

        ' Each of the three date parts of a range calls the same script with the ids of all three
        ' parts, so any change re-checks the whole date.
        ddFromDay.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
        ddFromMonth.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
        ddFromYear.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")


        ddToDay.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
        ddToMonth.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
        ddToYear.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/refresh.gif')")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/settings/more/log_viewer.htm',false)")

    End Sub

    ''' <summary>
    ''' Only a user ID of SUPERVISOR, compared after trimming and upper-casing, may view the page.
    ''' Everyone else gets a message, and Response.End stops the request.
    ''' </summary>
    Private Sub fp_SetLogViewerSecurity()
        If Session("gs_UserID").ToString.ToUpper.Trim <> "SUPERVISOR" Then
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
    End Sub

    ''' <summary>
    ''' Restores the filters saved by fp_SaveSetings. The whole block runs only when "LogViewBy" is
    ''' in session, and any conversion or selection error is silently ignored, leaving the defaults
    ''' in place.
    ''' </summary>
    Private Sub fp_getLastSettings()
        Try
            If Not (Session("LogViewBy") Is Nothing) Then
                Dim ldDateFrom, ldDateTo As Date

                cmbViewBy.SelectedIndex = CInt(Session("LogViewBy"))
                cmbAction.SelectedIndex = CInt(Session("LogAction"))
                cmbPeriod.SelectedIndex = CInt(Session("LogPeriod"))
                ldDateFrom = CDate(Session("LogDateFrom"))
                ldDateTo = CDate(Session("LogDateTo"))
                ' ddRows is restored before fp_FillList, which ends by calling fp_PopulateGrid, so
                ' that bind uses the saved page size.
                ddRows.SelectedValue = Session("LogddRows")

                ddFromDay.SelectedValue = ldDateFrom.Day
                ddFromMonth.SelectedValue = ldDateFrom.Month
                ddFromYear.SelectedValue = ldDateFrom.Year

                ddToDay.SelectedValue = ldDateTo.Day
                ddToMonth.SelectedValue = ldDateTo.Month
                ddToYear.SelectedValue = ldDateTo.Year

                ' The view-by index must already be set here, because fp_ToggleLabels and
                ' fp_FillList both branch on it.
                fp_ToggleLabels()
                fp_FillList()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the filter state under the same session keys fp_getLastSettings reads. The dates are
    ''' stored as strings built by gf_ConvertDateToString and are later parsed back with CDate.
    ''' </summary>
    Private Sub fp_SaveSetings()
        Try
            With Session
                .Item("LogViewBy") = cmbViewBy.SelectedIndex
                .Item("LogAction") = cmbAction.SelectedIndex
                .Item("LogPeriod") = cmbPeriod.SelectedIndex
                .Item("LogDateFrom") = mdlGProc.gf_ConvertDateToString(ddFromDay.SelectedValue, ddFromMonth.SelectedValue, ddFromYear.SelectedValue)
                .Item("LogDateTo") = mdlGProc.gf_ConvertDateToString(ddToDay.SelectedValue, ddToMonth.SelectedValue, ddToYear.SelectedValue)
                .Item("LogddRows") = ddRows.SelectedValue
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the log file path, reads one or more monthly files into one string, splits it into
    ''' fields and adds the records that pass the view-by filter to LogTable. Leaving early because
    ''' of a missing file or empty text leaves LogTable empty, which fp_PopulateGrid shows as the
    ''' status label.
    ''' </summary>
    Private Sub lp_ReadFromFile()

        LogTable.Clear()

        Dim dataObject, ldTempStream, ldTemp1Stream As Object
        dataObject = ""

        ' The log folder comes from the "LogPath" application setting. It falls back to the
        ' application's physical folder when the setting is blank or the folder does not exist,
        ' and a trailing backslash is added so the file name can be appended directly.
        Dim lS_LogPath As String = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "LogPath", HttpContext.Current.Session("gs_SettingPath"))
        If lS_LogPath.Trim = "" Then lS_LogPath = HttpContext.Current.Request.PhysicalApplicationPath

        If Not Directory.Exists(lS_LogPath) Then lS_LogPath = HttpContext.Current.Request.PhysicalApplicationPath
        If Not lS_LogPath.EndsWith("\") Then
            lS_LogPath = lS_LogPath & "\"
        End If

        Dim lS_DBName As String
        ' For the JET provider the file name part of the database path is used (Dir returns only
        ' the name of an existing file). Other providers use the initial catalog name.
        If UCase(Session("gs_DataProvider")) = "JET" Then
            lS_DBName = Session("DBName")
            lS_DBName = Dir(lS_DBName)
        Else
            lS_DBName = Session("gs_InitialCatalog")
        End If

        Dim lS_DirFilename As String
        Dim ld_LogFile As StreamReader
        Dim month2013 As Integer

        Try
            ' Month, Week and Day periods read only the from-month's file. Its name is the log
            ' folder, the database name, a fixed infix, the month text and the from-year text.
            If Trim(cmbPeriod.Text) = "Month" Or Trim(cmbPeriod.Text) = "Week" Or Trim(cmbPeriod.Text) = "Day" Then
                lS_DirFilename = lS_LogPath & lS_DBName & "_Log_BQ2008_" & ddFromMonth.Text & ddFromYear.Text & ".txt"
                If File.Exists(lS_DirFilename) = False Then
                    Exit Sub
                End If
                ld_LogFile = New StreamReader(lS_DirFilename, System.Text.Encoding.Default)
                dataObject = ld_LogFile.ReadToEnd()
            ElseIf Trim(cmbPeriod.Text) = "Custom" Then
                ' Custom reads every month file from the from-month to the to-month, always with
                ' the from-year in the name. For example, months 3 to 5 with year 2024 look for
                ' the names ending "32024", "42024" and "52024", and missing months are skipped.
                month2013 = ddFromMonth.Text
                For monthIndex As Integer = month2013 To CInt(ddToMonth.Text)
                    lS_DirFilename = lS_LogPath & lS_DBName & "_Log_BQ2008_" & monthIndex.ToString & ddFromYear.Text & ".txt"
                    If File.Exists(lS_DirFilename) = True Then
                        ld_LogFile = New StreamReader(lS_DirFilename, System.Text.Encoding.Default)
                        dataObject = dataObject & ld_LogFile.ReadToEnd()
                        ld_LogFile.Close()
                    End If
                Next

                If dataObject.Trim = "" Then Exit Sub
            Else
                ' Any other period, such as Year, joins all twelve monthly files of the from-year.
                For month2013 = 1 To 12
                    lS_DirFilename = lS_LogPath & lS_DBName & "_Log_BQ2008_" & month2013 & ddFromYear.Text & ".txt"
                    If File.Exists(lS_DirFilename) = True Then
                        ld_LogFile = New StreamReader(lS_DirFilename, System.Text.Encoding.Default)
                        dataObject = dataObject & ld_LogFile.ReadToEnd()
                        ld_LogFile.Close()
                    End If
                Next

                If dataObject.Trim = "" Then Exit Sub

            End If

            ld_LogFile.Close()

            If dataObject.Trim <> "" Then
                ldTempStream = dataObject
                ldTemp1Stream = ldTempStream
                Dim LogArray As Object()

                If ldTemp1Stream.Trim <> "" Then
                    ' The file text is split on the three-character delimiter. Each record is five
                    ' fields in a row: date, user, module, action and entry ID.
                    LogArray = Split(ldTemp1Stream, "~ö~")
                End If

                ' Branches on the view-by list's selected value, compared with 0 to 3, and sets
                ' the same column visibility as fp_ToggleLabels.
                Select Case cmbViewBy.Text.Trim
                    Case 0       'All
                        ' Steps five fields at a time up to UBound - 1. With text that ends in the
                        ' delimiter, two records give 11 pieces (UBound 10), so i takes the values
                        ' 0 and 5.
                        For i As Integer = 0 To Microsoft.VisualBasic.UBound(LogArray) - 1 Step 5
                            lp_AddToLogView(LogArray, i)
                        Next
                        gridLogviewer.Columns(4).Visible = True
                        gridLogviewer.Columns(2).Visible = True
                        gridLogviewer.Columns(3).Visible = True
                    Case 1       'User
                        For i As Integer = 0 To Microsoft.VisualBasic.UBound(LogArray) - 1 Step 5
                            If LogArray(i + 1).Trim = cmbAction.Text.Trim Then
                                lp_AddToLogView(LogArray, i)
                            End If
                        Next
                        gridLogviewer.Columns(4).Visible = True
                        gridLogviewer.Columns(2).Visible = False
                        gridLogviewer.Columns(3).Visible = True
                    Case 2       'Module
                        If cmbAction.Text.Trim <> "" Then
                            For i As Integer = 0 To Microsoft.VisualBasic.UBound(LogArray) - 1 Step 5
                                ' The chosen display label is mapped back to the module name
                                ' stored in the file before comparing with the third field. Each
                                ' record is filtered while its module field still holds the file's
                                ' own text, before lp_addToDataTable rewrites it.
                                Dim lS_Temp As String = lf_getCustomName()

                                If LogArray(i + 2).Trim = lS_Temp Then
                                    lp_AddToLogView(LogArray, i)
                                End If
                            Next
                        End If
                        gridLogviewer.Columns(4).Visible = True
                        gridLogviewer.Columns(2).Visible = True
                        gridLogviewer.Columns(3).Visible = False
                    Case 3       'Action
                        For i As Integer = 0 To Microsoft.VisualBasic.UBound(LogArray) - 1 Step 5
                            If LogArray(i + 3).Trim = cmbAction.Text.Trim Then
                                lp_AddToLogView(LogArray, i)
                            End If
                        Next
                        gridLogviewer.Columns(4).Visible = False
                        gridLogviewer.Columns(2).Visible = True
                        gridLogviewer.Columns(3).Visible = True
                End Select
            End If
        Catch ex As Exception
            ' Clears any rows added before the failure so nothing partial is bound, then rethrows
            ' to fp_PopulateGrid's handler.
            LogTable.Clear()
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Selects today's month, day and year in the three given dropdowns. This assumes their item
    ''' values are the plain numbers of those parts.
    ''' </summary>
    Private Sub fp_SetDateToToday(ByVal ddMM As DropDownList, ByVal ddDD As DropDownList, ByVal ddYY As DropDownList)
        ddMM.SelectedValue = DateTime.Today.Month
        ddDD.SelectedValue = DateTime.Today.Day
        ddYY.SelectedValue = DateTime.Today.Year
    End Sub


    ''' <summary>
    ''' Applies the period filter to one record, starting at index I, and passes matching records to
    ''' lp_addToDataTable. The from and to bounds are rebuilt from the dropdowns on every call.
    ''' </summary>
    Private Sub lp_AddToLogView(ByRef MyDataArray As Object, ByRef I As Integer)

        Dim ldCompareTo As Date = CDate(gf_ConvertDateToString(ddToDay.Text, ddToMonth.Text, ddToYear.Text))
        Dim ldCompareFrom As Date = CDate(gf_ConvertDateToString(ddFromDay.Text, ddFromMonth.Text, ddFromYear.Text))

        Dim ldDate As String = MyDataArray(I)


        Dim dateSep As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator

        Dim lS_ShortDateFormat As String = "d" & dateSep & "MM" & dateSep & "yyyy"
        Dim lS_ShortDateFormat1 As String = "dd" & dateSep & "MM" & dateSep & "yyyy"
        Dim lS_ShortDateFormat2 As String = "d" & dateSep & "M" & dateSep & "yyyy"
        ' A date that does not parse in the current culture has its first two parts swapped and
        ' written back into the array. For example, "25/12/2023" under a month-first culture
        ' becomes "12/25/2023", so later comparisons and the DateTime column can convert it.
        If Not IsDate(ldDate) Then
            Dim lA_dateTemp As String()
            lA_dateTemp = ldDate.Split(dateSep)
            Dim lS_Temp As String
            lS_Temp = lA_dateTemp(0)
            lA_dateTemp(0) = lA_dateTemp(1)
            lA_dateTemp(1) = lS_Temp
            ldDate = Join(lA_dateTemp, dateSep)
            MyDataArray(I) = ldDate
        End If

        ' Month needs no check because only the from-month's file was read. The other periods
        ' compare the record's date with bounds taken from the dropdowns.
        Select Case cmbPeriod.Text.Trim
            Case "Month"
                lp_addToDataTable(MyDataArray, I)
            Case "Week"
                ' Recomputes weekdayStart and weekdayEnd for the from-date, then keeps records
                ' whose date falls within that week, both ends included.
                lp_weekSettings()
                If MyDataArray(I) >= weekdayStart And MyDataArray(I) <= weekdayEnd Then
                    lp_addToDataTable(MyDataArray, I)
                End If
            Case "Day"
                Dim ldDate2 As Date
                ldDate2 = MyDataArray(I).Trim
                ' Day keeps only records whose short date equals the from-date, so the time part
                ' of the entry is ignored.
                If ldDate2.ToShortDateString = ldCompareFrom Then
                    lp_addToDataTable(MyDataArray, I)
                End If
            Case "Custom"
                Dim ldDate2 As Date

                ldDate2 = MyDataArray(I).Trim
                ' Custom keeps records whose date lies between the from-date and the to-date, both
                ' ends included.
                If ldDate2.ToShortDateString >= ldCompareFrom And CDate(MyDataArray(I).Trim).ToShortDateString <= ldCompareTo Then
                    lp_addToDataTable(MyDataArray, I)
                End If
            Case "Year"
                ' When the culture's short date pattern puts the day first, the year's end is
                ' built as 31, 12, year. Otherwise it is built as 12, 31, year, so CDate reads it
                ' as 31 December either way.
                If (System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = lS_ShortDateFormat Or System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = lS_ShortDateFormat1 Or System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = lS_ShortDateFormat2) Then
                    If ((MyDataArray(I) >= CDate("01" & dateSep & "01" & dateSep & ddFromYear.Text)) And (MyDataArray(I) <= CDate("31" & dateSep & "12" & dateSep & ddFromYear.Text))) Then
                        lp_addToDataTable(MyDataArray, I)
                    End If
                Else
                    If ((MyDataArray(I) >= CDate("01" & dateSep & "01" & dateSep & ddFromYear.Text)) And (MyDataArray(I) <= CDate("12" & dateSep & "31" & dateSep & ddFromYear.Text))) Then
                        lp_addToDataTable(MyDataArray, I)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Finds the week that holds the from-date. The "FirstDay" setting "2" starts weeks on Monday,
    ''' and any other value, or a blank one, starts them on Sunday. For a Wednesday (Weekday 4) with
    ''' a Sunday start, the start is -4+1 = -3 days and the end is 8-4-1 = +3 days, giving Sunday to
    ''' Saturday. With a Monday start it is -2 and +4, giving Monday to Sunday.
    ''' </summary>
    Private Sub lp_weekSettings()
        Dim nbrOfDays As Integer = 1
        Dim lS_startDayOfWeek As String = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "FirstDay", Session("gs_SettingPath"))
        Dim ldCompareFrom As Date = CDate(gf_ConvertDateToString(ddFromDay.Text, ddFromMonth.Text, ddFromYear.Text))
        Dim lS_startDayOfWeek1 As String
        If Trim(lS_startDayOfWeek) = "" Then
            lS_startDayOfWeek1 = "1"
        Else
            lS_startDayOfWeek1 = lS_startDayOfWeek
        End If

        Select Case lS_startDayOfWeek1
            Case "2" 'Monday set as the starting day of the week
                nbrOfDays = 2
            Case Else     'Sunday set as the starting day of the week
                nbrOfDays = 1
        End Select
        ' With a Monday start and a Sunday from-date (Weekday 1), this gives +1 and the end gives
        ' +7, so that week runs from the following Monday to the following Sunday.
        weekdayStart = DateAdd("d", 0 - Weekday(ldCompareFrom, FirstDayOfWeek.Sunday) + nbrOfDays, ldCompareFrom)
        Select Case lS_startDayOfWeek1
            Case "2" 'Monday set as the starting day of the week
                nbrOfDays = 0
            Case Else     'Sunday set as the starting day of the week
                nbrOfDays = 1
        End Select
        weekdayEnd = DateAdd(DateInterval.Day, 8 - Weekday(ldCompareFrom, FirstDayOfWeek.Sunday) - nbrOfDays, ldCompareFrom)
    End Sub


    ''' <summary>
    ''' Copies one five-field record into a new LogTable row. The module field is first rewritten in
    ''' the array from its stored names to the session's custom display labels.
    ''' </summary>
    Private Sub lp_addToDataTable(ByRef myDataArray As Object, ByRef i As Integer)
        Dim newrow As DataRow = LogTable.NewRow()

        newrow("DateTime") = myDataArray(i + 0)
        newrow("User") = myDataArray(i + 1)
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Employee", Session("gs_Employee_CusLabels_0"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Vendor", Session("VNDRCustonLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Project", Session("gs_Project_CusLabels_0"))
        ' "Client Contact" is replaced before "Client", and "Expense Log" before "Expense", so the
        ' longer stored names are replaced whole and not partly matched by the shorter ones.
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Client Contact", Session("ClientCon_CustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Client", Session("Client_CustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Time Entry", Session("TECustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Expense Log", Session("ELCustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Budget", Session("Budget_CustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Estimate", Session("Estimate_CustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Activity", Session("Activity_CustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Expense", Session("EC_CustomLabel"))
        myDataArray(i + 2) = Replace(myDataArray(i + 2), "Company", Session("CompanyCustomLabel"))

        newrow("ModuleType") = myDataArray(i + 2)
        newrow("Action") = myDataArray(i + 3)
        newrow("EntryID") = myDataArray(i + 4)
        ' Each added row gets Status "None".
        newrow("Status") = "None"
        LogTable.Rows.Add(newrow)
    End Sub

    ''' <summary>
    ''' Maps the display label selected in cmbAction back to the module name written in the log
    ''' files, which is the reverse of the replacements in lp_addToDataTable. Checks run in order
    ''' and the first match wins. Labels ending in " Group" are matched by whether the label
    ''' contains a custom label, and text that matches nothing, such as the fixed module names, is
    ''' returned unchanged.
    ''' </summary>
    Private Function lf_getCustomName() As String
        If Session("gs_Employee_CusLabels_0") = cmbAction.Text.Trim Then
            lf_getCustomName = "Employee"
        ElseIf Session("VNDRCustonLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Vendor"
        ElseIf Session("gs_Project_CusLabels_0") = cmbAction.Text.Trim Then
            lf_getCustomName = "Project"
        ElseIf Session("Client_CustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Client"
        ElseIf Session("TECustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Time Entry"
        ElseIf Session("ELCustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Expense Log"
        ElseIf Session("Budget_CustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Budget"
        ElseIf Session("Estimate_CustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Estimate"
        ElseIf Session("Activity_CustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Activity"
        ElseIf Session("ClientCon_CustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Client Contact"
        ElseIf Session("CompanyCustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Company"
        ElseIf Session("EC_CustomLabel") = cmbAction.Text.Trim Then
            lf_getCustomName = "Expense"
        ElseIf Session("gs_Project_CusLabels_0") & " Control" = cmbAction.Text.Trim Then
            lf_getCustomName = "Project Control"
        Else
            If InStr(cmbAction.Text.Trim, " Group") <> 0 Then
                If InStr(cmbAction.Text.Trim, Session("gs_Employee_CusLabels_0")) <> 0 Then
                    lf_getCustomName = "Employee Group"
                ElseIf InStr(cmbAction.Text.Trim, Session("VNDRCustonLabel")) <> 0 Then
                    lf_getCustomName = "Vendor Group"
                ElseIf InStr(cmbAction.Text.Trim, Session("gs_Project_CusLabels_0")) <> 0 Then
                    lf_getCustomName = "Project Group"
                ElseIf InStr(cmbAction.Text.Trim, Session("Client_CustomLabel")) <> 0 Then
                    lf_getCustomName = "Client Group"
                ElseIf InStr(cmbAction.Text.Trim, Session("EC_CustomLabel")) <> 0 Then
                    lf_getCustomName = "Expense Group"
                ElseIf InStr(cmbAction.Text.Trim, Session("Activity_CustomLabel")) <> 0 Then
                    lf_getCustomName = "Activity Group"
                Else
                    lf_getCustomName = cmbAction.Text.Trim
                End If
            Else
                lf_getCustomName = cmbAction.Text.Trim
            End If
        End If
    End Function

    ''' <summary>
    ''' Defines the six LogTable columns. Their names must match those used by lp_addToDataTable, by
    ''' the default sortfield and by the grid's sort expressions. DateTime is typed as a date, so
    ''' sorting is chronological and the string dates from the file are converted when assigned.
    ''' </summary>
    Private Sub fp_MakeLogDataTables()
        LogTable = New DataTable("LOGS")
        Dim DateTime As New DataColumn("DateTime")
        Dim User As New DataColumn("User")
        Dim ModuleType As New DataColumn("ModuleType")
        Dim Action As New DataColumn("Action")
        Dim EntryID As New DataColumn("EntryID")
        Dim Status As New DataColumn("Status")

        DateTime.DataType = System.Type.GetType("System.DateTime")
        User.DataType = System.Type.GetType("System.String")
        ModuleType.DataType = System.Type.GetType("System.String")
        Action.DataType = System.Type.GetType("System.String")
        EntryID.DataType = System.Type.GetType("System.String")
        Status.DataType = System.Type.GetType("System.Object")

        LogTable.Columns.Add(DateTime)
        LogTable.Columns.Add(User)
        LogTable.Columns.Add(ModuleType)
        LogTable.Columns.Add(Action)
        LogTable.Columns.Add(EntryID)
        LogTable.Columns.Add(Status)
    End Sub
    ''' <summary>
    ''' Changing the view-by mode relabels and hides columns, refills the filter list and re-binds
    ''' the grid through fp_FillList.
    ''' </summary>
    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        fp_ToggleLabels()
        fp_FillList()
    End Sub

    Protected Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click

    End Sub

    Protected Sub DDAssignFS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAction.SelectedIndexChanged
        fp_PopulateGrid()
    End Sub

    Protected Sub gridLogviewer_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridLogviewer.DataBinding

    End Sub

    Protected Sub cmbPeriod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPeriod.SelectedIndexChanged
        fp_PopulateGrid()
    End Sub

    ''' <summary>
    ''' Moves to the clicked page, re-reads and re-binds for that page, then clears any selected row
    ''' so the selection does not carry over to a different row on the new page. Errors are ignored.
    ''' </summary>
    Protected Sub gridLogviewer_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridLogviewer.PageIndexChanged
        Try

            gridLogviewer.CurrentPageIndex = e.NewPageIndex

            fp_PopulateGrid(e.NewPageIndex)

            gridLogviewer.SelectedIndex = -1
        Catch
        End Try
    End Sub

    Protected Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        fp_PopulateGrid()
    End Sub

    ''' <summary>
    ''' Every header click flips the direction, whichever column is clicked. Starting from False,
    ''' the first click sorts ascending and the next one descending. Both values are saved to
    ''' ViewState so Page_Load can restore them on the next postback.
    ''' </summary>
    Private Sub gridLogviewer_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridLogviewer.SortCommand
        sortfield = e.SortExpression
        toggle = Not toggle
        ViewState("sortfield") = sortfield
        ViewState("toggle") = toggle
        fp_PopulateGrid()

    End Sub

    ''' <summary>
    ''' Saves the filter choices and closes the window, the same way lnkClose_Click does.
    ''' </summary>
    Protected Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_SaveSetings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(Logviewer), "MyWin", "<script language=Javascript>window.close();</script>")
    End Sub

    Protected Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        lp_DeleteRow()
    End Sub

    Private Sub lp_DeleteRow()
        If gridLogviewer.SelectedIndex = -1 Then Exit Sub

    End Sub

    ''' <summary>
    ''' Runs after all event handlers on every request, so the client-side attributes are added to
    ''' the controls just before rendering.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        fp_AddControlAttributes()
    End Sub
End Class
