' Manages one OleDb connection per web session and adds helpers that run on it: retainer balances,
' weekday numbers, hour-format conversions and security-setting upserts. gp_cnGlobal reads the
' database settings into session variables and builds a Jet or SQL Server connection string from
' them. It then opens, reuses, replaces or closes the connection stored in Session("cnGlobal").
' When configuration or opening fails, it writes an HTML error page built by gf_BuildHTMLErrMsg
' and ends the response, with passwords removed by GetDisplayConnectString. gp_CheckRetainer and
' gf_setSecuritySettings run their queries on Session("cnGlobal"), so gp_cnGlobal must have opened
' it first; gf_setSecuritySettings calls it itself.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.HttpContext
Imports CrystalDecisions.Shared
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Module mdlGProc

    ''' <summary>
    ''' With Flag True (the default), makes sure Session("cnGlobal") holds an open connection
    ''' matching the freshly built connection string; with Flag False, it only closes an open
    ''' session connection. Every failure path writes an error page and ends the response instead of
    ''' returning to the caller.
    ''' </summary>
    Public Sub gp_cnGlobal(Optional ByVal Flag As Boolean = True)
        Dim lsConnstr As String

        ' Each setting is read from the APPSETTINGS section of the file at
        ' Session("gs_SettingPath") through TimeLockRegLic.ff_GetSettings and cached in the
        ' session. Password, ProdCode and PWD pass through DoDecrypt before they are stored.
        Current.Session("gs_DataProvider") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DataProvider", Current.Session("gs_SettingPath"))

        Current.Session("DBName") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DBName", Current.Session("gs_SettingPath"))
        Current.Session("Password") = DoDecrypt(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "Password", Current.Session("gs_SettingPath")))
        Current.Session("ProdCode") = DoDecrypt(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "ProdCode", Current.Session("gs_SettingPath")))

        Current.Session("gs_ServerName") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "ServerName", Current.Session("gs_SettingPath"))
        Current.Session("gs_InitialCatalog") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "InitialCatalog", Current.Session("gs_SettingPath"))
        Current.Session("gs_saUID") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "UID", Current.Session("gs_SettingPath"))
        Current.Session("gs_saPWD") = DoDecrypt(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "PWD", Current.Session("gs_SettingPath")))
        Current.Session("UseWinAuth") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "UseWinAuth", Current.Session("gs_SettingPath"))

        ' The provider is compared in upper case, so "jet" or "Jet" also selects the Jet branch;
        ' any other value, including blank, builds a SQLOLEDB string.
        Select Case UCase(Current.Session("gs_DataProvider"))
            Case "JET"
                lsConnstr = Current.Session("Password")
                Current.Session("gs_ConnectString") = "Provider=Microsoft.JET.OLEDB.4.0;" & _
                                        "Data Source=" & Current.Session("DBName") & _
                                        ";" & "Jet OLEDB:Database Password=" & lsConnstr
            Case Else
                ' UseWinAuth is read again here. A blank value counts as "0", which means a SQL
                ' login with the stored UID and decrypted PWD; any other value switches to
                ' integrated Windows security with no credentials in the string.
                lsConnstr = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "UseWinAuth", Current.Session("gs_SettingPath"))
                If lsConnstr.Trim = "" Then lsConnstr = "0"

                If lsConnstr.Trim = "0" Then
                    Current.Session("gs_ConnectString") = "Provider=SQLOLEDB;" & _
                                          "Data Source=" & Current.Session("gs_ServerName") & _
                                          ";" & "Initial Catalog=" & Current.Session("gs_InitialCatalog") & _
                                          ";" & "User ID=" & Current.Session("gs_saUID") & _
                                          ";" & "Password=" & Current.Session("gs_saPWD")
                Else
                    Current.Session("gs_ConnectString") = "Provider=SQLOLEDB;" & _
                                          "Data Source=" & Current.Session("gs_ServerName") & _
                                          ";" & "Initial Catalog=" & Current.Session("gs_InitialCatalog") & _
                                          ";" & "Integrated Security = SSPI;"
                End If

        End Select
        Dim strErrMsg As String
        Dim strErrInfo As String

        ' Stops with a configuration page when the built connection string or the decrypted
        ' product code is empty.
        If Current.Session("gs_ConnectString") = "" Or _
           Current.Session("ProdCode") = "" Then
            strErrMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
            ' The connection string is shown only through GetDisplayConnectString, which strips
            ' password keys; appending "" turns a Nothing session value into an empty string.
            strErrMsg += "<b>Database Connection String:-</b> " & GetDisplayConnectString(Current.Session("gs_ConnectString") & "") & "<BR><BR><BR>"
            strErrMsg += "<b>Product Code:-</b>  " & Current.Session("ProdCode") & "<BR><BR>"
            strErrInfo = "Web Suite is not properly configured, please click on Go to Company File Options Link.<br>"
            strErrInfo += "If the Problem still persists, please Contact Technical Support for more Assistance. "
            Current.Response.Write(gf_BuildHTMLErrMsg(strErrMsg, strErrInfo, Current.Session("strAdminPage") & ""))
            ' Response.End stops the request here, so no open is attempted with an incomplete
            ' configuration.
            Current.Response.End()
        Else
            If Flag Then

                ' An existing session connection is reused only when its connection string equals
                ' the one just built; otherwise it is replaced.
                If Not Current.Session("cnGlobal") Is Nothing Then
                    If CType(Current.Session("cnGlobal"), OleDbConnection).ConnectionString = Current.Session("gs_ConnectString") Then
                        ' A matching but closed connection is reopened in place rather than
                        ' recreated.
                        If CType(Current.Session("cnGlobal"), OleDbConnection).State = ConnectionState.Closed Then
                            Try
                                CType(Current.Session("cnGlobal"), OleDbConnection).Open()
                            Catch ex As Exception
                                strErrMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                                strErrMsg += "Database Connection String : " & GetDisplayConnectString(Current.Session("gs_ConnectString") & "") & "<BR>"
                                strErrMsg += "Error Message:-  " & ex.Message & "<BR>"
                                strErrMsg += "Error Source :-  " & ex.Source & "<BR><BR><BR>"
                                strErrInfo = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
                                Current.Response.Write(gf_BuildHTMLErrMsg(strErrMsg, strErrInfo, Current.Session("strAdminPage")))
                                Current.Response.End()
                            End Try
                        End If
                    Else
                        ' When the settings have changed, the new connection is opened before the
                        ' old one is touched.
                        Dim cnGlobal As New OleDb.OleDbConnection(Current.Session("gs_ConnectString"))
                        Try
                            cnGlobal.Open()
                            ' The old connection is closed and swapped out only after the new one
                            ' opened, so a failed open leaves the previous session connection in
                            ' place.
                            CType(Current.Session("cnGlobal"), OleDbConnection).Close()
                            Current.Session("cnGlobal") = cnGlobal
                        Catch objOleExp As OleDb.OleDbException
                            strErrMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                            strErrMsg += "Database Connection String : " & GetDisplayConnectString(Current.Session("gs_ConnectString") & "") & "<BR>"
                            strErrMsg += "Error Message:-  " & objOleExp.Message & "<BR>"
                            strErrMsg += "Error Source :-  " & objOleExp.Source & "<BR><BR><BR>"
                            strErrInfo = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
                            Current.Response.Write(gf_BuildHTMLErrMsg(strErrMsg, strErrInfo, Current.Session("strAdminPage")))
                            Current.Response.End()
                        End Try
                    End If
                Else
                    ' With no connection in the session yet, a new one is opened and stored only
                    ' if Open succeeds.
                    Dim cnGlobal As New OleDb.OleDbConnection(Current.Session("gs_ConnectString"))
                    Try
                        cnGlobal.Open()
                        Current.Session("cnGlobal") = cnGlobal
                    Catch objOleExp As OleDb.OleDbException
                        ' Provider-specific wording is used for a wrong Jet file password or a
                        ' failed SQL Server login. Those branches end the response, so the generic
                        ' OleDb message below is written only when neither text matches.
                        If Current.Session("gs_DataProvider") = "JET" Then
                            If objOleExp.Message.ToLower.Contains("not a valid password") Then
                                strErrMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                                strErrMsg += "Database Connection String : " & GetDisplayConnectString(Current.Session("gs_ConnectString") & "") & "<BR>"
                                strErrMsg += "Your data file password is incorrect. "
                                strErrInfo = "If you are administrator, please click on below link and open your existing data file."""
                                strErrInfo += "To open data file, you will be prompted with Windows Authentication Login.<BR>"
                                Current.Response.Write(gf_BuildHTMLErrMsg(strErrMsg, strErrInfo, Current.Session("strAdminPage")))
                                Current.Response.End()
                            End If
                        Else
                            If objOleExp.Message.ToLower.Contains("login failed for user") Then
                                strErrMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                                strErrMsg += "Database Connection String : " & GetDisplayConnectString(Current.Session("gs_ConnectString") & "") & "<BR>"
                                strErrMsg += "Your database password is incorrect. "
                                strErrInfo = "If you are administrator, please click on below link and open your existing data file."""
                                strErrInfo += "To open database screen, you will be prompted with Windows Authentication Logon Dialog.<BR>"
                                Current.Response.Write(gf_BuildHTMLErrMsg(strErrMsg, strErrInfo, Current.Session("strAdminPage")))
                                Current.Response.End()
                            End If
                        End If
                        ' Generic OleDb failure page showing the provider's message and source.
                        strErrMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                        strErrMsg += "Database Connection String : " & GetDisplayConnectString(Current.Session("gs_ConnectString") & "") & "<BR>"
                        strErrMsg += "Error Message:-  " & objOleExp.Message & "<BR>"
                        strErrMsg += "Error Source :-  " & objOleExp.Source & "<BR><BR><BR>"
                        strErrInfo = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
                        Current.Response.Write(gf_BuildHTMLErrMsg(strErrMsg, strErrInfo, Current.Session("strAdminPage")))
                        Current.Response.End()
                    Catch ex As Exception
                        strErrMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                        strErrMsg += "Database Connection String : " & GetDisplayConnectString(Current.Session("gs_ConnectString") & "") & "<BR>"
                        strErrMsg += "Error Message:-  " & ex.Message & "<BR>"
                        strErrMsg += "Error Source :-  " & ex.Source & "<BR><BR><BR>"
                        strErrInfo = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
                        Current.Response.Write(gf_BuildHTMLErrMsg(strErrMsg, strErrInfo, Current.Session("strAdminPage")))
                        Current.Response.End()
                    End Try

                End If
            Else
                ' Flag False closes the session connection but keeps the object, so a later call
                ' with the same settings can reopen it.
                If Not Current.Session("cnGlobal") Is Nothing Then
                    If CType(Current.Session("cnGlobal"), OleDbConnection).State = ConnectionState.Open Then
                        CType(Current.Session("cnGlobal"), OleDbConnection).Close()
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Parses the string with OleDbConnectionStringBuilder, removes the Password, Pwd and Jet
    ''' database password keys, and returns the rest for display. Key lookup in the builder ignores
    ''' case. Any parse failure returns an empty string, so the error page never shows the raw
    ''' string.
    ''' </summary>
    Private Function GetDisplayConnectString(ByVal connStr As String) As String
        Try
            Dim builder As New OleDbConnectionStringBuilder(connStr)
            For Each key As String In New String() {"Password", "Pwd", "Jet OLEDB:Database Password"}
                If builder.ContainsKey(key) Then builder.Remove(key)
            Next
            Return builder.ConnectionString
        Catch ex As Exception
            Return ""
        End Try
    End Function
    'Modify 5.2.2.1 - begin
    Public Function gp_CheckRetainer(ByVal project As String) As Double
        ' Returns a project's remaining retainer: retainer payments received, minus retainer
        ' already applied on invoices, minus unbilled billable time. The result is rounded to
        ' Session("No_Decimals") places, and any failure is rethrown to the caller.
        Try
            Dim cmdTmp As New OleDbCommand
            With cmdTmp
                .CommandType = CommandType.Text
                .Connection = Current.Session("cnGlobal")
                .CommandTimeout = 90
            End With
            Dim strSql As String
            strSql = "SELECT Sum(Payment.PayAmt) AS SumOfPayAmt "
            strSql &= "FROM [TransactionTable] INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            strSql &= "WHERE TransactionTable.ProjectID = ? "
            ' PayRetainer = -1 is how a true Boolean is stored, so only payments flagged as
            ' retainers are summed.
            strSql &= "AND Payment.PayRetainer=-1;"

            Dim dblSumOfPayAmt, dblRetApplied, dblAvailBalance, dblUnbilled, dblRetainerBalance As Double
            cmdTmp.CommandText = strSql
            ' OleDb binds "?" markers by position, not by name. This one parameter stays in the
            ' collection and also feeds the ProjectID marker of the second query.
            cmdTmp.Parameters.AddWithValue("@ProjectID", If(project, ""))

            ' ExecuteScalar runs twice, once for the null check and once for the value. A SUM over
            ' no rows gives DBNull, which leaves the total at 0.
            If Not IsDBNull(cmdTmp.ExecuteScalar) Then
                dblSumOfPayAmt = cmdTmp.ExecuteScalar
            End If


            strSql = "SELECT Sum(TransactionTable.InvRetainerAmtApplied) AS RetAmtApplied "
            strSql += "From TransactionTable "
            strSql += "Where (TransactionTable.InvRetainerAmtApplied <> 0) "
            strSql += "AND (TransactionTable.ProjectID = ?) "
            ' With GROUP BY and no matching rows the query returns no row, so ExecuteScalar gives
            ' Nothing. Nothing passes the DBNull check and converts to 0.
            strSql += "GROUP BY TransactionTable.ProjectID;"

            cmdTmp.CommandText = strSql

            If Not IsDBNull(cmdTmp.ExecuteScalar) Then
                dblRetApplied = cmdTmp.ExecuteScalar
            End If

            ' Example: payments of 1000 and 300 already applied give an available balance of 700.
            dblAvailBalance = CDec(dblSumOfPayAmt) - CDec(dblRetApplied)
            dblRetainerBalance = dblAvailBalance

            strSql = "SELECT SUM(TEHours*TEBillRate) as Amount FROM TimeEntry "
            ' Single quotes in the project ID are doubled so the value stays inside the SQL
            ' literal. TEBill = -1 selects billable entries, and a status of 'N', null or empty
            ' marks them unbilled.
            strSql &= "WHERE (TEBill = -1) AND (ProjectID = '" & Replace(project, "'", "''") & "') "
            strSql &= "AND ((TEBillStatus = 'N') OR (TEBillStatus is Null) OR (TEBillStatus = ''));"
            dblUnbilled = gf_ExecuteQueryScalar(strSql, Current.Session("cnGlobal"), "Double")
            ' Continuing the example: unbilled time of 250 (say 5 hours at 50) leaves 700 - 250 =
            ' 450. FormatCurrency rounds this to No_Decimals places before it is stored back as a
            ' Double.
            dblRetainerBalance = FormatCurrency(CDec(dblAvailBalance) - CDec(dblUnbilled), CType(Current.Session("No_Decimals"), Integer))

            Return dblRetainerBalance
            'Modify 5.2.2.1 - End
        Catch objExcept As Exception
            ' Throw without an argument keeps the original stack trace for the caller.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps a weekday name, in any letter case, to "1" for Sunday through "7" for Saturday. An
    ''' empty or unrecognised name yields "1".
    ''' </summary>
    Public Function gf_ConvertWeekDayToNumber(ByVal WeekDay As String) As String
        If WeekDay <> "" Then
            Select Case WeekDay.ToUpper
                Case "SUNDAY"
                    Return "1"

                Case "MONDAY"
                    Return "2"

                Case "TUESDAY"
                    Return "3"

                Case "WEDNESDAY"
                    Return "4"

                ' Both spellings listed here return "5".
                Case "THURSDAY", "THRUSDAY"
                    Return "5"

                Case "FRIDAY"
                    Return "6"

                Case "SATURDAY"
                    Return "7"
                Case Else
                    Return "1"
            End Select
        Else
            Return "1"
        End If
    End Function

    ''' <summary>
    ''' Converts "h:mm" text to decimal hours with pDecimalPlaces fraction digits. The hour part is
    ''' copied as text, and the minutes become a fraction of 60.
    ''' </summary>
    Public Function gf_ConvertTimeInToDecimal(ByVal strHours As String, Optional ByVal pDecimalPlaces As Short = 2) As Decimal
        'this function will be used to convert strHours from hh:mm pattern to decimal of hh.ff parrten
        If strHours.Contains(":") Then
            ' Appending "00" guarantees at least two characters after the colon. "1:5" therefore
            ' becomes "1:500", and its minutes are read as "50".
            strHours &= "00"
        End If
        Try
            If strHours.Length - strHours.IndexOf(":") > 1 Then
                ' Example: "1:05" gives 5 / 60 * 100 = 8.33, which the conversion to Long makes 8.
                Dim dblHour As Long = CType(CType(strHours.Substring(strHours.IndexOf(":") + 1, 2), Double) / 60 * 10 ^ pDecimalPlaces, Long)
                Dim strDecimalValues As String = CStr(dblHour)
                ' Padding keeps place value: 8 becomes "08", so "1:05" yields 1.08 rather than
                ' 1.8.
                If strDecimalValues.Trim.Length < pDecimalPlaces Then
                    strDecimalValues = strDecimalValues.PadLeft(pDecimalPlaces, "0")
                End If
                ' Minute values of 60 or more overflow the fraction digits. "1:75" gives 125, the
                ' leading "1" is split off, "1" and "25" are joined as "1.25", and adding the
                ' carried 1 to that text produces 2.25.
                If CType(strDecimalValues, Double) > CType(10 ^ pDecimalPlaces - 1, Double) Then
                    Dim strAdd As String = strDecimalValues.Substring(0, 1)
                    strDecimalValues = strDecimalValues.Substring(1)
                    strDecimalValues = strHours.Substring(0, strHours.IndexOf(":")) & gs_DecimalSeperator & strDecimalValues
                    strDecimalValues += Int(strAdd)
                Else
                    strDecimalValues = strHours.Substring(0, strHours.IndexOf(":")) & gs_DecimalSeperator & strDecimalValues
                End If
                If strDecimalValues.Contains(":") Then
                    strDecimalValues = strDecimalValues.Substring(0, strDecimalValues.IndexOf(":"))
                End If

                Return CType(strDecimalValues, Decimal)
            End If
        Catch objExcept As Exception
            ' Any parse failure returns 0. This includes input with no colon, where the substring
            ' calls go out of range.
            Return 0D
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Converts decimal hours in the form h&lt;gs_DecimalSeperator&gt;ff to "h:mm" text. Only the
    ''' first two fraction digits are read, so "1.999" is treated as "1.99".
    ''' </summary>
    Public Function gf_ConvertDecimalInToTime(ByVal strDecimal As String) As String
        If strDecimal.Contains(gs_DecimalSeperator) Then
            ' Appending "00" makes sure two fraction digits exist. "1.5" becomes "1.500" and reads
            ' as 50 hundredths.
            strDecimal &= "00"
        End If
        Try
            If strDecimal.Length - strDecimal.IndexOf(gs_DecimalSeperator) > 1 Then
                ' Example: "1.25" gives 25 / 100 * 60 = 15 minutes, so the result is "1:15".
                Dim dblMin As Double = CType(strDecimal.Substring(strDecimal.IndexOf(gs_DecimalSeperator) + 1, 2), Double) / 100 * 60
                Dim strMin As String = CStr(dblMin)

                ' A single-digit minute value is padded; "1.05" gives 3 minutes, so the result is
                ' "1:03".
                If strMin.Trim.Length = 1 Then
                    strMin = "0" & strMin
                End If
                Dim strHourDec As String
                If CType(strMin, Double) > 99 Then
                    strHourDec = strMin.Substring(0, 1)
                    strMin = strMin.Substring(1)
                    strMin = Math.Round(CType(strMin, Double), 0).ToString
                    If strMin.Length <= 1 Then
                        strMin = "0" & strMin
                    End If
                    strMin = strDecimal.Substring(0, strDecimal.IndexOf(gs_DecimalSeperator)) & ":" & strMin
                    strMin += Int(strHourDec)
                Else
                    ' Minutes are rounded to whole numbers: "1.33" gives 19.8, which becomes
                    ' "1:20".
                    strMin = Math.Round(CType(strMin, Double), 0).ToString
                    If strMin.Length <= 1 Then
                        strMin = "0" & strMin
                    End If
                    strMin = strDecimal.Substring(0, strDecimal.IndexOf(gs_DecimalSeperator)) & ":" & strMin
                End If
                If strMin.Contains(gs_DecimalSeperator) Then
                    strMin = strMin.Substring(0, strMin.IndexOf(gs_DecimalSeperator))
                End If
                Return strMin
            End If
        Catch objExcept As Exception
            ' Any failure, including text without the decimal separator, returns Nothing rather
            ' than an empty string.
            Return Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Inserts or updates the SecurityTable row for one module and employee. It returns 0 on
    ''' success, or 1 with the exception message and stack trace in strErrMsg.
    ''' </summary>
    Public Function gf_setSecuritySettings(ByVal moduleID As Integer, ByVal EmpId As String, ByVal strSettings As String, ByRef strErrMsg As String) As Integer
        'Securitytable Specific 
        gp_cnGlobal()
        ' Settings are stored with a trailing "|", which is added only when missing, so it never
        ' doubles.
        If strSettings.EndsWith("|") = False Then strSettings &= "|"
        ' ModuleID is an Integer and is concatenated into the SQL text, while EmployeeID is always
        ' bound as a parameter. A Nothing EmpId is sent as an empty string.
        Dim strSqlCheckEmp As String = "Select * from SecurityTable where ModuleID="
        strSqlCheckEmp &= CType(moduleID, String) & " and EmployeeId=?"
        Dim strSqlInsert As String = "Insert into SecurityTable(ModuleID,EmployeeID,Settings) values("
        strSqlInsert &= CStr(moduleID) & ","
        strSqlInsert &= "?,"
        strSqlInsert &= "?)"
        Dim strSqlUpdate As String = "Update SecurityTable set Settings="
        strSqlUpdate &= "? where EmployeeId="
        strSqlUpdate &= "? and ModuleID="
        strSqlUpdate &= CType(moduleID, String) & ""

        Dim cmdTemp As OleDb.OleDbCommand
        Dim drTemp As OleDb.OleDbDataReader
        Dim iRetCode As Integer
        Try
            ' Runs on the session connection that gp_cnGlobal opened at the start of this
            ' function.
            cmdTemp = New OleDb.OleDbCommand(strSqlCheckEmp, Current.Session("cnGlobal"))
            cmdTemp.Parameters.AddWithValue("@EmployeeId", If(EmpId, ""))
            drTemp = cmdTemp.ExecuteReader
            ' An existing row means update, otherwise insert. The reader is closed first because
            ' the same command and connection are reused for the write.
            If drTemp.Read Then
                drTemp.Close()
                cmdTemp.CommandText = strSqlUpdate
                cmdTemp.Parameters.Clear()
                ' Parameters are added in the order of the "?" markers in the UPDATE, Settings
                ' then EmployeeId, because OleDb binds by position.
                cmdTemp.Parameters.AddWithValue("@Settings", strSettings)
                cmdTemp.Parameters.AddWithValue("@EmployeeId", If(EmpId, ""))
                Try
                    cmdTemp.ExecuteNonQuery()
                    iRetCode = 0
                Catch ex As Exception
                    iRetCode = 1
                    ' A failed write is reported through the return code and strErrMsg, not
                    ' thrown.
                    strErrMsg = ex.Message & vbCrLf & "(" & ex.StackTrace & ")" & vbCrLf
                End Try

            Else
                drTemp.Close()
                cmdTemp.CommandText = strSqlInsert
                cmdTemp.Parameters.Clear()
                ' In the INSERT the marker order is reversed, EmployeeID then Settings, so the
                ' parameters are added in that order.
                cmdTemp.Parameters.AddWithValue("@EmployeeId", If(EmpId, ""))
                cmdTemp.Parameters.AddWithValue("@Settings", strSettings)
                Try
                    cmdTemp.ExecuteNonQuery()
                    iRetCode = 0
                Catch ex As Exception
                    iRetCode = 1
                    strErrMsg = ex.Message & vbCrLf & "(" & ex.StackTrace & ")" & vbCrLf
                End Try
            End If
            cmdTemp = Nothing
        Catch ex As Exception
            strErrMsg = ex.Message & vbCrLf & "(" & ex.StackTrace & ")" & vbCrLf
            iRetCode = 1
        Finally
            ' Releases the reader and command on every path, including when the existence check
            ' itself throws.
            If drTemp IsNot Nothing Then drTemp.Close()
            If cmdTemp IsNot Nothing Then cmdTemp.Dispose()
        End Try
        Return iRetCode
    End Function
End Module
