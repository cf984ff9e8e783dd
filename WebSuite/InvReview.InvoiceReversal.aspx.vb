Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Class InvReview
	Inherits System.Web.UI.Page
	Implements System.Web.SessionState.IRequiresSessionState

	''' <summary>
	''' Colours each grid row from its matching row in the session table "dtIR". A row whose
	''' TransactionInvSendBill is "B" turns blue. A row with its void box ticked turns gray. Because
	''' the gray check runs after the blue one, a void row shows gray even when it is also flagged
	''' "B". With update rights, the row's journal link is also wired to a popup.
	''' </summary>
	Private Sub fp_ApplyColorCode()
		' With Resume Next, a failing statement, such as a grid row with no matching table row, is
		' skipped and the loop moves on rather than stopping the whole colouring pass.
		On Error Resume Next
		dtIR = CType(Session.Item("dtIR"), DataTable)

		Dim m_intI As Integer
		Dim m_strInvNo As String
		For m_intI = 0 To gridIR.Items.Count - 1
			Dim row As DataRow()
			' Grid rows are matched to table rows by the key in cell 0 against the table's Row
			' column, not by position, so the two need not be in the same order.
			row = dtIR.Select("Row=" & gridIR.Items(m_intI).Cells(0).Text)

			If row(0).Item("TransactionInvSendBill") & "" = "B" Then

				gridIR.Items(m_intI).ForeColor = Color.Blue

			End If

			Dim m_chkIsVoid As CheckBox = gridIR.Items(m_intI).FindControl("chkIsVoid")
			If m_chkIsVoid.Checked Then
				gridIR.Items(m_intI).ForeColor = Color.Gray
			End If
			If Session("AllowUpdate_IR") = True Then
				m_strInvNo = CType(gridIR.Items(m_intI).FindControl("txtInvoiceNo"), TextBox).Text

				' Cell 4 holds the project ID. Each value is URL-encoded for the query string and
				' then JavaScript-string-encoded, because both sit inside a single-quoted script
				' literal in the href.
				CType(gridIR.Items(m_intI).FindControl("lstProjJournal"), LinkButton).Attributes.Add("href", "javascript:var Nwnd= window.open('../Project/ProjectJournal.aspx?jProjectID=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(Me.gridIR.Items(m_intI).Cells(4).Text)) & "&jLinkID=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(m_strInvNo)) & "&JType=2','ProjectJournal','status=0,top=200,left=50,toolbar=0,width=804,height=240,scrollbars=0,resizable=0');Nwnd.focus();")

			End If
		Next

	End Sub

	''' <summary>
	''' The due date is the invoice date plus the grace days of a payment term. The term comes from
	''' the project for a normal invoice and from the client for a joint one. With no term, 30 days
	''' are added; a term with 15 grace days gives a due date 15 days after the invoice date.
	''' </summary>
	Private Function ff_getDueDate(ByVal isJoint As Boolean, ByVal Proj As String, ByVal client As String, ByVal invDate As DateTime) As DateTime
		Dim cmdGetTermID As New OleDb.OleDbCommand
		Dim strTermID As String
		Dim lngGraceDays As Integer
		Dim getDueDate As DateTime
		cmdGetTermID.Connection = Session.Item("cnGlobal")
		If isJoint = False Then
			cmdGetTermID.CommandText = "Select TermID from Project Where ProjectID='" & Replace(Proj, "'", "''") & "'"
		ElseIf isJoint = True Then
			cmdGetTermID.CommandText = "Select TermID from Client Where ClientID='" & Replace(client, "'", "''") & "'"
		End If
		' A null TermID converts to an empty string here, which leads to the 30-day default below.
		strTermID = cmdGetTermID.ExecuteScalar.ToString()
		If strTermID <> "" Then

			' The JET provider takes the GUID in braces without quotes, while other providers need
			' it quoted as a string.
			If Session.Item("gs_DataProvider").ToString.ToUpper = "JET" Then
				cmdGetTermID.CommandText = "Select GraceDays from TermsTable Where TermID={" & strTermID & "}"
			Else
				cmdGetTermID.CommandText = "Select GraceDays from TermsTable Where TermID='{" & strTermID & "}'"
			End If

			lngGraceDays = cmdGetTermID.ExecuteScalar()
			getDueDate = DateAdd(DateInterval.Day, lngGraceDays, Date.Parse(invDate))
		Else
			getDueDate = DateAdd(DateInterval.Day, 30, Date.Parse(invDate))
		End If
		Return getDueDate
	End Function

	''' <summary>
	''' Drops every IR_ session key and the cached invoice table, so the next visit starts with no
	''' selection or sort state. It then saves display settings and asks the browser to run
	''' LogoutNavigator. Resume Next lets the later steps run even if one of them fails.
	''' </summary>
	Private Sub fp_NavigateToHome()
		On Error Resume Next

		Session.Item("dtIR") = Nothing
		Session.Item("IR_ProjectID") = Nothing
		Session.Item("IR_ContractType") = Nothing
		Session.Item("IR_InvNum") = Nothing
		Session.Item("IR_TransID") = Nothing
		Session.Item("IR_IsJointInv") = Nothing
		Session.Item("IR_IsManualInv") = Nothing

		Session.Item("IR_EmployeeListSortField") = Nothing
		Session.Item("IR_ProjectListSortField") = Nothing
		Session.Item("IR_ClientListSortField") = Nothing
		Session.Item("IR_LastSortField") = Nothing
		Session.Item("IR_LastSortOrder") = Nothing

		Session.Item("IR_ProjectInvoiceType") = Nothing
		Session.Item("IR_ProjectInvoiceFile") = Nothing

		fp_SaveDisplaySettings()
		Me.MaintainScrollPositionOnPostBack = False
		Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
	End Sub

	''' <summary>
	''' Copies each row's Inv# value from the session table into that grid row's txtInvoiceNo box,
	''' matching rows by the Row key in cell 0. There is no error handling, so a grid row with no
	''' match throws at row(0).
	''' </summary>
	Private Sub fp_FillInvNoGridColumn()
		Dim dtTempTable As DataTable
		Dim row As DataRow()
		Dim TempRowCounter As Integer

		dtTempTable = CType(Session("dtIR"), DataTable)

		For TempRowCounter = 0 To Me.gridIR.Items.Count - 1
			row = dtTempTable.Select("Row=" & Me.gridIR.Items(TempRowCounter).Cells(0).Text)
			fp_SetTemplateCellValue(TempRowCounter, "txtInvoiceNo", row(0).Item("Inv#"))
		Next

	End Sub

	''' <summary>
	''' Checks the reverse permission and the grid selection. It then reads the selected invoice's
	''' number, transaction ID, joint flag and manual flag from the session table and passes them to
	''' ff_Reverse. On success it reloads the grid, reselects the first row and reports either a
	''' void or a reversal, depending on the caption of lnkReverse.
	''' </summary>
	Private Sub fp_ReverseInvoice()
		Dim lngRetVal As Int32

		If Session("AllowtoReverseInvs_IR") = False Then
			Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('You don\'t have BillQuick Permission to Reverse Invoice(s).'); </script>")
			Exit Sub
		End If

		If gridIR.SelectedIndex < 0 Then

			Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Nothing selected.'); </script>")
			Exit Sub

		Else

			Dim dtTempTable As DataTable
			Dim row As DataRow()
			Dim InvNum As String
			Dim TransID As String
			Dim InvType As String = String.Empty
			Dim IsJointTran As String
			Dim IsMangInv As Boolean
			Dim kcount As Integer

			kcount = 0
			dtTempTable = CType(Session("dtIR"), DataTable)
			row = dtTempTable.Select("Row=" & Me.gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
			InvType = row(0).Item("TransactionInvSendBill") & ""
			InvNum = row(0).Item("Inv#") & ""
			TransID = row(0).Item("TransactionID") & ""
			IsJointTran = row(0).Item("TransactionJointInv") & ""
			IsMangInv = row(0).Item("IsManualInv")
			' A blank joint flag becomes "0", so the implicit conversion to ff_Reverse's Boolean
			' Joint parameter yields False instead of failing on an empty string.
			If IsJointTran.Trim() = "" Then
				IsJointTran = "0"
			End If
			kcount = 0

			lngRetVal = ff_Reverse(0, InvNum, TransID, IsJointTran, IsMangInv)

			' ff_Reverse returns a Boolean, and storing it in an Int32 turns True into -1 and
			' False into 0, so -1 here means the reversal committed.
			If lngRetVal = -1 Then
				fp_RetrieveInvoices(False)

				If Me.gridIR.Items.Count > 0 Then
					Me.gridIR.SelectedIndex = 0
				End If

				If Me.lnkReverse.Text.Trim() <> "Reverse" Then
					Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Selected Invoice(s) were Voided  Successfully!'); </script>")
				Else
					Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Selected Invoice(s) were Reversed Successfully!'); </script>")

				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Writes a value into a named TextBox inside one grid row. If the row has no such control,
	''' nothing is written. The value goes to Text through an implicit conversion to string.
	''' </summary>
	Private Sub fp_SetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String, ByVal value As Object)
		Dim objTextBox As TextBox

		If rowID < 7 Then
			objTextBox = CType(gridIR.Items(rowID).FindControl(controlName), TextBox)
		Else
			objTextBox = CType(gridIR.Items(rowID).FindControl(controlName), TextBox)
		End If

		If Not objTextBox Is Nothing Then
			objTextBox.Text = value
		End If

	End Sub

	''' <summary>
	''' Refuses to reverse an invoice that has payments. Otherwise it works out which transaction
	''' rows belong to the invoice, optionally archives them, and then in one database transaction
	''' deletes them and releases the time, expense and billing schedule rows linked to them. It
	''' returns True only after a commit; every early exit and every error returns False.
	''' CheckPayment is not read.
	''' </summary>
	Private Function ff_Reverse(ByVal CheckPayment As Int32, ByVal InvNum As String, ByVal TransactionID As String, ByVal Joint As Boolean, ByVal IsManualInv As Boolean) As Boolean
		' Any runtime error below jumps to ErrorHandler, which rolls back a started transaction
		' and alerts the user.
		On Error GoTo ErrorHandler

		Dim strStatement As String = String.Empty
		Dim strWhere As String = String.Empty
		Dim strSQL As String = String.Empty
		Dim rsPayments As OleDb.OleDbDataReader = Nothing
		Dim cmdSQL As OleDb.OleDbCommand = Nothing
		Dim tx As OleDb.OleDbTransaction = Nothing
		ff_Reverse = False

		strSQL = "SELECT TransactionTable.PayID FROM TRansactionTable "

		If Session.Item("gs_DataProvider").ToString.ToUpper = "SQL" Then
			' On SQL Server PayID is converted to text before it is compared with an empty string,
			' so both null and blank PayIDs count as no payment.
			strSQL = strSQL & " WHERE ((CONVERT(VARCHAR(40),TransactionTable.PayID) <> '') AND (TransactionTable.PayID Is Not Null) "
		Else
			strSQL = strSQL & " WHERE ((TransactionTable.PayID <> '') AND (TransactionTable.PayID Is Not Null) "
		End If

		strSQL = strSQL & " AND (TransactionTable.TransactionInvNum = '" & InvNum.Trim.Replace("'", "''") & "'));"

		cmdSQL = New OleDb.OleDbCommand(strSQL, CType(Session.Item("cnGlobal"), OleDb.OleDbConnection))
		rsPayments = cmdSQL.ExecuteReader

		' Finding even one paid row for this invoice number is enough to block the reversal.
		If rsPayments.Read Then

			strSQL = "Invoice #:" & InvNum.Trim & " can not be reversed until you delete the payments "
			strSQL = strSQL & "associated with this invoice."
			Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & HttpUtility.JavaScriptStringEncode(strSQL) & "'); </script>")

			rsPayments.Close()
			rsPayments = Nothing
			cmdSQL = Nothing
			Exit Function

		End If

		rsPayments.Close()
		rsPayments = Nothing

		Dim lngUsedWUD As Boolean = False
		Dim strLookWUD As String
		Dim strUsedWUD As String

		' strStatement filters the child tables by TransactionID, and strWhere selects the
		' TransactionTable rows to delete. A normal invoice uses its single transaction ID for
		' both. A joint invoice ORs together every transaction sharing its number, and deletes
		' only rows of that number without a PayID.
		If Joint = False Then

			strStatement = " (TransactionID = '{" & TransactionID.Trim & "}')"
			strWhere = " WHERE (TransactionTable.TransactionID = '{" & TransactionID.Trim & "}') "

			strLookWUD = TransactionID.Trim()
			strLookWUD = strLookWUD.Replace("{", "")
			strLookWUD = strLookWUD.Replace("}", "")

			If Session.Item("gs_DataProvider").ToString.ToUpper = "SQL" Then
				strUsedWUD = "SELECT UsedWUD FROM TransactionTable WHERE TransactionID = '{" & TransactionID.Trim & "}';"
			Else
				' Non-SQL providers need the ODBC guid escape form for the TransactionID literal.
				strUsedWUD = "SELECT UsedWUD FROM TransactionTable WHERE TransactionID = {guid {" & TransactionID.Trim & "}};"
			End If

			' An empty result leaves lngUsedWUD False; otherwise the stored flag is converted to
			' Boolean.
			strUsedWUD = gf_ExecuteQueryScalar(strUsedWUD, CType(Session.Item("cnGlobal"), OleDb.OleDbConnection))
			If Not strUsedWUD = "" Then
				lngUsedWUD = CBool(strUsedWUD)
			End If

		ElseIf Joint = True Then

			strSQL = "SELECT TransactionTable.TransactionID, UsedWUD FROM TransactionTable WHERE TransactionInvNum = '" & InvNum.Trim.Replace("'", "''") & "';"
			cmdSQL.CommandText = strSQL
			' Reuses the command created for the payment check; that earlier reader is already
			' closed, so the command can run again.
			rsPayments = cmdSQL.ExecuteReader

			While rsPayments.Read

				If Not strStatement = "" Then
					strStatement = strStatement & " OR "
				End If

				strStatement = strStatement & "(TransactionID = '{" & rsPayments.Item("TransactionID").ToString & "}')"

				' Once any transaction of the joint invoice reports UsedWUD, the flag stays True
				' for the rest of the loop. For example, flags of False, True, False end as True.
				If Not lngUsedWUD = True Then
					If Not IsDBNull(rsPayments.Item("UsedWUD")) Then
						lngUsedWUD = CBool(rsPayments.Item("UsedWUD"))
					End If
				End If

			End While

			rsPayments.Close()
			rsPayments = Nothing

			strWhere = " WHERE (TransactionTable.TransactionInvNum = '" & Replace(Trim(InvNum), "'", "''") & "' "
			strWhere = strWhere & " AND (TransactionTable.PayID is Null))"

		End If

		' When voiding is enabled, a selected row that is not yet void is first copied to
		' TransactionArchive, and a failed copy aborts with False. A row that is already void
		' stops here with nothing deleted.
		Dim blnVoidInvoices As Boolean = CBool(gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "FRMINVREV_VOIDINVOICES", "0", False, ""))
		If blnVoidInvoices Then
			Dim chkVoid As CheckBox = CType(gridIR.SelectedItem.FindControl("chkIsVoid"), CheckBox)
			If chkVoid.Checked = False Then
				If Not ff_CopyInvoice(strWhere) Then
					Exit Function
				End If
			Else
				Exit Function
			End If

		End If

		' The deletes and updates below run in one transaction, so a failure midway leaves the
		' invoice as it was. The setting is read first, as a command outside the transaction
		' cannot run while it is pending.
		Dim blnReverseWUD As Boolean = CBool(gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "FRMINVREV_REVERSE_WUD", "0", False, "")) <> "0"
		tx = CType(Session.Item("cnGlobal"), OleDb.OleDbConnection).BeginTransaction()
		cmdSQL.Transaction = tx

		strSQL = "DELETE FROM TransactionTable "
		strSQL = strSQL & strWhere & ";"

		' For a void row the table name is swapped in both the DELETE and its WHERE clause, so the
		' archived copy is removed. Time, expense and billing schedule rows are left as they are.
		If CType(Me.gridIR.SelectedItem.FindControl("chkIsVoid"), CheckBox).Checked Then
			strSQL = strSQL.Replace("TransactionTable", "TransactionArchive")
			cmdSQL.CommandText = strSQL
			cmdSQL.ExecuteNonQuery()

			If IsManualInv Then
				strSQL = "DELETE FROM ManInvDetail  WHERE " & strStatement & ";"
				cmdSQL.CommandText = strSQL
				cmdSQL.ExecuteNonQuery()
			End If
		Else

			cmdSQL.CommandText = strSQL
			cmdSQL.ExecuteNonQuery()

			If IsManualInv Then
				strSQL = "DELETE FROM ManInvDetail  WHERE " & strStatement & ";"
				cmdSQL.CommandText = strSQL
				cmdSQL.ExecuteNonQuery()
			End If

			' Detaches billing schedule lines from the reversed transactions and clears their
			' status, so they can be billed again.
			strSQL = "UPDATE BillingScheduleDetail "
			strSQL = strSQL & " SET TransactionID = Null, BSDStatus = Null "
			strSQL = strSQL & " WHERE (" & strStatement & ");"
			cmdSQL.CommandText = strSQL
			cmdSQL.ExecuteNonQuery()

			' Marks linked expense entries as unbilled ('N') and unlinks them from the
			' transaction.
			strSQL = "UPDATE ExpenseLog "
			strSQL = strSQL & " SET ELBilled = 'N', TransactionID = Null "
			strSQL = strSQL & " WHERE (" & strStatement & ");"
			cmdSQL.CommandText = strSQL
			cmdSQL.ExecuteNonQuery()

			strSQL = "UPDATE TimeEntry "
			strSQL = strSQL & " SET TEBillStatus = 'N', TransactionID = NULL "

			' With the reverse-WUD setting on, time entries are set to WUD=1 only if none of the
			' invoice's transactions had UsedWUD set.
			If blnReverseWUD Then
				If lngUsedWUD = False Then
					strSQL = strSQL & ",WUD=1 "
				End If
			End If
			strSQL = strSQL & " WHERE (" & strStatement & ");"
			cmdSQL.CommandText = strSQL
			cmdSQL.ExecuteNonQuery()

		End If

		' Journal entries linked to the invoice are relabelled, so invoice "1001" becomes
		' "REV-1001" and the number can be reused.
		strSQL = "UPDATE ProjectJournal Set LinkID='REV-" & InvNum.Trim.Replace("'", "''") & "' WHERE LinkID='" & InvNum.Replace("'", "''") & "'"
		cmdSQL.CommandText = strSQL
		cmdSQL.ExecuteNonQuery()
		tx.Commit()

		Dim lstring As String
		' Braces are stripped from the stored last number before a case-insensitive comparison. A
		' match means the reversed invoice was the most recently issued one, and the stored number
		' is passed to gf_AutoIncrement.
		lstring = Replace(Replace(Session.Item("LastInvNum").ToString(), "{", ""), "}", "")
		If lstring.ToUpper() = InvNum.ToUpper() Then
			gf_AutoIncrement(Session, Session.Item("LastInvNum"), "LastInvNum", True, "INV")
		End If

		ff_Reverse = True

		cmdSQL = Nothing

		Exit Function

