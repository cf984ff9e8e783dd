' Splits a new time entry's hours into regular hours and an overtime or comp-time excess by
' comparing them with hours the employee already logged on the entry date, in its week and in its
' comp-time period. A caller constructs it with an OleDb connection, which also loads the leave
' activity codes, then sets EmployeeDataTable, TimeEntryDate, FirstDayOfWeek, ActivityCode and
' aHours. It then calls CalculateOverTimeCompTime and reads back aHours, ExtraHours, IsOTEntry and
' IsCompTimeEntry. The period bounds live in the shared fields _StartDate and _EndDate, which
' CalculateStartDateEndDate rewrites from _TEDate, _CompTimeFrequency and _FirstDayOfWeek every
' time it runs, so GetLoggedHours can reuse them for its weekly and comp-time queries.
Namespace GALNOREX_TimeEntry

Public Class CalculateCompTimeOverTime

#Region "Local members to store property values "

    ''' <summary>
    ''' Used by every query in the class; nothing here opens or closes it, so the caller owns its
    ''' state.
    ''' </summary>
    Dim _connection As OleDb.OleDbConnection = Nothing

    Dim _PerDayHours As Double = 0.0
    Dim _PerWeekHours As Double = 0.0
    Dim _CompTimeHours As Double = 0.0
    ''' <summary>
    ''' Default used until EmployeeDataTable supplies the employee's own frequency.
    ''' </summary>
    Dim _CompTimeFrequency As BQENUMS.DORVEDOR_CompTimeFrequency = BQENUMS.DORVEDOR_CompTimeFrequency.Weekly
    Dim _DBtype As BQENUMS.DORVEDOR_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess
    Dim _EmpDataTable As DataTable = Nothing
    ''' <summary>
    ''' Hours of the entry being checked; CalculateOverTimeCompTime overwrites it with the regular
    ''' share.
    ''' </summary>
    Dim _aHours As Double = 0.0

    ''' <summary>
    ''' Share of the entry beyond the day, week or comp-time limit; zero until a calculation finds
    ''' an excess.
    ''' </summary>
    Dim _ExtraHours As Double = 0.0

    Dim _IsOTChecked As Boolean = False
    Dim _IsOTEntry As Boolean = False
    Dim _CompTime As Boolean = False
    Dim _TEDate As Date = Now
    Dim _StartDate As Date
    Dim _EndDate As Date
    ''' <summary>
    ''' Compared against Weekday with Sunday as day 1, so it is expected on the 1 to 7 scale; the
    ''' default 1 means Sunday.
    ''' </summary>
    Dim _FirstDayOfWeek As Integer = 1

    ''' <summary>
    ''' Filled by GetLoggedHours with sums for the entry date, its week and its comp-time period.
    ''' </summary>
    Dim _AlreadyLoggedHoursDay As Double = 0.0
    Dim _AlreadyLoggedHoursPerWeek As Double = 0.0
    Dim _AlreadyLoggedHoursCTFrequency As Double = 0.0

    ''' <summary>
    ''' Five slots, 0 to 4: GetCustomizableActivityCodes fills 0 to 3 with the vacation, sick,
    ''' holiday and comp codes, and slot 4 is never assigned, so it stays Nothing.
    ''' </summary>
    Dim _CustomizableActivityCodes(4) As String

    Dim _ActivityCode As String = String.Empty

#End Region


#Region "Constructor"
    Public Sub New(ByVal Connection As OleDb.OleDbConnection, _
                                   ByVal DataBaseType As BQENUMS.DORVEDOR_DataBaseType)
        _connection = Connection
        _DBtype = DataBaseType
        ' Runs at construction, so the connection must already be open; ExecuteScalar on a closed
        ' connection throws, the Try blocks swallow that, and the built-in default codes stay in
        ' place.
        Call GetCustomizableActivityCodes()
    End Sub
#End Region

