Imports WebSuite.TC1_AppCode
Imports WebSuite.mdlGlobals


Partial Public Class TC1_AJAX
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the grid from the filter controls and keeps the query pieces in session as
    ''' TCSV_Select, TCSV_Where and TCSV_sSQL, because the sort and paging handlers reuse them. It
    ''' then counts the matching rows for the pager, binds one page, fills the hour totals and
    ''' resets the buttons through setSecurity. PageNumber defaults to 0, which is the first page.
    ''' </summary>
    Private Sub fp_Refresh(Optional ByVal PageNumber As Integer = 0)

        If PageNumber = 0 Then
            gridTE.CurrentPageIndex = 0
        Else
            gridTE.CurrentPageIndex = PageNumber
        End If

        ' The rows dropdown sets the page size here, and the same value is passed below as the
        ' page length to gf_GetDataTable, so the grid and the fetched page stay the same size.
        gridTE.PageSize = CInt(ddRows.SelectedValue)

        ' An empty or whitespace-only filter hides the grid and returns before any query runs. The
        ' session query pieces from the previous refresh are left as they were, so sorting and
        ' paging still use the old TCSV_sSQL.
        If txtEmpProj.Text.Trim.Equals(String.Empty) Then
            gridTE.Visible = False
            txtMsg.Visible = True
            Exit Sub
        End If

        Dim s_EmpProj As String = txtEmpProj.Text
        ' In Employee (0) and Vendor (2) view the text may carry a ";. " suffix, and only the part
        ' before it is kept. For example, "E01;. Smith" becomes "E01". In Project view the text is
        ' used unchanged.
        If (cmbViewBy.SelectedIndex = 0 OrElse cmbViewBy.SelectedIndex = 2) Then

            If s_EmpProj.Length > 0 Then
                '   "Labor0001 + Labor Activity;LA000001;NB"
                '   Employee + ';' + Activity + ';' + Take Only ActivityID + ';' + Billable/NonBillable
                If s_EmpProj.IndexOf(";. ") > -1 Then
                    s_EmpProj = s_EmpProj.Substring(0, s_EmpProj.IndexOf(";. "))
                End If
            End If
        End If

        Session("ItemID") = s_EmpProj

        ' The three date dropdowns become one date string. GetDateFilter turns the period name and
        ' that date into a condition, which each view below appends after "AND".
        Dim s_Date As String = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)

        Dim s_DateFilter As String = GetDateFilter(cmbPeriod.SelectedItem.Text, CStr(s_Date))
        Calendar1.VisibleDate = CStr(s_Date)
        'Create SQL Select-Statement
        Session("TCSV_Select") = "SELECT TEID, TEDate, ProjectID, EmployeeID, ActivityID, aHours, TEHours, TEDescription, ProjectName, TEBill, " & _
                                 "TEPosted, TEBillStatus, TEMemoExists FROM TimeEntry "

        ' Each view writes its own TCSV_Where. Employee and Vendor view filter on EmployeeID and
        ' Project view filters on ProjectID. Single quotes are doubled to keep the value inside
        ' the literal, so O'Neil becomes O''Neil.
        If cmbViewBy.SelectedIndex = 0 Then

            Session("TCSV_Where") = " WHERE EmployeeID = '" + s_EmpProj.Replace("'", "''") + "' AND " + s_DateFilter + " "

            ' The Submitted check box limits the rows to entries with ApprovalStatus 1 that are
            ' not yet posted.
            If chkSubmitted.Checked Then
                Session("TCSV_Where") &= "AND (ApprovalStatus=1 and TEPosted=0) "
                ' This will cover the case when the first run will be ALL Submitted TEs
                If Session("ShowSubmitted") = True Then
                    ' The ApprovedBy clause is prepared by Page_Load on first load. It is appended
                    ' once and the flag is then cleared, so later refreshes no longer restrict
                    ' rows to this approver.
                    Session("TCSV_Where") += Session("ApprovedBy")
                    Session("ShowSubmitted") = False
                End If
            End If


            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            ' Columns 4 and 5 are fixed positions in the grid markup. Column 4 shows in Employee
            ' and Vendor view and column 5 in Project view.
            gridTE.Columns(5).Visible = False
            gridTE.Columns(4).Visible = True

            ' The current IDs are refreshed before they are compared with the last ones. The
            ' billable box is reset only when a refill is pending or the project or employee
            ' changed.
            Call fp_GetCurrentIDs()
            If Session("TCSV_ReFillDDs") = True OrElse _
                Session("TCSV_CurrentProjectID") <> Session("TCSV_LastProjectID") OrElse _
                Session("TCSV_CurrentEmployeeID") <> Session("TCSV_LastEmployeeID") Then
                Select Case txtActivity.Text
                    Case Is <> ""
                        ' The third ';' part of the activity text decides billable. For "Labor0001
                        ' + Labor Activity;LA000001;NB" that part is "NB", so the box is
                        ' unchecked; any other third part checks it. With fewer than three parts
                        ' the box is left as it is.
                        Dim sSplit() As String = txtActivity.Text.Split(CChar(";"))
                        If sSplit.Length > 2 Then
                            If sSplit(2).Trim.EndsWith("NB") Then
                                chkBillable.Checked = False
                            Else
                                chkBillable.Checked = True
                            End If
                        End If
                End Select
                ' The flag is cleared so the billable box is not reset again until the view
                ' changes or an ID changes.
                Session("TCSV_ReFillDDs") = False
            End If

        ElseIf cmbViewBy.SelectedIndex = 1 Then

            ' Project view never appends the ApprovedBy clause, so the ShowSubmitted flag stays
            ' set until a refresh in Employee or Vendor view.
            Session("TCSV_Where") = " WHERE ProjectID = '" + s_EmpProj.Replace("'", "''") + "' AND " + s_DateFilter + " "
            Session("ViewBy") = Session("gs_Project_CusLabels_0")
            If chkSubmitted.Checked Then
                Session("TCSV_Where") &= "AND (ApprovalStatus=1 and TEPosted=0) "
            End If
            gridTE.Columns(4).Visible = False
            gridTE.Columns(5).Visible = True

            Call fp_GetCurrentIDs()
            If Session("TCSV_ReFillDDs") = True OrElse _
                Session("TCSV_CurrentProjectID") <> Session("TCSV_LastProjectID") OrElse _
                Session("TCSV_CurrentEmployeeID") <> Session("TCSV_LastEmployeeID") Then
                Select Case txtActivity.Text
                    Case Is <> ""
                        Dim sSplit() As String = txtActivity.Text.Split(CChar(";"))
                        If sSplit.Length > 2 Then
                            If sSplit(2).Trim.EndsWith("NB") Then
                                chkBillable.Checked = False
                            Else
                                chkBillable.Checked = True
                            End If
                        End If
                End Select
                Session("TCSV_ReFillDDs") = False
            End If

        ElseIf cmbViewBy.SelectedIndex = 2 Then

            Session("TCSV_Where") = " WHERE EmployeeID = '" + s_EmpProj.Replace("'", "''") + "' AND " + s_DateFilter + " "
            If chkSubmitted.Checked Then
                Session("TCSV_Where") &= "AND (ApprovalStatus=1 and TEPosted=0) "
                ' This will cover the case when the first run will be ALL Submitted TEs
                If Session("ShowSubmitted") = True Then
                    Session("TCSV_Where") += Session("ApprovedBy")
                    Session("ShowSubmitted") = False
                End If
            End If

            ' Vendor view builds the same filter as Employee view on EmployeeID and differs only
            ' in the label it stores.
            Session("ViewBy") = Session("VNDRCustonLabel")
            gridTE.Columns(4).Visible = True
            gridTE.Columns(5).Visible = False

            Call fp_GetCurrentIDs()
            If Session("TCSV_ReFillDDs") = True OrElse _
                Session("TCSV_CurrentProjectID") <> Session("TCSV_LastProjectID") OrElse _
                Session("TCSV_CurrentEmployeeID") <> Session("TCSV_LastEmployeeID") Then
                Select Case txtActivity.Text
                    Case Is <> ""
                        Dim sSplit() As String = txtActivity.Text.Split(CChar(";"))
                        If sSplit.Length > 2 Then
                            If sSplit(2).Trim.EndsWith("NB") Then
                                chkBillable.Checked = False
                            Else
                                chkBillable.Checked = True
                            End If
                        End If
                End Select
                Session("TCSV_ReFillDDs") = False
            End If
        End If

        ' The employee filter begins with AND, so it must come after the WHERE part and before
        ' ORDER BY. A sort chosen earlier is kept because TCSV_OrderBy is not changed here.
        Session("TCSV_sSQL") = Session("TCSV_Select") & Session("TCSV_Where") & Session("gs_EmpFilter") & Session("TCSV_OrderBy") & ";"

        Dim count As Integer
        ' The count uses the same WHERE part and employee filter but has no ORDER BY. A DBNull
        ' result counts as 1.
        Dim com_Count As New OleDb.OleDbCommand("Select COUNT(*) FROM TimeEntry " & Session("TCSV_Where") & Session("gs_EmpFilter") & ";", Session("cnGlobal"))
        If Not IsDBNull(com_Count.ExecuteScalar()) Then
            count = com_Count.ExecuteScalar()
        Else
            count = 1
        End If
        com_Count.Dispose()

        ' VirtualItemCount gives the grid the total row count, so the pager offers every page
        ' while only one page of rows is bound. A count of 0 hides the grid and shows the message.
        Me.gridTE.VirtualItemCount = count
        If count > 0 Then
            gridTE.Visible = True
            txtMsg.Visible = False
        Else
            gridTE.Visible = False
            txtMsg.Visible = True
        End If

        ' gf_GetDataTable receives the requested page number and page size, and Session
        ' MaximumRecords is also passed to it.
        dt = gf_GetDataTable(Session("cnGlobal"), Session("TCSV_sSQL"), PageNumber, ddRows.SelectedValue, Session("MaximumRecords"))

        BindGrid(gridTE, dt)

        ' Columns 7 and 8 follow the visibility of the two hours text boxes, as in the sort and
        ' paging handlers.
        If txtaHours.Visible = False Then
            gridTE.Columns(7).Visible = False
        Else
            gridTE.Columns(7).Visible = True
        End If

        If txtTEHours.Visible = False Then
            gridTE.Columns(8).Visible = False
        Else
            gridTE.Columns(8).Visible = True
        End If


        If dt.Rows.Count <= 0 Then
        End If

        Call fp_ColorCoding()

        'TotHrs at the bottom
        On Error Resume Next
        ' On Error Resume Next above stays in effect for the rest of the method, so a failing
        ' statement from here on is skipped. Totals appear only when neither the system setting
        ' nor the user setting turns them off.
        If Session("DoNotShowTotalsSys") = False And _
            Session("DoNotShowTotalsUser") = False Then
            Dim scalar As String
            scalar = gf_ExecuteQueryScalar("SELECT SUM(aHours) FROM TimeEntry " & Session("TCSV_Where") & Session("gs_EmpFilter") & ";", Session("cnGlobal"))
            ' An empty scalar result is treated as "0", so the label shows zero hours.
            If scalar = "" Then
                scalar = "0"
            End If
            lblTotHrs.Visible = True
            lblTotHrs.Text = "Hrs = " + FormatNumber(scalar, CInt(Session("No_Decimals")))

            Dim sSQL As String
            sSQL = "SELECT SUM(aHours) FROM TimeEntry " & Session("TCSV_Where") & Session("gs_EmpFilter") & " "
            ' The billable sum adds only rows whose TEBill is -1 to the same filter used for the
            ' total.
            sSQL += "AND (TEBill = -1);"

            Dim scalar2 As String
            scalar2 = gf_ExecuteQueryScalar(sSQL, Session("cnGlobal"))
            If scalar2 = "" Then
                scalar2 = "0"
            End If

            lblBillableHours.Visible = True
            ' A total of "0" shows 0% without dividing. For example, 40 total hours with 30
            ' billable gives 30 * 100 / 40 = 75, shown as "75.00%" when No_Decimals is 2.
            If scalar = "0" Then
                lblBillableHours.Text = "Billable = 0%"
            Else
                lblBillableHours.Text = "Billable = " + FormatNumber((scalar2 * 100) / scalar, CInt(Session("No_Decimals"))) + "%"
            End If
        Else
            lblTotHrs.Visible = False
            lblBillableHours.Visible = False
        End If

        ' setSecurity runs first, then a blank entry opens if New is still enabled. Update and
        ' Delete are disabled because no grid row is selected after a refresh.
        Call setSecurity()
        If cmdNew.Enabled = True Then
            cmdNew_Click(cmdNew, Nothing)
        End If
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False

    End Sub
    ''' <summary>
    ''' Clears the cached tables and removes the timecard permission keys only when no other
    ''' timecard screen flag is set. It then saves the display settings, drops this page's loaded
    ''' flag and has the browser run LogoutNavigator.
    ''' </summary>
    Private Sub fp_NavigateToHome()

        dt = Nothing
        dt_Emp = Nothing
        dt_Proj = Nothing
        dt_Activity = Nothing
        dt_Vendor = Nothing

        ' The permission keys are removed only when IS_FRMTC2_LOADED, IS_FRMST_LOADED and
        ' IS_FRMTIMER_LOADED are all missing from the session.
        If Session("IS_FRMTC2_LOADED") Is Nothing And Session("IS_FRMST_LOADED") Is Nothing And Session("IS_FRMTIMER_LOADED") Is Nothing Then
            Session.Remove("giTEAllowUpdate")
            Session.Remove("giTEAllowDelete")
            Session.Remove("giTERUDNUrTEs")
            Session.Remove("giTEAccesTopEval")
            Session.Remove("giAllowPostTEs")
            Session.Remove("giAllowBN_NB")
            Session.Remove("giTEAllowPrint")
            Session.Remove("giTEAllowMemo")
            Session.Remove("giTEAllowAddNew")
            Session.Remove("gi_TEAllowPostedEdit")
            Session.Remove("gi_TEAllowBilledEdit")
            Session.Remove("gi_TEShowBill_CostRates")
            Session.Remove("gi_TEAllowDescriptionEdit")
            Session.Remove("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL")
            Session.Remove("HideTaxFieldforTE")
            Session.Remove("gs_DefaultGENVAC")
            Session.Remove("gs_DefaultGENSICK")
            Session.Remove("gs_DefaultGENHOL")
            Session.Remove("gs_DefaultGENCOMP")
            Session.Remove("DATE_ENT_OLDER")
            Session.Remove("DATE_ENT_GREATER")
            Session.Remove("SHOW_START_STOP")
            Session.Remove("gi_allow_RUD_EmpMNGR")
            Session.Remove("gi_TEAllow_OT")
        End If

        'returning from other tc screen
        Session.Remove("gs_TC1FocusID")

        Call fp_SaveDisplaySettings()

        MaintainScrollPositionOnPostBack = False
        Session.Remove("IS_FRMTC1_LOADED")

        ' The script block is registered under this page type and the key "Alert Message", so
        ' registering it twice in one request still emits it once.
        Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub
    ''' <summary>
    ''' Restores the per-user TCSV_DisplaySettings saved under the upper-cased user ID. With more
    ''' than three parts, indexes 0 to 7 set the view, filter text, period, date, rows and filters
    ''' box. On Error Resume Next skips any assignment that fails, such as an index that is missing
    ''' or out of range.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()
        'Read the Users saved info and set the screen
        On Error Resume Next
        Dim sSavedValues As String = gf_GetSettings(Session("cnGlobal"), "TCSV_DisplaySettings", "0", True, UCase(CStr(Session("gs_UserID"))))
        Dim sSplit() As String = gf_SplitDisplaySettings(sSavedValues)
        If UBound(sSplit) > 2 Then
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("gs_Project_CusLabels_0")
            cmbViewBy.Items(2).Text = Session("VNDRCustonLabel")
            cmbViewBy.SelectedIndex = sSplit(0)
            If cmbViewBy.SelectedIndex = 0 Then
                lblEmpProj.Text = Session("gs_Employee_CusLabels_0")
                lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            ElseIf cmbViewBy.SelectedIndex = 1 Then
                lblEmpProj.Text = Session("gs_Project_CusLabels_0")
                lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"
            Else
                lblEmpProj.Text = Session("VNDRCustonLabel")
                lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            End If
            ' The saved filter text is restored only for users allowed to see other people's
            ' entries, so other users start with an empty filter.
            If Session("giTERUDNUrTEs") = False Then
                'don't restore the old employee
            Else
                txtEmpProj.Text = sSplit(1)
            End If
            cmbPeriod.SelectedIndex = sSplit(2)
            ddMonth.SelectedIndex = sSplit(3)
            ddDay.SelectedIndex = sSplit(4)
            ddYear.SelectedIndex = sSplit(5)
            ddRows.SelectedIndex = sSplit(6)
            chkFilters.Checked = CBool(sSplit(7))

        Else
            ' Without saved settings the date lists are set to today. Month and day are zero-based
            ' indexes, so May 9 selects indexes 4 and 8, while the year is chosen by value.
            ddMonth.SelectedIndex = DateTime.Now.Month - 1
            ddDay.SelectedIndex = DateTime.Now.Day - 1
            ddYear.SelectedValue = DateTime.Now.Year

        End If


    End Sub
    Private Sub fp_ControlStylesforMAC()

        'ROM ID:61 ADD User Customization Labels
        If Session("HasCustomField1") = "True" Then
            lblOther1.Visible = True
            txtTEOther1.Visible = True
            If Session("LabelCustomField1") <> "" Then
                lblOther1.Text = Session("LabelCustomField1")
            End If
        Else
            lblOther1.Visible = False
            txtTEOther1.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Every permission starts as True. For users other than SUPERVISOR, a pipe-separated digit
    ''' string is decoded into giVal. Only when gb_SecurityOn is True does a 0 digit turn the
    ''' matching flag off, and then access to the page is checked. The project settings are decoded
    ''' the same way afterwards.
    ''' </summary>
    Private Sub fp_GetTimeCardUserSecurity(ByVal UID As String)

        ' Timecard
        Dim giVal(23) As Byte

        Session("giAllowToUseTC") = True
        Session("giTEAllowUpdate") = True
        Session("giTEAllowDelete") = True
        Session("giTEAllowAddNew") = True
        Session("giTERUDNUrTEs") = True
        Session("giAllowToApproveTEs") = True
        Session("giAllowBN_NB") = True
        Session("giTEAllowPrint") = True
        Session("giTEAdjustDateBeyondSystemSettings") = True
        Session("gi_TEAllowBilledEdit") = True
        Session("giTEAllowMemo") = True
        Session("gi_TEShowBill_CostRates") = True
        Session("gi_TEAllowPostedEdit") = True
        Session("gi_TEAllowDescriptionEdit") = True
        Session("gi_TEAllow_RUD_EmpMNGR") = True
        Session("gi_TEAllow_OT") = True
        Session("giTEAccesTopEval") = True
        Session("gi_TEAllowApproveOwnTime") = True
        Session("giTE_SkipEmployeeControl") = True

        ' The user ID is upper-cased before the compare. SUPERVISOR leaves before any settings are
        ' read or the access check runs, so it keeps every flag True.
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            Exit Sub    ' SUPERVISOR HAS NO LIMITATIONS
        End If

        ' All 24 slots start at 1, so any position the stored string does not cover counts as
        ' allowed.
        For j As Short = 0 To giVal.Length - 1
            giVal(j) = "1"
        Next

        Dim sVal As String
        sVal = gf_GetSecuritySettings(8, UID, Session("cnGlobal"), True)
        'Check the old list first
        sVal = sVal.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        ' Mid drops the first and last character. For example, "|0|1|1|1|" (length 9) gives Mid(s,
        ' 2, 7) = "0|1|1|1".
        If Left(sVal, 1) = "|" Then
            sVal = Mid(sVal, 2, sVal.Length - 2)
        End If

        Dim jj As Short = 0
        ' Digits sit at even positions. "0|1|1|1" reads j = 0, 2, 4, 6 into giVal(0..3) = 0, 1, 1,
        ' 1. A character that is not a digit fails CByte, and the caught error leaves the 1 set
        ' just before. A position past slot 23 raises an error that is caught as well.
        For j As Short = 0 To Len(Trim(sVal)) - 1 Step 2
            Try
                giVal(jj) = CStr(1)
            Catch
            End Try

            Try
                giVal(jj) = CByte(sVal.Substring(j, 1))
            Catch
            End Try
            jj += 1
        Next


        If Session("gb_SecurityOn") = True Then
            If giVal(0) = 0 Then
                Session("giAllowToUseTC") = False
            End If
            If giVal(1) = 0 Then
                Session("giTEAllowUpdate") = False
            End If
            If giVal(2) = 0 Then
                Session("giTEAllowDelete") = False
            End If
            If giVal(3) = 0 Then
                Session("giTEAllowAddNew") = False
            End If
            If giVal(4) = 0 Then
                Session("giTERUDNUrTEs") = False
            End If
            If giVal(6) = 0 Then
                Session("giAllowToApproveTEs") = False
            End If
            If giVal(7) = 0 Then
                Session("giAllowBN_NB") = False
            End If
            If giVal(9) = 0 Then
                Session("giTEAccesTopEval") = False
            End If
            If giVal(10) = 0 Then
                Session("giTEAllowPrint") = False
            End If
            If giVal(12) = 0 Then
                Session("giTEAdjustDateBeyondSystemSettings") = False
            End If
            If giVal(13) = 0 Then
                Session("gi_TEAllowBilledEdit") = False
            End If
            If giVal(14) = 0 Then
                Session("giTEAllowMemo") = False
            End If
            If giVal(15) = 0 Then
                Session("gi_TEShowBill_CostRates") = False
            End If
            If giVal(16) = 0 Then
                Session("gi_TEAllowPostedEdit") = False
            End If
            If giVal(17) = 0 Then
                Session("gi_TEAllowDescriptionEdit") = False
            End If
            If giVal(18) = 0 Then
                Session("gi_TEAllow_RUD_EmpMNGR") = False
            End If
            If giVal(19) = 0 Then
                Session("gi_TEAllow_OT") = False
            End If
            If giVal(21) = 0 Then
                Session("gi_TEAllowApproveOwnTime") = False
            End If
            ' With fewer than 5 paid users, SkipEmployeeControl stays True whatever digit 22
            ' holds.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giTE_SkipEmployeeControl") = True
            Else
                Session("giTE_SkipEmployeeControl") = (giVal(22) <> 0)
            End If
        End If

        'Control Module Access
        If Session("giAllowToUseTC") = False Then
            ' Response.End stops the request here. This can happen only when security is on and
            ' digit 0 was 0.
            Response.Write("<center><font face=Arial><b>You don't have BillQuick Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' Five project slots are decoded the same way from the settings read with 31. A 0 in
        ' either of the first two slots sets gi_AllowProjectControl to False. Nothing here sets it
        ' to True, so otherwise its earlier value is kept.
        Dim giVal2(4) As Byte

        ' Projects
        For j As Short = 0 To giVal2.Length - 1
            giVal2(j) = "1"
        Next


        sVal = gf_GetSecuritySettings(31, UID, Session("cnGlobal"), True)
        'Check the old list first
        sVal = sVal.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        If Left(sVal, 1) = "|" Then
            sVal = Mid(sVal, 2, sVal.Length - 2)
        End If

        jj = 0
        For j As Short = 0 To Len(Trim(sVal)) - 1 Step 2
            Try
                giVal2(jj) = CStr(1)
            Catch
            End Try
            Try
                giVal2(jj) = CByte(sVal.Substring(j, 1))
            Catch
            End Try
            jj += 1
        Next

        If giVal2(0) = 0 Then
            Session("gi_AllowProjectControl") = False
        End If

        If giVal2(1) = 0 Then
            Session("gi_AllowProjectControl") = False
        End If


    End Sub


End Class
