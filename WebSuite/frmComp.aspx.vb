Option Strict Off
Option Explicit On

Partial Class frmComp
    Inherits System.Web.UI.Page

    'BeginCode in Page Load
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormCompany.Load

        'Adding Client ID for all controls on the page
        mdlGProc.gp_AddGlobalClientVar(Page)

        'form initialization
        If Not Page.IsPostBack Then
            ' Runs only on the first request, so on a postback the controls keep the values the
            ' browser sent back and fp_Save reads what the user typed, not fresh database values.
            ' The steps run in a fixed order: load data, add client attributes, read permissions,
            ' apply them, then apply captions.
            fp_GetData()

            '*********************************************Control Attributes*******************************************
            fp_ControlAttributes()
            ''*********************************************End of Control Attributes*******************************************

            '*********************************************Security*******************************************
            fp_GetCompanySecurity(Session("gs_UserID").ToString)
            ' This must follow fp_GetCompanySecurity, which writes the session flags read here. If
            ' read access is denied, that call ends the response, so neither this step nor the
            ' caption step runs.
            fp_ImplementCompanySecurity()
            '*********************************************End of Security*******************************************

            '******************************************** Custom Label **********************************************
            fp_GetCommpanyCustomLabel()
            '******************************************** End of Custom Label ***************************************

            mdlGProc.gp_SetDDmonthDDdayLocation(cmbDDMonth, cmbDDDay)

            ' The same helper is applied to the fiscal-year start pair as to the end pair on the
            ' line above. It runs after fp_GetData, so the lists already hold their selected
            ' values when it is called.
            mdlGProc.gp_SetDDmonthDDdayLocation(cmbStartMonth, cmbStartDay)
        End If
    End Sub
    'EndCode

    Private Sub fp_GetData()
        'BeginCode
        Dim strSQLQuery As String

        ' Get all records from company table
        strSQLQuery = "SELECT * FROM Company;"

        ' Any exception in the query or in filling the controls stops the filling at that point.
        ' Fields assigned before the failure keep their new values, the rest keep their
        ' design-time values, and the alert below is queued.
        Try
            Dim dt As DataTable
            ' Only row 0 of the result is read below. Any further rows in Company are ignored on
            ' display.
            dt = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQLQuery, 0, 0, 100, True)

            'Update display
            If Not dt Is Nothing Then
                ' With an empty table the controls keep their design-time contents. fp_Save later
                ' finds a count of zero and inserts a row instead of updating.
                If dt.Rows.Count > 0 Then
                    ' Concatenating with an empty string turns a DBNull column into an empty
                    ' string, so a null CoName shows as a blank box instead of raising an error.
                    txtCompName.Text = dt.Rows(0).Item("CoName") & ""
                    txtAddress.Text = dt.Rows(0).Item("CoAddress") & ""
                    txtCity.Text = dt.Rows(0).Item("CoCity") & ""
                    txtZip.Text = dt.Rows(0).Item("CoZip") & ""
                    txtState.Text = dt.Rows(0).Item("CoState") & ""
                    txtCountry.Text = dt.Rows(0).Item("CoCountry") & ""
                    txtEmail.Text = dt.Rows(0).Item("CoEmail") & ""
                    txtPhone.Text = dt.Rows(0).Item("CoPhone") & ""
                    txtEmpID.Text = dt.Rows(0).Item("CoEmployerID") & ""
                    txtAddress2.Text = dt.Rows(0).Item("CoAddress2") & ""
                    txtTaxID.Text = dt.Rows(0).Item("CoTaxID") & ""
                    txtFax.Text = dt.Rows(0).Item("CoFax") & ""
                    txtweb.Text = dt.Rows(0).Item("CoURL") & ""
                    txtCust1.Text = dt.Rows(0).Item("Other1") & ""
                    txtCust2.Text = dt.Rows(0).Item("Other2") & ""
                    txtCust3.Text = dt.Rows(0).Item("Other3") & ""
                    txtCust4.Text = dt.Rows(0).Item("Other4") & ""
                    txtcust5.Text = dt.Rows(0).Item("Other5") & ""
                    txtMsgOnInvoice.Text = dt.Rows(0).Item("MessageOnInvoice") & ""
                    ' The tax columns are shown as plain text. A null becomes an empty box, which
                    ' fp_Save turns back into NULL.
                    txtMST.Text = dt.Rows(0).Item("MainServiceTax") & ""
                    txtMET.Text = dt.Rows(0).Item("MainExpenseTax") & ""
                    Dim dtmDate As Date

                    ' The DBNull check must come before the assignment, because converting DBNull
                    ' to Date raises an error.
                    If Not IsDBNull(dt.Rows(0).Item("CoFYBeginDate")) Then
                        dtmDate = dt.Rows(0).Item("CoFYBeginDate")
                        ' The integer parts become the list values. For example, day 5 and month 4
                        ' select the items whose values are "5" and "4", so the lists need
                        ' unpadded numeric values. A value with no matching item raises an error,
                        ' which the Catch below turns into the load alert.
                        cmbStartDay.SelectedValue = dtmDate.Day
                        cmbStartMonth.SelectedValue = dtmDate.Month
                        cmbStartYear.SelectedValue = dtmDate.Year
                    Else
                        ' These placeholder values are the markers that fp_Save checks. Any one of
                        ' them left selected makes the saved date NULL.
                        cmbStartDay.SelectedValue = "DD"
                        cmbStartMonth.SelectedValue = "MM"
                        cmbStartYear.SelectedValue = "YYYY"
                    End If

                    If Not IsDBNull(dt.Rows(0).Item("CoFYEndDate")) Then
                        dtmDate = dt.Rows(0).Item("CoFYEndDate")

                        cmbDDDay.SelectedValue = dtmDate.Day
                        cmbDDMonth.SelectedValue = dtmDate.Month
                        cmbDDYear.SelectedValue = dtmDate.Year

                    Else
                        cmbDDDay.SelectedItem.Text = "DD"
                        cmbDDMonth.SelectedItem.Text = "MM"
                        cmbDDYear.SelectedItem.Text = "YYYY"
                    End If
                End If
            End If

            'Catching any exception
        Catch ex As Exception
            ' The exception detail is discarded and only a generic alert is sent, keyed by this
            ' page type and "Load Error". The browser shows it when the rendered page loads.
            Page.ClientScript.RegisterClientScriptBlock(GetType(frmComp), "Load Error", "<script language=Javascript> alert('The company data could not be loaded completely.'); </script>")
        End Try


        'EndCode
    End Sub
    ''' <summary>
    ''' Adds client-side rollover handlers that swap each button image between its normal and glow
    ''' version. It also wires the help link and help button to DisplayHelp. The page's script must
    ''' define btn_onmouseover, btn_onmouseout and DisplayHelp for these to work.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        'BeginCode
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/HelpGlow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/Help.gif')")

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/CloseGlow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/Close.gif')")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/SaveGlow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/Save.gif')")

        ' The help link and the help button open the same help topic, so either route behaves the
        ' same.
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('settings/more/company.htm',1)")
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('settings/more/company.htm',1)")

        'EndCode
    End Sub
    ''' <summary>
    ''' Builds the captions in three stages: write defaults into session keys 0 to 13, override them
    ''' from CustomLabel rows for the Company table, then copy the non-blank ones onto the page
    ''' labels. Keeping them in session lets them outlive this request.
    ''' </summary>
    Private Sub fp_GetCommpanyCustomLabel()
        'BeginCode
        '*********************** Variable initialization ***************************************************
        Dim Rs As DataTable
        Dim dr As DataRow
        Dim strSQLQuery As String = String.Empty

        ' The defaults are written before the query, so the labels still get text if the query
        ' fails or returns no rows. Each call also resets any overrides stored by an earlier call.
        Session("gs_Company_CusLabels_0") = "Company"
        Session("gs_Company_CusLabels_1") = "Custom 1"
        Session("gs_Company_CusLabels_2") = "Custom 2"
        Session("gs_Company_CusLabels_3") = "Custom 3"
        Session("gs_Company_CusLabels_4") = "Custom 4"
        Session("gs_Company_CusLabels_5") = "Custom 5"
        Session("gs_Company_CusLabels_6") = "State Label"
        Session("gs_Company_CusLabels_7") = "Employer ID"
        Session("gs_Company_CusLabels_8") = "Zip"
        Session("gs_Company_CusLabels_9") = "State"
        Session("gs_Company_CusLabels_10") = "Fax "
        Session("gs_Company_CusLabels_11") = "Phone "
        Session("gs_Company_CusLabels_12") = "Main Service Tax"
        Session("gs_Company_CusLabels_13") = "Main Expense Tax"

        ' The Catch is empty, so a failing query or row leaves the defaults, plus any overrides
        ' set before the failure, in place.
        Try
            strSQLQuery = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType" & _
                            " FROM CustomLabel" & _
                            " WHERE cTableName = 'Company';"

            ' Only rows whose cTableName is 'Company' are returned. Each row names one field and
            ' the caption that replaces its default.
            Rs = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQLQuery, 0, 10, 100, True)

            If Not Rs Is Nothing Then
                If Rs.Rows.Count > 0 Then

                    For Each dr In Rs.Rows
                        ' Field names are upper-cased before matching, so "Other1" and "OTHER1"
                        ' both hit the same case. A null cFieldName makes CStr raise an error,
                        ' which ends the loop through the empty Catch and keeps the captions set
                        ' so far.
                        Select Case CStr(dr("cFieldName")).ToUpper

                            ' Only this case also rejects an empty caption. In the other cases an
                            ' empty caption does replace the default, and the copy step below then
                            ' skips that label, so its design-time text stays.
                            Case "CAPTION"
                                If Not IsDBNull(dr("cFieldCaption")) And (dr("cFieldCaption") & "" <> "") Then
                                    Session("gs_Company_CusLabels_0") = dr("cFieldCaption")
                                End If
                            Case "OTHER1"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_1") = dr("cFieldCaption")
                                End If
                            Case "OTHER2"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_2") = dr("cFieldCaption")
                                End If
                            Case "OTHER3"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_3") = dr("cFieldCaption")
                                End If
                            Case "OTHER4"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_4") = dr("cFieldCaption")
                                End If
                            Case "OTHER5"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_5") = dr("cFieldCaption")
                                End If

                            Case "STATE "
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_6") = dr("cFieldCaption")
                                End If
                            Case "EMPLOYER ID"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_7") = dr("cFieldCaption")
                                End If
                            Case "ZIP LABEL"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_8") = dr("cFieldCaption")
                                End If
                            Case "STATE LABEL"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_9") = dr("cFieldCaption")
                                End If
                            Case "FAX"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_10") = dr("cFieldCaption")
                                End If
                            Case "PHONE"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_11") = dr("cFieldCaption")
                                End If
                            Case "MAIN SERVICE TAX (MST)"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_12") = dr("cFieldCaption")
                                End If
                            Case "MAIN EXPENSE TAX (MET)"
                                If Not IsDBNull(dr("cFieldCaption")) Then
                                    Session("gs_Company_CusLabels_13") = dr("cFieldCaption")
                                End If
                        End Select
                    Next
                End If
            End If
        Catch ex As Exception

        Finally

        End Try

        ' A caption replaces a label only if it is not blank after trimming, and a colon is
        ' appended; for example, "Region" becomes "Region:". Keys 0, 6, 7, 10 and 11 are set in
        ' session but are not applied to any label here.
        If Trim(CStr(Session("gs_Company_CusLabels_1") & "")) <> "" Then
            Label16.Text = Session("gs_Company_CusLabels_1") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_2") & "")) <> "" Then
            Label18.Text = Session("gs_Company_CusLabels_2") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_3") & "")) <> "" Then
            lblMobNo.Text = Session("gs_Company_CusLabels_3") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_4") & "")) <> "" Then
            Label15.Text = Session("gs_Company_CusLabels_4") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_5") & "")) <> "" Then
            Label17.Text = Session("gs_Company_CusLabels_5") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_8") & "")) <> "" Then
            Label11.Text = Session("gs_Company_CusLabels_8") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_9") & "")) <> "" Then
            lblState.Text = Session("gs_Company_CusLabels_9") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_12") & "")) <> "" Then
            Label2.Text = Session("gs_Company_CusLabels_12") & ":"
        End If

        If Trim(CStr(Session("gs_Company_CusLabels_13") & "")) <> "" Then
            Label3.Text = Session("gs_Company_CusLabels_13") & ":"
        End If

        'EndCode
    End Sub

    ''' <summary>
    ''' Copies the update flag onto both save controls. The session object is converted to Boolean
    ''' implicitly, so a missing key reads as False and disables them.
    ''' </summary>
    Private Sub fp_ImplementCompanySecurity()
        'BeginCode
        cmdSave.Enabled = Session("AllowUpdate_Company")
        ' Both controls that call fp_Save are switched together, so neither save route stays
        ' enabled while the other is off.
        lnkSave.Enabled = Session("AllowUpdate_Company")
        'EndCode
    End Sub

    ''' <summary>
    ''' Starts with full access and narrows it only when security is switched on. It reads a
    ''' bar-delimited permission string in which slot 0 controls read access and slot 1 controls
    ''' update access.
    ''' </summary>
    Private Sub fp_GetCompanySecurity(ByVal UID As String)
        'BeginCode
        Dim intUserPermissions(2) As Byte
        ' Each of the three slots starts at 1, meaning allowed. The string "1" is converted to
        ' Byte implicitly.
        Dim FeatureCode As Short
        Dim strSQLQuery As String
        For FeatureCode = 0 To 2
            intUserPermissions(FeatureCode) = "1"

        Next

        ' These defaults stand whenever the security branch is skipped, so without security both
        ' reading and saving are allowed.
        Session("AllowRead_Company") = True
        Session("AllowUpdate_Company") = True

        If Session("gb_SecurityOn") = True Then
            ' Get the security settings from the database
            strSQLQuery = mdlGProc.gf_GetSecuritySettings(7, UID, CType(Session("cnGlobal"), OleDb.OleDbConnection), True)

            ' Chdck to see if the security function has added an extra bar
            strSQLQuery = strSQLQuery.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            ' Empty settings between bars are first filled with 1; for example, "|||" becomes
            ' "|1||" after the first replace and "|1|1|" after the second. Then the first and last
            ' characters are dropped, so "|1|0|", of length 5, becomes Mid(…, 2, 3) = "1|0".
            If Left(strSQLQuery, 1) = "|" Then
                strSQLQuery = Mid(strSQLQuery, 2, strSQLQuery.Length - 2)
            End If

            ' Loop through all of the security settings for the current type.
            Dim intCounter As Short
            ' The upper bound is the trimmed length minus one, and the loop steps by 2 so that it
            ' reads only the digits between bars. For example, "1|0|1" has length 5, so intCounter
            ' takes the values 0, 2 and 4 and reads '1', '0' and '1' into slots 0, 1 and 2.
            Dim intStartPoint As Short = CShort(Len(Trim(strSQLQuery)) - 1)
            ' This index starts at 0 and advances once per digit, so the nth digit lands in slot
            ' n.
            Dim intCurrentPermission As Short
            For intCounter = 0 To intStartPoint Step 2
                ' Convert the security settings from text to numeric
                Try
                    ' The slot is reset to allowed before it is parsed. For a fourth or later
                    ' digit the index falls outside the three-slot array, the error is swallowed,
                    ' and that setting is ignored.
                    intUserPermissions(intCurrentPermission) = "1"
                Catch
                End Try

                ' Get the security setting for the current feature
                Try
                    ' The one-character substring is converted to Byte implicitly. A non-digit
                    ' such as "X" fails to convert, the error is swallowed, and the slot keeps the
                    ' 1 written just above.
                    intUserPermissions(intCurrentPermission) = strSQLQuery.Substring(intCounter, 1)
                Catch
                End Try

                intCurrentPermission = CShort(intCurrentPermission + 1)
            Next

            ' Set the security settings accordingly

            If intUserPermissions(0) = 0 Then
                Session("AllowRead_Company") = False
            End If

            ' When read access is denied, a message is written and Response.End stops the request.
            ' None of the remaining Page_Load steps run.
            If Session("AllowRead_Company") = False Then
                MaintainScrollPositionOnPostBack = False
                'Call the correct destination window
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            ' The update slot is checked only after read access has passed, because a denied read
            ' has already ended the response.
            If intUserPermissions(1) = 0 Then
                Session("AllowUpdate_Company") = False
            End If


        End If
        'EndCode
    End Sub

    ''' <summary>
    ''' Redirect with True ends this response at once. The session value must therefore be set
    ''' before the call, and nothing after it runs.
    ''' </summary>
    Private Sub lnkLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkLicense.Click
        'BeginCode

        Session("ReturnURL") = "frmComp.aspx"
        ' The license page can read Session("ReturnURL") to send the user back to this form.
        Response.Redirect("frmlicense.aspx", True)

        'EndCode
    End Sub

    ''' <summary>
    ''' Counts the rows in Company and picks UPDATE when there is at least one, otherwise INSERT. It
    ''' then executes the statement and queues an alert if that fails. Both save controls reach this
    ''' method.
    ''' </summary>
    Protected Sub fp_Save()
        'BeginCode

        Dim strSQLQuery, strStartYear, strEndYear As String
        Dim DBResult As String = ""

        strSQLQuery = "SELECT COUNT(*) FROM Company;"
        DBResult = mdlGProc.gf_ExecuteQueryScalar(strSQLQuery, CType(Session("cnGlobal"), OleDb.OleDbConnection))

        If DBResult <> "" Then

            If CInt(DBResult) > 0 Then
                ' Update a record into the table if the record exists in the table

                'Begin SQL Modifications
                strSQLQuery = "UPDATE Company " & _
                        "SET "

                ' Get the fiscal year start date
                If cmbStartMonth.SelectedValue = "MM" Or cmbStartDay.SelectedValue = "DD" Or cmbStartYear.SelectedValue = "YYYY" Then
                    ' If any of the three start lists still shows its placeholder, the whole date
                    ' is stored as NULL. For example, month and year chosen but day left at "DD"
                    ' gives NULL.
                    strSQLQuery = strSQLQuery & "CoFYBeginDate = NULL,"
                Else
                    ' The helper joins the three selections into a string. CDate parses that
                    ' string, and MakeUSDATE formats the result for the SQL literal.
                    strStartYear = mdlGProc.gf_ConvertDateToString(cmbStartDay.SelectedValue, cmbStartMonth.SelectedValue, cmbStartYear.SelectedValue)

                    ' The provider name is upper-cased, so "jet" and "JET" both choose the
                    ' #-delimited date literal that Jet SQL expects. Other providers get a quoted
                    ' literal. Both forms end with a comma because more assignments follow.
                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strSQLQuery = strSQLQuery & "CoFYBeginDate = #" & MakeUSDATE(CDate(strStartYear), False) & "#, "
                    Else
                        strSQLQuery = strSQLQuery & "CoFYBeginDate = '" & MakeUSDATE(CDate(strStartYear), False) & "',"
                    End If

                End If

                ' Get the fiscal year end date
                If cmbDDMonth.SelectedValue = "MM" Or cmbDDDay.SelectedValue = "DD" Or cmbDDYear.SelectedValue = "YYYY" Then
                    strSQLQuery = strSQLQuery & "CoFYEndDate = NULL,"
                Else
                    strEndYear = mdlGProc.gf_ConvertDateToString(cmbDDDay.SelectedValue, cmbDDMonth.SelectedValue, cmbDDYear.SelectedValue)

                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strSQLQuery = strSQLQuery & "CoFYEndDate = #" & MakeUSDATE(CDate(strEndYear), False) & "#, "
                    Else
                        strSQLQuery = strSQLQuery & "CoFYEndDate = '" & MakeUSDATE(CDate(strEndYear), False) & "',"
                    End If
                End If

                'Company information

                strSQLQuery = strSQLQuery & "CoName = '" & txtCompName.Text.Replace("'", "''") & "', "
                ' Like CoName, each text value has its single quotes doubled so the literal stays
                ' intact; for example, O'Brien is written as 'O''Brien'. Values are not trimmed on
                ' update, unlike the insert branch.
                strSQLQuery = strSQLQuery & "CoAddress = '" & txtAddress.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoCity ='" & txtCity.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoZip = '" & txtZip.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoState = '" & txtState.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoCountry ='" & txtCountry.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoEmail = '" & txtEmail.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoPhone = '" & txtPhone.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoEmployerID = '" & txtEmpID.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoAddress2 = '" & txtAddress2.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoTaxID = '" & txtTaxID.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoFax = '" & txtFax.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "CoURL = '" & txtweb.Text.Replace("'", "''") & "', "

                strSQLQuery = strSQLQuery & "Other1 = '" & txtCust1.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "Other2 = '" & txtCust2.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "Other3 = '" & txtCust3.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "Other4 = '" & txtCust4.Text.Replace("'", "''") & "', "
                strSQLQuery = strSQLQuery & "Other5 = '" & txtcust5.Text.Replace("'", "''") & "', "

                strSQLQuery = strSQLQuery & "MessageOnInvoice = '" & txtMsgOnInvoice.Text.Replace("'", "''") & "', "

                ' Val reads the leading number and ignores the rest, so "8.25%" gives 8.25 and
                ' "abc" gives 0. InvariantCulture forces a '.' decimal point in the SQL. Only an
                ' empty box becomes NULL here; whitespace passes the check and Val turns it into
                ' 0.
                If txtMST.Text <> "" Then
                    strSQLQuery = strSQLQuery & "MainServiceTax = " & Val(txtMST.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ", "
                Else
                    strSQLQuery = strSQLQuery & "MainServiceTax = NULL, "
                End If

                If txtMET.Text <> "" Then
                    ' This is the last assignment, so it ends with a semicolon instead of a comma.
                    ' The statement has no WHERE clause, so it applies to every row in Company.
                    strSQLQuery = strSQLQuery & "MainExpenseTax = " & Val(txtMET.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & "; "
                Else
                    strSQLQuery = strSQLQuery & "MainExpenseTax = NULL; "
                End If



            Else

                ' Insert a new record into the table in if the record does not exist in the table


                ' Get the fiscal year start date
                If cmbStartMonth.SelectedValue = "MM" Or cmbStartDay.SelectedValue = "DD" Or cmbStartYear.SelectedValue = "YYYY" Then
                    ' In the insert branch each date variable holds a finished literal, with its
                    ' delimiters or the bare word NULL, so it can be spliced into VALUES without
                    ' quotes.
                    strStartYear = "NULL"
                Else
                    strStartYear = mdlGProc.gf_ConvertDateToString(cmbStartDay.SelectedValue, cmbStartMonth.SelectedValue, cmbStartYear.SelectedValue)

                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strStartYear = "#" & MakeUSDATE(CDate(strStartYear), False) & "#"
                    Else
                        strStartYear = "'" & MakeUSDATE(CDate(strStartYear), False) & "'"
                    End If

                End If

                ' Get the fiscal year end date
                If cmbDDMonth.SelectedValue = "MM" Or cmbDDDay.SelectedValue = "DD" Or cmbDDYear.SelectedValue = "YYYY" Then
                    strEndYear = "NULL"
                Else
                    strEndYear = mdlGProc.gf_ConvertDateToString(cmbDDDay.SelectedValue, cmbDDMonth.SelectedValue, cmbDDYear.SelectedValue)

                    If UCase(Session("gs_DataProvider")) = "JET" Then
                        strEndYear = "#" & MakeUSDATE(CDate(strEndYear), False) & "#"
                    Else
                        strEndYear = "'" & MakeUSDATE(CDate(strEndYear), False) & "'"
                    End If
                End If

                ' These variables are built the same way: a trimmed empty box gives NULL, and
                ' anything else gives the invariant-culture Val result, so whitespace alone also
                ' stores NULL here.
                Dim strtax, strexpense As String
                If txtMST.Text.Trim = "" Then
                    strtax = "NULL"
                Else
                    strtax = Val(txtMST.Text.Trim).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If

                If txtMET.Text.Trim = "" Then
                    strexpense = "NULL"
                Else
                    strexpense = Val(txtMET.Text.Trim).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
                ' The column order must match the VALUES order: nineteen quoted text columns, then
                ' the two taxes, then the begin and end dates, for 23 values in total.
                strSQLQuery = "INSERT INTO Company(CoName,CoAddress,CoCity, "
                strSQLQuery = strSQLQuery & " CoZip,CoState,CoCountry,CoEmail,CoPhone,CoEmployerID,CoAddress2, "
                strSQLQuery = strSQLQuery & " CoTaxID,CoFax,CoURL,Other1,Other2,Other3,Other4,Other5,MessageOnInvoice, "
                strSQLQuery = strSQLQuery & " MainServiceTax,MainExpenseTax,CoFYBeginDate,CoFYEndDate) "
                ' Insert values are trimmed before their quotes are doubled, so surrounding spaces
                ' are never stored by this branch.
                strSQLQuery = strSQLQuery & " VALUES ( '" & txtCompName.Text.Trim.Replace("'", "''") & "','" & txtAddress.Text.Trim.Replace("'", "''") & "','"
                strSQLQuery = strSQLQuery & txtCity.Text.Trim.Replace("'", "''") & "','" & txtZip.Text.Trim.Replace("'", "''") & "','" & txtState.Text.Trim.Replace("'", "''") & "','"

                strSQLQuery = strSQLQuery & txtCountry.Text.Trim.Replace("'", "''") & "','" & txtEmail.Text.Trim.Replace("'", "''") & "','" & txtPhone.Text.Trim.Replace("'", "''") & "','"
                strSQLQuery = strSQLQuery & txtEmpID.Text.Trim.Replace("'", "''") & "','" & txtAddress2.Text.Trim.Replace("'", "''") & "','" & txtTaxID.Text.Trim.Replace("'", "''") & "','"
                strSQLQuery = strSQLQuery & txtFax.Text.Trim.Replace("'", "''") & "','" & txtweb.Text.Trim.Replace("'", "''") & "','" & txtCust1.Text.Trim.Replace("'", "''") & "','"
                strSQLQuery = strSQLQuery & txtCust2.Text.Trim.Replace("'", "''") & "','" & txtCust3.Text.Trim.Replace("'", "''") & "','" & txtCust4.Text.Trim.Replace("'", "''") & "','"
                strSQLQuery = strSQLQuery & txtcust5.Text.Trim.Replace("'", "''") & "','" & txtMsgOnInvoice.Text.Trim.Replace("'", "''") & "'," & strtax & ","
                strSQLQuery = strSQLQuery & strexpense & "," & strStartYear & "," & strEndYear & ");"


            End If
        End If


        ' A negative return from gf_ExecuteQuery is turned into an exception, so a failed
        ' statement and a raised error end in the same alert. No message is sent on success.
        Try

            ' gf_ExecuteQuery returns -1 when the statement fails.
            If mdlGProc.gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQLQuery) < 0 Then Throw New ApplicationException("The company data could not be saved.")
        Catch ex As Exception
            ' The alert is keyed by this page type and "Save Error", so it is registered once per
            ' request. The page comes back with the values as entered.
            Page.ClientScript.RegisterClientScriptBlock(GetType(frmComp), "Save Error", "<script language=Javascript> alert('The company data could not be saved.'); </script>")
        End Try

        'EndCode
    End Sub
    ''' <summary>
    ''' The image button and the link share fp_Save, so a change to saving applies to both routes.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        'BeginCode
        fp_Save()
        'EndCode
    End Sub
    ''' <summary>
    ''' This handler does the same as cmdSave_Click for the text link.
    ''' </summary>
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        'BeginCode
        fp_Save()
        'EndCode
    End Sub
    ''' <summary>
    ''' Closing happens in the browser: the script runs when the returned page loads. Both close
    ''' handlers register under the same type and key, so only one block is kept even if both fire.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        'BeginCode
        Page.ClientScript.RegisterClientScriptBlock(GetType(frmComp), "frmComp", "<script language=Javascript>window.close();</script>")
        'EndCode
    End Sub
    ''' <summary>
    ''' This handler registers the same script under the same key as cmdClose_Click.
    ''' </summary>
    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        'BeginCode
        Page.ClientScript.RegisterClientScriptBlock(GetType(frmComp), "frmComp", "<script language=Javascript>window.close();</script>")
        'EndCode
    End Sub
End Class
