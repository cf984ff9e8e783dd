' Fills the controls of the global settings page from stored settings, reading each value through
' gf_GetSettings with the connection held in Session("cnGlobal"), a setting key and a per-key
' literal. Some values, mostly flags, are kept in session keys: when such a key already exists,
' its value is shown and the store is not read; otherwise the stored value is read, converted and
' cached for the rest of the session. Other settings are read fresh on every call, and the four
' leave activity codes are also copied into session keys on each call. The mail dropdowns are
' filled by data binding before their stored codes are turned into selected indexes, so that order
' must be kept.
Imports System.IO
Imports System.IO.FileInfo
Imports System.Data.SqlClient
Imports System.Configuration

Imports WebSuite.gBtnFunctions.btnFunctions
Imports WebSuite.clsBillinfo
Imports WebSuite.clsExpLog
Imports WebSuite.clsTimelog
Imports BQWNet.Validation
Imports BQWNet.Buttons

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail

Partial Class GlobalSettings
    Inherits System.Web.UI.Page


    '----Function to Bind Value to the Controls
    Private Sub fp_BindControlsToPage()
        ' Under late binding the returned string is converted to Boolean, so "0" unchecks, a
        ' nonzero number such as "1" checks, and text that is neither numeric nor True/False
        ' throws InvalidCastException; the same conversion applies to each later Checked
        ' assignment fed straight from gf_GetSettings.
        chkAllowZeroHrTE.Checked = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_ALLOW_ZEROHOUR_ENTRY", "0", False, "")
        ' A cached session value wins over the store, so a change to FRMBILLREV_AUTO_COMPLETED
        ' made elsewhere is not shown here until this session key is cleared or the session ends.
        If Not Session("AutoCompleted") Is Nothing Then
            If Session("AutoCompleted") = True Then
                ichkAutoCompleteProject.Checked = True
            Else
                ichkAutoCompleteProject.Checked = False
            End If
        Else
            ' First read for the session: the stored string goes through CBool before caching, so
            ' later comparisons with True work on a Boolean rather than on text.
            Session("AutoCompleted") = CBool(gf_GetSettings(Session("cnGlobal"), "FRMBILLREV_AUTO_COMPLETED", "0", False, ""))
            ichkAutoCompleteProject.Checked = Session("AutoCompleted")
        End If
        ' Cached the same way as the flags but kept as the raw setting string, not converted,
        ' since it only feeds a text box.
        If Not Session("MaximumRecords") Is Nothing Then
            itxtMaxRecords.Text = Session("MaximumRecords")
        Else
            Session("MaximumRecords") = gf_GetSettings(Session("cnGlobal"), "MAX_RECORDS", "0", False, "")
            itxtMaxRecords.Text = Session("MaximumRecords")
        End If

        '----to assign the value in the LastPrintInvoice text box
        If Not Session("LastInvNum") Is Nothing Then
            itxtLastPrintInvoice.Text = Session("LastInvNum").ToString
        Else
            ' On the first bind of a session only the session key is seeded; the text box keeps
            ' whatever it already held until a later bind takes the branch above.
            Session("LastInvNum") = "{1000}"
        End If
        ' The four date-limit boxes are read fresh on every call, not cached, with "365" passed as
        ' the literal for each key.
        itxtDateEntOlder.Text = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TEDATELIMIT", "365", False, "")
        itxtDateEntGreater.Text = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TEDATELIMITFORWARD", "365", False, "")
        itxtDateEntOlderexp.Text = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_ELDATELIMIT", "365", False, "")
        itxtDateEntGreaterexp.Text = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_ELDATELIMITFORWARD", "365", False, "")
        If Not Session("UseProjectCtrl") Is Nothing Then
            If Session("UseProjectCtrl") = True Then
                ichkUseProjectCtrl.Checked = True
            Else
                ichkUseProjectCtrl.Checked = False
            End If
        Else
            Session("UseProjectCtrl") = CBool(gf_GetSettings(Session("cnGlobal"), "USE_PROJECT_CONTROL", "0", False, ""))
            ichkUseProjectCtrl.Checked = Session("UseProjectCtrl")
        End If
        If Not Session("AllowNegTE") Is Nothing Then
            If Session("AllowNegTE") = True Then
                ichkAllowNegTE.Checked = True
            Else
                ichkAllowNegTE.Checked = False
            End If
        Else
            Session("AllowNegTE") = CBool(gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_ALLOW_NEGATIVE_ENTRY", "0", False, ""))
            ichkAllowNegTE.Checked = Session("AllowNegTE")
        End If
        ' The session key and the store key have different names here (DoNotShowTotalsSys and
        ' SHOW_TOTALS_SYS), and the stored value is cached as converted, so the box is checked
        ' when the stored flag is nonzero.
        If Not Session("DoNotShowTotalsSys") Is Nothing Then
            If Session("DoNotShowTotalsSys") = True Then
                ichkDoNotShowTotals.Checked = True
            Else
                ichkDoNotShowTotals.Checked = False
            End If
        Else
            Session("DoNotShowTotalsSys") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TOTALS_SYS", "1", False, ""))
            ichkDoNotShowTotals.Checked = Session("DoNotShowTotalsSys")
        End If
        If Not Session("ShowAHrs") Is Nothing Then
            If Session("ShowAHrs") = True Then
                ichkShowAHrs.Checked = True
            Else
                ichkShowAHrs.Checked = False
            End If
        Else
            Session("ShowAHrs") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_A_HRS", "1", False, ""))
            ichkShowAHrs.Checked = Session("ShowAHrs")
        End If
        If Not Session("ShowBHrs") Is Nothing Then
            If Session("ShowBHrs") = True Then
                ichkShowBHrs.Checked = True
            Else
                ichkShowBHrs.Checked = False
            End If
        Else
            Session("ShowBHrs") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_B_HRS", "1", False, ""))
            ichkShowBHrs.Checked = Session("ShowBHrs")
        End If

        ' Once the flag is cached, both branches re-read MODULE_LAST_PROJECTID from the store on
        ' every bind, so the project number shown is current even though the flag itself comes
        ' from the session.
        If Not Session("AUTO_INCR_PROJ_CODE") Is Nothing Then
            If Session("AUTO_INCR_PROJ_CODE") = True Then
                chkAutoIncrProjCode.Checked = True
                Session("LastProjectID") = gf_GetSettings(Session("cnGlobal"), "MODULE_LAST_PROJECTID", "0", False, "")
                If Not Session("LastProjectID") Is Nothing Then
                    txtAutoIncrProjCode.Text = Session("LastProjectID").ToString
                Else
                    txtAutoIncrProjCode.Text = gf_GetSettings(Session("cnGlobal"), "MODULE_LAST_PROJECTID", "0", False, "")
                End If
            Else
                chkAutoIncrProjCode.Checked = False
                Session("LastProjectID") = gf_GetSettings(Session("cnGlobal"), "MODULE_LAST_PROJECTID", "0", False, "")
                txtAutoIncrProjCode.Text = Session("LastProjectID").ToString
            End If
        Else
            ' This is the only call in the method that passes True and a user argument, here
            ' Session("gs_UserID") upper-cased; that session key must hold a string, because
            ' ToUpper on Nothing throws NullReferenceException. On this first pass the
            ' project-number text box is not filled.
            Session("AUTO_INCR_PROJ_CODE") = CBool(gf_GetSettings(Session("cnGlobal"), "AUTO_INCR_PROJ_CODE", "0", True, Session("gs_UserID").ToUpper))
            chkAutoIncrProjCode.Checked = Session("AUTO_INCR_PROJ_CODE")
        End If

        ''Setting the email body template 
        txtEmailBdy.Text = gf_GetSettings(Session("cnGlobal"), "Cust_Email_Body", "", False, "")
        ''----to assign the value in the Std WEEKLY HOURS text box
        txtEmpStndHrsWeek.Text = gf_GetSettings(Session("cnGlobal"), "FRMEMP_STDWEEKHRS", "", False, "")
        txtEmpStndHrsDay.Text = gf_GetSettings(Session("cnGlobal"), "FRMEMP_STDDAYHRS", "", False, "")
        ' Setting SelectedValue throws ArgumentOutOfRangeException when the list already has items
        ' and none matches, so each stored activity code must be one of the entries in its
        ' dropdown.
        ddVacationTime.SelectedValue = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_VAC", "GEN:VAC", False, "")
        ddSickTime.SelectedValue = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_SICK", "GEN:SICK", False, "")
        ddHolidayTime.SelectedValue = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_HOL", "GEN:HOL", False, "")
        ddCompTime.SelectedValue = gf_GetSettings(Session("cnGlobal"), "ACTIVITY_COMP", "GEN:COMP", False, "")

        ' The same four activity settings are read a second time and written to session keys on
        ' every bind, replacing any older session values; HttpContext.Current.Session is the same
        ' session the page's Session property returns during this request.
        System.Web.HttpContext.Current.Session("gs_DefaultGENVAC") = gf_GetSettings(System.Web.HttpContext.Current.Session("cnGlobal"), "ACTIVITY_VAC", "GEN:VAC", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENSICK") = gf_GetSettings(System.Web.HttpContext.Current.Session("cnGlobal"), "ACTIVITY_SICK", "GEN:SICK", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENHOL") = gf_GetSettings(System.Web.HttpContext.Current.Session("cnGlobal"), "ACTIVITY_HOL", "GEN:HOL", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENCOMP") = gf_GetSettings(System.Web.HttpContext.Current.Session("cnGlobal"), "ACTIVITY_COMP", "GEN:COMP", False, "")

        ' Same SelectedValue rule as above: the stored count, or "2", must match an item of
        ' ddDecNo, and the week-begin day below must likewise match an item of ddDaysofWeek.
        ddDecNo.SelectedValue = gf_GetSettings(Session("cnGlobal"), "MISC_DECIMAL_PLACES", "2", False, "")
        '----Selected the secondary text in the DropDownlist
        ddDaysofWeek.SelectedValue = gf_GetSettings(Session("cnGlobal"), "WEEK_WEEKBEGINDAY", "SUNDAY", False, "")

        txtRate1.Text = gf_GetSettings(Session("cnGlobal"), "TAXES_TAX1AMT", "0", False, "")
        txtRate2.Text = gf_GetSettings(Session("cnGlobal"), "TAXES_TAX2AMT", "0", False, "")
        txtRate3.Text = gf_GetSettings(Session("cnGlobal"), "TAXES_TAX3AMT", "0", False, "")

        Dim dtFirst As String
        Dim dtFirstSplit() As String
        '----to set the value for the date
        dtFirst = gf_GetSettings(Session("cnGlobal"), "DATE_FYBEGIN", MakeUSDATE(Now.AddYears(-10), False), False, "")
        ' The setting is split into three slash-separated fields that go, by position, to the
        ' month, day and year dropdowns. A value with fewer than three fields raises
        ' IndexOutOfRangeException after the earlier fields were set, so a two-field value fills
        ' month and day and leaves the year; that exception, and one from a Text value missing
        ' from a list, is swallowed by the empty Catch.
        Try
            ' A Nothing result compares equal to "" in Visual Basic, so it also takes the
            ' placeholder branch.
            If dtFirst <> "" Then
                dtFirstSplit = dtFirst.Split("/"c)
                ddFDOYMonth.Text = dtFirstSplit(0)
                ddFDOYDay.Text = dtFirstSplit(1)
                ddFDOYYear.Text = dtFirstSplit(2)
            Else
                ' FindByText returns Nothing when no "MM" item exists, IndexOf then gives -1, and
                ' a SelectedIndex of -1 clears the selection instead of failing.
                ddFDOYMonth.SelectedIndex = ddFDOYMonth.Items.IndexOf(ddFDOYMonth.Items.FindByText("MM"))
                ddFDOYDay.SelectedIndex = ddFDOYDay.Items.IndexOf(ddFDOYDay.Items.FindByText("DD"))
                ddFDOYYear.SelectedIndex = ddFDOYYear.Items.IndexOf(ddFDOYYear.Items.FindByText("YYYY"))
            End If
        Catch
        End Try

        Dim dtSecond As String
        Dim dtSecondSplit() As String
        '----LastDay of the Year
        dtSecond = gf_GetSettings(Session("cnGlobal"), "DATE_FYEND", MakeUSDATE(Now.AddYears(1), False), False, "")
        ' Same parsing and error handling as the first-day block, for the fiscal year end, with
        ' the current time one year ahead passed to MakeUSDATE for the third argument.
        Try
            If dtSecond <> "" Then
                dtSecondSplit = dtSecond.Split("/"c)
                ddLDOYMonth.Text = dtSecondSplit(0)
                ddLDOYDay.Text = dtSecondSplit(1)
                ddLDOYYear.Text = dtSecondSplit(2)
            Else
                ddLDOYMonth.SelectedIndex = ddLDOYMonth.Items.IndexOf(ddLDOYMonth.Items.FindByText("MM"))
                ddLDOYDay.SelectedIndex = ddLDOYDay.Items.IndexOf(ddLDOYDay.Items.FindByText("DD"))
                ddLDOYYear.SelectedIndex = ddLDOYYear.Items.IndexOf(ddLDOYYear.Items.FindByText("YYYY"))
            End If
        Catch
        End Try

        ''----to assign the value in the Minimum bill amount text box
        txtMinBillAmt.Text = gf_GetSettings(Session("cnGlobal"), "FRMBILLREV_MINAMT", "0", False, "")
        '----aging in reporting
        txtAgingPeriod.Text = gf_GetSettings(Session("cnGlobal"), "FRMREPORTS_AGING", "0", False, "")
        chkContAmtIncTax.Checked = gf_GetSettings(Session("cnGlobal"), "CONTRACT_AMOUNT_TAX", "0", False, "")

        ' Reads the same key as the cached ichkAutoCompleteProject flag but straight from the
        ' store, so within one session the two boxes can differ if the setting changed after the
        ' session value was cached.
        chkMrkProCompWenBilled.Checked = gf_GetSettings(Session("cnGlobal"), "FRMBILLREV_AUTO_COMPLETED", "0", False, "")
        chkRevWrtUpWrtDwnWenInvRev.Checked = gf_GetSettings(Session("cnGlobal"), "REVERSE_WUD", "0", False, "")
        chkVoidInvPayOnDel.Checked = gf_GetSettings(Session("cnGlobal"), "FRMINVREV_VOIDINVOICES", "0", False, "")
        chkShowProjMemoOnInv.Checked = gf_GetSettings(Session("cnGlobal"), "USEMEMO2", "0", False, "")
        chkShowBillingThruOnInv.Checked = gf_GetSettings(Session("cnGlobal"), "BILLINGTHROUGH", "0", False, "")
        chkAutoApplyRet.Checked = gf_GetSettings(Session("cnGlobal"), "AUTOAPPLYRETAINER", "0", False, "")
        Dim strTimeincr As String
        strTimeincr = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TIMEINCR", "0.25", False, "")
        ' An empty result skips the conversion and leaves txtMinTIncVal unchanged; this decimal
        ' increment is shown through gf_ConvertDecimalInToTime, whereas FRMTIMECARD_SSTIMEINCR at
        ' the end is shown as stored.
        If strTimeincr <> "" Then
            txtMinTIncVal.Text = gf_ConvertDecimalInToTime(strTimeincr)
        End If
        chkTETax1.Checked = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TAX1HIDE", "0", False, "")
        chkTETax2.Checked = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TAX2HIDE", "0", False, "")
        chkTETax3.Checked = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TAX3HIDE", "0", False, "")
        chkELTax1.Checked = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_TAX1HIDE", "0", False, "")
        chkELTax2.Checked = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_TAX2HIDE", "0", False, "")
        chkELTax3.Checked = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_TAX3HIDE", "0", False, "")
        chkTEAuto.Checked = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_AUTOPOST", "0", False, "")
        chkAppExpLog.Checked = gf_GetSettings(Session("cnGlobal"), "FRMEXPLOG_AUTOPOST", "0", False, "")
        chkTnEentryEval.Checked = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_SKIP_EVAL", "0", False, "")
        ' Report template paths are relative, a folder plus file name, and several invoice keys
        ' are passed the same path literal.
        txtDIFixed.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_FIXEDINV", "Fixed Invoices\Fixed Void Invoice.rpc", False, "")
        txtDIHourly.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_HOURLYINV", "Hourly Invoices\Hourly Invoice(acc sum).rpc", False, "")
        txtDIHnte.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_HNTEINV", "Hourly Invoices\Hourly Invoice(acc sum).rpc", False, "")
        txtDIMarketing.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_MARKETINGINV", "Hourly Invoices\Hourly Invoice(acc sum).rpc", False, "")
        txtDIOverhead.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_OVERHEADINV", "Hourly Invoices\Hourly Invoice(acc sum).rpc", False, "")
        txtDIPercent.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_PERCENTAGEINV", "Fixed Invoices\fixed invoice.rpc", False, "")
        txtRecurring.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_RECURRINGINV", "Fixed Invoices\fixed invoice.rpc", False, "")
        txtDITnte.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_RNTEINV", "Fixed Invoices\fixed invoice.rpc", False, "")
        txtDIManual.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_MANUALINV", "Manual Invoices\manual invoice.rpc", False, "")
        txtDIJoin.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_JOINTINV", "Joint Invoices\Joint Invoice.rpc", False, "")
        ' Each statement key is passed the same statement report path; only the retainer entry
        ' below uses a different one.
        txtDSFixed.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_FIXEDST", "Billing\Statement(by project).rpt", False, "")
        txtDSHourly.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_HOURLYST", "Billing\Statement(by project).rpt", False, "")
        txtDSHnte.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_HNTEST", "Billing\Statement(by project).rpt", False, "")
        txtDSMarketing.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_MARKETINGST", "Billing\Statement(by project).rpt", False, "")
        txtDSOverhead.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_OVERHEADST", "Billing\Statement(by project).rpt", False, "")
        txtDSPercent.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_PERCENTAGEST", "Billing\Statement(by project).rpt", False, "")
        txtDSRecurring.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_RECURRINGST", "Billing\Statement(by project).rpt", False, "")
        txtDSRnte.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_RNTEST", "Billing\Statement(by project).rpt", False, "")
        txtDSManual.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_MANUALST", "Billing\Statement(by project).rpt", False, "")
        txtDSRetainer.Text = gf_GetSettings(Session("cnGlobal"), "REPORTS_RETAINERINVOICE", "Payment\Retainer Invoice.rpt", False, "")

        ' The array's order fixes the dropdown indexes used below: 0 Network, 1 Specified Pickup
        ' Directory, 2 Pickup from IIS.
        Dim allData(2) As String
        allData(0) = "Network"
        allData(1) = "Specified Pickup Directory"
        allData(2) = "Pickup from IIS"
        Dim DeliverydropdownData() As String = allData

        ' ReDim without Preserve creates a new three-element array, so DeliverydropdownData still
        ' refers to the first array and keeps its delivery entries.
        ReDim allData(2)
        allData(0) = "Anonymous"
        allData(1) = "Basic"
        allData(2) = "NTLM"
        Dim authenticatedropdownData() As String = allData

        ddAuthenticate.DataSource = authenticatedropdownData
        ddDeliveryMethod.DataSource = DeliverydropdownData
        ' Binding must run before the SelectedIndex assignments below, since an index is only
        ' valid once the items exist; binding on every call also rebuilds both lists.
        ddAuthenticate.DataBind()
        ddDeliveryMethod.DataBind()

        txtOutGoingMailServer.Text = gf_GetSettings(Session("cnGlobal"), "smtpOutGoingMailServer", "", False, "")
        txtLoginID.Text = gf_GetSettings(Session("cnGlobal"), "smtpLoginID", "", False, "")
        txtPassword.Text = gf_GetSettings(Session("cnGlobal"), "smtpPassword", "", False, "")
        txtOutGoingEmailAdd.Text = gf_GetSettings(Session("cnGlobal"), "smtpOutGoingEmailAdd", "", False, "")
        chkUseSMTPServerAuth.Checked = gf_GetSettings(Session("cnGlobal"), "smtpUseAuthentication", "0", False, "")

        Dim Authenticate As String

        Authenticate = gf_GetSettings(Session("cnGlobal"), "smtpAuthType", "", False, "")

        ' Stored codes are one-based: "1" selects index 0 (Anonymous), "2" Basic and "3" NTLM. Any
        ' other value, including an empty result, matches no Case and leaves the selection as
        ' binding set it.
        Select Case Authenticate
            Case "1"
                ddAuthenticate.SelectedIndex = 0
            Case "2"
                ddAuthenticate.SelectedIndex = 1
            Case "3"
                ddAuthenticate.SelectedIndex = 2
        End Select

        Dim DeliveryMethod As String

        DeliveryMethod = gf_GetSettings(Session("cnGlobal"), "smtpDeliveryMethod", "", False, "")

        ' Same one-based mapping for delivery: "1" Network, "2" Specified Pickup Directory, "3"
        ' Pickup from IIS; other values leave the selection unchanged.
        Select Case DeliveryMethod
            Case "1"
                ddDeliveryMethod.SelectedIndex = 0
            Case "2"
                ddDeliveryMethod.SelectedIndex = 1
            Case "3"
                ddDeliveryMethod.SelectedIndex = 2
        End Select

        txtUserName.Text = gf_GetSettings(Session("cnGlobal"), "smtpUserName", "", False, "")
        txtUserPassword.Text = gf_GetSettings(Session("cnGlobal"), "smtpUserPassword", "", False, "")
        txtPortNo.Text = gf_GetSettings(Session("cnGlobal"), "smtpPortNo", "", False, "")
        txtDirName.Text = gf_GetSettings(Session("cnGlobal"), "smtpPickupDirname", "", False, "")

        chkUseSSL.Checked = gf_GetSettings(Session("cnGlobal"), "smtpUseSSL", "0", False, "")
        ' Shown as the raw stored string, with "15" passed as the literal, unlike the decimal time
        ' increment earlier.
        txtSSTimeIncr.Text = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_SSTIMEINCR", "15", False, "")

    End Sub

End Class
