' Records payments and retainers in an OLE DB database through one connection and one command
' object, both opened in the constructor and reused across calls. Invoice payments go through
' Save, which copies currency settings and client from the invoice's own TransactionTable rows,
' adds a payment row and re-flags the invoice; UpdatePaymentTable writes the matching Payment row.
' Retainer receipts go through SaveRetainerTransactionTable, which adds a TransactionTable row
' with invoice number "0", refreshes the project's retainer totals and writes a Payment row marked
' as retainer under the same new PayID. CheckRetainer must run before a method-10 Save, because it
' splits the applied amount into the PRA and CRA values that Save stores and then clears. Most
' errors end up in ReturnMessage or a False result rather than being thrown.
Imports System.Data.OleDb
Imports WebSuite.BQENUMS
Namespace DORVEDOR_Payments
Public Class DL_Payments : Inherits DL_Payment_Variables


#Region "Class Data"
    ''' <summary>
    ''' Holds the last amount returned by GetRetainerPaymentApplied; only that method writes it.
    ''' </summary>
    Dim m_TransactionPayAmtApplied As Double = 0
    Dim m_Query As String = String.Empty
    ''' <summary>
    ''' Chooses which filter GetRetainerPaymentApplied uses; the default is the client view.
    ''' </summary>
    Dim m_ViewBy As DORVEDOR_ViewBY = DORVEDOR_ViewBY.Client
    ''' <summary>
    ''' Opened in the constructor and kept open until Close.
    ''' </summary>
    Dim m_OledbConnection As New OleDbConnection
    ''' <summary>
    ''' Every query in this class reuses this one command, so each method resets its CommandText and
    ''' Parameters before or after use.
    ''' </summary>
    Dim m_OledbCommand As OleDbCommand
    Dim m_DeletePayment As Boolean = False
    ''' <summary>
    ''' Pipe-separated currency symbol, separator and decimal character, such as "$|,|.", filled by
    ''' GetInvDetails or GetCurrencyMultiplier_Format and copied into each new transaction row.
    ''' </summary>
    Dim m_CurrencyDataFormat As String = String.Empty
    Dim m_CurrentMultiplier As Short = 0
    ''' <summary>
    ''' Empty table with TransactionTable's columns, loaded once by GetTransactionTableSchema. New
    ''' rows are added here and sent through da_Transaction, whose command builder supplies the
    ''' INSERT.
    ''' </summary>
    Dim m_dt_Transaction As New DataTable
    Dim da_Transaction As OleDbDataAdapter
    Dim cb_Transaction As OleDbCommandBuilder
    Dim m_ConnStr As String = String.Empty
    ''' <summary>
    ''' Holds the text of the last caught exception, or the DeleteP success text; callers read it
    ''' through ReturnMessage.
    ''' </summary>
    Private _rtnMessage As String = String.Empty
    ''' <summary>
    ''' Created on demand to read retainer totals; CheckRetainer sets it back to Nothing when it
    ''' finishes.
    ''' </summary>
    Private obj_BL_Payment As BQENUMS.BL_Payments
    ''' <summary>
    ''' ClientID read from the invoice's first matching row by either GetInvDetails overload; used
    ''' when the payment has no client of its own.
    ''' </summary>
    Dim _InvClientID As String = String.Empty
#End Region

