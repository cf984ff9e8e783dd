' Works out the bill rate and cost rate for one time entry, along with an optional memo, from a
' project row, an activity row and an employee row. The caller must set ProjectTable,
' ActivityTable and EmployeeTable before calling GetRates, because GetRates reads the project row
' and the fee schedule query uses the activity and employee IDs taken from those rows. GetRates
' picks a fee schedule ID, using gf_GetCorrectFSID whenever a delayed schedule (FSID2) is set, and
' then tries to read the matching fee schedule detail. If no schedule applies or no detail row
' matches, it falls back to activity rates or employee rates, depending on the project's
' ACRateSwitch. Every path writes into the shared _BillRate and _CostRate fields, which the
' BillRate and CostRate properties and the ByRef overload then expose.
Namespace GALNOREX_TimeEntry
''' <summary>
''' _BillRate, _CostRate and _Memo are never reset at the start of GetRates. A path that assigns
''' neither rate therefore keeps whatever an earlier call on the same instance left, or the initial
''' 0.
''' </summary>
Public Class RatesForTimeEntry

    ''' <summary>
    ''' The connection is used both by the adapter here and by the mdlGProc helpers, and this class
    ''' neither opens nor closes it itself.
    ''' </summary>
    Private _connection As OleDb.OleDbConnection = Nothing
    Public Sub New(ByVal connection As OleDb.OleDbConnection)
        _connection = connection
    End Sub
#Region "Fee schedule rates"
    ''' <summary>
    ''' Get rates from FeeSchedule details table for a given activityid
    ''' </summary>
    ''' <param name="FSID"></param>
    ''' <remarks></remarks>
    Private Function GetRatesFromFeeSchedule(ByVal FSID As String) As Boolean

        ' The method returns True when a fee schedule detail row matches this activity and
        ' employee, and in that case it sets _Memo and whichever of _BillRate and _CostRate its
        ' branch reaches. It returns False, changing nothing, when no row matches, and GetRates
        ' then falls back to the activity or employee tables.
        Dim ls_FSBillRate As String = String.Empty
        Dim ls_FSCostRate As String = String.Empty
        Dim ls_TempCostRate As String = String.Empty
        Dim ls_FSOTMulti As String = String.Empty
        Dim ls_FSDirectMulti As String = String.Empty
        Dim ls_FSBRMarkup As String = String.Empty
        Dim ls_TempBillRate As String = String.Empty
        Dim ls_FSMemo As String = String.Empty
        Dim lDs As New DataSet

        Dim adp As New OleDb.OleDbDataAdapter

        ' A detail row matches when it names the activity directly or through its activity group,
        ' and the employee directly or through its employee group. Employee (the group member) and
        ' Employee_1 (the employee named on the detail) supply the fallback rates.
        Dim strQuery As String = "SELECT fsd.FSID, fsd.ActivityID, fsd.FSBillRate, fsd.FSCostRate, fsd.FSOTMulti, "
        strQuery += "fsd.EmployeeID, fsd.FSDirectMulti, fsd.EGID, fsd.AGID, fsd.FSBRMarkup, fsd.FSMinHours,fsd.FSMemo, "
        strQuery += "ActivityGroupDetail.ActivityID , EmployeeGroupDetail.EmployeeID, "
        ' EmpCostRate, EmpOTCostRate and DirectEmpCostRate already include the overhead factor, so
        ' later code must not multiply them by it again.
        strQuery += "Employee.EmpBillRate, Employee.EmpCostRate*Employee.OverheadFactor AS EmpCostRate,  "
        strQuery += "Employee.EmpOTBillRate, Employee_1.EmpBillRate AS DirectEmpBillRate, Employee_1.EmpOTCostRate*Employee_1.OverheadFactor AS EmpOTCostRate, "
        strQuery += "Employee_1.EmpCostRate*Employee_1.OverheadFactor AS DirectEmpCostRate "
        strQuery += " FROM Employee RIGHT JOIN (((FeeScheduleDetail AS fsd LEFT JOIN ActivityGroupDetail "
        strQuery += "ON fsd.AGID = ActivityGroupDetail.AGID) LEFT JOIN EmployeeGroupDetail ON "
        strQuery += "fsd.EGID = EmployeeGroupDetail.EGID) LEFT JOIN Employee AS Employee_1 ON "
        strQuery += "fsd.EmployeeID = Employee_1.EmployeeID) ON "
        strQuery += "Employee.EmployeeID = EmployeeGroupDetail.EmployeeID "
        strQuery += " WHERE ((FSID = ?) "
        strQuery += " AND ((fsd.ActivityID = ? OR "
        strQuery += "ActivityGroupDetail.ActivityID = ?) AND "
        strQuery += "(fsd.EmployeeID = ? OR "
        strQuery += "EmployeeGroupDetail.EmployeeID = ?)));"

        ' OleDb binds "?" markers by position, not by name, so these five AddWithValue calls must
        ' stay in the same order as the markers in the WHERE clause.
        Dim cmd As New OleDb.OleDbCommand(strQuery, _connection)
        cmd.Parameters.AddWithValue("@FSID", FSID)
        cmd.Parameters.AddWithValue("@ActivityID", _ActivityID.Trim)
        cmd.Parameters.AddWithValue("@GroupActivityID", _ActivityID.Trim)
        cmd.Parameters.AddWithValue("@EmployeeID", _EmployeeID.Trim)
        cmd.Parameters.AddWithValue("@GroupEmployeeID", _EmployeeID.Trim)
        adp.SelectCommand = cmd

        adp.Fill(lDs, "FSDetail")
        ' An empty result means no detail row applies, and the method returns False before any
        ' field is touched.
        If lDs.Tables("FSDetail").Rows.Count = 0 Then
            Return False
        End If

        ' Only the first row is read, and the query has no ORDER BY, so when several details
        ' match, the provider's row order decides which one wins.
        With lDs.Tables("FSDetail")
            ls_FSBillRate = .Rows(0)("FSBillRate") & ""
            ls_FSCostRate = .Rows(0)("FSCostRate") & ""
            ls_FSOTMulti = .Rows(0)("FSOTMulti") & ""
            ls_FSDirectMulti = .Rows(0)("FSDirectMulti") & ""
            ls_FSBRMarkup = .Rows(0)("FSBRMarkup") & ""
            ls_FSMemo = .Rows(0)("FSMemo") & ""
            _Memo = ls_FSMemo
            ' There are three cases. If the schedule has its own bill rate, that rate is used,
            ' with an OT multiplier applied only for OT. If there is no bill rate but the entry is
            ' OT and has a multiplier, the employee bill rate is scaled. Otherwise the bill rate
            ' is derived from a markup or from a direct multiplier.
            If Not ls_FSBillRate = "" Then
                If Me._IsOT = True Then     'this parameter will be True if the activity is OT, lunch or vacation,sick,holiday
                    ' An OT multiplier of "" or "0" means no scaling. For example, FSBillRate 100
                    ' with FSOTMulti 1.5 gives a bill rate of 150.
                    If Not ls_FSOTMulti = "" And Not ls_FSOTMulti = "0" Then  'employs that multiple bill rates  (select rates first from employee- then Opex)
                        ls_TempBillRate = .Rows(0)("FSBillRate") & ""
                        If ls_TempBillRate = "" Then
                            ls_TempBillRate = .Rows(0)("Employee_1.EmpBillRate")
                        End If
                        ' The product passes through Decimal before it is stored as Double, so it
                        ' is rounded to Decimal precision.
                        _BillRate = Convert.ToDouble(CType(CType(ls_TempBillRate, Double) * CType(.Rows(0)("FSOTMulti"), Double), Decimal))
                        ' The cost rate prefers the schedule's cost and otherwise uses the direct
                        ' employee's OT cost with overhead. Either one is then scaled by the same
                        ' OT multiplier. For example, 40 × 1.5 gives 60.
                        ls_TempCostRate = .Rows(0)("FSCostRate") & ""
                        If ls_TempCostRate = "" Then
                            ls_TempCostRate = .Rows(0)("EmpOTCostRate") & ""
                        End If
                        ls_TempCostRate = Trim(ls_TempCostRate) & ""
                        ' When no cost figure is found, _CostRate keeps its previous value.
                        If ls_TempCostRate = "" Then

                        Else
                            _CostRate = Convert.ToDouble(CType(CType(ls_TempCostRate, Double) * CType(.Rows(0)("FSOTMulti"), Double), Decimal))
                        End If
                    Else
                        ' For OT with no usable multiplier, the schedule rates are used as they
                        ' stand, and a null cost leaves _CostRate unchanged.
                        _BillRate = (CType(.Rows(0)("FSBillRate"), Decimal))
                        If Not IsDBNull(.Rows(0)("FSCostRate")) Then
                            _CostRate = (CType(.Rows(0)("FSCostRate"), Decimal))
                        End If
                    End If
                Else
                    ' For non-OT work, the schedule bill rate is always used. A cost of exactly 0
                    ' counts as "not set" and falls through to the employee's cost.
                    _BillRate = (CType(.Rows(0)("FSBillRate"), Decimal))
                    If Not IsDBNull(.Rows(0)("FSCostRate")) Then
                        'Added for bug no.740
                        If CType(.Rows(0)("FSCostRate"), Decimal) = 0.0 Then
                            ' The group employee's cost includes overhead, but the direct lookup
                            ' below reads the raw EmpCostRate without the overhead factor.
                            If Not IsDBNull(.Rows(0)("EmpCostRate")) Then
                                _CostRate = (CType(.Rows(0)("EmpCostRate"), Decimal))
                            Else
                                'Added for bug no:837
                                Dim ls_Query As String = "SELECT EmpCostRate FROM Employee WHERE EmployeeID = '" & Replace(_EmployeeID.Trim, "'", "''") & "';"
                                ' The employee ID is quoted into the SQL with single quotes
                                ' doubled. The returned text must convert to a number, because
                                ' CType on non-numeric text throws.
                                Dim ls_Rate As String = mdlGProc.gf_ExecuteQueryScalar(ls_Query, _connection)
                                If Not CType(ls_Rate, Double) = 0 Then
                                    _CostRate = CType(ls_Rate, Double)
                                Else
                                    _CostRate = 0
                                End If
                                ' When ACRateSwitch is -1 and the activity has a non-empty
                                ' AC_CostRate, that rate replaces the employee cost found just
                                ' above.
                                If _ProjectTable.Rows(0)("ACRateSwitch") = -1 Then
                                    ls_TempRate = _ActivityTable.Rows(0)("AC_CostRate") & ""
                                    If Not ls_TempRate = "" Then
                                        _CostRate = CType(ls_TempRate, Decimal)
                                    End If
                                End If
                            End If
                        Else
                            _CostRate = (CType(.Rows(0)("FSCostRate"), Decimal))
                        End If
                    Else
                        ' A null schedule cost uses the group employee's overhead-adjusted cost,
                        ' or else leaves _CostRate unchanged.
                        If Not IsDBNull(.Rows(0)("EmpCostRate")) Then
                            _CostRate = (CType(.Rows(0)("EmpCostRate"), Decimal))
                        End If
                    End If

                End If

            ElseIf (_IsOT = True And Not ls_FSOTMulti = "") Then
                '(select rates first from employee- then Opex)
                ls_TempBillRate = .Rows(0)("FSBillRate") & ""

                ' FSBillRate is always empty in this branch, so the bill rate really comes from
                ' the group employee and then from the directly named employee. Here a multiplier
                ' of "0" is not excluded and produces a bill rate of 0.
                If ls_TempBillRate = "" Then
                    ls_TempBillRate = .Rows(0)("EmpBillRate") & ""
                    If ls_TempBillRate = "" Then
                        ls_TempBillRate = .Rows(0)("DirectEmpBillRate") & ""
                    End If
                End If
                _BillRate = Convert.ToDouble(CType(CType(ls_TempBillRate, Double) * CType(.Rows(0)("FSOTMulti"), Double), Decimal))

                ' The cost rate follows the same rule as in the OT branch above: the schedule
                ' cost, or else the direct employee's OT cost with overhead, scaled by FSOTMulti.
                ls_TempCostRate = .Rows(0)("FSCostRate") & ""
                If ls_TempCostRate = "" Then
                    ls_TempCostRate = .Rows(0)("EmpOTCostRate") & ""
                End If

                ls_TempCostRate = Trim(ls_TempCostRate) & ""
                If ls_TempCostRate = "" Then

                Else
                    _CostRate = Convert.ToDouble(CType(CType(ls_TempCostRate, Double) * CType(.Rows(0)("FSOTMulti"), Double), Decimal))

                End If

            Else
                'select rates first from employee- then Opex
                If ls_FSBRMarkup <> "" Then
                    ' A markup takes priority over a direct multiplier. For example, EmpBillRate
                    ' 80 × FSBRMarkup 1.25 gives 100. When the group employee's rate is null, the
                    ' direct employee's rate is used.
                    _BillRate = Convert.ToDouble(CType(CType(IIf(IsDBNull(.Rows(0)("EmpBillRate")), .Rows(0)("DirectEmpBillRate"), .Rows(0)("EmpBillRate")), Double) * CType(.Rows(0)("FSBRMarkup"), Double), Decimal))
                ElseIf ls_FSDirectMulti <> "" Then
                    ' The bill rate is derived from cost. For example, an overhead-adjusted cost
                    ' of 40 × FSDirectMulti 2.5 gives 100. If neither a markup nor a direct
                    ' multiplier is set, _BillRate keeps its previous value.
                    _BillRate = Convert.ToDouble(CType(CType(IIf(IsDBNull(.Rows(0)("EmpCostRate")), .Rows(0)("DirectEmpCostRate"), .Rows(0)("EmpCostRate")), Double) * CType(.Rows(0)("FSDirectMulti"), Double), Decimal))
                End If

                ' A cost of 0 counts as "not set" and tries the group employee's cost and then the
                ' direct employee's cost, and a null cost tries only the group employee's cost.
                If Not IsDBNull(.Rows(0)("FSCostRate")) Then
                    'Added for bug no.740
                    If CType(.Rows(0)("FSCostRate"), Decimal) = 0.0 Then
                        If Not IsDBNull(.Rows(0)("EmpCostRate")) Then
                            _CostRate = (CType(.Rows(0)("EmpCostRate"), Decimal))
                        ElseIf Not IsDBNull(.Rows(0)("DirectEmpCostRate")) Then
                            _CostRate = (CType(.Rows(0)("DirectEmpCostRate"), Decimal))
                        End If

                    Else
                        _CostRate = (CType(.Rows(0)("FSCostRate"), Decimal))

                    End If
                Else
                    If Not IsDBNull(.Rows(0)("EmpCostRate")) Then
                        _CostRate = (CType(.Rows(0)("EmpCostRate"), Decimal))
                    End If
                End If

            End If

        End With

        Return True
    End Function
