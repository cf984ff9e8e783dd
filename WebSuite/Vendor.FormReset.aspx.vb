' Drives an employee-style record form whose fields are loaded from the Employee table and cleared
' for new entry. The button handlers send control to fp_CancelCP, fp_ClickNew, fp_DeleteCP or
' fp_NavigateToHome, and the first two call fp_ProcessSessionVariables to blank every field.
' Loading a record also goes through fp_ProcessSessionVariables, using the OleDb connection stored
' in Session("CnGlobal"). Session("EmpMode") is set to "New" on reset and to "Edit" once a row is
' read, and Session("txtEmpID") holds the current key. Closing the form removes the page's session
' keys and hands off to client script.
Imports System.Data.OleDb
Imports System.Drawing

Partial Public Class Vendor_Vendor
    Inherits System.Web.UI.Page

#Region " Procedures "

    ''' <summary>
    ''' Runs up to two phases in a fixed order, reset first and then load, so a call with both flags
    ''' set blanks the form before filling it. With pDoReset False and pDoFlood True, any field
    ''' whose database value is null and that is guarded by IsDBNull keeps whatever the control
    ''' already showed.
    ''' </summary>
    Private Sub fp_ProcessSessionVariables(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")
        ' ****************************************************************************************************
        '  Procedure:      fp_ProcessSessionVariables()
        '  Description:    Handles flooding of session variables to the screen
        '
        '  Parameters:     pDoFlood - Boolean to determine if the control should be flooded
        '                  pDoReset - Boolean to determine if the control should be reset
        '                  pID - Key Field Value
        '  Returns:        N/A
        ' ****************************************************************************************************

        Dim lsSQL As String

        ' Reset puts every control in its blank or default state and sets the mode to "New", so a
        ' following save is treated as an insert.
        If pDoReset = True Then
            Session("EmpMode") = "New"
            txtEmpID.Enabled = True

            txtEmpID.Text = ""
            txtEmpSS.Text = ""
            txtEmpFName.Text = ""
            txtEmpMI.Text = ""
            txtEmpLName.Text = ""
            txtCompany.Text = ""
            txtEmpTitle.Text = ""
            txtEmpStreet.Text = ""
            txtEmpstreet2.Text = ""
            txtEmpCity.Text = ""
            txtEmpState.Text = ""
            txtEmpZip.Text = ""
            txtEmpCountry.Text = ""
            txtEmpPhone.Text = ""
            txtMobNo.Text = ""
            txtEmpExt.Text = ""
            txtEmpFax.Text = ""
            txtEmpEmail.Text = ""
            txtEmpOther1.Text = ""
            txtEmpOther2.Text = ""
            ' SelectedValue only accepts a value that exists in the list. "Active", "Default",
            ' "Specify", "MM", "DD" and "YYYY" must therefore be items of the matching dropdowns,
            ' or this assignment throws.
            ddEmpStatus.SelectedValue = "Active"
            ddEmpSecurity.SelectedValue = "Default"
            Session("ddEmpSecurity") = ""
            ddEmpRole.SelectedValue = "Default"
            ddSubmitTo.SelectedValue = "Specify"

            chkEmpBQUser.Checked = False
            chkWebUser.Checked = False
            txtEmpBR.Text = ""
            txtEmpBROT.Text = ""
            txtEmpCR.Text = ""
            txtEmpCROT.Text = ""
            ' The overhead multiplier defaults to 1, and the integer is implicitly converted to
            ' the text "1".
            txtOverHeadMult.Text = 1
            ' The hire date defaults to today. The integer parts become unpadded strings such as
            ' "3" for March, so the day and month dropdown values must be unpadded as well.
            ddHireMonth.SelectedValue = Today.Month
            ddHireDay.SelectedValue = Today.Day
            ddHireYear.SelectedValue = Today.Year
            ' Release, reminder and next-reminder dates reset to their placeholder items rather
            ' than to today.
            ddReleaseMonth.SelectedValue = "MM"
            ddReleaseDay.SelectedValue = "DD"
            ddReleaseYear.SelectedValue = "YYYY"
            txtEmpDetFName.Text = ""
            txtEmpRelation.Text = ""
            txtEmpPh.Text = ""

            chkEmpDate.Checked = False
            ddRemindMonth.SelectedValue = "MM"
            ddRemindDay.SelectedValue = "DD"
            ddRemindYear.SelectedValue = "YYYY"
            ddNxtRemindMonth.SelectedValue = "MM"
            ddNxtRemindDay.SelectedValue = "DD"
            ddNxtRemindYear.SelectedValue = "YYYY"
            chkEmpRemind.Checked = False
            txtEmpRemindMess.Text = ""
            txtEmpOther3.Text = ""
            txtEmpOther4.Text = ""
            txtEmpOther5.Text = ""
            Session("ddEmpSecurity") = ""
        End If

        If pDoFlood = True Then
            ' The key is stored in session before the query runs, even when it is empty, so later
            ' handlers see the requested ID whether or not a row is found.
            Session("txtEmpID") = pID
            ' An empty ID skips both queries and leaves the form as the reset, or the earlier
            ' state, left it.
            If pID <> "" Then
                lsSQL = "SELECT * FROM Employee WHERE EmployeeID = ?;"
                ' The command runs on the shared connection kept in session. That connection must
                ' already be open, or ExecuteReader throws and the catch block shows the
                ' load-error alert.
                Dim myCommand As New Data.OleDb.OleDbCommand(lsSQL, CType(Session("CnGlobal"), Data.OleDb.OleDbConnection))
                ' OleDb binds "?" placeholders by position, not by name, so the parameter name
                ' here is only a label.
                myCommand.Parameters.AddWithValue("@EmployeeID", pID)
                Dim objReader As Data.OleDb.OleDbDataReader = Nothing
                Try
                    objReader = myCommand.ExecuteReader()

                    ' When no row matches, the loop body never runs: the mode is not switched to
                    ' "Edit" and the fields keep their prior values. When several rows match, each
                    ' one overwrites the last and the final row wins.
                    Do While objReader.Read()
                        Session("EmpMode") = "Edit"
                        ' Appending "" turns a DBNull value into an empty string, so text fields
                        ' show blank instead of failing on null.
                        txtEmpID.Text = objReader.Item("EmployeeID") & ""
                        txtEmpSS.Text = objReader.Item("EmpSSN") & ""

                        '//indivual salutation drop down
                        If (objReader.Item("EmpSalt") & "") <> "" Then
                            ' The helper runs on the stored salutation before Text is assigned,
                            ' and only for a non-empty value. An empty value goes straight to
                            ' Text.
                            gf_HandleMissingComboItem(ddEmpName, objReader.Item("EmpSalt"))
                        End If
                        ddEmpName.Text = objReader.Item("EmpSalt") & ""

                        txtEmpFName.Text = objReader.Item("EmpFName") & ""
                        txtEmpMI.Text = objReader.Item("EmpMI") & ""
                        txtEmpLName.Text = objReader.Item("EmpLName") & ""
                        txtCompany.Text = objReader.Item("EmpCompany") & ""
                        txtEmpTitle.Text = objReader.Item("EmpTitle") & ""
                        txtEmpStreet.Text = objReader.Item("EmpStreet") & ""
                        txtEmpstreet2.Text = objReader.Item("EmpStreet2") & ""
                        txtEmpCity.Text = objReader.Item("EmpCity") & ""
                        txtEmpState.Text = objReader.Item("EmpState") & ""
                        ' Zip, home phone, mobile and fax are each passed through
                        ' gf_FormatPhoneNumber2 together with a separate session value. The
                        ' contact phone further down uses gf_FormatPhoneNumber, which takes only
                        ' the value.
                        txtEmpZip.Text = gf_FormatPhoneNumber2(objReader.Item("EmpZip") & "", Session("Ven_Zip"))
                        txtEmpCountry.Text = objReader.Item("EmpCountry") & ""
                        txtEmpPhone.Text = gf_FormatPhoneNumber2(objReader.Item("EmpHPhone") & "", Session("VenPhone"))
                        txtMobNo.Text = gf_FormatPhoneNumber2(objReader.Item("MobileNumber") & "", Session("VenMobile"))
                        txtEmpExt.Text = objReader.Item("EmpExtension") & ""
                        txtEmpFax.Text = gf_FormatPhoneNumber2(objReader.Item("EmpHFax") & "", Session("VenFax"))
                        txtEmpEmail.Text = objReader.Item("EmpEmail") & ""
                        txtEmpOther1.Text = objReader.Item("EmpOther1") & ""
                        txtEmpOther2.Text = objReader.Item("EmpOther2") & ""
                        ' Status is assigned without a list check, so a stored status that is not
                        ' a dropdown item throws here and ends the load through the catch block.
                        ddEmpStatus.SelectedValue = objReader.Item("Status") & ""

                        ' manage EmpNSS which may not yet exists in the combo! 
                        If (objReader.Item("EmpNSS") & "") <> "" Then
                            gf_HandleMissingComboItem(ddEmpSecurity, objReader.Item("EmpNSS"))
                        End If
                        ddEmpSecurity.Text = objReader.Item("EmpNSS") & ""
                        ' The loaded security value is kept in session. Reset and
                        ' fp_KillSessionVariables clear it.
                        Session("ddEmpSecurity") = ddEmpSecurity.Text

                        ' manage EmpRole
                        If IsNumeric(objReader.Item("EmpRole") & "") Then
                            ' A numeric role is treated as a list position rather than a value.
                            ' For example, "2" is converted to an integer and selects the third
                            ' item. A non-numeric role is selected by value only when that value
                            ' exists; otherwise the current selection stays.
                            ddEmpRole.SelectedIndex = objReader.Item("EmpRole") & ""
                        ElseIf ddEmpRole.Items.FindByValue(objReader.Item("EmpRole") & "") IsNot Nothing Then
                            ddEmpRole.SelectedValue = objReader.Item("EmpRole") & ""
                        End If
                        ' SubmitTo follows the same rule as the role: a number is used as an
                        ' index, and text is used as a value only if it is found in the list.
                        If IsNumeric(objReader.Item("SubmitTo") & "") Then
                            ddSubmitTo.SelectedIndex = objReader.Item("SubmitTo") & ""
                        ElseIf ddSubmitTo.Items.FindByValue(objReader.Item("SubmitTo") & "") IsNot Nothing Then
                            ddSubmitTo.SelectedValue = objReader.Item("SubmitTo") & ""
                        End If

                        ' The field is converted to Boolean, then to the text "True" or "False",
                        ' then back to Boolean. A null value leaves the checkbox unchanged.
                        If Not IsDBNull(objReader.Item("BQUser")) Then chkEmpBQUser.Checked = CBool(CBool(objReader.Item("BQUser")) & "")

                        txtEmpBR.Text = objReader.Item("EmpBillRate") & ""
                        txtEmpBROT.Text = objReader.Item("EmpOTBillRate") & ""
                        txtEmpCR.Text = objReader.Item("EmpCostRate") & ""
                        txtEmpCROT.Text = objReader.Item("EmpOTCostRate") & ""
                        txtOverHeadMult.Text = objReader.Item("OverheadFactor") & ""
                        If Not IsDBNull(objReader.Item("EmpDateHired")) Then
                            ' Month, day and year are each taken from the stored date and assigned
                            ' as numbers. For example, a hire date in month 11 on day 5 selects
                            ' "11" and "5", which must exist as dropdown values.
                            ddHireMonth.SelectedValue = CDate(objReader.Item("EmpDateHired")).Month
                            ddHireDay.SelectedValue = CDate(objReader.Item("EmpDateHired")).Day
                            ddHireYear.SelectedValue = CDate(objReader.Item("EmpDateHired")).Year
                        Else
                            ' A record with no hire date shows the placeholders instead of the
                            ' today-based default from the reset.
                            ddHireMonth.SelectedValue = "MM"
                            ddHireDay.SelectedValue = "DD"
                            ddHireYear.SelectedValue = "YYYY"
                        End If

                        If Not IsDBNull(objReader.Item("EmpDateReleased")) Then
                            ddReleaseMonth.SelectedValue = CDate(objReader.Item("EmpDateReleased")).Month
                            ddReleaseDay.SelectedValue = CDate(objReader.Item("EmpDateReleased")).Day
                            ddReleaseYear.SelectedValue = CDate(objReader.Item("EmpDateReleased")).Year
                        Else
                            ddReleaseMonth.SelectedValue = "MM"
                            ddReleaseDay.SelectedValue = "DD"
                            ddReleaseYear.SelectedValue = "YYYY"
                        End If

                        txtEmpDetFName.Text = objReader.Item("EmpContact") & ""
                        txtEmpRelation.Text = objReader.Item("EmpContactRelation") & ""
                        ' The contact phone is only written when it is not null, so a null value
                        ' keeps the previous text.
                        If Not IsDBNull(objReader.Item("EmpContactPhone")) Then
                            txtEmpPh.Text = gf_FormatPhoneNumber(objReader.Item("EmpContactPhone")) & ""
                        End If
                        ' reminder End user date 
                        If Not IsDBNull(objReader.Item("EmpReminderOnOff")) Then chkEmpDate.Checked = CBool(CBool(objReader.Item("EmpReminderOnOff")) & "")

                        ' Unlike hire and release dates, the two reminder dates have no Else
                        ' branch. A null reminder date keeps the dropdowns' current selection.
                        If Not IsDBNull(objReader.Item("EmpReminderDate")) Then
                            ddRemindMonth.SelectedValue = CDate(objReader.Item("EmpReminderDate")).Month
                            ddRemindDay.SelectedValue = CDate(objReader.Item("EmpReminderDate")).Day
                            ddRemindYear.SelectedValue = CDate(objReader.Item("EmpReminderDate")).Year
                        End If
                        ' Next reminder End user date 
                        If Not IsDBNull(objReader.Item("EmpNextImpDate")) Then
                            ddNxtRemindMonth.SelectedValue = CDate(objReader.Item("EmpNextImpDate")).Month
                            ddNxtRemindDay.SelectedValue = CDate(objReader.Item("EmpNextImpDate")).Day
                            ddNxtRemindYear.SelectedValue = CDate(objReader.Item("EmpNextImpDate")).Year
                        End If
                        If Not IsDBNull(objReader.Item("EmpLoadReminder")) Then chkEmpRemind.Checked = CBool(CBool(objReader.Item("EmpLoadReminder")) & "")

                        txtEmpRemindMess.Text = objReader.Item("EmpReminderMessage") & ""

                        txtEmpOther3.Text = objReader.Item("EmpOther3") & ""
                        txtEmpOther4.Text = objReader.Item("EmpOther4") & ""
                        txtEmpOther5.Text = objReader.Item("EmpOther5") & ""
                    Loop

                    ' The reader is closed before the second command runs on the same connection.
                    ' Without this, the next ExecuteScalar would fail because the reader is still
                    ' open on that connection.
                    objReader.Close()
                    objReader = Nothing

                    ' set checkbox "webuser" according to assign business object (product) User
                    lsSQL = "SELECT EmployeeID FROM WebUsers WHERE  WebUsers.Misc1 = ? AND EmployeeID=?;"
                    myCommand = New Data.OleDb.OleDbCommand(lsSQL, CType(Session("CnGlobal"), Data.OleDb.OleDbConnection))
                    ' Parameters are added in placeholder order, Misc1 first and then EmployeeID.
                    ' Swapping these two lines would swap the values bound to the two "?" markers.
                    myCommand.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                    myCommand.Parameters.AddWithValue("@EmployeeID", pID)
                    ' ExecuteScalar returns Nothing when the query yields no rows, which leaves
                    ' the box unchecked. Any returned row checks it.
                    If myCommand.ExecuteScalar() Is Nothing Then
                        chkWebUser.Checked = False
                    Else
                        chkWebUser.Checked = True
                    End If
                    myCommand.Dispose()
                    myCommand = Nothing

                Catch excpt As Exception
                    ' Tell the user the record could not be loaded completely.
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Load Error", "<script language=Javascript> alert('The record could not be loaded completely.'); </script>")
                Finally
                    ' Closes the reader only if the exception struck while it was still open. On
                    ' the normal path it was already closed and set to Nothing above.
                    If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
                    lsSQL = Nothing
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' With On Error Resume Next below, a failure in any step is skipped and the remaining steps
    ''' still run. The client logout script is therefore registered even if clearing the session
    ''' fails.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        ' ****************************************************************************************************
        '  Procedure:      fp_NavigateToHome()
        '  Description:    Handles the redirect to the default page if a session expires or is not properly set
        '
        '  Parameters:     N/A
        '  Returns:        N/A
        ' ****************************************************************************************************

        On Error Resume Next

        dt = Nothing
        ' Session keys are removed first, so nothing from this form is left in session when the
        ' logout script sends the browser away.
        fp_KillSessionVariables()
        Me.MaintainScrollPositionOnPostBack = False
        ' The script block calls the client-side function LogoutNavigator when the page renders.
        ' The page must define that function for the navigation to happen.
        Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    ''' <summary>
    ''' Removes the page's per-field keys, mode and ID keys, the twelve custom-label keys and the
    ''' read/update/delete-all flag. Removing a key that is not present does nothing, so this is
    ''' harmless when called more than once.
    ''' </summary>
    Private Sub fp_KillSessionVariables()
        Session.Remove("txtEmpID")
        Session.Remove("IsVendor")
        Session.Remove("txtEmpSS")
        Session.Remove("ddEmpName")
        Session.Remove("txtEmpFName")
        Session.Remove("txtEmpMI")
        Session.Remove("txtEmpLName")
        Session.Remove("ddEmpDep")
        Session.Remove("ddEmpTitle")
        Session.Remove("txtEmpStreet")
        Session.Remove("txtEmpstreet2")
        Session.Remove("txtEmpCity")
        Session.Remove("txtEmpState")
        Session.Remove("txtEmpZip")
        Session.Remove("txtEmpCountry")
        Session.Remove("txtEmpPhone")
        Session.Remove("txtMobNo")
        Session.Remove("txtEmpExt")
        Session.Remove("txtEmpFax")
        Session.Remove("txtEmpEmail")
        Session.Remove("txtEmpOther1")
        Session.Remove("txtEmpOther2")
        Session.Remove("ddEmpManager")
        Session.Remove("ddEmpStatus")
        Session.Remove("ddEmpSecurity")

        Session.Remove("chkEmpBQUser")

        Session.Remove("txtEmpMemo")
        Session.Remove("ddEmpRole")
        Session.Remove("ddSubmitTo")
        Session.Remove("txtEmpBR")
        Session.Remove("txtEmpBROT")
        Session.Remove("txtEmpCR")
        Session.Remove("txtEmpCROT")
        Session.Remove("txtOverHeadMult")
        Session.Remove("ddEmpPayPeriod")
        Session.Remove("txtEmpPayAmt")
        Session.Remove("chkEmpAutoDep")
        Session.Remove("txtEmpAccNo")
        Session.Remove("txtEmpBankRoute")
        Session.Remove("ddHireMonth")
        Session.Remove("ddHireDay")
        Session.Remove("ddHireYear")
        Session.Remove("ddRaiseMonth")
        Session.Remove("ddRaiseDay")
        Session.Remove("ddRaiseYear")
        Session.Remove("ddReleaseMonth")
        Session.Remove("ddReleaseDay")
        Session.Remove("ddReleaseYear")
        Session.Remove("txtEmpPensPerc")
        Session.Remove("txtEmpPensAmt")
        Session.Remove("txtEmpMedPens")
        Session.Remove("txtEmpMedAmt")
        Session.Remove("txtEmpDentalPens")
        Session.Remove("txtEmpDentalAmt")
        Session.Remove("txtEmpVisionPerc")
        Session.Remove("txtEmpVisionAmt")
        Session.Remove("txtEmpDeferPerc")
        Session.Remove("txtEmpDeferAmt")
        Session.Remove("txtEmpCafPerc")
        Session.Remove("txtEmpCafAmt")
        Session.Remove("txtEmpDedAmt1Perc")
        Session.Remove("txtEmpDedAmt1Amt")
        Session.Remove("txtEmpDedAmt2Perc")
        Session.Remove("txtEmpDedAmt2Amt")
        Session.Remove("txtEmpFedStatus")
        Session.Remove("txtEmpFedAllow")
        Session.Remove("txtEmpFedExtra")
        Session.Remove("chkEmpDeffered")
        Session.Remove("chkEmpFuta")
        Session.Remove("chkEmpIncTax")
        Session.Remove("chkEmpMEdicare")
        Session.Remove("chkEmpSocSec")
        Session.Remove("chkEmpPension")
        Session.Remove("txtEmpStateStatus")
        Session.Remove("txtEmpStateAllow")
        Session.Remove("txtEmpStateExtra")
        Session.Remove("txtEmpStateDI")
        Session.Remove("txtStateUnemp")
        Session.Remove("txtEmpStateW2")
        Session.Remove("txtStateWith")
        Session.Remove("txtEmpLocalStatus")
        Session.Remove("txtEmpLocalAllow")
        Session.Remove("txtEmpLocalW2")
        Session.Remove("txtEmpStateDis")
        Session.Remove("txtEmpStateUnemp")
        Session.Remove("txtEmpStateWith")
        Session.Remove("txtEmpStateMisc")

        Session.Remove("txtEmpDetFName")
        Session.Remove("txtempRelation")
        Session.Remove("txtEmpPh")

        Session.Remove("txtEmpVacc")
        Session.Remove("txtEmpHol")
        Session.Remove("txtEmpSick")
        Session.Remove("txtEmpOthHour1")
        Session.Remove("txtEmpOthHour2")
        Session.Remove("txtEmpPerDay")
        Session.Remove("txtEmpPerWeek")
        Session.Remove("chkEmpAutoOvertime")

        Session.Remove("chkEmpDate")

        Session.Remove("ddRemindMonth")
        Session.Remove("ddRemindDay")
        Session.Remove("ddRemindYear")
        Session.Remove("ddNxtRemindMonth")
        Session.Remove("ddNxtRemindDay")
        Session.Remove("ddNxtRemindYearh")
        Session.Remove("chkEmpRemind")
        Session.Remove("txtEmpRemindMess")

        Session.Remove("txtEmpOther3")
        Session.Remove("txtEmpOther4")
        Session.Remove("txtEmpOther5")
        ' Once EmpMode is removed, code that reads it sees Nothing rather than "New" or "Edit".
        Session.Remove("EmpMode")

        Session.Remove("txtCTHrs")
        Session.Remove("ddCTFreq")

        '// custom labels
        Session.Remove("gs_Employee_CusLabels_1")
        Session.Remove("gs_Employee_CusLabels_2")
        Session.Remove("gs_Employee_CusLabels_3")
        Session.Remove("gs_Employee_CusLabels_4")
        Session.Remove("gs_Employee_CusLabels_5")
        Session.Remove("gs_Employee_CusLabels_6")
        Session.Remove("gs_Employee_CusLabels_7")
        Session.Remove("gs_Employee_CusLabels_8")
        Session.Remove("gs_Employee_CusLabels_9")
        Session.Remove("gs_Employee_CusLabels_10")
        Session.Remove("gs_Employee_CusLabels_11")
        Session.Remove("gs_Employee_CusLabels_12")

        '// All Records 
        Session.Remove("AllowReadUpdateDeleteAll_Emp")

    End Sub

    ''' <summary>
    ''' Puts the form back into blank new-record mode. The grid is refreshed, its selection is
    ''' cleared and every field is reset. Delete, Update and Cancel are disabled because there is no
    ''' selected record or pending edit.
    ''' </summary>
    Public Sub fp_CancelCP()
        ' ****************************************************************************************************
        '  Procedure:      fp_CancelCP()
        '  Description:    Handles the cancel processing button when being performed
        '
        '  Parameters:     N/A
        '  Returns:        N/A
        ' ****************************************************************************************************
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        ' Enabled takes the session permission values through implicit conversion. A missing key
        ' gives Nothing, which converts to False and keeps the button disabled. Each image button
        ' and its link are kept in step.
        cmdClone.Enabled = Session("AllowAddNew_Vendor")
        lnkClone.Enabled = Session("AllowAddNew_Vendor")
        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")
        cmdSave.Enabled = Session("AllowAddNew_Vendor")
        lnkSave.Enabled = Session("AllowAddNew_Vendor")
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        cmdNew.Enabled = Session("AllowAddNew_Vendor")
        lnkNew.Enabled = Session("AllowAddNew_Vendor")
        ' The grid is refreshed through fp_PopulateEmpGrid(0), and its selection is cleared right
        ' after, so no row stays highlighted for a record that is no longer shown.
        fp_PopulateEmpGrid(0)
        gridEmp.SelectedIndex = -1
        ' Only the reset phase runs here. The reset already sets the mode to "New", and the next
        ' two lines set the mode again and clear the stored key.
        fp_ProcessSessionVariables(True)
        Session("EmpMode") = "New"
        Session("txtEmpID") = ""

        ' Focus moves to the ID box unless the posted hidden field Hidden3 equals 1.
        If Request.Form("Hidden3") <> 1 Then
            txtEmpID.Focus()
        End If
        txtEmpID.BackColor = Color.White
        ' The convert link stays disabled in new mode.
        lnkCovertToEmp.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds on fp_CancelCP, then re-applies the button states and enables Cancel so the user can
    ''' leave new-record entry. The reset therefore runs twice per click. The New buttons themselves
    ''' are disabled by the calling handlers, not here.
    ''' </summary>
    Private Sub fp_ClickNew()
        ' ****************************************************************************************************
        '  Procedure:      fp_ClickNew()
        '  Description:    Handles the new processing button when being performed
        '
        '  Parameters:     N/A
        '  Returns:        N/A
        ' ****************************************************************************************************
        Call fp_CancelCP()
        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")
        cmdSave.Enabled = Session("AllowAddNew_Vendor")
        lnkSave.Enabled = Session("AllowAddNew_Vendor")
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        ' This differs from fp_CancelCP, which leaves Cancel disabled. During new entry, Cancel is
        ' the way back to the idle state.
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        fp_ProcessSessionVariables(True)
        Session("EmpMode") = "New"
        Session("txtEmpID") = ""

        ' The reset above has already enabled the ID box; this repeats it.
        txtEmpID.Enabled = True
        txtEmpID.Focus()
        txtEmpID.BackColor = Color.White
        lnkCovertToEmp.Enabled = False
    End Sub


#End Region

#Region " Button Control "

    ''' <summary>
    ''' The image-button and link versions of Close both go to the same logout path.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        ' ****************************************************************************************************
        '  Procedure:      cmdClose_Click()
        '  Description:    Handles the close processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - ImageClickEventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        ' ****************************************************************************************************
        '  Procedure:      lnkClose_Click()
        '  Description:    Handles the close processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - EventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        fp_NavigateToHome()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        ' ****************************************************************************************************
        '  Procedure:      cmdCancel_Click()
        '  Description:    Handles the cancel processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - ImageClickEventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        fp_CancelCP()
    End Sub

    ''' <summary>
    ''' Unlike the image-button Cancel handler, this one sets Session("EmpEdit") to True before
    ''' resetting the form.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        ' ****************************************************************************************************
        '  Procedure:      lnkCancel_Click()
        '  Description:    Handles the cancel processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - EventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        Session("EmpEdit") = True
        fp_CancelCP()
    End Sub

    ''' <summary>
    ''' New is disabled after fp_ClickNew returns, because fp_CancelCP inside it re-enables New from
    ''' the permission flag. Doing this in the other order would leave New enabled during entry.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        ' ****************************************************************************************************
        '  Procedure:      cmdNew_Click()
        '  Description:    Handles the new processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - ImageClickEventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        Call fp_ClickNew()
        cmdNew.Enabled = False
        lnkNew.Enabled = False

    End Sub

    ''' <summary>
    ''' Same sequence as the image-button New handler, so both controls end in the same state.
    ''' </summary>
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        ' ****************************************************************************************************
        '  Procedure:      lnkNew_Click()
        '  Description:    Handles the new processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - EventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        Call fp_ClickNew()
        cmdNew.Enabled = False
        lnkNew.Enabled = False
    End Sub

    ''' <summary>
    ''' Both delete handlers pass straight to fp_DeleteCP without any checks of their own.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        ' ****************************************************************************************************
        '  Procedure:      cmdDelete_Click()
        '  Description:    Handles the delete processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - ImageClickEventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        fp_DeleteCP()
    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        ' ****************************************************************************************************
        '  Procedure:      lnkDelete_Click()
        '  Description:    Handles the delete processing button when being performed
        '
        '  Parameters:     sender - Object
        '                  e - EventArgs
        '  Returns:        N/A
        ' ****************************************************************************************************
        fp_DeleteCP()
    End Sub

#End Region

End Class