#Region "Properties"
    ''' <summary>
    ''' Set by the caller before GetRetainerPaymentApplied; only the Client and Project values build
    ''' a query there.
    ''' </summary>
    Public WriteOnly Property ViewBy() As DORVEDOR_ViewBY
        Set(ByVal value As DORVEDOR_ViewBY)
            m_ViewBy = value
        End Set
    End Property

    Public ReadOnly Property ReturnMessage() As String
        Get
            Return _rtnMessage
        End Get
    End Property

    ''' <summary>
    ''' Holds a value only after Save or SaveRetainerTransactionTable has read an invoice.
    ''' </summary>
    Public ReadOnly Property GetInvoiceClientID() As String
        Get
            Return _InvClientID
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Opens the connection at once and loads the TransactionTable schema, so the instance is ready
    ''' for Save calls. A failure is not thrown but left in ReturnMessage, so callers should check
    ''' it after construction.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        MyBase.New()
        Try
            If m_OledbConnection.ConnectionString = String.Empty Then m_OledbConnection.ConnectionString = ConnectionString
            m_ConnStr = ConnectionString
            If m_OledbConnection.State = ConnectionState.Closed Then
                m_OledbConnection.Open()
            End If
            If m_OledbCommand Is Nothing Then m_OledbCommand = New OleDbCommand
            m_OledbCommand.CommandType = CommandType.Text
            m_OledbCommand.Connection = m_OledbConnection
            GetTransactionTableSchema()

        Catch ex As Exception
            _rtnMessage = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Closes the connection opened in the constructor, and that of the payment rules object it made,
    ''' once the page is done with this instance.
    ''' </summary>
    Public Sub Close()
        m_OledbConnection.Close()
        If obj_BL_Payment IsNot Nothing Then obj_BL_Payment.Close()
    End Sub
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Returns TransactionPayAmtApplied from the retainer row (invoice number "0") stored under
    ''' m_PrevPayID, matched by project, or in client view by client or project. ExecuteScalar
    ''' yields only the first column of the first row. On error the message goes to ReturnMessage
    ''' and the function returns 0.
    ''' </summary>
    Public Function GetRetainerPaymentApplied() As Double
        If m_ViewBy = DORVEDOR_ViewBY.Project Then
            m_Query = "SELECT  (TransactionTable.TransactionPayAmtApplied) FROM TransactionTable, Payment WHERE ((TransactionTable.ProjectID=?) And(TransactionTable.PayID= " & m_PrevPayID.ToString & ") And (TransactionTable.TransactionInvNum='0'))"
        ElseIf m_ViewBy = DORVEDOR_ViewBY.Client Then
            m_Query = "SELECT  (TransactionTable.TransactionPayAmtApplied) FROM TransactionTable, Payment WHERE (((TransactionTable.ClientID=?) OR (TransactionTable.ProjectID=?)) And (TransactionTable.PayID=" & m_PrevPayID.ToString & ") And (TransactionTable.TransactionInvNum='0'))"
        End If
        Try
            m_OledbCommand.CommandText = m_Query
            ' Placeholders are positional, so in client view ClientID must be added before
            ' ProjectID to match the order of the two ? marks; project view binds ProjectID only.
            m_OledbCommand.Parameters.Clear()
            If m_ViewBy = DORVEDOR_ViewBY.Client Then m_OledbCommand.Parameters.AddWithValue("?", m_ClientID & "")
            m_OledbCommand.Parameters.AddWithValue("?", m_ProjectID & "")
            m_TransactionPayAmtApplied = m_OledbCommand.ExecuteScalar
            Return m_TransactionPayAmtApplied
        Catch ex As Exception
            _rtnMessage = ex.Message
        Finally
            ' Cleared so the next method starts from an empty command.
            m_Query = Nothing
            If Not m_OledbCommand Is Nothing Then m_OledbCommand.CommandText = Nothing
            If Not m_OledbCommand Is Nothing Then m_OledbCommand.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the Payment row and then every TransactionTable row carrying m_PrevPayID, and
    ''' reports the outcome only through ReturnMessage.
    ''' </summary>
    Public Sub DeleteP()
        Try

            m_Query = "DELETE FROM Payment WHERE Payment.PayID =" & m_PrevPayID
            m_OledbCommand.CommandText = m_Query
            m_OledbCommand.ExecuteNonQuery()
            m_Query = "DELETE FROM TransactionTable WHERE TransactionTable.PayID =" & m_PrevPayID
            m_OledbCommand.CommandText = m_Query
            m_OledbCommand.ExecuteNonQuery()
            _rtnMessage = "Payment deleted successfully."
        Catch ex As Exception
            _rtnMessage = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Adds one TransactionTable row for a payment against invoice m_InvoiceNo under m_PayID, then
    ''' marks the invoice's own rows with bill flag B. Returns True on success; on error it returns
    ''' False with the message in ReturnMessage.
    ''' </summary>
    Public Function Save() As Boolean
        Dim dr_New As DataRow
        Try

            '---------------------------------------------------------
            'Following code executes when a new payment is coming in.
            '---------------------------------------------------------
            GetInvDetails()
            ' GetInvDetails, called just above, has already loaded the invoice's multiplier,
            ' format and client, so the row below takes the invoice's currency; a missing client
            ' falls back to the invoice's client.
            If ClientID.Equals(String.Empty) Then
                m_ClientID = _InvClientID
            End If
            dr_New = m_dt_Transaction.NewRow
            dr_New("PayID") = m_PayID
            dr_New("ProjectID") = m_ProjectID
            dr_New("TransactionDate") = FormatDateTime(Now, DateFormat.ShortDate)
            dr_New("TransactionID") = Guid.NewGuid
            dr_New("TransactionInvNum") = m_InvoiceNo
            dr_New("TransactionInvSendBillFlag") = "B"
            ' For method 10 the row also stores the retainer split computed by CheckRetainer. Both
            ' values are then zeroed so that a later Save cannot reuse them.
            If m_payMethod = 10 Then
                dr_New("InvRetainerAmtApplied") = m_PayAmtApplied
                dr_New("CRA") = m_CurrentCRA
                dr_New("PRA") = m_CurrentPRA
                m_CurrentCRA = 0
                m_CurrentPRA = 0
            End If
            dr_New("TransactionJointInv") = 0
            dr_New("TransactionManInv") = 0
            'this condition handles credit refund case as the received and applied amount should be negative
            If m_payMethod = 6 Then
                dr_New("TransactionPayAmtApplied") = (m_PayAmtApplied * -1)
            Else
                dr_New("TransactionPayAmtApplied") = m_PayAmtApplied
            End If
            dr_New("TransactionPayLateFeeRecd") = m_PayLateFee
            dr_New("TransactionPayLateFeeRecd") = m_PayLateFee
            dr_New("InvoiceDate") = m_payInvDate
            dr_New("ClientID") = m_ClientID
            ' LastUpdated is kept in UTC, while TransactionDate holds only the local short date.
            dr_New("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
            dr_New("EmployeeID") = m_PayModifiedBy
            dr_New("CurrentMultiplier") = m_CurrentMultiplier
            dr_New("CurrencyDataFormat") = m_CurrencyDataFormat
            m_dt_Transaction.Rows.Add(dr_New)
            ' Update inserts only rows in the Added state. After success the row becomes
            ' Unchanged, so the shared table can take the next payment without sending this one
            ' again.
            da_Transaction.Update(m_dt_Transaction)
            UpdatePrevInvoice()
            Return True
        Catch ex As Exception
            ' Drops the unsent row so the next Update on the shared table does not try to insert
            ' it again.
            m_dt_Transaction.RejectChanges()
            _rtnMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Records a retainer receipt: a TransactionTable row with invoice number "0" under a new
    ''' PayID, then the project's retainer totals, then a Payment row with the same PayID. With
    ''' isPureRet the amount comes from m_PayAmtApplied; otherwise it comes from m_PayRemainder.
    ''' Returns True on success and False on any error, and leaves ReturnMessage unchanged.
    ''' </summary>
    Public Function SaveRetainerTransactionTable(isPureRet As Boolean) As Boolean
        Dim dr_New As DataRow

        Try
            dr_New = m_dt_Transaction.NewRow
            dr_New("PayID") = Guid.NewGuid
            ' A client-level retainer has no project, so the fixed ProjectID "{CLIENT RETAINER}"
            ' is stored instead.
            If m_ProjectID = String.Empty Then
                dr_New("ProjectID") = "{CLIENT RETAINER}"
            Else
                dr_New("ProjectID") = m_ProjectID.Trim()
            End If
            dr_New("TransactionDate") = Now().Date().ToShortDateString()
            dr_New("TransactionID") = Guid.NewGuid
            ' Invoice number "0" is the value GetRetainerPaymentApplied filters on to find
            ' retainer rows.
            dr_New("TransactionInvNum") = "0"
            dr_New("TransactionInvSendBillFlag") = "B"
            dr_New("TransactionJointInv") = 0
            dr_New("TransactionManInv") = 0
            If isPureRet Then
                dr_New("TransactionPayAmtApplied") = CDbl(m_PayAmtApplied)
                ' When an invoice number is given, GetInvDetails(True) replaces m_ProjectID and
                ' the invoice client with values from the invoice's rows. ProjectID was already
                ' written to the row above, so the project found here feeds only the currency
                ' lookup and project update that follow.
                If Not m_InvoiceNo.Trim.Equals(String.Empty) Then
                    GetInvDetails(True)
                End If
                If ClientID.Equals(String.Empty) Then
                    m_ClientID = _InvClientID
                End If
            Else
                dr_New("TransactionPayAmtApplied") = CDbl(m_PayRemainder)
            End If
            dr_New("ClientID") = m_ClientID
            dr_New("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
            dr_New("EmployeeID") = m_PayModifiedBy
            ' Currency comes from the project's or client's CurrencyID, replacing any multiplier
            ' and format read from the invoice.
            GetCurrencyMultiplier_Format(GetCurrencyID())
            dr_New("CurrentMultiplier") = m_CurrentMultiplier
            dr_New("CurrencyDataFormat") = m_CurrencyDataFormat
            m_dt_Transaction.Rows.Add(dr_New)
            da_Transaction.Update(m_dt_Transaction)
            UpdateProjectTableForRetainer()
            ' Passing the row's own PayID links the Payment row to this transaction. An exception
            ' there reaches the catch below and makes the function return False, after the
            ' transaction row has already been saved.
            UpdatePaymentTableforRet(dr_New("PayID"), isPureRet)
            Return True
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Inserts the Payment row for an ordinary payment under m_PayID, using a column-only schema
    ''' query and a command builder for the INSERT. PayRetainer is 0 here, where
    ''' UpdatePaymentTableforRet writes -1. Returns False on error without setting ReturnMessage.
    ''' </summary>
    Public Function UpdatePaymentTable() As Boolean
        Dim m_DtPayment As New DataTable
        Dim m_DaPayment As New OleDbDataAdapter("SELECT * FROM Payment WHERE 1=2;", m_OledbConnection)
        Dim m_CbuilderPayment As New OleDbCommandBuilder(m_DaPayment)
        Dim m_NewRow As DataRow
        Try
            m_DaPayment.Fill(m_DtPayment)
            m_NewRow = m_DtPayment.NewRow
            m_NewRow("PayID") = m_PayID
            m_NewRow("PayDate") = PayDate
            ' Method 10 is stored as the code "A"; any other method is stored as its number.
            If m_payMethod = 10 Then
                m_NewRow("PayMethod") = "A"
            Else
                m_NewRow("PayMethod") = m_payMethod
            End If

            'this condition handles credit refund case as the received and applied amount should be negative
            If m_payMethod = 6 Then
                ' For a credit refund (method 6), 100 paid is stored as -100, matching the negated
                ' applied amount in Save.
                m_NewRow("PayAmt") = (m_TotalPaid * -1)
            Else
                m_NewRow("PayAmt") = m_TotalPaid
            End If
            m_NewRow("PayRef") = m_PayRef
            m_NewRow("PayMemo") = m_PayMemo
            m_NewRow("PayRetainer") = 0
            m_NewRow("ClientID") = m_ClientID
            m_NewRow("PayLastModifiedOn") = FormatDateTime(Now, DateFormat.ShortDate)
            m_NewRow("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
            m_DtPayment.Rows.Add(m_NewRow)
            m_DaPayment.Update(m_DtPayment)
            Return True
        Catch ex As Exception
        Finally
            If Not m_DtPayment Is Nothing Then m_DtPayment = Nothing
            If Not m_DaPayment Is Nothing Then m_DaPayment = Nothing
            If Not m_CbuilderPayment Is Nothing Then m_CbuilderPayment = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks m_PayAmtApplied against the available retainer and splits it into project (PRA) and
    ''' client (CRA) parts for Save. Example: client paid 300, project paid 200, project applied 50
    ''' and client applied 100 give a balance of 350. Asking 400 caps m_PayAmtApplied at 350 and
    ''' returns False. Asking 200 takes the project's remaining 150 as PRA and 50 as CRA. Asking 100
    ''' gives PRA 100 and CRA 0.
    ''' </summary>
    Public Function CheckRetainer() As Boolean
        If obj_BL_Payment Is Nothing Then obj_BL_Payment = New BL_Payments(m_ConnStr)
        Try
            Dim amtApplied As String = m_PayAmtApplied
            If Not amtApplied = "" Or amtApplied > 0 Then

                ' ProjectID and ClientID are set before the totals are read, so the rules object
                ' reads totals for the right records.
                obj_BL_Payment.ProjectID = m_ProjectID
                Dim projectRetainerPaid As Double = obj_BL_Payment.ProjectRetainerPaid

                obj_BL_Payment.ClientID = m_ClientID
                Dim clientRetainerPaid As Double = obj_BL_Payment.ClientRetainerPaid
                Dim projectRetainerApplied As Double = obj_BL_Payment.ProjectRetainerApplied
                Dim clientRetainerApplied As Double = obj_BL_Payment.ClientRetainerApplied

                'calculating Available Retainer Balance
                Dim retainerBalance As Double = (clientRetainerPaid + projectRetainerPaid) - projectRetainerApplied - clientRetainerApplied
                If m_PayAmtApplied > retainerBalance Then
                    m_PayAmtApplied = retainerBalance
                    Return False
                Else
                    If m_PayAmtApplied > projectRetainerPaid - projectRetainerApplied Then
                        m_CurrentPRA = projectRetainerPaid - projectRetainerApplied
                        m_CurrentCRA = m_PayAmtApplied - m_CurrentPRA
                    Else
                        m_CurrentPRA = m_PayAmtApplied
                        m_CurrentCRA = 0
                    End If
                    Return True
                End If
            End If
        Catch ex As Exception

        Finally
            ' Cleared on every exit, so the next call builds a fresh rules object.
            obj_BL_Payment = Nothing
        End Try
    End Function

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Writes the project's total paid retainer into ProjectConRetainer, then shares it out among
    ''' the project's phases by their PhasePercent. Errors are swallowed, and the shared command is
    ''' cleared on exit.
    ''' </summary>
    Private Sub UpdateProjectTableForRetainer()
        Dim ds_Project As New DataSet
        Dim da_Project As OleDbDataAdapter = Nothing
        Dim projectStatus As String = "Active"
        Dim projectRetainerPaid As Double = 0
        Try
            If obj_BL_Payment Is Nothing Then obj_BL_Payment = New BL_Payments(m_ConnStr)
            obj_BL_Payment.ProjectID = m_ProjectID
            projectRetainerPaid = obj_BL_Payment.ProjectRetainerPaid
            m_Query = "SELECT * FROM Project WHERE ProjectID = ?;"
            da_Project = New OleDbDataAdapter(m_Query, m_OledbConnection)
            da_Project.SelectCommand.Parameters.AddWithValue("?", m_ProjectID & "")
            cb_Transaction = New OleDbCommandBuilder(da_Project)
            da_Project.Fill(ds_Project, "Project")
            Dim dt_Project As DataTable = ds_Project.Tables("Project")
            If (dt_Project.Rows.Count > 0) Then
                dt_Project.Rows(0).Item("ProjectConRetainer") = projectRetainerPaid
                projectStatus = dt_Project.Rows(0)("ProjectStatus")
                ' The number is formatted with the invariant culture, so the SQL text uses a
                ' period as the decimal point whatever the server locale.
                m_Query = "UPDATE Project SET ProjectConRetainer=" & projectRetainerPaid.ToString(System.Globalization.CultureInfo.InvariantCulture) & " WHERE ProjectID = ?"
                m_OledbCommand.CommandText = m_Query
                m_OledbCommand.Parameters.Clear()
                m_OledbCommand.Parameters.AddWithValue("?", dt_Project.Rows(0).Item("ProjectID"))
                m_OledbCommand.ExecuteNonQuery()
            End If
            dt_Project = Nothing
            '#################################Update Phase Project Table###########

            m_Query = "SELECT * FROM Project WHERE ProjectIsPhase = -1 AND  ParentProjectID = ?"

            ' Phase rows (ProjectIsPhase = -1) under this project are loaded into a second table
            ' of the same DataSet through the shared command.
            m_OledbCommand.CommandText = m_Query
            m_OledbCommand.Parameters.Clear()
            m_OledbCommand.Parameters.AddWithValue("?", m_ProjectID & "")
            da_Project.SelectCommand = m_OledbCommand
            da_Project.Fill(ds_Project, "PhaseProjectTable")
            Dim dt_phaseProject As DataTable = ds_Project.Tables("PhaseProjectTable")

            If dt_phaseProject.Rows.Count > 0 Then
                Dim i As Integer
                Dim s_percen As String
                For i = 0 To dt_phaseProject.Rows.Count - 1
                    ' Example: 1000 paid with PhasePercent 25 gives the phase 250. A null percent
                    ' counts as 0, so that phase gets 0.
                    If IsDBNull(dt_phaseProject.Rows(i).Item("PhasePercent")) Then
                        s_percen = 0
                    Else
                        s_percen = dt_phaseProject.Rows(i).Item("PhasePercent")
                    End If
                    dt_phaseProject.Rows(i).Item("ProjectConRetainer") = projectRetainerPaid * (s_percen / 100)
                Next
                ' The command builder attached to da_Project produces the UPDATE for the changed
                ' phase rows.
                da_Project.Update(ds_Project, "PhaseProjectTable")
            End If
            dt_phaseProject = Nothing

        Catch ex As Exception

        Finally
            If Not ds_Project Is Nothing Then ds_Project = Nothing
            If Not da_Project Is Nothing Then da_Project = Nothing
            m_Query = String.Empty
            m_OledbCommand.CommandText = Nothing
            m_OledbCommand.Parameters.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the CurrencyID of the project, or of the client when no project is set. A null
    ''' value gives Guid.Empty.
    ''' </summary>
    Private Function GetCurrencyID() As Guid
        If m_ProjectID.Trim() = String.Empty Then
            m_Query = "SELECT CurrencyID FROM Client WHERE ClientID=?;"
        Else
            m_Query = "SELECT CurrencyID FROM Project WHERE ProjectID=?;"
        End If
        m_OledbCommand.CommandText = m_Query
        m_OledbCommand.Parameters.Clear()
        If m_ProjectID.Trim() = String.Empty Then
            m_OledbCommand.Parameters.AddWithValue("?", m_ClientID.Trim())
        Else
            m_OledbCommand.Parameters.AddWithValue("?", m_ProjectID.Trim())
        End If
        Dim currencyID As Object = m_OledbCommand.ExecuteScalar
        m_OledbCommand.Parameters.Clear()
        If Not IsDBNull(currencyID) Then
            Return CType(currencyID, Guid)
        Else
            Return Guid.Empty
        End If
    End Function

    ''' <summary>
    ''' Reads the multiplier, format and client from the first invoice row (PayID IS NULL) for this
    ''' invoice number and project. With no match, Rows(0) raises and the catch leaves the earlier
    ''' values in place.
    ''' </summary>
    Private Sub GetInvDetails()
        Dim da_DataAdapter As OleDbDataAdapter = Nothing
        Dim str_query As New System.Text.StringBuilder
        Dim dt_invDetails As New DataTable
        Try
            str_query.Append("Select ProjectID,ClientID,CurrentMultiplier,CurrencyDataFormat from TransactionTable Where ")
            str_query.Append("TransactionTable.TransactionInvNum=? AND TransactionTable.ProjectID=? ")
            str_query.Append("AND  TransactionTable.PayID IS NULL;")
            da_DataAdapter = New OleDbDataAdapter(str_query.ToString(), m_OledbConnection)
            da_DataAdapter.SelectCommand.Parameters.AddWithValue("?", m_InvoiceNo & "")
            da_DataAdapter.SelectCommand.Parameters.AddWithValue("?", m_ProjectID & "")
            da_DataAdapter.Fill(dt_invDetails)
            m_CurrencyDataFormat = dt_invDetails.Rows(0)("CurrencyDataFormat")
            m_CurrentMultiplier = dt_invDetails.Rows(0)("CurrentMultiplier")
            _InvClientID = dt_invDetails.Rows(0)("ClientID")
        Catch ex As Exception
        Finally
            If Not dt_invDetails Is Nothing Then dt_invDetails = Nothing
            If Not da_DataAdapter Is Nothing Then da_DataAdapter = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Retrieves the project id of the appropriate invoice to which whole retainer with zero applied amount can be applied. For CR-1571
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetInvDetails(retrieveProject As Boolean)
        ' Unlike the overload above, matches by invoice number alone and also overwrites
        ' m_ProjectID with the invoice row's project.
        Dim da_DataAdapter As OleDbDataAdapter = Nothing
        Dim str_query As New System.Text.StringBuilder
        Dim dt_invDetails As New DataTable
        Try
            str_query.Append("Select ProjectID,ClientID,CurrentMultiplier,CurrencyDataFormat from TransactionTable Where ")
            str_query.Append("TransactionTable.TransactionInvNum=? ")
            str_query.Append("AND TransactionTable.PayID IS NULL;")
            da_DataAdapter = New OleDbDataAdapter(str_query.ToString(), m_OledbConnection)
            da_DataAdapter.SelectCommand.Parameters.AddWithValue("?", m_InvoiceNo & "")
            da_DataAdapter.Fill(dt_invDetails)
            m_CurrencyDataFormat = dt_invDetails.Rows(0)("CurrencyDataFormat")
            m_CurrentMultiplier = dt_invDetails.Rows(0)("CurrentMultiplier")
            m_ProjectID = dt_invDetails.Rows(0)("ProjectID")
            _InvClientID = dt_invDetails.Rows(0)("ClientID")
        Catch ex As Exception
        Finally
            If Not dt_invDetails Is Nothing Then dt_invDetails = Nothing
            If Not da_DataAdapter Is Nothing Then da_DataAdapter = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Gets the currency multiplier for the project currency.
    ''' </summary>
    ''' <param name="strCurID">Currency ID of the project.</param>
    ''' <remarks></remarks>
    Private Sub GetCurrencyMultiplier_Format(ByVal strCurID As Guid)
        ' When several currency rows match, the last row read wins. Empty values default to
        ' multiplier 1 and to "$", "," and ".", so symbol "£" with separator "." and an empty
        ' decimal character gives "£|.|.".
        m_Query = "SELECT CurrentMultiplier, CurrencySymbol, SeparatorChar, DecimalChar FROM CurrencyMultiplier WHERE CurrencyID = '" & strCurID.ToString & "'"
        m_OledbCommand.CommandText = m_Query
        ' The reader runs on the shared command and must be closed before that command runs
        ' another query; the Close calls here and in Finally do this.
        Dim dr_Multiplier As OleDbDataReader = m_OledbCommand.ExecuteReader()
        Try
            If dr_Multiplier.HasRows Then
                Dim dataFormat As String = ""
                While dr_Multiplier.Read()
                    m_CurrentMultiplier = IIf(IsDBNull(dr_Multiplier("CurrentMultiplier")), 1, dr_Multiplier("CurrentMultiplier"))
                    dataFormat = IIf(dr_Multiplier("CurrencySymbol") & "" = "", "$", dr_Multiplier("CurrencySymbol")) & "|"
                    dataFormat &= IIf(dr_Multiplier("SeparatorChar") & "" = "", ",", dr_Multiplier("SeparatorChar")) & "|"
                    dataFormat = dataFormat & IIf(dr_Multiplier("DecimalChar") & "" = "", ".", dr_Multiplier("DecimalChar"))
                    m_CurrencyDataFormat = dataFormat
                End While
            Else
                ' With no currency row, the multiplier falls back to 1 and the format to "$|,|.".
                m_CurrentMultiplier = 1
                m_CurrencyDataFormat = "$|,|."
            End If
            dr_Multiplier.Close()
        Catch ex As Exception
        Finally
            If Not dr_Multiplier Is Nothing Then dr_Multiplier.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sets bill flag B on the invoice's own rows (PayID NULL) for this invoice number and project;
    ''' Save gives the new payment row the same flag.
    ''' </summary>
    Private Sub UpdatePrevInvoice()

        Dim str_query As New System.Text.StringBuilder

        str_query.Append("Update TransactionTable Set TransactionInvSendBillFlag='B' Where TransactionInvNum=? ")
        str_query.Append("AND TransactionTable.ProjectID=? AND PayID is NULL;")

        m_OledbCommand.CommandText = str_query.ToString()
        m_OledbCommand.Parameters.Clear()
        m_OledbCommand.Parameters.AddWithValue("?", m_InvoiceNo & "")
        m_OledbCommand.Parameters.AddWithValue("?", m_ProjectID & "")

        m_OledbCommand.ExecuteNonQuery()
        m_OledbCommand.Parameters.Clear()

        str_query = Nothing


    End Sub
    ''' <summary>
    ''' Gets the schema for Transaction Table
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTransactionTableSchema()

        ' WHERE 1=2 returns no rows, so Fill builds only the columns. The command builder then
        ' derives the INSERT that Save and SaveRetainerTransactionTable rely on.
        da_Transaction = New OleDbDataAdapter("SELECT * FROM TransactionTable WHERE 1=2", m_OledbConnection)
        da_Transaction.Fill(m_dt_Transaction)
        cb_Transaction = New OleDbCommandBuilder(da_Transaction)

    End Sub

    ''' <summary>
    ''' Updates the Payment Table for the Retainer
    ''' </summary>
    ''' <param name="id">PayID</param>
    ''' <param name="isWholeRet">For getting value of PayAmt</param>
    ''' <remarks></remarks>
    Private Sub UpdatePaymentTableforRet(ByVal id As Guid, ByVal isWholeRet As Boolean)
        ' Inserts the retainer's Payment row with PayRetainer -1 under the PayID of the
        ' transaction row.
        Dim m_DtPayment As New DataTable
        Dim m_DaPayment As New OleDbDataAdapter("SELECT * FROM Payment WHERE 1=2;", m_OledbConnection)
        Dim m_CbuilderPayment As New OleDbCommandBuilder(m_DaPayment)
        Dim m_NewRow As DataRow
        Try
            m_DaPayment.Fill(m_DtPayment)
            m_NewRow = m_DtPayment.NewRow
            m_NewRow("PayID") = id
            m_NewRow("PayDate") = m_PayDate.ToShortDateString()
            If isWholeRet Then
                m_NewRow("PayAmt") = CDbl(m_PayAmtApplied)
            Else
                m_NewRow("PayAmt") = CDbl(m_PayRemainder)
            End If

            If m_payMethod = 10 Then
                m_NewRow("PayMethod") = "A"
            Else
                m_NewRow("PayMethod") = m_payMethod
            End If

            m_NewRow("PayRef") = m_PayRef
            m_NewRow("PayMemo") = m_PayMemo
            m_NewRow("PayRetainer") = -1
            m_NewRow("ClientID") = m_ClientID
            m_NewRow("PayLastModifiedOn") = Now.Date().ToShortDateString()
            m_NewRow("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
            m_DtPayment.Rows.Add(m_NewRow)
            m_DaPayment.Update(m_DtPayment)
        Catch ex As Exception
            ' Rethrown so that the catch in SaveRetainerTransactionTable sees the failure and
            ' returns False.
            Throw
        Finally
            If Not m_DtPayment Is Nothing Then m_DtPayment = Nothing
            If Not m_DaPayment Is Nothing Then m_DaPayment = Nothing
        End Try
    End Sub

#End Region

End Class
End Namespace
