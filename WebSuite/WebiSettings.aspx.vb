' Runs a system settings page. On first load it checks the session and the settings permission,
' reads the security flags, attaches client handlers and fills the controls. On save it checks the
' invoice and project number formats and writes each setting back through gf_WriteSettings.
' Session values act as a cache shared with the rest of the program: fp_BindControlsToPage uses a
' session value when one exists and reads the store only when the key is absent, while
' fp_SaveSettings writes the store and the session together. fp_GetSettingSecurity must run before
' fp_ImplementSettingSecurity, because the latter only copies the AllowUpdate_Setting flag that
' the former sets.
Imports System
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls


''' <summary>
''' Code-behind for the settings page; apart from the designer field, its state lives in Session and
''' in the page controls.
''' </summary>
Public Class WebiSettings
  Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs the two access checks on every request, including postbacks, and fills the page only on
    ''' the first request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Session("ID") must equal the current SessionID; when it is missing or different, a
        ' message is written and Response.End stops the request, so no later line runs.
        If Not Session("ID") = Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' A False MainSecurity_SYS_SETTINGS flag ends the request the same way, before any setting
        ' is read or saved.
        If Session("MainSecurity_SYS_SETTINGS") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' On postbacks the controls keep their posted and view-state values, so rebinding here
        ' would overwrite what the user just entered before the save handlers read it.
        If Not Page.IsPostBack Then
            ' The security flags go into Session first, because fp_ImplementSettingSecurity and
            ' fp_SaveSettings read them from there.
            fp_GetSettingSecurity(Session("gs_UserID").ToString)
            fp_ImplementSettingSecurity()
            fp_ControlAttributes()
            fp_BindControlsToPage()
        End If
    End Sub

    ''' <summary>
    ''' Both save controls run the same save and then register a script that closes the window.
    ''' </summary>
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveSettings()
        ' This uses the same type and key as the validation alerts in fp_SaveSettings, and ASP.NET
        ' ignores a second block registered under a key that is already used; when validation
        ' fails, only the alert is emitted and the window stays open.
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveSettings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub

    ''' <summary>
    ''' Each step validates and then writes, so an Exit Sub leaves every earlier write in place and
    ''' skips every later one; for example, a bad project code returns after the invoice number is
    ''' already stored.
    ''' </summary>
    Private Sub fp_SaveSettings()
        ' This server-side check backs up the disabled save buttons, so a posted save still writes
        ' nothing when updates are not allowed.
        If Session("AllowUpdate_Setting") = False Then
            Exit Sub
        End If

        Dim strTest As String
        strTest = itxtLastPrintInvoice.Text.Trim

        ' The invoice number format must contain "{" followed later by "}"; for example,
        ' "INV-{1000}" passes and "INV-1000" is rejected with an alert.
        If strTest.IndexOf("{") < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
            Exit Sub
        End If

        If strTest.IndexOf("}", strTest.IndexOf("{") + 1) < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
            Exit Sub
        End If

        ' A field code such as {CLIENTNAME} may come before the numerical part, so the first pair
        ' holding only digits is taken when there is one.
        If Regex.IsMatch(strTest, "\{\d+\}") Then
            strTest = Regex.Match(strTest, "\{(\d+)\}").Groups(1).Value
        Else
            ' When no pair holds only digits, the text between the first "{" and the next "}" is
            ' used; for "{CLIENTID}-X" that is "CLIENTID", which fails the parse below.
            strTest = strTest.Substring(strTest.IndexOf("{") + 1, strTest.IndexOf("}", strTest.IndexOf("{") + 1) - strTest.IndexOf("{") - 1)
        End If

        Try
            ' Integer.Parse is called only to throw on text that is not an integer; its value is
            ' discarded, and CInt converts again below.
            Integer.Parse(strTest)
        Catch ex As System.Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Invalid Number within curly brackets.'); </script>")
            Exit Sub
        End Try

        ' Zero and negative numbers are rejected; for example, "{0}" parses but stops here.
        If CInt(strTest) <= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Please enter a valid Invoice Number.'); </script>")
            Exit Sub
        End If

        ' The stored invoice number is updated only when the trimmed text differs from the session
        ' copy, and the whole format string (for example "INV-{1001}") is stored, not just the
        ' digits.
        If Session("LastInvNum").ToString.Trim <> itxtLastPrintInvoice.Text.Trim Then
            Session("LastInvNum") = itxtLastPrintInvoice.Text.Trim
            gp_UpdateInvoiceNum(Session, "INV", Session("LastInvNum"))
        End If

        If chkAutoIncrProjCode.Checked = True Then

            strTest = txtAutoIncrProjCode.Text
            ' An empty project code skips the bracket checks, and Integer.Parse("") then throws,
            ' so a checked box with an empty code ends at the "Invalid Number" alert.
            If strTest <> "" Then

                If strTest.IndexOf("{") < 0 Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
                    Exit Sub
                End If

                If strTest.IndexOf("}", strTest.IndexOf("{") + 1) < 0 Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Please enclose the numerical part in curly brackets.'); </script>")
                    Exit Sub
                End If

                ' Unlike the invoice number, this takes the first brace pair as it stands, so a
                ' field code placed before the number makes the parse fail.
                strTest = strTest.Substring(strTest.IndexOf("{") + 1, strTest.IndexOf("}", strTest.IndexOf("{") + 1) - strTest.IndexOf("{") - 1)
            End If

            Try
                Integer.Parse(strTest)
            Catch ex As System.Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Invalid Number within curly brackets.'); </script>")
                Exit Sub
            End Try

            If CInt(strTest) <= 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(WebiSettings), "Alert Message", "<script language=Javascript> alert('Please enter a valid Project Code.'); </script>")
                Exit Sub
            End If

            ' Written with True and the upper-cased user ID, the same arguments
            ' fp_BindControlsToPage uses when it reads AUTO_INCR_PROJ_CODE.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTO_INCR_PROJ_CODE", "1", True, Session("gs_UserID").ToUpper())
            Session("AUTO_INCR_PROJ_CODE") = True

            ' The full text, including the braces, becomes the session value and is passed to
            ' gp_UpdateInvoiceNum under "PROJ".
            Session("LastProjectID") = txtAutoIncrProjCode.Text
            gp_UpdateInvoiceNum(Session, "PROJ", Session("LastProjectID"))
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTO_INCR_PROJ_CODE", "0", True, Session("gs_UserID").ToUpper())
            Session("AUTO_INCR_PROJ_CODE") = False
        End If

        If ichkAutoCompleteProject.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_AUTO_COMPLETED", "1", False, "")
            Session("AutoCompleted") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_AUTO_COMPLETED", "0", False, "")
            Session("AutoCompleted") = False
        End If

        ' A blank box takes the cached session value before conversion.
        If itxtMaxRecords.Text = "" Then
            itxtMaxRecords.Text = Session("MaximumRecords")
        End If
        Dim intMax As Integer
        ' Val reads only the leading number, so "250x" gives 250 and "abc" gives 0; CInt rounds
        ' fractions, so "12.6" gives 13.
        intMax = CInt(Val(itxtMaxRecords.Text))
        ' Zero, from blank or non-numeric text, is replaced by 1000 before the value is stored.
        If intMax = 0 Then
            intMax = 1000
        End If

        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", CStr(intMax), False, "")
        Session("MaximumRecords") = intMax


        If ichkAllowNegTE.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_NEG_TE", "1", False, "")
            Session("AllowNegTE") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_NEG_TE", "0", False, "")
            Session("AllowNegTE") = False
        End If

        If ichkDoNotShowTotals.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_SYS", "1", False, "")
            Session("DoNotShowTotalsSys") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_SYS", "0", False, "")
            Session("DoNotShowTotalsSys") = False
        End If

        If ichkShowAHrs.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_A_HRS", "1", False, "")
            Session("ShowAHrs") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_A_HRS", "0", False, "")
            Session("ShowAHrs") = False
        End If

        If ichkShowBHrs.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_B_HRS", "1", False, "")
            Session("ShowBHrs") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_B_HRS", "0", False, "")
            Session("ShowBHrs") = False
        End If

        ' Project control settings
        If ichkUseProjectCtrl.Enabled Then
            If ichkUseProjectCtrl.Checked = True Then
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", "1", False, "")
                Session("UseProjectCtrl") = True
            Else
                gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", "0", False, "")
                Session("UseProjectCtrl") = False
            End If
        End If

        Dim strAUTOFILL_SIMPLE_ROWCOUNT As String
        strAUTOFILL_SIMPLE_ROWCOUNT = ddAutoFillSimpleTECount.SelectedValue
        ' An empty selection stores and caches "10", the same default fp_BindControlsToPage uses.
        If strAUTOFILL_SIMPLE_ROWCOUNT <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", strAUTOFILL_SIMPLE_ROWCOUNT, False, "")
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = strAUTOFILL_SIMPLE_ROWCOUNT
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", "10", False, "")
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = "10"
        End If
        Session("AUTOFILL_SIMPLE_TC") = True

        ' Stores the checkbox state as "1" or "0" and mirrors it in Session as a Boolean,
        ' overwriting the value set just above.
        If chkAutoFillSimpleTE.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "1", False, "")
            Session("AUTOFILL_SIMPLE_TC") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "0", False, "")
            Session("AUTOFILL_SIMPLE_TC") = False
        End If

        Dim strDATE_ENT_OLDER As String
        strDATE_ENT_OLDER = itxtDateEntOlder.Text
        strDATE_ENT_OLDER = itxtDateEntOlder.Text
        ' Each of the four date limits is written only when its box is non-empty, so clearing a
        ' box leaves the stored value unchanged; the same local variable is reused for all four.
        If strDATE_ENT_OLDER <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_OLDER", strDATE_ENT_OLDER, False, "")
            Session("DATE_ENT_OLDER") = strDATE_ENT_OLDER
        End If

        ' ALLOW_ZERO_HR_TE has no session copy; fp_BindControlsToPage reads it from the store on
        ' every first load.
        If chkAllowZeroHrTE.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_ZERO_HR_TE", "1", False, "")
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_ZERO_HR_TE", "0", False, "")
        End If

        strDATE_ENT_OLDER = itxtDateEntGreater.Text
        If strDATE_ENT_OLDER <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_GREATER", strDATE_ENT_OLDER, False, "")
            Session("DATE_ENT_GREATER") = strDATE_ENT_OLDER
        End If


        strDATE_ENT_OLDER = itxtDateEntOlderexp.Text
        If strDATE_ENT_OLDER <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_OLDER_EXP", strDATE_ENT_OLDER, False, "")
            Session("DATE_ENT_OLDER_EXP") = strDATE_ENT_OLDER
        End If


        strDATE_ENT_OLDER = itxtDateEntGreaterexp.Text
        If strDATE_ENT_OLDER <> "" Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_GREATER_EXP", strDATE_ENT_OLDER, False, "")
            Session("DATE_ENT_GREATER_EXP") = strDATE_ENT_OLDER
        End If

        If chkDntDelInv.Checked = True Then
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DNT_DEL_INVOICE", "1", False, "")
            Session("DntDelInv") = True
        Else
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "DNT_DEL_INVOICE", "0", False, "")
            Session("DntDelInv") = False
        End If
        ' The email body and the two standard-hours values are written on every save, even when
        ' empty, so clearing a box stores an empty value.
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "Cust_Email_Body", txtEmailBdy.Text.Trim, False, "")

        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "Emp_Stnd_Hrs_Per_Week", txtEmpStndHrsWeek.Text.Trim, False, "")
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "Emp_Stnd_Hrs_Per_Day", txtEmpStndHrsDay.Text.Trim, False, "")
    End Sub

    ''' <summary>
    ''' Most settings follow one pattern: a non-Nothing session value sets the control, and
    ''' otherwise the stored value (with the given default) is read, converted, cached in Session
    ''' and shown.
    ''' </summary>
    Private Sub fp_BindControlsToPage()
        ' The stored "0" or "1" string is converted to Boolean implicitly by VB, so "1" checks the
        ' box.
        chkAllowZeroHrTE.Checked = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_ZERO_HR_TE", "0", False, "")
        If Session("AutoCompleted") IsNot Nothing Then
            If Session("AutoCompleted") = True Then
                ichkAutoCompleteProject.Checked = True
            Else
                ichkAutoCompleteProject.Checked = False
            End If
        Else
            Session("AutoCompleted") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_AUTO_COMPLETED", "0", False, ""))
            ichkAutoCompleteProject.Checked = Session("AutoCompleted")
        End If
        ' When the session has no value, the stored one is only cached and the text box stays
        ' blank; fp_SaveSettings then falls back to that session value for a blank box.
        If Session("MaximumRecords") IsNot Nothing Then
            itxtMaxRecords.Text = Session("MaximumRecords")
        Else
            Session("MaximumRecords") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", "0", False, "")
        End If

        ' Without a cached invoice number, "{1000}" is cached and the box is left empty.
        If Session("LastInvNum") IsNot Nothing Then
            itxtLastPrintInvoice.Text = Session("LastInvNum").ToString
        Else
            Session("LastInvNum") = "{1000}"
        End If
        ' The field codes fp_InsertCode puts into the invoice number format, after an empty entry.
        ddAvailableFields.Items.Add("")
        For Each ls_Field As String In New String() {" ID", " Name", " Company"}
            ' These texts must match the Case expressions in fp_InsertCode exactly, including the
            ' upper-cased custom label and the case of each suffix, or a selection inserts
            ' nothing.
            ddAvailableFields.Items.Add(Session("Client_CustomLabel").ToString.ToUpper & ls_Field)
        Next
        For Each ls_Field As String In New String() {" ID", " Name", " Manager", " CODE", " PHASE"}
            ddAvailableFields.Items.Add(Session("gs_Project_CusLabels_0").ToString.ToUpper & ls_Field)
        Next

        ' The date limits are always read from the store, with "365" as the default when unset.
        itxtDateEntOlder.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_OLDER", "365", False, "")
        itxtDateEntGreater.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_GREATER", "365", False, "")

        itxtDateEntOlderexp.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_OLDER_EXP", "365", False, "")
        itxtDateEntGreaterexp.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_GREATER_EXP", "365", False, "")


        ' The checkbox is usable only when the ProjectControl entry under APPSETTINGS, read from
        ' the path in gs_SettingPath, is "-1".
        If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "ProjectControl", Session("gs_SettingPath")) = "-1" Then
            ichkUseProjectCtrl.Enabled = True
            If Session("UseProjectCtrl") IsNot Nothing Then
                If Session("UseProjectCtrl") = True Then
                    ichkUseProjectCtrl.Checked = True
                Else
                    ichkUseProjectCtrl.Checked = False
                End If
            Else
                Session("UseProjectCtrl") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", "0", False, ""))
                ichkUseProjectCtrl.Checked = Session("UseProjectCtrl")
            End If
        Else
            ' Otherwise the box is disabled and unchecked and the session flag is forced False, so
            ' fp_SaveSettings skips writing USE_PROJECT_CONTROL.
            ichkUseProjectCtrl.Enabled = False
            Session("UseProjectCtrl") = False
            ichkUseProjectCtrl.Checked = False
        End If

        If Session("AllowNegTE") IsNot Nothing Then
            If Session("AllowNegTE") = True Then
                ichkAllowNegTE.Checked = True
            Else
                ichkAllowNegTE.Checked = False
            End If
        Else
            Session("AllowNegTE") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_NEG_TE", "0", False, ""))
            ichkAllowNegTE.Checked = Session("AllowNegTE")
        End If

        If Session("AUTOFILL_SIMPLE_TC") IsNot Nothing Then
            If Session("AUTOFILL_SIMPLE_TC") = True Then
                chkAutoFillSimpleTE.Checked = True
            Else
                chkAutoFillSimpleTE.Checked = False
            End If
        Else
            ' Unlike the other flags, AUTOFILL_SIMPLE_TC defaults to "1", so an unset store checks
            ' the box.
            Session("AUTOFILL_SIMPLE_TC") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "1", False, ""))
            chkAutoFillSimpleTE.Checked = Session("AUTOFILL_SIMPLE_TC")
        End If

        If Session("AUTOFILL_SIMPLE_ROWCOUNT") IsNot Nothing Then
            ' An empty cached row count selects the item with value 10; the dropdown must contain
            ' that value, or setting SelectedValue throws.
            If Session("AUTOFILL_SIMPLE_ROWCOUNT") <> "" Then
                ddAutoFillSimpleTECount.SelectedValue = Session("AUTOFILL_SIMPLE_ROWCOUNT")
            Else
                ddAutoFillSimpleTECount.SelectedValue = 10
            End If
        Else
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", "10", False, "")
            ddAutoFillSimpleTECount.SelectedValue = Session("AUTOFILL_SIMPLE_ROWCOUNT")
        End If

        If Session("DoNotShowTotalsSys") IsNot Nothing Then
            If Session("DoNotShowTotalsSys") = True Then
                ichkDoNotShowTotals.Checked = True
            Else
                ichkDoNotShowTotals.Checked = False
            End If
        Else
            ' Reads SHOW_TOTALS_SYS, the key fp_SaveSettings writes for this checkbox, with a
            ' default of "1".
            Session("DoNotShowTotalsSys") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_SYS", "1", False, ""))
            ichkDoNotShowTotals.Checked = Session("DoNotShowTotalsSys")
        End If

        If Session("ShowAHrs") IsNot Nothing Then
            If Session("ShowAHrs") = True Then
                ichkShowAHrs.Checked = True
            Else
                ichkShowAHrs.Checked = False
            End If
        Else
            Session("ShowAHrs") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_A_HRS", "1", False, ""))
            ichkShowAHrs.Checked = Session("ShowAHrs")
        End If

        If Session("ShowBHrs") IsNot Nothing Then
            If Session("ShowBHrs") = True Then
                ichkShowBHrs.Checked = True
            Else
                ichkShowBHrs.Checked = False
            End If
        Else
            Session("ShowBHrs") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_B_HRS", "1", False, ""))
            ichkShowBHrs.Checked = Session("ShowBHrs")
        End If

        ' When the flag is cached, MODULE_LAST_PROJECTID is reread from the store on every first
        ' load and replaces any cached LastProjectID.
        If Session("AUTO_INCR_PROJ_CODE") IsNot Nothing Then
            If Session("AUTO_INCR_PROJ_CODE") = True Then
                chkAutoIncrProjCode.Checked = True
                Session("LastProjectID") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_LAST_PROJECTID", "0", False, "")
                If Session("LastProjectID") IsNot Nothing Then
                    txtAutoIncrProjCode.Text = Session("LastProjectID").ToString
                Else
                    txtAutoIncrProjCode.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_LAST_PROJECTID", "0", False, "")
                End If
            Else
                chkAutoIncrProjCode.Checked = False
                Session("LastProjectID") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_LAST_PROJECTID", "0", False, "")
                txtAutoIncrProjCode.Text = Session("LastProjectID").ToString
            End If
        Else
            ' When the flag is not cached, it is read with the user-specific arguments that
            ' fp_SaveSettings writes with, and only the checkbox is set; the project code box
            ' keeps its markup value.
            Session("AUTO_INCR_PROJ_CODE") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTO_INCR_PROJ_CODE", "0", True, Session("gs_UserID").ToUpper()))
            chkAutoIncrProjCode.Checked = Session("AUTO_INCR_PROJ_CODE")
        End If



        ' Like ALLOW_ZERO_HR_TE, this flag and the text values below have no session copy and are
        ' always read from the store.
        chkDntDelInv.Checked = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "DNT_DEL_INVOICE", "0", False, "")
        txtEmailBdy.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "Cust_Email_Body", "", False, "")

        txtEmpStndHrsWeek.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "Emp_Stnd_Hrs_Per_Week", "", False, "")
        txtEmpStndHrsDay.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "Emp_Stnd_Hrs_Per_Day", "", False, "")


    End Sub

    ''' <summary>
    ''' Attaches client-side handlers by function name; only the first two date boxes get the
    ''' IsNumeric2 check on blur.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        itxtMaxRecords.Attributes.Add("onblur", "javascript:IsValidNo(this)")
        itxtDateEntOlder.Attributes.Add("onblur", "javascript:IsNumeric2(this)")
        itxtDateEntGreater.Attributes.Add("onblur", "javascript:IsNumeric2(this)")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/settings/system_settings.htm',true)")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/save.gif')")
        ' Both hours checkboxes share chkHrs, and returning false from an onclick handler cancels
        ' the click, so the box keeps its previous state.
        ichkShowAHrs.Attributes.Add("onclick", "javascript:return chkHrs()")
        ichkShowBHrs.Attributes.Add("onclick", "javascript:return chkHrs()")
    End Sub

    ''' <summary>
    ''' Starts with read, update and delete all allowed and changes them only when gb_SecurityOn is
    ''' True.
    ''' </summary>
    Private Sub fp_GetSettingSecurity(ByVal UID As String)
        Dim strSecurity As String
        ' Each element defaults to 1, meaning allowed; element 0 is read, 1 is update, 2 is
        ' delete.
        Dim arrSecurity(4) As Byte

        Session("AllowRead_Setting") = True
        Session("AllowUpdate_Setting") = True
        Session("AllowDelete_Setting") = True
        Dim i As Int16
        For i = 0 To arrSecurity.Length - 1
            arrSecurity(i) = CByte("1")
        Next

        Dim k As Int16

        If Session("gb_SecurityOn") = True Then

            ' The result is a "|"-separated list of one-digit flags.
            strSecurity = gf_GetSecuritySettings(20, UID, CType(Session("cnGlobal"), OleDbConnection), True)
            ' Empty entries become "1" (allowed). Replace does not rescan its own output, so a run
            ' such as "|||" needs two passes: "|||" becomes "|1||" and then "|1|1|".
            strSecurity = strSecurity.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            If Left(strSecurity, 1) = "|" Then
                ' Removes the first and the last character, assuming a trailing "|"; for example,
                ' "|1|0|1|" (length 7) becomes Mid(s, 2, 5), "1|0|1".
                strSecurity = Mid(strSecurity, 2, strSecurity.Length - 2)
            End If

            ' Reads every other character, so "1|0|1" yields 1, 0, 1 at indexes 0, 1 and 2 of
            ' arrSecurity.
            For i = 0 To Len(Trim(strSecurity)) - 1 Step 2
                Try
                    ' Resets the element to 1 so that it stays allowed when the parse below fails;
                    ' once k passes 4, the out-of-range write throws and is swallowed here and
                    ' below.
                    arrSecurity(k) = CByte("1")
                Catch
                    ' Just pass 
                End Try
                Try
                    arrSecurity(k) = CByte(strSecurity.Substring(i, 1))
                Catch
                    ' Just pass 
                End Try
                k = k + 1
            Next

            ' A 0 read flag ends the request immediately, so the update and delete flags are not
            ' set.
            If arrSecurity(0) = 0 Then
                Session("AllowRead_Setting") = False
            End If

            If Session("AllowRead_Setting") = False Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            If arrSecurity(1) = 0 Then
                Session("AllowUpdate_Setting") = False
            End If

            If arrSecurity(2) = 0 Then
                Session("AllowDelete_Setting") = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables both save controls from the flag set by fp_GetSettingSecurity, so it
    ''' must run after that method.
    ''' </summary>
    Public Sub fp_ImplementSettingSecurity()
        cmdSave.Enabled = Session("AllowUpdate_Setting")
        lnkSave.Enabled = Session("AllowUpdate_Setting")
    End Sub

    ''' <summary>
    ''' Maps the selected label text to a placeholder code and appends it to the end of the text
    ''' box, not at the cursor.
    ''' </summary>
    Public Sub fp_InsertCode(ByRef pcmbBox As DropDownList, ByRef ptxtBox As TextBox, Optional ByVal FormName As String = "")
        Dim strList As String = pcmbBox.Text
        Dim strToInsert As String

        Try

            Select Case strList

                ' Case values are built from the same session labels that fp_BindControlsToPage
                ' uses to fill the dropdown.
                Case Session("Client_CustomLabel").ToString.ToUpper & " ID"
                    ' When a form name is given, ID and CODE use square brackets. fp_SaveSettings
                    ' takes the first "{...}" pair holding only digits as the numerical part.
                    If FormName <> "" Then
                        strToInsert = "[CLIENTID]"
                    Else
                        strToInsert = "{CLIENTID}"
                    End If
                Case Session("Client_CustomLabel").ToString.ToUpper & " Name"
                    strToInsert = "{CLIENTNAME}"
                Case Session("Client_CustomLabel").ToString.ToUpper & " Company"
                    strToInsert = "{CLIENTCOMPANY}"
                Case Session("gs_Project_CusLabels_0").ToString.ToUpper & " ID"
                    strToInsert = "{PROJECTID}"
                Case Session("gs_Project_CusLabels_0").ToString.ToUpper & " Name"
                    strToInsert = "{PROJECTNAME}"
                Case Session("gs_Project_CusLabels_0").ToString.ToUpper & " Manager"
                    strToInsert = "{PROJECTMANAGER}"
                Case Session("gs_Project_CusLabels_0").ToString.ToUpper & " CODE"
                    If FormName <> "" Then
                        strToInsert = "[PROJECTCODE]"
                    Else
                        strToInsert = "{PROJECTCODE}"
                    End If
                Case Session("gs_Project_CusLabels_0").ToString.ToUpper & " PHASE"
                    ' PHASE always gets square brackets, whether or not a form name is given.
                    strToInsert = "[PROJECTPHASE]"
                Case Else
                    ' The blank first entry, or any unmatched text, returns without changing the
                    ' box.
                    Exit Sub
            End Select
        Catch ex As Exception

        End Try

        ' If the Select above threw, for example on a missing session label, strToInsert is
        ' Nothing and appending it leaves the text unchanged.
        Try
            If ptxtBox.Text.Trim <> "" Then
                ptxtBox.Text = ptxtBox.Text & strToInsert
            Else
                ptxtBox.Text = strToInsert
            End If
        Catch ex As Exception
            ptxtBox.Text += strToInsert
        End Try
        ' Focus returns to the box so that the user can keep typing after the inserted code.
        ptxtBox.Focus()
    End Sub
    ''' <summary>
    ''' Every selection appends to the invoice number format box, and the non-empty form name makes
    ''' the ID and CODE entries use square brackets there.
    ''' </summary>
    Public Sub ddAvailableFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddAvailableFields.SelectedIndexChanged

        fp_InsertCode(ddAvailableFields, itxtLastPrintInvoice, "WebiSettings")
    End Sub


End Class
