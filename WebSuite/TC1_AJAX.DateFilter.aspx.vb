' Builds a TEDate range filter from the period chosen in cmbPeriod and a reference date, colors
' time entry grid rows, wires the grid header's select-all checkbox, resets the toolbar on cancel,
' and reloads the employee, vendor, project and activity lookup tables when the employee/project
' boxes change. Date logic depends on Session("FirstDayOfWeek") and Session("gs_DataProvider"),
' which must be set before GetDateFilter runs. The two cancel handlers record their sender in
' _RequestingControl.
Imports WebSuite.AJAXEngine
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports System.Web.SessionState
Imports System.Drawing.Bitmap
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared


Imports System.Math

Partial Public Class TC1_AJAX
	Inherits System.Web.UI.Page

	''' <summary>
	''' Holds the control that last triggered a cancel; it is assigned only by the two cancel
	''' handlers.
	''' </summary>
	Private _RequestingControl As Object

	''' <summary>
	''' Picks the range from cmbPeriod's selected text rather than from pPeriod. It returns a WHERE
	''' fragment, or, when RptPrint is True, an empty string with the bounds in fromDate and toDate.
	''' </summary>
	Private Function GetDateFilter(ByVal pPeriod As String, ByVal pDate As Date, Optional ByVal RptPrint As Boolean = False, Optional ByRef fromDate As String = "", Optional ByRef toDate As String = "") As String
		Dim BegDate, EndDate As String
		' These bounds stay in force when the period text matches no case.
		Dim sDate As String = "01/01/1900"
		Dim eDate As String = "01/01/2099"
		Dim i As Short
		Dim DayNo As Short

		' Total hours are shown only for DAY, WEEK, BI-WEEKLY, BI-MONTHLY and SEMI-MONTHLY.
		lblTotHrs.Visible = False

		Select Case cmbPeriod.SelectedItem.Text.Trim.ToUpper
			Case "DAY"
				lblTotHrs.Visible = True
				sDate = pDate
				eDate = sDate
			Case "WEEK"
				lblTotHrs.Visible = True
				sDate = pDate
				If Weekday(CDate(sDate)) <> CInt(Session("FirstDayOfWeek")) Then
					' Weekday runs 1 (Sunday) to 7. With FirstDayOfWeek 2, a Wednesday (4) gives i
					' = -2, stepping back to Monday. A Sunday (1) gives i = 1, which overshoots to
					' the next Monday and is corrected by the -7 below.
					i = (Weekday(CDate(sDate)) - CInt(Session("FirstDayOfWeek"))) * -1
					sDate = DateAdd(DateInterval.Day, i, CDate(sDate))
					If i > 0 Then
						sDate = DateAdd(DateInterval.Day, -7, CDate(sDate))
					End If
				End If
				eDate = DateAdd("d", 6, CDate(sDate))
			Case "BI-WEEKLY"
				lblTotHrs.Visible = True
				sDate = pDate
				If Weekday(CDate(sDate)) <> CInt(Session("FirstDayOfWeek")) Then
					i = (Weekday(CDate(sDate)) - CInt(Session("FirstDayOfWeek"))) * -1
					sDate = DateAdd(DateInterval.Day, i, CDate(sDate))
					If i > 0 Then
						sDate = DateAdd(DateInterval.Day, -7, CDate(sDate))
					End If
				End If
				' The week-start logic is the same as for WEEK; adding 13 days spans two full
				' weeks.
				eDate = DateAdd("d", 13, CDate(sDate))
			Case "MONTH"
				sDate = pDate
				eDate = pDate
				' For the 17th, DayNo is 16, so sDate becomes the 1st. Adding one month and
				' subtracting a day then gives the month's last day, 28 through 31.
				DayNo = Val(DatePart(DateInterval.Day, CDate(sDate))) - 1
				sDate = DateAdd(DateInterval.Day, -1 * DayNo, CDate(sDate))

				eDate = DateAdd(DateInterval.Month, 1, CDate(sDate))
				eDate = DateAdd(DateInterval.Day, -1, CDate(eDate))

			Case "BI-MONTHLY"
				lblTotHrs.Visible = True
				sDate = pDate
				If Weekday(CDate(sDate)) <> CInt(Session("FirstDayOfWeek")) Then
					i = (Weekday(CDate(sDate)) - CInt(Session("FirstDayOfWeek"))) * -1
					sDate = DateAdd(DateInterval.Day, i, CDate(sDate))
					If i > 0 Then
						sDate = DateAdd(DateInterval.Day, -7, CDate(sDate))
					End If
				End If
				' Starts on the week start like WEEK but spans 60 days inclusive.
				eDate = DateAdd("d", 59, CDate(sDate))
			Case "SEMI-MONTHLY"
				lblTotHrs.Visible = True

				sDate = pDate
				eDate = pDate

				'Semi monthly code
				Dim sep As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator
				Dim shortDtPtrn1 As String = "d" + sep + "MM" + sep + "yyyy"
				Dim shortDtPtrn2 As String = "dd" + sep + "MM" + sep + "yyyy"
				Dim shortDtPtrn3 As String = "d" + sep + "M" + sep + "yyyy"

				' These strings are parsed by CDate under the current culture below, so the day
				' and month must be placed in the culture's order. Day-first patterns are matched
				' here, and every other pattern is treated as month-first.
				If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = shortDtPtrn1 _
				Or System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = shortDtPtrn2 _
				Or System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = shortDtPtrn3 Then
					' Days 1 to 15 map to the first half. Day 16 and later run to DaysInMonth, for
					' example 16 to 30 in a 30-day month.
					If pDate.Day < 16 Then
						sDate = "1" & sep & pDate.Month & sep & DateAndTime.Year(CDate(sDate))
						eDate = "15" & sep & pDate.Month & sep & DateAndTime.Year(CDate(sDate))
					Else
						sDate = "16" & sep & pDate.Month & sep & DateAndTime.Year(CDate(sDate))
						eDate = System.DateTime.DaysInMonth(pDate.Year, pDate.Month) & sep & pDate.Month & sep & DateAndTime.Year(CDate(sDate))
					End If
				Else 'Assume m/d/yyyy 
					If pDate.Day < 16 Then
						sDate = pDate.Month & sep & "1" & sep & DateAndTime.Year(CDate(sDate))
						eDate = pDate.Month & sep & "15" & sep & DateAndTime.Year(CDate(sDate))
					Else
						sDate = pDate.Month & sep & "16" & sep & DateAndTime.Year(CDate(sDate))
						eDate = pDate.Month & sep & System.DateTime.DaysInMonth(pDate.Year, pDate.Month) & sep & DateAndTime.Year(CDate(sDate))
					End If
				End If
			Case "YEAR"
				sDate = pDate
				eDate = pDate
				' The month-name forms are parsed by CDate at the end of the Select.
				sDate = "Jan 01 " & DateAndTime.Year(CDate(sDate))
				eDate = "December 31 " & DateAndTime.Year(CDate(sDate))
			Case "ALL"
				' SQL gets month-name text and other providers get numeric text. Both resolve to
				' the same 1900 to 2099 bounds once CDate normalizes them.
				Select Case CStr(Session("gs_DataProvider")).ToUpper
					Case "SQL"
						sDate = "Jan 01 1900"
						eDate = "Jan 01 2099"
					Case Else    '0racle, MS Access
						sDate = "1/1/1900"
						eDate = "1/1/2099"
				End Select
		End Select

		' Converting to Date and back normalizes every case's string into the current culture's
		' format before MakeUSDATE receives it.
		sDate = CDate(sDate)
		eDate = CDate(eDate)


		BegDate = MakeUSDATE(sDate, False)
		EndDate = MakeUSDATE(eDate, False)

		If Not RptPrint Then
			Select Case UCase(Session("gs_DataProvider"))
				Case "SQL"
					' SQL takes the bounds as quoted strings; other providers take #-delimited
					' date literals.
					GetDateFilter = "TEDate BETWEEN '" & BegDate & "'" & " AND '" & EndDate & "'"
				Case Else  'MS Access, Oracle
					GetDateFilter = "TEDate BETWEEN #" & BegDate & "#" & " AND #" & EndDate & "#"
			End Select
		ElseIf RptPrint Then
			fromDate = BegDate
			toDate = EndDate
			GetDateFilter = ""
		End If

	End Function

	''' <summary>
	''' Row colors come from cell 11 (approval) and cell 13 (status). A "No" approval is red
	''' regardless of status. Otherwise N, L or blank status is black and anything else is blue.
	''' </summary>
	Private Sub fp_ColorCoding()
		Dim rowCount As Integer = gridTE.Items.Count
		Dim rI As Short
		Dim rowApprovalStatus As String
		Dim txtTmpRowCount As String

		For rI = 0 To rowCount - 1
			rowApprovalStatus = gridTE.Items(rI).Cells(11).Text

			If rowApprovalStatus = "No" Then
				gridTE.Items(rI).ForeColor = System.Drawing.Color.Red
			Else
				txtTmpRowCount = gridTE.Items(rI).Cells(13).Text
				' The DataGrid renders an empty cell as "&nbsp;", so a blank status also counts as
				' black.
				If txtTmpRowCount = "N" Or txtTmpRowCount = "L" Or txtTmpRowCount = "&nbsp;" Then
					gridTE.Items(rI).ForeColor = System.Drawing.Color.Black
				Else
					gridTE.Items(rI).ForeColor = System.Drawing.Color.Blue
				End If
			End If
		Next

	End Sub

	''' <summary>
	''' Only the header row is handled. Its checkbox gets a client click that passes its own
	''' ClientID to selectAllChk along with 'chkSelected', 'gridTE' and 3.
	''' </summary>
	Private Sub gridTE_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridTE.ItemDataBound

		Select Case e.Item.ItemType
			Case ListItemType.Header
				If Not e.Item.FindControl("chkSelectHeader") Is Nothing Then
					CType(e.Item.FindControl("chkSelectHeader"), CheckBox).Attributes.Add("onclick", "javascript:selectAllChk('" & CType(e.Item.FindControl("chkSelectHeader"), CheckBox).ClientID & "','chkSelected','gridTE',3)")
				End If
		End Select

	End Sub



	''' <summary>
	''' New is enabled before setSecurity runs so that setSecurity can still disable it.
	''' cmdNew_Click is invoked only if New remains enabled, and it receives Nothing as its event
	''' args.
	''' </summary>
	Private Sub cmdCancelAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancelAll.Click

		cmdUpdate.Enabled = False
		cmdDelete.Enabled = False
		cmdSave.Enabled = False
		lnkUpdate.Enabled = False
		lnkDelete.Enabled = False
		lnkSave.Enabled = False

		cmdNew.Enabled = True
		lnkNew.Enabled = True

		cmdCancelAll.Enabled = False
		lnkCancelAll.Enabled = False

		ImgCover.Visible = True

		setSecurity()

		If cmdNew.Enabled Then
			cmdNew_Click(cmdNew, Nothing)
		End If

		_RequestingControl = sender

	End Sub

	''' <summary>
	''' Mirrors cmdCancelAll_Click for the link button and applies the same button states in the
	''' same order.
	''' </summary>
	Private Sub lnkCancelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancelAll.Click

		cmdUpdate.Enabled = False
		cmdDelete.Enabled = False
		cmdSave.Enabled = False
		lnkUpdate.Enabled = False
		lnkDelete.Enabled = False
		lnkSave.Enabled = False

		cmdNew.Enabled = True
		lnkNew.Enabled = True

		cmdCancelAll.Enabled = False
		lnkCancelAll.Enabled = False

		ImgCover.Visible = True

		setSecurity()

		If cmdNew.Enabled Then
			cmdNew_Click(cmdNew, Nothing)
		End If

		_RequestingControl = sender

	End Sub
	''' <summary>
	''' Handles both boxes. cmbViewBy index 0 or 2 treats txtEmpProj as the employee and txtEmpProj2
	''' as the project; any other index swaps them.
	''' </summary>
	Protected Sub txtEmpProj_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpProj.TextChanged, txtEmpProj2.TextChanged


		If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
			obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
			obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text


			' A Nothing sender means a direct call, and the stored focus target is left unchanged.
			If sender Is Nothing Then

			Else

				If CType(sender, TextBox).ID = "txtEmpProj" Then
					' Focus moves from the first box to the second, and from the second to
					' txtActivity.
					Session("gs_TC1FocusID") = "txtEmpProj2"
				Else
					Session("gs_TC1FocusID") = "txtActivity"
				End If
			End If


		Else
			obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
			obj_GetDataTable.CurrentProjectID = txtEmpProj.Text

			If sender Is Nothing Then

			ElseIf CType(sender, TextBox).ID = "txtEmpProj" Then
				Session("gs_TC1FocusID") = "txtEmpProj2"
			Else
				Session("gs_TC1FocusID") = "txtActivity"
			End If
		End If

		obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
		obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
		obj_GetDataTable.FiltersONOFF = chkFilters.Checked
		obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

		' Missing session values fall back to 1000 records and no project control.
		If Not Session("MaximumRecords") Is Nothing Then
			obj_GetDataTable.MaximumRecords = Session("MaximumRecords")
		Else
			obj_GetDataTable.MaximumRecords = 1000
		End If

		If Not Session("UseProjectCtrl") Is Nothing Then
			obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")
		Else
			obj_GetDataTable.ProjectControl = False
		End If
		obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
		obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
		obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")

		' The five tables are cached in session under the TcSV*AJAX keys, with every call using
		' Active status and the TimeCardPage caller. Each call uses the settings assigned above,
		' so those assignments must come first.
		Session("TcSVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
		Session("TcSVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
		Session("TcSVVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
		Session("TcSVProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
		Session("TcSVActivityTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

		fp_SaveDisplaySettings()
	End Sub

End Class
