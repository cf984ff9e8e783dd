' Handles employee saving, security-settings assignment and phone/mobile field masks for the
' employee page, with all database access going through the OleDb connection held in
' Session("cnGlobal"). The save and update click handlers first copy the employee ID into
' Session("txtEmpID"), which ff_IsEmpAssociatedWithProj later reads, then save and refresh the
' grid. fp_SecuritySave either applies per-module defaults or copies rows from an
' EmpSecurityTemplate, and every row goes through ff_setSecuritySettings, which updates or inserts
' one SecurityTable row per module and employee. The fsLastNSS field records the last template
' applied without an exception, so an unchanged choice is skipped unless a caller forces it.
Option Explicit On
Imports System
Imports System.Web
Imports System.Web.UI.WebControls


Partial Public Class Employee_Employee
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Returns False and queues a browser alert when the trimmed ID is empty or either name is
    ''' empty; names are not trimmed, so a first name of " " passes while an ID of "  " fails.
    ''' </summary>
    Private Function ff_GeneralRequiredFieldsExists() As Boolean
        If Trim(txtEmpID.Text) = "" Or txtEmpFName.Text = "" Or txtEmpLName.Text = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", _
                                                  "<script language=Javascript> alert('" & "Employee ID ,Last Name, First Name are required field and cannot be left blank." & "'); </script>")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns True when no Project row has the session's employee ID, meaning the employee may be
    ''' made inactive; otherwise it queues an alert and returns False, so Session("txtEmpID") must
    ''' already hold the current ID.
    ''' </summary>
    Private Function ff_IsEmpAssociatedWithProj() As Boolean
        Dim strSQL As String = String.Empty
        strSQL = "SELECT EmployeeID FROM Project WHERE  EmployeeID = ?;"
        Dim Command As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL, Session("cnGlobal"))
        Command.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID") & "")
        ' With no matching Project row, ExecuteScalar yields Nothing and the check passes.
        If Command.ExecuteScalar = Nothing Then
            Return True
        End If
        Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", _
                            "<script language=Javascript> alert('" & "Employee ID Associated with Project. Cant be set to Inactive." & "'); </script>")
        Return False

    End Function
    ''' <summary>
    ''' The session copy is refreshed before the update so later reads of Session("txtEmpID") see
    ''' the textbox value.
    ''' </summary>
    Protected Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        Session("txtEmpID") = txtEmpID.Text
        fp_GeneralUpdate()
    End Sub
    ''' <summary>
    ''' Builds one "ID" column per employee, joining ID, last name, first name, middle initial and
    ''' title with " || ", and stores the table in Session("EmpManagerData"); any exception is
    ''' swallowed, leaving the previous session value in place.
    ''' </summary>
    Private Sub fp_FillList()
        Try
            Dim strSelStatement As String
            ' The SQL branch wraps each name part in coalesce so a NULL part becomes empty instead
            ' of nulling the whole string, e.g. ID "E1", last name "Smith", rest NULL gives "E1 ||
            ' Smith ||  ||  || "; other providers concatenate with &.
            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    strSelStatement = "SELECT EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || '  + coalesce(EmpFName,'') + ' || ' + coalesce(EmpMI,'') + ' || ' +  coalesce(EmpTitle,'') as ID"
                Case Else
                    strSelStatement = "SELECT EmployeeID & "" || "" & EmpLName & "" || ""  & EmpFName & "" || "" & EmpMI & "" || "" &  EmpTitle as ID"
            End Select

            ' Rows whose IsSub is -1 are excluded, and Status must be NULL or 'Active'; the
            ' trailing space lets the optional AND clause follow directly.
            strSelStatement = strSelStatement & " FROM Employee WHERE ( IsSub <> -1 AND (Status IS NULL OR Status='Active')) "

            ' The user's EMP_FILTERS setting is read with the user ID uppercased; one trailing
            ' comma is removed so the IN list closes cleanly, e.g. "1,2," becomes "1,2".
            Dim strEmpIDs As String = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
            If strEmpIDs.EndsWith(",") Then
                strEmpIDs = strEmpIDs.Substring(0, strEmpIDs.Length - 1)
            End If
            ' The filter is added only when the checkbox is ticked and the list is non-empty, so
            ' an empty setting never produces "IN()".
            If chkFilters.Checked AndAlso strEmpIDs <> "" Then
                strSelStatement = strSelStatement & "AND EmployeeID IN(" & strEmpIDs & ") "

            End If

            strSelStatement = strSelStatement & " ORDER BY EmployeeID;"
            Dim dt As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSelStatement, 0, 10, CInt(Session("MaximumRecords")), True)
            Session("EmpManagerData") = dt
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Unlike lnkSave_Click1, this ignores fp_SaveRecord's result, always refreshes the current
    ''' grid page, and then resets the form through fp_ClickNew.
    ''' </summary>
    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Session("txtEmpID") = txtEmpID.Text

        fp_SaveRecord()

        fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
        ' The session value is converted implicitly to Boolean, so a missing value disables both
        ' controls.
        cmdNew.Enabled = Session("AllowAddNew_Emp")
        lnkNew.Enabled = Session("AllowAddNew_Emp")
        fp_ClickNew()

    End Sub

    ''' <summary>
    ''' Template names "Default" and empty both apply built-in defaults for every module; the
    ''' default branch takes the ID from the trimmed txtEmpID text rather than the EmpID argument,
    ''' and it leaves fsLastNSS unchanged.
    ''' </summary>
    Private Sub fp_SecuritySave(ByVal explicitlyUpdate As Boolean, ByVal EmpID As String)
        If ddEmpSecurity.Text <> fsLastNSS Or explicitlyUpdate Then
            ' securities get saved only if they are different from prev or are explicitly asked.
            Select Case ddEmpSecurity.Text
                Case "Default", ""
                    fp_AssignSecurityDefaults(txtEmpID.Text.Trim)
                Case Else
                    Dim ls_Settings As String = String.Empty
                    Dim ls_SettingsSave As String = String.Empty
                    Dim sqlcmd As New OleDb.OleDbCommand
                    Dim ls_empSettings As String = ""
                    Dim empSettingsDT As New DataTable
                    Dim da As OleDb.OleDbDataAdapter = Nothing
                    Try
                        Dim query As String
                        query = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID = ?"
                        sqlcmd.CommandText = query
                        sqlcmd.CommandType = CommandType.Text
                        sqlcmd.Connection = Session("cnGlobal")
                        sqlcmd.Parameters.AddWithValue("@EmployeeID", EmpID & "")

                        ' Appending "" turns a missing row or DB null into an empty string before
                        ' CStr.
                        ls_empSettings = CStr(sqlcmd.ExecuteScalar & "")

                        ' Module 0's settings must start with an ID field followed by "|": with no
                        ' stored row it is DoEncrypt(EmpID), otherwise the existing first field is
                        ' kept, e.g. stored "X|1|0|" gives prefix "X|".
                        If ls_empSettings.Trim = "" Then
                            ls_empSettings = DoEncrypt(EmpID) & "|"
                        Else
                            Dim stArr() As String = Split(ls_empSettings, "|")
                            ls_empSettings = stArr(0) & "|"
                        End If

                        ' Rows come back in ModuleID order, so the position checks in the loop
                        ' below depend on this ORDER BY.
                        query = "SELECT ModuleID, Settings From EmpSecurityTemplate Where SettingName=? ORDER BY ModuleID;"
                        da = New OleDb.OleDbDataAdapter(query, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                        da.SelectCommand.Parameters.AddWithValue("@SettingName", ddEmpSecurity.Text)
                        da.Fill(empSettingsDT)


                        Dim i As Integer
                        For i = 0 To empSettingsDT.Rows.Count - 1
                            ' For module 0 the template's own first field is replaced by the
                            ' employee prefix: prefix "X|" with template "T|1|1|" gives "X|1|1|";
                            ' a template with no "|" gives IndexOf -1, so the whole string follows
                            ' the prefix.
                            If CShort(empSettingsDT.Rows(i).Item(0)) = 0 Then
                                Dim s As String = CStr(empSettingsDT.Rows(i).Item(1) & "")
                                s = s.Substring(s.IndexOf("|") + 1)
                                ls_Settings = ls_empSettings & s & ""
                            ElseIf i = 1 Then
                                ls_Settings = CStr(empSettingsDT.Rows(i).Item(1) & "")
                                If ls_Settings.Length < 24 Then
                                    ls_Settings = CStr(ls_Settings & "1|")
                                End If
                            Else
                                ls_Settings = CStr(empSettingsDT.Rows(i).Item(1) & "")
                            End If
                            ' The return code and error text are not checked, so a failed module
                            ' write does not stop the loop; only exceptions from the queries or
                            ' conversions above reach the Catch.
                            ff_setSecuritySettings(CInt(empSettingsDT.Rows(i).Item(0)), EmpID, ls_Settings, ls_SettingsSave)
                        Next

                        ' This is set only when the template was applied without an exception, so
                        ' a retry with the same template is not skipped after a failure.
                        fsLastNSS = ddEmpSecurity.Text.Trim
                    Catch ex As Exception
                        ' The "Security Alert" key differs from the "Alert Message" key used
                        ' elsewhere, so both scripts can be registered on one response, since a
                        ' repeated type and key is registered only once.
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Security Alert", _
                            "<script language=Javascript> alert('" & "Security settings could not be saved." & "'); </script>")
                    Finally
                        If Not da Is Nothing Then
                            da.Dispose()
                        End If
                        da = Nothing
                        empSettingsDT.Dispose()
                        empSettingsDT = Nothing

                        sqlcmd.Dispose()
                        sqlcmd = Nothing
                    End Try
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Writes module IDs 0 through 46 in turn, each with gf_getDefaultSecuritySettings built from
    ''' DoEncrypt of the ID and "H"; a failing module overwrites ls_SettingsSave and the loop
    ''' continues.
    ''' </summary>
    Private Sub fp_AssignSecurityDefaults(ByVal ls_EmpID As String)
        Dim ls_Settings As String = String.Empty
        Dim ls_SettingsSave As String = String.Empty
        Dim i As Integer

        For i = 0 To 46 'since there are total 47 modules.

            ls_Settings = gf_getDefaultSecuritySettings(DoEncrypt(ls_EmpID), "H", i)
            ff_setSecuritySettings(i, ls_EmpID, ls_Settings, ls_SettingsSave)
        Next
    End Sub

    ''' <summary>
    ''' Updates the employee's row for the module if one exists, otherwise inserts it; returns 0 on
    ''' success or 1 with the message and stack trace in strErrMsg, replacing any earlier text, and
    ''' a missing trailing "|" is added first, e.g. "1|0" becomes "1|0|".
    ''' </summary>
    Function ff_setSecuritySettings(ByVal moduleID As Integer, ByVal EmpId As String, ByVal strSettings As String, ByRef strErrMsg As String) As Integer
        If Not strSettings.EndsWith("|") Then
            strSettings = strSettings & "|"
        End If

        Dim selStr As String = "Select * from SecurityTable where ModuleID="
        selStr = selStr & moduleID
        selStr = selStr & " and EmployeeId=?"

        Dim insStr As String = "Insert into SecurityTable(ModuleID,EmployeeID,Settings) values("
        insStr = insStr & moduleID & ","
        insStr = insStr & "?,"
        insStr = insStr & "?)"

        Dim updStr As String = "Update SecurityTable set Settings="
        updStr = updStr & "? where EmployeeId="
        updStr = updStr & "? and ModuleID="
        updStr = updStr & moduleID & ""

        Dim sqlCmd As OleDb.OleDbCommand = Nothing
        Dim dr As OleDb.OleDbDataReader = Nothing
        Try
            sqlCmd = New OleDb.OleDbCommand(selStr, Session("cnGlobal"))
            sqlCmd.Parameters.AddWithValue("@EmployeeId", EmpId & "")
            dr = sqlCmd.ExecuteReader()


            If dr.Read Then   'already an employee exists
                ' The reader is closed before the command runs again, because the connection
                ' cannot execute another command while a reader is open.
                dr.Close()
                ' OleDb binds "?" markers by position, not by name, so the update adds Settings
                ' before EmployeeId while the insert adds them in the reverse order to match each
                ' statement.
                sqlCmd.CommandText = updStr
                sqlCmd.Parameters.Clear()
                sqlCmd.Parameters.AddWithValue("@Settings", strSettings)
                sqlCmd.Parameters.AddWithValue("@EmployeeId", EmpId & "")

                Try
                    sqlCmd.ExecuteNonQuery()
                    ff_setSecuritySettings = 0
                Catch ex As Exception
                    ff_setSecuritySettings = 1
                    strErrMsg = ex.Message & vbCrLf & "(" & ex.StackTrace & ")" & vbCrLf
                End Try
            Else
                dr.Close()
                sqlCmd.CommandText = insStr
                sqlCmd.Parameters.Clear()
                sqlCmd.Parameters.AddWithValue("@EmployeeId", EmpId & "")
                sqlCmd.Parameters.AddWithValue("@Settings", strSettings)
                Try
                    sqlCmd.ExecuteNonQuery()
                    ff_setSecuritySettings = 0
                Catch ex As Exception
                    ff_setSecuritySettings = 1
                    strErrMsg = ex.Message & vbCrLf & "(" & ex.StackTrace & ")" & vbCrLf
                End Try
            End If

            ' Clearing the reference means the Finally block disposes the command only when an
            ' exception skipped this line.
            sqlCmd = Nothing

        Catch ex As Exception
            strErrMsg = ex.Message & vbCrLf & "(" & ex.StackTrace & ")" & vbCrLf
            ff_setSecuritySettings = 1
        Finally
            If Not dr Is Nothing Then
                dr.Close()
            End If
            If Not sqlCmd Is Nothing Then
                sqlCmd.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Puts the Employee Phone mask into txtEmpPhone; with several rows the last one wins, with
    ''' none the textbox keeps its text, and errors are swallowed.
    ''' </summary>
    Private Sub fp_chkMask()
        Dim Dr As OleDb.OleDbDataReader = Nothing
        Dim strSQLString As String
        strSQLString = "SELECT cFieldMask FROM CustomLabel WHERE cTableName = 'Employee' and cFieldName='Phone'"

        Dim lcmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQLString, Session("cnGlobal"))
        Try
            Dr = lcmd.ExecuteReader
            While Dr.Read
                txtEmpPhone.Text = Dr.Item("cFieldMask") & ""


            End While
        Catch ex As Exception
        Finally
            If Not Dr Is Nothing Then
                Dr.Close()
            End If
            Dr = Nothing
            lcmd.Dispose()
            lcmd = Nothing
            strSQLString = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same as fp_chkMask but for the Mobile mask and txtMobNo.
    ''' </summary>
    Private Sub fp_chkMaskMob()
        Dim Dr As OleDb.OleDbDataReader = Nothing
        Dim strSQLString As String
        strSQLString = "SELECT cFieldMask FROM CustomLabel WHERE cTableName = 'Employee' and cFieldName='Mobile'"

        Dim lcmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQLString, Session("cnGlobal"))
        Try
            Dr = lcmd.ExecuteReader
            While Dr.Read
                txtMobNo.Text = Dr.Item("cFieldMask") & ""


            End While
        Catch ex As Exception
        Finally
            If Not Dr Is Nothing Then
                Dr.Close()
            End If
            Dr = Nothing
            lcmd.Dispose()
            lcmd = Nothing
            strSQLString = Nothing
        End Try
    End Sub

    Public Function ConverToFormat(ByRef str As Object) As String
        Dim ls_val As String = String.Empty
        Dim ls_OrigText As String = str.text
        Dim ls_FormattedText As String = String.Empty
        Dim dbl_Value As Double = Convert.ToDouble(ls_OrigText)
        Dim Dr As OleDb.OleDbDataReader = Nothing
        Dim strSQLString As String = String.Empty
        If str.id = "txtMobNo" Then
            strSQLString = "SELECT cFieldMask FROM CustomLabel WHERE cTableName = 'Employee' and cFieldName='Mobile'"
        End If
        If str.id = "txtEmpPhone" Then
            strSQLString = "SELECT cFieldMask FROM CustomLabel WHERE cTableName = 'Employee' and cFieldName='Phone'"
        End If
        Dim Lcmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQLString, Session("cnGlobal"))
        Try
            Dr = Lcmd.ExecuteReader
            While Dr.Read

                ls_val = Dr.Item("cFieldMask") & ""


            End While
        Catch ex As Exception
        Finally
            If Not Dr Is Nothing Then
                Dr.Close()
            End If
            Dr = Nothing
            Lcmd.Dispose()
            Lcmd = Nothing

            strSQLString = Nothing
        End Try
        If ls_val Is Nothing Or ls_val = "" Then
            ConverToFormat = ls_val

        Else
            ' Each "9" in the stored mask becomes a "#" digit placeholder for a custom numeric
            ' format, e.g. mask "(999) 999-9999" with 5551234567 gives "(555) 123-4567".
            ls_val = ls_val.Replace("9", "#")
            ls_FormattedText = dbl_Value.ToString(ls_val)
            ConverToFormat = ls_FormattedText
        End If


    End Function
    ''' <summary>
    ''' On success the grid stays on its page and the ID box is locked against edits; on failure the
    ''' grid returns to page 0 with no row selected.
    ''' </summary>
    Protected Sub lnkSave_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        Session("txtEmpID") = txtEmpID.Text
        If fp_SaveRecord() = True Then
            fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
            txtEmpID.Enabled = False
        Else
            fp_PopulateEmpGrid(0)
            gridEmp.SelectedIndex = -1
        End If
        cmdNew.Enabled = Session("AllowAddNew_Emp")
        lnkNew.Enabled = Session("AllowAddNew_Emp")
    End Sub
End Class