#End Region



    ''' <summary>
    ''' This method is used when ACRateSwitch is -1: activity rates come first, and a rate of
    ''' exactly 0 on the activity defers to the employee row. An empty activity rate leaves the
    ''' field unchanged.
    ''' </summary>
    Private Sub GetRatesFromActivityTable()
        ' The OT rates apply only when the entry is OT and the IGNORE flag is off. Every other
        ' combination takes the ElseIf branch, so one branch always runs.
        If Me._IsOT = True And _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = False Then '(select rates first from activity - then employee)

            ls_TempRate = _ActivityTable.Rows(0)("OTBR") & ""
            If Not ls_TempRate = "" Then
                ' An OTBR of 0 uses the employee's OT bill rate, and any other value is used as it
                ' stands.
                If CType(ls_TempRate, Decimal) = 0 Then
                    _BillRate = _EmployeeTable.Rows(0)("EmpOTBillRate")     'then activity
                Else
                    _BillRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
                End If
            End If
            ls_TempRate = _EmployeeTable.Rows(0)("EmpOTCostRate") & ""
            ' The OT cost always comes from the employee and is multiplied by OverHeadFactor,
            ' which counts as 1 when null. For example, 30 × 1.2 gives 36.
            If Not ls_TempRate = "" Then ls_TempRate = _EmployeeTable.Rows(0)("EmpOTCostRate") * IIf(_EmployeeTable.Rows(0)("OverHeadFactor") Is DBNull.Value, 1, _EmployeeTable.Rows(0)("OverHeadFactor"))
            If Not ls_TempRate = "" Then
                ' A zero OT cost leaves _CostRate unchanged.
                If Not CType(ls_TempRate, Decimal) = 0 Then
                    _CostRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
                End If
            End If
        ElseIf (_IsOT = True And _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = True) Or _IsOT = False Then
            ' A non-zero AC_BillRate is used as it stands, and only the employee fallback reads
            ' EmpBillRate.
            ls_TempRate = _ActivityTable.Rows(0)("AC_BillRate") & ""
            If Not ls_TempRate = "" Then
                If CType(ls_TempRate, Decimal) = 0 Then
                    _BillRate = _EmployeeTable.Rows(0)("EmpBillRate")               'then activity
                Else
                    _BillRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
                End If
            End If

            ls_TempRate = _ActivityTable.Rows(0)("AC_CostRate") & ""
            If Not ls_TempRate = "" Then
                If CType(ls_TempRate, Decimal) = 0 Then
                    ' Overhead is applied only to the employee fallback cost, not to a non-zero
                    ' AC_CostRate taken from the activity.
                    _CostRate = _EmployeeTable.Rows(0)("EmpCostRate") * IIf(_EmployeeTable.Rows(0)("OverHeadFactor") Is DBNull.Value, 1, _EmployeeTable.Rows(0)("OverHeadFactor"))
                Else
                    _CostRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This method is used when ACRateSwitch is not -1 and takes its rates from the employee row
    ''' alone. Cost rates are always multiplied by OverHeadFactor, which counts as 1 when null.
    ''' </summary>
    Private Sub GetRatesFromEmployeeTable()
        If Me._IsOT = True And _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = False Then '(select rates first from activity - then employee)
            ' A null EmpOTBillRate becomes 0, which converts to non-empty text, so the bill rate
            ' is set to 0.
            ls_TempRate = IIf(_EmployeeTable.Rows(0)("EmpOTBillRate") Is DBNull.Value, 0, _EmployeeTable.Rows(0)("EmpOTBillRate"))
            If Not ls_TempRate = "" Then
                _BillRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
            Else
                ls_TempRate = _EmployeeTable.Rows(0)("EmpBillRate")                 'then activity
                If Not ls_TempRate = "" Then
                    _BillRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
                End If
            End If

            ls_TempRate = IIf(_EmployeeTable.Rows(0)("EmpOTCostRate") Is DBNull.Value, 0, _EmployeeTable.Rows(0)("EmpOTCostRate"))
            If Not ls_TempRate = "" Then
                _CostRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
            End If
            ' The OT cost was just set, with 0 when null, so the result is EmpOTCostRate ×
            ' overhead. For example, 30 × 1.2 gives 36.
            _CostRate = _CostRate * IIf(_EmployeeTable.Rows(0)("OverHeadFactor") Is DBNull.Value, 1, _EmployeeTable.Rows(0)("OverHeadFactor"))

        ElseIf (_IsOT = True And _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = True) Or _IsOT = False Then
            ' ToString turns a null EmpBillRate into "", which leaves _BillRate unchanged.
            ls_TempRate = _EmployeeTable.Rows(0)("EmpBillRate").ToString
            If Not ls_TempRate = "" Then
                _BillRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
            End If

            ls_TempRate = _EmployeeTable.Rows(0)("EmpCostRate")
            If Not ls_TempRate = "" Then
                _CostRate = Convert.ToDouble(CType(ls_TempRate, Decimal))
            End If
            ' The cost rate is multiplied by overhead after it is assigned. For example, 50 × 1.1
            ' gives 55.
            _CostRate = _CostRate * IIf(_EmployeeTable.Rows(0)("OverHeadFactor") Is DBNull.Value, 1, _EmployeeTable.Rows(0)("OverHeadFactor"))
        End If
    End Sub

    ''' <summary>
    ''' This overload is the same as GetRates() but also copies the final rates into the caller's
    ''' variables.
    ''' </summary>
    Public Sub GetRates(ByRef BillRate As Double, ByRef CostRate As Double)
        'first check if project has retainer 3-20-01

        Dim ls_FSID As String = String.Empty
        Dim Dbl_Retainer As Double = 0.0
        Dbl_Retainer = IIf(IsDBNull(_ProjectTable.Rows(0)("calc_RetainerPaid")), 0.0, _ProjectTable.Rows(0)("calc_RetainerPaid")) - IIf(IsDBNull(_ProjectTable.Rows(0)("ProjectRetainApply")), 0.0, _ProjectTable.Rows(0)("ProjectRetainApply"))
        '20021121: we want to have it look to see if there is a date in the delayed field.
        _FSID = IIf(IsDBNull(_ProjectTable.Rows(0)("FSID")), String.Empty, _ProjectTable.Rows(0)("FSID"))
        ' A null FSID or FSID2 becomes String.Empty, so the checks below only need to test for
        ' emptiness.
        _DFSID = IIf(IsDBNull(_ProjectTable.Rows(0)("FSID2")), String.Empty, _ProjectTable.Rows(0)("FSID2"))
        ' Whenever FSID2 is set, the choice goes through gf_GetCorrectFSID, which reads both IDs
        ' again from the database. With only FSID set, FSID is used directly.
        If Not _FSID.Equals(String.Empty) And Not _DFSID.Equals(String.Empty) Then
            ls_FSID = gf_GetCorrectFSID(_ProjectTable.Rows(0)("ProjectID"))
        ElseIf Not _FSID.Equals(String.Empty) And _DFSID.Equals(String.Empty) Then
            ls_FSID = _FSID
        ElseIf _FSID.Equals(String.Empty) And Not _DFSID.Equals(String.Empty) Then
            ls_FSID = gf_GetCorrectFSID(_ProjectTable.Rows(0)("ProjectID"))
        End If

        ' An empty ID means no schedule applies. That happens when both IDs are empty, or when
        ' only FSID2 is set and gf_GetCorrectFSID returns the empty FSID. In that case the rates
        ' come from the tables.
        If ls_FSID.Length > 0 Then
            If Not GetRatesFromFeeSchedule(ls_FSID) Then
                If _ProjectTable.Rows(0)("ACRateSwitch") = -1 Then
                    '(select rates first from activity - then employee)
                    GetRatesFromActivityTable()
                Else
                    'select rates first from employee- then Opex
                    GetRatesFromEmployeeTable()
                End If
            End If
        Else
            If _ProjectTable.Rows(0)("ACRateSwitch") = -1 Then
                '(select rates first from activity - then employee)
                GetRatesFromActivityTable()
            Else
                'select rates first from employee- then Opex
                GetRatesFromEmployeeTable()
            End If

        End If
        ' Whatever branch ran, these are the instance's current rate fields, which may still hold
        ' values from a previous call.
        BillRate = _BillRate
        CostRate = _CostRate
    End Sub
#Region "Fee schedule selection"
    ''''7-16-02
    ''''8-22-04
    Public Function gf_GetCorrectFSID(ByVal pProjectID As String) As String

        Dim ls_FSID2 As String = String.Empty
        Dim ls_Temp As String = String.Empty
        Dim ls_FSID As String = String.Empty
        ' Single quotes are doubled so the project ID can sit inside a SQL string literal.
        Dim ls_SafeProjectID As String = Replace(pProjectID, "'", "''")

        Dim ls_Query As String = "SELECT FSID, FSID2 FROm Project WHERE ProjectID = '" & ls_SafeProjectID & "';"
        Dim dt As DataTable = mdlGProc.gf_GetDataTable(_connection, ls_Query, 0, 10, 100, True)

        ' A null table yields String.Empty, and so does a project with neither schedule set. When
        ' only FSID is set, it is returned without checking any trigger.
        If Not dt Is Nothing Then
            ls_FSID = dt.Rows(0)("FSID") & ""
            ls_FSID2 = dt.Rows(0)("FSID2") & ""
            If ls_FSID = "" And ls_FSID2 = "" Then
                Return String.Empty
            ElseIf Not ls_FSID2 = "" Then
                ' When a delayed schedule (FSID2) exists, the trigger settings decide whether it
                ' has taken effect.
                ls_Query = "SELECT DelayFSTriggerType, DelayFSTriggerValue,ProjectBillSchedFreq,ProjectBillSchedRecurrAmt,ProjectConType " 'Added here 
                ls_Query += "FROM Project WHERE ProjectID = '" & ls_SafeProjectID & "';"

                dt = mdlGProc.gf_GetDataTable(_connection, ls_Query, 0, 10, 100, True)

                If Not dt Is Nothing Then
                    Dim ls_ProjectBillSchedFreq As String = dt.Rows(0)("ProjectBillSchedFreq") & "" 'Added here 
                    Dim ls_ProjectConType As String = dt.Rows(0)("ProjectConType") & "" 'Added here 
                    Dim ldec_ProjectBillSchedRecurrAmt As Decimal 'Added here 

                    If Not IsDBNull(dt.Rows(0)("ProjectBillSchedRecurrAmt")) Then
                        ldec_ProjectBillSchedRecurrAmt = dt.Rows(0)("ProjectBillSchedRecurrAmt") 'Added here 
                    Else
                        ldec_ProjectBillSchedRecurrAmt = 0
                    End If 'Ended here 

                    ' A null trigger type becomes 0, which is handled by Case Else below.
                    Dim li_DSTT As Short
                    If Not IsDBNull(dt.Rows(0)("DelayFSTriggerType")) Then
                        li_DSTT = CType(dt.Rows(0)("DelayFSTriggerType"), Short)
                    Else
                        li_DSTT = 0
                    End If

                    Dim ldec_DelayFSTriggerValue As Decimal
                    ' A null trigger value falls back to the recurring billing amount only when
                    ' the trigger type is 0. For any other type it becomes 0.
                    If Not IsDBNull(dt.Rows(0)("DelayFSTriggerValue")) Then
                        ldec_DelayFSTriggerValue = CType(dt.Rows(0)("DelayFSTriggerValue"), Decimal)
                    ElseIf li_DSTT = 0 Then
                        ldec_DelayFSTriggerValue = ldec_ProjectBillSchedRecurrAmt 'Here it was ProjectBillSchedRecurrAmt field instead of ldec_ProjectBillSchedRecurrAmt
                    Else
                        ldec_DelayFSTriggerValue = 0
                    End If

                    ' The recurring amount defaults to the trigger value. For example, a recurring
                    ' amount of 0 with a trigger value of 5000 gives 5000, which Case 1 then
                    ' compares against.
                    If ldec_ProjectBillSchedRecurrAmt = 0 And ldec_DelayFSTriggerValue > 0 Then
                        ldec_ProjectBillSchedRecurrAmt = ldec_DelayFSTriggerValue 'Added here 
                    End If
                    Dim ldbl_ProjectLastBillAmount As String 'Here it was double type insted of as string type

                    Select Case li_DSTT
                        Case 1
                            ' The sum covers billable entries (TEBill = -1) whose bill status is
                            ' 'N', null or empty. These are the entries not yet billed.
                            ls_Query = "SELECT SUM(TEHours*TEBillRate) FROM TimeEntry "
                            ls_Query += "WHERE (TEBill = -1) AND (ProjectID = '" & ls_SafeProjectID & "') "
                            ls_Query += "AND ((TEBillStatus = 'N') OR (TEBillStatus is Null) OR (TEBillStatus = ''));"
                            ldbl_ProjectLastBillAmount = mdlGProc.gf_ExecuteQueryScalar(ls_Query, _connection)
                            If Not ldbl_ProjectLastBillAmount = "" Then
                                ' Case 1 compares the unbilled amount with the recurring amount.
                                ' For example, 5200 ≥ 5000 selects FSID2, and an empty result
                                ' keeps FSID.
                                If CType(ldbl_ProjectLastBillAmount, Double) >= ldec_ProjectBillSchedRecurrAmt Then 'earlier variable ProjectBillSchedRecurrAmt as added in query so I had to change it
                                    ls_Temp = ls_FSID2
                                Else
                                    ls_Temp = ls_FSID
                                End If
                            Else
                                ls_Temp = ls_FSID
                            End If
                        Case 2
                            ' Case 2 compares unbilled hours with the trigger value. For example,
                            ' 42.5 hours ≥ 40 selects FSID2.
                            ls_Query = "SELECT SUM(TEHours) FROM TimeEntry "
                            ls_Query += "WHERE (TEBill = -1) AND (ProjectID = '" & ls_SafeProjectID & "') "
                            ls_Query += "AND ((TEBillStatus = 'N') OR (TEBillStatus is Null) OR (TEBillStatus = ''));"
                            ldbl_ProjectLastBillAmount = mdlGProc.gf_ExecuteQueryScalar(ls_Query, _connection)
                            If Not ldbl_ProjectLastBillAmount = "" Then
                                If CType(ldbl_ProjectLastBillAmount, Double) >= ldec_DelayFSTriggerValue Then
                                    ls_Temp = ls_FSID2
                                Else
                                    ls_Temp = ls_FSID
                                End If
                            Else
                                ls_Temp = ls_FSID
                            End If
                        Case 3
                            ' Case 3 computes the same unbilled amount as Case 1, but compares it
                            ' with the trigger value instead of the recurring amount.
                            ls_Query = "SELECT SUM(TEHours*TEBillRate) FROM TimeEntry "
                            ls_Query += "WHERE (TEBill = -1) AND (ProjectID = '" & ls_SafeProjectID & "') "
                            ls_Query += "AND ((TEBillStatus = 'N') OR (TEBillStatus is Null) OR (TEBillStatus = ''));"
                            ldbl_ProjectLastBillAmount = mdlGProc.gf_ExecuteQueryScalar(ls_Query, _connection)
                            If Not ldbl_ProjectLastBillAmount = "" Then
                                If CType(ldbl_ProjectLastBillAmount, Double) >= ldec_DelayFSTriggerValue Then
                                    ls_Temp = ls_FSID2
                                Else
                                    ls_Temp = ls_FSID
                                End If
                            Else
                                ls_Temp = ls_FSID
                            End If
                        Case Else
                            ' For type 0 or any other type, the delayed schedule takes over once
                            ' gp_CheckRetainer returns 0 or less. Otherwise FSID stays in effect.
                            If mdlGProc.gp_CheckRetainer(pProjectID) <= 0 Then
                                ls_Temp = ls_FSID2
                            Else
                                ls_Temp = ls_FSID
                            End If
                    End Select
                    dt = Nothing
                Else
                    ls_Temp = ls_FSID
                End If
                ' This can be an empty FSID when only FSID2 is set and the trigger has not been
                ' reached.
                Return ls_Temp
            Else
                Return ls_FSID
            End If
        Else
            Return String.Empty
        End If
    End Function
#End Region
    ''' <summary>
    ''' This overload follows the same selection and fallback as the ByRef version, and callers read
    ''' the results from the BillRate and CostRate properties.
    ''' </summary>
    Public Sub GetRates()

        'first check if project has retainer 3-20-01

        Dim ls_FSID As String = String.Empty
        Dim Dbl_Retainer As Double = 0.0
        Dbl_Retainer = IIf(IsDBNull(_ProjectTable.Rows(0)("calc_RetainerPaid")), 0.0, _ProjectTable.Rows(0)("calc_RetainerPaid")) - IIf(IsDBNull(_ProjectTable.Rows(0)("ProjectRetainApply")), 0.0, _ProjectTable.Rows(0)("ProjectRetainApply"))
        '20021121: we want to have it look to see if there is a date in the delayed field.
        _FSID = IIf(IsDBNull(_ProjectTable.Rows(0)("FSID")), String.Empty, _ProjectTable.Rows(0)("FSID"))
        _DFSID = IIf(IsDBNull(_ProjectTable.Rows(0)("FSID2")), String.Empty, _ProjectTable.Rows(0)("FSID2"))
        If Not _FSID.Equals(String.Empty) And Not _DFSID.Equals(String.Empty) Then
            ls_FSID = gf_GetCorrectFSID(_ProjectTable.Rows(0)("ProjectID"))
        ElseIf Not _FSID.Equals(String.Empty) And _DFSID.Equals(String.Empty) Then
            ls_FSID = _FSID
        ElseIf _FSID.Equals(String.Empty) And Not _DFSID.Equals(String.Empty) Then
            ls_FSID = gf_GetCorrectFSID(_ProjectTable.Rows(0)("ProjectID"))
        End If
        If ls_FSID.Length > 0 Then
            If Not GetRatesFromFeeSchedule(ls_FSID) Then
                If _ProjectTable.Rows(0)("ACRateSwitch") = -1 Then
                    '(select rates first from activity - then employee)                    
                    GetRatesFromActivityTable()
                Else
                    'select rates first from employee- then Opex
                    GetRatesFromEmployeeTable()
                End If
            End If

        Else
            If _ProjectTable.Rows(0)("ACRateSwitch") = -1 Then
                '(select rates first from activity - then employee)
                GetRatesFromActivityTable()
            Else
                'select rates first from employee- then Opex
                GetRatesFromEmployeeTable()
            End If
        End If
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The OT flag is read by all three rate sources to switch between regular and OT rates.
    ''' </summary>
    Private _IsOT As Boolean = False
    Public Property IsOverTime() As Boolean
        Get
            Return _IsOT
        End Get
        Set(ByVal Value As Boolean)
            _IsOT = Value
        End Set
    End Property

    ''' <summary>
    ''' The bill rate is written only by the rate methods, so it holds 0 until a path assigns it.
    ''' </summary>
    Private _BillRate As Double = 0
    Public ReadOnly Property BillRate() As Double
        Get
            Return _BillRate
        End Get
    End Property
    Private _CostRate As Double = 0
    Public ReadOnly Property CostRate() As Double
        Get
            Return _CostRate
        End Get
    End Property

    ''' <summary>
    ''' When set, OT entries use the regular activity and employee rates. This flag has no effect on
    ''' the fee schedule path.
    ''' </summary>
    Private _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL As Boolean = False
    Public Property IGNORE_OTRatesFor_COMP_VAC_SICK_HOL() As Boolean
        Get
            Return _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL
        End Get

        Set(ByVal Value As Boolean)
            _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = Value
        End Set
    End Property

    ''' <summary>
    ''' The memo is set from FSMemo whenever a fee schedule detail row matches, and is otherwise
    ''' left as it was.
    ''' </summary>
    Private _Memo As String = String.Empty
    Public Property Memo() As String
        Get
            Return _Memo
        End Get
        Set(ByVal Value As String)
            _Memo = Value
        End Set
    End Property

    Private _ProjectTable As DataTable = Nothing
    Public Property ProjectTable() As DataTable
        Get
            Return _ProjectTable
        End Get
        Set(ByVal Value As DataTable)
            _ProjectTable = Value
            ' The setter reads the ID from row 0, so the table must hold at least one row.
            _ProjectID = _ProjectTable.Rows(0)("ProjectID")
        End Set
    End Property

    Private _ActivityTable As DataTable = Nothing
    Public Property ActivityTable() As DataTable
        Get
            Return _ActivityTable
        End Get
        Set(ByVal Value As DataTable)
            _ActivityTable = Value
            ' This stores the activity ID that the fee schedule query binds, after trimming, for
            ' both its direct and group activity tests.
            _ActivityID = _ActivityTable.Rows(0)("ActivityID")
        End Set
    End Property

    Private _EmployeeTable As DataTable = Nothing
    Public Property EmployeeTable() As DataTable
        Get
            Return _EmployeeTable
        End Get
        Set(ByVal Value As DataTable)
            _EmployeeTable = Value
            ' This stores the employee ID used by the fee schedule query and by the direct
            ' EmpCostRate lookup.
            _EmployeeID = _EmployeeTable.Rows(0)("EmployeeID")
        End Set
    End Property
#End Region

    ''' <summary>
    ''' This is scratch text shared by GetRatesFromFeeSchedule and both table methods. Each one
    ''' overwrites it before reading it, so its value between calls means nothing.
    ''' </summary>
    Dim ls_TempRate As String = String.Empty
    Private _EmployeeID As String = String.Empty
    Private _ProjectID As String = String.Empty
    Private _ActivityID As String = String.Empty
    ''' <summary>
    ''' GetRates fills _FSID and _DFSID from the project row's FSID and FSID2, with String.Empty
    ''' when null.
    ''' </summary>
    Private _FSID As String = String.Empty
    Private _DFSID As String = String.Empty



End Class
End Namespace