#Region "Public members"
    Public WriteOnly Property EmployeeDataTable() As DataTable
        Set(ByVal value As DataTable)
            _EmpDataTable = value
            ' Only Rows(0) is read, so an empty table throws here. Blank limits become 0, a DBNull
            ' AutoOTCheck becomes False and a DBNull CompTimeFreq becomes enum value 1. The setter
            ' does not recompute the period; GetLoggedHours does that before each calculation.
            _PerDayHours = IIf(_EmpDataTable.Rows(0)("StandardDayHours").ToString = "", 0, _EmpDataTable.Rows(0)("StandardDayHours"))
            _PerWeekHours = IIf(_EmpDataTable.Rows(0)("StandardHours").ToString = "", 0, _EmpDataTable.Rows(0)("StandardHours"))
            _CompTimeHours = IIf(_EmpDataTable.Rows(0)("CompTimeHours").ToString = "", 0, _EmpDataTable.Rows(0)("CompTimeHours"))
            _IsOTChecked = IIf(_EmpDataTable.Rows(0)("AutoOTCheck") Is DBNull.Value, 0, _EmpDataTable.Rows(0)("AutoOTCheck"))
            _CompTimeFrequency = IIf(IsDBNull(_EmpDataTable.Rows(0)("CompTimeFreq")), 1, _EmpDataTable.Rows(0)("CompTimeFreq"))
        End Set
    End Property

    Public WriteOnly Property ActivityCode() As String
        Set(v As String)
            _ActivityCode = v
        End Set
    End Property

    Public ReadOnly Property EmpPerDayHours() As Double
        Get
            Return _PerDayHours
        End Get
    End Property

    Public ReadOnly Property EmpPerWeekHours() As Double
        Get
            Return _PerWeekHours
        End Get
    End Property

    Public ReadOnly Property IsOTEntry() As Boolean
        Get
            Return _IsOTEntry
        End Get
    End Property

    Public ReadOnly Property IsCompTimeEntry() As Boolean
        Get
            Return _CompTime
        End Get
    End Property

    Public ReadOnly Property CompTimeHours() As Double
        Get
            Return _CompTimeHours
        End Get
    End Property

    Public ReadOnly Property CompTimeFrequency() As BQENUMS.DORVEDOR_CompTimeFrequency
        Get
            Return _CompTimeFrequency
        End Get
    End Property

    Public Property aHours() As Double
        Get
            Return _aHours
        End Get
        Set(ByVal value As Double)
            ' Clearing ExtraHours keeps a split from an earlier calculation from being read
            ' alongside new hours.
            _aHours = value
            _ExtraHours = 0.0

        End Set
    End Property

    Public ReadOnly Property ExtraHours() As Double
        Get
            Return _ExtraHours
        End Get
    End Property

    Public Property TimeEntryDate() As Date
        Get
            Return _TEDate
        End Get
        Set(value As Date)
            _TEDate = value
            ' The window is recomputed at once with the current frequency and first day of week.
            _StartDate = _TEDate
            Call CalculateStartDateEndDate()
        End Set
    End Property

    Public WriteOnly Property FirstDayOfWeek() As Integer
        Set(ByVal value As Integer)
            _FirstDayOfWeek = value
            Call CalculateStartDateEndDate()
        End Set
    End Property
#End Region

