Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data.OleDb
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Globalization


Partial Public Module mdlGProc
    Public Function gf_ExecuteQueryScalar(ByVal pString As String, ByVal pCN As OleDbConnection, ByVal pdataType As String) As Double
        'Executes a Query
        Dim cmd As OleDbCommand ' our very important query engine
        Dim objReturn As Object ' hold our return value
        Dim fStrReturn As String = String.Empty
        Dim fDblReturn As Double = 0.0

        'return zero if no string sent
        If pString.Trim() = String.Empty Then Return 0.0

        'Open the connection if not already opened
        'some times passes a closed connection
        If pCN.State = ConnectionState.Closed Then pCN.Open()

        'Create our engine command
        cmd = New OleDbCommand(pString, pCN)

        Try
            'Execute the query
            objReturn = cmd.ExecuteScalar()

            'Check if query returns any thing
            If IsDBNull(objReturn) = True Or objReturn Is Nothing Then
                Return 0.0
            Else
                fDblReturn = Convert.ToDouble(objReturn)
                Return fDblReturn
            End If
        Catch ex As Exception
            'return zero
            Return 0.0
        Finally
            'destory our engine
            cmd = Nothing
        End Try
    End Function


    Public Sub BindGrid(ByRef grid As DataGrid, ByRef pTable As DataTable)
        grid.DataSource = Nothing
        grid.DataSource = pTable
        grid.DataBind()

    End Sub

    Public Function gf_GetDataTable(ByRef pcnGlobal As OleDbConnection, ByVal SQL As String, ByVal pCurrentPage As Int16, ByVal pPageSize As Int16, ByVal maxRecords As Integer, Optional ByVal GetAllRows As Boolean = False) As DataTable

        Dim m_da As OleDbDataAdapter
        Dim m_ds As DataSet
        Dim m_dt As DataTable
        Dim mpCurrentStartRow As Int32

        m_da = New OleDbDataAdapter(SQL, pcnGlobal)
        m_ds = New DataSet
        m_dt = New DataTable

        mpCurrentStartRow = CInt(pCurrentPage) * pPageSize

        Try
            m_ds.EnforceConstraints = False
            If GetAllRows = True Then
                If maxRecords > 0 Then
                    m_da.Fill(m_ds, 0, maxRecords, "WS")
                Else
                    m_da.Fill(m_ds, "WS")
                End If
                m_dt = m_ds.Tables("WS")
                Return m_dt
            Else
                'fill Data Sets
                m_da.Fill(m_ds, mpCurrentStartRow, pPageSize, "WS")

                m_dt = m_ds.Tables("WS")
                Return m_dt
            End If

        Catch ex As Exception
            Return Nothing
        Finally
            'destroy our engines
            m_dt.Dispose()
            m_ds.Dispose()
            m_da.Dispose()
        End Try

    End Function

    Public Function gf_GetDataTable2(ByRef pcnGlobal As OleDbConnection, ByVal SQL As String) As DataTable

        Dim m_da As OleDbDataAdapter
        Dim m_ds As DataSet
        Dim m_dt As DataTable
        Dim mpCurrentStartRow As Int32

        m_da = New OleDbDataAdapter(SQL, pcnGlobal)
        m_ds = New DataSet
        m_dt = New DataTable

        Try
            m_ds.EnforceConstraints = False
            'fill Data Sets
            m_da.Fill(m_ds, "WS")
            m_dt = m_ds.Tables("WS")
            Return m_dt
        Catch ex As Exception
            Return Nothing
        Finally
            'destroy our engines
            m_dt.Dispose()
            m_ds.Dispose()
            m_da.Dispose()
        End Try

    End Function

    Public Sub gf_WriteSettings(ByRef pcnGlobal As OleDbConnection, ByVal ParamName As String, ByVal pValue As String, Optional ByVal IsUserPref As Boolean = False, Optional ByVal UserID As String = "")

        Dim sSql As String = String.Empty
        Dim oCmd As OleDbCommand = Nothing
        Dim ParamsCount As Long = 0
        Dim ls_ActualParamName As String = String.Empty

        'if paramname start with general let it, else insert prefix module 
        'in future we parameter which settings is it to differentiate in settings view
        'General and module
        'AC Module is always enabled as it by default (no need to make it an enable/disable module, TimeLock VI, VII and WS will be enabled/disable like AC Module)
        If IsUserPref Then
            If ParamName.ToUpper.StartsWith("GENERAL") Then ls_ActualParamName = ParamName.ToUpper Else ls_ActualParamName = "DRARARA_" & UserID & "_" & ParamName.ToUpper

        Else
            If ParamName.ToUpper.StartsWith("GENERAL") Then ls_ActualParamName = ParamName.ToUpper Else ls_ActualParamName = ParamName.ToUpper
        End If
        'check if already written once 
        sSql = "SELECT Count(ParamName) FROM BQSTable WHERE ParamName = ?;"
        oCmd = New OleDbCommand(sSql, pcnGlobal)
        oCmd.Parameters.AddWithValue("?", ls_ActualParamName)

        'store the count in a variable
        ParamsCount = oCmd.ExecuteScalar
        oCmd.Cancel()
        Err.Clear()

        If ParamsCount > 0 Then
            'already written once : now update
            If pValue <> "" Then
                sSql = "UPDATE BQSTable SET ParamValue = ? WHERE ParamName = ?"
            Else
                sSql = "UPDATE BQSTable SET ParamValue = NULL WHERE ParamName = ?"
            End If
        Else
            'not written once : now insert
            If pValue <> "" Then
                sSql = "INSERT INTO BQSTable (ParamValue ,ParamName) VALUES (?,?)"
            Else
                sSql = "INSERT INTO BQSTable (ParamValue ,ParamName) VALUES ( NULL ,?)"
            End If
        End If

        'write it
        oCmd.CommandText = sSql
        oCmd.Parameters.Clear()
        If pValue <> "" Then oCmd.Parameters.AddWithValue("?", pValue)
        oCmd.Parameters.AddWithValue("?", ls_ActualParamName)
        oCmd.ExecuteNonQuery()
        'clean up
        oCmd = Nothing


    End Sub

    Public Sub WriteToEventLogFile(ByVal strUserID As String, ByVal strModuleID As String, ByVal strActionType As String, ByVal strEntryID As String)
        If String.IsNullOrEmpty(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "LogEvents", HttpContext.Current.Session("gs_SettingPath"))) Then Exit Sub
        Dim ls_EventLogEnabled As Boolean
        If Not CBool(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "LogEvents", HttpContext.Current.Session("gs_SettingPath"))) Then Exit Sub
        'Log file path
        Dim strLogDirectory As String
        Dim strLogFileName As String
        Dim ls_DataProvider As String
        If String.IsNullOrEmpty(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "LogPath", HttpContext.Current.Session("gs_SettingPath"))) Then
            strLogDirectory = My.Request.PhysicalApplicationPath()
        Else
            strLogDirectory = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "LogPath", HttpContext.Current.Session("gs_SettingPath"))
        End If
        If Not Directory.Exists(strLogDirectory) Then
            strLogDirectory = My.Request.PhysicalApplicationPath()
        End If
        If Not strLogDirectory.EndsWith("\") Then
            strLogDirectory = strLogDirectory & "\"
        End If
        'get Database Name
        ls_DataProvider = UCase$(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DataProvider", HttpContext.Current.Session("gs_SettingPath")))
        If ls_DataProvider = "JET" Then
            strLogFileName = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DBName", HttpContext.Current.Session("gs_SettingPath"))
            strLogFileName = Dir$(strLogFileName)
        Else
            strLogFileName = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "InitialCatalog", HttpContext.Current.Session("gs_SettingPath"))
        End If
        'Append Month and Year at end
        strLogFileName = strLogFileName & "_Log_BQ2008_" & Month(Today()) & Year(Today()) & ".txt"
        'Write line to Log
        Dim ws_file As StreamWriter = Nothing
        Try
            Dim strMsg As String
            strMsg = strUserID & "~ö~" & strModuleID & "~ö~" & strActionType & "~ö~" & strEntryID
            ws_file = New StreamWriter(strLogDirectory & strLogFileName, True, System.Text.Encoding.Default)
            ws_file.WriteLine(Date.Now & "~ö~" & strMsg & "~ö~")
        Catch ex As Exception

        Finally
            Try
                ws_file.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    Public Function gf_GetSettings(ByRef pcnGlobal As OleDbConnection, ByRef KeyName As String, ByVal defValue As String, Optional ByVal IsUserPref As Boolean = False, Optional ByVal UserID As String = "") As String

        Dim sSql As String
        Dim oCmd As OleDbCommand
        Dim lsTemp As String
        Dim ls_ActualParamName As String

        On Error Resume Next
        'if paramname start with general or Modeule let it, else insert prefix module 
        'in future we parameter which settings is it to differentiate in settings view
        'General and module
        'AC Module is always enabled as it by default (no need to make it an enable/disable module, TimeLock VI, VII and WS will be enabled/disable like AC Module)
        If IsUserPref Then
            If KeyName.ToUpper.StartsWith("GENERAL") Then ls_ActualParamName = KeyName.ToUpper Else ls_ActualParamName = "DRARARA_" & UserID.ToUpper & "_" & KeyName.ToUpper
        Else
            If KeyName.ToUpper.StartsWith("GENERAL") Then
                ls_ActualParamName = KeyName.ToUpper()
            ElseIf KeyName.ToUpper.StartsWith("MODULE") Then
                KeyName = KeyName.Replace("MODULE_", "")
                ls_ActualParamName = KeyName.ToUpper()
            Else
                ls_ActualParamName = KeyName.ToUpper()
            End If
        End If

        ' Check whether to get general or module wise settings
        sSql = "SELECT ParamValue FROM BQSTable WHERE ParamName = ?;"

        'assign the command object
        oCmd = New OleDbCommand(sSql, pcnGlobal)
        oCmd.Parameters.AddWithValue("?", ls_ActualParamName)
        'execute the command and assign the result to the value
        On Error GoTo 0
        lsTemp = oCmd.ExecuteScalar & ""


        'check for value if value is nothing give value for the key from settings page
        If lsTemp.Trim = "" Then lsTemp = defValue

        'clean up
        oCmd.Dispose()

        'send back the result
        Return lsTemp.Trim

    End Function

    ''' <summary>
    ''' Splits a timecard's saved display settings (view, employee/project text, then seven
    ''' values) at their commas, rejoining an employee/project text that holds commas.
    ''' </summary>
    Public Function gf_SplitDisplaySettings(ByVal sValues As String) As String()
        Dim aValues() As String = Split(sValues, ",")
        If UBound(aValues) > 8 Then
            '* Rejoin the employee/project text when it contains commas
            Dim iExtra As Integer = UBound(aValues) - 8
            Dim aFixed(8) As String
            aFixed(0) = aValues(0)
            aFixed(1) = String.Join(",", aValues, 1, iExtra + 1)
            For i As Integer = 2 To 8
                aFixed(i) = aValues(i + iExtra)
            Next
            aValues = aFixed
        End If
        Return aValues
    End Function

    Public Function gf_ExecuteQuery(ByRef pcnGlobal As OleDbConnection, ByVal pString As String) As Int32
        'Executes a Query
        Dim cmd As OleDbCommand ' our very important query engine

        Dim intRowsAffected As Int32 = -1 ' hold our no. of rows affected

        'return -1 if no string sent
        If pString.Trim() = "" Then Return -1

        'if Connection is closed then open it
        If pcnGlobal.State = ConnectionState.Closed Then
            pcnGlobal.Open()
        End If

        On Error Resume Next
        'Create our engine command
        cmd = New OleDbCommand(pString, pcnGlobal)
        'Execute the query
        intRowsAffected = cmd.ExecuteNonQuery()

        'Destroy our engine
        cmd = Nothing

        'return no of rows affected
        Return intRowsAffected

    End Function

    Public Function MakeUSDATE(ByVal inDate As Date, Optional ByVal IsLongDate As Boolean = False) As String
        On Error Resume Next
        Dim lsTemp As String

        lsTemp = CStr(inDate.Month & "/" & inDate.Day & "/" & inDate.Year)
        If Err.Number <> 0 Then lsTemp = "01/01/1900"
        MakeUSDATE = lsTemp
        If IsLongDate Then
            'return the date with the time
            MakeUSDATE = lsTemp & " " & inDate.ToLongTimeString().ToString()
        End If

    End Function

    Public Function gf_GetDecimalDate(ByVal pDate As Date) As String

        'converts standard dates into decimal date 
        Dim lsTemp As String = ""
        On Error Resume Next
        Dim lsDecimal As String = CStr(pDate.ToOADate)
        lsDecimal = lsDecimal.Replace(",", ".")
        'return the decimal date
        lsTemp = lsDecimal
        Return lsTemp

    End Function

    Public Function gf_FormatPhoneNumber(ByVal pStrPhoneNumber As String) As String
        On Error Resume Next
        Dim ldblPhone As Double = 0
        'check blank or null
        If pStrPhoneNumber Is Nothing Or pStrPhoneNumber = "" Then Return pStrPhoneNumber
        'assign
        gf_FormatPhoneNumber = pStrPhoneNumber
        'get the numeric
        ldblPhone = CDbl(pStrPhoneNumber)
        If ldblPhone = 0 Then Exit Function
        'evaluate format
        If gf_FormatPhoneNumber.Length > 7 Then
            gf_FormatPhoneNumber = Format$(ldblPhone, "###-###-####")
        Else
            gf_FormatPhoneNumber = Format$(ldblPhone, "###-####")
        End If
    End Function

    Public Sub gf_HandleMissingComboItem(ByRef pCombo As DropDownList, ByVal SearchItem As String)
        'check to see if item not loaded (so add it)
        Dim litem As ListItem
        litem = pCombo.Items.FindByValue(SearchItem)
        If litem Is Nothing Then pCombo.Items.Add(SearchItem)

        'select by value
        pCombo.SelectedIndex = -1
        pCombo.SelectedValue = SearchItem
    End Sub

    Public Function gf_CleanPhoneNumber(ByVal strPhoneNumber As String) As String
        On Error Resume Next
        'check for null
        If strPhoneNumber Is Nothing Or strPhoneNumber = "" Then Return strPhoneNumber

        strPhoneNumber = strPhoneNumber.Replace(" ", "")
        strPhoneNumber = strPhoneNumber.Replace("(", "")
        strPhoneNumber = strPhoneNumber.Replace(")", "")
        strPhoneNumber = strPhoneNumber.Replace(".", "")
        strPhoneNumber = strPhoneNumber.Replace("-", "")
        strPhoneNumber = strPhoneNumber.Replace("_", "")
        strPhoneNumber = strPhoneNumber.Replace("[", "")
        strPhoneNumber = strPhoneNumber.Replace("]", "")
        strPhoneNumber = strPhoneNumber.Replace(",", "")
        Return strPhoneNumber
    End Function

    Public Function gf_DeleteRecord(ByVal ls_KeyValue As String, ByVal ls_KeyName As String, ByVal ls_TableName As String, ByVal ls_DataProvider As String, ByRef pCN As OleDbConnection) As Int16

        Dim lsSQLDelete As String
        Dim oComm As OleDbCommand

        If ls_KeyValue = "" Then
            gf_DeleteRecord = 1
        Else
            lsSQLDelete = "DELETE FROM " & ls_TableName & " "
            lsSQLDelete = lsSQLDelete & "WHERE " & ls_KeyName & " = ?;"
            'execute the delete query and return success value
            oComm = New OleDbCommand(lsSQLDelete, pCN)
            oComm.Parameters.AddWithValue("?", ls_KeyValue)
            oComm.ExecuteNonQuery()
            gf_DeleteRecord = 0
        End If

    End Function

    Public Function gf_GetGroupSettings(ByRef pcnGlobal As OleDbConnection, ByVal UserID As String, ByRef KeyName As String, ByVal defValue As String) As String

        Dim sSql As String
        Dim oCmd As OleDbCommand
        Dim lsTemp As String
        Dim ls_ActualParamName As String

        On Error Resume Next


        ls_ActualParamName = "DRARARA_" & UserID.ToUpper & "_" & KeyName.ToUpper


        ' Check whether to get general or module wise settings
        sSql = "SELECT ParamValue FROM BQSTable WHERE ParamName = ?;"

        'assign the command object
        oCmd = New OleDbCommand(sSql, pcnGlobal)
        oCmd.Parameters.AddWithValue("?", ls_ActualParamName)
        'execute the command and assign the result to the value
        On Error GoTo 0
        lsTemp = oCmd.ExecuteScalar & ""


        'check for value if value is nothing give value for the key from settings page
        If lsTemp.Trim = "" Then lsTemp = defValue

        'clean up
        oCmd.Dispose()

        'send back the result
        Return lsTemp.Trim

    End Function

    Public Sub PopulateStartTimeAndEndTimeCombos(ByRef cboStartTime As DropDownList, ByRef cboEndTime As DropDownList, ByVal SSTimeIncr As Double)
        'Clear the combo
        cboStartTime.Items.Clear()
        cboEndTime.Items.Clear()

        Dim ldteServerTime As Date
        'set the start to midnight
        ldteServerTime = New Date(Date.Today.Year, Date.Today.Month, Date.Today.Day, 0, 0, 0)

        Dim SSRoundMins As Integer = 1440 / SSTimeIncr

        Dim i As Integer
        'Add extra time to the combo box
        For i = 0 To SSRoundMins - 1
            'Add to the combo
            cboStartTime.Items.Add(ldteServerTime.ToShortTimeString)
            cboEndTime.Items.Add(ldteServerTime.ToShortTimeString)
            ldteServerTime = ldteServerTime.AddMinutes(SSTimeIncr)
        Next
        'kill the object
        ldteServerTime = Nothing
        i = Nothing
    End Sub

    Public Function ff_RedoHours(ByVal hours As Double, ByVal fdbl_TimeIncr As Decimal) As Decimal
        'error ignore
        On Error Resume Next
        Dim ldblHours As Decimal = hours
        Dim ldblRoundedHours As Decimal

        'if no time incr.
        If fdbl_TimeIncr = 0 Then
            ldblRoundedHours = hours
        ElseIf fdbl_TimeIncr <= 0.01 Then
            ' if 6 minute setting then round to 2 decimal points
            ldblRoundedHours = Format(hours, "#####.##")
        Else
            ' Keep wholenumber variable
            ldblRoundedHours = Int(hours)
            Dim vSrcDec As Object = hours - Int(hours)
            vSrcDec = Format(vSrcDec, "####0.00")

            'get the count divided by the time incr
            Dim lintDivided As Integer = Int(Str(vSrcDec / fdbl_TimeIncr))
            Dim ldblIncr As Double = 100 * fdbl_TimeIncr
            Dim ldblSrc As Double = 100 * vSrcDec
            Dim ldblRemainder As Double = Int(ldblSrc) Mod Int(ldblIncr)

            'get the reduced number
            If ldblRemainder = 0 Then
                vSrcDec = lintDivided * fdbl_TimeIncr
            Else
                vSrcDec = (lintDivided + 1) * fdbl_TimeIncr
            End If

            ' Create New Moneyvariable
            ldblRoundedHours = ldblRoundedHours + CDbl(vSrcDec)

        End If
        'return value            
        ff_RedoHours = ldblRoundedHours

    End Function

    Public Function gf_DeleteRecord(ByVal ls_KeyValue As String, ByVal ls_KeyType As String, ByVal ls_KeyName As String, ByVal ls_TableName As String, ByVal ls_DataProvider As String, ByRef pCN As OleDbConnection) As Int16

        Dim lsSQLDelete As String
        Dim oComm As OleDbCommand

        If ls_KeyValue = "" Then
            gf_DeleteRecord = 1
        Else
            lsSQLDelete = "DELETE FROM " & ls_TableName & " "
            Select Case ls_KeyType
                Case "GUID"
                    Dim ls_GuidValue As String = New Guid(ls_KeyValue).ToString("D")
                    If UCase$(ls_DataProvider) = "JET" Then
                        lsSQLDelete = lsSQLDelete & "WHERE " & ls_KeyName & " = {guid {" & ls_GuidValue & "}};"
                    Else
                        lsSQLDelete = lsSQLDelete & "WHERE " & ls_KeyName & " = '{" & ls_GuidValue & "}';"
                    End If
                Case "Integer"
                    Dim ls_IntValue As String = Long.Parse(ls_KeyValue, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
                    lsSQLDelete = lsSQLDelete & "WHERE " & ls_KeyName & " = " & ls_IntValue & ";"
                Case Else
                    lsSQLDelete = lsSQLDelete & "WHERE " & ls_KeyName & " = ?;"
            End Select
            'execute the delete query and return success value
            oComm = New OleDbCommand(lsSQLDelete, pCN)
            If ls_KeyType <> "GUID" AndAlso ls_KeyType <> "Integer" Then oComm.Parameters.AddWithValue("?", ls_KeyValue)
            oComm.ExecuteNonQuery()
            gf_DeleteRecord = 0
        End If

    End Function

    Public Function gf_GetProjectCtrlItems(ByVal CtrlType As Int16, ByVal ProjID As String, ByVal ConnStr As String) As String

        '1 = employee, 2 = activity; 3 = Expense item

        On Error GoTo L1
        Dim lsSQLProjectItem As String = ""
        Dim myConnection As OleDbConnection

        myConnection = New OleDbConnection

        With myConnection
            .ConnectionString = ConnStr
            .Open()
        End With

        lsSQLProjectItem = "SELECT ControlID FROM ProjectControl WHERE ControlType= " & CStr(CtrlType) & " AND ProjectID=?"


        Dim myCommand1 As New OleDbCommand(lsSQLProjectItem, myConnection)
        myCommand1.Parameters.AddWithValue("?", ProjID)
        Dim dtreature1 As OleDbDataReader = myCommand1.ExecuteReader
        lsSQLProjectItem = ""

        While dtreature1.Read
            If dtreature1("ControlID") & "" <> "" Then _
                lsSQLProjectItem = lsSQLProjectItem + ("'" & dtreature1("ControlID") + "',")
        End While

        If lsSQLProjectItem.Trim() <> "" Then
            lsSQLProjectItem = Left(lsSQLProjectItem, lsSQLProjectItem.Length - 1)
            Select Case CtrlType
                Case 1
                    lsSQLProjectItem = " WHERE EmployeeID IN(" + lsSQLProjectItem & ")"
                Case 2
                    lsSQLProjectItem = " WHERE ActivityID IN(" + lsSQLProjectItem & ")"
                Case 3
                    lsSQLProjectItem = " WHERE ExpID IN(" + lsSQLProjectItem & ")"
            End Select

        End If

        'Clean up
        myCommand1.Dispose()
        dtreature1.Close()
        dtreature1 = Nothing
        myConnection.Close()
        myConnection = Nothing
        Return lsSQLProjectItem

L1:

        If dtreature1 IsNot Nothing AndAlso dtreature1.IsClosed = False Then dtreature1.Close()
        myConnection.Close()
        myConnection = Nothing
        myCommand1 = Nothing

    End Function

    Public Function fp_ConvertTo_TimeFormat(ByVal TimeStr As Double) As String
        Dim intMinutes As Int16
        Dim intHours As Int16

        'Get min and hours
        intMinutes = CInt(Math.Abs(TimeStr Mod 60))
        intHours = CInt(TimeStr \ 60)

        If intHours = 0 Then
            'exam 900 max
            Return Format$(12, "00") & ":" & Format$(intMinutes, "00") & " AM"

        ElseIf intHours >= 1 And intHours <= 11 Then
            Return Format$(intHours, "00") & ":" & Format$(intMinutes, "00") & " AM"

        ElseIf intHours = 12 Then
            Return Format$(intHours, "00") & ":" & Format$(intMinutes, "00") & " PM"

        ElseIf intHours > 12 And intHours <= 23 Then
            Return Format$(intHours - 12, "00") & ":" & Format$(intMinutes, "00") & " PM"

        Else
            Return String.Empty
        End If
    End Function


    Public Sub gp_OpenColumnChooser(ByRef grid As DataGrid, ByVal Session As System.Web.SessionState.HttpSessionState, ByVal Page1 As System.Web.UI.Page, ByVal ls_PageName As String, ByVal ls_listDontChangeCols As String)

        Try
            'Store the column names and their positions to the Session
            Dim ColumnNames As New Text.StringBuilder
            For i As Integer = 0 To grid.Columns.Count - 1
                ColumnNames.Append(grid.Columns(i).Visible.ToString)
                ColumnNames.Append(",")
            Next
            ColumnNames.Append("|")
            ColumnNames.Append(",")
            For i As Integer = 0 To grid.Columns.Count - 1
                ColumnNames.Append(IIf(grid.Columns(i).HeaderText.Trim = "&nbsp;", " ", grid.Columns(i).HeaderText.Trim))
                ColumnNames.Append(",")
            Next
            Session("ColumnChooserColumns") = ColumnNames.ToString
            Session("gridName") = grid.ID + ls_PageName   'ID plus Page name
            Session("DontChangeVisibilityStatus") = ls_listDontChangeCols

            Dim topPos As Int16 = Mid(grid.Style.Item("top"), 1, grid.Style.Item("top").IndexOf("px"))
            Dim leftPos As Int16 = Mid(grid.Style.Item("left"), 1, grid.Style.Item("left").IndexOf("px"))
            Page1.ClientScript.RegisterClientScriptBlock(GetType(mdlGProc), "MyWin", "<script language=Javascript> var Wnd=window.open('../ColumnChooser.aspx','ColumnChooser','status=0,top=" & CType(topPos, Integer) & ",left=" & CType(leftPos, Integer) & ",toolbar=0,height=300,scrollbars=1,resizable=0, width=310');Wnd.focus()</script>")
        Catch ex As Exception
            Session("ColumnChooserColumns") = Nothing
        End Try
    End Sub

    Public Sub gp_SetColumnChooserSettings(ByRef grid As DataGrid, ByVal Session As System.Web.SessionState.HttpSessionState, ByVal ls_PageName As String)
        Try
            Dim cnGlobal As OleDbConnection = CType(Session("cnGlobal"), OleDbConnection)
            Dim ls_KeyName As String = "CC" + grid.ID + ls_PageName 'ID plus Page name
            Dim ls_KeyDefValue As String = ""
            Dim lbl_IsUserPref As Boolean = True
            Dim ls_result As String = gf_GetSettings(cnGlobal, ls_KeyName, ls_KeyDefValue, lbl_IsUserPref, UCase(Session("gs_UserID")))
            If String.IsNullOrEmpty(ls_result) Then Exit Sub
            'Check agains page name Again.
            If Not ls_result.Split("$")(1) = grid.ID + ls_PageName Then Exit Sub
            Dim ls_visibility As String = ls_result.Split("|")(0)
            Dim VisibilityArray() As String = ls_visibility.Split(",")
            Dim ls_columnNames As String = ls_result.Split("|")(1)
            Dim ColumnArray() As String = ls_columnNames.Split(",")
            For i As Integer = 0 To grid.Columns.Count - 1
                'As we add & Remove columns in the Grid, we need to match the columns by their name in this case. 
                If grid.Columns(i).HeaderText = ColumnArray(i + 1) Then
                    'Match the visibility status from the Settings with the Columns of the Grid.
                    grid.Columns(i).Visible = VisibilityArray(i)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Module
