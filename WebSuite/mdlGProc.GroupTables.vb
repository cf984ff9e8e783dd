' Helpers for a web application that work through the ASP.NET session and an OleDb connection. One
' group adds a newly created record to every group marked to include all records. Another checks
' how many hours or units may be logged against a project and how many already are. The rest style
' DataGrids, place the day and month dropdowns to match the current culture, build an HTML error
' panel about the current request, and copy database settings into session values. The methods
' that touch the database use the connection stored in session under "cnGlobal", or one passed in
' by the caller.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Web.HttpContext
Imports System.Globalization
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports System.IO
Imports Jayrock.Json

Partial Public Module mdlGProc

    ''' <summary>
    ''' Links the record identified by pID to every group in the family named by pGroupTable whose
    ''' IncludesAll column is -1, by inserting one detail row per such group. Unknown table names
    ''' and pType "DELETE" change nothing. Any exception inside the Try is caught and the method
    ''' returns normally; detail rows inserted before the failure stay in place, because each INSERT
    ''' is executed on its own.
    ''' </summary>
    Public Sub gp_UpdateGroupTables(ByRef pcnGlobal As OleDbConnection, ByVal pID As String, ByVal pGroupTable As String, ByVal pDataProvider As String, Optional ByVal pType As String = "")

        ' Blank or whitespace-only ID or table name means there is nothing to link, so the method
        ' returns before any query runs.
        If pID.Trim = "" Then Exit Sub
        If pGroupTable.Trim = "" Then Exit Sub

        ' Doubles single quotes so the ID can sit inside the quoted SQL literals below, e.g.
        ' O'Neil becomes O''Neil.
        pID = Replace(pID, "'", "''")

        Try
            ' The match is exact and case-sensitive: "delete" or the default "" both fall to the
            ' insert branch.
            Select Case pType
                Case "DELETE"

                Case Else '   ==== Insert data
                    ' Group family names are also matched case-sensitively; an unmatched name
                    ' leaves the Select without doing anything.
                    Select Case pGroupTable

                        Case "Activity"
                            Dim strSql As String
                            ' IncludesAll = -1 picks the groups flagged as automatically
                            ' containing every record of this kind.
                            strSql = "SELECT AGID " & _
                                    "FROM ActivityGroup " & _
                                    "WHERE IncludesAll =-1;"
                            Dim adoRec As DataTable = gf_GetDataTable(pcnGlobal, strSql, 0, 0, 0, True)
                            Dim i As Integer
                            ' A missing table or zero matching groups produces no inserts.
                            If Not (adoRec Is Nothing) Then
                                If adoRec.Rows.Count > 0 Then
                                    For i = 0 To adoRec.Rows.Count - 1

                                        ' Each detail row gets a new GUID wrapped in braces as its
                                        ' key, so repeated calls for the same ID add further rows
                                        ' rather than failing on a duplicate key.
                                        strSql = "INSERT INTO ActivityGroupDetail(AGDetailID, ActivityID,AGID,LastUpdated)"


                                        ' The provider test ignores case. For "SQL" the timestamp
                                        ' is sent as a quoted string; any other value uses #...#
                                        ' date delimiters as Jet/Access SQL expects. The timestamp
                                        ' is the current local time converted to UTC.
                                        If pDataProvider.ToUpper = "SQL" Then
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("AGID") & "','" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "');"
                                        Else
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("AGID") & "',#" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#);"
                                        End If

                                        gf_ExecuteQuery(pcnGlobal, strSql)

                                    Next i
                                End If
                            End If

                        ' Same pattern as Activity, linking an expense ID through ExpenseGroup and
                        ' ExpenseGroupDetail.
                        Case "Expense"
                            Dim strSql As String
                            strSql = "SELECT XGID " & _
                                    "FROM ExpenseGroup " & _
                                    "WHERE IncludesAll =-1;"
                            Dim adoRec As DataTable = gf_GetDataTable(pcnGlobal, strSql, 0, 0, 0, True)
                            Dim i As Integer
                            If Not (adoRec Is Nothing) Then
                                If adoRec.Rows.Count > 0 Then
                                    For i = 0 To adoRec.Rows.Count - 1

                                        strSql = "INSERT INTO ExpenseGroupDetail(XGDetailID, ExpID, XGID, LastUpdated)"

                                        If pDataProvider.ToUpper = "SQL" Then
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("XGID") & "','" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "');"
                                        Else
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("XGID") & "',#" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#);"
                                        End If
                                        gf_ExecuteQuery(pcnGlobal, strSql)

                                    Next i
                                End If
                            End If

                        ' Employees and vendors share EmployeeGroup; IsVendorGroup separates them.
                        ' Employee takes include-all groups with IsVendorGroup <> -1, Vendor those
                        ' with -1. A row whose IsVendorGroup is NULL satisfies neither comparison
                        ' under SQL null logic, so it is linked to neither.
                        Case "Employee", "Vendor"
                            Dim strSql As String
                            If pGroupTable = "Employee" Then
                                strSql = "SELECT EGID " & _
                                        "FROM EmployeeGroup " & _
                                        "WHERE IncludesAll =-1 AND IsVendorGroup <> -1;"
                            Else
                                strSql = "SELECT EGID " & _
                                       "FROM EmployeeGroup " & _
                                       "WHERE IncludesAll =-1 AND IsVendorGroup = -1;"
                            End If
                            Dim adoRec As DataTable = gf_GetDataTable(pcnGlobal, strSql, 0, 0, 0, True)
                            Dim i As Integer
                            If Not (adoRec Is Nothing) Then
                                If adoRec.Rows.Count > 0 Then
                                    For i = 0 To adoRec.Rows.Count - 1

                                        ' Both employees and vendors are written to
                                        ' EmployeeGroupDetail.EmployeeID, so pID may hold either
                                        ' kind of ID.
                                        strSql = "INSERT INTO EmployeeGroupDetail(EGDetailID, EmployeeID, EGID, LastUpdated)"

                                        If pDataProvider.ToUpper = "SQL" Then
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("EGID") & "','" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "');"
                                        Else
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("EGID") & "',#" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#);"
                                        End If
                                        gf_ExecuteQuery(pcnGlobal, strSql)

                                    Next i
                                End If
                            End If

                        ' Same pattern for clients through ClientGroup and ClientGroupDetail.
                        Case "Client"
                            Dim strSql As String
                            strSql = "SELECT CGID " & _
                                    "FROM ClientGroup " & _
                                    "WHERE IncludesAll =-1;"
                            Dim adoRec As DataTable = gf_GetDataTable(pcnGlobal, strSql, 0, 0, 0, True)
                            Dim i As Integer
                            If Not (adoRec Is Nothing) Then
                                If adoRec.Rows.Count > 0 Then
                                    For i = 0 To adoRec.Rows.Count - 1

                                        strSql = "INSERT INTO ClientGroupDetail(CGDetailID, ClientID, CGID, LastUpdated)"

                                        If pDataProvider.ToUpper = "SQL" Then
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("CGID") & "','" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "');"
                                        Else
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("CGID") & "',#" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#);"
                                        End If
                                        gf_ExecuteQuery(pcnGlobal, strSql)

                                    Next i
                                End If
                            End If

                        ' Same pattern for projects through ProjectGroup and ProjectGroupDetail.
                        Case "Project"
                            Dim strSql As String
                            strSql = "SELECT PGID " & _
                                    "FROM ProjectGroup " & _
                                    "WHERE IncludesAll =-1;"
                            Dim adoRec As DataTable = gf_GetDataTable(pcnGlobal, strSql, 0, 0, 0, True)
                            Dim i As Integer
                            If Not (adoRec Is Nothing) Then
                                If adoRec.Rows.Count > 0 Then
                                    For i = 0 To adoRec.Rows.Count - 1

                                        strSql = "INSERT INTO ProjectGroupDetail(PGDetailID, ProjectID, PGID, LastUpdated)"

                                        If pDataProvider.ToUpper = "SQL" Then
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("PGID") & "','" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "');"
                                        Else
                                            strSql = strSql & " VALUES ('{" & System.Guid.NewGuid.ToString & "}','" & pID & "','" & adoRec.Rows(i).Item("PGID") & "',#" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#);"
                                        End If
                                        gf_ExecuteQuery(pcnGlobal, strSql)

                                    Next i
                                End If
                            End If


                    End Select
            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Assigns fixed CSS class names to the grid and to its header, footer, item, alternating,
    ''' selected and pager styles, so the page stylesheet decides how the grid looks.
    ''' </summary>
    Public Sub gp_SetCSSGrid(ByRef objGrid As DataGrid)


        objGrid.CssClass = "BQDataGrid"
        objGrid.HeaderStyle.CssClass = "BQDataGridHeader"
        objGrid.FooterStyle.CssClass = "BQDataGridFooter"
        objGrid.ItemStyle.CssClass = "BQDataGridItem"
        objGrid.AlternatingItemStyle.CssClass = "BQDataGridAlternateItem"
        objGrid.SelectedItemStyle.CssClass = "BQDataGridSelectedItem"
        objGrid.PagerStyle.CssClass = "BQDataGridPager"


    End Sub

    ''' <summary>
    ''' Looks up the allowed hours or units (EmployeeProjectData.Units) for one employee or vendor,
    ''' project and activity or expense. If a value exists, it also totals what is already logged.
    ''' Results come back only through the ByRef arguments. IsActivity 0 totals TimeEntry.aHours,
    ''' and -1 totals ExpenseLog.ELUnits. strTEELID names an entry to leave out of the total, so an
    ''' entry being edited is not counted against itself.
    ''' </summary>
    Public Sub gp_CheckControlHoursUnits(ByVal session As System.Web.SessionState.HttpSessionState, ByVal strProjectID As String, ByVal strEmpVendID As String, ByVal strID As String, ByVal IsActivity As Integer, ByRef HoursUnitsAlreadyLogged As Double, ByRef ControlHoursUnits As Double, ByRef ControlHoursUnitsPresent As Boolean, ByVal strTEELID As String)

        Try
            ' Quotes are doubled in every ID before it is placed inside quoted SQL literals.
            strProjectID = Replace(strProjectID, "'", "''")
            strEmpVendID = Replace(strEmpVendID, "'", "''")
            strID = Replace(strID, "'", "''")
            strTEELID = Replace(strTEELID, "'", "''")

            Dim strSql As String
            strSql = "SELECT Units FROM EmployeeProjectData WHERE " & _
                        "(IsExpense=" & IsActivity & " AND " & _
                        "ProjectID='" & strProjectID.Trim & "' AND " & _
                        "EmployeeID='" & strEmpVendID.Trim & "' AND " & _
                        "ID='" & strID.Trim & "');"
            ' ExecuteScalar needs the connection in session("cnGlobal") to be open already; if it
            ' throws, the exception is swallowed and the ByRef outputs keep whatever values the
            ' caller passed in.
            Dim objSqlCmd As New OleDbCommand(strSql, session("cnGlobal"))
            ' ExecuteScalar returns Nothing when no row matches and DBNull when Units is NULL;
            ' both mean there is no control value. Each ExecuteScalar call below runs the query
            ' again.
            If Not IsDBNull(objSqlCmd.ExecuteScalar) AndAlso Not (objSqlCmd.ExecuteScalar Is Nothing) Then
                ControlHoursUnitsPresent = True
                ControlHoursUnits = objSqlCmd.ExecuteScalar
                If IsActivity = 0 Then
                    ' Stored entry IDs are compared in brace form, matching the '{guid}' keys this
                    ' module writes. With an empty strTEELID the test becomes TEID <> '{}', which
                    ' leaves out no entry, so every entry is totalled.
                    strSql = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry " & _
                    "WHERE (" & _
                    "ProjectID='" & strProjectID.Trim & "' AND " & _
                    "EmployeeID='" & strEmpVendID.Trim & "' AND " & _
                    "ActivityID='" & strID.Trim & "' AND " & _
                    "TEID <> '{" & strTEELID.Trim & "}');"
                ElseIf IsActivity = -1 Then
                    strSql = "SELECT SUM(ExpenseLog.ELUnits) FROM ExpenseLog " & _
                    "WHERE (" & _
                    "ProjectID='" & strProjectID.Trim & "' AND " & _
                    "EmployeeID='" & strEmpVendID.Trim & "' AND " & _
                    "ExpID='" & strID.Trim & "' AND " & _
                    "ELID <> '{" & strTEELID.Trim & "}');"
                End If
                ' The command is rebuilt with whichever summing query was chosen above, on the
                ' same session connection.
                objSqlCmd = New OleDbCommand(strSql, session("cnGlobal"))
                ' Both branches give the same result: SUM over no rows returns DBNull, which
                ' becomes 0. IIf evaluates both of its arguments, so the query runs twice there.
                If strTEELID.Trim.Length > 0 Then
                    HoursUnitsAlreadyLogged = IIf(IsDBNull(objSqlCmd.ExecuteScalar), 0, objSqlCmd.ExecuteScalar)
                Else
                    If Not IsDBNull(objSqlCmd.ExecuteScalar) Then
                        HoursUnitsAlreadyLogged = objSqlCmd.ExecuteScalar
                    Else
                        HoursUnitsAlreadyLogged = 0
                    End If
                End If
            Else
                ' Only the flag is cleared here; ControlHoursUnits and HoursUnitsAlreadyLogged are
                ' left unchanged, so callers should check the flag before reading them.
                ControlHoursUnitsPresent = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Swaps the left and top inline styles of the day and month dropdowns when the current
    ''' culture's short date pattern puts the day first with a four-digit year. For example,
    ''' "dd/MM/yyyy" (en-GB) swaps them and "M/d/yyyy" (en-US) does not. The swap is not idempotent:
    ''' calling it twice on the same controls puts them back.
    ''' </summary>
    Public Sub gp_SetDDmonthDDdayLocation(ByRef ddMonth As DropDownList, ByRef ddDay As DropDownList)
        Dim strDay, strMonth As String

        ' Both variables take the culture's single date separator, so "dd.MM.yyyy" with a "."
        ' separator also matches the patterns below.
        strDay = DateTimeFormatInfo.CurrentInfo.DateSeparator
        strMonth = DateTimeFormatInfo.CurrentInfo.DateSeparator

        Dim tmpValueDay As String
        Dim tmpValueMonth As String

        ' Only d/MM/yyyy, dd/MM/yyyy and d/M/yyyy forms trigger the swap; a day-first pattern such
        ' as dd/M/yyyy or one with a two-digit year leaves the positions unchanged.
        If DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "d" & strDay & "MM" & strMonth & "yyyy" Or DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "dd" & strDay & "MM" & strMonth & "yyyy" Or DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "d" & strDay & "M" & strMonth & "yyyy" Then
            ' The day control's position is saved before it is overwritten, so the two controls
            ' can exchange places.
            tmpValueDay = ddDay.Style.Item("left")
            tmpValueMonth = ddDay.Style.Item("top")
            Dim tmpValueDay2 As String = ddMonth.Style.Item("left")
            Dim tmpValueMonth2 As String = ddMonth.Style.Item("top")
            ddDay.Style.Item("left") = tmpValueDay2
            ddDay.Style.Item("top") = tmpValueMonth2
            ddMonth.Style.Item("left") = tmpValueDay
            ddMonth.Style.Item("top") = tmpValueMonth
        End If

    End Sub

    ''' <summary>
    ''' Returns a self-contained HTML fragment, an inline style block plus a table, that reports an
    ''' error together with details of the current request. It reads HttpContext.Current, so it must
    ''' run during a request.
    ''' </summary>
    Public Function gf_BuildHTMLErrMsg(ByVal pErrMessage As String, Optional ByVal pErrSuggestion As String = "", Optional ByVal pReturnPage As String = "") As String
        Dim sbPage As New System.Text.StringBuilder


        ' When no suggestion is given, a default is used, and it contains a <BR> tag.
        If pErrSuggestion = "" Then
            pErrSuggestion = "Please refer to installation documentation or help file<BR>"
            pErrSuggestion += "You can also visit Knowledge Base for more details."
        End If
        sbPage.Append("<style type=""text/css"">")
        sbPage.Append("<!--")
        sbPage.Append(".basix {")
        sbPage.Append("font-family: Verdana, Arial, Helvetica, sans-serif;")
        sbPage.Append("font-size: 12px;")
        sbPage.Append("}")
        sbPage.Append(".header1 {")
        sbPage.Append("font-family: Verdana, Arial, Helvetica, sans-serif;")
        sbPage.Append("font-size: 12px;")
        sbPage.Append("font-weight: bold;")
        sbPage.Append("color: #000099;")
        sbPage.Append("}")
        sbPage.Append(".tlbbkground1 {")
        sbPage.Append("background-color: #000099;")
        sbPage.Append("}")
        sbPage.Append("-->")
        sbPage.Append("</style>")
        sbPage.Append("<table width=""85%"" border=""0"" align=""center"" cellpadding=""5"" cellspacing=""1"" class=""tlbbkground1"">")
        sbPage.Append("<tr bgcolor=""#eeeeee"">")
        sbPage.Append("<td colspan=""2"" class=""header1"">Page Error</td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>IP Address</td>")
        ' The client address, port and server software are written as the server variables return
        ' them, while user agent, URL and query string go through HtmlEncode.
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & Current.Request.ServerVariables("REMOTE_ADDR") & "</td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>User Agent</td>")
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Current.Request.ServerVariables("HTTP_USER_AGENT")) & "</td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Page</td>")
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Current.Request.Url.AbsoluteUri) & "</td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Port</td>")
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & Current.Request.ServerVariables("SERVER_PORT") & "</td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Query String</td>")
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Current.Request.ServerVariables("QUERY_STRING")) & "</td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Time</td>")
        ' The time is the server's local time, turned into text with the current culture's format.
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & Date.Now & " </td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Server OS</td>")
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & Current.Request.ServerVariables("SERVER_SOFTWARE") & " </td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Details</td>")
        ' The message, the suggestion and the return URL are inserted without encoding, so callers
        ' may pass markup such as <BR>.
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & pErrMessage & "</td>")
        sbPage.Append("</tr>")
        sbPage.Append("<tr>")
        sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Suggestions</td>")
        sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & pErrSuggestion & "</td>")
        sbPage.Append("</tr>")
        ' The return row appears only when a URL is given; its link text stays the same whatever
        ' the target.
        If pReturnPage <> "" Then
            sbPage.Append("<tr>")
            sbPage.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Return Page</td>")
            sbPage.Append("<td bgcolor=""#FFFFFF"" class=""basix""><a href=""" & pReturnPage & """>Go to Company File Options</a></td>")
            sbPage.Append("</tr>")
        End If

        sbPage.Append("</table>")

        Dim strHTML As String
        strHTML = sbPage.ToString
        Return strHTML

    End Function

    ''' <summary>
    ''' Loads company settings through gf_GetSettings into session values. Each setting has a key
    ''' and a fallback value, and the session connection under "cnGlobal" must be in place before
    ''' the call.
    ''' </summary>
    Public Sub gp_GetWebiSettings()

        Dim strUserID As String

        strUserID = UCase(HttpContext.Current.Session("gs_UserID"))
        ' Called with the current session before the settings reads.
        gp_GetLastInvNum(HttpContext.Current.Session, -1)
        'include max count
        HttpContext.Current.Session("MaximumRecords") = gf_GetSettings(HttpContext.Current.Session("cnGlobal"), "MAX_RECORDS", HttpContext.Current.Session("MaximumRecords"), False, "")
        'Use Project control
        HttpContext.Current.Session("UseProjectCtrl") = True
        ' UseProjectCtrl is set to True on the line above so that value becomes the fallback
        ' passed here. CBool throws if the stored setting cannot be converted, and this method has
        ' no Try, so the error reaches the caller.
        HttpContext.Current.Session("UseProjectCtrl") = CBool(gf_GetSettings(HttpContext.Current.Session("cnGlobal"), "USE_PROJECT_CONTROL", HttpContext.Current.Session("UseProjectCtrl"), False, ""))

        ' The default codes for vacation, sick, holiday and comp activities come from settings,
        ' with "GEN:..." codes as fallbacks.
        HttpContext.Current.Session("gs_DefaultGENVAC") = gf_GetSettings(HttpContext.Current.Session("cnGlobal"), "ACTIVITY_VAC", "GEN:VAC", False, "")
        HttpContext.Current.Session("gs_DefaultGENSICK") = gf_GetSettings(HttpContext.Current.Session("cnGlobal"), "ACTIVITY_SICK", "GEN:SICK", False, "")
        HttpContext.Current.Session("gs_DefaultGENHOL") = gf_GetSettings(HttpContext.Current.Session("cnGlobal"), "ACTIVITY_HOL", "GEN:HOL", False, "")
        HttpContext.Current.Session("gs_DefaultGENCOMP") = gf_GetSettings(HttpContext.Current.Session("cnGlobal"), "ACTIVITY_COMP", "GEN:COMP", False, "")

    End Sub

End Module