#Region "Functions and Sub-routines"

    ''' <summary>
    ''' Sets _StartDate and _EndDate to the period of _CompTimeFrequency that contains _TEDate.
    ''' There is no Case Else, so an unlisted frequency leaves _StartDate at the entry date and
    ''' _EndDate unchanged.
    ''' </summary>
    Private Sub CalculateStartDateEndDate()
        _StartDate = CStr(_TEDate)
        Select Case _CompTimeFrequency
            Case BQENUMS.DORVEDOR_CompTimeFrequency.BiWeekly
                If Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) <> _FirstDayOfWeek Then
                    ' Same week alignment as the Weekly case: a negative Adjust steps back to the
                    ' first day, and a positive one steps forward and then back 7 days. The 14-day
                    ' window therefore starts at the week containing the entry date, not at a
                    ' fixed fortnight.
                    Dim Adjust As Int16 = (-1) * (Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) - _FirstDayOfWeek)
                    _StartDate = DateAdd(DateInterval.Day, Adjust, _StartDate)
                    If Adjust > 0 Then
                        _StartDate = DateAdd(DateInterval.Day, -7, _StartDate)
                    End If
                End If
                _EndDate = DateAdd("d", 13, _StartDate)

            Case BQENUMS.DORVEDOR_CompTimeFrequency.Daily
                _EndDate = _StartDate

            Case BQENUMS.DORVEDOR_CompTimeFrequency.Monthly
                ' The day of month minus one steps back to the 1st; for an entry on the 20th,
                ' adjust is 19. The end is one month later minus a day, which is the month's last
                ' day.
                Dim adjust As Int16 = Val(DatePart(DateInterval.Day, _StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) - 1
                _StartDate = DateAdd(DateInterval.Day, -1 * adjust, _StartDate)
                _EndDate = DateAdd(DateInterval.Month, 1, _StartDate)
                _EndDate = DateAdd(DateInterval.Day, -1, _EndDate)

            Case BQENUMS.DORVEDOR_CompTimeFrequency.SemiMonthly
                ' The day-first short-date patterns decide whether the text puts the day or the
                ' month first; gs_DateSeparator supplies the separator, and assigning the text
                ' converts it to a Date.
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "d/MM/yyyy" Or _
                    System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "dd/MM/yyyy" Or _
                     System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "d.M.yyyy" Then

                    ' Days 1 to 15 fall in the first half; 16 onward run to DaysInMonth, which is
                    ' 28 to 31.
                    If _StartDate.Day < 16 Then
                        _StartDate = "#1" + gs_DateSeparator + CStr(_StartDate.Month) + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                        _EndDate = "#15" + gs_DateSeparator + CStr(_StartDate.Month) + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                    Else
                        _StartDate = "#16" + gs_DateSeparator + CStr(_StartDate.Month) + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                        _EndDate = "#" + CStr(Date.DaysInMonth(_StartDate.Year, _StartDate.Month)) + gs_DateSeparator + CStr(_StartDate.Month) + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                    End If

                Else
                    If _StartDate.Day < 16 Then
                        _StartDate = "#" + CStr(_StartDate.Month) + gs_DateSeparator + "1" + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                        _EndDate = "#" + CStr(_StartDate.Month) + gs_DateSeparator + "15" + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                    Else
                        _StartDate = "#" + CStr(_StartDate.Month) + gs_DateSeparator + "16" + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                        _EndDate = "#" + CStr(_StartDate.Month) + gs_DateSeparator + CStr(Date.DaysInMonth(_StartDate.Year, _StartDate.Month)) + gs_DateSeparator + CStr(_StartDate.Year) + "#"
                    End If
                End If

            Case BQENUMS.DORVEDOR_CompTimeFrequency.Weekly
                If Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) <> _FirstDayOfWeek Then
                    ' For example, with FirstDayOfWeek 2 (Monday), a Wednesday (weekday 4) gives
                    ' Adjust -2, which lands on Monday. A Sunday (weekday 1) gives +1, which is
                    ' the next Monday, and then -7 makes it the prior Monday; the end is 6 days
                    ' later.
                    Dim Adjust As Int16 = (-1) * (Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) - _FirstDayOfWeek)
                    _StartDate = DateAdd(DateInterval.Day, Adjust, _StartDate)
                    If Adjust > 0 Then
                        _StartDate = DateAdd(DateInterval.Day, -7, _StartDate)
                    End If
                End If
                _EndDate = DateAdd("d", 6, _StartDate)

            Case BQENUMS.DORVEDOR_CompTimeFrequency.Yearly
                ' Whole calendar year of the entry, 1 January through 31 December.
                _StartDate = CDate("#1/1/" + CStr(_StartDate.Year) + "#")
                _EndDate = New Date(_StartDate.Year, 12, 31)

        End Select
    End Sub

    ''' <summary>
    ''' Sums all hours for one employee, project and activity with no date filter. Nothing arguments
    ''' are sent as empty text, and when no rows match, SUM returns DBNull, so the result is 0. No
    ''' code in this class calls it.
    ''' </summary>
    Public Function GetLoggedHours(ByVal EmployeeID As String, ByVal ProjectID As String, ByVal ActivityID As String) As Double
        Dim Rst As Object = Nothing
        Dim SQL As String = String.Empty
        SQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND ProjectID = ? AND ActivityID = ?;"

        Dim cmdtemp As New OleDb.OleDbCommand(SQL, _connection)
        cmdtemp.Parameters.AddWithValue("EmployeeID", If(EmployeeID, String.Empty))
        cmdtemp.Parameters.AddWithValue("ProjectID", If(ProjectID, String.Empty))
        cmdtemp.Parameters.AddWithValue("ActivityID", If(ActivityID, String.Empty))

        Rst = cmdtemp.ExecuteScalar
        If Rst IsNot DBNull.Value Then
            Return CDbl(Rst)
        Else
            Return 0.0
        End If
    End Function

    ''' <summary>
    ''' Fills the day, week and comp-time sums in that order. It leaves _StartDate and _EndDate on
    ''' the comp-time period.
    ''' </summary>
    Protected Sub GetLoggedHours()

        Dim Rst As Object = Nothing
        Dim SQL As String = String.Empty

        ' Resets the start so the day query uses the entry date, not a window left over from an
        ' earlier call.
        _StartDate = _TEDate

        ' SQL Server gets quote-delimited dates and Access gets #-delimited ones. The employee is
        ' bound as a parameter, and the date text comes from MakeUSDATE.
        If _DBtype = BQENUMS.DORVEDOR_DataBaseType.SQL Then
            SQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate = '" + MakeUSDATE(_StartDate, False) + "';"

        ElseIf _DBtype = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then

            SQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate = #" + MakeUSDATE(_StartDate, False) + "#;"

        End If
        Dim cmdtemp As New OleDb.OleDbCommand(SQL, _connection)
        ' Needs EmployeeDataTable to have been set; otherwise _EmpDataTable is Nothing here.
        cmdtemp.Parameters.AddWithValue("EmployeeID", _EmpDataTable.Rows(0)("EmployeeID"))

        Rst = cmdtemp.ExecuteScalar
        If Rst IsNot DBNull.Value Then
            _AlreadyLoggedHoursDay = CDbl(Rst)
        Else
            _AlreadyLoggedHoursDay = 0.0
        End If


        ' The frequency is switched to Weekly only to get the week window for the weekly overtime
        ' limit.
        Dim TempCompTimeFrequency As Object = _CompTimeFrequency
        _CompTimeFrequency = BQENUMS.DORVEDOR_CompTimeFrequency.Weekly
        CalculateStartDateEndDate()
        If _DBtype = BQENUMS.DORVEDOR_DataBaseType.SQL Then
            SQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN '" + MakeUSDATE(_StartDate, False) + "' AND '" + MakeUSDATE(_EndDate, False) + "';"

        ElseIf _DBtype = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            SQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN #" + MakeUSDATE(_StartDate, False) + "# AND #" + MakeUSDATE(_EndDate, False) + "#;"

        End If

        cmdtemp = New OleDb.OleDbCommand(SQL, _connection)
        cmdtemp.Parameters.AddWithValue("EmployeeID", _EmpDataTable.Rows(0)("EmployeeID"))

        Rst = cmdtemp.ExecuteScalar
        If Rst IsNot DBNull.Value Then
            _AlreadyLoggedHoursPerWeek = CDbl(Rst)
        Else
            _AlreadyLoggedHoursPerWeek = 0.0
        End If

        ' Restoring the frequency matters: without it the comp-time window, later calls and
        ' CompTimeFrequency would all stay Weekly.
        _CompTimeFrequency = TempCompTimeFrequency
        Call CalculateStartDateEndDate()


        If _DBtype = BQENUMS.DORVEDOR_DataBaseType.SQL Then
            SQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN '" + MakeUSDATE(_StartDate, False) + "' AND '" + MakeUSDATE(_EndDate, False) + "';"

        ElseIf _DBtype = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            SQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN #" + MakeUSDATE(_StartDate, False) + "# AND #" + MakeUSDATE(_EndDate, False) + "#;"

        End If

        cmdtemp = New OleDb.OleDbCommand(SQL, _connection)
        cmdtemp.Parameters.AddWithValue("EmployeeID", _EmpDataTable.Rows(0)("EmployeeID"))

        Rst = cmdtemp.ExecuteScalar
        If Rst IsNot DBNull.Value Then
            _AlreadyLoggedHoursCTFrequency = CDbl(Rst)
        Else
            _AlreadyLoggedHoursCTFrequency = 0.0
        End If

    End Sub

    ''' <summary>
    ''' Starts from built-in codes and lets each BQSTable parameter override one slot. Each query
    ''' has its own Try, so one failure does not stop the others.
    ''' </summary>
    Private Sub GetCustomizableActivityCodes()
        Dim Cmd As New OleDb.OleDbCommand
        Cmd.Connection = _connection
        _CustomizableActivityCodes(0) = "GEN:VAC"
        _CustomizableActivityCodes(1) = "GEN:SICK"
        _CustomizableActivityCodes(2) = "GEN:HOL"
        _CustomizableActivityCodes(3) = "GEN:COMP"
        Dim RValue As Object

        Try
            Cmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName = 'ACTIVITY_COMP' ;"
            ' When no row matches, ExecuteScalar returns Nothing, which & "" turns into empty
            ' text, so a blank result keeps the default.
            RValue = Cmd.ExecuteScalar & ""
            If RValue.Trim <> "" Then
                _CustomizableActivityCodes(3) = RValue
            End If
        Catch
        End Try

        Try
            Cmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_HOL';"
            RValue = Cmd.ExecuteScalar & ""
            If RValue.Trim <> "" Then
                _CustomizableActivityCodes(2) = RValue
            End If
        Catch

        End Try

        Try
            Cmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_SICK';"
            RValue = Cmd.ExecuteScalar & ""
            If RValue.Trim <> "" Then
                _CustomizableActivityCodes(1) = RValue
            End If
        Catch

        End Try

        Try
            Cmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_VAC';"
            RValue = Cmd.ExecuteScalar & ""
            If RValue.Trim <> "" Then
                _CustomizableActivityCodes(0) = RValue
            End If
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Needs EmployeeDataTable, TimeEntryDate and aHours set first. Afterwards aHours holds the
    ''' regular share, ExtraHours the excess, and the two flags say which limit produced it.
    ''' </summary>
    Public Sub CalculateOverTimeCompTime()
        Dim OTHour As Double
        Dim RemainingHours As Double
        Dim TempActivityHour As Double
        Dim ExtraCTHOur As Double
        Dim ExtraOTHours As Double
        Dim TempHours As Double

        _IsOTEntry = False
        _CompTime = False
        ' TempActivityHour keeps the original hours for the weekly and comp-time tests, because
        ' the daily branch may change OTHour and ExtraOTHours.
        TempActivityHour = _aHours
        OTHour = _aHours
        RemainingHours = _aHours

        Call GetLoggedHours()

        If _IsOTChecked Then
            ' A per-day limit of 0 turns the daily check off. For example, with a limit of 8, 6
            ' logged and 4 new, TempHours is 2, so 2 hours stay regular and 2 become overtime. If
            ' exactly 8 were logged, the Else gives TempHours 0, so all 4 hours are overtime.
            If (_aHours + _AlreadyLoggedHoursDay) <= _PerDayHours Or _PerDayHours = 0.0 Then
            ElseIf _AlreadyLoggedHoursDay > _PerDayHours Then
                _IsOTEntry = True
                ExtraOTHours = _aHours
                OTHour = 0.0
            Else
                TempHours = _PerDayHours - _AlreadyLoggedHoursDay
                ExtraOTHours = _aHours - TempHours
                OTHour = TempHours
                _IsOTEntry = True
            End If

            If _PerWeekHours > 0.0 Then
                ' Whenever the weekly limit is crossed, its split replaces the daily one, even if
                ' the daily excess was larger. For example, with a limit of 40, 38 logged and 4
                ' new, 2 hours are regular and 2 are overtime.
                If (TempActivityHour + _AlreadyLoggedHoursPerWeek) <= _PerWeekHours Or _PerWeekHours = 0.0 Then
                ElseIf _AlreadyLoggedHoursPerWeek > _PerWeekHours Then
                    _IsOTEntry = True
                    ExtraOTHours = TempActivityHour
                    OTHour = 0.0
                Else
                    TempHours = _PerWeekHours - _AlreadyLoggedHoursPerWeek
                    ExtraOTHours = TempActivityHour - TempHours
                    OTHour = TempHours
                    _IsOTEntry = True
                End If
            End If

            If _CompTimeHours > 0.0 Then
                ' For example, with comp-time hours of 40, 39 logged and 3 new, TempHours is 1,
                ' ExtraCTHOur is 2 and RemainingHours is 1. When the period was already over the
                ' limit, all hours stay in RemainingHours and ExtraCTHOur is 0.
                If (TempActivityHour + _AlreadyLoggedHoursCTFrequency) <= _CompTimeHours Or _CompTimeHours = 0.0 Then
                    ExtraCTHOur = 0.0
                Else
                    If _AlreadyLoggedHoursCTFrequency > _CompTimeHours Then
                        RemainingHours = TempActivityHour
                        ExtraCTHOur = 0.0
                    Else
                        TempHours = (_CompTimeHours - _AlreadyLoggedHoursCTFrequency)
                        ExtraCTHOur = TempActivityHour - TempHours
                        RemainingHours = TempHours
                    End If

                    ' Comp time is flagged when its excess beats the overtime excess, or when the
                    ' period was already over the limit and no overtime was found.
                    If ExtraCTHOur > ExtraOTHours Or (_AlreadyLoggedHoursCTFrequency > _CompTimeHours And ExtraOTHours = 0.0) Then
                        _CompTime = True
                    Else
                        _CompTime = False
                    End If

                End If
            End If

            ' The overtime split wins for the returned hours even when _CompTime is also True. If
            ' neither limit was crossed, aHours keeps its value and ExtraHours gets 0.
            If _IsOTEntry = True Then
                _aHours = OTHour
                _ExtraHours = ExtraOTHours
            Else
                _aHours = RemainingHours
                _ExtraHours = ExtraCTHOur
            End If
        Else
            ' Without auto overtime, ExtraOTHours stays 0, so the flag depends only on the
            ' comp-time excess or on the period already being over the limit.
            If _CompTimeHours > 0.0 Then
                If (TempActivityHour + _AlreadyLoggedHoursCTFrequency) <= _CompTimeHours Or _CompTimeHours = 0.0 Then
                    ExtraCTHOur = 0.0
                Else
                    If _AlreadyLoggedHoursCTFrequency > _CompTimeHours Then
                        RemainingHours = TempActivityHour
                        ExtraCTHOur = 0.0
                    Else
                        TempHours = (_CompTimeHours - _AlreadyLoggedHoursCTFrequency)
                        ExtraCTHOur = TempActivityHour - TempHours
                        RemainingHours = TempHours
                    End If

                    If ExtraCTHOur > ExtraOTHours Or (_AlreadyLoggedHoursCTFrequency > _CompTimeHours And ExtraOTHours = 0.0) Then
                        _CompTime = True
                    Else
                        _CompTime = False
                    End If

                    ' Hours are rewritten only when the comp-time limit is crossed; otherwise
                    ' aHours and ExtraHours stay as set.
                    _aHours = RemainingHours
                    _ExtraHours = ExtraCTHOur
                End If

            End If

        End If


        If _IsOTEntry Then
            ' A leave activity code clears the overtime flag, but the hour split already stored is
            ' kept. Slot 4 is Nothing, and VB's string = treats Nothing as equal to empty text, so
            ' an unset ActivityCode also clears the flag.
            For i As Integer = 0 To _CustomizableActivityCodes.Length - 1
                If _ActivityCode = _CustomizableActivityCodes(i) Then
                    _IsOTEntry = False
                    Exit For
                End If
            Next
        End If

        If _CompTime Then
            ' Length - 2 stops at index 3, so slot 4 is skipped and an empty ActivityCode does not
            ' clear the comp-time flag.
            For i As Integer = 0 To _CustomizableActivityCodes.Length - 2
                If _ActivityCode = _CustomizableActivityCodes(i) Then
                    _CompTime = False
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region



End Class
End Namespace
