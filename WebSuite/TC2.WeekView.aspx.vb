' Builds a week view of time entries, handles clicks on its day cells, moves the shown week and
' sends the shown entries on to the submit page. fp_FillWeekView turns a table of entries into one
' grid row per run of the same key. Each row holds a TEID, activity and hours group for each of
' seven days, with row and column totals. The TEID columns (2, 6 … 26) are what the click handler
' and fp_SubmitAll read back. The ddDay, ddMonth and ddYear dropdowns hold the anchor date, which
' week navigation shifts and the click handler turns into the clicked day. Session carries the
' highlighted cell between postbacks and carries the submit list to SubmitForm.aspx.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.Data
Partial Public Class TC2
    Inherits System.Web.UI.Page

#Region "  Code Behind "
#Region "  Submit - All "

    ''' <summary>
    ''' Gathers the TEID of every filled day cell in the grid and stores them, with the filter
    ''' checkbox state, in session before redirecting to SubmitForm.aspx. With no grid rows or no
    ''' filled cells it stays on the page.
    ''' </summary>
    Private Sub fp_SubmitAll()

        MaintainScrollPositionOnPostBack = False

        If gridTE.Items.Count = 0 Then
            Exit Sub
        End If

        ' Clearing both keys first means an early exit below leaves no submit list from an earlier
        ' visit in session.
        Session("SubmitTEIDs") = Nothing
        Session("SubmitFilterOn") = Nothing

        Dim i As Integer = 0
        Dim lintCount As Short
        ' Capacity is seven day cells per grid row, the most TEIDs there can be; e.g. 3 rows give
        ' indexes 0 to 20.
        Dim lradSelCount As Integer = gridTE.Items.Count * 7 - 1
        Dim lintArray(lradSelCount) As String
        Dim lstrTEID As String
        Dim lintCol As Short
        Dim lintRow As Short
        Dim lstrArr() As String
        For lintRow = 0 To gridTE.Items.Count - 1 Step 1
            ' Steps 2, 6, 10 … 26 are the TEID columns of days 1 to 7, four grid columns per day.
            For lintCol = 2 To 26 Step 4
                'TEID - Key Link Col
                lstrTEID = gridTE.Items(lintRow).Cells(lintCol).Text

                ' An empty DataGrid cell renders as "&nbsp;", meaning there is no entry on that
                ' day.
                If lstrTEID <> "&nbsp;" Then
                    lintArray(lintCount) = lstrTEID
                    lintCount += 1
                End If
            Next
        Next

        ' Redim Preserve the Array
        ReDim Preserve lintArray(lintCount - 1)

        ' The ReDim above trims the array to the filled count; with none filled it becomes
        ' lintArray(-1), a zero-length array, which this check catches.
        If lintArray.Length < 1 Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TC2), "Alert Message", "<script language=Javascript> alert('None of the time records have been selected.'); </script>")
            Exit Sub
        End If

        ' TEIDs are stored in grid order: row by row, and day 1 to 7 within a row.
        Session.Add("SubmitTEIDs", lintArray)
        Session.Add("SubmitFilterOn", chkFilters.Checked)
        'set session as from tcsv and other modules for pagesource button, if it come from tcsv1 then set Ttrue and befalse to tcsv2, tcsv3 and tcwv1,tcwv2,tcwv3. then direct him to submit form
        Session.Item("FROM_TCSV1") = False
        Session.Item("FROM_EL1") = False
        Session.Item("FROM_TCWV1") = False
        Session.Item("FROM_TCSV3") = False
        Session.Item("FROM_EL3") = False
        Session.Item("FROM_TCWV3") = False
        Session.Item("FROM_TCSV2") = False
        Session.Item("FROM_EL2") = False
        ' Only this page's week-view flag is True; the other source flags are cleared so the
        ' submit page sees a single source.
        Session.Item("FROM_TCWV2") = True
        ' Display settings are saved before Response.Redirect, which ends the request.
        fp_SaveDisplaySettings()
        Response.Redirect("SubmitForm.aspx")
    End Sub

    ''' <summary>
    ''' The link and the image button run the same submit.
    ''' </summary>
    Private Sub lnkSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        fp_SubmitAll()
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        fp_SubmitAll()
    End Sub

    ''' <summary>
    ''' Pivots dt (one entry per row with ProjectID or EmployeeID, TEDate, TEID, ActivityID and
    ''' aHours) into tdtblData and binds it to gridTE. li_WVViewBy picks the grouping key: 1 uses
    ''' EmployeeID, and 0 and 2 use ProjectID. fv_TempDateFrom is the first day shown. Rows are
    ''' grouped by comparing each one with the row before, so dt needs to come sorted by key, then
    ''' date.
    ''' </summary>
    Private Sub fp_FillWeekView(ByRef dt As Data.DataTable, ByVal li_WVViewBy As Short, ByVal fv_TempDateFrom As Date)

        ' Null or empty input hides the grid and shows the message box instead, without rebinding
        ' the grid.
        If dt Is Nothing Then
            gridTE.Visible = False
            txtMsg.Visible = True
            Exit Sub
        ElseIf dt.Rows.Count = 0 Then
            gridTE.Visible = False
            txtMsg.Visible = True
            Exit Sub
        Else
            gridTE.Visible = True
            txtMsg.Visible = False
        End If

        Dim lstrCurProject As String = String.Empty
        Dim lstrTempProject As String = String.Empty

        Dim lblnNewPrj As Boolean = True
        Dim lintRowCtr As Integer = 1

        Dim lChangedRow As DataRow = Nothing

        Dim ldecLineTotal As Decimal = 0.0
        Dim tdtblData As New DataTable

        ' Indexes 1 to 7 hold the per-day column totals; index 0 is not used.
        Dim larrTotalHrS(7) As Decimal

        Dim ldate1 As Date
        Dim ldate2 As Date

        ' Each day n gets TEIDn, ACn and HRSn, filled later by names built as "TEID" & n. The
        ' "Hrs" & n lookup still finds HRSn because DataTable column names match without regard to
        ' case.
        tdtblData.Columns.Add("ID")

        tdtblData.Columns.Add("TEID1")
        tdtblData.Columns.Add("AC1")
        tdtblData.Columns.Add("HRS1")

        tdtblData.Columns.Add("TEID2")
        tdtblData.Columns.Add("AC2")
        tdtblData.Columns.Add("HRS2")

        tdtblData.Columns.Add("TEID3")
        tdtblData.Columns.Add("AC3")
        tdtblData.Columns.Add("HRS3")

        tdtblData.Columns.Add("TEID4")
        tdtblData.Columns.Add("AC4")
        tdtblData.Columns.Add("HRS4")

        tdtblData.Columns.Add("TEID5")
        tdtblData.Columns.Add("AC5")
        tdtblData.Columns.Add("HRS5")

        tdtblData.Columns.Add("TEID6")
        tdtblData.Columns.Add("AC6")
        tdtblData.Columns.Add("HRS6")

        tdtblData.Columns.Add("TEID7")
        tdtblData.Columns.Add("AC7")
        tdtblData.Columns.Add("HRS7")

        tdtblData.Columns.Add("LineTotal")

        Dim li_DOW As Short = Weekday(fv_TempDateFrom)

        ' Day headers go on columns 3, 7 … 27, one every four columns, as a three-letter day name
        ' and day of month; e.g. a Monday the 5th gives "(Mon-5)".
        gridTE.Columns(3).HeaderText = "(" & fv_TempDateFrom.DayOfWeek.ToString.Substring(0, 3) & "-" & CStr(fv_TempDateFrom.Day) & ")"
        gridTE.Columns(7).HeaderText = "(" & fv_TempDateFrom.AddDays(1).DayOfWeek.ToString.Substring(0, 3) & "-" & CStr(fv_TempDateFrom.AddDays(1).Day) & ")"
        gridTE.Columns(11).HeaderText = "(" & fv_TempDateFrom.AddDays(2).DayOfWeek.ToString.Substring(0, 3) & "-" & CStr(fv_TempDateFrom.AddDays(2).Day) & ")"
        gridTE.Columns(15).HeaderText = "(" & fv_TempDateFrom.AddDays(3).DayOfWeek.ToString.Substring(0, 3) & "-" & CStr(fv_TempDateFrom.AddDays(3).Day) & ")"
        gridTE.Columns(19).HeaderText = "(" & fv_TempDateFrom.AddDays(4).DayOfWeek.ToString.Substring(0, 3) & "-" & CStr(fv_TempDateFrom.AddDays(4).Day) & ")"
        gridTE.Columns(23).HeaderText = "(" & fv_TempDateFrom.AddDays(5).DayOfWeek.ToString.Substring(0, 3) & "-" & CStr(fv_TempDateFrom.AddDays(5).Day) & ")"
        gridTE.Columns(27).HeaderText = "(" & fv_TempDateFrom.AddDays(6).DayOfWeek.ToString.Substring(0, 3) & "-" & CStr(fv_TempDateFrom.AddDays(6).Day) & ")"

        Dim liDay1 As Short
        Dim liDay2 As Short

        ' Day n occupies grid columns 4n-3 to 4n. liDay1 is the first column of Sunday's group and
        ' liDay2 that of Saturday's. E.g. a week starting Monday (case 2) puts Sunday at day 7,
        ' column 25, and Saturday at day 6, column 21.
        Select Case Weekday(fv_TempDateFrom, FirstDayOfWeek.Sunday)
            Case 1
                liDay1 = 1
                liDay2 = 25
            Case 2
                liDay1 = 25
                liDay2 = 21
            Case 3
                liDay1 = 21
                liDay2 = 17
            Case 4
                liDay1 = 17
                liDay2 = 13
            Case 5
                liDay1 = 13
                liDay2 = 9
            Case 6
                liDay1 = 9
                liDay2 = 5
            Case 7
                liDay1 = 5
                liDay2 = 1
        End Select

        ' The first, third and fourth columns of each weekend group are either shown and tinted or
        ' hidden; the second (TEID) column is left as it is.
        If Session("ShowWeekEnds") = True Then
            gridTE.Columns(liDay2).Visible = True
            gridTE.Columns(liDay2 + 2).Visible = True
            gridTE.Columns(liDay2 + 3).Visible = True

            gridTE.Columns(liDay1).Visible = True
            gridTE.Columns(liDay1 + 2).Visible = True
            gridTE.Columns(liDay1 + 3).Visible = True

            gridTE.Columns(liDay2).HeaderStyle.BackColor = Color.Coral
            gridTE.Columns(liDay2 + 2).HeaderStyle.BackColor = Color.Coral
            gridTE.Columns(liDay2 + 3).HeaderStyle.BackColor = Color.Coral

            gridTE.Columns(liDay1).HeaderStyle.BackColor = Color.Coral
            gridTE.Columns(liDay1 + 2).HeaderStyle.BackColor = Color.Coral
            gridTE.Columns(liDay1 + 3).HeaderStyle.BackColor = Color.Coral

            gridTE.Columns(liDay2).ItemStyle.BackColor = Color.BlanchedAlmond
            gridTE.Columns(liDay2 + 2).ItemStyle.BackColor = Color.BlanchedAlmond
            gridTE.Columns(liDay2 + 3).ItemStyle.BackColor = Color.BlanchedAlmond

            gridTE.Columns(liDay1).ItemStyle.BackColor = Color.BlanchedAlmond
            gridTE.Columns(liDay1 + 2).ItemStyle.BackColor = Color.BlanchedAlmond
            gridTE.Columns(liDay1 + 3).ItemStyle.BackColor = Color.BlanchedAlmond
        Else
            gridTE.Columns(liDay2).Visible = False
            gridTE.Columns(liDay2 + 2).Visible = False
            gridTE.Columns(liDay2 + 3).Visible = False

            gridTE.Columns(liDay1).Visible = False
            gridTE.Columns(liDay1 + 2).Visible = False
            gridTE.Columns(liDay1 + 3).Visible = False
        End If

        Dim liCurrentRow As Short
        ' For each entry after the first, a change of key, or the same date as the entry before,
        ' closes the row being built. The While loop then puts the entry into a new row or into
        ' the open one.
        For liCurrentRow = 0 To dt.Rows.Count - 1

            '''''''''''''''standard steps to check if we have changed to a new row'''''''''''''''''
            '//-> Formation of a NewProject, Call as (NewProject).
            If lintRowCtr <> 1 Then
                Select Case li_WVViewBy
                    Case 0
                        lstrTempProject = dt.Rows(liCurrentRow).Item("ProjectID") & ""
                    Case 1
                        lstrTempProject = dt.Rows(liCurrentRow).Item("EmployeeID") & ""
                    Case 2
                        lstrTempProject = dt.Rows(liCurrentRow).Item("ProjectID") & ""
                End Select
                ' ldate1 holds this entry's date; ldate2 still holds the previous entry's date,
                ' set at the bottom of the loop.
                ldate1 = dt.Rows(liCurrentRow).Item("TEDate")


                '//->Check changing condition.
                If (lstrTempProject.Trim <> lstrCurProject.Trim) Or (Date.Compare(ldate1, ldate2) = 0) Then

                    ' A second entry for the same key on the same date cannot share that day's
                    ' slot, so it starts a fresh grid row with the same ID.
                    lChangedRow("LineTotal") = ldecLineTotal
                    ldecLineTotal = 0.0
                    tdtblData.Rows.Add(lChangedRow)
                    lChangedRow = Nothing


                    '//-> Reset NewProject Flag.
                    '//-> Keep the Row Unchanged (While loop)
                    lblnNewPrj = True
                End If
            End If

            ' Runs once or twice. The first pass exits after placing the entry, except when the
            ' key is unchanged but the date is earlier than the last one; then the row is closed
            ' and the loop repeats to open a new one.
            While 1 = 1
                '//->Check for the NewProject Flag.
                If (lblnNewPrj = True) Then
                    '//-> Create New Row On NewProject.
                    lChangedRow = tdtblData.NewRow()
                    lChangedRow.BeginEdit()

                    Select Case li_WVViewBy
                        Case 0
                            lChangedRow("ID") = dt.Rows(liCurrentRow).Item("ProjectID") & ""
                        Case 1
                            lChangedRow("ID") = dt.Rows(liCurrentRow).Item("EmployeeID") & ""
                        Case 2
                            lChangedRow("ID") = dt.Rows(liCurrentRow).Item("ProjectID") & ""
                    End Select

                    lChangedRow.EndEdit()

                    '//->Date Conversion.
                    Dim lintWeekDayNumer As Integer
                    Dim lintDOWFocus As Short
                    Dim lintDeInt As Integer

                    ' Maps the entry's weekday to day slot 1 to 7, counted from fv_TempDateFrom.
                    ' E.g. a week starting Monday gives lintDOWFocus 1, so a Wednesday (4) lands
                    ' in slot 3 and a Sunday (1) in slot 7 + (1 - 1) = 7.
                    lintWeekDayNumer = Weekday(CDate(dt.Rows(liCurrentRow).Item("TEdate")))

                    lintDOWFocus = Weekday(fv_TempDateFrom) - 1

                    If lintWeekDayNumer > lintDOWFocus Then
                        lintWeekDayNumer = lintWeekDayNumer - lintDOWFocus

                    Else
                        lintWeekDayNumer = 7 + (lintWeekDayNumer - lintDOWFocus)
                    End If

                    lChangedRow.BeginEdit()
                    ' Concatenating "" turns a DBNull hours or activity value into an empty
                    ' string.
                    lChangedRow("Hrs" & lintWeekDayNumer) = dt.Rows(liCurrentRow).Item("aHours") & "".ToString
                    lChangedRow("AC" & lintWeekDayNumer) = dt.Rows(liCurrentRow).Item("ActivityID") & "".ToString
                    lChangedRow("TEID" & lintWeekDayNumer) = dt.Rows(liCurrentRow).Item("TEID").ToString

                    ' Each entry's hours feed both the row's LineTotal and that day's column
                    ' total.
                    ldecLineTotal += dt.Rows(liCurrentRow).Item("aHours")

                    'Adding horizontal totals for each day
                    lintDeInt = lintWeekDayNumer
                    larrTotalHrS(lintDeInt) = larrTotalHrS(lintDeInt) + dt.Rows(liCurrentRow).Item("aHours")
                    lblnNewPrj = False
                    lChangedRow.EndEdit()
                    Exit While
                Else
                    '//->Check for the ReapetProject Flag.
                    If Date.Compare(ldate1, ldate2) > 0 Then
                        ' Same key and the row is still open: a later date fills another day slot
                        ' in that row, using the same slot mapping as above.
                        Dim lintDayNum As Integer = Weekday(CDate(dt.Rows(liCurrentRow).Item("TEdate")))
                        Dim lintDOWFocus As Short = Weekday(fv_TempDateFrom) - 1
                        Dim lintDeInt As Integer

                        If lintDayNum > lintDOWFocus Then
                            lintDayNum = lintDayNum - lintDOWFocus

                        Else
                            lintDayNum = 7 + (lintDayNum - lintDOWFocus)
                        End If

                        lChangedRow.BeginEdit()
                        lChangedRow("Hrs" & lintDayNum) = dt.Rows(liCurrentRow).Item("aHours") & "".ToString
                        lChangedRow("AC" & lintDayNum) = dt.Rows(liCurrentRow).Item("ActivityID") & "".ToString
                        lChangedRow("TEID" & lintDayNum) = dt.Rows(liCurrentRow).Item("TEID").ToString

                        ldecLineTotal += dt.Rows(liCurrentRow).Item("aHours")

                        'Adding horizontal totals for each day
                        lintDeInt = lintDayNum
                        larrTotalHrS(lintDeInt) = larrTotalHrS(lintDeInt) + dt.Rows(liCurrentRow).Item("aHours")

                        lblnNewPrj = False
                        lChangedRow.EndEdit()

                        Exit While
                    End If

                    ' Same key but a date not after the previous one: the open row is closed and
                    ' the next pass of the loop opens a new one.
                    lChangedRow("LineTotal") = ldecLineTotal
                    ldecLineTotal = 0.0
                    tdtblData.Rows.Add(lChangedRow)

                    lblnNewPrj = True
                End If
            End While
            '//->Assign the OldProject
            '//->Increase the row counter
            Select Case li_WVViewBy
                Case 0
                    lstrCurProject = dt.Rows(liCurrentRow).Item("ProjectID") & ""
                Case 1
                    lstrCurProject = dt.Rows(liCurrentRow).Item("EmployeeID") & ""
                Case 2
                    lstrCurProject = dt.Rows(liCurrentRow).Item("ProjectID") & ""

            End Select
            ldate2 = dt.Rows(liCurrentRow).Item("TEDate")
            lintRowCtr += 1
        Next

        ' The last open row is never closed inside the loop, so it is added here; dt has at least
        ' one row, so lChangedRow is set.
        lChangedRow("LineTotal") = ldecLineTotal
        tdtblData.Rows.Add(lChangedRow)

        Dim ldecWeekTotal As Decimal
        Dim liCtr As Short
        For liCtr = 1 To 7
            ' Per-day totals go in the footers of columns 4, 8 … 28, the week total goes in column
            ' 29 and the label in column 0.
            gridTE.Columns(liCtr * 4).FooterText = Format(larrTotalHrS(liCtr), "####.##")
            ldecWeekTotal += larrTotalHrS(liCtr)
        Next

        gridTE.Columns(29).FooterText = Format(ldecWeekTotal, "####.00")
        gridTE.Columns(0).FooterText = "Total"

        gridTE.DataSource = tdtblData
        gridTE.DataBind()
    End Sub

    ''' <summary>
    ''' Handles a click on a day cell of gridTE, where commands e1 to e7 name days 1 to 7. An empty
    ''' cell starts a new entry with its date and key filled in. A filled cell is highlighted and
    ''' its entry is loaded for viewing.
    ''' </summary>
    Private Sub gridTE_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridTE.ItemCommand

        ' ItemIndex is -1 for header and footer items, which have no day cells.
        If e.Item.ItemIndex = -1 Then
            Exit Sub
        End If

        Dim lstrClickedDate As String = String.Empty

        Dim lintCol As Short
        Dim li_ddDay As Short
        Select Case e.CommandName
            Case "e1"
                lintCol = 2
                li_ddDay = 1
            Case "e2"
                lintCol = 6
                li_ddDay = 2
            Case "e3"
                lintCol = 10
                li_ddDay = 3
            Case "e4"
                lintCol = 14
                li_ddDay = 4
            Case "e5"
                lintCol = 18
                li_ddDay = 5
            Case "e6"
                lintCol = 22
                li_ddDay = 6
            Case "e7"
                lintCol = 26
                li_ddDay = 7
        End Select

        'check the cell value
        Dim dtBlank As New DataTable
        Dim intRow As Short = e.Item.ItemIndex
        Dim strBlank As String = ""
        strBlank = gridTE.Items(intRow).Cells(lintCol).Text
        ' The grid renders an empty cell as "&nbsp;", meaning there is no entry for that day.
        If strBlank = "&nbsp;" Then
            fp_NewTE()


            ' From here on, a runtime error moves on to the next statement instead of ending the
            ' handler.
            On Error Resume Next
            Dim lstrTempDate As String
            Dim lintFirstDayOfWeek As Short
            Dim ldate1 As Date
            lstrTempDate = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
            lintFirstDayOfWeek = CInt(Session("FirstDayOfWeek"))

            ' Finds the week start from the anchor date and Session("FirstDayOfWeek"). E.g. a
            ' Wednesday (Weekday 4) with first day 2 gives date - 4 + 2, the Monday before. With
            ' first day 7 it gives the Saturday after, which the next check pulls back 7 days.
            ldate1 = DateAdd(DateInterval.Day, (Weekday(CDate(lstrTempDate)) * -1) + lintFirstDayOfWeek, CDate(lstrTempDate))
            If ldate1 > CDate(lstrTempDate) Then
                ldate1 = DateAdd(DateInterval.Day, -7, ldate1)
            End If

            ' Steps forward to the clicked day; e.g. e3 adds 2 days to the week start.
            ldate1 = DateAdd(DateInterval.Day, li_ddDay - 1, ldate1)
            ddMonth2.SelectedValue = Month(ldate1)
            ddDay2.SelectedValue = Day(ldate1)
            ddYear2.SelectedValue = Year(ldate1)


            Dim liRow As Short
            Dim strKeyLink As String
            liRow = e.Item.ItemIndex
            ' Column 0 holds the row's ID, the ProjectID or EmployeeID the grid was grouped by.
            strKeyLink = gridTE.Items(liRow).Cells(0).Text

            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                If strKeyLink <> "" Then
                    ' Single quotes in the key are doubled so it stays inside the SQL string
                    ' literal.
                    Dim lstrProjectName As String = gf_ExecuteQueryScalar("SELECT ProjectName FROM Project WHERE ProjectID = '" & strKeyLink.Replace("'", "''") & "';", Session("cnGlobal"))
                    txtEmpProj2.Text = strKeyLink
                    txtProjectName.Text = lstrProjectName
                End If
            ElseIf cmbViewBy.SelectedIndex = 1 Then
                If strKeyLink <> "" Then
                    txtEmpProj2.Text = strKeyLink
                End If

            End If
            Exit Sub
        End If


        ImgCover.Visible = False

        Dim intPreviousTEIDCol As Short
        Dim intPrevRow As Short
        Dim clrPrevBck As Color
        ' Restores the three cells highlighted by an earlier click, using the column, row and
        ' colour kept in session; a stored column of zero means nothing is highlighted yet.
        If Session("PreviousTEIDCol") <> 0 Then
            intPreviousTEIDCol = CShort(Session("PreviousTEIDCol"))
            intPrevRow = CShort(Session("PreviousRow"))
            gridTE.Items(intPrevRow).Cells((intPreviousTEIDCol - 1)).BackColor = CType(Session("PreviousCellColor"), Color)
            gridTE.Items(intPrevRow).Cells((intPreviousTEIDCol + 1)).BackColor = CType(Session("PreviousCellColor"), Color)
            gridTE.Items(intPrevRow).Cells((intPreviousTEIDCol + 2)).BackColor = CType(Session("PreviousCellColor"), Color)

        End If
        Session("PreviousTEIDCol") = lintCol
        Session("PreviousRow") = intRow
        ' Only the first cell's colour is kept, and it is later restored to all three cells.
        Session("PreviousCellColor") = gridTE.Items(intRow).Cells((lintCol - 1)).BackColor

        ' Cells lintCol - 1, + 1 and + 2 are the day's visible columns around its TEID column.
        gridTE.Items(intRow).Cells((lintCol - 1)).BackColor = Color.FromArgb(254, 230, 140)
        gridTE.Items(intRow).Cells((lintCol + 1)).BackColor = Color.FromArgb(254, 230, 140)
        gridTE.Items(intRow).Cells((lintCol + 2)).BackColor = Color.FromArgb(254, 230, 140)
        Me.txtTEID.Text = strBlank

        FillTimeEntryDetails()

        ' Saving stays disabled while an existing entry is being viewed.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
    End Sub
    Private Sub lnkNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNext.Click
        fp_NextWeek()
    End Sub

    Private Sub lnkPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrevious.Click
        fp_PreviousWeek()
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNext.Click
        fp_NextWeek()
    End Sub

    ''' <summary>
    ''' Moves the anchor date 7 days later and rebuilds the view with the session's sort order, or
    ''' with ASC when none is kept.
    ''' </summary>
    Private Sub fp_NextWeek()

        Dim strTempDate As String

        ' Avoid Overflow Error
        If ddMonth.SelectedValue = "12" And ddDay.SelectedValue = "31" And ddYear.SelectedValue = "2010" Then
            Exit Sub
        End If

        strTempDate = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        Dim ldate As Date
        ' Adding 7 days keeps the same weekday. E.g. 28 Dec 2009 becomes 4 Jan 2010 and changes
        ' all three dropdowns, so each must list the new value.
        ldate = DateAdd(DateInterval.Day, 7, DateValue(strTempDate))
        ddDay.SelectedValue = Day(ldate)
        ddMonth.SelectedValue = Month(ldate)
        ddYear.SelectedValue = Year(ldate)

        If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
            Call fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
        Else
            Call fp_Refresh(0, "ASC")
        End If

    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrevious.Click
        fp_PreviousWeek()
    End Sub

    ''' <summary>
    ''' Works like fp_NextWeek but moves 7 days earlier, with its own lower stop date.
    ''' </summary>
    Private Sub fp_PreviousWeek()

        Dim strTempDate As String

        ' Avoid Overflow Error
        If ddMonth.SelectedValue = "1" And ddDay.SelectedValue = "1" And ddYear.SelectedValue = "1980" Then
            Exit Sub
        End If

        strTempDate = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        Dim ldate As Date
        ' E.g. 3 Mar 2008 becomes 25 Feb 2008, changing both the day and the month dropdowns.
        ldate = DateAdd(DateInterval.Day, -7, DateValue(strTempDate))
        ddDay.SelectedValue = Day(ldate)
        ddMonth.SelectedValue = Month(ldate)
        ddYear.SelectedValue = Year(ldate)

        If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
            Call fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
        Else
            Call fp_Refresh(0, "ASC")
        End If

    End Sub
#End Region

#End Region

End Class
