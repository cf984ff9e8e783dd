Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Globalization
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Jayrock.Json

Partial Public Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, System.Web.UI.ICallbackEventHandler

    Private Sub gridEL_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridEL.SortCommand
        Dim SortExpression As String

        'This routine sorts the grid by the data field clicked by the user
        If Session("EL_LastSortField") = e.SortExpression.ToString() Then
            If Session("EL_LastSortOrder") = "ASC" Then
                SortExpression = e.SortExpression.ToString() & " DESC"
                Session("EL_LastSortOrder") = "DESC"
            Else
                SortExpression = e.SortExpression.ToString() & " ASC"
                Session("EL_LastSortOrder") = "ASC"
            End If
        Else
            SortExpression = e.SortExpression.ToString() & " ASC"
            Session("EL_LastSortOrder") = "ASC"
        End If
        Session("EL_OrderByEL") = "ORDER BY " & SortExpression

        Session("EL_sSQL") = Session("EL_Select") & Session("EL_Where") & Session("gs_EmpFilter") & Session("EL_OrderByEL") & ";"

        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("EL_sSQL"), CShort(gridEL.CurrentPageIndex), ddRows.SelectedValue, Session("MaximumRecords"), False)
        mdlGProc.BindGrid(gridEL, dt)

        'color the row of the selected employee
        fp_ColorCoding()

        'save last sort field
        Session("EL_LastSortField") = e.SortExpression.ToString()
        gridEL.SelectedIndex = -1

        '** Save This Sort Expression **'
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ELGRID_SORTFLD", SortExpression, True, Session("gs_UserID").ToUpper())
    End Sub

    Private Sub gridEL_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridEL.PageIndexChanged
        gridEL.CurrentPageIndex = e.NewPageIndex

        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("EL_sSQL"), CShort(e.NewPageIndex), ddRows.SelectedValue, Session("MaximumRecords"), False)
        mdlGProc.BindGrid(gridEL, dt)

        'color the row of the selected employee
        fp_ColorCoding()

        gridEL.SelectedIndex = -1
    End Sub

    Private Function GetDateFilter(ByVal pPeriod As String, ByVal pDate As Date, Optional ByVal RptPrint As Boolean = False, Optional ByRef fromDate As String = "", Optional ByRef toDate As String = "") As String
        'Declares and sets local variables.
        Dim strFromDate As String = "01/01/1900"
        Dim strToDate As String = "01/01/2099"
        Dim intD As Short
        Dim intW As Short
        Dim intBW As Short
        Dim intBM As Short

        'Determine the dates based upon the type of report and the validate date.
        Select Case cmbPeriod.SelectedItem.Text.Trim().ToUpper()
            Case "DAY"
                strFromDate = CStr(pDate)
                strToDate = strFromDate
            Case "WEEK"
                strFromDate = CStr(pDate)
                If Weekday(CDate(strFromDate), FirstDayOfWeek.Sunday) <> CInt(Session("FirstDayOfWeek")) Then
                    'Determine the number of days between the first day of the week and the selected date.
                    intW = CShort(-1 * (Weekday(CDate(strFromDate), FirstDayOfWeek.Sunday) - CInt(Session("FirstDayOfWeek"))))
                    strFromDate = CStr(DateAdd(DateInterval.Day, intW, CDate(strFromDate)))
                    If intW > 0 Then strFromDate = CStr(DateAdd(DateInterval.Day, -7, CDate(strFromDate)))
                End If
                strToDate = CStr(DateAdd("d", 6, CDate(strFromDate)))
            Case "BI-WEEKLY"
                strFromDate = CStr(pDate)
                If Weekday(CDate(strFromDate), FirstDayOfWeek.Sunday) <> CInt(Session("FirstDayOfWeek")) Then
                    'Determine the number of days between the first day of the week and the selected date.
                    intBW = CShort(-1 * (Weekday(CDate(strFromDate), FirstDayOfWeek.Sunday) - CInt(Session("FirstDayOfWeek"))))
                    strFromDate = CStr(DateAdd(DateInterval.Day, intBW, CDate(strFromDate)))
                    If intBW > 0 Then strFromDate = CStr(DateAdd(DateInterval.Day, -7, CDate(strFromDate)))
                End If
                strToDate = CStr(DateAdd("d", 13, CDate(strFromDate)))
            Case "MONTH"
                strFromDate = CStr(pDate)
                strToDate = CStr(pDate)
                intD = CShort(Val(CStr(DatePart(DateInterval.Day, CDate(strFromDate), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))) - 1)
                strFromDate = CStr(DateAdd(DateInterval.Day, -1 * intD, CDate(strFromDate)))
                strToDate = CStr(DateAdd(DateInterval.Month, 1, CDate(strFromDate)))
                strToDate = CStr(DateAdd(DateInterval.Day, -1, CDate(strToDate)))
            Case "BI-MONTHLY"
                strFromDate = CStr(pDate)
                If Weekday(CDate(strFromDate), FirstDayOfWeek.Sunday) <> CInt(Session("FirstDayOfWeek")) Then
                    'Determine the number of days between the first day of the week and the selected date.
                    intBM = CShort(-1 * (Weekday(CDate(strFromDate), FirstDayOfWeek.Sunday) - CInt(Session("FirstDayOfWeek"))))
                    strFromDate = CStr(DateAdd(DateInterval.Day, intBM, CDate(strFromDate)))
                    If intBM > 0 Then strFromDate = CStr(DateAdd(DateInterval.Day, -7, CDate(strFromDate)))
                End If
                strToDate = CStr(DateAdd("d", 59, CDate(strFromDate)))
            Case "SEMI-MONTHLY"
                strFromDate = CStr(pDate)
                strToDate = CStr(pDate)
                Dim strSeparator As String = DateTimeFormatInfo.CurrentInfo.DateSeparator
                Dim regFormat As String = "d" & strSeparator & "MM" & strSeparator & "yyyy"
                Dim alsFormat As String = "dd" & strSeparator & "MM" & strSeparator & "yyyy"
                Dim altFormat As String = "d" & strSeparator & "M" & strSeparator & "yyyy"
                'if regional settings short date is this format, then date literal format will be regFormat
                'else if regional settings short date is this format, then date literal format will be altFormat
                If DateTimeFormatInfo.CurrentInfo.ShortDatePattern = regFormat Or _
                   DateTimeFormatInfo.CurrentInfo.ShortDatePattern = alsFormat Or _
                   DateTimeFormatInfo.CurrentInfo.ShortDatePattern = altFormat Then

                    'This should return "1/15/1999" if this is the time format specified in regional settings
                    If pDate.Day < 16 Then
                        strFromDate = "1" & strSeparator & pDate.Month & strSeparator & Year(CDate(strFromDate)) 'month/1/year
                        strToDate = "15" & strSeparator & pDate.Month & strSeparator & Year(CDate(strFromDate)) ' strFromdate = 1/15/1999
                    Else
                        strFromDate = "16" & strSeparator & pDate.Month & strSeparator & Year(CDate(strFromDate)) 'month/16/year
                        strToDate = System.DateTime.DaysInMonth(pDate.Year, pDate.Month) & strSeparator & pDate.Month & strSeparator & Year(CDate(strFromDate)) 'strtoDate = month/daysOfMonth/year, this is for total days
                    End If
                Else
                    'This should return "5/20/1999" if this is the time format specified in regional settings
                    If pDate.Day < 16 Then
                        strFromDate = pDate.Month & strSeparator & "1" & strSeparator & Year(CDate(strFromDate)) 'month/1/year
                        strToDate = pDate.Month & strSeparator & "15" & strSeparator & Year(CDate(strFromDate)) ' strFromdate = 1/15/1999
                    Else
                        strFromDate = pDate.Month & strSeparator & "16" & strSeparator & Year(CDate(strFromDate)) 'month/16/year
                        strToDate = pDate.Month & strSeparator & System.DateTime.DaysInMonth(pDate.Year, pDate.Month) & strSeparator & Year(CDate(strFromDate)) 'strtoDate = month/daysOfMonth/year, this is for total days
                    End If
                End If
            Case "YEAR"
                strFromDate = CStr(pDate)
                strToDate = CStr(pDate)
                strFromDate = "Jan 01 " & Year(CDate(strFromDate))
                strToDate = "December 31 " & Year(CDate(strFromDate))
            Case "ALL"
                Select Case CStr(Session("gs_DataProvider")).ToUpper()
                    Case "SQL"
                        strFromDate = "Jan 01 1900"
                        strToDate = "Jan 01 2099"
                    Case Else
                        strFromDate = "1/1/1900"
                        strToDate = "1/1/2099"
                End Select
        End Select

        'Sets the local variables to a format expected by another part of this form.
        strFromDate = CStr(CDate(strFromDate))
        strToDate = CStr(CDate(strToDate))
        strFromDate = MakeUSDATE(CDate(strFromDate), False)
        strToDate = MakeUSDATE(CDate(strToDate), False)

        If Not RptPrint Then
            ' return the filter
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                GetDateFilter = "ELDate BETWEEN '" & strFromDate & "' AND '" & strToDate & "'"
            Else
                GetDateFilter = "ELDate BETWEEN #" & strFromDate & "# AND #" & strToDate & "#"
            End If
        ElseIf RptPrint Then
            ' if using to create a report, then return to and from dates.
            fromDate = strFromDate
            toDate = strToDate
            GetDateFilter = ""
        Else
            GetDateFilter = String.Empty
        End If

    End Function

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        'Refresh the form using the selected filters.
        'determine if employee/project/etc is selected
        If txtEmpProj.Text = String.Empty Then
            GetExpenseEntryDetails()
        Else
            fp_Refresh(0)
        End If

    End Sub

    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        'Refresh the form using the selected filters.
        'determine if employee/project/etc is selected
        If txtEmpProj.Text = String.Empty Then
            GetExpenseEntryDetails()
        Else
            fp_Refresh(0)
        End If
    End Sub

    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        txtEmpProj.Text = String.Empty
        txtEmpProj2.Text = String.Empty
        txtExpense.Text = String.Empty
        If cmbViewBy.SelectedIndex = 0 Then
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            lnkLastTen.Visible = True
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"
            txtExpense.Enabled = True
            Session("ViewBy") = Session("gs_Project_CusLabels_0")
            lnkLastTen.Visible = False
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            lnkLastTen.Visible = True
        End If
        fp_Refresh(0)
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        'Save the current record and refresh form display.
        If Not fp_updateEL(True) Then
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
            Else
                ShowHideEditPanel(False)
            End If
        Else
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
            Else
                ShowHideEditPanel(False)
                cmdSave.Enabled = False
                lnkSave.Enabled = False
            End If
        End If
    End Sub

    Private Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        'Save the current record and refresh form display.
        If Not fp_updateEL(True) Then
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
            Else
                ShowHideEditPanel(False)
            End If
        Else
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
            Else
                ShowHideEditPanel(False)
                cmdSave.Enabled = False
                lnkSave.Enabled = False
            End If
        End If
    End Sub

End Class