' Resume Next keeps the cleanup running even if closing the reader or rolling back fails. The
' return value is still the False set at entry.
ErrorHandler:
		On Error Resume Next
		If Not rsPayments Is Nothing AndAlso rsPayments.IsClosed = False Then
			rsPayments.Close()
		End If
		If Not tx Is Nothing Then tx.Rollback()
		Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & HttpUtility.JavaScriptStringEncode("Invoice #:" & InvNum.Trim & " could not be reversed.") & "'); </script>")

		Exit Function

	End Function


	''' <summary>
	''' Copies the TransactionTable rows matched by ls_filter into TransactionArchive. INSERT with
	''' SELECT * and no column list needs both tables to have the same columns in the same order.
	''' Any exception yields False. It runs on the shared connection before the reversal's
	''' transaction begins.
	''' </summary>
	Private Function ff_CopyInvoice(ByVal ls_filter As String) As Boolean
		Dim strSQL As String
		Dim cn As OleDb.OleDbConnection
		Try
			strSQL = "Insert into TransactionArchive  SELECT * FROM TransactionTable " & ls_filter & ";"
			cn = Session("cnGlobal")
			gf_ExecuteQuery(cn, strSQL)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Posts the selected invoice. A numbered invoice gets the send/bill flag 'B'; for a joint
	''' invoice this covers all of its unpaid rows. A draft, whose number starts with "&lt;",
	''' instead receives the next real invoice number and is cleared as a draft. Afterwards the grid
	''' is reloaded and recoloured.
	''' </summary>
	Private Sub fp_MarkPrinted()
		Dim strStatement As String = String.Empty
		Dim InvNum As String = String.Empty

		If gridIR.SelectedIndex < 0 Then

			Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Nothing selected.'); </script>")
			Exit Sub

		Else

			Dim dtTempTable As DataTable
			Dim row As DataRow()
			Dim blnMarkedPrinted As Boolean = False

			dtTempTable = CType(Session.Item("dtIR"), DataTable)
			row = dtTempTable.Select("Row=" & Me.gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
			Dim InvType As String = row(0).Item("TransactionInvSendBill") & ""
			InvNum = row(0).Item("Inv#") & ""
			Dim TransID As String = row(0).Item("TransactionID") & ""
			' A blank joint value counts as not joint; otherwise the stored value is converted
			' with CBool.
			Dim IsJointTran As Boolean = (row(0).Item("TransactionJointInv") & "") <> "" AndAlso CBool(row(0).Item("TransactionJointInv"))
			Dim IsDraft As Boolean
			If InvNum.Substring(0, 1) = "<" Then
				IsDraft = True
			Else
				IsDraft = False
			End If
			If Not IsDraft Then
				If Not IsJointTran Then

					strStatement = " WHERE (TransactionTable.TransactionID = '{" & TransID & "}') "

				ElseIf IsJointTran = True Then

					strStatement = " WHERE (TransactionTable.TransactionInvNum = '" & InvNum.Trim.Replace("'", "''") & "' "
					' Both null and empty PayIDs count as unpaid, so every unpaid row of a joint
					' invoice is marked.
					strStatement = strStatement & " AND (TransactionTable.PayID is Null or TransactionTable.PayID =''))"

				End If
				Dim strSQL As String = "UPDATE TransactionTable "
				strSQL = strSQL & "SET TransactionTable.TransactionInvSendBillFlag = 'B' "
				strSQL = strSQL & strStatement & ";"
				blnMarkedPrinted = True
				Dim cn As OleDb.OleDbConnection = Session.Item("cnGlobal")
				gf_ExecuteQuery(cn, strSQL)
			Else

				Dim newInvNo As String = ff_funGetNextInvNo()
				' Braces are stripped from the generated number before it is stored, matching the
				' brace-free numbers compared elsewhere.
				newInvNo = Replace(Replace(newInvNo, "{", ""), "}", "")
				Dim strSQL As String = "UPDATE TransactionTable SET TransactionInvNum = '" & newInvNo & "', IsDraft = 0 WHERE "
				strSQL = strSQL & "TransactionInvNum = '" & InvNum.Replace("'", "''") & "';"
				Dim cn As OleDb.OleDbConnection = CType(Session.Item("cnGlobal"), OleDb.OleDbConnection)
				gf_ExecuteQuery(cn, strSQL)

			End If

			' Only the non-draft path sets blnMarkedPrinted, so giving a draft its number shows no
			' message.
			If blnMarkedPrinted = True Then
				Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Selected Invoice(s) were successfully Posted!'); </script>")
			End If

			fp_RetrieveInvoices(False)
			fp_ApplyColorCode()
		End If

	End Sub

	''' <summary>
	''' Copies the selected invoice's details into IR_ session keys for the other actions on the
	''' page. Posting, number update and late-fee controls are disabled for a void invoice. When the
	''' invoice has no report file of its own, one is chosen from settings. Resume Next skips any
	''' failing step, so some keys may keep earlier values.
	''' </summary>
	Private Sub fp_FloodSessionVariables()
		On Error Resume Next

		Dim tmpTable As DataTable
		Dim row As DataRow()
		Dim blnIsVoidInv As Boolean

		tmpTable = CType(Session.Item("dtIR"), DataTable)
		row = tmpTable.Select("Row=" & Me.gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
		blnIsVoidInv = row(0).Item("IsVoid")
		Session.Item("IsVoidInv") = blnIsVoidInv
		If blnIsVoidInv = True Then
			Me.cmdUpdateInvNo.Enabled = False
			Me.lnkUpdateInvNo.Enabled = False
			Me.cmdMarkPrinted.Enabled = False
			Me.lnkMarkPrinted.Enabled = False
			Me.lnkCalLateFee.Enabled = False
			Me.chkLateFee.Enabled = False
		Else
			Me.cmdUpdateInvNo.Enabled = True
			Me.lnkUpdateInvNo.Enabled = True
			Me.cmdMarkPrinted.Enabled = True
			Me.lnkMarkPrinted.Enabled = True
			Me.lnkCalLateFee.Enabled = True
			Me.chkLateFee.Enabled = True
		End If
		Session.Item("IR_ContractType") = row(0).Item("ProjectConType")
		Session.Item("IR_InvNum") = row(0).Item("Inv#")
		Session.Item("IR_TransID") = row(0).Item("TransactionID")
		Session.Item("IR_IsJointInv") = (row(0).Item("TransactionJointInv") & "") <> "" AndAlso CBool(row(0).Item("TransactionJointInv"))
		Session.Item("IR_IsManualInv") = CBool(row(0).Item("IsManualInv"))
		Session.Item("IR_ProjectInvoiceType") = row(0).Item("InvType") & ""
		Session.Item("IR_ProjectInvoiceFile") = row(0).Item("InvFile") & ""

		tmpTable.Dispose()
		row = Nothing

		' The report setting is picked with manual invoices first, then joint ones, then by
		' contract type. An unlisted contract type, or an empty one, leaves the file blank.
		If Session.Item("IR_ProjectInvoiceFile") = "" Then
			If Not Session.Item("IR_ContractType") = "" Then
				Session.Item("IR_ProjectInvoiceType") = "Custom"
				If Session.Item("IR_IsManualInv") = True Then
					Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_MANUALINV", "", False, "") & ""
				ElseIf Session.Item("IR_IsJointInv") = True Then
					Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_JOINTINV", "", False, "") & ""
				Else
					Select Case Session.Item("IR_ContractType")
						Case "Fixed", "Recurring With Cap", "Recurring + Expense"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_FIXEDINV", "", False, "") & ""
						Case "Hourly"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_HOURLYINV", "", False, "") & ""
						Case "Hourly Not to Exceed"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_HNTEINV", "", False, "") & ""
						Case "Marketing"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_MARKETINGINV", "", False, "") & ""
						Case "Overhead"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_OVERHEADINV", "", False, "") & ""
						Case "Percentage"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_PERCENTAGEINV", "", False, "") & ""
						Case "Recurring"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_RECURRINGINV", "", False, "") & ""
						' Retainer contracts use the MODULE_REPORTS_RNTEINV setting.
						Case "Retainer"
							Session.Item("IR_ProjectInvoiceFile") = gf_GetSettings(CType(Session.Item("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_RNTEINV", "", False, "") & ""
					End Select
				End If
			End If
		End If
	End Sub

End Class
