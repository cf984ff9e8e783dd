' Loads invoice balances, previous payments, retainer totals and lookup lists for a payment
' screen, all through one OleDb connection that the constructor opens and keeps open until Close.
' ViewBy chooses which inherited query builder supplies the SQL, and CurrentPage and PageSize pick
' the page to fetch, so set them before calling the retrieve methods. RetrievePaymentDetails and
' RetrievePreviousPayment clear and refill two DataTables whose columns the constructor builds
' once, so each call changes a table the caller may already hold. Scalar lookups share one
' OleDbCommand and reset its text afterwards. Many methods swallow errors and fall back to 0,
' Nothing or an earlier value.
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports WebSuite.BQENUMS.DL_Constants
Imports WebSuite.BQENUMS
Imports WebSuite.DORVEDOR_Security
Namespace BQENUMS
	Public Class BL_Payments
		Inherits BL_Payments_Queries


#Region " Module Level Declarations "

		''' <summary>
		''' Retainer totals cached by the Get... helpers; each available value is paid minus applied
		''' and is worked out again on every property read.
		''' </summary>
		Private m_ClientRetainerAvailable, m_ProjectRetainerAvailable As Double
		Private m_ProjectRetainerPaid, m_ClientRetainerPaid, m_ProjectRetainerApplied, m_ClientRetainerApplied As Double
		''' <summary>
		''' Reused result tables: columns are defined once in the constructor, and the retrieve
		''' methods clear and refill the same instances they return.
		''' </summary>
		Private Dt_PrevPaymentTable As DataTable
		Private DT_PaymentTable As DataTable
		Private m_HidePaidInvoices As Boolean = True
		''' <summary>
		''' Running sum of the balances of the invoice rows kept by the latest
		''' RetrievePaymentDetails call.
		''' </summary>
		Private fdbl_NetBal As Double
		''' <summary>
		''' Per-row string buffers, resized to the fetched row count on each call and indexed by
		''' fi_TotRows, the count of kept rows, not by the source row index.
		''' </summary>
		Private fs_ProjectID(), fs_InvNum(), fs_Date(), fs_BillAmt(), fs_NetBillAmt(), fs_Paid(), fs_Bal(), _
		fs_AmtApplied(), fs_LateFeeCalc(), fs_Foreign(), fs_CurMult(), fs_Row() As String
		''' <summary>
		''' fi_TotRows counts the invoice rows actually added to DT_PaymentTable in the current
		''' call.
		''' </summary>
		Private fi_TotRows, fi_AddNew As Short
		''' <summary>
		''' The single connection every query in this class uses; the constructor opens it.
		''' </summary>
		Private m_OledbConnection As New OleDb.OleDbConnection
		''' <summary>
		''' Shared command for scalar and reader queries; each user sets CommandText and resets it
		''' to Nothing in its Finally block.
		''' </summary>
		Private m_OledbCommand As OleDb.OleDbCommand
		''' <summary>
		''' Set by RetrievePaymentDetails to the sum of kept balances, with anything within 0.01 of
		''' zero forced to 0.
		''' </summary>
		Private m_NetBalance As Double = 0
		Private m_CurrentPage As Short = 0
		''' <summary>
		''' Defaults to 100; the MaximumRecords setter turns 0 into 1000.
		''' </summary>
		Private m_MaxRecord As Integer = 100
		Private m_PageSize As Integer = 100
		Private _obj_DL_ProjCtrl As BQWebSuite_ProjectControl.DL_ProjectControl
#End Region

