' Provides shared time-entry helpers that round hour values to a time increment, map clock-time
' strings to minute offsets, check that project, employee and activity IDs exist, and turn minute
' offsets back into 12-hour clock text. Rounding reads the session's "No_Decimals" setting, so it
' needs a live HttpContext with a session. ID validation queries through the thread-static
' connection that the constructor stores. GetTimeSlotValue yields minutes since midnight when the
' slot step divides 60, which is the scale ConvertToTimeFormat reads.
Imports System.Web

Namespace GALNOREX_TimeEntry
Public Class GeneralTimeEntry

#Region "Global Variables"
    ''' <summary>
    ''' Shared per thread, so each new GeneralTimeEntry replaces the connection used by every shared
    ''' call on the same thread, including ReqFieldValidator; one must be constructed on that thread
    ''' before that method runs.
    ''' </summary>
    <ThreadStatic()> Private Shared _connection As OleDb.OleDbConnection = Nothing
#End Region

#Region "Constructor"

    Public Sub New(ByVal connection As OleDb.OleDbConnection)
        _connection = connection
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Rounds only the fractional part of hours up to a whole number of increments and adds it back
    ''' to the integer part. For example, hours 2.3 with increment 0.25 gives a fraction of 0.3 and
    ''' a remainder of 0.05. That makes one full step, and the remainder adds a second, so the
    ''' result is 2 + 0.5 = 2.5.
    ''' </summary>
    Public Shared Function RedoHours(ByVal hours As Double, ByVal fdbl_TimeIncr As Decimal) As Decimal
        On Error Resume Next
        RedoHours = hours
        Dim fobj_Hours As Object
        ' An increment of zero returns the hours unchanged, and increments at or below 0.017
        ' (including negatives) are only formatted to the session's decimal count.
        If fdbl_TimeIncr = 0 Then
            fobj_Hours = hours
        ElseIf fdbl_TimeIncr <= 0.017 Then
            fobj_Hours = FormatNumber(hours, HttpContext.Current.Session.Item("No_Decimals"))
        Else

            fobj_Hours = Int(hours)
            Dim fdbl_TmpAnchor As Object = hours - Int(hours)
            Dim fdbl_Reminder As Double = fdbl_TmpAnchor Mod fdbl_TimeIncr
            Dim fint_TimeIncr As Integer = (fdbl_TmpAnchor - fdbl_Reminder) / fdbl_TimeIncr
            ' Remainders up to 0.0049 are treated as floating-point noise and do not add a step,
            ' so the fraction is not pushed up by a whole increment.
            If fdbl_Reminder > 0.0049 Then
                fint_TimeIncr = fint_TimeIncr + 1
            End If
            ' Truncating at four decimal places before rounding to No_Decimals drops binary
            ' residue from the step multiplication.
            fdbl_TmpAnchor = Int(fint_TimeIncr * fdbl_TimeIncr * 10000)
            fdbl_TmpAnchor = Math.Round((fdbl_TmpAnchor / 10000), HttpContext.Current.Session.Item("No_Decimals"), MidpointRounding.AwayFromZero)
            fobj_Hours = CDbl(fobj_Hours) + CDbl(fdbl_TmpAnchor)

        End If
        RedoHours = fobj_Hours


    End Function

    ''' <summary>
    ''' Converts a time such as "01:10:00 AM" into minutes since midnight, rounded to the nearest
    ''' slot. The counter j walks hour 12, then hours 1 to 11, adding incer for every slot, with the
    ''' AM pass (k = 0) running before the PM pass. With incer 15, 1:10 AM passes 4 slots of hour 12
    ''' (j = 60). It then lands in slot 0–15 of hour 1, and 10 ≥ 7.5 returns 75. If no slot matches,
    ''' the default of 0 is returned.
    ''' </summary>
    Public Shared Function GetTimeSlotValue(ByVal TTime As String, ByVal mintimeincr As String, ByVal SSTimeIncr As String) As Integer
        On Error Resume Next
        Dim StrArr As Array
        StrArr = TTime.Split(":"c)
        Dim TimeSingment As Integer = 1
        ' The AM/PM marker is expected in the third colon-separated part, and any part without
        ' "AM" is counted as PM.
        If StrArr(2).ToString.Contains("AM") = True Then
            TimeSingment = 0
        End If
        Dim mhr As Integer = CInt(StrArr(0))
        Dim mmin As Integer = CInt((StrArr(1)))
        Dim j As Integer = 0
        Dim incer As Integer = 25
        Dim SSTmp As String = "15"
        SSTmp = SSTimeIncr
        ' A slot size of "0", blank, or below 1 falls back to 15 minutes.
        If SSTmp <> "0" And SSTmp.Trim <> "" Then
            SSTmp = SSTmp
        Else
            SSTmp = "15"
        End If
        incer = CInt(SSTmp)
        If incer < 1 Then
            incer = 15
        End If
        Dim h As String = mintimeincr

        For k As Integer = 0 To 1
            For i As Integer = 12 To 12
                For jj As Integer = 0 To 59 Step incer
                    Select Case k
                        Case 0
                            If mhr = i And TimeSingment = k Then
                                If mmin >= jj And mmin <= jj + incer Then
                                    ' This compares the minute with the slot midpoint: at or past
                                    ' the midpoint it rounds up to the next slot, otherwise down.
                                    If mmin >= (jj + (jj + incer)) / 2 Then
                                        GetTimeSlotValue = j + incer
                                    Else
                                        GetTimeSlotValue = j
                                    End If
                                    Exit Function
                                Else

                                    j = j + incer
                                End If
                            Else
                                j = j + incer
                            End If
                        Case 1
                            If mhr = i And TimeSingment = k Then
                                If mmin >= jj And mmin <= jj + incer Then
                                    If mmin >= (jj + (jj + incer)) / 2 Then
                                        GetTimeSlotValue = j + incer
                                    Else
                                        GetTimeSlotValue = j
                                    End If
                                    Exit Function
                                Else
                                    j = j + incer
                                End If
                            Else
                                j = j + incer
                            End If
                    End Select

                Next
            Next
            For i As Integer = 1 To 11
                For jj As Integer = 0 To 59 Step incer
                    Select Case k
                        Case 0
                            If mhr = i And TimeSingment = k Then
                                If mmin >= jj And mmin <= jj + incer Then
                                    If mmin >= (jj + (jj + incer)) / 2 Then
                                        GetTimeSlotValue = j + incer
                                    Else
                                        GetTimeSlotValue = j
                                    End If
                                    Exit Function
                                Else
                                    j = j + incer
                                End If
                            Else
                                j = j + incer
                            End If
                        Case 1
                            If mhr = i And TimeSingment = k Then
                                If mmin >= jj And mmin <= jj + incer Then
                                    If mmin >= (jj + (jj + incer)) / 2 Then
                                        GetTimeSlotValue = j + incer
                                    Else
                                        GetTimeSlotValue = j
                                    End If

                                    Exit Function
                                Else

                                    j = j + incer
                                End If
                            Else
                                j = j + incer
                            End If

                    End Select
                Next
            Next
        Next
    End Function

    ''' <summary>
    ''' Returns False at the first ID whose row count is zero or empty, checking project, then
    ''' employee, then activity. Single quotes are doubled before each ID is embedded in its query.
    ''' </summary>
    Public Shared Function ReqFieldValidator(ByVal Proj As String, ByVal Act As String, ByVal Emp As String) As Boolean
        ' Check Project for input
        Dim val As Object = mdlGProc.gf_ExecuteQueryScalar("SELECT COUNT(*) FROM PROJECT WHERE PROJECTID = '" & Replace(Proj, "'", "''") & "'", _connection)
        If val = "" Or val = 0 Then
            Return False
        End If
        ' Check Employee for input
        val = mdlGProc.gf_ExecuteQueryScalar("SELECT COUNT(*) FROM EMPLOYEE WHERE EMPLOYEEID = '" & Replace(Emp, "'", "''") & "'", _connection)
        If val = "" Or val = 0 Then
            Return False
        End If
        ' Check Activity for input
        val = mdlGProc.gf_ExecuteQueryScalar("SELECT COUNT(*) FROM ACTIVITY WHERE ACTIVITYID = '" & Replace(Act, "'", "''") & "'", _connection)
        If val = "" Or val = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads TimeStr as minutes since midnight. For example, 810 gives Hr 13 and Min 30, which
    ''' becomes "01:30 PM", and 0 becomes "12:00 AM".
    ''' </summary>
    Public Function ConvertToTimeFormat(ByVal TimeStr As Double) As String
        Dim Hr As Int16 = TimeStr \ 60
        Dim Min As Int16 = TimeStr - (Hr * 60)
        If Hr = 0 Then
            Return Format(12, "00") & ":" & Format(Min, "00") & " AM"
        ElseIf Hr = 12 Then
            Return Format(12, "00") & ":" & Format(Min, "00") & " PM"
        ElseIf Hr >= 1 And Hr <= 11 Then
            Return Format(Hr, "00") & ":" & Format(Min, "00") & " AM"
        ElseIf Hr > 12 And Hr <= 23 Then
            Return Format(Hr - 12, "00") & ":" & Format(Min, "00") & " PM"
        End If
        ' Hours outside 0–23, from negative input or input of 1440 and over, fall through to an
        ' empty string.
        Return String.Empty
    End Function
#End Region

End Class
End Namespace
