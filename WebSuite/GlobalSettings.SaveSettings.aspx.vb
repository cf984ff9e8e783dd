' Validates the global settings form of the GlobalSettings page and stores every value through
' gf_WriteSettings, using the OleDbConnection kept in Session("cnGlobal"). The invoice number and,
' when auto-increment is on, the project code must carry a positive integer inside curly brackets.
' A failed check registers a JavaScript alert and returns at once, so nothing after that point is
' written. After the checks, most controls are written one by one, checkboxes as "-1" or "0", and
' several values are also copied into Session so the current user's session sees them. The culture
' choice goes into the application's web.config instead of the settings store.
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState
Imports WebSuite.glb
Imports WebSuite.mdlGProc
Imports System.Configuration.ConfigurationManager
Imports System.Web.Configuration
Imports System.Globalization


Partial Public Class GlobalSettings
    Inherits System.Web.UI.Page

#Region "VB.NET code migrated from the project"

    ''' <summary>
    ''' Runs top to bottom with no return value; only the validation steps can end it early, and
    ''' each exit leaves one alert and all later settings unwritten.
    ''' </summary>
    Private Sub fp_SaveSettings()

        ' iStr is reused for the invoice number, then the project code, then the raw project code
        ' text, so its meaning depends on which step last assigned it.
        Dim iStr As String
        Dim intMaxRecords As Integer
        Dim strDate As String

        'Last Invoice Number
        iStr = itxtLastPrintInvoice.Text.Trim
        'Check for Curly Brackets
        If iStr.IndexOf("{") < 0 Then
            ' Every alert uses the same type and key "Alert Message", and a client script block is
            ' emitted only once per type and key, so each early exit relies on no earlier block
            ' having been registered in this request.
            Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
            Exit Sub
        End If
        ' The search for "}" starts just after the first "{", so a closing bracket that comes
        ' before the opening one is not accepted; for example "}A{12" fails here.
        If iStr.IndexOf("}", iStr.IndexOf("{") + 1) < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
            Exit Sub
        End If
        'Extract the numeric portion from the Invoice Number
        iStr = iStr.Substring(iStr.IndexOf("{") + 1, iStr.IndexOf("}", iStr.IndexOf("{") + 1) - iStr.IndexOf("{") - 1)
        ' Int32.Parse is called only to test the bracketed text and its result is discarded. For
        ' "INV-{0042}", "{" is at 4 and "}" at 9, so the substring is "0042" with length 9-4-1 =
        ' 4. Empty brackets give "", which throws and shows the invalid number alert.
        Try
            Int32.Parse(iStr)
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Invalid Number within curly brackets.'); </script>")
            Exit Sub
        End Try
        ' Int32.Parse accepts a sign, so "{-5}" passes the parse but is rejected here, and "{0}"
        ' is rejected as well.
        If CInt(iStr) <= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Please enter a valid Invoice Number.'); </script>")
            Exit Sub
        End If

        ' Session("LastInvNum") must already hold a value, because ToString is called on it
        ' directly. The full text, brackets included, is stored, not the extracted number, and
        ' gp_UpdateInvoiceNum runs only when the trimmed text differs from the session value.
        If Session("LastInvNum").ToString.Trim <> itxtLastPrintInvoice.Text.Trim Then
            Session("LastInvNum") = itxtLastPrintInvoice.Text.Trim
            ' This update happens before the project code is checked, so a changed invoice number
            ' is already stored even if a project code check below exits the method.
            mdlGProc.gp_UpdateInvoiceNum(Session, "INV", Session("LastInvNum"))
        End If

        ' When the box is unchecked the project code is not validated at all, and the raw text
        ' goes straight to LAST_PROJECTID in the Else branch.
        If chkAutoIncrProjCode.Checked = True Then
            'Save the Next project code only if the Auto-increment checkbox is ON
            iStr = txtAutoIncrProjCode.Text
            ' An empty project code skips bracket extraction, which leaves iStr as "" so the
            ' Int32.Parse below throws and the invalid number alert appears; auto-increment
            ' therefore cannot be saved with a blank code.
            If Not (txtAutoIncrProjCode.Text = "") Then

                iStr = CStr(txtAutoIncrProjCode.Text)
                'Check for Projected Project Code                
                If iStr.IndexOf("{") < 0 Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
                    Exit Sub
                End If
                If iStr.IndexOf("}", iStr.IndexOf("{") + 1) < 0 Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
                    Exit Sub
                End If
                'Extract the numeric portion from the Project Code
                iStr = iStr.Substring(iStr.IndexOf("{") + 1, iStr.IndexOf("}", iStr.IndexOf("{") + 1) - iStr.IndexOf("{") - 1)
            End If

            ' At this point iStr holds only the digits between the brackets, e.g. "100" for
            ' "P-{100}".
            Try
                Int32.Parse(iStr)
            Catch ex As Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Invalid Number within curly brackets.'); </script>")
                Exit Sub
            End Try
            If CInt(iStr) <= 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('Please enter a valid Project Code.'); </script>")
                Exit Sub
            End If
            'Save settings for the Next Project code in the database
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTO_INCR_PROJ_CODE", "-1", True, Session("gs_UserID").ToUpper)
            Session("AUTO_INCR_PROJ_CODE") = True
            ' The session and gp_UpdateInvoiceNum receive the full code with brackets, while
            ' LAST_PROJECTID below receives only the extracted digits held in iStr.
            Session("LastProjectID") = txtAutoIncrProjCode.Text
            gp_UpdateInvoiceNum(Session, "PROJ", Session("LastProjectID"))

            'Save the last project id
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "LAST_PROJECTID", iStr, False, "")
        Else
            'Save settings for the Next Project code in the database
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTO_INCR_PROJ_CODE", "0", True, Session("gs_UserID").ToUpper)
            ' In this branch LAST_PROJECTID receives the untrimmed text as typed, brackets and
            ' all, with no format check.
            Session("AUTO_INCR_PROJ_CODE") = False
            'Save the last project id
            iStr = txtAutoIncrProjCode.Text
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "LAST_PROJECTID", iStr, False, "")
        End If

        'Maximum Records
        If itxtMaxRecords.Text = "" Then itxtMaxRecords.Text = Session("MaximumRecords")
        ' Val reads only the leading numeric part, so "250abc" gives 250, and a fractional result
        ' is rounded when stored in the Integer, e.g. "12.6" gives 13. Text with no leading number
        ' gives 0, which the next line turns into 1000.
        intMaxRecords = Val(itxtMaxRecords.Text)
        If intMaxRecords = 0 Then intMaxRecords = 1000
        ' An empty box was first refilled from Session("MaximumRecords"), so leaving it blank
        ' keeps the current limit unless that value is also empty or zero.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", intMaxRecords, False, "")
        Session("MaximumRecords") = intMaxRecords

        'Allow Negative Timecard Entry
        If ichkAllowNegTE.Checked = True Then
            ' Each checkbox below follows the same pattern: "-1" when checked, "0" when not, with
            ' the matching Session flag set to True or False so the change applies to this session
            ' without re-reading the store.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_NEGATIVE_ENTRY", "-1", False, "")
            Session("AllowNegTE") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_NEGATIVE_ENTRY", "0", False, "")
            Session("AllowNegTE") = False
        End If

        'Donot Show Totals on System Generated Invoices
        If ichkDoNotShowTotals.Checked = True Then
            ' The key is SHOW_TOTALS_SYS but the checkbox and session flag mean "do not show", so
            ' "-1" here is stored when totals are to be hidden.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_SYS", "-1", False, "")
            Session("DoNotShowTotalsSys") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_SYS", "0", False, "")
            Session("DoNotShowTotalsSys") = False
        End If

        'Show Accrual Costs
        If ichkShowAHrs.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_A_HRS", "-1", False, "")
            Session("ShowAHrs") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_A_HRS", "0", False, "")
            Session("ShowAHrs") = False
        End If

        'Show Detail Costs
        If ichkShowBHrs.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_B_HRS", "-1", False, "")
            Session("ShowBHrs") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_B_HRS", "0", False, "")
            Session("ShowBHrs") = False
        End If

        'Use Project Control checkbox
        If ichkUseProjectCtrl.Enabled = True Then
            ' Runs only when the checkbox is enabled, so a disabled checkbox leaves both the
            ' stored USE_PROJECT_CONTROL value and the session flag unchanged.
            If ichkUseProjectCtrl.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", "-1", False, "")
                Session("UseProjectCtrl") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", "0", False, "")
                Session("UseProjectCtrl") = False
            End If
        End If


        'Verify Entry Old text box
        strDate = itxtDateEntOlder.Text
        strDate = itxtDateEntOlder.Text
        ' An empty date limit box leaves the stored setting and session value as they were; a
        ' non-empty entry is stored exactly as typed, without a date or number check.
        If strDate <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TEDATELIMIT", strDate, False, "")
            Session("DATE_ENT_OLDER") = strDate
        End If

        'Allow Zero Hour Timecard Entry
        If chkAllowZeroHrTE.Checked = True Then
            ' This flag is only written to the store; no Session entry is updated for it here.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "0", False, "")
        End If
        'Verify Entry Greater text box
        strDate = itxtDateEntGreater.Text
        ' Same rule as the older limit above: blank means keep the current value, otherwise store
        ' the text as entered.
        If strDate <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TEDATELIMITFORWARD", strDate, False, "")
            Session("DATE_ENT_GREATER") = strDate
        End If

        'Verify Entry Old text box for Exp Log
        strDate = itxtDateEntOlderexp.Text
        ' The expense log limits use their own keys and session entries, independent of the
        ' timecard limits above.
        If strDate <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_ELDATELIMIT", strDate, False, "")
            Session("DATE_ENT_OLDER_EXP") = strDate
        End If

        'Verify Entry Greater text box for Exp Log
        strDate = itxtDateEntGreaterexp.Text
        ' Blank text keeps the forward expense log limit unchanged.
        If strDate <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_ELDATELIMITFORWARD", strDate, False, "")
            Session("DATE_ENT_GREATER_EXP") = strDate
        End If

        'Email Body - Timecard
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "Cust_Email_Body", txtEmailBdy.Text.Trim, False, "")

        'Std.Working Hours
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEMP_STDWEEKHRS", txtEmpStndHrsWeek.Text.Trim, False, "")
        ' The standard hour values are trimmed but stored as text with no numeric check.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEMP_STDDAYHRS", txtEmpStndHrsDay.Text.Trim, False, "")

        'Activities for benefits
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_VAC", ddVacationTime.SelectedValue, False, "")
        ' Each benefit activity is stored as the dropdown's SelectedValue, not its displayed text.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_SICK", ddSickTime.SelectedValue, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_HOL", ddHolidayTime.SelectedValue, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_COMP", ddCompTime.SelectedValue, False, "")

        'Set default activities for generic projects
        System.Web.HttpContext.Current.Session("gs_DefaultGENVAC") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), OleDbConnection), "ACTIVITY_VAC", "GEN:VAC", False, "")
        ' The four activity settings are read back right after being written, so the gs_DefaultGEN
        ' session values follow what was just stored; HttpContext.Current.Session is the same
        ' session as Page.Session during this request.
        System.Web.HttpContext.Current.Session("gs_DefaultGENSICK") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), OleDbConnection), "ACTIVITY_SICK", "GEN:SICK", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENHOL") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), OleDbConnection), "ACTIVITY_HOL", "GEN:HOL", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENCOMP") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), OleDbConnection), "ACTIVITY_COMP", "GEN:COMP", False, "")

        'Decimal Places
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "MISC_DECIMAL_PLACES", ddDecNo.SelectedValue, False, "")

        'Start day of Week
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "WEEK_WEEKBEGINDAY", ddDaysofWeek.SelectedValue, False, "")

        'Tax Rates
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "TAXES_TAX1AMT", txtRate1.Text, False, "")
        ' Tax rates are stored as typed, untrimmed and unchecked.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "TAXES_TAX2AMT", txtRate2.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "TAXES_TAX3AMT", txtRate3.Text, False, "")

        'Start of the Fiscal Year
        Dim stgDate As String = String.Empty
        ' The day, month and year dropdowns are joined by gf_ConvertDateToString and passed
        ' through MakeUSDate, so the begin and end dates are stored in one shared format.
        stgDate = MakeUSDate(gf_ConvertDateToString(ddFDOYDay.Text, ddFDOYMonth.Text, ddFDOYYear.Text), False)
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_FYBEGIN", stgDate, False, "")

        'End of the Fiscal Year
        stgDate = MakeUSDate(gf_ConvertDateToString(ddLDOYDay.Text, ddLDOYMonth.Text, ddLDOYYear.Text), False)
        ' The end date goes through the same conversion as the begin date, and nothing here checks
        ' that it falls after it.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_FYEND", stgDate, False, "")

        'Minimum Billable Amount
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_MINAMT", txtMinBillAmt.Text.Trim, False, "")

        'Aging Period
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMREPORTS_AGING", txtAgingPeriod.Text.Trim, False, "")

        'Contract Amount Includes Tax
        If chkContAmtIncTax.Checked = True Then
            ' Like the checkboxes above, this one stores "-1" or "0", but from here on the flags
            ' are not mirrored into Session.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "CONTRACT_AMOUNT_TAX", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "CONTRACT_AMOUNT_TAX", "0", False, "")
        End If

        'Mark Project Complete when Billed
        If chkMrkProCompWenBilled.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_AUTO_COMPLETED", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_AUTO_COMPLETED", "0", False, "")
        End If

        'Reverse Write-up/Down when Invoice Reversed
        If chkRevWrtUpWrtDwnWenInvRev.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REVERSE_WUD", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REVERSE_WUD", "0", False, "")
        End If

        'Void Invoice Payments on Delete Invoice
        If chkVoidInvPayOnDel.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMINVREV_VOIDINVOICES", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMINVREV_VOIDINVOICES", "0", False, "")
        End If

        'Show project memo on invoice
        If chkShowProjMemoOnInv.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "USEMEMO2", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "USEMEMO2", "0", False, "")
        End If

        'Show billing thru on invoice
        If chkShowBillingThruOnInv.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "BILLINGTHROUGH", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "BILLINGTHROUGH", "0", False, "")
        End If

        'Automatically apply Retainer to the Invoice
        If chkAutoApplyRet.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOAPPLYRETAINER", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOAPPLYRETAINER", "0", False, "")
        End If

        'Minimum time increment
        If txtMinTIncVal.Text.Contains(":") Then
            ' Text containing ":" is treated as hours and minutes and converted to a decimal; text
            ' without a colon is stored as typed, so it is expected to be decimal already.
            Dim tInc As String = gf_ConvertTimeInToDecimal(txtMinTIncVal.Text.Trim, 8)

            ' tInc is a String compared with 0, which Visual Basic does as a numeric comparison. A
            ' zero result falls back to a quarter hour: "0" plus the decimal separator plus "25"
            ' gives 0.25 with a period separator, and the box is reset to the matching "0:15" so
            ' the page shows what was stored.
            If tInc = 0 Then
                tInc = "0" + gs_DecimalSeperator + "25"
                txtMinTIncVal.Text = "0:15"
            End If

            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TIMEINCR", tInc, False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TIMEINCR", txtMinTIncVal.Text, False, "")
        End If

        'Hide Tax 1
        If chkTETax1.Checked = True Then
            ' The three timecard tax hide flags are independent of the three expense log hide
            ' flags further down.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TAX1HIDE", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TAX1HIDE", "0", False, "")
        End If

        'Hide Tax 2
        If chkTETax2.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TAX2HIDE", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TAX2HIDE", "0", False, "")
        End If

        'Hide Tax 3
        If chkTETax3.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TAX3HIDE", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_TAX3HIDE", "0", False, "")
        End If

        'Hide Tax 1
        If chkELTax1.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_TAX1HIDE", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_TAX1HIDE", "0", False, "")
        End If

        'Hide Tax 2
        If chkELTax2.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_TAX2HIDE", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_TAX2HIDE", "0", False, "")
        End If

        'Hide Tax 3
        If chkELTax3.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_TAX3HIDE", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_TAX3HIDE", "0", False, "")
        End If

        'Automatically post time card
        If chkTEAuto.Checked = True Then
            ' The auto-post flags for timecards and expense logs are stored separately, so either
            ' can be on without the other.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_AUTOPOST", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_AUTOPOST", "0", False, "")
        End If

        'Automatically post expense log
        If chkAppExpLog.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_AUTOPOST", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMEXPLOG_AUTOPOST", "0", False, "")
        End If
        ' This flag has no heading of its own but follows the same "-1" or "0" convention as the
        ' others.
        If chkTnEentryEval.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_SKIP_EVAL", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_SKIP_EVAL", "0", False, "")
        End If

        ' Culture preference
        If ddCulture.SelectedValue <> CultureInfo.CurrentCulture.Name Then
            ' Writes the culture into the application's root web.config. Saving that file restarts
            ' the ASP.NET application, which discards any in-process session state. The check
            ' above compares with the culture of this request, not with the value in the file. Any
            ' error while opening or saving is shown in an alert, and the settings below are still written.
            Try
                Dim objConfig As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration("~")
                Dim objGSection As GlobalizationSection = CType(objConfig.GetSection("system.web/globalization"), GlobalizationSection)
                ' When the globalization section is missing or locked, the culture is skipped
                ' silently, with no alert.
                If (objGSection IsNot Nothing) AndAlso (Not (objGSection.SectionInformation.IsLocked)) Then
                    objGSection.Culture = ddCulture.SelectedValue
                    ' The new culture takes effect only after the application restarts, so this
                    ' request keeps running under its current culture.
                    objConfig.Save()
                End If
            Catch
                Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", "<script language=Javascript> alert('The culture setting could not be saved.'); </script>")
            End Try
        End If

        'Default Email Bodies for Reports for Invoice
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_FIXEDINV", txtDIFixed.Text, False, "")
        ' The invoice email bodies are stored untrimmed, unlike the timecard email body above,
        ' which is trimmed.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_HOURLYINV", txtDIHourly.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_HNTEINV", txtDIHnte.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_MARKETINGINV", txtDIMarketing.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_OVERHEADINV", txtDIOverhead.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_PERCENTAGEINV", txtDIPercent.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_RECURRINGINV", txtRecurring.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_RNTEINV", txtDITnte.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_MANUALINV", txtDIManual.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_JOINTINV", txtDIJoin.Text, False, "")

        'Default Email Bodies for Reports for Statement
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_FIXEDST", txtDSFixed.Text, False, "")
        ' The statement email bodies use keys ending in ST, except the retainer one, which uses
        ' REPORTS_RETAINERINVOICE.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_HOURLYST", txtDSHourly.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_HNTEST", txtDSHnte.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_MARKETINGST", txtDSMarketing.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_OVERHEADST", txtDSOverhead.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_PERCENTAGEST", txtDSPercent.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_RECURRINGST", txtDSRecurring.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_RNTEST", txtDSRnte.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_MANUALST", txtDSManual.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "REPORTS_RETAINERINVOICE", txtDSRetainer.Text, False, "")
        ' The SMTP server, login, password and address fields are stored as typed, with no
        ' trimming or format check.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpOutGoingMailServer", txtOutGoingMailServer.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpLoginID", txtLoginID.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpPassword", txtPassword.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpOutGoingEmailAdd", txtOutGoingEmailAdd.Text, False, "")
        ' The authentication flag is stored separately from smtpAuthType, so turning it off leaves
        ' the chosen authentication type in place.
        If chkUseSMTPServerAuth.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpUseAuthentication", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpUseAuthentication", "0", False, "")
        End If
        ' The position of the selection is stored, not its value, so the first item becomes 1, and
        ' reordering the dropdown items changes what every stored number means. No selection
        ' (index -1) stores 0.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpAuthType", (ddAuthenticate.SelectedIndex + 1), False, "")
        ' Same index-plus-one rule as the authentication type.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpDeliveryMethod", (ddDeliveryMethod.SelectedIndex + 1), False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpUserName", txtUserName.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpUserPassword", txtUserPassword.Text, False, "")
        ' The port number is stored as text with no range or numeric check.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpPortNo", txtPortNo.Text, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpPickupDirname", txtDirName.Text, False, "")
        ' SSL is stored with the same "-1" or "0" convention as the other flags.
        If chkUseSSL.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpUseSSL", "-1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "smtpUseSSL", "0", False, "")
        End If

        ' The SSTIMEINCR value is stored raw, without the colon-to-decimal conversion used for
        ' FRMTIMECARD_TIMEINCR above.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMTIMECARD_SSTIMEINCR", txtSSTimeIncr.Text, False, "")
    End Sub

#End Region

End Class