#Region " Properties "

		''' <summary>
		''' Runs a scalar query on each read. An empty result or DBNull gives an empty string. If
		''' the query throws, m_ProjectClientID keeps and returns its earlier value.
		''' </summary>
		Public Overloads ReadOnly Property GetProjectClient() As String
			Get
				RetrieveProjectClient()
				Return m_ProjectClientID
			End Get
		End Property
		''' <summary>
		''' Assigns m_ProjectID before the query is generated, so the given project also stays in
		''' place for later calls. Returns Nothing on error.
		''' </summary>
		Public Overloads ReadOnly Property GetProjectClient(ByVal ProjID As String) As DataTable
			Get
				Return RetrieveProjectClient(ProjID)
			End Get
		End Property
		''' <summary>
		''' Each read runs two scalar queries, paid and applied, and returns the difference: paid
		''' 500 and applied 320 give 180.
		''' </summary>
		Public ReadOnly Property ClientRetainerAvailable() As Double
			Get
				GetClientRetainerAvailable()
				Return m_ClientRetainerAvailable
			End Get
		End Property
		Public ReadOnly Property ProjectRetainerAvailable() As Double
			Get
				GetProjectRetainerAvailable()
				Return m_ProjectRetainerAvailable
			End Get
		End Property
		''' <summary>
		''' Each read runs one scalar query; a null or DBNull result yields 0.
		''' </summary>
		Public ReadOnly Property ProjectRetainerPaid() As Double
			Get
				GetProjectRetainerPaid()
				Return m_ProjectRetainerPaid
			End Get
		End Property

		Public ReadOnly Property ClientRetainerPaid() As Double
			Get
				GetClientRetainerPaid()
				Return m_ClientRetainerPaid
			End Get
		End Property
		Public ReadOnly Property ProjectRetainerApplied() As Double
			Get
				GetProjectRetainerApplied()
				Return m_ProjectRetainerApplied
			End Get
		End Property
		Public ReadOnly Property ClientRetainerApplied() As Double
			Get
				GetClientRetainerApplied()
				Return m_ClientRetainerApplied
			End Get
		End Property
		Public Property NetBalance() As Double
			Set(ByVal Value As Double)
				m_NetBalance = Value
			End Set
			Get
				Return m_NetBalance
			End Get
		End Property
		Public Property ViewBy() As DORVEDOR_ViewBY
			Set(ByVal Value As DORVEDOR_ViewBY)
				m_ViewBy = Value
			End Set
			Get
				Return m_ViewBy
			End Get
		End Property
		''' <summary>
		''' A value of 0 is stored as 1000, so it never means "no records". All other values,
		''' negatives included, are stored as given.
		''' </summary>
		Public Property MaximumRecords() As Integer
			Set(ByVal Value As Integer)
				If Value = 0 Then
					Value = 1000
				End If
				m_MaxRecord = Value
			End Set
			Get
				Return m_MaxRecord
			End Get
		End Property
		''' <summary>
		''' Stored in a Short, so a value outside the Short range throws an overflow when set.
		''' </summary>
		Public Property CurrentPage() As Integer
			Set(ByVal Value As Integer)
				m_CurrentPage = Value
			End Set
			Get
				Return m_CurrentPage
			End Get
		End Property
		''' <summary>
		''' Passed to GetDataTable through CShort, so it must fit in a Short.
		''' </summary>
		Public Property PageSize() As Integer
			Set(ByVal Value As Integer)
				m_PageSize = Value
			End Set
			Get
				Return m_PageSize
			End Get
		End Property
		''' <summary>
		''' When True (the default), RetrievePaymentDetails leaves out invoices whose balance is
		''' within 0.01 of zero.
		''' </summary>
		Public Property HidePaidInvoices() As Boolean
			Set(ByVal Value As Boolean)
				m_HidePaidInvoices = Value
			End Set
			Get
				Return m_HidePaidInvoices
			End Get
		End Property
		Public Property SkipEmployeeControl() As Boolean
			Set(ByVal value As Boolean)
				m_SkipEmployeeControl = value
			End Set
			Get

			End Get
		End Property

#End Region

#Region " Constructor "
		''' <summary>
		''' The connection string is applied only if none is set yet; then the connection opens and
		''' the command is bound. Both table structures are built here, so later Clear calls always
		''' find a table.
		''' </summary>
		Sub New(ByVal ConnectionString As String)
			Try
				' The connection is opened here and stays open for the life of the object. Any
				' failure in the constructor is passed on to the caller.
				If m_OledbConnection.ConnectionString = String.Empty Then
					m_OledbConnection.ConnectionString = ConnectionString
				End If
				If m_OledbConnection.State = ConnectionState.Closed Then
					m_OledbConnection.Open()
				End If
				If m_OledbCommand Is Nothing Then
					m_OledbCommand = New OleDb.OleDbCommand
				End If
				m_OledbCommand.CommandType = CommandType.Text
				m_OledbCommand.Connection = m_OledbConnection
				_obj_DL_ProjCtrl = New BQWebSuite_ProjectControl.DL_ProjectControl
				GeneratePaymentTableStructure()
				GeneratePreviousPaymentTableStructure()
			Catch ex As Exception
				Throw

			End Try
		End Sub

		''' <summary>
		''' Closes the connection opened in the constructor, once the page is done with this instance.
		''' </summary>
		Public Sub Close()
			m_OledbConnection.Close()
		End Sub
#End Region

#Region " Private Methods "

		''' <summary>
		''' If the query throws, m_ProjectClientID is left unchanged rather than cleared.
		''' </summary>
		Private Sub RetrieveProjectClient()
			Try
				m_OledbCommand.CommandText() = GenerateQuery_GetProjectClient()
				Dim obj As Object = m_OledbCommand.ExecuteScalar
				If obj Is Nothing Or IsDBNull(obj) Then
					m_ProjectClientID = String.Empty
				Else
					m_ProjectClientID = CStr(obj)
				End If
			Catch ex As Exception
				'
			Finally
				If Not m_OledbCommand Is Nothing Then
					m_OledbCommand.CommandText() = Nothing
				End If
			End Try
		End Sub
		''' <summary>
		''' A DataAdapter filling on a connection that is already open leaves it open, so the shared
		''' connection stays usable after this call.
		''' </summary>
		Private Function RetrieveProjectClient(ByVal ProjId As String) As DataTable
			Dim Dt As New DataTable
			Dim Da As OleDb.OleDbDataAdapter = Nothing
			Try
				m_ProjectID = ProjId
				Da = New OleDb.OleDbDataAdapter(GenerateQuery_GetProjectClient, m_OledbConnection)
				Da.Fill(Dt)
				Return Dt
			Catch ex As Exception
				Return Nothing
			End Try
		End Function
		''' <summary>
		''' If either helper's query throws, its field keeps its earlier value, and that stale value
		''' goes into the subtraction.
		''' </summary>
		Private Sub GetClientRetainerAvailable()
			GetClientRetainerPaid()
			GetClientRetainerApplied()
			m_ClientRetainerAvailable = m_ClientRetainerPaid - m_ClientRetainerApplied
		End Sub
		Private Sub GetProjectRetainerAvailable()
			GetProjectRetainerPaid()
			GetProjectRetainerApplied()
			m_ProjectRetainerAvailable = m_ProjectRetainerPaid - m_ProjectRetainerApplied
		End Sub
		''' <summary>
		''' The empty Catch leaves m_ClientRetainerPaid at its earlier value. Only a null or DBNull
		''' result resets it to 0.
		''' </summary>
		Private Sub GetClientRetainerPaid()
			Dim sql As String
			Try
				m_OledbCommand.CommandText = GenerateQuery_GetClientRetainerPaid()
				Dim obj As Object = m_OledbCommand.ExecuteScalar()
				If obj Is Nothing Or IsDBNull(obj) Then
					m_ClientRetainerPaid = 0
				Else
					m_ClientRetainerPaid = CDbl(obj)
				End If
			Catch ex As Exception

			Finally
				m_OledbCommand.CommandText = Nothing
			End Try
		End Sub
		Private Sub GetClientRetainerApplied()
			Dim sql As String
			Try
				m_OledbCommand.CommandText = GenerateQuery_GetClientRetainerApplied()
				Dim obj As Object = m_OledbCommand.ExecuteScalar()
				If obj Is Nothing Or IsDBNull(obj) Then
					m_ClientRetainerApplied = 0
				Else
					m_ClientRetainerApplied = CDbl(obj)
				End If
			Catch ex As Exception

			Finally
				m_OledbCommand.CommandText = Nothing
			End Try
		End Sub
		Private Sub GetProjectRetainerPaid()
			Dim sql As String
			Try
				m_OledbCommand.CommandText = GenerateQuery_GetProjectRetainerPaid()
				Dim obj As Object = m_OledbCommand.ExecuteScalar()
				If obj Is Nothing Or IsDBNull(obj) Then
					m_ProjectRetainerPaid = 0
				Else
					m_ProjectRetainerPaid = CDbl(obj)
				End If
			Catch ex As Exception

			Finally
				m_OledbCommand.CommandText = Nothing
			End Try
		End Sub

		Private Sub GetProjectRetainerApplied()
			Dim sql As String
			Try
				m_OledbCommand.CommandText = GenerateQuery_GetProjectRetainerApplied()
				Dim obj As Object = m_OledbCommand.ExecuteScalar()
				If obj Is Nothing Or IsDBNull(obj) Then
					m_ProjectRetainerApplied = 0
				Else
					m_ProjectRetainerApplied = CDbl(obj)
				End If
			Catch ex As Exception

			Finally
				m_OledbCommand.CommandText = Nothing
			End Try
		End Sub

		''' <summary>
		''' PaymentID is a Double column, but RetrievePreviousPayment fills it with a 1-based row
		''' position.
		''' </summary>
		Private Sub GeneratePreviousPaymentTableStructure()
			Try

				Dt_PrevPaymentTable = New DataTable
				With Dt_PrevPaymentTable.Columns
					'The Checkbox header column is displayed from 1st column onwards if a null header column is not added
					.Add("")
					.Add("TransactionInvNum", System.Type.GetType("System.String"))
					.Add("PayID", System.Type.GetType("System.Guid"))
					.Add("ClientID", System.Type.GetType("System.String"))
					.Add("PayDate", System.Type.GetType("System.DateTime"))
					.Add("PayAmt", System.Type.GetType("System.Double"))
					.Add("TransactionPayAmtApplied", System.Type.GetType("System.Double"))
					.Add("PaymentID", System.Type.GetType("System.Double"))
					.Add("PayRef", System.Type.GetType("System.String"))
					.Add("PayMethod", System.Type.GetType("System.String"))
					.Add("PayMemo", System.Type.GetType("System.String"))
					.Add("PayRetainer", System.Type.GetType("System.Double"))
				End With
			Catch
				'
			End Try
		End Sub

		''' <summary>
		''' The blank names are given default names such as Column1 by the DataColumnCollection, so
		''' the three leading columns stay distinct.
		''' </summary>
		Private Sub GeneratePaymentTableStructure()
			DT_PaymentTable = New DataTable
			Try
				With DT_PaymentTable.Columns
					'The Checkbox header column is displayed from 1st column onwards if a null header column is not added
					.Add("")
					.Add("")
					.Add("")
					.Add("ProjectID", System.Type.GetType("System.String"))
					.Add("InvNum", System.Type.GetType("System.String"))
					.Add("InvDate", System.Type.GetType("System.String"))
					.Add("NetBill", System.Type.GetType("System.Double"))
					.Add("Paid", System.Type.GetType("System.Double"))
					.Add("Bal", System.Type.GetType("System.Double"))
					.Add("LateFee", System.Type.GetType("System.Double"))
					.Add("Foreign", System.Type.GetType("System.Double"))
				End With
				With DT_PaymentTable
					' Defaults give a new row empty text or 0 where no value is set, instead of
					' DBNull.
					.Columns("ProjectID").DefaultValue = ""
					.Columns("InvNum").DefaultValue = ""
					.Columns("NetBill").DefaultValue = 0
					.Columns("Paid").DefaultValue = 0
					.Columns("Bal").DefaultValue = 0
					.Columns("LateFee").DefaultValue = 0
					.Columns("Foreign").DefaultValue = 0
				End With
			Catch ex As Exception
			End Try
		End Sub
		'paymentreceipt.aspx.vb paymentcodeweb.aspx.vb

		Public Function RetrievePaymentDetails() As DataTable
			Dim s_InvoiceBy, s_String_Check As String
			s_InvoiceBy = String.Empty
			s_String_Check = String.Empty
			Dim ds As New DataSet
			Dim Dt_Payment As New DataTable
			Dim Da As OleDb.OleDbDataAdapter = Nothing
			Dim i_Cur_Rows As Integer
			Dim i_Total_Rows, i_Loop_cti As Short
			Dim _DR_NewRow As DataRow

			Try
				fdbl_NetBal = 0
				i_Total_Rows = 0
				s_String_Check = ""

				' If ViewBy matches none of the three cases, s_InvoiceBy stays empty and that
				' empty query goes to GetDataTable.
				If m_ViewBy = DORVEDOR_ViewBY.Client Then
					s_InvoiceBy = GenerateQuery_InvoicesByClient()
				ElseIf m_ViewBy = DORVEDOR_ViewBY.Project Then
					s_InvoiceBy = GenerateQuery_InvoicesByProject()
				ElseIf m_ViewBy = DORVEDOR_ViewBY.Invoice Then
					s_InvoiceBy = GenerateQuery_InvoicesByInvoiceNo()
				End If

				' Fetches only the current page, so i_Total_Rows and the net balance cover just
				' that page.
				Dt_Payment = _obj_DL_ProjCtrl.GetDataTable(m_OledbConnection, s_InvoiceBy, m_CurrentPage, CShort(m_PageSize), True)
				With Dt_Payment
					If .Rows.Count > 0 Then
						i_Total_Rows = i_Total_Rows + Dt_Payment.Rows.Count
					End If
				End With

				' ReDim takes an upper bound, so each buffer gets one slot more than the row
				' count; the arrays are fresh on each call.
				ReDim fs_ProjectID(i_Total_Rows), fs_InvNum(i_Total_Rows), fs_Date(i_Total_Rows), fs_BillAmt(i_Total_Rows), fs_NetBillAmt(i_Total_Rows)
				ReDim fs_Paid(i_Total_Rows), fs_Bal(i_Total_Rows), fs_AmtApplied(i_Total_Rows), fs_LateFeeCalc(i_Total_Rows), fs_Row(i_Total_Rows)
				ReDim fs_Foreign(i_Total_Rows), fs_CurMult(i_Total_Rows)
				fi_TotRows = 0

				DT_PaymentTable.Clear()

				' Values are written at index fi_TotRows before the skip tests. A skipped row
				' leaves fi_TotRows unchanged, so the next row overwrites that slot.
				For i_Cur_Rows = 0 To Dt_Payment.Rows.Count - 1
					With Dt_Payment.Rows(i_Cur_Rows)
						fs_BillAmt(fi_TotRows) = .Item("NetBill") & ""
						If fs_BillAmt(fi_TotRows) = "" Then
							fs_BillAmt(fi_TotRows) = "0"
						End If
						fs_Paid(fi_TotRows) = .Item("Paid") & ""
						If fs_Paid(fi_TotRows) = "" Then
							fs_Paid(fi_TotRows) = "0"
						End If
						' Balance is NetBill minus Paid: 1200 - 450 = 750. Foreign is balance
						' times Multiplier: 750 * 1.1 = 825. An empty Multiplier makes CDbl throw,
						' and the outer Catch then returns Nothing.
						fs_Bal(fi_TotRows) = CDbl(fs_BillAmt(fi_TotRows)) - CDbl(fs_Paid(fi_TotRows))
						fs_InvNum(fi_TotRows) = .Item("InvNum") & ""
						fs_CurMult(fi_TotRows) = .Item("Multiplier") & ""
						fs_Foreign(fi_TotRows) = CDbl(fs_Bal(fi_TotRows)) * CDbl(fs_CurMult(fi_TotRows))

						' Rows whose invoice number is "0" are skipped whatever HidePaidInvoices
						' says.
						If fs_InvNum(fi_TotRows) = "0" Then
							Continue For
						End If
						If m_HidePaidInvoices = True Then
							' Abs is never negative, so this tests |balance| <= 0.01: balances of
							' 0.005 or -0.01 are hidden, 0.02 is kept.
							If (System.Math.Abs(CDbl(fs_Bal(fi_TotRows))) >= 0 And System.Math.Abs(CDbl(fs_Bal(fi_TotRows))) <= 0.01) Then
								Continue For
							Else
								If fs_InvNum(fi_TotRows) = "0" Then
									Continue For
								End If
							End If
						End If
						fs_ProjectID(fi_TotRows) = .Item("ProjectID") & ""
						fs_Date(fi_TotRows) = .Item("InvDate") & ""
						fs_NetBillAmt(fi_TotRows) = .Item("NetBill") & ""
						If fs_NetBillAmt(fi_TotRows) = "" Then
							fs_NetBillAmt(fi_TotRows) = "0"
						End If
						If fs_Paid(fi_TotRows) = "" Then
							fs_Paid(fi_TotRows) = "0"
						End If
						fs_LateFeeCalc(fi_TotRows) = .Item("LateFeeAmt") & ""
						If fs_LateFeeCalc(fi_TotRows) = "" Then
							fs_LateFeeCalc(fi_TotRows) = "0"
						End If
						fs_AmtApplied(fi_TotRows) = "0" 'Stores amount applied in the Datalist

						fs_Row(fi_TotRows) = fi_TotRows

						' Only kept rows add to the net: balances 750 and -20 give 730.
						fdbl_NetBal += CDbl(fs_Bal(fi_TotRows))

						_DR_NewRow = DT_PaymentTable.NewRow
						With _DR_NewRow
							.Item("ProjectID") = fs_ProjectID(fi_TotRows)
							.Item("InvNum") = fs_InvNum(fi_TotRows)
							.Item("InvDate") = fs_Date(fi_TotRows)
							.Item("NetBill") = fs_NetBillAmt(fi_TotRows)
							.Item("Paid") = fs_Paid(fi_TotRows)
							.Item("Bal") = fs_Bal(fi_TotRows)
							.Item("Foreign") = fs_Foreign(fi_TotRows)
							.Item("LateFee") = fs_LateFeeCalc(fi_TotRows)
						End With


						DT_PaymentTable.Rows.Add(_DR_NewRow)

						fi_TotRows = fi_TotRows + 1
					End With

				Next

				' Turns small floating remainders from the summing into exactly 0.
				If (System.Math.Abs(CDbl(fdbl_NetBal)) >= 0 And System.Math.Abs(CDbl(fdbl_NetBal)) <= 0.01) Then
					fdbl_NetBal = 0
				End If

				m_NetBalance = fdbl_NetBal
				Try
					' Retainer reads sit in their own Try so a failure still returns the invoice
					' table. In Invoice view neither retainer field is refreshed; Client view sets
					' the project retainer to 0.
					If (m_ViewBy = DORVEDOR_ViewBY.Project) Then
						m_ClientRetainerAvailable = ClientRetainerAvailable
						m_ProjectRetainerAvailable = ProjectRetainerAvailable
					ElseIf m_ViewBy = DORVEDOR_ViewBY.Client Then
						m_ClientRetainerAvailable = ClientRetainerAvailable
						m_ProjectRetainerAvailable = 0
					End If
				Catch ex As Exception
					'Because if this fails, we can still go on and do our thing.
				End Try
				' Returns the shared table, which the next call clears and refills.
				Return DT_PaymentTable
			Catch ex As Exception
				' Any fetch or conversion failure returns Nothing, and DT_PaymentTable may be left
				' partly filled.
				Return Nothing
			Finally
				If Not ds Is Nothing Then
					ds.Dispose()
				End If
				If Not Da Is Nothing Then
					Da.Dispose()
				End If
				_DR_NewRow = Nothing
			End Try
		End Function

		'paymentreceipt.aspx.vb

		Function RetrievePreviousPayment() As DataTable
			Dim Ds_Payments As New DataSet
			Dim Dt_Payments As New DataTable
			Dim i_currentrow As Integer

			' Any view other than Client or Project uses the invoice-number query. The fetch is
			' outside the Try, so its errors reach the caller.
			If m_ViewBy = DORVEDOR_ViewBY.Client Then
				Dt_Payments = _obj_DL_ProjCtrl.GetDataTable(m_OledbConnection, GenerateQuery_PreviousPaymentByClientID(), m_CurrentPage, CShort(m_PageSize), True)
			ElseIf m_ViewBy = DORVEDOR_ViewBY.Project Then
				Dt_Payments = _obj_DL_ProjCtrl.GetDataTable(m_OledbConnection, GenerateQuery_PreviousPaymentByProjectID(), m_CurrentPage, CShort(m_PageSize), True)
			Else
				Dt_Payments = _obj_DL_ProjCtrl.GetDataTable(m_OledbConnection, GenerateQuery_PreviousPaymentByInvoiceNo(), m_CurrentPage, CShort(m_PageSize), True)
			End If
			' Cleared after the fetch, so a failed fetch leaves the earlier rows in place.
			Dt_PrevPaymentTable.Clear()
			Try
				With Dt_Payments
					For i_currentrow = 0 To .Rows.Count - 1
						Dim dr_newrow As DataRow
						dr_newrow = Dt_PrevPaymentTable.NewRow
						' The 1-based position within this page, not a stored key.
						dr_newrow("PaymentID") = i_currentrow + 1
						dr_newrow("ClientID") = .Rows(i_currentrow).Item("ClientID") & ""
						dr_newrow("PayID") = .Rows(i_currentrow).Item("PayID")
						dr_newrow("PayDate") = .Rows(i_currentrow).Item("PayDate") & ""
						If m_ViewBy = DORVEDOR_ViewBY.Client Or m_ViewBy = DORVEDOR_ViewBY.Invoice Then
							dr_newrow("PayAmt") = .Rows(i_currentrow).Item("PayAmt")
						Else
							'if within project: show only the transaction amount applied. No payment should be half applied (in case of project view) unless different pages have different items selected while being paid
							dr_newrow("PayAmt") = .Rows(i_currentrow).Item("TransactionPayAmtApplied")
						End If
						dr_newrow("PayRef") = .Rows(i_currentrow).Item("PayRef") & ""
						dr_newrow("PayMethod") = .Rows(i_currentrow).Item("PayMethod") & ""
						dr_newrow("PayMemo") = .Rows(i_currentrow).Item("PayMemo") & ""

						dr_newrow("TransactionInvNum") = .Rows(i_currentrow).Item("TransactionInvNum") & ""
						dr_newrow("TransactionPayAmtApplied") = .Rows(i_currentrow).Item("TransactionPayAmtApplied")
						' A DBNull PayRetainer leaves the column DBNull in the new row.
						If Not IsDBNull(.Rows(i_currentrow).Item("PayRetainer")) Then
							dr_newrow("PayRetainer") = .Rows(i_currentrow).Item("PayRetainer") & ""
						End If
						Dt_PrevPaymentTable.Rows.Add(dr_newrow)

					Next
				End With
			Catch ex As Exception
				'
			End Try
			' If a row fails, the rows added before it remain and the table is still returned.
			Return Dt_PrevPaymentTable
		End Function

		''' <summary>
		''' Two passes: a count query sizes the array, then a reader fills it with the non-empty
		''' PayRef values, and the array is trimmed to the count stored.
		''' </summary>
		Public Function GetReferences() As String()
			Dim r As OleDb.OleDbDataReader = Nothing
			Dim sql As String = GenerateQuery_References()

			' Swaps the first 23 characters of the references query for a COUNT select, so the
			' method relies on that query's opening text being exactly that long.
			sql = "SELECT DISTINCT COUNT(PayRef) " & sql.Substring(23)
			Dim Result(), ResultValue As String
			Result = Nothing
			Dim c, d As Object
			Try
				m_OledbCommand.CommandText = sql
				c = m_OledbCommand.ExecuteScalar
				If c Is Nothing Or IsDBNull(c) Then
					c = 0
				Else
					' Sized to the counted rows: a count of 5 gives indexes 0 to 4.
					ReDim Result(CInt(c - 1))
				End If
				c = 0
				m_OledbCommand.CommandText = GenerateQuery_References()
				r = m_OledbCommand.ExecuteReader()
				While r.Read()
					d = r("PayRef")
					' Empty references are skipped; c counts the entries actually stored.
					If d <> String.Empty Then
						Result(CInt(c)) = CStr(r("PayRef"))
						c += 1
					End If
				End While
				' Trims to the stored entries: a count of 5 with 3 non-empty values leaves 3
				' elements.
				ReDim Preserve Result(CInt(c - 1))
				Return Result
			Catch ex As Exception
				'
				Return Nothing
			Finally
				' Closes the reader and clears the command text so the shared command can run the
				' next query.
				If Not r Is Nothing Then
					r.Close()
				End If
				If Not m_OledbCommand Is Nothing Then
					m_OledbCommand.CommandText() = Nothing
				End If
			End Try
		End Function

		''' <summary>
		''' Same two-pass pattern as GetReferences for PayMemo, replacing the first 24 characters of
		''' the memo query.
		''' </summary>
		Public Function GetMemo() As String()
			Dim r As OleDb.OleDbDataReader = Nothing
			Dim sql As String = GenerateQuery_Memos()

			sql = "SELECT DISTINCT COUNT(PayMemo) " & sql.Substring(24)
			Dim Result(), ResultValue As String
			Result = Nothing
			Dim c, d As Object
			Try
				m_OledbCommand.CommandText = sql
				c = m_OledbCommand.ExecuteScalar
				If c Is Nothing Or IsDBNull(c) Then
					c = 0
				Else
					ReDim Result(CInt(c - 1))
				End If
				c = 0
				m_OledbCommand.CommandText = GenerateQuery_Memos()
				r = m_OledbCommand.ExecuteReader()
				While r.Read()
					d = r("PayMemo")
					' Empty memos are skipped, so the trimmed array holds only non-empty text.
					If d <> String.Empty Then
						Result(CInt(c)) = CStr(r("PayMemo"))
						c += 1
					End If
				End While
				ReDim Preserve Result(CInt(c - 1))
				Return Result
			Catch ex As Exception
				'
				Return Nothing
			Finally
				If Not r Is Nothing Then
					r.Close()
				End If
				If Not m_OledbCommand Is Nothing Then
					m_OledbCommand.CommandText() = Nothing
				End If
			End Try
		End Function

		'payment.aspx.vb	

		Public Function GetClients() As DataTable
			' The page fetch sits outside the Try, so its errors reach the caller; the Try only
			' wraps the return.
			Dim Dt_Client As DataTable
			Dt_Client = _obj_DL_ProjCtrl.GetDataTable(m_OledbConnection, GenerateQuery_ClientIDs(), m_CurrentPage, CShort(m_PageSize), True)

			Try
				Return Dt_Client
			Catch ex As Exception

			Finally

			End Try
		End Function

		Public Function GetProjects() As DataTable
			Dim Dt_Project As DataTable

			' Fetches the current page of project IDs; errors in the fetch reach the caller.
			Dt_Project = _obj_DL_ProjCtrl.GetDataTable(m_OledbConnection, GenerateQuery_ProjectIds(), m_CurrentPage, CShort(m_PageSize), True)
			Try
				Return Dt_Project
			Catch ex As Exception
				Dt_Project = Nothing
			Finally

			End Try
		End Function

		Public Function GetInvoiceNumbers() As DataTable
			Dim Dt_Project As DataTable
			' Fetches the current page of invoice numbers with the same paging settings; errors in
			' the fetch reach the caller.
			Dt_Project = _obj_DL_ProjCtrl.GetDataTable(m_OledbConnection, GenerateQuery_GetInvoiceNumbers(), m_CurrentPage, CShort(m_PageSize), True)
			Try
				Return Dt_Project
			Catch ex As Exception

			Finally

			End Try
		End Function
#End Region

	End Class
End Namespace
