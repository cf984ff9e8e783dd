' Saves a new vendor from this page's form into the Employee table, then builds the vendor's
' related records: a default group row, one security row per module and, when requested, a
' web-user row. fp_SaveRecord validates the input and inserts the Employee row through a data
' adapter. It then calls gp_SaveEmployeeSecurity, which either writes fixed defaults through
' fp_AssignSecurityDefaults or copies a named template. Both paths write each module through
' ff_setSecuritySettings as an insert-or-update. All database work uses the OleDbConnection held
' in session, and the steps share the vendor ID and the chosen security setting through session
' values.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class Vendor_Vendor
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState


    ''' <summary>
    ''' Returns True only when every step runs without an uncaught exception. It returns False on a
    ''' duplicate ID, the reserved ID, blank or negative rates, or any exception. The Employee row
    ''' is committed by da.Update before the group, security and web-user steps run, so a later
    ''' failure leaves the Employee row stored without all of its related rows.
    ''' </summary>
    Public Function fp_SaveRecord() As Boolean

        ' The duplicate check, the group row and the security rows all key on Session("txtEmpID"),
        ' while the Employee row takes txtEmpID.Text, so both must hold the same ID. On a
        ' duplicate the form is reset and Exit Function returns the default False.
        If ff_IsDuplicateEmployeeID(Session("txtEmpID")) = True Then
            fp_ClickNew()
            Exit Function
        ElseIf txtEmpID.Text.ToUpper = "SUPERVISOR" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Vendor ID cannot be Supervisor, It is reserved .'); </script>")
            fp_ClickNew()
            Return False
        ElseIf txtEmpBR.Text = "" Or Val(txtEmpBR.Text) < 0 Or txtEmpCR.Text = "" Or Val(txtEmpCR.Text) < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Bill Rate and Cost Rate are required fields and cannot be left blank .'); </script>")
            Return False
        End If

        Dim ls_sql As String
        Dim ds As DataTable
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim builder As OleDbCommandBuilder

        Try
            ' The condition 1 = 2 matches no rows, so Fill loads only the Employee schema. The
            ' command builder derives from this select the INSERT that da.Update runs.
            ls_sql = "Select Employee.* from Employee where 1 = 2 ;"
            da = New OleDbDataAdapter(ls_sql, CType(Session("CnGlobal"), OleDbConnection))
            ds = New DataTable
            builder = New OleDbCommandBuilder(da)
            da.Fill(ds)
            dr = ds.NewRow()

            dr("EmployeeID") = txtEmpID.Text
            ' Stored as -1, which is the Visual Basic value of True.
            dr("IsSub") = -1
            dr("EmpSSN") = txtEmpSS.Text
            dr("EmpSalt") = ddEmpName.SelectedValue
            dr("EmpFName") = txtEmpFName.Text
            dr("EmpMI") = txtEmpMI.Text
            dr("EmpLName") = txtEmpLName.Text
            dr("EmpCompany") = txtCompany.Text
            dr("EmpTitle") = txtEmpTitle.Text
            dr("EmpStreet") = txtEmpStreet.Text
            dr("EmpStreet2") = txtEmpstreet2.Text
            dr("EmpCity") = txtEmpCity.Text
            dr("EmpState") = txtEmpState.Text
            dr("EmpZip") = gf_CleanPhoneNumber(txtEmpZip.Text)
            dr("EmpCountry") = txtEmpCountry.Text
            dr("EmpHPhone") = gf_CleanPhoneNumber(txtEmpPhone.Text)
            dr("EmpExtension") = txtEmpExt.Text
            dr("EmpHFax") = gf_CleanPhoneNumber(txtEmpFax.Text)
            dr("MobileNumber") = gf_CleanPhoneNumber(txtMobNo.Text)
            dr("EmpEmail") = txtEmpEmail.Text

            dr("EmpOther1") = txtEmpOther1.Text
            dr("EmpOther2") = txtEmpOther2.Text
            dr("Status") = ddEmpStatus.SelectedValue
            dr("EmpNSS") = ddEmpSecurity.SelectedValue
            ' The chosen security setting is also kept in session because gp_SaveEmployeeSecurity
            ' reads it from there rather than from the dropdown.
            Session("ddEmpSecurity") = dr("EmpNSS")

            ' CInt of a Boolean gives -1 when checked and 0 when unchecked, matching IsSub.
            dr("BQUser") = CInt(chkEmpBQUser.Checked)
            ' Role and SubmitTo store the selected positions rather than the values, so the
            ' numbers depend on the order of items in each dropdown.
            dr("EmpRole") = ddEmpRole.SelectedIndex
            dr("SubmitTo") = ddSubmitTo.SelectedIndex


            ' Rates are stored as absolute values, e.g. "12.50" becomes 12.5. Blank overtime rates
            ' default to "0" and a blank overhead factor to "1". The text boxes themselves are
            ' overwritten, so the form shows these defaults after the postback.
            dr("EmpBillRate") = Math.Abs(CDbl(txtEmpBR.Text))
            If Trim(txtEmpBROT.Text) = "" Then
                txtEmpBROT.Text = "0"
            End If
            dr("EmpOTBillRate") = Math.Abs(CDbl(txtEmpBROT.Text))
            dr("EmpCostRate") = Math.Abs(CDbl(txtEmpCR.Text))
            If Trim(txtEmpCROT.Text) = "" Then
                txtEmpCROT.Text = "0"
            End If
            dr("EmpOTCostRate") = Math.Abs(CDbl(txtEmpCROT.Text))
            If Trim(txtOverHeadMult.Text) = "" Then
                txtOverHeadMult.Text = "1"
            End If
            dr("OverheadFactor") = Math.Abs(CDbl(txtOverHeadMult.Text))


            Dim ldt_DateHired As Date
            ' If any one of the three hire dropdowns is still on its placeholder, today's date is
            ' used, so a date with month and year but no day is saved as today.
            If ddHireMonth.SelectedValue = "MM" Or ddHireDay.SelectedValue = "DD" Or ddHireYear.SelectedValue = "YYYY" Then
                ldt_DateHired = CDate(gf_ConvertDateToString(Date.Today.Day, Date.Today.Month, Date.Today.Year))
            Else
                ldt_DateHired = CDate(gf_ConvertDateToString(ddHireDay.SelectedItem.Text, ddHireMonth.SelectedItem.Text, ddHireYear.SelectedItem.Text))
            End If
            dr("EmpDateHired") = ldt_DateHired

            ' Unlike the hire date, a release date with any placeholder part is stored as NULL.
            If ddReleaseMonth.SelectedItem.Text = "MM" Or ddReleaseDay.SelectedItem.Text = "DD" Or ddReleaseYear.SelectedItem.Text = "YYYY" Then
                dr("EmpDateReleased") = System.DBNull.Value
            Else
                ls_empReleaseDate = gf_ConvertDateToString(ddReleaseDay.SelectedItem.Text, ddReleaseMonth.SelectedItem.Text, ddReleaseYear.SelectedItem.Text)
                dr("EmpDateReleased") = ls_empReleaseDate
            End If

            dr("EmpContact") = txtEmpDetFName.Text
            dr("EmpContactRelation") = txtEmpRelation.Text
            dr("EmpContactPhone") = gf_CleanPhoneNumber(txtEmpPh.Text)
            dr("EmpReminderOnOff") = CInt(chkEmpDate.Checked)
            dr("EmpLoadReminder") = CInt(chkEmpRemind.Checked)


            dr("EmpReminderMessage") = txtEmpRemindMess.Text
            dr("EmpOther3") = txtEmpOther3.Text
            dr("EmpOther4") = txtEmpOther4.Text
            dr("EmpOther5") = txtEmpOther5.Text

            '//CREATING NEW RECORD , IF ID Exists then Error....
            ds.Rows.Add(dr)
            ' Runs the builder's INSERT; a key clash raises an exception that the outer Catch
            ' turns into the save-error alert.
            da.Update(ds)

            '//Dispose of the objects used in the Save Process.
            da.Dispose()
            da = Nothing
            ds.Dispose()
            ds = Nothing
            builder.Dispose()
            builder = Nothing
            dr = Nothing


            '-- Need to create default employee group   
            Dim g As System.Guid = System.Guid.NewGuid()

            ' Each new vendor gets one group row with a fresh GUID key and group "ALL V". OLE DB
            ' placeholders are positional, so the AddWithValue calls must follow the order of the
            ' question marks; their names are ignored.
            ls_sql = "INSERT INTO EmployeeGroupDetail(EGDetailID, EmployeeID, EGID) VALUES(?, ?, ?);"
            Dim command As OleDbCommand = New OleDbCommand(ls_sql, Session("cnGlobal"))
            command.Parameters.AddWithValue("@EGDetailID", g.ToString)
            command.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID") & "")
            command.Parameters.AddWithValue("@EGID", "ALL V")

            command.ExecuteNonQuery()
            command.Dispose()


            ' Must run after the Employee insert and after Session("ddEmpSecurity") is set above.
            gp_SaveEmployeeSecurity()

            If chkWebUser.Checked = True Then
                'Need to create a web user for this employee
                'That means Insert record in WebUser table 
                Dim CheckString As String
                Dim CheckCommand As OleDbCommand
                Dim GI_TotalPaidWebUsers As Int16

                ' Counts the web users already tied to the current product code and compares the
                ' count with the paid limit in session. With a limit of 5 and 5 existing rows,
                ' only the alert is shown; the vendor stays saved, as the message says.
                CheckString = "SELECT COUNT(*) FROM WebUsers WHERE  WebUsers.Misc1 = ?;"
                CheckCommand = New OleDbCommand(CheckString, Session("cnGlobal"))
                CheckCommand.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                If Not IsDBNull(CheckCommand.ExecuteScalar()) Then
                    GI_TotalPaidWebUsers = CheckCommand.ExecuteScalar()
                End If
                If GI_TotalPaidWebUsers >= Session("gvi_NumOfPaidWebUsers") Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Status: You Cannot Mark Vendor as BillQuick User as You have already assigned All Paid Users. Record saved successfully'); </script>")
                Else
                    CheckString = "INSERT INTO WebUsers (EmployeeID,Misc1) VALUES (?,?);"
                    CheckCommand = New OleDbCommand(CheckString, Session("cnGlobal"))
                    ' The web-user ID is stored upper-cased, unlike the Employee row, which keeps
                    ' the ID as typed.
                    CheckCommand.Parameters.AddWithValue("@EmployeeID", UCase(Session("txtEmpID")) & "")
                    CheckCommand.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                    CheckCommand.ExecuteNonQuery()
                    CheckCommand.Dispose()
                End If
            End If

            ' Leaves the session pointing at the saved vendor, then reloads the grid on its
            ' current page so the new row appears.
            Session("EmpMode") = ""
            Session("NewECloneID") = Session("txtEmpID")

            fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)


            '****** windows event log *******************************************************************
            Try
                ' A logging failure is swallowed so that it cannot turn a completed save into a
                ' failed one.
                WriteToEventLogFile(Session("gs_UserID").ToString(), "Vendor", "Save", txtEmpID.Text.Trim + " ")
            Catch ex As Exception
            End Try
            Return True
        Catch Exp As System.Exception
            ' The Catch has no Return, so the function returns False after the alert.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Save Error", "<script language=Javascript> alert('The vendor record could not be saved completely.'); </script>")
        Finally
            ls_sql = Nothing
            Dim ls_ As String = Nothing
            Dim dt As Date
        End Try


    End Function
    ''' <summary>
    ''' Reads the ID from session and counts rows matching either the trimmed ID as typed or its
    ''' upper-case form; " ab12 " checks both "AB12" and "ab12". Any count above zero shows the
    ''' alert and returns True. An exception in the query is swallowed, and the function then
    ''' returns False, so a failed check counts as no duplicate.
    ''' </summary>
    Private Function ff_IsDuplicateEmployeeID(ByVal NewEmpID As String) As Boolean
        Dim ls_sql As String
        ls_sql = "SELECT Count(*) FROM Employee WHERE EmployeeID=? OR EmployeeID=?"
        Dim LoCommand As OleDbCommand

        LoCommand = New OleDbCommand(ls_sql, Session("cnGlobal"))
        LoCommand.Parameters.AddWithValue("@EmployeeIDUpper", Trim(Session("txtEmpID").ToUpper()))
        LoCommand.Parameters.AddWithValue("@EmployeeID", Trim(Session("txtEmpID")))
        Try
            If LoCommand.ExecuteScalar() > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate Vendor ID. Vendor ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch Exp As System.Exception
        Finally
            LoCommand.Dispose()
            LoCommand = Nothing
            ls_sql = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A setting of "Default" writes the fixed per-module defaults. Any other value is treated as
    ''' the name of a template in EmpSecurityTemplate, whose rows are copied module by module to
    ''' this vendor.
    ''' </summary>
    Sub gp_SaveEmployeeSecurity()
        If Session("ddEmpSecurity") = "Default" Then

            fp_AssignSecurityDefaults(Session("txtEmpID").ToString)

        Else
            ' SAVING EMPLOYEE SECURITY TO USE TEMPLATE
            Dim strTempSettings As String = String.Empty
            Dim strSecuritySettings As String = String.Empty
            Dim lobjCmd As OleDb.OleDbCommand = Nothing
            Dim strSqlCmd As String = String.Empty
            Dim strSettings As String = String.Empty
            Dim objDTblTemp As DataTable = New DataTable
            Dim objDAdpTemp As OleDb.OleDbDataAdapter = Nothing

            Try
                ' GETS THE SECURITY SETTINGS 
                strSqlCmd = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID = ?"
                lobjCmd = New OleDbCommand(strSqlCmd, Session("cnGlobal"))
                lobjCmd.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID").ToString)
                strSettings = lobjCmd.ExecuteScalar() & ""
                ' The first "|"-separated segment of module 0 belongs to the employee. If no
                ' module 0 row exists yet, it is built from the encrypted ID; otherwise the
                ' existing segment is kept, e.g. "K|1|0" gives "K|".
                If strSettings.Trim = "" Then
                    strSettings = mdlGProc.DoEncrypt(Session("txtEmpID").ToString) & "|"
                Else
                    Dim arrSetColl As String() = Split(strSettings, "|")
                    strSettings = arrSetColl(0) & "|"
                End If

                strSqlCmd = "SELECT ModuleID, Settings From EmpSecurityTemplate Where SettingName=?;"
                objDAdpTemp = New OleDb.OleDbDataAdapter(strSqlCmd, CType(Session("cnGlobal"), OleDbConnection))
                objDAdpTemp.SelectCommand.Parameters.AddWithValue("@SettingName", Session("ddEmpSecurity") & "")
                objDAdpTemp.Fill(objDTblTemp)

                For intLoopCount As Integer = 0 To objDTblTemp.Rows.Count - 1

                    ' For module 0, the template's own first segment is dropped and the employee's
                    ' is put in front, e.g. template "T|1|0" with prefix "K|" gives "K|1|0". All
                    ' other modules are copied unchanged.
                    If (CShort(objDTblTemp.Rows(intLoopCount).Item(0)) = 0) Then
                        strTempSettings = objDTblTemp.Rows(intLoopCount).Item(1) & ""
                        Dim intTemp As Integer = strTempSettings.IndexOf("|")
                        strTempSettings = strTempSettings.Substring(intTemp + 1)

                        strSecuritySettings = strSettings & strTempSettings & ""

                    Else
                        strSecuritySettings = objDTblTemp.Rows(intLoopCount).Item(1) & ""

                    End If

                    ' The result code and error message are discarded here; the Catch alert is the
                    ' only failure report from this loop.
                    ff_setSecuritySettings(objDTblTemp.Rows(intLoopCount).Item(0), Session("txtEmpID").ToString, strSecuritySettings, "")
                Next

            Catch Exp As System.Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Security Error", "<script language=Javascript> alert('The security settings for this vendor could not be copied completely.'); </script>")
            Finally
                If objDAdpTemp IsNot Nothing Then
                    objDAdpTemp.Dispose()
                End If
                objDAdpTemp = Nothing
                objDTblTemp.Dispose()
                objDTblTemp = Nothing
                lobjCmd.Dispose()
                lobjCmd = Nothing

                ' Set in Finally, so the last security choice is recorded even when copying
                ' failed.
                Session("LastEmpSecurity") = Session("ddEmpSecurity")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes default settings for modules 0 through 46, one upsert each, built from the encrypted
    ''' ID and the "H" argument. Return codes are ignored, and strErrorMessage holds only the most
    ''' recent failure message.
    ''' </summary>
    Sub fp_AssignSecurityDefaults(ByVal ls_EmpID As String)
        Dim strSettingsfull As String = String.Empty
        Dim strErrorMessage As String = String.Empty
        For intModID As Integer = 0 To 46
            strSettingsfull = mdlGProc.gf_getDefaultSecuritySettings(DoEncrypt(ls_EmpID), "H", intModID)
            ff_setSecuritySettings(intModID, ls_EmpID, strSettingsfull, strErrorMessage)
        Next
    End Sub

    ''' <summary>
    ''' Inserts or updates one SecurityTable row for the module and employee. Returns 0 on success,
    ''' or 1 on failure with the exception message and stack trace written to strErrMsg.
    ''' </summary>
    Public Function ff_setSecuritySettings(ByVal moduleID As Integer, ByVal EmpId As String, ByVal strSettings As String, ByRef strErrMsg As String) As Integer
        Dim oOleDbCommand As OleDb.OleDbCommand = Nothing
        Dim oOleDbDataReader As OleDb.OleDbDataReader = Nothing
        Dim strSqlSelect As String = String.Empty
        Dim strSqlInsert As String = String.Empty
        Dim strSqlUpdate As String = String.Empty

        ' Stored settings always end with "|", e.g. "K|1|0" becomes "K|1|0|"; a value that already
        ' ends with one is left as it is.
        If strSettings.EndsWith("|") = False Then
            strSettings &= "|"
        End If

        ' moduleID is an Integer, so it is concatenated into the SQL as a number; only the
        ' employee ID goes in as a parameter.
        strSqlSelect = "Select * from SecurityTable where ModuleID="
        strSqlSelect &= moduleID
        strSqlSelect &= " and EmployeeId=?"


        strSqlInsert = "Insert into SecurityTable(ModuleID,EmployeeID,Settings) values("
        strSqlInsert &= moduleID & ","
        strSqlInsert &= "?,"
        strSqlInsert &= "?)"

        strSqlUpdate = "Update SecurityTable set Settings="
        strSqlUpdate &= "? where EmployeeId="
        strSqlUpdate &= "? and ModuleID="
        strSqlUpdate &= moduleID & ""
        Try
            oOleDbCommand = New OleDb.OleDbCommand(strSqlSelect, Session("cnGlobal"))
            oOleDbCommand.Parameters.AddWithValue("@EmployeeId", EmpId & "")
            oOleDbDataReader = oOleDbCommand.ExecuteReader

            ' The reader is closed before the command is reused, because an open reader blocks
            ' other commands on the same connection.
            If oOleDbDataReader.Read = True Then
                oOleDbDataReader.Close()
                oOleDbCommand.CommandText = strSqlUpdate
                oOleDbCommand.Parameters.Clear()
                ' The parameter order follows the question marks: Settings then EmployeeId for the
                ' update, and EmployeeID then Settings for the insert's column list.
                oOleDbCommand.Parameters.AddWithValue("@Settings", strSettings)
                oOleDbCommand.Parameters.AddWithValue("@EmployeeId", EmpId & "")
                Try
                    oOleDbCommand.ExecuteNonQuery()
                    ff_setSecuritySettings = 0
                Catch updateFail As Exception
                    ff_setSecuritySettings = 1
                    strErrMsg = updateFail.Message & ControlChars.CrLf & "(" & updateFail.StackTrace & ")" & ControlChars.CrLf
                End Try

            Else
                oOleDbDataReader.Close()
                oOleDbCommand.CommandText = strSqlInsert
                oOleDbCommand.Parameters.Clear()
                oOleDbCommand.Parameters.AddWithValue("@EmployeeId", EmpId & "")
                oOleDbCommand.Parameters.AddWithValue("@Settings", strSettings)
                Try
                    oOleDbCommand.ExecuteNonQuery()
                    ff_setSecuritySettings = 0
                Catch insertFail As Exception
                    ff_setSecuritySettings = 1
                    strErrMsg = insertFail.Message & ControlChars.CrLf & "(" & insertFail.StackTrace & ")" & ControlChars.CrLf
                End Try
            End If

            oOleDbCommand = Nothing
        Catch excp As Exception
            strErrMsg = excp.Message & ControlChars.CrLf & "(" & excp.StackTrace & ")" & ControlChars.CrLf
            ff_setSecuritySettings = 1
        Finally

            ' The reader is closed again here so that it is also released when an exception occurs
            ' between ExecuteReader and the Close calls above.
            If oOleDbDataReader Is Nothing = False Then
                oOleDbDataReader.Close()
            End If

            If oOleDbCommand Is Nothing = False Then
                oOleDbCommand.Dispose()

            End If

        End Try
    End Function

End Class
