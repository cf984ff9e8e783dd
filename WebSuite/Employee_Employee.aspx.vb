' Fills the employee edit form from an optional reset to blank defaults and an optional load of
' one Employee row through OleDb, using an open connection kept in Session("CnGlobal"). The reset
' clears every box, check box and date dropdown first, so a following load only has to overwrite
' what the row holds. The load sets Session("EmpMode") to "Edit" when a row is found, copies each
' column into its control, then runs a second query against WebUsers to set chkWebUser. Any
' exception during the load stops filling partway and registers a browser alert, and the controls
' keep whatever values were already written.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Employee_Employee
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' pDoReset puts the form back to new-record defaults, and pDoFlood with a non-empty pID loads
    ''' that employee. Both can be set: the reset runs first, so columns the load skips on null keep
    ''' the reset defaults rather than values from an earlier record. With only pDoFlood set, those
    ''' controls keep whatever they showed before.
    ''' </summary>
    Private Sub fp_ProcessSessionVariables(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")
        If pDoReset Then
            ' The mode becomes "Edit" only when the load below finds a row, so a reset followed by
            ' a load of a missing ID leaves the form in "New" mode.
            Session("EmpMode") = "New"

            txtEmpID.Text = ""
            txtEmpSS.Text = ""
            txtEmpFName.Text = ""
            txtEmpMI.Text = ""
            txtEmpLName.Text = ""
            txtEmpDept.Text = ""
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
            ' Setting SelectedValue on a list control throws ArgumentOutOfRangeException when the
            ' list has items but none with that value. "Active", "Default", "Specify", "DAILY" and
            ' the "MM"/"DD"/"YYYY" placeholders must therefore exist as item values in their
            ' dropdowns.
            ddEmpStatus.SelectedValue = "Active"
            txtEmpMemo.Text = ""
            txtMangr.Text = ""
            ddEmpSecurity.SelectedValue = "Default"
            ddEmpRole.SelectedValue = "Default" 'Security Role
            ddSubmitTo.SelectedValue = "Specify"  'Employee Role
            chkEmpBQUser.Checked = False
            txtEmpBR.Text = ""
            txtEmpBROT.Text = ""
            txtEmpCR.Text = ""
            txtEmpCROT.Text = ""
            ' The Double 1.0 is converted implicitly to the text "1", so the overhead multiplier
            ' box shows 1 on a new record.
            txtOverHeadMult.Text = 1.0
            txtEmpPayPeriod.Text = ""
            txtEmpPayAmt.Text = "0"
            chkEmpAutoDep.Checked = False
            txtEmpAccNo.Text = ""
            txtEmpBankRoute.Text = ""
            ' The hire date defaults to today. The month and day are converted from Integer
            ' without padding, so for month 3 and day 7 the selected values are "3" and "7", and
            ' the dropdown values must use that form.
            ddHireMonth.SelectedValue = Today.Month
            ddHireDay.SelectedValue = Today.Day
            ddHireYear.SelectedValue = Today.Year

            ' The placeholder values mark an empty date, and the load below writes them back
            ' whenever the raise, release and reminder dates are null.
            ddRaiseMonth.SelectedValue = "MM"
            ddRaiseday.SelectedValue = "DD"
            ddRaiseYear.SelectedValue = "YYYY"

            ddReleaseMonth.SelectedValue = "MM"
            ddReleaseDay.SelectedValue = "DD"
            ddReleaseYear.SelectedValue = "YYYY"

            txtEmpPensPerc.Text = "0"
            txtEmpPensAmt.Text = "0"
            txtEmpMedPerc.Text = "0"
            txtEmpMedAmt.Text = "0"
            txtEmpDentalAmt.Text = "0"
            txtEmpDentalPerc.Text = "0"
            txtEmpVisionPerc.Text = "0"
            txtEmpVisionAmt.Text = "0"
            txtEmpDeferPerc.Text = "0"
            txtEmpDeferAmt.Text = "0"
            txtEmpCafPerc.Text = "0"
            txtEmpCafAmt.Text = "0"
            txtEmpDedAmt1Perc.Text = "0"
            txtEmpDedAmt1Amt.Text = "0"
            txtEmpDedAmt2Perc.Text = "0"
            txtEmpDedAmt2Amt.Text = "0"
            txtEmpFedStatus.Text = ""
            txtEmpFedAllow.Text = "0"
            txtEmpFedExtra.Text = "0"
            chkEmpDeffered.Checked = False
            chkEmpFuta.Checked = False
            chkEmpIncTax.Checked = False
            chkEmpMedicare.Checked = False
            chkEmpSocSec.Checked = False
            chkEmpPension.Checked = False
            txtEmpStateStatus.Text = ""
            txtEmpStateAllow.Text = "0"
            txtEmpStateExtra.Text = "0"
            txtEmpStateDI.Text = ""
            txtStateUnemp.Text = ""
            txtEmpStateW2.Text = ""
            txtStateWith.Text = ""
            txtEmpLocalStatus.Text = ""
            txtEmpLocalAllow.Text = ""
            txtEmpLocalW2.Text = ""
            txtEmpStateDis.Text = ""
            txtEmpStateUnemp.Text = ""
            txtEmpStateWith.Text = ""
            txtEmpStateMisc.Text = ""
            txtEmpDetFName.Text = ""
            txtEmpRelation.Text = ""
            txtEmpPh.Text = ""
            txtEmpVacc.Text = "0"
            txtEmpHol.Text = "0"
            txtEmpSick.Text = "0"
            txtEmpOthHour1.Text = "0"
            txtEmpOthHour2.Text = "0"
            txtEmpPerDay.Text = ""
            txtEmpPerWeek.Text = ""
            txtCTHrs.Text = "0"
            ' Comp-time frequency is chosen by value here, but the load sets it by position. Item
            ' 0 is what a null column selects there, which matches "DAILY" only if that item comes
            ' first.
            ddCTFreq.SelectedValue = "DAILY"
            chkEmpAutoOvertime.Checked = False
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
            chkWebUser.Checked = False
        End If

        If pDoFlood Then
            ' An empty ID skips the load entirely, and no mode change or alert happens.
            If pID <> "" Then
                Dim sSQL As String = ""
                Dim cmd As OleDbCommand
                Dim dr As OleDbDataReader
                Dim lsEmpMemoText As String

                ' OleDb binds "?" markers by position, not by name. The "@EmployeeID" name on the
                ' parameter is only a label, and the order of AddWithValue calls must match the
                ' order of the markers.
                sSQL = "SELECT * FROM Employee WHERE EmployeeID = ?;"

                ' The connection comes from the session as Object and is converted when the
                ' command is built. It must already be open, because ExecuteReader throws on a
                ' closed connection and nothing here opens it.
                cmd = New OleDbCommand(sSQL, Session("CnGlobal"))
                cmd.Parameters.AddWithValue("@EmployeeID", pID)

                Try
                    dr = cmd.ExecuteReader

                    ' Each row read overwrites the same controls, so if the ID matched more than
                    ' one row the last row read is what the form shows. With no row, the loop body
                    ' never runs.
                    While dr.Read
                        Session("EmpMode") = "Edit"
                        ' This stores the ID text the box held before this row is written into it,
                        ' which after a reset is the empty string.
                        Session("txtEmpID") = txtEmpID.Text

                        ' Appending "" turns a DBNull column into an empty string, because VB
                        ' concatenation treats DBNull as empty. Without it, assigning DBNull to
                        ' Text would throw and end the load in the Catch.
                        txtEmpID.Text = dr.Item("EmployeeID") & ""
                        txtEmpSS.Text = dr.Item("EmpSSN") & ""

                        ' The helper is called only for a non-empty salutation, and always before
                        ' Text is set. Setting Text selects by value, so a stored value the list
                        ' does not hold would throw.
                        If dr.Item("EmpSalt") & "" <> "" Then
                            gf_HandleMissingComboItem(ddEmpSalute, dr.Item("EmpSalt"))
                        End If
                        ddEmpSalute.Text = dr.Item("EmpSalt") & ""

                        txtEmpFName.Text = dr.Item("EmpFName") & ""
                        txtEmpMI.Text = dr.Item("EmpMI") & ""
                        txtEmpLName.Text = dr.Item("EmpLName") & ""
                        txtEmpDept.Text = dr.Item("EmpDepartment") & ""
                        txtEmpTitle.Text = dr.Item("EmpTitle") & ""
                        txtEmpStreet.Text = dr.Item("EmpStreet") & ""
                        txtEmpstreet2.Text = dr.Item("EmpStreet2") & ""
                        txtEmpCity.Text = dr.Item("EmpCity") & ""
                        txtEmpState.Text = dr.Item("EmpState") & ""
                        ' Zip, phone, mobile and fax go through the same formatter. It receives
                        ' the stored text (empty when null) together with a per-field value from
                        ' the session.
                        txtEmpZip.Text = gf_FormatPhoneNumber2(dr.Item("EmpZip") & "", Session("Emp_Zip"))
                        txtEmpCountry.Text = dr.Item("EmpCountry") & ""
                        txtEmpPhone.Text = gf_FormatPhoneNumber2(dr.Item("EmpHPhone") & "", Session("EmpPhone"))
                        txtMobNo.Text = gf_FormatPhoneNumber2(dr.Item("MobileNumber") & "", Session("EmpMobile"))
                        txtEmpExt.Text = dr.Item("EmpExtension") & ""

                        txtEmpFax.Text = gf_FormatPhoneNumber2(dr.Item("EmpHFax") & "", Session("EmpFax"))
                        txtEmpEmail.Text = dr.Item("EmpEmail") & ""
                        txtEmpOther1.Text = dr.Item("EmpOther1") & ""
                        txtEmpOther2.Text = dr.Item("EmpOther2") & ""
                        ' A Status not among ddEmpStatus's item values throws here, and every
                        ' control after this point then keeps its earlier value.
                        ddEmpStatus.SelectedValue = dr.Item("Status") & ""
                        lsEmpMemoText = (dr.Item("EmpMemo") & "")
                        ' An empty memo skips the conversion, leaving txtEmpMemo as it was before
                        ' the load: blank after a reset, or the previous record's text otherwise.
                        If lsEmpMemoText.Length > 0 Then
                            txtEmpMemo.Text = CRTF2Text(lsEmpMemoText)
                        End If

                        txtMangr.Text = dr.Item("EmpManager") & ""
                        If dr.Item("EmpNSS") & "" <> "" Then
                            gf_HandleMissingComboItem(ddEmpSecurity, dr.Item("EmpNSS"))
                        End If
                        ddEmpSecurity.Text = dr.Item("EmpNSS") & ""
                        ' fsLastNSS keeps the security level as loaded, after the list has been
                        ' set to it, so later code can compare against the value the record
                        ' started with.
                        fsLastNSS = ddEmpSecurity.Text

                        ' Role and submit-to are stored as list positions, not values. Reordering
                        ' the items in ddEmpRole or ddSubmitTo changes which entry a saved record
                        ' selects.
                        ' A null role or submit-to keeps the list's current selection.
                        If IsNumeric(dr.Item("EmpRole") & "") Then ddEmpRole.SelectedIndex = dr.Item("EmpRole") & ""
                        If IsNumeric(dr.Item("SubmitTo") & "") Then ddSubmitTo.SelectedIndex = dr.Item("SubmitTo") & ""

                        If Not IsDBNull(dr.Item("BQUser")) Then
                            ' The nested conversion gives the same result as CBool on the column:
                            ' for example, a stored -1 becomes "True" and then True, and 0 becomes
                            ' False. A null leaves the box as it was.
                            chkEmpBQUser.Checked = CBool(CStr(CBool(dr.Item("BQUser"))) & "")
                        End If


                        ' Bill and cost rates are rounded for display to the session's decimal
                        ' places. For example, 45.5 with 2 places shows as 45.50, and digit
                        ' grouping follows regional settings. A null rate leaves its box as the
                        ' reset left it. The overtime rates next to them are shown as stored.
                        If Not IsDBNull(dr.Item("EmpBillRate")) Then txtEmpBR.Text = FormatNumber(dr.Item("EmpBillRate"), Session("Decimal_Places"), , , ) & ""
                        txtEmpBROT.Text = dr.Item("EmpOTBillRate") & ""

                        If Not IsDBNull(dr.Item("EmpCostRate")) Then txtEmpCR.Text = FormatNumber(dr.Item("EmpCostRate"), Session("Decimal_Places"), , , ) & ""
                        txtEmpCROT.Text = dr.Item("EmpOTCostRate") & ""
                        ' Overhead factor, pay period and the overtime rates are shown as stored,
                        ' and a null shows as an empty box instead of the reset defaults.
                        txtOverHeadMult.Text = dr.Item("OverheadFactor") & ""
                        txtEmpPayPeriod.Text = dr.Item("EPPayPeriod") & ""


                        If Not IsDBNull(dr.Item("EPSalary")) Then
                            txtEmpPayAmt.Text = dr.Item("EPSalary") & ""
                        Else
                            txtEmpPayAmt.Text = "0"
                        End If
                        txtEmpPayAmt.Text = dr.Item("EPSalary") & ""

                        If Not IsDBNull(dr.Item("EmpAutoDeposit")) Then
                            chkEmpAutoDep.Checked = CBool(CStr(CBool(dr.Item("EmpAutoDeposit"))) & "")
                        End If

                        txtEmpAccNo.Text = dr.Item("EmpBankAcct") & ""
                        txtEmpBankRoute.Text = dr.Item("EmpBankRtng") & ""

                        Dim myTempDate As Date
                        ' Each date column is split into three dropdowns by month, day and year.
                        ' The stored year must be one of ddHireYear's items, or the assignment
                        ' throws and ends the load.
                        If Not IsDBNull(dr.Item("EmpDateHired")) Then
                            myTempDate = dr.Item("EmpDateHired")
                            ' A null hire date leaves the hire dropdowns as they were (today after
                            ' a reset). The raise and release dates below fall back to the
                            ' placeholders instead.
                            ddHireMonth.SelectedValue = myTempDate.Month
                            ddHireDay.SelectedValue = myTempDate.Day
                            ddHireYear.SelectedValue = myTempDate.Year
                        End If

                        If Not IsDBNull(dr.Item("EPDateLastRaise")) Then
                            myTempDate = dr.Item("EPDateLastRaise")
                            ddRaiseMonth.SelectedValue = myTempDate.Month
                            ddRaiseday.SelectedValue = myTempDate.Day
                            ddRaiseYear.SelectedValue = myTempDate.Year
                        Else
                            ddRaiseMonth.SelectedValue = "MM"
                            ddRaiseday.SelectedValue = "DD"
                            ddRaiseYear.SelectedValue = "YYYY"
                        End If

                        If Not IsDBNull(dr.Item("EmpDateReleased")) Then
                            myTempDate = dr.Item("EmpDateReleased")
                            ddReleaseMonth.SelectedValue = myTempDate.Month
                            ddReleaseDay.SelectedValue = myTempDate.Day
                            ddReleaseYear.SelectedValue = myTempDate.Year
                        Else
                            ddReleaseMonth.SelectedValue = "MM"
                            ddReleaseDay.SelectedValue = "DD"
                            ddReleaseYear.SelectedValue = "YYYY"
                        End If

                        ' Benefit and deduction columns show "0" when null, so each box always
                        ' holds a number-like text after a successful load.
                        If Not IsDBNull(dr.Item("EmpPensionPerc")) Then
                            txtEmpPensPerc.Text = dr.Item("EmpPensionPerc")
                        Else
                            txtEmpPensPerc.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpPensionAmt")) Then
                            txtEmpPensAmt.Text = dr.Item("EmpPensionAmt")
                        Else
                            txtEmpPensAmt.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpPensionAmt")) Then
                            txtEmpPensAmt.Text = dr.Item("EmpPensionAmt")
                        Else
                            txtEmpPensAmt.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpPensionAmt")) Then
                            txtEmpPensAmt.Text = dr.Item("EmpPensionAmt")
                        Else
                            txtEmpPensAmt.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpPensionAmt")) Then
                            txtEmpPensAmt.Text = dr.Item("EmpPensionAmt")
                        Else
                            txtEmpPensAmt.Text = "0"
                        End If

                        ' Medical, dental, vision, deferred, cafeteria and the two other
                        ' deductions follow the same pattern: the stored value when present,
                        ' otherwise "0". Assigning the column straight to Text relies on implicit
                        ' conversion, so a numeric value shows in its default string form, such as
                        ' 2.5 becoming "2.5".
                        If Not IsDBNull(dr.Item("EmpMedPerc")) Then
                            txtEmpMedPerc.Text = dr.Item("EmpMedPerc")
                        Else
                            txtEmpMedPerc.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpMedAmt")) Then
                            txtEmpMedAmt.Text = dr.Item("EmpMedAmt")
                        Else
                            txtEmpMedAmt.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpDentAmt")) Then
                            txtEmpDentalAmt.Text = dr.Item("EmpDentAmt")
                        Else
                            txtEmpDentalAmt.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpDentPerc")) Then
                            txtEmpDentalPerc.Text = dr.Item("EmpDentPerc")
                        Else
                            txtEmpDentalPerc.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpVisPerc")) Then
                            txtEmpVisionPerc.Text = dr.Item("EmpVisPerc")
                        Else
                            txtEmpVisionPerc.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpVisAmt")) Then
                            txtEmpVisionAmt.Text = dr.Item("EmpVisAmt")
                        Else
                            txtEmpVisionAmt.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpDefPymtPerc")) Then
                            txtEmpDeferPerc.Text = dr.Item("EmpDefPymtPerc")
                        Else
                            txtEmpDeferPerc.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpDefPymt")) Then
                            txtEmpDeferAmt.Text = dr.Item("EmpDefPymt")
                        Else
                            txtEmpDeferAmt.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpCafeteriaPerc")) Then
                            txtEmpCafPerc.Text = dr.Item("EmpCafeteriaPerc")
                        Else
                            txtEmpCafPerc.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpCafeteriaAmt")) Then
                            txtEmpCafAmt.Text = dr.Item("EmpCafeteriaAmt")
                        Else
                            txtEmpCafAmt.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EmpOtherDeduct1Perc")) Then
                            txtEmpDedAmt1Perc.Text = dr.Item("EmpOtherDeduct1Perc")
                        Else
                            txtEmpDedAmt1Perc.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpOtherDeduct1Amt")) Then
                            txtEmpDedAmt1Amt.Text = dr.Item("EmpOtherDeduct1Amt")
                        Else
                            txtEmpDedAmt1Amt.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpOtherDeduct2Perc")) Then
                            txtEmpDedAmt2Perc.Text = dr.Item("EmpOtherDeduct2Perc")
                        Else
                            txtEmpDedAmt2Perc.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EmpOtherDeduct2Amt")) Then
                            txtEmpDedAmt2Amt.Text = dr.Item("EmpOtherDeduct2Amt")
                        Else
                            txtEmpDedAmt2Amt.Text = "0"
                        End If
                        ' For the federal, state and local tax fields, a null shows "0", even for
                        ' boxes the reset leaves empty such as status and W2 ID. A reloaded null
                        ' record can therefore look different from a fresh one.
                        If Not IsDBNull(dr.Item("EPFedStatus")) Then
                            txtEmpFedStatus.Text = dr.Item("EPFedStatus")
                        Else
                            txtEmpFedStatus.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EPFedAllow")) Then
                            txtEmpFedAllow.Text = dr.Item("EPFedAllow")
                        Else
                            txtEmpFedAllow.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EPFedExtra")) Then
                            txtEmpFedExtra.Text = dr.Item("EPFedExtra")
                        Else
                            txtEmpFedExtra.Text = "0"
                        End If
                        ' Tax check boxes are assigned the column directly through implicit
                        ' conversion. Any nonzero number checks the box, and a null leaves the
                        ' check box in its prior state.
                        If Not IsDBNull(dr.Item("EPDeferred")) Then
                            chkEmpDeffered.Checked = dr.Item("EPDeferred")
                        End If

                        If Not IsDBNull(dr.Item("EPFuta")) Then
                            chkEmpFuta.Checked = dr.Item("EPFuta")
                        End If

                        If Not IsDBNull(dr.Item("EPFedTax")) Then
                            chkEmpIncTax.Checked = dr.Item("EPFedTax")
                        End If

                        If Not IsDBNull(dr.Item("EPMCare")) Then
                            chkEmpMedicare.Checked = dr.Item("EPMCare")
                        End If

                        If Not IsDBNull(dr.Item("EPSSec")) Then
                            chkEmpSocSec.Checked = dr.Item("EPSSec")
                        End If
                        If Not IsDBNull(dr.Item("EPPension")) Then
                            chkEmpPension.Checked = dr.Item("EPPension")
                        End If

                        ' State and local withholding fields use the same stored-or-"0" rule as
                        ' the federal fields above.
                        If Not IsDBNull(dr.Item("EPStateStatus")) Then
                            txtEmpStateStatus.Text = dr.Item("EPStateStatus")
                        Else
                            txtEmpStateStatus.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EPStateAllow")) Then
                            txtEmpStateAllow.Text = dr.Item("EPStateAllow")
                        Else
                            txtEmpStateAllow.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPStateExtra")) Then
                            txtEmpStateExtra.Text = dr.Item("EPStateExtra")
                        Else
                            txtEmpStateExtra.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPStateDI")) Then
                            txtEmpStateDI.Text = dr.Item("EPStateDI")
                        Else
                            txtEmpStateDI.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPStatesUI")) Then
                            txtStateUnemp.Text = dr.Item("EPStatesUI")
                        Else
                            txtStateUnemp.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPStateW2ID")) Then
                            txtEmpStateW2.Text = dr.Item("EPStateW2ID")
                        Else
                            txtEmpStateW2.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPStatesWH")) Then
                            txtStateWith.Text = dr.Item("EPStatesWH")
                        Else
                            txtStateWith.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPLocalStatus")) Then
                            txtEmpLocalStatus.Text = dr.Item("EPLocalStatus")
                        Else
                            txtEmpLocalStatus.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPLocalAllow")) Then
                            txtEmpLocalAllow.Text = dr.Item("EPLocalAllow")
                        Else
                            txtEmpLocalAllow.Text = "0"
                        End If

                        If Not IsDBNull(dr.Item("EPLocalW2ID")) Then
                            txtEmpLocalW2.Text = dr.Item("EPLocalW2ID")
                        Else
                            txtEmpLocalW2.Text = "0"
                        End If
                        ' These four columns fill the pay-item boxes, which differ from the
                        ' similarly named state boxes above (for example, EPStatesUI fills
                        ' txtStateUnemp, while EPPayItemsSUI fills txtEmpStateUnemp).
                        If Not IsDBNull(dr.Item("EPPayItemsStateDI")) Then
                            txtEmpStateDis.Text = dr.Item("EPPayItemsStateDI")
                        Else
                            txtEmpStateDis.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EPPayItemsSUI")) Then
                            txtEmpStateUnemp.Text = dr.Item("EPPayItemsSUI")
                        Else
                            txtEmpStateUnemp.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EPPayItemsWH")) Then
                            txtEmpStateWith.Text = dr.Item("EPPayItemsWH")
                        Else
                            txtEmpStateWith.Text = "0"
                        End If
                        If Not IsDBNull(dr.Item("EPStateMisc")) Then
                            txtEmpStateMisc.Text = dr.Item("EPStateMisc")
                        Else
                            txtEmpStateMisc.Text = "0"
                        End If

                        ' Emergency contact name and relation use the empty-on-null rule.
                        txtEmpDetFName.Text = dr.Item("EmpContact") & ""
                        txtEmpRelation.Text = dr.Item("EmpContactRelation") & ""

                        ' The contact phone uses a one-argument formatter, unlike the
                        ' session-driven one above, and is only set when the column is present. A
                        ' null leaves the box as it was.
                        If Not IsDBNull(dr.Item("EmpContactPhone")) Then
                            txtEmpPh.Text = gf_FormatPhoneNumber(dr.Item("EmpContactPhone")) & ""
                        End If
                        ' Leave balances and standard hours show an empty box when null, not the
                        ' "0" the reset writes.
                        txtEmpVacc.Text = dr.Item("EmpVac") & ""
                        txtEmpHol.Text = dr.Item("EmpHol") & ""
                        txtEmpSick.Text = dr.Item("EmpSick") & ""
                        txtEmpOthHour1.Text = dr.Item("EmpOtherHrs1") & ""
                        txtEmpOthHour2.Text = dr.Item("EmpOtherHrs2") & ""
                        txtEmpPerDay.Text = dr.Item("StandardDayHours") & ""
                        txtEmpPerWeek.Text = dr.Item("StandardHours") & ""
                        txtCTHrs.Text = dr.Item("CompTimeHours") & ""
                        ' Comp-time frequency is stored as a list position. The number is assigned
                        ' to SelectedIndex, which throws when it is outside the list's range, and
                        ' a null selects the first item.
                        If Not IsDBNull(dr.Item("CompTimeFreq")) Then
                            ddCTFreq.SelectedIndex = dr.Item("CompTimeFreq")
                        Else
                            ddCTFreq.SelectedIndex = "0"
                        End If
                        ' Auto-overtime and the reminder flags use the same double conversion as
                        ' BQUser: nonzero means checked, and null leaves the state unchanged.
                        If Not IsDBNull(dr.Item("AutoOTCheck")) Then
                            chkEmpAutoOvertime.Checked = CBool(CStr(CBool(dr.Item("AutoOTCheck"))) & "")
                        End If

                        If Not IsDBNull(dr.Item("EmpReminderOnOff")) Then
                            chkEmpDate.Checked = CBool(CStr(CBool(dr.Item("EmpReminderOnOff"))) & "")
                        End If
                        ' Reminder and next reminder dates use the placeholders when null, the
                        ' same way as the raise and release dates.
                        If Not IsDBNull(dr.Item("EmpReminderDate")) Then
                            myTempDate = dr.Item("EmpReminderDate")
                            ddRemindMonth.SelectedValue = myTempDate.Month
                            ddRemindDay.SelectedValue = myTempDate.Day
                            ddRemindYear.SelectedValue = myTempDate.Year
                        Else
                            ddRemindMonth.SelectedValue = "MM"
                            ddRemindDay.SelectedValue = "DD"
                            ddRemindYear.SelectedValue = "YYYY"
                        End If
                        If Not IsDBNull(dr.Item("EmpNextImpDate")) Then
                            Dim myNextRemindDate As Date
                            myNextRemindDate = dr.Item("EmpNextImpDate")
                            ddNxtRemindMonth.SelectedValue = myNextRemindDate.Month
                            ddNxtRemindDay.SelectedValue = myNextRemindDate.Day
                            ddNxtRemindYear.SelectedValue = myNextRemindDate.Year
                        Else
                            ddNxtRemindMonth.SelectedValue = "MM"
                            ddNxtRemindDay.SelectedValue = "DD"
                            ddNxtRemindYear.SelectedValue = "YYYY"
                        End If
                        If Not IsDBNull(dr.Item("EmpLoadReminder")) Then
                            chkEmpRemind.Checked = CBool(CStr(CBool(dr.Item("EmpLoadReminder"))) & "")
                        End If
                        txtEmpRemindMess.Text = dr.Item("EmpReminderMessage") & ""

                        txtEmpOther3.Text = dr.Item("EmpOther3") & ""
                        txtEmpOther4.Text = dr.Item("EmpOther4") & ""
                        txtEmpOther5.Text = dr.Item("EmpOther5") & ""

                    End While
                    ' The reader must be closed before the same connection runs the next command,
                    ' since an OleDb connection allows one open reader at a time.
                    dr.Close()
                    dr = Nothing

                    ' This query runs even when no Employee row was found, so chkWebUser reflects
                    ' WebUsers alone. The two markers are bound in the order the parameters are
                    ' added: product code first, then ID.
                    sSQL = "SELECT EmployeeID FROM WebUsers WHERE  WebUsers.Misc1 = ? AND EmployeeID=?;"

                    cmd = New OleDbCommand(sSQL, Session("CnGlobal"))
                    ' Appending "" makes a missing session product code an empty string instead of
                    ' Nothing, so the parameter always has a value.
                    cmd.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                    cmd.Parameters.AddWithValue("@EmployeeID", pID)

                    ' ExecuteScalar returns Nothing when the query yields no rows. The WHERE
                    ' clause rules out a null EmployeeID, so the box is checked exactly when a
                    ' matching WebUsers row exists.
                    If cmd.ExecuteScalar Is Nothing Then
                        chkWebUser.Checked = False
                    Else
                        chkWebUser.Checked = True
                    End If
                    cmd.Dispose()
                    cmd = Nothing

                Catch myException As Exception
                    ' Any failure, whether a list value not found, a bad conversion or a database
                    ' error, lands here. Controls filled before the failure keep their new values,
                    ' and the rest keep earlier ones. The fixed type and key mean the alert script
                    ' is registered at most once per request.
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Load Error", "<script language=Javascript> alert('The record could not be loaded completely.'); </script>")
                Finally
                    ' dr is Nothing when ExecuteReader itself threw and already closed after a
                    ' normal run, so this closes it only when the loop was left by an exception.
                    If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
                    sSQL = Nothing
                    lsEmpMemoText = Nothing
                End Try
            End If
        End If
    End Sub

End Class
