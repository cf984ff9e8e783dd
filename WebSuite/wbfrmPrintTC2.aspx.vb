' Builds a printable time-record report: company header labels, a grid of TimeEntry rows and
' summary hour totals, all driven by session values set elsewhere. The first load picks the stored
' WHERE clause named by the Source query value and chooses employee/vendor or project wording. It
' queries the rows and appends a totals row, then adds optional custom-field and Start/End columns
' before binding. Sorting re-runs the same query with an ORDER BY that flips direction on repeated
' clicks. Row binding finds the Start/End columns by header text and turns raw minute values into
' clock strings.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

''' <summary>
''' The page implements IRequiresSessionState because nearly every label, filter, connection and
''' option it uses is read from or written to Session.
''' </summary>
Public Class wbfrmPrintTC2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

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
    Private headertext(20) As String
    ''' <summary>
    ''' Stays -1 until a header cell reads "Start", so row binding leaves start times alone when
    ''' that column was not added.
    ''' </summary>
    Private indexStartTime As Integer = -1
    ''' <summary>
    ''' Works like indexStartTime but for the "End" header; -1 means no stop-time column is present.
    ''' </summary>
    Private indexStopTime As Integer = -1

    ''' <summary>
    ''' All work happens only on the first request; later sorts rebuild the grid in
    ''' gridTEPrint_SortCommand.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' ViewBy is compared with the employee, project and vendor custom labels to decide which
        ' entity the report is about.
        Dim s_ViewEnt As String = Session("ViewBy")
        Dim s_lblempproj As String = Session("gs_Employee_CusLabels_0")
        Dim s_lblprojctlbl As String = Session("gs_Project_CusLabels_0")
        Dim s_VndrLbl As String = Session("VNDRCustonLabel")
        Dim s_Enterprise As String = ""

        If Not Page.IsPostBack Then
            Try
                Dim ls_ID As String = String.Empty
                Dim ls_Descr As String = String.Empty
                Dim ls_Length As String = String.Empty

                lblCoName.Text = Session("gs_CoName")
                lblAddress.Text = Session("gs_CoAddress")
                lblCity.Text = Session("gs_CoCity") & ", " & Session("gs_CoState") & " " & Session("gs_CoZip")

                If Trim(CStr(Session("gs_CoPhone") & "")) <> "" Then
                    ' CDbl turns the stored digits into a number before the mask is applied, so
                    ' 5551234567 prints as (555)-123-4567; a value with non-digit characters
                    ' throws and lands in the outer Catch.
                    lblPhone.Text = "Tel: " & Format(CDbl(Session("gs_CoPhone")), "(###)-###-####")
                End If
                If Trim(CStr(Session("gs_CoFax") & "")) <> "" Then
                    lblFax.Text = "Fax " & Format(CDbl(Session("gs_CoFax")), "(###)-###-####")
                End If

                lblPrintedOn.Text = "Printed on: " & Today()
                lblID.Text = Session("ItemID")
                Dim Source = String.Empty
                Dim Show = String.Empty
                ' Source picks which saved WHERE clause feeds the report, and Show = "Time" adds
                ' the start and stop columns.
                Source = Request.QueryString("Source")
                Show = Request.QueryString("Show")

                ' TC_Where is taken from the week view, the simple sheet or the single view. Every
                ' query below appends " AND ..." to it, so it must already hold a WHERE clause.
                If Source = "WeekView" Then
                    Session("TC_Where") = Session("TCWV_Where")
                ElseIf Source = "SimpleTE" Then
                    Session("TC_Where") = Session("TCST_Where")
                Else
                    Session("TC_Where") = Session("TCSV_Where")
                End If

                ' Employee and vendor views treat ItemID as an EmployeeID and list projects; any
                ' other ViewBy treats it as a ProjectID and lists employees.
                If s_ViewEnt = s_lblempproj Or s_ViewEnt = s_VndrLbl Then
                    ' Single quotes in the ID are doubled so the value stays inside its SQL string
                    ' literal.
                    ls_ID = "SELECT EmpFName + ' ' + EmpLName as ID FROM Employee WHERE EmployeeID='" & Replace(lblID.Text, "'", "''") & "'"
                    ls_Descr = mdlGProc.gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
                    lblID.Text = Session("ItemID") & " " & ls_Descr

                    ' The vendor view shares the employee query and only swaps the labels to the
                    ' vendor wording.
                    If s_ViewEnt = s_VndrLbl Then
                        lblEmpProj.Text = s_VndrLbl
                        lblReportTitle.Text = s_VndrLbl & " Time Records"
                    Else
                        lblEmpProj.Text = s_lblempproj
                        lblReportTitle.Text = s_lblempproj & " Time Records"
                    End If
                Else
                    lblProjName.Visible = True
                    lblProjName.Text = s_lblprojctlbl & " Name"
                    lblProjNameText.Visible = True
                    lblEmpProj.Text = s_lblprojctlbl
                    lblReportTitle.Text = s_lblprojctlbl & " Time Records"
                    ' A failed project-name lookup is ignored, so the name label just stays empty
                    ' while the rest of the report still loads.
                    Try
                        ls_ID = "SELECT ProjectName FROM Project WHERE ProjectID='" & Replace(lblID.Text, "'", "''") & "'"
                        lblProjNameText.Text = mdlGProc.gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
                    Catch
                    End Try
                End If
                ' Under the SQL provider column 9 gets an empty sort expression, which keeps it
                ' unsortable; the empty Catch covers a grid with fewer columns.
                Try
                    If Session("gs_DataProvider") = "SQL" Then
                        gridTEPrint.Columns(9).SortExpression = ""
                    End If
                Catch
                End Try
                ls_ID = Session("TC_Where") & Session("fs_OrderBy")

                ' The selected columns must match the grid's bound columns, and the custom and
                ' time fields are appended only when their columns will be added below.
                If s_ViewEnt = s_lblempproj Or s_ViewEnt = s_VndrLbl Then
                    ls_ID = "SELECT TEDate, ProjectID as ID, ProjectName, ActivityID, TEDescription," & _
                    "aHours, TEOT, TEHours, TEMemo"
                    If Session("HasCustomField1") = "True" Then
                        ls_ID &= ", TEOther1 "
                    End If
                    'Added 7/20 For Add startTime and endTime

                    If Show = "Time" Then
                        ls_ID &= ", StartTime as StartTime, StopTime as StopTime "
                    End If

                    ' No employee filter applies here, so s_Enterprise stays empty and the totals
                    ' queries later use TC_Where alone.
                    ls_ID += "  FROM TimeEntry " & Session("TC_Where") & Session("fs_OrderBy") & ";"
                    gridTEPrint.Columns(2).SortExpression = "ProjectID"
                Else
                    ' The project view returns EmployeeID under the ID alias, so the same grid
                    ' column shows employees instead of projects.
                    ls_ID = "SELECT TEDate, EmployeeID as ID,  ProjectName, ActivityID, TEDescription," & _
                    " aHours, TEOT,TEHours, TEMemo"
                    If Session("HasCustomField1") = "True" Then
                        ls_ID &= ", TEOther1 "
                    End If
                    'Added 7/20 For Add startTime and endTime

                    If Show = "Time" Then
                        ls_ID &= ", StartTime as StartTime, StopTime as StopTime "
                    End If

                    ls_ID += "  FROM TimeEntry " & Session("TC_Where")
                    ' When giTERUDNUrTEs is False the rows are limited to the signed-in user; the
                    ' filter is kept in Session so the sort handler and the totals queries reuse
                    ' it.
                    If Session("giTERUDNUrTEs") = False Then
                        Session("gs_EmpFilter") = "AND (EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
                    Else
                        Session("gs_EmpFilter") = ""
                    End If
                    ' s_Enterprise carries the employee filter into every totals query, so the
                    ' totals cover the same rows as the grid.
                    s_Enterprise = Session("gs_EmpFilter")
                    ls_ID += Session("gs_EmpFilter") & Session("fs_OrderBy") & ";"

                    gridTEPrint.Columns(2).SortExpression = "EmployeeID"

                    ' Column 7 is hidden only in the project view.
                    gridTEPrint.Columns(7).Visible = False
                End If

                Dim dt As New DataTable
                Dim cnn As OleDb.OleDbConnection = Session("cnGlobal")
                ' The query text is run through gf_GetDataTable on the shared session connection,
                ' with the MaximumRecords session setting passed in.
                dt = gf_GetDataTable(cnn, ls_ID, 0, 10, CInt(Session("MaximumRecords")), True) 'Retrieve a Datatable here with appropriate script calls to sp

                'TOTAL Column....
                'put value in first cell of new row containing total of all hours.
                ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                    Session("TC_Where") & s_Enterprise & ";"
                ' The overall aHours sum decides everything that follows: an empty result means no
                ' totals row is added and the breakdown labels keep their markup values.
                ls_Descr = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
                If ls_Descr <> "" Then
                    ' Rounds to the session's decimal count, so 37.5 with No_Decimals = 2 shows as
                    ' 37.50.
                    ls_Descr = FormatNumber(ls_Descr, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    ' The totals row only fills aHours and TEHours; its other columns stay null,
                    ' and it is added after the data rows so it binds last.
                    Dim r As DataRow = dt.NewRow
                    r.Item("aHours") = ls_Descr

                    ls_ID = "SELECT SUM(TimeEntry.TEHours) FROM TimeEntry " & _
                           Session("TC_Where") & s_Enterprise & ";"
                    ls_Length = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))

                    If ls_Length <> "" Then
                        r.Item("TEHours") = ls_Length
                    End If

                    dt.Rows.Add(r)
                    lblTotalHrs.Text = ls_Descr

                    'OT REGULAR HOURS
                    ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                                Session("TC_Where") & " AND (TEOT <> 0) " & s_Enterprise & ";"
                    ' Each breakdown sum repeats the base filter plus one flag test on TEOT or
                    ' TEBill; an empty sum is shown as 0 rather than being skipped.
                    ls_Descr = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
                    If ls_Descr = "" Then ls_Descr = "0"
                    ls_Descr = FormatNumber(ls_Descr, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    lblOTHrs.Text = ls_Descr

                    'REGULAR HOURS
                    ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                               Session("TC_Where") & " AND (TEOT = 0) " & s_Enterprise & ";"
                    ls_Descr = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
                    If ls_Descr = "" Then ls_Descr = "0"
                    ls_Descr = FormatNumber(ls_Descr, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    lblRegHrs.Text = ls_Descr

                    'BILLABLE HOURS
                    ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                               Session("TC_Where") & " AND (TEBill <> 0) " & s_Enterprise & ";"
                    ls_Descr = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
                    If ls_Descr = "" Then ls_Descr = "0"
                    ls_Descr = FormatNumber(ls_Descr, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    lblBHours.Text = ls_Descr

                    'NON BILLABLE HOURS
                    ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                               Session("TC_Where") & " AND (TEBill = 0) " & s_Enterprise & ";"
                    ls_Descr = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
                    If ls_Descr = "" Then ls_Descr = "0"
                    ls_Descr = FormatNumber(ls_Descr, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    lblNBHours.Text = ls_Descr
                End If


                ' Dynamic columns are appended after the designer columns, so fixed indexes such
                ' as 2, 7 and 9 still point at the same columns.
                If Session("HasCustomField1") = "True" Then
                    Dim Col1 As New BoundColumn
                    Col1.HeaderText = Session("LabelCustomField1")
                    Col1.DataField = "TEOther1"
                    Col1.Visible = True
                    gridTEPrint.Columns.Add(Col1)
                End If
                'Added 07/20
                If Show = "Time" Then fp_AddTimeColumns()
                ' Binding fires gridTEPrint_ItemDataBound for the header and each row, which
                ' formats the time and column-9 cells.
                gridTEPrint.DataSource = dt

                gridTEPrint.DataBind()
            Catch ex As Exception
                ' Any failure above, such as a bad phone value or a missing session entry, is
                ' written to the response instead of the report.
                Response.Write("An error occured while intializing report. Error: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with the chosen sort and recomputes the totals; unlike the first load it
    ''' does not refresh the billable and non-billable labels.
    ''' </summary>
    Private Sub gridTEPrint_SortCommand(ByVal source As Object, _
     ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
     Handles gridTEPrint.SortCommand
        Dim ls_ID As String = String.Empty
        Dim ls_Length As String = String.Empty
        Dim s_ViewEnt As String = Session("ViewBy")
        Dim s_lblempproj As String = Session("gs_Employee_CusLabels_0")
        Dim s_lblprojctlbl As String = Session("gs_Project_CusLabels_0")
        Dim s_VndrLbl As String = Session("VNDRCustonLabel")
        Dim Show As String = Request.QueryString("Show")
        Dim s_Enterprise As String = ""

        Dim SortString As String = String.Empty

        SortString = e.SortExpression.ToString
        ' ID is the alias for whichever key the current view selects, so it is mapped back to
        ' ProjectID or EmployeeID before being used in ORDER BY.
        If SortString = "ID" Then
            If s_ViewEnt = s_lblempproj Or s_ViewEnt = s_VndrLbl Then
                SortString = "ProjectID"
            Else
                SortString = "EmployeeID"
            End If
        End If

        ' The sort text goes straight into ORDER BY, so only the two key columns or a non-empty
        ' sort expression already on a grid column is accepted; anything else ends the handler
        ' with the grid unchanged.
        If Not IsGridSortExpression(SortString) Then
            Exit Sub
        End If

        Try
            If Session("gs_DataProvider") = "SQL" Then
                gridTEPrint.Columns(9).SortExpression = ""
            End If
        Catch
        End Try
        Dim SortSequ As String
        ' Clicking the same field again flips the direction: TEDate gives "TEDate ASC", a second
        ' click "TEDate DESC", a third "TEDate ASC"; a new field always starts ascending.
        If Session("fs_LastSortField") = SortString Then
            If Session("fs_LastSortOrder") = "ASC" Then
                SortSequ = SortString & " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                SortSequ = SortString & " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If
        Else
            SortSequ = SortString & " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If

        ' The field is stored after the direction is chosen so the next click can compare against
        ' it.
        Session("fs_LastSortField") = SortString

        ' The column lists mirror Page_Load so the rebound data fits the same grid columns.
        If s_ViewEnt = s_lblempproj Or s_ViewEnt = s_VndrLbl Then
            ls_ID = "SELECT TEDate, ProjectID as ID, ProjectName, ActivityID, TEDescription," & _
            "aHours, TEOT, TEHours, TEMemo"
            'Added 7/8/
            If Session("HasCustomField1") = "True" Then
                ls_ID &= ", TEOther1 "
            End If
            If Show = "Time" Then
                ls_ID &= ", StartTime as StartTime, StopTime as StopTime "
            End If
            ls_ID += "  FROM TimeEntry " & Session("TC_Where") & _
                " ORDER BY " & SortSequ & ";"
            gridTEPrint.Columns(2).SortExpression = "ProjectID"
        Else
            ls_ID = "SELECT TEDate, EmployeeID as ID,  ProjectName, ActivityID, TEDescription," & _
            " aHours, TEOT,TEHours, TEMemo"
            If Session("HasCustomField1") = "True" Then
                ls_ID &= ", TEOther1 "
            End If

            ' The user filter is worked out again here rather than reusing the earlier value, so a
            ' changed giTERUDNUrTEs setting takes effect on sort.
            If Session("giTERUDNUrTEs") = False Then
                Session("gs_EmpFilter") = " AND (EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
            Else
                Session("gs_EmpFilter") = ""
            End If
            s_Enterprise = Session("gs_EmpFilter")
            If Show = "Time" Then
                ls_ID &= ", StartTime as StartTime, StopTime as StopTime "
            End If
            ' The ORDER BY from the click replaces the fs_OrderBy suffix used on first load.
            ls_ID += "  FROM TimeEntry " & Session("TC_Where") & s_Enterprise & _
                            " ORDER BY " & SortSequ & ";"

            gridTEPrint.Columns(2).SortExpression = "EmployeeID"
            gridTEPrint.Columns(7).Visible = False
        End If

        Dim dt As New DataTable
        Dim cnn As OleDb.OleDbConnection = Session("cnGlobal")
        ' An empty aHours sum again skips the totals row and leaves the labels as they were.
        dt = gf_GetDataTable(cnn, ls_ID, 0, 10, CInt(Session("MaximumRecords")), True) 'Retrieve a Datatable here with appropriate script calls to sp
        'TOTAL Column....
        'put value in first cell of new row containing total of all hours.
        ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
            Session("TC_Where") & s_Enterprise & ";"
        ls_Length = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
        ' Only the total, overtime and regular labels are refreshed here.
        If ls_Length <> "" Then
            ls_Length = FormatNumber(ls_Length, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Dim r As DataRow = dt.NewRow
            r.Item("aHours") = ls_Length
            ls_ID = "SELECT SUM(TimeEntry.TEHours) FROM TimeEntry " & _
                   Session("TC_Where") & s_Enterprise & ";"
            Dim ls_TEHours As String = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
            If ls_TEHours <> "" Then
                r.Item("TEHours") = ls_TEHours
            End If
            dt.Rows.Add(r)
            lblTotalHrs.Text = ls_Length


            'OT REGULAR HOURS
            ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                        Session("TC_Where") & s_Enterprise & " AND (TEOT <> 0);"
            ' Here the employee filter sits before the TEOT test, where Page_Load places it after;
            ' both give the same AND-joined conditions.
            ls_Length = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
            If ls_Length = "" Then ls_Length = "0"
            ls_Length = FormatNumber(ls_Length, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            lblOTHrs.Text = ls_Length

            'REGULAR HOURS
            ls_ID = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                       Session("TC_Where") & s_Enterprise & " AND (TEOT = 0);"
            ls_Length = gf_ExecuteQueryScalar(ls_ID, Session("cnGlobal"))
            If ls_Length = "" Then ls_Length = "0"
            ls_Length = FormatNumber(ls_Length, CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            lblRegHrs.Text = ls_Length

        End If

        ' Columns added in code are put back before binding, so the custom and time fields have
        ' grid columns to appear in.
        If Session("HasCustomField1") = "True" Then
            Dim Col As New BoundColumn
            Col.HeaderText = Session("LabelCustomField1")
            Col.DataField = "TEOther1"
            Col.Visible = True
            gridTEPrint.Columns.Add(Col)
        End If
        If Show = "Time" Then fp_AddTimeColumns()

        gridTEPrint.DataSource = dt

        gridTEPrint.DataBind()
    End Sub

    ''' <summary>
    ''' Adds Start and End bound columns, each 50 pixels wide; their header texts are what
    ''' gridTEPrint_ItemDataBound searches for, so renaming them breaks the time formatting.
    ''' </summary>
    Private Sub fp_AddTimeColumns()
        Dim Col2 As New BoundColumn
        Dim Col3 As New BoundColumn
        Col2.HeaderText = "Start"
        Col2.DataField = "StartTime"
        Col2.ItemStyle.Width = Unit.Pixel(50)

        Col2.Visible = True
        gridTEPrint.Columns.Add(Col2)
        Col3.HeaderText = "End"
        Col3.DataField = "StopTime"
        Col3.ItemStyle.Width = Unit.Pixel(50)
        Col3.Visible = True
        gridTEPrint.Columns.Add(Col3)
    End Sub

    ''' <summary>
    ''' Returns True for ProjectID or EmployeeID, or when any grid column's non-empty sort
    ''' expression equals expr ignoring case.
    ''' </summary>
    Private Function IsGridSortExpression(ByVal expr As String) As Boolean
        If expr = "ProjectID" Or expr = "EmployeeID" Then Return True
        For Each col As DataGridColumn In gridTEPrint.Columns
            If col.SortExpression <> "" AndAlso String.Equals(col.SortExpression, expr, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' The header row is bound before the item rows, so the Start/End indexes are known by the time
    ''' data rows are formatted.
    ''' </summary>
    Private Sub gridTEPrint_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridTEPrint.ItemDataBound

        If e.Item.ItemType = ListItemType.Header Then

            ' The header's cell count sets how many cells are checked; the match ignores case.
            Dim cellCount As Integer = e.Item.Controls.Count
            For index As Integer = 0 To cellCount - 1
                If e.Item.Cells(index).Text.ToLower = "start" Then
                    indexStartTime = index
                End If
                If e.Item.Cells(index).Text.ToLower = "end" Then
                    indexStopTime = index
                End If
            Next
        End If


        ' Only data rows are changed; header, footer and other row types pass through untouched.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            ' The text in column 9 is replaced with the result of CRTF2Text.
            e.Item.Cells(9).Text = CRTF2Text(e.Item.Cells(9).Text)

            ' A null start value is passed in as 0.0, which ConvertToTimeFormat turns into 12:00
            ' AM.
            If indexStartTime <> -1 Then
                e.Item.Cells(indexStartTime).Text = ConvertToTimeFormat(IIf(IsDBNull(e.Item.DataItem("StartTime")), 0.0, e.Item.DataItem("StartTime")))

            End If
            If indexStopTime <> -1 Then
                e.Item.Cells(indexStopTime).Text = ConvertToTimeFormat(IIf(IsDBNull(e.Item.DataItem("StopTime")), 0.0, e.Item.DataItem("StopTime")))

            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the value as minutes after midnight and returns a zero-padded 12-hour clock string, or
    ''' an empty string once the hour is past 23 or below zero.
    ''' </summary>
    Public Function ConvertToTimeFormat(ByVal TimeStr As Double) As String
        Dim strHour As Short, strMinute As Short
        ' Integer division gives whole hours: 810 \ 60 = 13, and the remainder step leaves 810 -
        ' 780 = 30 minutes.
        strHour = TimeStr \ 60
        strMinute = TimeStr - (strHour * 60)
        ' Hour 0 prints as 12 AM, 1 to 11 stay AM, 12 is PM, and 13 to 23 drop 12 hours, so 810
        ' becomes 01:30 PM.
        If strHour = 0 Then
            ConvertToTimeFormat = Format(CInt(12), "00") & ":" & Format(CInt(strMinute), "00") & " AM"
        ElseIf strHour >= 1 And strHour < 12 Then
            ConvertToTimeFormat = Format(CInt(strHour), "00") & ":" & Format(CInt(strMinute), "00") & " AM"
        ElseIf strHour = 12 Then
            ConvertToTimeFormat = Format(CInt(strHour), "00") & ":" & Format(CInt(strMinute), "00") & " PM"
        ElseIf strHour > 12 And strHour <= 23 Then
            ConvertToTimeFormat = Format(CInt(strHour - 12), "00") & ":" & Format(CInt(strMinute), "00") & " PM"
        Else
            ConvertToTimeFormat = String.Empty

        End If

    End Function
    '----- 7/20
    Public Function GetTime(ByVal stime As String) As Object

        ' Reads the string as decimal hours whose fraction is hundredths of an hour, for example
        ' 13.5 is 13 hours and 50 hundredths.
        Dim dtime As Double = CDbl(stime)
        Dim hh As Short = CType(Math.Floor(dtime), Short)
        ' Assigning to a Short rounds the product, so a fraction of 0.5 becomes 50.
        Dim mm As Short = (dtime - hh) * 100

        Dim AM_PM As String = "AM"
        ' Hours above 12 move to PM by subtracting 12, 12 stays as PM, and 0 shows as 12 AM.
        If hh > 12 Then
            hh -= 12
            AM_PM = "PM"
        ElseIf hh = 12 Then
            AM_PM = "PM"
        ElseIf hh = 0 Then
            hh = 12
        End If

        ' Hundredths of an hour become minutes, so 50 becomes 30 and 13.5 ends up as "1:30 PM".
        mm = CInt(0.6 * mm)
        Dim format_mm As String
        If mm < 10 Then
            format_mm = "0" & mm.ToString
        Else
            format_mm = mm.ToString
        End If

        ' Only the minutes are padded to two digits; the hour has no leading zero, unlike
        ' ConvertToTimeFormat.
        Dim timeString As String = hh.ToString & ":" & format_mm & " " & AM_PM
        Dim Ret As Object = timeString
        Return Ret

    End Function


End Class
