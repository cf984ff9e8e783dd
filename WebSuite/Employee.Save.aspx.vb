' Adds a new employee record from the page's form fields and runs the follow-up steps that depend
' on it. fp_SaveRecord first trims the ID held in session and rejects it if
' ff_IsDuplicateEmployeeID finds a match, if it is reserved, or if required fields are blank. It
' then builds one row against an empty schema query and inserts it through a command builder.
' After the insert it writes an event log entry, updates group tables, saves security and
' optionally adds a WebUsers row. Every failure is reported to the browser as a registered script
' alert, and the function returns False.
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Partial Public Class Employee_Employee
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Inserts one new Employee row from the form, then logs it, updates group tables, saves
    ''' security and can add a WebUsers row. Returns False when the duplicate ID check or one of
    ''' the three checks below fails, or when the save raises an error.
    ''' </summary>
    Public Function fp_SaveRecord() As Boolean
        ' Stays 0 when the WebUsers count comes back as DBNull, so the paid-user limit check then
        ' compares 0 against the limit.
        Dim NumWUsers As Int16
        ' Trims the session copy in place so the duplicate check, the reserved-name check, group
        ' tables, security and WebUsers all see the same value; the inserted row itself takes
        ' txtEmpID.Text.Trim.
        Session.Item("txtEmpID") = Trim(Session.Item("txtEmpID"))
        If ff_IsDuplicateEmployeeID(Session.Item("txtEmpID")) Then
            Return False
        End If

        ' ToUpper makes the reserved-name test case-insensitive, so "supervisor" and "Supervisor"
        ' are both rejected, and fp_ClickNew runs before returning, as it does on a duplicate ID.
        If Session.Item("txtEmpID").ToUpper = "SUPERVISOR" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('Employee ID cannot be Supervisor, It is reserved .'); </script>")
            fp_ClickNew()
            Return False
        ElseIf Trim(txtEmpFName.Text) = "" Or Trim(txtEmpLName.Text) = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('First name and Last name are required fields and cannot be left blank .'); </script>")
            Return False
        ElseIf txtEmpBR.Text = ("") Or txtEmpCR.Text = ("") Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('Bill Rate and Cost Rate are required fields and cannot be left blank .'); </script>")
            Return False
        End If
        Dim sSQL As String
        Try
            ' The always-false WHERE returns no rows but still fills the DataTable with every
            ' Employee column. NewRow therefore has the full schema and the command builder can
            ' derive an INSERT.
            sSQL = "Select Employee.* from Employee where 1 = 2 ;"
            Dim adapt As New OleDbDataAdapter(sSQL, CType(Session.Item("cnGlobal"), OleDbConnection))
            Dim dt As New DataTable()
            ' The builder attaches to the adapter and generates the INSERT that adapt.Update uses
            ' later, so it must exist before Update is called.
            Dim objcmd As New OleDbCommandBuilder(adapt)
            adapt.Fill(dt)
            Dim newRow As Data.DataRow
            newRow = dt.NewRow
            newRow("EmployeeID") = txtEmpID.Text.Trim
            newRow("IsSub") = 0
            newRow("EmpSSN") = txtEmpSS.Text
            newRow("EmpSalt") = ddEmpSalute.SelectedValue
            newRow("EmpFName") = txtEmpFName.Text
            newRow("EmpMI") = txtEmpMI.Text
            newRow("EmpLName") = txtEmpLName.Text
            newRow("EmpDepartment") = txtEmpDept.Text
            newRow("EmpTitle") = txtEmpTitle.Text
            newRow("EmpStreet") = txtEmpStreet.Text
            newRow("EmpStreet2") = txtEmpstreet2.Text
            newRow("EmpCity") = txtEmpCity.Text
            newRow("EmpState") = txtEmpState.Text
            ' The zip code is passed through the same cleaner as the phone numbers.
            newRow("EmpZip") = gf_CleanPhoneNumber(txtEmpZip.Text)
            newRow("EmpCountry") = txtEmpCountry.Text
            ' The cleaned value is written back to the textbox so the form shows what was stored;
            ' cleaning it again on the next line works on already cleaned text.
            txtEmpPhone.Text = gf_CleanPhoneNumber(txtEmpPhone.Text)
            newRow("EmpHPhone") = gf_CleanPhoneNumber(txtEmpPhone.Text)
            newRow("EmpExtension") = txtEmpExt.Text
            newRow("EmpHFax") = gf_CleanPhoneNumber(txtEmpFax.Text)
            txtMobNo.Text = gf_CleanPhoneNumber(txtMobNo.Text)
            newRow("MobileNumber") = gf_CleanPhoneNumber(txtMobNo.Text)
            newRow("EmpEmail") = txtEmpEmail.Text
            newRow("EmpOther1") = txtEmpOther1.Text
            newRow("EmpOther2") = txtEmpOther2.Text
            newRow("Status") = ddEmpStatus.SelectedValue
            newRow("EmpMemo") = txtEmpMemo.Text
            newRow("EmpManager") = txtMangr.Text
            newRow("EmpNSS") = ddEmpSecurity.SelectedValue

            ' In VB, CInt(True) is -1 and CInt(False) is 0, so every checkbox flag in this row is
            ' stored as -1 or 0.
            newRow("BQUser") = CInt(chkEmpBQUser.Checked)
            ' Stores the list position, not the value: the third item stores 2. Reordering these
            ' dropdowns' items changes the meaning of stored numbers.
            newRow("EmpRole") = Me.ddEmpRole.SelectedIndex
            newRow("SubmitTo") = Me.ddSubmitTo.SelectedIndex
            newRow("CompTimeHours") = Me.txtCTHrs.Text

            ' CDbl parses using the server culture, and Math.Abs drops a sign, so an entry of
            ' "-45.5" is stored as 45.5.
            newRow("EmpBillRate") = Math.Abs(CDbl(txtEmpBR.Text))
            ' A blank optional rate becomes "0" and is written back to the textbox before parsing,
            ' so CDbl never sees an empty string here.
            If Trim(txtEmpBROT.Text) = "" Then txtEmpBROT.Text = "0"
            newRow("EmpOTBillRate") = Math.Abs(CDbl(txtEmpBROT.Text))
            newRow("EmpCostRate") = Math.Abs(CDbl(txtEmpCR.Text))
            If Trim(txtEmpCROT.Text) = "" Then txtEmpCROT.Text = "0"
            newRow("EmpOTCostRate") = Math.Abs(CDbl(txtEmpCROT.Text))
            ' A blank overhead multiplier defaults to 1, not 0, so an unset factor leaves cost
            ' unchanged rather than zeroing it.
            If Trim(txtOverHeadMult.Text) = "" Then txtOverHeadMult.Text = "1"
            newRow("OverheadFactor") = Math.Abs(CDbl(txtOverHeadMult.Text))
            newRow("EPPayPeriod") = txtEmpPayPeriod.Text
            If Trim(txtEmpPayAmt.Text) = "" Then txtEmpPayAmt.Text = "0"
            newRow("EPSalary") = txtEmpPayAmt.Text
            newRow("EmpAutoDeposit") = CInt(chkEmpAutoDep.Checked)
            newRow("EmpBankAcct") = txtEmpAccNo.Text
            newRow("EmpBankRtng") = txtEmpBankRoute.Text
            Dim ls_empHireDate As String
            ' If any hire-date part is still at its placeholder, today's date is used.
            ' gf_ConvertDateToString takes day, month, then year. These checks read SelectedValue,
            ' while the raise and release checks read SelectedItem.Text.
            If (ddHireMonth.SelectedValue = "MM" Or ddHireDay.SelectedValue = "DD" Or ddHireYear.SelectedValue = "YYYY") Then
                ls_empHireDate = gf_ConvertDateToString(System.DateTime.Today.Day, System.DateTime.Today.Month, System.DateTime.Today.Year)
            Else
                ls_empHireDate = gf_ConvertDateToString(ddHireDay.SelectedItem.Text, ddHireMonth.SelectedItem.Text, ddHireYear.SelectedItem.Text)
            End If
            newRow("EmpDateHired") = ls_empHireDate


            Dim ls_empLastRaise As String
            ' Unlike the hire date, a raise date with any part left at a placeholder is stored as
            ' NULL, so a half-filled date such as month and day without year is discarded.
            If (ddRaiseMonth.SelectedItem.Text = "MM" Or ddRaiseday.SelectedItem.Text = "DD" Or ddRaiseYear.SelectedItem.Text = "YYYY") Then
                newRow("EPDateLastRaise") = DBNull.Value
            Else
                ls_empLastRaise = gf_ConvertDateToString(ddRaiseday.SelectedItem.Text, ddRaiseMonth.SelectedItem.Text, ddRaiseYear.SelectedItem.Text)
                newRow("EPDateLastRaise") = ls_empLastRaise
            End If

            ' The release date follows the same rule as the raise date: any placeholder part
            ' stores NULL.
            If (ddReleaseMonth.SelectedItem.Text = "MM" Or ddReleaseDay.SelectedItem.Text = "DD" Or ddReleaseYear.SelectedItem.Text = "YYYY") Then
                newRow("EmpDateReleased") = DBNull.Value
            Else
                ls_empReleaseDate = gf_ConvertDateToString(ddReleaseDay.SelectedItem.Text, ddReleaseMonth.SelectedItem.Text, ddReleaseYear.SelectedItem.Text)
                newRow("EmpDateReleased") = ls_empReleaseDate
            End If

            ' The integer 0 is converted to the string "0" on assignment to Text. Percentage
            ' fields are stored as the entered text, not passed through Math.Abs.
            If Trim(txtEmpPensPerc.Text) = "" Then txtEmpPensPerc.Text = 0
            newRow("EmpPensionPerc") = txtEmpPensPerc.Text

            If Trim(txtEmpPensAmt.Text) = "" Then txtEmpPensAmt.Text = "0"
            newRow("EmpPensionAmt") = Math.Abs(CDbl(txtEmpPensAmt.Text))
            If Trim(txtEmpMedPerc.Text) = "" Then txtEmpMedPerc.Text = "0"
            ' From here on the pattern holds: each Perc field is stored as raw text after a blank
            ' becomes "0", and each Amt field is parsed and made non-negative with
            ' Math.Abs(CDbl(...)).
            newRow("EmpMedPerc") = txtEmpMedPerc.Text

            If Trim(txtEmpMedAmt.Text) = "" Then txtEmpMedAmt.Text = "0"
            newRow("EmpMedAmt") = Math.Abs(CDbl(txtEmpMedAmt.Text))
            If Trim(txtEmpDentalPerc.Text) = "" Then txtEmpDentalPerc.Text = "0"
            newRow("EmpDentPerc") = txtEmpDentalPerc.Text
            If Trim(txtEmpDentalAmt.Text) = "" Then txtEmpDentalAmt.Text = "0"
            newRow("EmpDentAmt") = Math.Abs(CDbl(txtEmpDentalAmt.Text))
            If Trim(txtEmpVisionPerc.Text) = "" Then txtEmpVisionPerc.Text = "0"
            newRow("EmpVisPerc") = txtEmpVisionPerc.Text

            If Trim(txtEmpVisionAmt.Text) = "" Then txtEmpVisionAmt.Text = "0"
            newRow("EmpVisAmt") = Math.Abs(CDbl(txtEmpVisionAmt.Text))

            If Trim(txtEmpDeferPerc.Text) = "" Then txtEmpDeferPerc.Text = "0"
            newRow("EmpDefPymtPerc") = txtEmpDeferPerc.Text
            If Trim(txtEmpDeferAmt.Text) = "" Then txtEmpDeferAmt.Text = "0"
            newRow("EmpDefPymt") = Math.Abs(CDbl(txtEmpDeferAmt.Text))
            If Trim(txtEmpCafPerc.Text) = "" Then txtEmpCafPerc.Text = "0"
            newRow("EmpCafeteriaPerc") = txtEmpCafPerc.Text
            If Trim(txtEmpCafAmt.Text) = "" Then txtEmpCafAmt.Text = "0"
            newRow("EmpCafeteriaAmt") = Math.Abs(CDbl(txtEmpCafAmt.Text))

            If Trim(txtEmpDedAmt1Perc.Text) = "" Then txtEmpDedAmt1Perc.Text = "0"
            newRow("EmpOtherDeduct1Perc") = txtEmpDedAmt1Perc.Text
            If Trim(txtEmpDedAmt1Amt.Text) = "" Then txtEmpDedAmt1Amt.Text = "0"
            newRow("EmpOtherDeduct1Amt") = Math.Abs(CDbl(txtEmpDedAmt1Amt.Text))
            If Trim(txtEmpDedAmt2Perc.Text) = "" Then txtEmpDedAmt2Perc.Text = "0"
            newRow("EmpOtherDeduct2Perc") = txtEmpDedAmt2Perc.Text
            If Trim(txtEmpDedAmt2Amt.Text) = "" Then txtEmpDedAmt2Amt.Text = "0"
            newRow("EmpOtherDeduct2Amt") = Math.Abs(CDbl(txtEmpDedAmt2Amt.Text))

            newRow("EPFedStatus") = txtEmpFedStatus.Text
            If Trim(txtEmpFedAllow.Text) = "" Then txtEmpFedAllow.Text = "0"
            newRow("EPFedAllow") = txtEmpFedAllow.Text
            If Trim(txtEmpFedExtra.Text) = "" Then txtEmpFedExtra.Text = "0"
            newRow("EPFedExtra") = txtEmpFedExtra.Text
            newRow("EPDeferred") = CInt(chkEmpDeffered.Checked)

            newRow("EPFuta") = CInt(chkEmpFuta.Checked)
            newRow("EPFedTax") = CInt(chkEmpIncTax.Checked)
            newRow("EPMCare") = CInt(chkEmpMedicare.Checked)
            newRow("EPSSec") = CInt(chkEmpSocSec.Checked)
            newRow("EPPension") = CInt(chkEmpPension.Checked)
            newRow("EPStateStatus") = txtEmpStateStatus.Text
            If Trim(txtEmpStateAllow.Text) = "" Then txtEmpStateAllow.Text = "0"
            newRow("EPStateAllow") = txtEmpStateAllow.Text
            If Trim(txtEmpStateExtra.Text) = "" Then txtEmpStateExtra.Text = "0"
            newRow("EPStateExtra") = txtEmpStateExtra.Text
            newRow("EPStateDI") = txtEmpStateDI.Text
            newRow("EPStatesUI") = txtStateUnemp.Text
            newRow("EPStateW2ID") = txtEmpStateW2.Text
            newRow("EPStatesWH") = txtStateWith.Text
            newRow("EPLocalStatus") = txtEmpLocalStatus.Text
            If Trim(txtEmpLocalAllow.Text) = "" Then txtEmpLocalAllow.Text = "0"
            newRow("EPLocalAllow") = txtEmpLocalAllow.Text
            newRow("EPLocalW2ID") = txtEmpLocalW2.Text

            If Trim(txtEmpStateDis.Text) = "" Then txtEmpStateDis.Text = "0"
            newRow("EPPayItemsStateDI") = txtEmpStateDis.Text
            If Trim(txtEmpStateUnemp.Text) = "" Then txtEmpStateUnemp.Text = "0"
            newRow("EPPayItemsSUI") = txtEmpStateUnemp.Text
            If Trim(txtEmpStateWith.Text) = "" Then txtEmpStateWith.Text = "0"
            newRow("EPPayItemsWH") = txtEmpStateWith.Text
            If Trim(txtEmpStateMisc.Text) = "" Then txtEmpStateMisc.Text = "0"
            newRow("EPStateMisc") = txtEmpStateMisc.Text

            newRow("EmpContact") = txtEmpDetFName.Text
            newRow("EmpContactRelation") = txtEmpRelation.Text
            newRow("EmpContactPhone") = gf_CleanPhoneNumber(txtEmpPh.Text)
            If Trim(txtEmpVacc.Text) = "" Then txtEmpVacc.Text = "0"
            newRow("EmpVac") = txtEmpVacc.Text
            If Trim(txtEmpHol.Text) = "" Then txtEmpHol.Text = "0"
            newRow("EmpHol") = txtEmpHol.Text
            If Trim(txtEmpSick.Text) = "" Then txtEmpSick.Text = "0"
            newRow("EmpSick") = txtEmpSick.Text
            If Trim(txtEmpOthHour1.Text) = "" Then txtEmpOthHour1.Text = "0"
            newRow("EmpOtherHrs1") = txtEmpOthHour1.Text
            If Trim(txtEmpOthHour2.Text) = "" Then txtEmpOthHour2.Text = "0"
            newRow("EmpOtherHrs2") = txtEmpOthHour2.Text
            If Trim(txtEmpPerDay.Text) = "" Then txtEmpPerDay.Text = "0"
            newRow("StandardDayHours") = txtEmpPerDay.Text
            If Trim(txtEmpPerWeek.Text) = "" Then txtEmpPerWeek.Text = "0"
            newRow("StandardHours") = txtEmpPerWeek.Text
            newRow("AutoOTCheck") = CInt(chkEmpAutoOvertime.Checked)
            newRow("EmpReminderOnOff") = CInt(chkEmpDate.Checked)
            newRow("CompTimeFreq") = Me.ddCTFreq.SelectedIndex
            newRow("EmpLoadReminder") = CInt(Me.chkEmpRemind.Checked)
            newRow("EmpReminderMessage") = Me.txtEmpRemindMess.Text
            newRow("EmpOther3") = txtEmpOther3.Text
            newRow("EmpOther4") = txtEmpOther4.Text
            newRow("EmpOther5") = txtEmpOther5.Text
            ' Adding the row marks it as Added, which is what makes Update issue the generated
            ' INSERT for it.
            dt.Rows.Add(newRow)
            ' Sends the single INSERT. A database rejection, for example a text value the column
            ' cannot convert, throws into the outer Catch before any follow-up step runs.
            adapt.Update(dt)

            ' Clean up and get out.
            adapt.Dispose()
            adapt = Nothing
            dt.Dispose()
            dt = Nothing
            objcmd.Dispose()
            objcmd = Nothing
            newRow = Nothing

            ' A logging failure is swallowed so that it cannot turn an already inserted record
            ' into a reported failure.
            Try
                mdlGProc.WriteToEventLogFile(Session.Item("gs_UserID").ToString, "Employee", "New", txtEmpID.Text.Trim + " ")
            Catch ex As Exception

            End Try
            ' These follow-up steps run after the insert has been sent and outside any
            ' transaction, so if one throws, the Catch returns False while the Employee row
            ' remains stored.
            gp_UpdateGroupTables(CType(Session.Item("cnGlobal"), OleDbConnection), Session.Item("txtEmpID").ToString, "Employee", Session.Item("gs_DataProvider"), "")

            ' Security save after Employee update
            fp_SecuritySave(True, Session.Item("txtEmpID"))

            'Create WebUser is Userinfo.checked
            If chkWebUser.Checked = True Then
                Dim ss, sInsSQL As String
                ' Counts existing WebUsers rows whose Misc1 matches the session product code; this
                ' count is measured against the paid-user limit.
                ss = "SELECT COUNT(*) FROM WebUsers WHERE  WebUsers.Misc1 = ?;"
                Dim cmd3 As New OleDbCommand(ss, Session.Item("cnGlobal"))
                cmd3.Parameters.AddWithValue("@Misc1", Convert.ToString(Session("ProdCode")))
                ' The count query runs once for the DBNull test and again to read the value that
                ' is stored.
                If IsDBNull(cmd3.ExecuteScalar) = False Then
                    NumWUsers = CType(cmd3.ExecuteScalar(), Int16)
                End If
                ' With a limit of 5 and 5 existing rows, the alert is shown and no row is added.
                ' The function still returns True, because the employee record itself was saved.
                If NumWUsers >= Session.Item("gvi_NumOfPaidWebUsers") Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('Status: You Cannot Mark Employee as BillQuick User as You have already assigned All Paid Users. Record saved successfully'); </script>")
                Else
                    ' OleDb parameters are positional, so the two values below must be added in
                    ' the same order as the question marks.
                    sInsSQL = "INSERT INTO WebUsers (EmployeeID,Misc1) VALUES (?,?);"
                    Dim cmdB As New OleDbCommand(sInsSQL, Session.Item("cnGlobal"))
                    ' The WebUsers ID is uppercased, so "jdoe" is stored there as "JDOE", while
                    ' the Employee row keeps the case as entered.
                    cmdB.Parameters.AddWithValue("@EmployeeID", Convert.ToString(UCase(Session.Item("txtEmpID"))))
                    cmdB.Parameters.AddWithValue("@Misc1", Convert.ToString(Session("ProdCode")))
                    cmdB.ExecuteNonQuery()
                    cmdB.Dispose()
                End If
            End If
            ' Clears the page mode and keeps the new ID in session under NewECloneID once every
            ' step has succeeded.
            Session.Item("EmpMode") = ""
            Session.Item("NewECloneID") = Session.Item("txtEmpID")
        Catch exp As Exception
            ' Any exception from the whole block, whether parsing, the insert, group tables,
            ' security or WebUsers, produces this same alert and a False result.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('The employee record could not be saved. Please check the entered values and try again.'); </script>")
            Return False
        Finally
            sSQL = Nothing
        End Try
        ' Reached only when the Try block completes, including when the WebUsers row was skipped
        ' because the paid limit was reached.
        Return True
    End Function





    ''' <summary>
    ''' Returns True, after showing an alert and calling fp_ClickNew, when a matching ID exists. The
    ''' query uses the trimmed session ID. If the query throws, the empty Catch falls through to the
    ''' end of the function, which returns the default False.
    ''' </summary>
    Private Function ff_IsDuplicateEmployeeID(ByVal NewEmpID As String) As Boolean


        ' Matches either the uppercased or the as-entered ID. Under case-sensitive comparison,
        ' "jdoe" therefore finds a stored "jdoe" or "JDOE" but not "JDoe".
        Dim sSQL As String = "SELECT Count(*) FROM Employee WHERE EmployeeID=? OR EmployeeID=?"
        Dim cmd As New OleDbCommand(sSQL, Session.Item("cnGlobal"))
        ' The parameter names are only labels; OleDb binds by position, so the uppercased value
        ' fills the first question mark.
        cmd.Parameters.AddWithValue("@EmployeeIDUpper", Trim(Session.Item("txtEmpID").ToUpper))
        cmd.Parameters.AddWithValue("@EmployeeID", Trim(Session.Item("txtEmpID")))
        Try
            ' ExecuteScalar returns an Object, which is compared with 0 through late binding; any
            ' positive count means a duplicate.
            If cmd.ExecuteScalar() > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate Employee ID. Employee ID must be a unique value.'); </script>")
                fp_ClickNew()
                Return True
            End If
            Return False
        Catch exp As Exception
        Finally
            ' Finally runs even after the early Return statements, so the command is disposed on
            ' every path.
            cmd.Dispose()
            cmd = Nothing
            sSQL = Nothing

        End Try
    End Function


End Class
