' Builds SQL text for a payments screen from the ID and flag fields that callers set through the
' properties. A derived class sets ClientID, ProjectID, EmployeeID, InvoiceNo and the Boolean
' switches first, then calls one of the GenerateQuery methods. Each generator returns its text,
' and nothing is executed here. Every caller-supplied value passes through SqlEscape before it is
' placed inside a quoted literal. Most generators start a new StringBuilder in m_Query, and the
' invoice generators also rewrite m_filter, so those fields reflect only the most recent such
' call.
Imports System.Text

Namespace BQENUMS
Public MustInherit Class BL_Payments_Queries
	Inherits System.Object
	''' <summary>
	''' Each generator that uses a builder assigns a new one here, so after a call it holds only
	''' that call's query.
	''' </summary>
	Protected m_Query As StringBuilder
	Protected m_ClientID As String = String.Empty
	Protected m_EmployeeID As String = String.Empty
	Protected m_ProjectID As String = String.Empty
	Protected m_InvoiceNo As String = String.Empty
	''' <summary>
	''' The invoice generators use this as scratch for the WHERE fragment and assign it before use,
	''' so an earlier value never leaks into the next query.
	''' </summary>
	Protected m_filter As String = String.Empty
	Protected m_DataProvider As DORVEDOR_DataBaseType
	Protected m_RetrieveClientProjects As Boolean = False
	''' <summary>
	''' Defaults to True, so client and project lists are limited to active or status-less rows
	''' unless a caller turns it off.
	''' </summary>
	Protected m_ShowActiveOnly As Boolean = True
	Protected m_ViewBy As DORVEDOR_ViewBY
	Protected m_ProjectClientID As String = String.Empty
	Protected m_RetrieveEmployeeProjectsOnly As Boolean = False
	''' <summary>
	''' Defaults to True, which leaves out the EmployeeControl join in the client, project and
	''' invoice-number lists. No property here exposes it, so only a derived class can switch that
	''' restriction on.
	''' </summary>
	Protected m_SkipEmployeeControl As Boolean = True

	Property ClientID() As String
		Get
			Return m_ClientID
		End Get
		Set(ByVal value As String)
			m_ClientID = value
		End Set
	End Property

	Property ProjectID() As String
		Get
			Return m_ProjectID
		End Get
		Set(ByVal Value As String)
			m_ProjectID = Value
		End Set
	End Property

	Property EmployeeID() As String
		Get
			Return m_EmployeeID
		End Get
		Set(ByVal Value As String)
			m_EmployeeID = Value
		End Set
	End Property

	Property InvoiceNo() As String
		Get
			Return m_InvoiceNo
		End Get
		Set(ByVal Value As String)
			m_InvoiceNo = Value
		End Set
	End Property

	Property DatabaseType() As DORVEDOR_DataBaseType
		Get
			Return m_DataProvider
		End Get
		Set(ByVal Value As DORVEDOR_DataBaseType)
			m_DataProvider = Value
		End Set
	End Property

	Property RetrieveClientProjects() As Boolean
		Get
			Return m_RetrieveClientProjects
		End Get
		Set(ByVal Value As Boolean)
			m_RetrieveClientProjects = Value
		End Set
	End Property

	Property RetrieveEmployeeProjectsOnly() As Boolean
		Get
			Return m_RetrieveEmployeeProjectsOnly
		End Get
		Set(ByVal Value As Boolean)
			m_RetrieveEmployeeProjectsOnly = Value
		End Set
	End Property


	Property ShowActiveOnly() As Boolean
		Get
			Return m_ShowActiveOnly
		End Get
		Set(ByVal Value As Boolean)
			m_ShowActiveOnly = Value
		End Set
	End Property

	' Doubles single quotes so a value can be placed inside a quoted SQL literal
	Protected Shared Function SqlEscape(ByVal value As String) As String
		' A Nothing value becomes an empty literal instead of raising, and O'Neil becomes O''Neil.
		If value Is Nothing Then
			Return ""
		End If
		Return value.Replace("'", "''")
	End Function

	Protected Function GenerateQuery_GetProjectClient() As String
		m_Query = New StringBuilder
		m_Query.Append("SELECT Project.ClientId FROM Project WHERE Project.ProjectID='")
		m_Query.Append(SqlEscape(m_ProjectID))
		m_Query.Append("'")
		Return m_Query.ToString

	End Function
	Protected Function GenerateQuery_InvoicesByClient() As String
		Dim s As String

		' A non-blank project wins over the client: with ProjectID "  P1 " and any ClientID, the
		' filter is Project.ProjectID = 'P1', because values are trimmed before escaping.
		If m_ProjectID.Trim <> "" Then
			m_filter = " (Project.ProjectID = '" & SqlEscape(m_ProjectID.Trim) & "')"
		Else
			If String.Concat(m_ClientID.Trim, "") <> "" Then
				m_filter = " (Project.ClientID = '" & SqlEscape(m_ClientID.Trim) & "')"
			Else
				' With neither ID set no query is built, and callers get an empty string instead
				' of SQL, so they must check for it before executing.
				Return String.Empty
			End If
		End If

		If m_filter <> "" Then
			' Draft rows are excluded by treating both NULL and 0 in isDraft as not a draft.
			m_filter = m_filter & " And (TransactionTable.isDraft IS NULL Or TransactionTable.isDraft=0)"
		Else
			m_filter = " (TransactionTable.isDraft IS NULL Or TransactionTable.isDraft=0)"

		End If
		m_Query = New StringBuilder
		m_Query.Append("SELECT MAX(TransactionTable.ProjectID) AS ProjectID, TransactionTable.TransactionInvNum AS ")
		m_Query.Append("InvNum, MAX(TransactionTable.CurrentMultiplier) AS Multiplier,  MIN(TransactionTable.InvoiceDate) AS InvDate, ")
		m_Query.Append("SUM(TransactionTable.TransactionInvBillAmt) AS NetBill, ")
		m_Query.Append("SUM(TransactionTable.TransactionPayAmtApplied) AS Paid, ")
		m_Query.Append("SUM(TransactionTable.LateFeeAmt) AS LateFeeAmt ")
		m_Query.Append("FROM (TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID) ")
		m_Query.Append("INNER JOIN Project ON TransactionTable.ProjectID = Project.ProjectID ")
		' Rows with invoice number '0' are left out here, and those are the rows the retainer-paid
		' queries sum.
		m_Query.Append("WHERE ((TransactionTable.TransactionInvNum<>'0' AND " & m_filter & ")) ")
		' Grouping by invoice number and project gives one row per invoice per project, with bill,
		' paid and late-fee sums and the earliest invoice date.
		m_Query.Append("GROUP BY TransactionTable.TransactionInvNum,TransactionTable.ProjectID ")
		m_Query.Append("ORDER BY TransactionTable.TransactionInvNum")
		s = m_Query.ToString
		Return s
	End Function
	Protected Function GenerateQuery_InvoicesByInvoiceNo() As String
		Dim s As String

		' Filters only by the given invoice number and draft status. Unlike the client and project
		' listings, it adds no TransactionInvNum<>'0' condition and does not trim the number.
		m_filter = " (TransactionTable.TransactionInvNum = '" & SqlEscape(m_InvoiceNo) & "')"
		If m_filter <> "" Then
			m_filter = m_filter & " And (TransactionTable.isDraft IS NULL Or TransactionTable.isDraft=0)"
		Else
			m_filter = " (TransactionTable.isDraft IS NULL Or TransactionTable.isDraft=0)"
		End If

		m_Query = New StringBuilder
		m_Query.Append("SELECT MAX(TransactionTable.ProjectID) AS ProjectID, TransactionTable.TransactionInvNum AS ")
		m_Query.Append("InvNum, MAX(TransactionTable.CurrentMultiplier) AS Multiplier,  MIN(TransactionTable.InvoiceDate) AS InvDate, ")
		m_Query.Append("SUM(TransactionTable.TransactionInvBillAmt) AS NetBill, ")
		m_Query.Append("SUM(TransactionTable.TransactionPayAmtApplied) AS Paid, ")
		m_Query.Append("SUM(TransactionTable.LateFeeAmt) AS LateFeeAmt ")
		m_Query.Append("FROM (TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID) ")
		m_Query.Append("INNER JOIN Project ON TransactionTable.ProjectID = Project.ProjectID ")
		m_Query.Append("WHERE ((" & m_filter & ")) ")
		m_Query.Append("GROUP BY TransactionTable.TransactionInvNum,TransactionTable.ProjectID ")
		m_Query.Append("ORDER BY TransactionTable.TransactionInvNum")
		s = m_Query.ToString
		Return s
	End Function
	Protected Function GenerateQuery_InvoicesByProject() As String
		Dim s As String

		' Unlike GenerateQuery_InvoicesByClient there is no empty-string fallback: a blank
		' ProjectID still yields a query that matches ProjectID = ''.
		m_filter = " (Project.ProjectID = '" & SqlEscape(m_ProjectID.Trim) & "')"

		If m_filter <> "" Then
			m_filter = m_filter & " And (TransactionTable.isDraft IS NULL Or TransactionTable.isDraft=0)"
		Else
			m_filter = " (TransactionTable.isDraft IS NULL Or TransactionTable.isDraft=0)"
		End If

		m_Query = New StringBuilder
		m_Query.Append("SELECT MAX(TransactionTable.ProjectID) AS ProjectID, TransactionTable.TransactionInvNum AS ")
		m_Query.Append("InvNum, MAX(TransactionTable.CurrentMultiplier) AS Multiplier,  MIN(TransactionTable.InvoiceDate) AS InvDate, ")
		m_Query.Append("SUM(TransactionTable.TransactionInvBillAmt) AS NetBill, ")
		m_Query.Append("SUM(TransactionTable.TransactionPayAmtApplied) AS Paid, ")
		m_Query.Append("SUM(TransactionTable.LateFeeAmt) AS LateFeeAmt ")
		m_Query.Append("FROM (TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID) ")
		m_Query.Append("INNER JOIN Project ON TransactionTable.ProjectID = Project.ProjectID ")
		m_Query.Append("WHERE ((TransactionTable.TransactionInvNum<>'0' AND " & m_filter & ")) ")
		m_Query.Append("GROUP BY TransactionTable.TransactionInvNum,TransactionTable.ProjectID ")
		m_Query.Append("ORDER BY TransactionTable.TransactionInvNum")
		s = m_Query.ToString
		Return s


	End Function
	Protected Function GenerateQuery_PreviousPaymentByClientID() As String
		Dim s As String

		m_Query = New StringBuilder

		m_Query.Append("SELECT TransactionTable.TransactionInvNum, Payment.ClientID, Payment.PayDate,")
		m_Query.Append(" Payment.PayAmt, Payment.PayMethod, Payment.PayRef, Payment.PayMemo, Payment.PayRetainer,")
		m_Query.Append(" TransactionTable.ProjectID, Payment.PayID, TransactionTable.TransactionPayAmtApplied")
		m_Query.Append(" FROM Payment INNER JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID")
		' Newest payments come first, with one row per transaction linked to a payment, so a
		' payment spread over several invoices appears once per invoice.
		m_Query.Append(" WHERE Payment.ClientID = '" & SqlEscape(m_ClientID) & "' ORDER BY Payment.PayDate DESC")
		s = m_Query.ToString
		Return s

	End Function
	Protected Function GenerateQuery_PreviousPaymentByInvoiceNo() As String
		Dim s As String
		s = ""
		m_Query = New StringBuilder

		m_Query.Append("SELECT TransactionTable.TransactionInvNum, Payment.ClientID, Payment.PayDate,")
		m_Query.Append(" Payment.PayAmt, Payment.PayMethod, Payment.PayRef, Payment.PayMemo,")
		m_Query.Append(" Payment.PayRetainer, TransactionTable.ProjectID, Payment.PayID,")
		m_Query.Append(" TransactionTable.TransactionPayAmtApplied FROM Payment ")
		m_Query.Append(" INNER JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID")
		' There is no ORDER BY here, so the database decides the row order.
		m_Query.Append(" WHERE (((TransactionTable.TransactionInvNum)='" & SqlEscape(m_InvoiceNo) & "'))")
		s = m_Query.ToString
		Return s

	End Function
	Protected Function GenerateQuery_PreviousPaymentByProjectID() As String
		Dim s As String
		s = ""
		m_Query = New StringBuilder

		m_Query.Append("SELECT TransactionTable.TransactionInvNum, Payment.ClientID, Payment.PayDate,")
		m_Query.Append(" Payment.PayAmt, Payment.PayMethod, Payment.PayRef, Payment.PayMemo,")
		m_Query.Append(" Payment.PayRetainer, TransactionTable.ProjectID, Payment.PayID,")
		m_Query.Append(" TransactionTable.TransactionPayAmtApplied FROM Payment ")
		m_Query.Append(" INNER JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID")
		m_Query.Append(" WHERE (((TransactionTable.ProjectID)='" & SqlEscape(m_ProjectID) & "'))")
		s = m_Query.ToString
		Return s
	End Function
	Protected Function GenerateQuery_ClientIDs() As String
		Dim s As String
		m_Query = New StringBuilder
		m_Query.Append("SELECT Client.ClientID  as ID FROM Client ")
		If Not m_SkipEmployeeControl Then
			' Clients are limited to those owning at least one project listed for the employee in
			' EmployeeControl with ControlType 1. DISTINCT keeps a client with several such
			' projects from repeating.
			m_Query.Append(" INNER JOIN (SELECT DISTINCT Project.CLIENTID FROM Project INNER JOIN ")
			m_Query.Append("(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND ")
			m_Query.Append("EmployeeControl.EmployeeID = '" & SqlEscape(m_EmployeeID) & "') EC2 ")
			m_Query.Append("ON Project.ProjectID = EC2.ControlID) EC ")
			m_Query.Append("ON Client.ClientID = EC.ClientID ")
		End If

		If Not m_ShowActiveOnly Then
			m_Query.Append(" ORDER BY Client.ClientID")
		Else
			' The WHERE is appended after the optional join, so the status test applies to the
			' joined client rows.
			m_Query.Append(" WHERE Status='Active' or Status IS NULL ORDER BY Client.ClientID ")
		End If
		s = m_Query.ToString
		Return s
	End Function
	Protected Function GenerateQuery_ProjectIds() As String
		Dim s As String
		m_Query = New StringBuilder
		' ID joins the project ID and name with ';. ' between them, so P1 and Roof give 'P1;.
		' Roof'.
		m_Query.Append("SELECT ProjectID, ProjectID + ';. '+ ProjectName as ID FROM PROJECT ")
		If Not m_SkipEmployeeControl Then
			m_Query.Append(" INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & SqlEscape(m_EmployeeID) & "') EC ")
			m_Query.Append(" ON Project.ProjectID = EC.ControlID ")
		End If
		' The client filter takes precedence over the employee filter, and in this branch
		' ShowActiveOnly is ignored: with RetrieveClientProjects and ShowActiveOnly both True,
		' only the ClientID test is added.
		If m_RetrieveClientProjects Then
			m_Query.Append(" WHERE ClientID = '" & SqlEscape(m_ClientID) & "'")
		ElseIf m_RetrieveEmployeeProjectsOnly Then
			m_Query.Append(" WHERE EmployeeID = '" & SqlEscape(m_EmployeeID) & "'")
			If m_ShowActiveOnly Then
				m_Query.Append(" AND (ProjectStatus='Active' or ProjectStatus IS NULL) ")
			End If
		Else
			If m_ShowActiveOnly Then
				m_Query.Append(" WHERE ProjectStatus='Active' or ProjectStatus IS NULL ")
			End If
		End If
		m_Query.Append(" ORDER BY ProjectID ")
		s = m_Query.ToString
		Return s
	End Function
	Protected Function GenerateQuery_References() As String
		Dim s As String
		' Takes no state; the text lists each non-empty payment reference once.
		s = "SELECT DISTINCT PayRef FROM Payment Where (PayRef Is Not Null And  PayRef <> '')"
		Return s

	End Function
	Protected Function GenerateQuery_Memos() As String
		Dim s As String
		s = "SELECT DISTINCT PayMemo FROM Payment Where (PayMemo Is Not Null And  PayMemo <> '')"
		Return s
	End Function
	''' <summary>
	''' Sums amounts applied on invoice-'0' rows whose project ID is the literal {CLIENT RETAINER}
	''' for one client. SUM returns NULL rather than 0 when no row matches.
	''' </summary>
	Protected Function GenerateQuery_GetClientRetainerPaid() As String
		Dim s As String
		m_Query = New StringBuilder
		m_Query.Append("SELECT  Sum(TransactionPayAmtApplied) AS RetPaid ")
		m_Query.Append("FROM TransactionTable ")
		m_Query.Append("WHERE (TransactionTable.TransactionInvNum = '0') ")
		m_Query.Append("AND (TransactionTable.ClientID = '" & SqlEscape(m_ClientID) & "') ")
		m_Query.Append("AND (ProjectID = '{CLIENT RETAINER}')")
		s = m_Query.ToString
		Return s
	End Function
	Protected Function GenerateQuery_GetClientRetainerApplied() As String
		Dim s As String
		m_Query = New StringBuilder
		' Sums CRA over every row of the client, with no invoice-number or draft condition.
		m_Query.Append("SELECT Sum(TransactionTable.CRA) ")
		m_Query.Append("AS RetAmtApplied From TransactionTable ")
		m_Query.Append("WHERE ")
		m_Query.Append("(((TransactionTable.ClientID)= '" & SqlEscape(m_ClientID) & "'))")
		s = m_Query.ToString
		Return s
	End Function

	Protected Function GenerateQuery_GetProjectRetainerPaid() As String
		Dim s As String
		m_Query = New StringBuilder
		m_Query.Append("SELECT  Sum(TransactionPayAmtApplied) AS RetPaid ")
		m_Query.Append(" From TransactionTable ")
		' The project match sits in HAVING after all invoice-'0' rows are grouped by project. The
		' result is one row for that project, or no row at all when it has none, while the client
		' version returns a single NULL row.
		m_Query.Append(" WHERE TransactionTable.TransactionInvNum = '0' GROUP BY TransactionTable.ProjectID")
		m_Query.Append(" HAVING (((TransactionTable.ProjectID)= '" & SqlEscape(m_ProjectID) & "'))")
		s = m_Query.ToString
		Return s
	End Function
	Protected Function GenerateQuery_GetProjectRetainerApplied() As String
		Dim s As String
		m_Query = New StringBuilder
		m_Query.Append("SELECT Sum(TransactionTable.PRA) ")
		m_Query.Append("AS RetAmtApplied From TransactionTable ")
		m_Query.Append("WHERE ")
		m_Query.Append(" (((TransactionTable.ProjectID)= '" & SqlEscape(m_ProjectID) & "'))")
		s = m_Query.ToString
		Return s
	End Function

	Protected Function GenerateQuery_GetInvoiceNumbers() As String
		Dim s As String
		m_Query = New StringBuilder
		' Returns one row per non-draft invoice number. Number '0' is included because no
		' condition here excludes it.
		m_Query.Append("SELECT Distinct TransactionInvNum as ID FROM TransactionTable ")
		If Not m_SkipEmployeeControl Then
			m_Query.Append(" INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & SqlEscape(m_EmployeeID) & "') EC ")
			m_Query.Append(" ON TransactionTable.ProjectID = EC.ControlID ")
		End If
		m_Query.Append(" WHERE (isDraft IS NULL OR isDraft = 0) GROUP BY TransactionInvNum")

		s = m_Query.ToString
		Return s
	End Function

End Class
End Namespace
