' Prepares the time card page for the signed-in user: client-side script hooks on its controls,
' visibility of the optional custom and tax fields, permission flags, and user and system display
' settings. fp_GetTimeCardUserSecurity parses pipe-delimited permission strings into Session
' flags, and fp_GetOtherSettings then reads one of those flags to enable or disable the Approved
' checkbox. Both methods store their results in Session, so other pages and scripts can read them.
' With Option Strict Off, Session values are compared late-bound, and strings such as "1" are
' converted implicitly when stored into Byte arrays.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class TC2
    Inherits System.Web.UI.Page

   ''' <summary>
   ''' Adds client-side script handlers to the page's controls. The three lookup text boxes call
   ''' GetItems with cmbViewBy and have browser autocompletion turned off. The buttons swap images
   ''' on hover, and the date, hours, rate and tax fields run validation or calculation scripts when
   ''' they lose focus or change.
   ''' </summary>
   Private Sub fp_ControlAttributes()
      txtActivity.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
      txtActivity.Attributes.Add("autocomplete", "off")
      txtActivity.Attributes.Add("onblur", "javascript:hideListbox('lstMatch')")
      txtEmpProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
      txtEmpProj.Attributes.Add("autocomplete", "off")
      txtEmpProj.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj')")
      txtEmpProj2.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
      txtEmpProj2.Attributes.Add("autocomplete", "off")
      txtEmpProj2.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj2')")
      ' Each button shows its glow image on mouse over and its plain image on mouse out; the paths
      ' are relative to the page's folder.
      cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
      cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
      cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/newglow.gif')")
      cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/new.gif')")
      cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
      cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
      cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/updateglow.gif')")
      cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/update.gif')")
      cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/deleteglow.gif')")
      cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/delete.gif')")
      cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
      cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")
      cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
      cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
      cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
      cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")

      cmdNext.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/nextglow.gif')")
      cmdNext.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/next.gif')")
      cmdPrevious.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/previousglow.gif')")
      cmdPrevious.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/previous.gif')")

      'new focus event to do auto calculation when select on an field
      ddStartTime.Attributes.Add("onchange", "javascript:calculatetime()")
      ddStopTime.Attributes.Add("onchange", "javascript:calculatetime()")
      txtEmpProj.Attributes.Add("onchange", "javascript:cmbEmpProj_onchange()")
      lnkFind.Attributes.Add("href", "javascript:FindScreen()")
      txtaHours.Attributes.Add("onblur", "javascript:ChangeAHrs()")
      txtTEHours.Attributes.Add("onblur", "javascript:ChangeBHrs()")
      txtTECostRate.Attributes.Add("onblur", "javascript:validateNumbers(this)")
      txtTEBillRate.Attributes.Add("onblur", "javascript:validateNumbers(this)")

      txtTETax1.Attributes.Add("onblur", "javascript:validateNumbers(this)")
      txtTETax2.Attributes.Add("onblur", "javascript:validateNumbers(this)")
      txtTETax3.Attributes.Add("onblur", "javascript:validateNumbers(this)")

      'new onchange
      ddDay.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
      ddMonth.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
      ddYear.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
      ddDay2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
      ddMonth2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
      ddYear2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
      ' The Today, Next and Previous links set the same dropdown group through ChangeDate2 with a
      ' mode argument.
      lnkToday.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','today')")
      lnkNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','next')")
      lnkPreviousDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','previous')")
      lnkToday2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','today')")
      lnkNextDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','next')")
      lnkPreviousDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','previous')")

      ' checklength is given 100 as the description length limit.
      txtTEDescription.Attributes.Add("onblur", "javascript:checklength(this, '100')")
      lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/time_and_expense/time_entry_week_view.htm','false')")
      ' The print link, the print button and lnkPrintTE all run the same report script, and the
      ' "return" lets that script cancel the click's default action by returning false.
      lnkPrint.Attributes.Add("onclick", "javascript:return PrintTEReport('WeekView','TC1')")
      cmdPrint.Attributes.Add("onclick", "javascript:return PrintTEReport('WeekView','TC1')")
      lnkPrintTE.Attributes.Add("onclick", "javascript:return PrintTEReport('WeekView','TC1')")

      lnkLastTen.Attributes.Add("href", "javascript:OpenPage('LastFifty.aspx','LastFifty')")

   End Sub
   'Label Custom Caption: Make it visible or not based on label field used or not in Timecard.
   Private Sub fp_ControlStyleforMAC()
      ' Session("HasCustomField1") is compared with the string "True", so the field is shown only
      ' when that exact value is stored.
      If Session("HasCustomField1") = "True" Then
         lblOther1.Visible = True
         txtTEOther1.Visible = True
         ' The caption is replaced only when a non-empty custom label exists; otherwise the label
         ' keeps the caption from the markup.
         If Session("LabelCustomField1") <> "" Then
            lblOther1.Text = CStr(Session("LabelCustomField1"))
         End If
      Else
         lblOther1.Visible = False
         txtTEOther1.Visible = False
      End If
   End Sub

   ''' <summary>
   ''' Turns the stored security settings for UID into Session permission flags, then stops the
   ''' response if the user may not use the time card at all.
   ''' </summary>
   Private Sub fp_GetTimeCardUserSecurity(ByVal UID As String)
      Dim laUserAccess(23) As Byte
      Dim lsSecuritySettings As String
      Dim liInd As Short
      Dim liCount As Short

      'Initialize Security Access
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

      'Only do this if not the SA
      If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
         Exit Sub
      End If

      ' Each of the 24 slots defaults to 1 (allowed), so positions missing from the stored string
      ' count as granted; Option Strict Off converts "1" to the byte 1.
      For liCount = 0 To laUserAccess.Length - 1
         laUserAccess(liCount) = "1"
      Next

      lsSecuritySettings = gf_GetSecuritySettings(8, UID, Session("cnGlobal"), True)

      ' An empty field between two pipes becomes 1. Three passes are needed because Replace does
      ' not reuse overlapping matches. Example: "|1||0|" becomes "|1|1|0|".
      lsSecuritySettings = lsSecuritySettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

      ' Mid drops the first and the last character, removing both outer pipes. Example: "|1|1|0|"
      ' becomes "1|1|0", which fills slots 0, 1 and 2 with 1, 1 and 0.
      If Left(lsSecuritySettings, 1) = "|" Then
         lsSecuritySettings = Mid(lsSecuritySettings, 2, lsSecuritySettings.Length - 2)
      End If

      'read all the values into an array
      For liCount = 0 To Len(Trim(lsSecuritySettings)) - 1 Step 2
         ' Setting 1 first means that a character which fails Byte conversion in the next Try
         ' leaves the slot at 1. The empty Catch blocks also ignore values beyond slot 23.
         Try
            laUserAccess(liInd) = "1"
         Catch
         End Try
         Try
            laUserAccess(liInd) = lsSecuritySettings.Substring(liCount, 1)
         Catch
         End Try
         liInd += 1
      Next

      'Only if security is on turn on off functionality
      If Session("gb_SecurityOn") = True Then

         If laUserAccess(0) = 0 Then
            Session("giAllowToUseTC") = False
         End If

         If laUserAccess(1) = 0 Then
            Session("giTEAllowUpdate") = False
         End If

         If laUserAccess(2) = 0 Then
            Session("giTEAllowDelete") = False
         End If

         If laUserAccess(3) = 0 Then
            Session("giTEAllowAddNew") = False
         End If

         If laUserAccess(4) = 0 Then
            Session("giTERUDNUrTEs") = False
         End If

         ' Slots 5, 8, 11, 20 and 23 are parsed but not consulted here.
         If laUserAccess(6) = 0 Then
            Session("giAllowToApproveTEs") = False
         End If

         If laUserAccess(7) = 0 Then
            Session("giAllowBN_NB") = False
         End If

         If laUserAccess(9) = 0 Then
            Session("giTEAccesTopEval") = False
         End If

         If laUserAccess(10) = 0 Then
            Session("giTEAllowPrint") = False
         End If

         If laUserAccess(12) = 0 Then
            Session("giTEAdjustDateBeyondSystemSettings") = False
         End If

         If laUserAccess(13) = 0 Then
            Session("gi_TEAllowBilledEdit") = False
         End If

         If laUserAccess(14) = 0 Then
            Session("giTEAllowMemo") = False
         End If

         If laUserAccess(15) = 0 Then
            Session("gi_TEShowBill_CostRates") = False
         End If

         If laUserAccess(16) = 0 Then
            Session("gi_TEAllowPostedEdit") = False
         End If

         If laUserAccess(17) = 0 Then
            Session("gi_TEAllowDescriptionEdit") = False
         End If

         If laUserAccess(18) = 0 Then
            Session("gi_TEAllow_RUD_EmpMNGR") = False
         End If

         If laUserAccess(19) = 0 Then
            Session("gi_TEAllow_OT") = False
         End If

         If laUserAccess(21) = 0 Then
            Session("gi_TEAllowApproveOwnTime") = False
         End If

         'Skip Employee Control
         If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
            Session("giTE_SkipEmployeeControl") = True
         Else
            Session("giTE_SkipEmployeeControl") = CBool(laUserAccess(22))
         End If
      End If

      'If user does not have BQ permission then don't go any further and show err msg
      If Session("giAllowToUseTC") = False Then
         ' Response.End stops all further page processing after the message is written.
         Response.Write("<center><font face=Arial><b>You don't have BillQuick Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
         Response.End()
      End If

      'IF ORG SECURITY IS ON THEN DO NOT ALLOW
      Dim laOrgSecurity(4) As Byte
      ' The organization security string is parsed the same way into five slots that default to 1.
      For liCount = 0 To laOrgSecurity.Length - 1
         laOrgSecurity(liCount) = "1"
      Next
      lsSecuritySettings = gf_GetSecuritySettings(31, UID, Session("cnGlobal"), True)

      lsSecuritySettings = lsSecuritySettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
      If Left(lsSecuritySettings, 1) = "|" Then
         lsSecuritySettings = Mid(lsSecuritySettings, 2, lsSecuritySettings.Length - 2)
      End If

      'read all the values into an array
      liInd = 0
      For liCount = 0 To Len(Trim(lsSecuritySettings)) - 1 Step 2
         Try
            laOrgSecurity(liInd) = "1"
         Catch
         End Try
         Try
            laOrgSecurity(liInd) = lsSecuritySettings.Substring(liCount, 1)
         Catch
         End Try
         liInd += 1
      Next

      ' A 0 in either slot 0 or slot 1 clears gi_AllowProjectControl. The method never sets it to
      ' True, so otherwise the flag keeps its existing Session value.
      If laOrgSecurity(0) = 0 Then
         Session("gi_AllowProjectControl") = False
      End If
      If laOrgSecurity(1) = 0 Then
         Session("gi_AllowProjectControl") = False
      End If

   End Sub
   ''' <summary>
   ''' Loads user-level and system-level display settings into Session and applies some of them to
   ''' controls. On Error Resume Next makes any failing line, such as a failed CBool or a missing
   ''' array index, get skipped while the rest still run.
   ''' </summary>
   Sub fp_GetOtherSettings()
      On Error Resume Next
      Dim lsUser As String
      Dim lasValues() As String = Nothing
      Dim strSelectOrder As String = String.Empty

      ' Per-user settings are keyed by the upper-cased user ID.
      lsUser = UCase(Session("gs_UserID"))
      'TC WEEKVIEW
      Session("TCWV_EmployeeListSortField") = (gf_GetSettings(Session("cnGlobal"), "TCWV_EMP_SORTFLD", "EmployeeID", True, lsUser))
      strSelectOrder = gf_GetSettings(Session("cnGlobal"), "TCWV_GRD_SORTFLD", "ASC", True, lsUser)
      Session("TCWV_GridSortOrder") = strSelectOrder
      Session("TCWV_ProjectListSortField") = (gf_GetSettings(Session("cnGlobal"), "TCWV_PROJ_SORTFLD", "ProjectID", True, lsUser))
      Session("TCWV_ActivityListSortField") = (gf_GetSettings(Session("cnGlobal"), "TCWV_ACTIVITY_SORTFLD", "ActivityID", True, lsUser))
      Session("ShowVendors") = CBool(gf_GetSettings(Session("cnGlobal"), "TCWV_SHOW_VENDORS", "True", True, lsUser))
      Session("RBAddNewModeTE") = CBool(gf_GetSettings(Session("cnGlobal"), "RETURN_NEW_MODE_TE", "True", True, lsUser))

      'security
      If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX1", Session("gs_SettingPath")) = -1 Then
         Session("ShowTax1FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_TE", "False", True, lsUser))
         If Session("ShowTax1FieldforTE") = True Then
            txtTETax1.Visible = True
            lblTETax1.Visible = True
         Else
            txtTETax1.Visible = False
            lblTETax1.Visible = False
         End If
      Else
         Session("ShowTax1FieldforTE") = False
         txtTETax1.Visible = False
         lblTETax1.Visible = False
      End If

      If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX2", Session("gs_SettingPath")) = -1 Then
         Session("ShowTax2FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_TE", "False", True, lsUser))
         If Session("ShowTax2FieldforTE") = True Then
            txtTETax2.Visible = True
            lblTETax2.Visible = True
         Else
            txtTETax2.Visible = False
            lblTETax2.Visible = False
         End If
      Else
         Session("ShowTax2FieldforTE") = False
         txtTETax2.Visible = False
         lblTETax2.Visible = False
      End If

      If TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWTIMETAX3", Session("gs_SettingPath")) = -1 Then
         Session("ShowTax3FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_TE", "False", True, lsUser))
         If Session("ShowTax3FieldforTE") = True Then
            txtTETax3.Visible = True
            lblTETax3.Visible = True
         Else
            txtTETax3.Visible = False
            lblTETax3.Visible = False
         End If
      Else
         Session("ShowTax3FieldforTE") = False
         txtTETax3.Visible = False
         lblTETax3.Visible = False
      End If

      'UPDATE APPROVED FLAG
      If Session("giAllowToApproveTEs") = True Then
         chkApproved.Enabled = True
      Else
         chkApproved.Enabled = False
      End If

      'read another setting to show/hide Billable hours entry
      Session("ShowAHrs") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_A_HRS", "True", False, ""))
      Session("ShowBHrs") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_B_HRS", "False", False, ""))

      'Read system level settings to show Totals
      Session("DoNotShowTotalsSys") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TOTALS_SYS", "False", False, ""))
      'Get user level setting
      Session("DoNotShowTotalsUser") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TOTALS_USER", "0", True, Session("gs_UserID").ToUpper))

      'Maximum Records For Lookups
      Session("MaximumRecords") = gf_GetSettings(Session("cnGlobal"), "MAX_RECORDS", Session("MaximumRecords"), False, "")

      ' This is reset first so that the lookup's default is False rather than a value left from
      ' earlier in the session.
      Session("UseProjectCtrl") = False
      Session("UseProjectCtrl") = CBool(gf_GetSettings(Session("cnGlobal"), "USE_PROJECT_CONTROL", Session("UseProjectCtrl"), False, ""))

      ' The week start falls back to SUNDAY when no setting is stored.
      Session("FirstDayOfWeek") = gf_ConvertWeekDayToNumber(gf_ConvertWeekDayToNumber(gf_GetSettings(Session("cnGlobal"), "WEEK_WEEKBEGINDAY", "SUNDAY", False, "")))

      ' The increment is stored in US number format, for example "0.25", and the next line
      ' converts it to the global decimal format.
      Session("MinTimeIncrement") = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TIMEINCR", "0.25", False, "")  'same Key value as time card
      Session("MinTimeIncrement") = gf_ConvertUSNumToGlobalDecimal(Session("MinTimeIncrement"))

      Session("SSTimeIncr") = gf_GetSettings(Session("cnGlobal"), "MODULE_FRMTIMECARD_SSTIMEINCR", "15", False, "")  'same key value as time card

      'set default time entry older limit
      Session("DATE_ENT_OLDER") = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TEDATELIMIT", "365", False, "")
      'set the date entry max Future limit
      Session("DATE_ENT_GREATER") = gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TEDATELIMITFORWARD", "365", False, "")

      'Show Week Ends
      Session("ShowWeekEnds") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_WEEKENDS", "0", True, Session("gs_UserID").ToUpper))

      'show start/stop time boxes
      Session("SHOW_START_STOP") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_START_STOP", "0", True, lsUser))

      'allow negative hours
      Session("AllowNegTE") = CBool(gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_ALLOW_NEGATIVE_ENTRY", "0", False, ""))

      'GET THE "SHOW WEEKS TOTALS, SHOW COMPANY COLUMN", SELECTED SETTINGS FOR FILTERS
      Dim lsDisplay As String

      ' The value is a comma-separated list; the default "0" splits into a single entry, so no
      ' controls are changed.
      lsDisplay = gf_GetSettings(Session("cnGlobal"), "TCWV_DisplaySettings", "0", True, lsUser)

      'SPLIT THE SETTINGS
      lasValues = Split(lsDisplay, ",")

      ' At least four entries are needed. Example: "2,0,0,0,0,0,0,True,False" has UBound 8, so the
      ' view-by index becomes 2, Filters is checked, and Match by Name is unchecked.
      If UBound(lasValues) > 2 Then
         cmbViewBy.SelectedIndex = lasValues(0)

         ' With four to seven entries, index 7 does not exist, and On Error Resume Next skips this
         ' line, leaving chkFilters unchanged.
         chkFilters.Checked = lasValues(7)
         If UBound(lasValues) > 7 Then
            chkMatchByName.Checked = lasValues(8)
         End If
      End If

   End Sub

End Class
