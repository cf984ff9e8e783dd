Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Class Employee_Employee
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Writes every field of the employee form into the Employee row whose EmployeeID equals
    ''' Session("txtEmpID"), then runs fp_SecuritySave, adds or removes the employee's WebUsers row
    ''' to match chkWebUser, sets EmpMode to Edit, refreshes the grid and logs the change. The steps
    ''' run in that order, and an exception in any of them stops the rest at the outer Catch.
    ''' </summary>
    Private Sub fp_GeneralUpdate()

        Dim ls_SQL As String
        Dim ls_WebCheck As String
        ' One command variable is reused for every statement below. Each time it is rebuilt on the
        ' connection held in Session("cnGlobal"), which must already be open for the Execute calls
        ' to succeed.
        Dim lo_Command As OleDb.OleDbCommand

        Dim role As Short = CShort(ddEmpRole.SelectedIndex)

        Dim smt As Short = CShort(ddSubmitTo.SelectedIndex)

        If ddEmpStatus.SelectedValue = "Inactive" Then
        End If

        ' Trim makes whitespace-only names count as blank. This check runs before the Try, so a
        ' blank name never reaches the database.
        If Trim(txtEmpFName.Text) = "" Or Trim(txtEmpLName.Text) = "" Then
            'the user has not entered the first name and/or last name

            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('First name and Last name are required fields and cannot be left blank .'); </script>")
            ' Leaves before any SQL is built, so the row, the security settings and WebUsers stay
            ' unchanged.
            Exit Sub

        End If

        'Build an SQL string to update the employee
        Dim ls_Update As String = String.Empty
        ' The whole statement is built before it is run. A conversion that throws while building
        ' (for example CDbl on text like "abc") jumps to the Catch before ExecuteNonQuery, so the
        ' Employee row is not touched.
        Try

            ' Every SET pair ends with ", " except the last one (EmpOther5), so that the WHERE
            ' clause follows directly. A new column must keep that comma pattern.
            ls_Update = "UPDATE Employee SET "
            ' Text values are written as quoted literals. Some go through Replace, which doubles
            ' single quotes (O'Neil becomes O''Neil), and others through gf_CleanString. Both
            ' results are wrapped in quotes here.
            ls_Update = ls_Update & "EmpSSN = '" & Replace(txtEmpSS.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EmpSalt = '" & Replace(ddEmpSalute.SelectedValue, "'", "''") & "', "
            ls_Update = ls_Update & "EmpFName = '" & gf_CleanString(txtEmpFName.Text) & "', "
            ls_Update = ls_Update & "EmpMI = '" & gf_CleanString(txtEmpMI.Text) & "', "
            ls_Update = ls_Update & "EmpLName = '" & gf_CleanString(txtEmpLName.Text) & "', "
            ls_Update = ls_Update & "EmpDepartment = '" & gf_CleanString(txtEmpDept.Text) & "', "
            ls_Update = ls_Update & "EmpTitle = '" & gf_CleanString(txtEmpTitle.Text) & "', "
            ls_Update = ls_Update & "EmpStreet = '" & gf_CleanString(txtEmpStreet.Text) & "', "
            ls_Update = ls_Update & "EmpStreet2 = '" & gf_CleanString(txtEmpstreet2.Text) & "', "
            ls_Update = ls_Update & "EmpCity = '" & gf_CleanString(txtEmpCity.Text) & "', "
            ls_Update = ls_Update & "EmpState = '" & gf_CleanString(txtEmpState.Text) & "', "
            ' The zip code goes through the same gf_CleanPhoneNumber call as the phone and fax
            ' fields.
            ls_Update = ls_Update & "EmpZip = '" & gf_CleanPhoneNumber(txtEmpZip.Text) & "', "
            ls_Update = ls_Update & "EmpCountry = '" & gf_CleanString(txtEmpCountry.Text) & "', "
            ls_Update = ls_Update & "EmpHPhone = '" & gf_CleanPhoneNumber(txtEmpPhone.Text) & "', "
            ls_Update = ls_Update & "MobileNumber = '" & gf_CleanPhoneNumber(txtMobNo.Text) & "', "
            ls_Update = ls_Update & "EmpExtension = '" & Replace(txtEmpExt.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EmpHFax = '" & gf_CleanPhoneNumber(txtEmpFax.Text) & "', "
            ls_Update = ls_Update & "EmpEmail = '" & gf_CleanString(txtEmpEmail.Text) & "', "
            ls_Update = ls_Update & "EmpOther1 = '" & gf_CleanString(txtEmpOther1.Text) & "', "
            ls_Update = ls_Update & "EmpOther2 = '" & gf_CleanString(txtEmpOther2.Text) & "', "
            ls_Update = ls_Update & "Status = '" & Replace(ddEmpStatus.SelectedValue, "'", "''") & "', "
            ls_Update = ls_Update & "EmpMemo = '" & Replace(txtEmpMemo.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EmpManager = '" & Replace(txtMangr.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EmpNSS = '" & Replace(ddEmpSecurity.SelectedValue, "'", "''") & "', "
            ' The dropdown's SelectedIndex is stored, not its value. The order of the items in
            ' ddEmpRole therefore fixes the stored number, and reordering them changes what
            ' existing rows mean. SubmitTo and CompTimeFreq follow the same rule.
            ls_Update = ls_Update & "EmpRole =  " & ddEmpRole.SelectedIndex & ","
            ' New column for Rel2.5-QA-#345
            ls_Update = ls_Update & "SubmitTo = " & ddSubmitTo.SelectedIndex & ", "
            ' --------------------------------
            ls_Update = ls_Update & "BQUser = " & CInt(chkEmpBQUser.Checked) & ", "

            'filters
            ls_Update = ls_Update & "EmpBillRate =   " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpBR.Text.Trim().Equals(String.Empty), Session("Decimal_Places"), txtEmpBR.Text.Trim()))))) & ", "
            ' As with EmpBillRate above, a blank box falls back to Session("Decimal_Places")
            ' rather than 0. Math.Abs turns a negative entry positive, so "-12.5" is stored as
            ' 12.5 after gf_ConvertNumToUSDecimal.
            ls_Update = ls_Update & "EmpOTBillRate = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpBROT.Text.Trim().Equals(String.Empty), Session("Decimal_Places"), txtEmpBROT.Text.Trim()))))) & ", "
            ls_Update = ls_Update & "EmpCostRate =   " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpCR.Text.Trim().Equals(String.Empty), Session("Decimal_Places"), txtEmpCR.Text.Trim()))))) & ", "
            ls_Update = ls_Update & "EmpOTCostRate = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpCROT.Text.Trim().Equals(String.Empty), Session("Decimal_Places"), txtEmpCROT.Text.Trim()))))) & ", "
            ' This adjusts only the session copy. The OverheadFactor written below comes from the
            ' text box.
            If Session("txtOverHeadMult") = "0" Then
                Session("txtOverHeadMult") = "1"
            End If

            ' A blank box becomes 0 and Math.Abs drops the sign. For example, "-2.5" gives 2.5,
            ' while "" or "0" gives 0, which the next line turns into 1.
            Dim ldbl_OverHeadMult As Double = Math.Abs(CDbl(IIf(txtOverHeadMult.Text.Trim().Equals(String.Empty), 0, txtOverHeadMult.Text.Trim())))
            If ldbl_OverHeadMult = 0 Then ldbl_OverHeadMult = 1
            ' The value is appended with VB's default Double-to-string conversion rather than
            ' through gf_ConvertNumToUSDecimal.
            ls_Update = ls_Update & "OverheadFactor = " & ldbl_OverHeadMult & ", "
            ls_Update = ls_Update & "EPPayPeriod = '" & gf_CleanString(txtEmpPayPeriod.Text) & "', "
            ' A blank salary is stored as 0, and a negative one loses its sign.
            ls_Update = ls_Update & "EPSalary = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpPayAmt.Text.Trim().Equals(String.Empty), 0, txtEmpPayAmt.Text.Trim()))))) & ", "
            ' CInt of a Boolean gives -1 for True and 0 for False, so each checkbox column below
            ' receives -1 or 0.
            ls_Update = ls_Update & "EmpAutoDeposit = " & CInt(chkEmpAutoDep.Checked) & ", "
            ls_Update = ls_Update & "EmpBankAcct = '" & gf_CleanString(txtEmpAccNo.Text) & "', "
            ls_Update = ls_Update & "EmpBankRtng = '" & gf_CleanString(txtEmpBankRoute.Text) & "', "
            ' If any of the three hire dropdowns is left on its placeholder (MM, DD or YYYY),
            ' today's date is stored. The raise, release and reminder dates store NULL in the same
            ' case.
            If ddHireMonth.SelectedValue = "MM" Or ddHireDay.SelectedValue = "DD" Or ddHireYear.SelectedValue = "YYYY" Then
                ' gf_ConvertDateToString takes day, month and year in that order, matching the
                ' dropdown call below.
                ls_empHireDate = gf_ConvertDateToString(CStr(Date.Today.Day), CStr(Date.Today.Month), CStr(Date.Today.Year))
            Else
                ls_empHireDate = gf_ConvertDateToString(ddHireDay.SelectedItem.Text, ddHireMonth.SelectedItem.Text, ddHireYear.SelectedItem.Text)
            End If

            ' The built string is parsed with CDate and then formatted by MakeUSDATE before being
            ' quoted. An impossible date such as 31 February throws at CDate and ends in the
            ' Catch.
            ls_Update = ls_Update & "EmpDateHired = '" & MakeUSDATE(CDate(ls_empHireDate), False) & "', "

            ' A placeholder in any single part clears the whole date to NULL, so a partly filled
            ' date is never saved.
            If ddRaiseMonth.SelectedItem.Text = "MM" Or ddRaiseday.SelectedItem.Text = "DD" Or ddRaiseYear.SelectedItem.Text = "YYYY" Then
                ls_Update = ls_Update & "EPDateLastRaise = NULL, "
            Else
                ls_empRaiseDate = gf_ConvertDateToString(ddRaiseday.SelectedItem.Text, ddRaiseMonth.SelectedItem.Text, ddRaiseYear.SelectedItem.Text)
                ls_Update = ls_Update & "EPDateLastRaise = '" & MakeUSDATE(CDate(ls_empRaiseDate), False) & "', "
            End If
            If ddReleaseMonth.SelectedItem.Text = "MM" Or ddReleaseDay.SelectedItem.Text = "DD" Or ddReleaseYear.SelectedItem.Text = "YYYY" Then
                ls_Update = ls_Update & "EmpDateReleased = NULL, "
            Else
                ls_empReleaseDate = gf_ConvertDateToString(ddReleaseDay.SelectedItem.Text, ddReleaseMonth.SelectedItem.Text, ddReleaseYear.SelectedItem.Text)
                ls_Update = ls_Update & "EmpDateReleased = '" & MakeUSDATE(CDate(ls_empReleaseDate), False) & "', "
            End If

            'filters
            ls_Update = ls_Update & "EmpPensionPerc = " & gf_ConvertNumToUSDecimal(CStr(CDbl(IIf(txtEmpPensPerc.Text.Trim().Equals(String.Empty), 0, txtEmpPensPerc.Text.Trim())))) & ", "
            ls_Update = ls_Update & "EmpPensionAmt = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpPensAmt.Text.Trim().Equals(String.Empty), 0, txtEmpPensAmt.Text.Trim()))))) & ", "
            ls_Update = ls_Update & "EmpMedPerc = " & gf_ConvertNumToUSDecimal(CStr(CDbl(IIf(txtEmpMedPerc.Text.Trim().Equals(String.Empty), 0, txtEmpMedPerc.Text.Trim())))) & ", "
            ls_Update = ls_Update & "EmpMedAmt = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpMedAmt.Text.Trim().Equals(String.Empty), 0, txtEmpMedAmt.Text.Trim()))))) & ", "
            ls_Update = ls_Update & "EmpDentAmt = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpDentalAmt.Text.Trim().Equals(String.Empty), 0, txtEmpDentalAmt.Text.Trim()))))) & ", "
            ls_Update = ls_Update & "EmpDentPerc = " & gf_ConvertNumToUSDecimal(CStr(CDbl(IIf(txtEmpDentalPerc.Text.Trim().Equals(String.Empty), 0, txtEmpDentalPerc.Text.Trim())))) & ", "
            ls_Update = ls_Update & "EmpVisPerc = " & gf_ConvertNumToUSDecimal(CStr(CDbl(IIf(txtEmpVisionPerc.Text.Trim().Equals(String.Empty), 0, txtEmpVisionPerc.Text.Trim())))) & ", "
            ls_Update = ls_Update & "EmpVisAmt = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpVisionAmt.Text.Trim().Equals(String.Empty), 0, txtEmpVisionAmt.Text.Trim()))))) & ", "
            ' EmpDefPymtPerc and EmpDefPymt on the next line are both filled from txtEmpDeferAmt.
            ls_Update = ls_Update & "EmpDefPymtPerc = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpDeferAmt.Text.Trim().Equals(String.Empty), 0, txtEmpDeferAmt.Text.Trim()))))) & ", "
            ls_Update = ls_Update & "EmpDefPymt = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpDeferAmt.Text.Trim().Equals(String.Empty), 0, txtEmpDeferAmt.Text.Trim()))))) & ", "
            ls_Update = ls_Update & "EmpCafeteriaPerc = " & gf_ConvertNumToUSDecimal(CStr(CDbl(IIf(txtEmpCafPerc.Text.Trim().Equals(String.Empty), 0, txtEmpCafPerc.Text.Trim())))) & ", "
            ls_Update = ls_Update & "EmpCafeteriaAmt = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(IIf(txtEmpCafAmt.Text.Trim().Equals(String.Empty), 0, txtEmpCafAmt.Text.Trim()))))) & ", "

            'Bug Fix - CA#0000465
            If Trim(txtEmpDedAmt1Perc.Text) = "" Then
                ' A blank box is set to 0 on the page itself, so the form shows 0 after the
                ' postback. The literal 0 is then written without conversion.
                txtEmpDedAmt1Perc.Text = 0
                ls_Update = ls_Update & "EmpOtherDeduct1Perc = " & txtEmpDedAmt1Perc.Text & ", "
            Else
                ' The first deduction percentage keeps its sign.
                ls_Update = ls_Update & "EmpOtherDeduct1Perc = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpDedAmt1Perc.Text))) & ", "
            End If
            If Trim(txtEmpDedAmt2Perc.Text) = "" Then
                txtEmpDedAmt2Perc.Text = 0
                ls_Update = ls_Update & "EmpOtherDeduct2Perc = " & txtEmpDedAmt2Perc.Text & ", "
            Else
                ' Unlike the first percentage, the absolute value is taken here, so "-4" is stored
                ' as 4.
                ls_Update = ls_Update & "EmpOtherDeduct2Perc = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(txtEmpDedAmt2Perc.Text)))) & ", "
            End If

            If Trim(txtEmpDedAmt1Amt.Text) = "" Then
                txtEmpDedAmt1Amt.Text = 0
                ls_Update = ls_Update & "EmpOtherDeduct1Amt = " & txtEmpDedAmt1Amt.Text & ", "
            Else
                ' The first deduction amount is stored as its absolute value.
                ls_Update = ls_Update & "EmpOtherDeduct1Amt = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(txtEmpDedAmt1Amt.Text)))) & ", "
            End If
            If Trim(txtEmpDedAmt2Amt.Text) = "" Then
                txtEmpDedAmt2Amt.Text = 0
                ls_Update = ls_Update & "EmpOtherDeduct2Amt = " & txtEmpDedAmt2Amt.Text & ", "
            Else
                ' No Math.Abs is applied here, so a negative second deduction amount is stored as
                ' entered.
                ls_Update = ls_Update & "EmpOtherDeduct2Amt = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpDedAmt2Amt.Text))) & ", "
            End If
            'End of Fix-CA0000465

            'Tax code begin
            ls_Update = ls_Update & "EPFedStatus = '" & Replace(txtEmpFedStatus.Text, "'", "''") & "', "
            ' This field has no blank check. An empty or non-numeric allowance makes CDbl throw,
            ' and the Catch then shows the save error without the UPDATE running. The same applies
            ' to EPFedExtra, EPStateAllow and EPStateExtra.
            ls_Update = ls_Update & "EPFedAllow = " & CDbl(txtEmpFedAllow.Text) & ", "
            ' Any negative extra withholding is stored as a positive number.
            ls_Update = ls_Update & "EPFedExtra = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(txtEmpFedExtra.Text)))) & ", "
            ls_Update = ls_Update & "EPDeferred = " & CInt(chkEmpDeffered.Checked) & ", "
            ls_Update = ls_Update & "EPFuta = " & CInt(chkEmpFuta.Checked) & ", "
            ls_Update = ls_Update & "EPFedTax = " & CInt(chkEmpIncTax.Checked) & ", "
            ls_Update = ls_Update & "EPMCare = " & CInt(chkEmpMedicare.Checked) & ", "
            ls_Update = ls_Update & "EPSSec = " & CInt(chkEmpSocSec.Checked) & ", "
            ls_Update = ls_Update & "EPPension = " & CInt(chkEmpPension.Checked) & ", "
            ls_Update = ls_Update & "EPStateStatus = '" & Replace(txtEmpStateStatus.Text, "'", "''") & "', "
            ' The state allowance is appended with VB's default number conversion, like
            ' EPFedAllow.
            ls_Update = ls_Update & "EPStateAllow = " & CDbl(txtEmpStateAllow.Text) & ", "
            ls_Update = ls_Update & "EPStateExtra = " & gf_ConvertNumToUSDecimal(CStr(Math.Abs(CDbl(txtEmpStateExtra.Text)))) & ", "
            ls_Update = ls_Update & "EPStateDI = '" & gf_CleanString(txtEmpStateDI.Text) & "', "
            ls_Update = ls_Update & "EPStatesUI = '" & gf_CleanString(txtStateUnemp.Text) & "', "
            ls_Update = ls_Update & "EPStateW2ID = '" & gf_CleanString(txtEmpStateW2.Text) & "', "
            ls_Update = ls_Update & "EPStatesWH = '" & gf_CleanString(txtStateWith.Text) & "', "
            ls_Update = ls_Update & "EPLocalStatus = '" & Replace(txtEmpLocalStatus.Text, "'", "''") & "', "

            ' A blank local allowance follows the same rule as the deduction boxes: the text box
            ' is set to 0 and 0 is written.
            If Trim(txtEmpLocalAllow.Text) = "" Then
                txtEmpLocalAllow.Text = 0
                ls_Update = ls_Update & "EPLocalAllow = " & txtEmpLocalAllow.Text & ", "
            Else
                ls_Update = ls_Update & "EPLocalAllow = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpLocalAllow.Text))) & ", "
            End If

            ls_Update = ls_Update & "EPLocalW2ID = '" & gf_CleanString(txtEmpLocalW2.Text) & "', "
            ls_Update = ls_Update & "EPPayItemsStateDI = '" & Replace(txtEmpStateDis.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EPPayItemsSUI = '" & Replace(txtEmpStateUnemp.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EPPayItemsWH = '" & Replace(txtEmpStateWith.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EPStateMisc = '" & Replace(txtEmpStateMisc.Text, "'", "''") & "', "
            ls_Update = ls_Update & "EmpContact = '" & gf_CleanString(txtEmpDetFName.Text) & "', "
            ls_Update = ls_Update & "EmpContactRelation = '" & gf_CleanString(txtEmpRelation.Text) & "', "
            ls_Update = ls_Update & "EmpContactPhone = '" & gf_CleanPhoneNumber(txtEmpPh.Text) & "', "

            'CA#0000465
            If Trim(txtEmpVacc.Text) = "" Then
                ' The leave-hour boxes below (vacation, holiday, sick and the two other-hours
                ' fields) share one rule: blank becomes 0 on the page and in SQL, and any other
                ' entry goes through CDbl and gf_ConvertNumToUSDecimal with its sign kept.
                txtEmpVacc.Text = 0
                ls_Update = ls_Update & "EmpVac = " & txtEmpVacc.Text & ", "
            Else
                ls_Update = ls_Update & "EmpVac = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpVacc.Text))) & ", "
            End If

            If Trim(txtEmpHol.Text) = "" Then
                txtEmpHol.Text = 0
                ls_Update = ls_Update & "EmpHol = " & txtEmpHol.Text & ", "
            Else
                ls_Update = ls_Update & "EmpHol = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpHol.Text))) & ", "
            End If

            If Trim(txtEmpSick.Text) = "" Then
                txtEmpSick.Text = 0
                ls_Update = ls_Update & "EmpSick = " & txtEmpSick.Text & ", "
            Else
                ls_Update = ls_Update & "EmpSick = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpSick.Text))) & ", "
            End If

            If Trim(txtEmpOthHour1.Text) = "" Then
                txtEmpOthHour1.Text = 0
                ls_Update = ls_Update & "EmpOtherHrs1 = " & txtEmpOthHour1.Text & ", "
            Else
                ls_Update = ls_Update & "EmpOtherHrs1 = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpOthHour1.Text))) & ", "
            End If
            If Trim(txtEmpOthHour2.Text) = "" Then
                txtEmpOthHour2.Text = 0
                ls_Update = ls_Update & "EmpOtherHrs2 = " & txtEmpOthHour2.Text & ", "
            Else
                ls_Update = ls_Update & "EmpOtherHrs2 = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpOthHour2.Text))) & ", "
            End If

            If Trim(txtEmpPerDay.Text) = "" Then
                txtEmpPerDay.Text = 0
                ' The hours value is inserted unquoted, but it is still passed through
                ' gf_CleanString.
                ls_Update = ls_Update & "StandardDayHours = " & gf_CleanString(txtEmpPerDay.Text) & ", "
            Else
                ls_Update = ls_Update & "StandardDayHours = " & gf_CleanString(gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpPerDay.Text)))) & ", "
            End If

            If Trim(txtEmpPerWeek.Text) = "" Then
                txtEmpPerWeek.Text = 0
                ls_Update = ls_Update & "StandardHours = " & gf_CleanString(txtEmpPerWeek.Text) & ", "
            Else
                ' The weekly hours value is converted to a US decimal first and then passed
                ' through gf_CleanString, the same as StandardDayHours.
                ls_Update = ls_Update & "StandardHours = " & gf_CleanString(gf_ConvertNumToUSDecimal(CStr(CDbl(txtEmpPerWeek.Text)))) & ", "
            End If

            ls_Update = ls_Update & "AutoOTCheck = " & CInt(chkEmpAutoOvertime.Checked) & ", "
            ls_Update = ls_Update & "EmpReminderOnOff = " & CInt(chkEmpDate.Checked) & ", "

            If Trim(txtCTHrs.Text) = "" Then
                txtCTHrs.Text = 0
                ls_Update = ls_Update & "CompTimeHours = " & txtCTHrs.Text & ", "
            Else
                ls_Update = ls_Update & "CompTimeHours = " & gf_ConvertNumToUSDecimal(CStr(CDbl(txtCTHrs.Text))) & ", "
            End If

            ' The index of the selected frequency is stored, so the dropdown's item order defines
            ' the stored codes.
            ls_Update = ls_Update & "CompTimeFreq = " & ddCTFreq.SelectedIndex & ", "

            ' A placeholder in any of the three parts clears the reminder date to NULL.
            If (ddRemindMonth.SelectedItem.Text = "MM" Or ddRemindDay.SelectedItem.Text = "DD" Or ddRemindYear.SelectedItem.Text = "YYYY") Then
                ls_Update = ls_Update & "EmpReminderDate = NULL, "
            Else
                ls_empDate = gf_ConvertDateToString(ddRemindDay.SelectedItem.Text, ddRemindMonth.SelectedItem.Text, ddRemindYear.SelectedItem.Text)

                ls_Update = ls_Update & "EmpReminderDate = '" & MakeUSDATE(CDate(ls_empDate), False) & "', "

            End If

            ' The next date is handled the same way as the reminder date: any placeholder gives
            ' NULL, otherwise the date is built, parsed with CDate and formatted with MakeUSDATE.
            If (ddNxtRemindMonth.SelectedItem.Text = "MM" Or ddNxtRemindDay.SelectedItem.Text = "DD" Or ddNxtRemindYear.SelectedItem.Text = "YYYY") Then
                ls_Update = ls_Update & "EmpNextImpDate = NULL, "
            Else
                ls_empImpDate = gf_ConvertDateToString(ddNxtRemindDay.SelectedItem.Text, ddNxtRemindMonth.SelectedItem.Text, ddNxtRemindYear.SelectedItem.Text)

                ls_Update = ls_Update & "EmpNextImpDate = '" & MakeUSDATE(CDate(ls_empImpDate), False) & "', "

            End If

            ls_Update = ls_Update & "EmpLoadReminder = " & CInt(chkEmpRemind.Checked) & ", "
            ls_Update = ls_Update & "EmpReminderMessage = '" & gf_CleanString(txtEmpRemindMess.Text) & "', "
            ls_Update = ls_Update & "EmpOther3 = '" & gf_CleanString(txtEmpOther3.Text) & "', "
            ls_Update = ls_Update & "EmpOther4 = '" & gf_CleanString(txtEmpOther4.Text) & "', "
            ' This is the last SET pair, so it ends with a space instead of a comma.
            ls_Update = ls_Update & "EmpOther5 = '" & gf_CleanString(txtEmpOther5.Text) & "' "
            'End of Fix-CA0000465

            ls_Update = ls_Update & " WHERE EmployeeID = '" & Session("txtEmpID") & "';"

            'Execute the SQL string to update the database
            lo_Command = New OleDb.OleDbCommand(ls_Update, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            ' No matching EmployeeID raises no error. No row changes and the steps below still
            ' run.
            lo_Command.ExecuteNonQuery()

            'Delete all resitrictions
            fp_SecuritySave(False, CStr(Session("txtEmpID")))

            ' Insert WebUsers
            If chkWebUser.Checked = True Then
                'number of web users setted by user over provided number of paid users
                Dim WebUsers As Short

                ' Counts the WebUsers rows for the current product code. The result is compared
                ' against the number of paid web users.
                ls_SQL = "SELECT COUNT(*) FROM WebUsers WHERE  WebUsers.Misc1 = '" & Session("ProdCode") & "';"

                lo_Command = New OleDb.OleDbCommand(ls_SQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                ' ExecuteScalar runs the query twice here: once for the DBNull test and once for
                ' the value converted to Short.
                If lo_Command.ExecuteScalar Is DBNull.Value Then
                Else
                    WebUsers = CType(lo_Command.ExecuteScalar, Short)
                End If


                ' Looks for this employee's WebUsers row under the same product code.
                ' ExecuteScalar returns Nothing when no row matches.
                ls_WebCheck = "SELECT EmployeeID FROM WebUsers WHERE  WebUsers.Misc1 = '" & Session("ProdCode") & "' AND EmployeeID='" & Session("txtEmpID") & "';"
                lo_Command = New OleDb.OleDbCommand(ls_WebCheck, CType(Session("cnGlobal"), OleDb.OleDbConnection))

                ' An employee who is already a web user skips both the limit check and the insert.
                If lo_Command.ExecuteScalar = Nothing Then
                    'the employee is not listed as webuser then check the number of paid users

                    If WebUsers >= Session("gvi_NumOfPaidWebUsers") Then
                        'number of paid users is less than the ordered web users
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('Status: You Cannot Mark Employee as BillQuick Web User as You have already assigned All Paid Users.'); </script>")
                        ' When the count has reached the paid limit, nothing is inserted. For
                        ' example, with 5 paid users and 5 rows the alert is shown, while 4 rows
                        ' allow the insert. Only the session flag is reset here; the checkbox
                        ' keeps its state.
                        Session("chkEmpWebUser") = "0"
                    Else
                        'build up the query
                        ls_SQL = "INSERT INTO WebUsers (EmployeeID,Misc1) VALUES ('" & UCase(Session("txtEmpID")) & "','" & Session("ProdCode") & "');"

                        'Execute the SQL string
                        lo_Command = New OleDb.OleDbCommand(ls_SQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                        ' The inserted EmployeeID is upper-cased with UCase, while the lookups
                        ' above compare against the session value unchanged.
                        lo_Command.ExecuteNonQuery()
                    End If

                End If
            Else  'unchecked value 
                'delet the user as webusers
                ls_WebCheck = "SELECT EmployeeID FROM WebUsers WHERE  WebUsers.Misc1 = '" & Session("ProdCode") & "' AND EmployeeID='" & Session("txtEmpID") & "';"
                lo_Command = New OleDb.OleDbCommand(ls_WebCheck, CType(Session("cnGlobal"), OleDb.OleDbConnection))

                ' The delete runs only when a matching row was found, so unchecking for a non-web
                ' user executes no delete.
                If lo_Command.ExecuteScalar <> Nothing Then
                    'delete item
                    gf_DeleteRecord(CStr(Session("txtEmpID")), "EmployeeID", "WebUsers", CStr(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))
                End If
            End If
            'End of Insert WebUsers

            Session("EmpMode") = "Edit"

            'clear up
            lo_Command.Dispose()
            ' At this point lo_Command holds whichever command was created last.
            lo_Command = Nothing

            'update the grid
            Call fp_PopulateEmpGrid(0)

            ' Logging errors are swallowed so that a failed log write does not show the save-error
            ' alert after the data has been stored.
            Try
                'Write event to log file
                WriteToEventLogFile(Session("gs_UserID").ToString, "Employee", "Modify", txtEmpID.Text.Trim & " ")
            Catch ex1 As Exception
                'do nothing
            End Try

        Catch ex As Exception
            ' Statements already executed before the exception, such as the UPDATE, the security
            ' save or the WebUsers insert, stay applied because no transaction is used. The alert
            ' does not show the exception message.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Employee_Employee), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
            ' The steps after the failing one, such as setting EmpMode, refreshing the grid and
            ' logging, are skipped.
            Exit Sub
        End Try

    End Sub

End Class
