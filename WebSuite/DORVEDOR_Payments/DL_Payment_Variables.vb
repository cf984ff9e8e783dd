' Holds the values of one payment: its ID, dates, amounts, references, client, project and
' invoice. These are protected fields behind public properties that derived classes and callers
' fill in. Most properties store and return their field unchanged. PreviousPayId quotes its value
' according to DatabaseType at the moment it is set, so DatabaseType must be set first. PayMethod
' keeps the enum as an Int16 code, and Option Strict On is why that conversion is written out with
' CType.
Option Strict On
Option Explicit On

Imports System.Web
Imports System.Data.OleDb
Imports WebSuite.BQENUMS

Namespace DORVEDOR_Payments

#Region "Payment Variables"
	Public Class DL_Payment_Variables
		Protected m_PayID As Guid = Nothing
		Protected m_PrevPayID As String = String.Empty
		''' <summary>
		''' This date and m_payInvDate default to the local date, without a time part, when the
		''' object is built. m_LastUpdated instead keeps the default Date until it is set.
		''' </summary>
		Protected m_PayDate As Date = Now.Date
		Protected m_PayAmtApplied As Double = 0
		Protected m_TotalPaid As Double = 0
		Protected m_PayRemainder As Double = 0
		Protected m_PayRef As String = String.Empty
		Protected m_PayMemo As String = String.Empty
		Protected m_PayRetainer As Double = 0
		''' <summary>
		''' Has no initializer, so it starts at 0, and PayMethod returns the enum value 0 until it
		''' is set.
		''' </summary>
		Protected m_payMethod As Int16
		Protected m_ClientID As String = String.Empty
		Protected m_ProjectID As String = String.Empty
		Protected m_InvoiceNo As String = String.Empty
		Protected m_PayLateFee As Double = 0
		Protected m_payInvDate As Date = Now.Date
		Protected m_PayEnteredBy As String = String.Empty
		Protected m_PayModifiedBy As String = String.Empty
		''' <summary>
		''' Kept as text rather than as a Date, so whatever format the caller passes is stored as
		''' given.
		''' </summary>
		Protected m_PayLastModifiedOn As String = String.Empty
		Protected m_PayOldID As Int32 = 0
		Protected m_LastUpdated As Date
		Protected m_PayNotes As String = String.Empty
		''' <summary>
		''' No property in this class reads or writes this field, so it is reachable only from this
		''' class and derived classes.
		''' </summary>
		Protected m_TransactionID As String = String.Empty

		''' <summary>
		''' Defaults to MSAccess. The PreviousPayId setter reads it, so changing it later does not
		''' rewrite a value already stored.
		''' </summary>
		Protected m_DatabaseType As DORVEDOR_DataBaseType = DORVEDOR_DataBaseType.MSAccess
		Public Property DatabaseType() As DORVEDOR_DataBaseType
			Get
				Return m_DatabaseType
			End Get
			Set(ByVal Value As DORVEDOR_DataBaseType)
				m_DatabaseType = Value
			End Set
		End Property

        ''' <summary>
        ''' m_CurrentPRA and m_CurrentCRA start at 0 and are plain stored values; nothing in this
        ''' class computes them.
        ''' </summary>
        Protected m_CurrentPRA As Double = 0
        Public Property CurrentPRA() As Double
            Get
                Return m_CurrentPRA
            End Get
            Set(ByVal value As Double)
                m_CurrentPRA = value
            End Set
        End Property

        Protected m_CurrentCRA As Double = 0
        Public Property CurrentCRA() As Double
            Get
                Return m_CurrentCRA
            End Get
            Set(ByVal value As Double)
                m_CurrentCRA = value
            End Set
        End Property

		''' <summary>
		''' The getter returns the wrapped text, not the value that was set. Under MSAccess, setting
		''' 123 stores '123'; otherwise it stores '{123}'. Setting the returned text back wraps it a
		''' second time.
		''' </summary>
		Public Property PreviousPayId() As String
			Get
				Return m_PrevPayID
			End Get
			Set(ByVal Value As String)
				If m_DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
					Value = "'" & Value & "'"
				Else
					Value = "'{" & Value & "}'"
				End If
				m_PrevPayID = Value
			End Set
		End Property

		Public Property TotalPaid() As Double
			Get
				Return m_TotalPaid
			End Get
			Set(ByVal Value As Double)
				m_TotalPaid = Value
			End Set
		End Property

		''' <summary>
		''' Only the numeric code is stored, so the getter returns whichever enum value has that
		''' number.
		''' </summary>
		Public Property PayMethod() As DORVEDOR_PayMethod
			Get
				Return CType(m_payMethod, DORVEDOR_PayMethod)
			End Get
			Set(ByVal Value As DORVEDOR_PayMethod)
				m_payMethod = CType(Value, Int16)
			End Set
		End Property

		Public Property PayID() As Guid
			Get
				Return m_PayID
			End Get
			Set(ByVal Value As Guid)
				m_PayID = Value
			End Set
		End Property

		Public Property PayDate() As Date
			Get
				Return m_PayDate
			End Get
			Set(ByVal Value As Date)
				m_PayDate = Value
			End Set
		End Property

		Public Property PayAmtApplied() As Double
			Get
				Return m_PayAmtApplied
			End Get
			Set(ByVal Value As Double)
				m_PayAmtApplied = Value
			End Set
		End Property

		Public Property PayRemainder() As Double
			Get
				Return m_PayRemainder
			End Get
			Set(ByVal Value As Double)
				m_PayRemainder = Value
			End Set
		End Property

		Public Property PayRef() As String
			Get
				Return m_PayRef
			End Get
			Set(ByVal Value As String)
				m_PayRef = Value
			End Set
		End Property

		Public Property PayMemo() As String
			Get
				Return m_PayMemo
			End Get
			Set(ByVal Value As String)
				m_PayMemo = Value
			End Set
		End Property

		Public Property PayRetainer() As Double
			Get
				Return m_PayRetainer
			End Get
			Set(ByVal Value As Double)
				m_PayRetainer = Value
			End Set
		End Property

		Public Property ClientID() As String
			Get
				Return m_ClientID
			End Get
			Set(ByVal Value As String)
				m_ClientID = Value
			End Set
		End Property

		Public Property PayLateFee() As Double
			Get
				Return m_PayLateFee
			End Get
			Set(ByVal Value As Double)
				m_PayLateFee = Value
			End Set
		End Property

		Public Property ProjectID() As String
			Get
				Return m_ProjectID
			End Get
			Set(ByVal Value As String)
				m_ProjectID = Value
			End Set
		End Property

		Public Property InvoiceNo() As String
			Get
				Return m_InvoiceNo
			End Get
			Set(ByVal Value As String)
				m_InvoiceNo = Value
			End Set
		End Property

		Public Property PayEnteredBy() As String
			Get
				Return m_PayEnteredBy
			End Get
			Set(ByVal Value As String)
				m_PayEnteredBy = Value
			End Set
		End Property

		Public Property PayModifiedBy() As String
			Get
				Return m_PayModifiedBy
			End Get
			Set(ByVal Value As String)
				m_PayModifiedBy = Value
			End Set
		End Property

		Public Property PayLastModifiedOn() As String
			Get
				Return m_PayLastModifiedOn
			End Get
			Set(ByVal Value As String)
				m_PayLastModifiedOn = Value
			End Set
		End Property

		''' <summary>
		''' An Int32 key, separate from the Guid PayID; it defaults to 0.
		''' </summary>
		Public Property PayOldID() As Int32
			Get
				Return m_PayOldID
			End Get
			Set(ByVal Value As Int32)
				m_PayOldID = Value
			End Set
		End Property

		Public Property LastUpdated() As Date
			Get
				Return m_LastUpdated
			End Get
			Set(ByVal Value As Date)
				m_LastUpdated = Value
			End Set
		End Property


		Public Property PayNotes() As String
			Get
				Return m_PayNotes
			End Get
			Set(ByVal Value As String)
				m_PayNotes = Value
			End Set
		End Property
	End Class
#End Region

End Namespace
