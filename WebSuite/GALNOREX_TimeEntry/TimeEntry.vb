' Records one employee's hours against a project activity in a TimeEntry table over OLE DB, for
' Access or SQL back ends, and adjusts the Project row's cost and billing totals on insert and
' delete. Callers set the project, activity and employee DataTables (which also fill the IDs),
' plus hours, rates and flags, then call InsertTimeEntry, UpdateTimeEntry, DeleteTimeEntry or
' GetTimeEntryDetails. Insert checks project rules and control hours and fills defaults. It may
' then split one request into a billable part within the contract plus a non-billable rest, or a
' regular part plus an overtime part. Outcomes come back through ReturnMessage, ErrorMessage and
' InsertedGUIDArray.
Imports System
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports System.configuration
Imports System.Web
Imports System.Security.Principal
Imports System.Web.Security
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Object

Namespace GALNOREX_TimeEntry
''' <summary>
''' Holds the state of one time entry in private fields. Save, update and load all read or overwrite
''' these same fields, so values left by an earlier call carry into the next one unless the caller
''' resets them.
''' </summary>
Public Class TimeEntry
    ''' <summary>
    ''' GUID text of the entry. UpdateTimeEntry, the parameterless DeleteTimeEntry and
    ''' GetTimeEntryDetails called without an argument all parse it with New Guid, so it must be
    ''' valid GUID text before those calls.
    ''' </summary>
    Private _TEID As String = String.Empty
    Private _EmployeeID As String = String.Empty
    Private _ProjectID As String = String.Empty
    Private _ActivityID As String = String.Empty
    Private _TEDescription As String = String.Empty
    Private _TEDate As Date = Nothing
    ''' <summary>
    ''' Billable flag in VB Boolean form: -1 is billable and 0 is not. Code elsewhere compares it
    ''' with True and assigns False to it, which store as -1 and 0.
    ''' </summary>
    Private _TEBill As Integer = -1
    Private _TEBillRate As Double = 0
    Private _TEBillStatus As String = String.Empty
    Private _TEMemo As String = String.Empty
    Private _TransactionID As String = String.Empty
    Private _TECostRate As Double = 0
    ''' <summary>
    ''' Nonzero marks extra work, but the comparisons with True in UpdateProjectTable match only -1.
    ''' InsertTimeEntry sends extra-work entries past the contract step and straight into the
    ''' overtime path.
    ''' </summary>
    Private _TEXtraWork As Integer = 0
    'Extra Work--> 0-Not Extra Work Hours, -1-Extra Work Hours  
    'Note:- Suppose 8 hrs are logged, if only 7 hrs are allocated then ExtraWork shall be True-(ExtraHours =8-7)
    Private _ExtraHours As Double = 0
    Private _TransNumOld As Integer = 0
    Private _ProjectName As String
    ''' <summary>
    ''' Integer store behind the Boolean IsOverTime property. True arrives as -1, and any nonzero
    ''' value reads back as True. SaveRecord refuses to write a row while this is nonzero and
    ''' overtime entry is disallowed.
    ''' </summary>
    Private _TEOT As Integer = 0
    ''' <summary>
    ''' Kept at -1 when a memo is present and 0 otherwise by the Memo setter, UpdateTimeEntry and
    ''' InsertTimeEntry.
    ''' </summary>
    Private _TEMemoExists As Integer = 0
    Private _TEFlag1 As Integer = 0
    Private _TEFlag2 As Integer = 0
    Private _TEFlag3 As Integer = 0
    Private _TEPosted As Integer = 0
    Private _TETax1 As Double = 0
    Private _TETax2 As Double = 0
    Private _TETax3 As Double = 0
    ''' <summary>
    ''' Starts at -1. InsertTimeEntry sets it to 0 when the project has NoTax set or when all three
    ''' tax rates are zero; otherwise it keeps its value.
    ''' </summary>
    Private _TETaxFlag As Integer = -1
    ''' <summary>
    ''' 99 means not set. While it is 99, SaveRecord and UpdateTimeEntry skip the column, so the
    ''' stored or default value stays. Setting the Boolean property replaces 99 with -1 or 0.
    ''' </summary>
    Private _ShowMemoOnInvoice As Integer = 99
    ''' <summary>
    ''' Follows the same 99 rule as the invoice flag, for the journal column.
    ''' </summary>
    Private _ShowMemoOnJournal As Integer = 99
    Private _VendorBillID As String = String.Empty
    ''' <summary>
    ''' aHours and TEHours are stored separately, and each is rounded with RedoHours on save. The
    ''' control-hour checks add aHours to the logged total, UpdateProjectTable receives TEHours, and
    ''' the overtime split feeds aHours to CalculateCompTimeOverTime.
    ''' </summary>
    Private _aHours As Double = 0.0
    Private _TEHours As Double = 0.0
    Private _isSub As Integer = 0
    ''' <summary>
    ''' Time-slot numbers produced by GetTimeSlotValue from the DateTime StartTime and StopTime
    ''' properties during insert and update. GetTimeEntryDetails converts the stored slots back into
    ''' those DateTime fields.
    ''' </summary>
    Private _StartTime As Integer = 0
    Private _StopTime As Integer = 0
    Private _TECompTime As Integer = 0
    Private _LastUpdated As Date = Nothing
    Private _ApprovedBy As String = String.Empty
    Private _QBLinkID As String = String.Empty
    Private _ApprovalStatus As Integer = 0
    ''' <summary>
    ''' Written to the WUD column of each row that SaveRecord inserts; nothing in this class changes
    ''' it.
    ''' </summary>
    Private _WUD As Double = 1
    Private _SBALinkID As String = String.Empty
    Private _PTLinkID As String = String.Empty
    Private _MYOBLinkID As Integer
    ''' <summary>
    ''' Shared by every adapter, command and helper built here. Fill opens a closed connection by
    ''' itself, but ExecuteScalar and ExecuteNonQuery need an open one. Deletes and the
    ''' recorded-labor query in UpdateProjectTable therefore expect the caller to have opened it.
    ''' </summary>
    Private _Connection As OleDbConnection = Nothing
    Private _databaseType As WebSuite.BQENUMS.DORVEDOR_DataBaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess
    ''' <summary>
    ''' _dt_TE, _da_TE and _cb_TE form the working set for SaveRecord and UpdateTimeEntry.
    ''' GetTEDataTableSchema rebuilds all three together, so the adapter's generated commands always
    ''' match the last SELECT. _ds_TE holds only the rows loaded by GetTimeEntryDetails.
    ''' </summary>
    Private _ds_TE As DataSet = Nothing
    Private _dt_TE As DataTable = Nothing
    Private _da_TE As OleDbDataAdapter = Nothing
    Private _cb_TE As OleDbCommandBuilder = Nothing
    Private _ProjectTable As DataTable = Nothing
    Private _ActivityTable As DataTable = Nothing
    Private _EmployeeTable As DataTable = Nothing
    Private _ErrorMessage As String = String.Empty
    Private _ReturnMessage As String = String.Empty
    ''' <summary>
    ''' Passed to RatesForTimeEntry before each rate lookup in insert and update.
    ''' </summary>
    Private _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL As Boolean = False
    Private _GeneralTEFunction As GeneralTimeEntry = Nothing
    ''' <summary>
    ''' Both default to the moment the object is created. Insert and update convert only their time
    ''' of day into slot numbers, so a caller that never sets them gets the creation time converted.
    ''' </summary>
    Private _sstartTime As DateTime = Now
    Private _sstopTime As DateTime = Now
    ''' <summary>
    ''' Rounding step, in hours, handed to RedoHours and GetTimeSlotValue.
    ''' </summary>
    Private _minTimeIncr As Double = 0.25
    ''' <summary>
    ''' When False, SaveRecord returns False without writing any row whose TEOT is nonzero.
    ''' </summary>
    Private _allowOTEntry As Boolean = True
    Private _calCompTimeOtime As CalculateCompTimeOverTime = Nothing
    Private _objCorrectrates As RatesForTimeEntry = Nothing

    Private _objEmpProjData As GALNOREX_EmployeeProjectData.EmployeeProjectData = Nothing

    Private _TEOther1 As String = String.Empty
    ''' <summary>
    ''' Slot size passed as text to GetTimeSlotValue together with the minimum increment.
    ''' </summary>
    Private _SSTimeIncr As String = "15"
    ''' <summary>
    ''' Set by UpdateProjectTable when StopatLimit blocks an entry. InsertTimeEntry reads it,
    ''' returns False and clears it again.
    ''' </summary>
    Private _IsContractAmountExceeding As Boolean = False
    ''' <summary>
    ''' Builds the helper objects on the same connection and loads the TimeEntry schema with WHERE
    ''' 1=2. That query returns no rows, so _dt_TE has its columns before the first save.
    ''' </summary>
    Public Sub New(ByVal Connection As OleDbConnection, _
                   ByVal DatabaseType As WebSuite.BQENUMS.DORVEDOR_DataBaseType)
        _Connection = Connection
        _databaseType = DatabaseType
        _ds_TE = New DataSet
        _dt_TE = New DataTable
        _GeneralTEFunction = New GeneralTimeEntry(Connection)
        _calCompTimeOtime = New CalculateCompTimeOverTime(Connection, DatabaseType)
        _objCorrectrates = New RatesForTimeEntry(Connection)
        _objEmpProjData = New GALNOREX_EmployeeProjectData.EmployeeProjectData(Connection, DatabaseType)
        GetTEDataTableSchema("SELECT * FROM TimeEntry WHERE 1=2")
    End Sub
    ''' <summary>
    ''' Write-only. It is read at save time by RedoHours and by the slot conversion, so set it
    ''' before calling Insert or Update.
    ''' </summary>
    Public WriteOnly Property MinimumTimeIncrement() As Double
        Set(ByVal value As Double)
            _minTimeIncr = value
        End Set
    End Property
    Public WriteOnly Property AllowOverTime() As Boolean
        Set(ByVal value As Boolean)
            _allowOTEntry = value
        End Set
    End Property
    Public Property SSTimeIncr() As String
        Get
            Return _SSTimeIncr
        End Get
        Set(ByVal value As String)
            _SSTimeIncr = value
        End Set
    End Property
    ''' <summary>
    ''' Only the time of day is used, through ToLongTimeString. The overtime split also adds the
    ''' regular hours to this value to find where the first row stops.
    ''' </summary>
    Public Property StartTime() As DateTime
        Get
            Return _sstartTime
        End Get
        Set(ByVal value As DateTime)
            _sstartTime = value
        End Set
    End Property
    Public Property StopTime() As DateTime
        Get
            Return _sstopTime
        End Get
        Set(ByVal value As DateTime)
            _sstopTime = value
        End Set
    End Property
    Public Property ProjectTable() As DataTable
        Get
            Return _ProjectTable
        End Get
        Set(ByVal value As DataTable)
            ' Setting the table also copies ProjectID and ProjectName from row 0, so an empty
            ' table throws here. Insert, update and the contract check read further columns from
            ' the same row: PreventTEEL, StopatLimit, SkipTEEVal, ProjectConType, NoTax,
            ' AutoApproveTE, StopatCtrlHrs and the contract totals.
            _ProjectTable = value
            _ProjectID = _ProjectTable.Rows(0).Item("ProjectID")
            _ProjectName = _ProjectTable.Rows(0).Item("ProjectName")
        End Set
    End Property
    Public Property ActivityTable() As DataTable
        Get
            Return _ActivityTable
        End Get
        Set(ByVal value As DataTable)
            ' Copies ActivityID from row 0. InsertTimeEntry later reads AC_Memo, Tax1_Rate to
            ' Tax3_Rate and ActivityDescription from the same row.
            _ActivityTable = value
            _ActivityID = _ActivityTable.Rows(0).Item("ActivityID")
        End Set
    End Property
    Public Property EmployeeTable() As DataTable
        Get
            Return _EmployeeTable
        End Get
        Set(ByVal value As DataTable)
            ' Copies EmployeeID from row 0. The table itself is passed on to the rate lookup and
            ' to the overtime calculator.
            _EmployeeTable = value
            _EmployeeID = _EmployeeTable.Rows(0).Item("EmployeeID")
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _TEDescription
        End Get
        Set(ByVal value As String)
            _TEDescription = value
        End Set
    End Property
    Public Property TEOther1() As String
        Get
            Return _TEOther1
        End Get
        Set(ByVal value As String)
            _TEOther1 = value
        End Set
    End Property
    Public Property TEID() As String
        Get
            Return _TEID
        End Get
        Set(ByVal value As String)
            _TEID = value
        End Set
    End Property
    Public Property EmployeeID() As String
        Get
            Return _EmployeeID
        End Get
        Set(ByVal value As String)
            _EmployeeID = value
        End Set
    End Property
    Public Property ProjectID() As String
        Get
            Return _ProjectID
        End Get
        Set(ByVal value As String)
            ' Setting the ID alone leaves ProjectTable, and with it ProjectName and the project
            ' rules, describing whatever project was set there.
            _ProjectID = value
        End Set
    End Property
    Public Property ActivityID() As String
        Get
            Return _ActivityID
        End Get
        Set(ByVal value As String)
            _ActivityID = value
        End Set
    End Property
    Public ReadOnly Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
    End Property
    Public Property TEDate() As Date
        Get
            Return _TEDate
        End Get
        Set(ByVal value As Date)
            _TEDate = value
        End Set
    End Property

    Public Property Billable() As Integer
        Get
            Return _TEBill
        End Get
        Set(ByVal value As Integer)
            _TEBill = value
        End Set
    End Property
    Public Property BillRate() As Double
        Get
            Return _TEBillRate
        End Get
        Set(ByVal value As Double)
            _TEBillRate = value
        End Set
    End Property
    Public Property CostRate() As Double
        Get
            Return _TECostRate
        End Get
        Set(ByVal value As Double)
            _TECostRate = value
        End Set
    End Property
    Public Property BillStatus() As String
        Get
            Return _TEBillStatus
        End Get
        Set(ByVal value As String)
            _TEBillStatus = value
        End Set
    End Property
    Public Property Memo() As String
        Get
            Return _TEMemo
        End Get
        Set(ByVal value As String)
            ' Keeps TEMemoExists in step with the text. The value must not be Nothing, because
            ' Length is read from it.
            _TEMemo = value
            If _TEMemo.Length > 0 Then
                _TEMemoExists = -1
            Else
                _TEMemoExists = 0
            End If
        End Set
    End Property
    Public Property ExtraWork() As Integer
        Get
            Return _TEXtraWork
        End Get
        Set(ByVal value As Integer)
            _TEXtraWork = value
        End Set
    End Property
    Public Property IsOverTime() As Boolean
        Get
            ' Any nonzero stored value reads back as True.
            Return _TEOT
        End Get
        Set(ByVal value As Boolean)
            _TEOT = value
        End Set
    End Property
    Public Property Flag1() As Integer
        Get
            Return _TEFlag1
        End Get
        Set(ByVal value As Integer)
            _TEFlag1 = value
        End Set
    End Property
    Public Property Flag2() As Integer
        Get
            Return _TEFlag2
        End Get
        Set(ByVal value As Integer)
            _TEFlag2 = value
        End Set
    End Property
    Public Property Flag3() As Integer
        Get
            Return _TEFlag3
        End Get
        Set(ByVal value As Integer)
            _TEFlag3 = value
        End Set
    End Property
    ''' <summary>
    ''' Maps to TEPosted. InsertTimeEntry treats any nonzero value as approved (-1). With 0, the
    ''' project's AutoApproveTE setting decides.
    ''' </summary>
    Public Property IsApproved() As Integer
        Get
            Return _TEPosted
        End Get
        Set(ByVal value As Integer)
            _TEPosted = value
        End Set
    End Property
    Public Property ApprovedBy() As String
        Get
            Return _ApprovedBy
        End Get
        Set(ByVal value As String)
            _ApprovedBy = value
        End Set
    End Property
    Public Property ApprovalStatus() As Integer
        Get
            Return _ApprovalStatus
        End Get
        Set(ByVal value As Integer)
            _ApprovalStatus = value
        End Set
    End Property
    Public Property Tax1() As Double
        Get
            Return _TETax1
        End Get
        Set(ByVal value As Double)
            _TETax1 = value
        End Set
    End Property
    Public Property Tax2() As Double
        Get
            Return _TETax2
        End Get
        Set(ByVal value As Double)
            _TETax2 = value
        End Set
    End Property
    Public Property Tax3() As Double
        Get
            Return _TETax3
        End Get
        Set(ByVal value As Double)
            _TETax3 = value
        End Set
    End Property
    Public Property ShowMemoOnInvoice() As Boolean
        Get
            ' Returns True while the field still holds the 99 "not set" marker.
            Return _ShowMemoOnInvoice
        End Get
        Set(ByVal value As Boolean)
            _ShowMemoOnInvoice = value
        End Set
    End Property
    Public Property ShowMemoOnJournal() As Boolean
        Get
            Return _ShowMemoOnJournal
        End Get
        Set(ByVal value As Boolean)
            _ShowMemoOnJournal = value
        End Set
    End Property
    Public Property VendorBillID() As String
        Get
            Return _VendorBillID
        End Get
        Set(ByVal value As String)
            _VendorBillID = value
        End Set
    End Property
    Public Property aHours() As Double
        Get
            Return _aHours
        End Get
        Set(ByVal value As Double)
            _aHours = value
        End Set
    End Property
    Public Property TEHours() As Double
        Get
            Return _TEHours
        End Get
        Set(ByVal value As Double)
            _TEHours = value
        End Set
    End Property
    Public Property IsSub() As Integer
        Get
            Return _isSub
        End Get
        Set(ByVal value As Integer)
            _isSub = value
        End Set
    End Property
    Public Property IsCompTime() As Integer
        Get
            Return _TECompTime
        End Get
        Set(ByVal value As Integer)
            _TECompTime = value
        End Set
    End Property
    ''' <summary>
    ''' Filled from exceptions caught in LockAtContractAmount and SaveRecord. No method clears it,
    ''' so it keeps the last error until the object is replaced.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' Status text of the last operation. Most methods overwrite it, but the contract split in
    ''' InsertTimeEntry prepends its notice to whatever text is already there.
    ''' </summary>
    Public ReadOnly Property ReturnMessage() As String
        Get
            Return _ReturnMessage
        End Get
    End Property
    Public WriteOnly Property IGNORE_OTRatesFor_COMP_VAC_SICK_HOL() As Boolean
        Set(ByVal value As Boolean)
            _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = value
        End Set
    End Property
    Public Property GeneralTimeEntry() As GeneralTimeEntry
        Get
            Return _GeneralTEFunction
        End Get
        Set(ByVal value As GeneralTimeEntry)
            ' Replacing this helper changes the one GetTimeEntryDetails uses to turn stored slots
            ' back into times.
            _GeneralTEFunction = value
        End Set
    End Property
    Public Property ComputeCompTime() As CalculateCompTimeOverTime
        Get
            Return _calCompTimeOtime
        End Get
        Set(ByVal value As CalculateCompTimeOverTime)
            ' May be set to Nothing; insert and update recreate it on the same connection when
            ' they find it missing.
            _calCompTimeOtime = value
        End Set
    End Property
    Public Property GetCorrectRates() As RatesForTimeEntry
        Get
            Return _objCorrectrates
        End Get
        Set(ByVal value As RatesForTimeEntry)
            ' Unlike the other two helpers, nothing recreates this one if it is set to Nothing.
            _objCorrectrates = value
        End Set
    End Property
    Private _InsertedGUIDArray As String = String.Empty
    ''' <summary>
    ''' Comma-separated GUIDs of the rows created by the last InsertTimeEntry call, in save order.
    ''' Each insert resets it to empty, and SaveTracked removes the last GUID when that row's save
    ''' fails.
    ''' </summary>
    Public Property InsertedGUIDArray() As String
        Get
            Return _InsertedGUIDArray
        End Get
        Set(ByVal value As String)
            _InsertedGUIDArray = value
        End Set
    End Property
    ''' <summary>
    ''' Fill appends to _dt_TE without clearing it, so callers that need only the new result must
    ''' clear the table first. The command builder derives the INSERT and UPDATE commands from this
    ''' SELECT, so the last SQL passed here decides what the next _da_TE.Update writes.
    ''' </summary>
    Private Sub GetTEDataTableSchema(ByVal sql As String)
        _da_TE = New OleDbDataAdapter(sql, _Connection)
        _da_TE.Fill(_dt_TE)
        _cb_TE = New OleDbCommandBuilder(_da_TE)
    End Sub
    ''' <summary>
    ''' Returns True when project settings refuse the entry, leaving the reason in ReturnMessage.
    ''' Any path that reaches the end without a Return yields False, and so does a caught exception,
    ''' which only sets ErrorMessage. That includes a missing column in ProjectTable.
    ''' </summary>
    Private Function LockAtContractAmount() As Boolean
        Try
            Dim ContractAmt As Double
            ' A DBNull amount counts as 0, both here and for the two amounts below.
            If Not IsDBNull(_ProjectTable.Rows(0).Item("calc_TotalLaborBillAmtWOExtra")) = True Then
                ContractAmt = _ProjectTable.Rows(0).Item("calc_TotalLaborBillAmtWOExtra")
            Else
                ContractAmt = 0
            End If
            Dim ExpnsAmt As Double
            If Not IsDBNull(_ProjectTable.Rows(0).Item("calc_TotNonReimbExpCost")) = True Then
                ExpnsAmt = _ProjectTable.Rows(0).Item("calc_TotNonReimbExpCost")
            Else
                ExpnsAmt = 0
            End If
            Dim ProjConstAmt As Double
            If Not IsDBNull(_ProjectTable.Rows(0).Item("ProjectConAmt")) = True Then
                ProjConstAmt = _ProjectTable.Rows(0).Item("ProjectConAmt")
            Else
                ProjConstAmt = 0
            End If


            ' A PreventTEEL value of -1 refuses every entry, whatever the budget.
            If (_ProjectTable.Rows(0).Item("PreventTEEL") = -1) Then
                _ReturnMessage = "You cannot record entries, because Prevent TE/EL rule is set ON for the selected project."
                Return True
            End If
            ' Over budget means a nonzero contract no larger than labor billed plus
            ' non-reimbursable expenses. For example, a contract of 1000 with 900 billed and 150
            ' in expenses gives 1000 <= 1050, so it is over budget. A contract of 0 never counts
            ' as over.
            If (ProjConstAmt <> 0 AndAlso ProjConstAmt <= ContractAmt + ExpnsAmt) Then
                If (_ProjectTable.Rows(0).Item("StopatLimit") = -1) Then
                    _ReturnMessage = "Settings for this project prevent entries when over-budget."
                    Return True
                ElseIf _ProjectTable.Rows(0).Item("StopatLimit") = 0 And _ProjectTable.Rows(0).Item("SkipTEEVal") = 0 Then


                    If (_ProjectTable.Rows(0).Item("ProjectConType") <> "Hourly") Then
                        If _TEBill = -1 Then _TEBill = False
                        _ReturnMessage = "You have exceeded the contract amount.BillQuick Web Suite will adjust the hours to fit within the contract and if applicable  a Non-Billable time entry will be added for the remaining time. "
                    End If
                    Return False
                ElseIf (_ProjectTable.Rows(0).Item("StopatLimit") = 0 And _ProjectTable.Rows(0).Item("SkipTEEVal") = -1) Then
                    Return False
                End If
            End If
        Catch ex As Exception
            _ErrorMessage = ex.Message
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Inserts one TimeEntry row from the current fields and returns True on success. It returns
    ''' False when an overtime entry is disallowed. It also returns False, leaving the message in
    ''' ErrorMessage, when any step throws, because the catch leaves the default return value.
    ''' </summary>
    Private Function SaveRecord(Optional ByVal pGUID As String = "") As Boolean
        If _allowOTEntry = False And _TEOT <> 0 Then Return False
        Try
            ' Reloading the empty schema rebuilds the adapter and its generated INSERT. Rows from
            ' earlier saves stay in _dt_TE but are Unchanged after their own Update, so only the
            ' new row is written.
            GetTEDataTableSchema("SELECT * FROM TimeEntry WHERE 1=2;")
            Dim _dr_TE As DataRow = _dt_TE.NewRow

            'Assign TEID
            If (pGUID <> "") Then
                ' Uses the caller's GUID so the row ID matches the one already added to
                ' InsertedGUIDArray. Text that is not a GUID throws and is caught below.
                _dr_TE("TEID") = New Guid(pGUID)
            Else
                _dr_TE("TEID") = System.Guid.NewGuid
            End If

            'Assign EmployeeID
            _dr_TE("EmployeeID") = _EmployeeID
            'Assign ProjectID
            _dr_TE("ProjectID") = _ProjectID
            'Assign ActivityID
            _dr_TE("ActivityID") = _ActivityID
            ' Assign THours
            _dr_TE("TEHours") = GeneralTimeEntry.RedoHours(_TEHours, _minTimeIncr)
            ' Both hour columns, TEHours just above and aHours here, are rounded to the minimum
            ' increment before storage.
            _dr_TE("aHours") = GeneralTimeEntry.RedoHours(_aHours, _minTimeIncr)
            ' Empty optional text is skipped and left DBNull or at its database default. The memo,
            ' project name, approver, TEOther1 and vendor bill below follow the same rule.
            If _TEDescription <> "" Then
                _dr_TE("TEDescription") = _TEDescription

            End If
            'Assign TEDate
            _dr_TE("TEDate") = _TEDate
            'Assign TEBill
            _dr_TE("TEBill") = _TEBill
            ' Assign  TEBillRate
            _dr_TE("TEBillRate") = _TEBillRate
            'Assign TEBillStatus

            If _TEBillStatus = "" Then
                ' An empty billing status becomes N. The field itself is changed, so later saves
                ' from this instance also write N.
                _TEBillStatus = "N"
            End If
            _dr_TE("TEBillStatus") = _TEBillStatus

            If _TEMemo <> "" Then
                ' Assign  TEMemo
                _dr_TE("TEMemo") = _TEMemo

            End If
            'Assign  TECostRate
            _dr_TE("TECostRate") = _TECostRate
            'Assign  TEXtraWork
            _dr_TE("TEXtraWork") = _TEXtraWork
            If _ProjectName <> "" Then
                'Assign  ProjectName
                _dr_TE("ProjectName") = _ProjectName

            End If
            'Assign  TEOT
            _dr_TE("TEOT") = _TEOT
            'Assign  TECompTime
            _dr_TE("TECompTime") = _TECompTime
            'Assign  TEMemoExists
            _dr_TE("TEMemoExists") = _TEMemoExists
            'Assign  TEFlag1
            _dr_TE("TEFlag1") = _TEFlag1
            'Assign  TEFlag2
            _dr_TE("TEFlag2") = _TEFlag2
            'Assign  TEFlag3
            _dr_TE("TEFlag3") = _TEFlag3
            'Assign  TEPosted
            _dr_TE("TEPosted") = _TEPosted
            'Assign  TETax1
            _dr_TE("TETax1") = _TETax1
            'Assign  TETax2
            _dr_TE("TETax2") = _TETax2
            'Assign  TETax3
            _dr_TE("TETax3") = _TETax3
            'Assign  TETaxFlag
            _dr_TE("TETaxFlag") = _TETaxFlag
            'Assign  IsSub
            _dr_TE("IsSub") = _isSub
            'Assign  StartTime
            _dr_TE("StartTime") = _StartTime
            'Assign  StopTime
            _dr_TE("StopTime") = _StopTime

            'Assign  ShowMemoOnInvoice 
            If _ShowMemoOnInvoice <> 99 Then
                _dr_TE("ShowMemoOnInvoice") = _ShowMemoOnInvoice
            End If
            'Assign  ShowMemoOnJournal 
            If _ShowMemoOnJournal <> 99 Then
                _dr_TE("ShowMemoOnJournal") = _ShowMemoOnJournal
            End If
            ' VendorBillID must be GUID text; anything else throws into the catch and the row is
            ' not saved.
            If _VendorBillID <> "" Then

                'Assign  VendorBillID()
                _dr_TE("VendorBillID") = New Guid(_VendorBillID)
            End If
            _dr_TE("WUD") = _WUD
            'Assign  LastUpdated
            _dr_TE("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
            If _ApprovedBy <> "" Then


                'Assign  ApprovedBy
                _dr_TE("ApprovedBy") = _ApprovedBy
            End If
            'Assign  ApprovalStatus
            _dr_TE("ApprovalStatus") = _ApprovalStatus
            'Assign  TEOther1
            If _TEOther1 <> String.Empty Then
                If _TEOther1 <> "" Then
                    _dr_TE("TEOther1") = _TEOther1
                End If
            End If
            ' Add followed by Update sends the single INSERT. A database error is caught below,
            ' and the function then returns False.
            _dt_TE.Rows.Add(_dr_TE)
            _da_TE.Update(_dt_TE)

            _ReturnMessage = "Data saved successfully."
            Return True
        Catch ex As Exception
            _ErrorMessage = "Error:--- " & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Saves a row with the given ID and drops that ID from the end of InsertedGUIDArray when
    ''' the row is not saved.
    ''' </summary>
    Private Function SaveTracked(ByVal pGUID As String) As Boolean
        If SaveRecord(pGUID) Then Return True
        ' Cuts the failed GUID and the comma before it off the end, which assumes it was the last
        ' entry added. For example, with "A,B" and B 36 characters long, the length 73 becomes 73
        ' − 36 − 1 = 36, leaving "A". With a single GUID the length becomes −1, Max gives 0, and
        ' the list becomes empty.
        _InsertedGUIDArray = _InsertedGUIDArray.Substring(0, System.Math.Max(0, _InsertedGUIDArray.Length - pGUID.Length - 1))
        Return False
    End Function
    ''' <summary>
    ''' Adjusts the project's stored cost and billing totals by lv_Time hours. For a new billable
    ''' entry that would exceed the contract, it cuts lv_Time to what still fits. Results come back
    ''' through fields: _TEHours gets the hours kept, _ExtraHours the hours cut off, _TEBill may
    ''' drop to 0, and _IsContractAmountExceeding flags a block. Returns True only when hours were
    ''' cut off.
    ''' </summary>
    Private Function UpdateProjectTable(ByVal lv_Time As Double, _
                                        Optional ByVal isDelete As Boolean = False, _
                                        Optional ByVal pBillRate As Double = 0, _
                                        Optional ByVal pCostRate As Double = 0) As Boolean

        Dim lv_ProjConID As String = "0.0"
        Dim lv_Amt1 As String = "0.0"
        Dim lv_Amt2 As String = "0.0"
        Dim lv_Amt3 As String = "0.0"
        Dim lv_sqlExp As String = String.Empty
        Dim lv_sqlOverhead As String = String.Empty
        Dim lv_sqlRec As String = String.Empty
        Dim lv_ExpCost As String = String.Empty
        Dim lv_sql As String = String.Empty
        Dim lv_CurCont As String = "0.0"
        Dim lv_TotReimbExpCost As String = "0.0"
        Dim lv_ExpCost1 As String = String.Empty
        Dim AmtRemaining As Double = 0
        Dim lv_REExpAmt As Double = 0
        Dim lv_CostAmt As Double = 0
        Dim lv_TotLabCost As String = "0.0"
        Dim lv_TotExtLabCost As String = "0.0"
        Dim lv_TotLabAmt As String = "0.0"
        Dim lv_sub As String = "0.0"
        Dim lv_BilAmt As String = "0.0"
        Dim lv_OTBilAmt As String = "0.0"
        Dim lv_BilAmtOVal As String = "0.0"
        Dim lv_TotalAmtBillable As String = "0.0"
        Dim SecondPartConbillRate As Double = 0
        Dim FirsPartconHours As Double = 0
        Dim lv_dsP As New DataSet
        Dim lv_daP As OleDbDataAdapter
        Dim lv_cbP As OleDbCommandBuilder

        Dim currentProjectRow As DataRow()
        lv_sql = "SELECT ProjectID,SkipTEEVal,ProjectConAmt,ProjectConType,calc_TotLaborCostWOExtra,calc_TotLaborCostExtra,calc_TotalLaborCostAmt" & _
                 ",ProjectCost,calc_TotalLaborBillAmtWOExtra,calc_TotalExtraLaborBillAmt,calc_TotalAmtBillable" & _
                 ",calc_TotNonReimbExpCost,calc_TotalExpCostAmt,calc_TotalExpBillAmt,calc_TotalLaborBillAmt, StopatLimit " & _
                 "FROM PROJECT WHERE ProjectID = ?;"
        lv_daP = New OleDbDataAdapter(lv_sql, _Connection)
        lv_daP.SelectCommand.Parameters.AddWithValue("@ProjectID", _ProjectID)
        lv_cbP = New OleDbCommandBuilder(lv_daP)
        lv_daP.Fill(lv_dsP, "Proj")
        ' Rows(0) assumes the project exists; an unknown ProjectID throws here, and nothing in
        ' this method catches it.
        lv_ProjConID = lv_dsP.Tables("Proj").Rows(0).Item("ProjectConType")
        ' Only contract types other than Hourly, Marketing, Overhead, Recurring and Recurring +
        ' Expense, compared in any case, get a contract check or a totals update. For those five
        ' types the method only sets _TEHours and _ExtraHours and returns False.
        If UCase(lv_ProjConID) <> "HOURLY" And UCase(lv_ProjConID) <> "MARKETING" And _
            UCase(lv_ProjConID) <> "OVERHEAD" And UCase(lv_ProjConID) <> "RECURRING" And UCase(lv_ProjConID) <> "RECURRING + EXPENSE" Then

            currentProjectRow = lv_dsP.Tables("Proj").Select("ProjectID = " & "'" & _ProjectID & "'")
            If currentProjectRow.Length > 0 Then
                'Need To Cutoff
                SecondPartConbillRate = 0
                ' Each total is read as text with & "", so DBNull becomes empty and is then
                ' replaced by "0". The running totals stay strings and are converted with CDbl
                ' wherever they are used.
                lv_CurCont = lv_dsP.Tables("Proj").Rows(0).Item("ProjectConAmt") & ""
                If lv_CurCont = "" Then lv_CurCont = "0"
                lv_TotLabCost = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotLaborCostWOExtra") & ""
                If lv_TotLabCost = "" Then lv_TotLabCost = "0"
                lv_TotExtLabCost = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotLaborCostExtra") & ""
                If lv_TotExtLabCost = "" Then lv_TotExtLabCost = "0"
                lv_TotLabAmt = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotalLaborCostAmt") & ""
                If lv_TotLabAmt = "" Then lv_TotLabAmt = "0"
                lv_sub = lv_dsP.Tables("Proj").Rows(0).Item("ProjectCost") & ""
                If lv_sub = "" Then lv_sub = "0"
                lv_BilAmt = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotalLaborBillAmtWOExtra") & ""
                If lv_BilAmt = "" Then lv_BilAmt = "0"
                lv_OTBilAmt = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotalExtraLaborBillAmt") & ""
                If lv_OTBilAmt = "" Then lv_OTBilAmt = "0"

                'calc_TotalLaborBillAmt
                lv_BilAmtOVal = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotalLaborBillAmt") & ""
                If lv_BilAmtOVal = "" Then lv_BilAmtOVal = "0"

                lv_TotalAmtBillable = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotalAmtBillable") & ""
                If lv_TotalAmtBillable = "" Then lv_TotalAmtBillable = "0"

                lv_TotReimbExpCost = lv_dsP.Tables("Proj").Rows(0).Item("calc_TotNonReimbExpCost") & ""
                If lv_TotReimbExpCost = "" Then lv_TotReimbExpCost = "0"

                ' First estimate of the room left in the contract. The billable path below
                ' replaces it with the contract minus the labor already recorded.
                AmtRemaining = (CDbl(lv_CurCont) - (CDbl(lv_BilAmt) + CDbl(lv_TotReimbExpCost)))

                Dim sqlEx As OleDbCommand
                ' Labor amount already recorded for the project: the sum of aHours times bill rate
                ' over its time entries, without tax.
                sqlEx = New OleDbCommand("SELECT Sum(Ahours*TEBillRate)" & _
                                "FROM Timeentry WHERE  ProjectID = ?", _Connection)
                sqlEx.Parameters.AddWithValue("@ProjectID", _ProjectID)
                Dim lvGetActualLabAmt As Double
                ' On delete this stays 0, so the stop-at-limit block and the split below cannot
                ' trigger.
                If (isDelete = False) Then
                    If Not IsDBNull(sqlEx.ExecuteScalar) = True Then
                        lvGetActualLabAmt = sqlEx.ExecuteScalar
                    Else
                        lvGetActualLabAmt = 0
                    End If
                Else
                    lvGetActualLabAmt = 0
                End If


                sqlEx.Dispose()
                sqlEx = Nothing
                ' Blocks when the contract is nonzero, recorded labor already exceeds it and
                ' StopatLimit is set (-1 equals True). The flag tells InsertTimeEntry to return
                ' False. The project totals are not touched.
                If (isDelete = False And CDbl(lv_CurCont) <> 0 And CDbl(lv_CurCont) < lvGetActualLabAmt And lv_dsP.Tables("Proj").Rows(0).Item("StopatLimit") = True) Then
                    _ReturnMessage = " Settings for this Project  prevent time entries when over-budget"
                    _IsContractAmountExceeding = True
                    Return False
                Else
                    Dim blPartLogHrCanBeApplied As Boolean = True

                    ' Only a new, regular, billable entry on a project that does not skip
                    ' validation can be split against the contract.
                    If (isDelete = False And _TEXtraWork = 0 And _TEBill = -1 And lv_dsP.Tables("Proj").Rows(0).Item("SkipTEEVal") = False) Then

                        AmtRemaining = CDbl(lv_CurCont) - lvGetActualLabAmt

                        lv_REExpAmt = lv_Time * _TEBillRate 'expected amount to be applied only on labor

                        ' For example, with a contract of 1000 and 900 recorded, 100 remains.
                        ' Three hours at rate 50 with no tax expect 150, which is more than 100.
                        ' The first part is 100 / 50 = 2 hours, rounded to the session's
                        ' No_Decimals. The second part is 3 − 2 = 1, which is then passed through
                        ' RedoHours. The first part is recomputed as 3 minus the rounded second
                        ' part, so the two always add up to the requested hours.
                        If lv_REExpAmt > AmtRemaining And AmtRemaining > 0 Then
                            FirsPartconHours = AmtRemaining / (_TEBillRate * (1 + (CDbl(_TETax1) + CDbl(_TETax2) + CDbl(_TETax3)) / 100))
                            FirsPartconHours = System.Math.Round(FirsPartconHours, HttpContext.Current.Session("No_Decimals"))
                            SecondPartConbillRate = lv_Time - FirsPartconHours
                            SecondPartConbillRate = Convert.ToDouble(GeneralTimeEntry.RedoHours(SecondPartConbillRate, _minTimeIncr))
                            FirsPartconHours = lv_Time - SecondPartConbillRate
                            lv_Time = FirsPartconHours
                        ElseIf AmtRemaining <= 0 And CDbl(lv_CurCont) <> 0 Then
                            _TEBill = 0
                        End If
                    Else
                        lv_REExpAmt = 0
                    End If
                    'For OVT Entry Or Exta Entry Special case

                    Dim i As Short
                    ' A split entry takes two passes. Pass 0 adds the kept hours' cost, and their
                    ' bill amount including tax, to the regular labor totals. Pass 1 adds only the
                    ' cut-off hours' cost, because that part is saved as non-billable. For
                    ' example, 2 kept hours and 1 cut-off hour at cost 30 and rate 50 add 90 to
                    ' cost but only 100 to billing.
                    If SecondPartConbillRate > 0 And _TEBill = -1 Then
                        For i = 0 To 1
                            Select Case i
                                Case 0
                                    lv_REExpAmt = lv_Time * _TEBillRate * (1 + ((CDbl(_TETax1) + CDbl(_TETax2) + CDbl(_TETax3)) / 100))
                                    lv_CostAmt = lv_Time * _TECostRate

                                    lv_TotLabCost = CDbl(lv_TotLabCost) + lv_CostAmt
                                    lv_BilAmt = CDbl(lv_BilAmt) + lv_REExpAmt


                                Case 1

                                    lv_REExpAmt = SecondPartConbillRate * _TEBillRate * (1 + ((CDbl(_TETax1) + CDbl(_TETax2) + CDbl(_TETax3)) / 100))
                                    lv_CostAmt = SecondPartConbillRate * _TECostRate

                                    lv_TotLabCost = CDbl(lv_TotLabCost) + lv_CostAmt
                            End Select
                            lv_TotLabCost = lv_TotLabCost
                            lv_TotExtLabCost = lv_TotExtLabCost
                            ' The derived totals are rebuilt on each pass. Total labor cost is the
                            ' cost without extra plus the extra cost, and ProjectCost adds the
                            ' total expense cost to that. Total labor bill is the bill without
                            ' extra plus the extra bill, and total billable adds the expense bill
                            ' amount to that.
                            lv_TotLabAmt = CDbl(lv_TotLabCost) + CDbl(lv_TotExtLabCost)
                            lv_ExpCost = currentProjectRow(0).Item("calc_TotalExpCostAmt") & ""
                            If lv_ExpCost = "" Then lv_ExpCost = "0"
                            lv_sub = CDbl(lv_TotLabAmt) + CDbl(lv_ExpCost)
                            lv_BilAmt = lv_BilAmt
                            lv_OTBilAmt = lv_OTBilAmt
                            lv_BilAmtOVal = CDbl(lv_BilAmt) + CDbl(lv_OTBilAmt)
                            lv_ExpCost1 = currentProjectRow(0).Item("calc_TotalExpBillAmt") & ""
                            If lv_ExpCost1 = "" Then lv_ExpCost1 = "0"
                            lv_TotalAmtBillable = CDbl(lv_BilAmtOVal) + CDbl(lv_ExpCost1)
                            With currentProjectRow(0)
                                .BeginEdit()
                                .Item("calc_TotLaborCostWOExtra") = CDec(lv_TotLabCost)
                                .Item("ProjectCost") = CDec(lv_sub)
                                .Item("calc_TotLaborCostExtra") = CDec(lv_TotExtLabCost)
                                .Item("calc_TotalLaborCostAmt") = CDec(lv_TotLabAmt)
                                .Item("calc_TotalLaborBillAmtWOExtra") = CDec(lv_BilAmt)
                                .Item("calc_TotalExtraLaborBillAmt") = CDec(lv_OTBilAmt)
                                .Item("calc_TotalLaborBillAmt") = CDec(lv_BilAmtOVal)
                                .Item("calc_TotalAmtBillable") = CDec(lv_TotalAmtBillable)
                                .EndEdit()
                            End With

                            ' Updating inside the loop writes pass 0's totals first; pass 1 then
                            ' writes the final cumulative values over them.
                            lv_daP.Update(lv_dsP.Tables("Proj"))
                        Next


                    Else
                        ' Single-part path. The billed amount includes the three tax percentages:
                        ' for example, 2 h at rate 50 with taxes 5, 3 and 0 gives 2 × 50 × 1.08 =
                        ' 108.
                        lv_REExpAmt = lv_Time * _TEBillRate * (1 + ((CDbl(_TETax1) + CDbl(_TETax2) + CDbl(_TETax3)) / 100))
                        lv_CostAmt = lv_Time * _TECostRate


                        ' Negating -1 gives Case 1 for billable and 0 for non-billable. A billable
                        ' entry adds cost and bill amount, a non-billable one only cost, each to
                        ' the extra-work or regular totals. Any other TEBill value adds nothing.
                        ' On delete the hours are negative, so 2 h at cost 30 subtracts 60.
                        Select Case -_TEBill
                            Case 1
                                If _TEXtraWork = True Then
                                    lv_TotExtLabCost = CDbl(lv_TotExtLabCost) + lv_CostAmt
                                    lv_OTBilAmt = CDbl(lv_OTBilAmt) + lv_REExpAmt
                                Else
                                    lv_TotLabCost = CDbl(lv_TotLabCost) + lv_CostAmt
                                    lv_BilAmt = CDbl(lv_BilAmt) + lv_REExpAmt
                                End If
                            Case 0
                                If _TEXtraWork = True Then
                                    lv_TotExtLabCost = CDbl(lv_TotExtLabCost) + lv_CostAmt

                                Else
                                    lv_TotLabCost = CDbl(lv_TotLabCost) + lv_CostAmt

                                End If


                        End Select
                        Try
                            If isDelete = True Then
                                lv_CostAmt = lv_Time * pCostRate
                                If _TEBill = True Then
                                    lv_REExpAmt = lv_Time * pBillRate * (1 + ((CDbl(_TETax1) + CDbl(_TETax2) + CDbl(_TETax3)) / 100))
                                Else
                                    lv_REExpAmt = 0
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        lv_TotLabCost = lv_TotLabCost
                        lv_TotExtLabCost = lv_TotExtLabCost
                        lv_TotLabAmt = CDbl(lv_TotLabCost) + CDbl(lv_TotExtLabCost)
                        lv_ExpCost = currentProjectRow(0).Item("calc_TotalExpCostAmt") & ""
                        If lv_ExpCost = "" Then lv_ExpCost = "0"
                        lv_sub = CDbl(lv_TotLabAmt) + CDbl(lv_ExpCost)
                        lv_BilAmt = lv_BilAmt
                        lv_OTBilAmt = lv_OTBilAmt
                        lv_BilAmtOVal = CDbl(lv_BilAmt) + CDbl(lv_OTBilAmt)
                        lv_ExpCost1 = currentProjectRow(0).Item("calc_TotalExpBillAmt") & ""
                        If lv_ExpCost1 = "" Then lv_ExpCost1 = "0"
                        lv_TotalAmtBillable = CDbl(lv_BilAmtOVal) + CDbl(lv_ExpCost1)
                        With currentProjectRow(0)
                            .BeginEdit()
                            .Item("calc_TotLaborCostWOExtra") = CDec(lv_TotLabCost)
                            .Item("ProjectCost") = CDec(lv_sub)
                            .Item("calc_TotLaborCostExtra") = CDec(lv_TotExtLabCost)
                            .Item("calc_TotalLaborCostAmt") = CDec(lv_TotLabAmt)
                            .Item("calc_TotalLaborBillAmtWOExtra") = CDec(lv_BilAmt)
                            .Item("calc_TotalExtraLaborBillAmt") = CDec(lv_OTBilAmt)
                            .Item("calc_TotalLaborBillAmt") = CDec(lv_BilAmtOVal)
                            .Item("calc_TotalAmtBillable") = CDec(lv_TotalAmtBillable)
                            .EndEdit()
                        End With
                        lv_daP.Update(lv_dsP.Tables("Proj"))
                    End If


                    'Update _Project table
                End If

            End If
        End If
        ' _TEHours now holds the kept hours (negative on delete) and _ExtraHours the cut-off part;
        ' InsertTimeEntry reads both right after this call.
        _TEHours = lv_Time
        _ExtraHours = SecondPartConbillRate
        If SecondPartConbillRate > 0 Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Rewrites the existing row identified by TEID from the current fields. PrevHrs is the row's
    ''' hours before the edit, so the control-hour check counts only the change. Returns False when
    ''' the contract lock or the control-hour stop refuses the update. Database errors are not
    ''' caught and reach the caller.
    ''' </summary>
    Public Function UpdateTimeEntry(ByVal PrevHrs As Double) As Boolean
        If LockAtContractAmount() = True Then
            Return False
        End If


        ' The helpers may have been set to Nothing through their properties; they are rebuilt here
        ' on the same connection.
        If _objEmpProjData Is Nothing Then _objEmpProjData = New GALNOREX_EmployeeProjectData.EmployeeProjectData(_Connection, _databaseType)
        If _calCompTimeOtime Is Nothing Then _calCompTimeOtime = New CalculateCompTimeOverTime(_Connection, _databaseType)

        _objEmpProjData.ActivityID = _ActivityID
        _objEmpProjData.EmployeeID = _EmployeeID
        _objEmpProjData.ProjectID = _ProjectID

        ' GetUnits gives the activity's control hours, or Nothing when none apply; in that case
        ' the check below is skipped.
        Dim lvmaxLHr As Object = _objEmpProjData.GetUnits(_ActivityID)

        Dim LoggedHr As Object = _calCompTimeOtime.GetLoggedHours(_EmployeeID, _ProjectID, _ActivityID)
        If LoggedHr Is Nothing Then LoggedHr = 0.0
        ' For example, with a cap of 40, 38 hours logged (this entry's old 3 included), PrevHrs of
        ' 3 and a new aHours of 6, the total is 38 − 3 + 6 = 41. That is over 40 by 1.
        If Not lvmaxLHr Is Nothing AndAlso lvmaxLHr > 0.0 AndAlso (LoggedHr - PrevHrs + _aHours) > lvmaxLHr Then
            If _ProjectTable.Rows(0).Item("StopatCtrlHrs") = True Then
                _ReturnMessage = "By recording this time you have exceeded the control hours (" & lvmaxLHr & ") by (" & (LoggedHr - PrevHrs + _aHours) - lvmaxLHr & "). Time entry will not be saved beyond the assigned hours. Please contact your supervisor. "
                Return False
            Else
                ' Without StopatCtrlHrs the warning is stored but the update goes ahead, and the
                ' success message at the end replaces it.
                _ReturnMessage = "By recording this time you have exceeded the control hours (" & lvmaxLHr & ") by (" & (LoggedHr - PrevHrs + _aHours) - lvmaxLHr & ")"
            End If
        End If
        ' Clearing first matters because Fill appends, and Rows(0) below must be the row for TEID.
        ' Access takes the GUID as a {guid {...}} literal, while SQL takes it as quoted text.
        _dt_TE.Clear()
        If _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            GetTEDataTableSchema("SELECT * FROM TimeEntry WHERE TEID = {guid {" & New Guid(TEID).ToString() & "}};")
        ElseIf _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL Then
            GetTEDataTableSchema("SELECT * FROM TimeEntry WHERE TEID = '{" & New Guid(TEID).ToString() & "}';")
        End If

        Dim lv_ProjConID As String
        ' Marketing and Overhead projects never keep an entry billable.
        If _TEBill = True Then
            ' bug_id: TC-BUG-257
            lv_ProjConID = _ProjectTable.Rows(0).Item("ProjectConType")
            Select Case lv_ProjConID.ToUpper
                Case "MARKETING", "OVERHEAD"
                    _TEBill = 0
            End Select
        End If
        ' A TEID with no matching row throws here.
        Dim _dr_TE As DataRow = _dt_TE.Rows(0)
        'Update all records in TimeEntry table
        _dr_TE.BeginEdit()
        ' Rates are looked up again only when the employee, project or activity changed; the
        ' current rate fields are passed to GetRates.
        If _dr_TE("EmployeeID") <> _EmployeeID _
           Or _dr_TE("ProjectID") <> _ProjectID _
           Or _dr_TE("ActivityID") <> _ActivityID Then
            _objCorrectrates.ActivityTable = _ActivityTable
            _objCorrectrates.EmployeeTable = _EmployeeTable
            _objCorrectrates.ProjectTable = _ProjectTable
            _objCorrectrates.IsOverTime = _TEOT
            _objCorrectrates.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL
            _objCorrectrates.GetRates(_TEBillRate, _TECostRate)
        End If
        'Assign EmployeeID
        _dr_TE("EmployeeID") = _EmployeeID
        'Assign ProjectID
        _dr_TE("ProjectID") = _ProjectID
        'Assign ActivityID
        _dr_TE("ActivityID") = _ActivityID
        ' Assign THours
        _dr_TE("TEHours") = GeneralTimeEntry.RedoHours(_TEHours, _minTimeIncr)
        _dr_TE("aHours") = GeneralTimeEntry.RedoHours(_aHours, _minTimeIncr)
        If _TEDescription <> "" Then
            _dr_TE("TEDescription") = _TEDescription
        End If
        'Assign TEDate
        _dr_TE("TEDate") = _TEDate
        'Assign TEBill
        _dr_TE("TEBill") = _TEBill
        ' Assign  TEBillRate
        _dr_TE("TEBillRate") = _TEBillRate
        'Assign TEBillStatus
        If _TEBillStatus = "" Then
            _TEBillStatus = "N"
        End If
        _dr_TE("TEBillStatus") = _TEBillStatus
        ' Recomputed here because the field may have been set directly rather than through Memo.
        If _TEMemo.Length > 0 Then
            _TEMemoExists = -1
        Else
            _TEMemoExists = 0
        End If
        ' Unlike SaveRecord, an empty memo is written as DBNull, so clearing the memo takes effect
        ' in the stored row.
        If _TEMemo <> "" Then
            ' Assign  TEMemo
            _dr_TE("TEMemo") = _TEMemo
        Else
            _dr_TE("TEMemo") = DBNull.Value
        End If
        'Assign  TECostRate
        _dr_TE("TECostRate") = _TECostRate
        'Assign  TEXtraWork
        _dr_TE("TEXtraWork") = _TEXtraWork
        If _ProjectName <> "" Then
            'Assign  ProjectName
            _dr_TE("ProjectName") = _ProjectName

        End If
        'Assign  TEOT
        _dr_TE("TEOT") = _TEOT
        'Assign  TECompTime
        _dr_TE("TECompTime") = _TECompTime
        'Assign  TEMemoExists
        _dr_TE("TEMemoExists") = _TEMemoExists
        'Assign  TEFlag1
        _dr_TE("TEFlag1") = _TEFlag1
        'Assign  TEFlag2
        _dr_TE("TEFlag2") = _TEFlag2
        'Assign  TEFlag3
        _dr_TE("TEFlag3") = _TEFlag3
        'Assign  TEPosted
        _dr_TE("TEPosted") = _TEPosted
        'Assign  TETax1
        _dr_TE("TETax1") = _TETax1
        'Assign  TETax2
        _dr_TE("TETax2") = _TETax2
        'Assign  TETax3
        _dr_TE("TETax3") = _TETax3
        'Assign  TETaxFlag
        _dr_TE("TETaxFlag") = _TETaxFlag
        'Assign  IsSub
        _dr_TE("IsSub") = _isSub


        ' A failed slot conversion is ignored, and the StartTime column keeps its old value;
        ' StopTime below behaves the same way.
        Try
            _StartTime = GeneralTimeEntry.GetTimeSlotValue(_sstartTime.ToLongTimeString(), _minTimeIncr.ToString, _SSTimeIncr)
            'Assign  StartTime
            _dr_TE("StartTime") = _StartTime
        Catch ex As Exception
        End Try
        Try
            _StopTime = GeneralTimeEntry.GetTimeSlotValue(_sstopTime.ToLongTimeString(), _minTimeIncr.ToString, _SSTimeIncr)
            'Assign  StopTime
            _dr_TE("StopTime") = _StopTime
        Catch ex As Exception

        End Try


        'Assign  LastUpdated
        _dr_TE("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)

        If _ApprovedBy <> "" Then


            'Assign  ApprovedBy
            _dr_TE("ApprovedBy") = _ApprovedBy
        End If
        'Assign  ApprovalStatus
        _dr_TE("ApprovalStatus") = _ApprovalStatus
        If _TEOther1 <> String.Empty Then
            'Assign  TEOther1
            _dr_TE("TEOther1") = _TEOther1
        End If
        'Assign  ShowMemoOnInvoice 
        If _ShowMemoOnInvoice <> 99 Then
            _dr_TE("ShowMemoOnInvoice") = _ShowMemoOnInvoice
        End If
        'Assign  ShowMemoOnJournal 
        If _ShowMemoOnJournal <> 99 Then
            _dr_TE("ShowMemoOnJournal") = _ShowMemoOnJournal
        End If
        If _VendorBillID <> "" Then

            'Assign  VendorBillID()
            _dr_TE("VendorBillID") = New Guid(_VendorBillID)
        End If
        _dr_TE.EndEdit()
        ' The builder's UPDATE command writes the edited row.
        _da_TE.Update(_dt_TE)
        _ReturnMessage = "Data updated successfully."

        Return True
    End Function


    ''' <summary>
    ''' Saves the entry as one or more rows and returns True when all planned rows were saved. Order
    ''' matters. Defaults, taxes and billability are settled before the contract lock, rates before
    ''' the control-hour check, and UpdateProjectTable runs before any save, because it may shrink
    ''' the hours and clear billability. After that comes a contract split, a refusal at the
    ''' contract limit, or the overtime path.
    ''' </summary>
    Public Function InsertTimeEntry() As Boolean
        ' The requested hours are kept here because UpdateProjectTable and the overtime
        ' calculation overwrite _TEHours and _aHours.
        Dim lv_Time As Double = _TEHours
        Dim lv_tARate As Double = _aHours
        Dim lv_RandomGuid As String = ""
        ' Each insert starts a fresh GUID list, so the list describes only this call.
        _InsertedGUIDArray = ""
        'TC-BUG-222
        If (_ProjectTable.Rows(0).Item("PreventTEEL") = -1) Then
            _ReturnMessage = "Prevent TimeEntry/ExpenseEntry rule has been set for this project. TimeEntry will not be saved."
            Return False
        End If


        '++++++++++++++++++++++++++++
        ' default values
        '++++++++++++++++++++++++++++
        If _TEMemo.Length > 0 Then
            _TEMemoExists = -1
        Else
            ' Without a caller's memo, the activity's default memo is used, and DBNull counts as
            ' none.
            _TEMemo = IIf(Not _ActivityTable.Rows(0).Item("AC_Memo") Is DBNull.Value, _ActivityTable.Rows(0).Item("AC_Memo").ToString, "")
            If _TEMemo.Length > 0 Then
                _TEMemoExists = -1
            End If
        End If
        ' Slots are fixed here from the current start and stop times. The overtime path may later
        ' move the stop slot for a first row.
        _StartTime = GeneralTimeEntry.GetTimeSlotValue(_sstartTime.ToLongTimeString(), _minTimeIncr.ToString, _SSTimeIncr)
        _StopTime = GeneralTimeEntry.GetTimeSlotValue(_sstopTime.ToLongTimeString(), _minTimeIncr.ToString, _SSTimeIncr)
        ' A tax the caller left at 0 takes the activity's rate unless that rate is empty or "0".
        ' For example, Tax1 0 with a Tax1_Rate of 6 becomes 6. Tax2 and Tax3 follow the same rule.
        If _TETax1 = 0 AndAlso ( _
            _ActivityTable.Rows(0).Item("Tax1_Rate").ToString <> "" And _
            _ActivityTable.Rows(0).Item("Tax1_Rate").ToString <> "0") Then
            _TETax1 = _ActivityTable.Rows(0).Item("Tax1_Rate")
        End If
        If _TETax2 = 0 AndAlso ( _
           _ActivityTable.Rows(0).Item("Tax2_Rate").ToString <> "" And _
           _ActivityTable.Rows(0).Item("Tax2_Rate").ToString <> "0") Then
            _TETax2 = _ActivityTable.Rows(0).Item("Tax2_Rate")
        End If
        If _TETax3 = 0 AndAlso ( _
           _ActivityTable.Rows(0).Item("Tax3_Rate").ToString <> "" And _
           _ActivityTable.Rows(0).Item("Tax3_Rate").ToString <> "0") Then
            _TETax3 = _ActivityTable.Rows(0).Item("Tax3_Rate")
        End If
        ' NoTax overrides everything: all three taxes become 0 and the flag becomes 0. Otherwise
        ' the flag drops to 0 only when no tax remains.
        If (_ProjectTable.Rows(0).Item("NoTax") = -1) Then
            _TETaxFlag = 0
            _TETax1 = 0
            _TETax2 = 0
            _TETax3 = 0
        ElseIf _TETax1 = 0 And _TETax2 = 0 And _TETax3 = 0 Then
            _TETaxFlag = 0
        End If

        ' Any nonzero approval from the caller counts as approved. With 0, the project's
        ' AutoApproveTE setting decides.
        If IsApproved = 0 Then
            If (_ProjectTable.Rows(0).Item("AutoApproveTE") = -1) Then
                'Auto Approved
                _TEPosted = -1
            Else
                _TEPosted = 0
            End If
        Else
            _TEPosted = -1
        End If
        ' The approver name is stored in upper case only for approved entries and is cleared for
        ' the rest.
        If _TEPosted = -1 Then
            _ApprovedBy = _ApprovedBy.ToUpper
        Else
            _ApprovedBy = String.Empty
        End If
        ' An empty description falls back to the activity's description.
        If _TEDescription.Length <= 0 Then
            _TEDescription = _ActivityTable.Rows(0).Item("ActivityDescription")
        End If
        If _TEBill = True Then
            ' bug_id: TC-BUG-257
            Dim lv_ProjConID As String = _ProjectTable.Rows(0).Item("ProjectConType")
            Select Case lv_ProjConID.ToUpper
                Case "MARKETING", "OVERHEAD"
                    _TEBill = 0
            End Select
        End If
        ' The lock's own reason is replaced by a general refusal message.
        If LockAtContractAmount() = True Then
            _ReturnMessage = "You cannot make Time Entry to this Project.Lock at contract amount Rule has been set to this Project."
            Return False
        Else
            '++++++++++++++++++++++++++++++++++++++++++++
            '++++++++++++++++++++++++++++++++++++++++++++
            ' assigns Billing and Cost Rate, Memo and OVT 
            ' flag if not-specified
            '++++++++++++++++++++++++++++++++++++++++++++
            '++++++++++++++++++++++++++++++++++++++++++++

            _objCorrectrates.ActivityTable = _ActivityTable
            _objCorrectrates.EmployeeTable = _EmployeeTable
            _objCorrectrates.ProjectTable = _ProjectTable
            _objCorrectrates.IsOverTime = _TEOT
            _objCorrectrates.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL
            ' Called with no arguments, GetRates fills BillRate, CostRate and Memo on the helper.
            ' Only a zero rate or an empty memo takes the looked-up value.
            _objCorrectrates.GetRates()
            If _TEBillRate = 0 Then _TEBillRate = _objCorrectrates.BillRate
            If _TECostRate = 0 Then _TECostRate = _objCorrectrates.CostRate
            If _TEMemo = "" Then _TEMemo = _objCorrectrates.Memo
            'get ActivityUnit and LoggedHours
            If _objEmpProjData Is Nothing Then _objEmpProjData = New GALNOREX_EmployeeProjectData.EmployeeProjectData(_Connection, _databaseType)
            If _calCompTimeOtime Is Nothing Then _calCompTimeOtime = New CalculateCompTimeOverTime(_Connection, _databaseType)

            _objEmpProjData.ActivityID = _ActivityID
            _objEmpProjData.EmployeeID = _EmployeeID
            _objEmpProjData.ProjectID = _ProjectID

            Dim lvmaxLHr As Object = _objEmpProjData.GetUnits(_ActivityID)
            Dim LoggedHr As Object = _calCompTimeOtime.GetLoggedHours(_EmployeeID, _ProjectID, _ActivityID)

            If LoggedHr Is Nothing Then LoggedHr = 0.0
            ' For example, with a cap of 40, 38 hours logged and an aHours of 3, the total is 41,
            ' which exceeds 40. With StopatCtrlHrs set nothing is saved; otherwise the warning
            ' stays and saving continues.
            If Not lvmaxLHr Is Nothing AndAlso lvmaxLHr > 0.0 AndAlso (LoggedHr + _aHours) > lvmaxLHr Then
                If _ProjectTable.Rows(0).Item("StopatCtrlHrs") = True Then
                    _ReturnMessage = "By recording this time you have exceeded the control hours (" & lvmaxLHr & ") by (" & (LoggedHr + _TEHours) - lvmaxLHr & "). Time entry will not be saved beyond the assigned hours. Please contact your supervisor. "
                    Return False
                Else
                    _ReturnMessage = "By recording this time you have exceeded the control hours (" & lvmaxLHr & ") by (" & (LoggedHr + _TEHours) - lvmaxLHr & ")"
                End If
            End If


            ' Extra-work entries skip the contract step altogether. For other entries
            ' UpdateProjectTable has already added this entry to the project totals, and True
            ' means it cut the hours.
            If _TEXtraWork = 0 AndAlso UpdateProjectTable(_TEHours) = True Then
                ' The first row gets the hours that still fit in the contract and stays billable.
                _aHours = _TEHours
                lv_RandomGuid = Guid.NewGuid.ToString()
                If _InsertedGUIDArray = "" Then
                    _InsertedGUIDArray = lv_RandomGuid
                Else
                    _InsertedGUIDArray += "," & lv_RandomGuid
                End If

                ' A failed save stops the method with False, and SaveTracked drops that GUID from
                ' the list. Rows saved before it remain.
                If Not SaveTracked(lv_RandomGuid) Then Return False
                If _ExtraHours > 0 Then
                    ' The second row carries the rest as non-billable. For example, with a request
                    ' of TEHours 3 and aHours 3 cut to 2, the second row gets 3 − 2 = 1 for both.
                    ' If aHours had been 4, the second row's aHours would be 2.
                    _TEHours = lv_Time - _aHours
                    _aHours = lv_tARate - _aHours
                    _TEBill = 0

                    lv_RandomGuid = Guid.NewGuid.ToString()
                    If _InsertedGUIDArray = "" Then
                        _InsertedGUIDArray = lv_RandomGuid
                    Else
                        _InsertedGUIDArray += "," & lv_RandomGuid
                    End If

                    If Not SaveTracked(lv_RandomGuid) Then Return False
                    ' The contract notice is put in front of any earlier text, such as a
                    ' control-hour warning.
                    _ReturnMessage = "You have exceeded the contract amount. BillQuick WebSuite will adjust the hours to fit within the contract and if applicable a Non-Billable time entry will be added for the remaining time. " & _ReturnMessage
                End If
                Return True

            ElseIf _IsContractAmountExceeding = True Then
                _IsContractAmountExceeding = False
                Return False
            Else

                'Updating TimeEntry
                If _calCompTimeOtime Is Nothing Then _calCompTimeOtime = New CalculateCompTimeOverTime(_Connection, _databaseType)

                ' Afterwards the calculator's aHours is used as the regular part and its
                ' ExtraHours as the overtime or comp part. Both hour fields are set to the regular
                ' part for the first row.
                _calCompTimeOtime.ActivityCode = _ActivityID
                _calCompTimeOtime.EmployeeDataTable = _EmployeeTable
                _calCompTimeOtime.aHours = _aHours
                _calCompTimeOtime.TimeEntryDate = _TEDate
                _calCompTimeOtime.CalculateOverTimeCompTime()
                _aHours = _calCompTimeOtime.aHours
                _TEHours = _aHours

                'Time entry for Regular Time and Over time hour

                Dim NewUpdateTime As Double = _StopTime

                If _calCompTimeOtime.ExtraHours > 0 Then
                    ' A regular part exists, so it is saved first with non-overtime rates when
                    ' either rate is missing.
                    If _calCompTimeOtime.aHours > 0 Then
                        If _TEBillRate = 0 Or _TECostRate = 0 Then
                            _objCorrectrates.IsOverTime = False
                            _objCorrectrates.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL
                            _objCorrectrates.GetRates(_TEBillRate, _TECostRate)
                        End If
                        lv_RandomGuid = Guid.NewGuid.ToString()
                        If _InsertedGUIDArray = "" Then
                            _InsertedGUIDArray = lv_RandomGuid
                        Else
                            _InsertedGUIDArray += "," & lv_RandomGuid
                        End If
                        ' The first row stops at start plus the regular hours. For example, a
                        ' start of 8:00 with 8 regular hours gives the slot for 16:00.
                        _StopTime = GeneralTimeEntry.GetTimeSlotValue(_sstartTime.AddHours(_aHours).ToLongTimeString, _minTimeIncr.ToString, _SSTimeIncr)
                        If Not SaveTracked(lv_RandomGuid) Then Return False
                        ' The overtime row starts where the regular row ended and stops at the
                        ' original stop slot.
                        _StartTime = _StopTime
                        _StopTime = System.Math.Round(NewUpdateTime)
                    End If
                    ' Overtime row hours: the requested hours minus the regular part. For example,
                    ' 10 requested with 8 regular leaves 2, and aHours takes the calculator's
                    ' ExtraHours.
                    _TEHours = lv_Time - _aHours
                    _aHours = _calCompTimeOtime.ExtraHours

                    'For OT EntryCases

                    _TEOT = CInt(_calCompTimeOtime.IsOTEntry)
                    _TECompTime = CInt(_calCompTimeOtime.IsCompTimeEntry)
                    ' The rates are zeroed so the regular row's rates are not carried onto this
                    ' row; GetRates is then called with the overtime flag set.
                    _TEBillRate = 0
                    _TECostRate = 0
                    _objCorrectrates.IsOverTime = _TEOT
                    _objCorrectrates.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL
                    _objCorrectrates.GetRates(_TEBillRate, _TECostRate)
                    lv_RandomGuid = Guid.NewGuid.ToString()
                    If _InsertedGUIDArray = "" Then
                        _InsertedGUIDArray = lv_RandomGuid
                    Else
                        _InsertedGUIDArray += "," & lv_RandomGuid
                    End If
                    If Not SaveTracked(lv_RandomGuid) Then Return False

                Else
                    ' No extra hours: a single row is saved. If the caller did not mark it as
                    ' overtime, the calculator decides, and a newly overtime entry has its rates
                    ' cleared for a fresh lookup.
                    If _TEOT = 0 Then
                        _TEOT = CInt(_calCompTimeOtime.IsOTEntry)
                        If _TEOT Then
                            _TEBillRate = 0
                            _TECostRate = 0
                        End If
                    End If
                    _TECompTime = CInt(_calCompTimeOtime.IsCompTimeEntry)
                    ' If either rate is 0, both are replaced from the lookup.
                    If _TEBillRate = 0 Or _TECostRate = 0 Then
                        _objCorrectrates.IsOverTime = _TEOT
                        _objCorrectrates.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = _IGNORE_OTRatesFor_COMP_VAC_SICK_HOL
                        _objCorrectrates.GetRates()
                        _TEBillRate = _objCorrectrates.BillRate
                        _TECostRate = _objCorrectrates.CostRate
                    End If
                    ' Restores the requested hours, since TEHours was set to the calculator's
                    ' aHours above.
                    _TEHours = lv_Time
                    lv_RandomGuid = Guid.NewGuid.ToString()
                    If _InsertedGUIDArray = "" Then
                        _InsertedGUIDArray = lv_RandomGuid
                    Else
                        _InsertedGUIDArray += "," & lv_RandomGuid
                    End If
                    _TEHours = lv_Time

                    If Not SaveTracked(lv_RandomGuid) Then Return False
                End If
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' The row must be loaded first, because UpdateProjectTable reads _ProjectID, _TEBill,
    ''' _TEXtraWork and the rate fields, which must describe the row being removed. The project
    ''' totals shrink before the DELETE runs. A missing row exits quietly with ReturnMessage set.
    ''' </summary>
    Public Sub DeleteTimeEntry(ByVal TEID As Object)
        If GetTimeEntryDetails(TEID) = False Then
            Exit Sub
        End If

        UpdateProjectTable(-_TEHours, True, _TEBillRate, _TECostRate)
        Dim lv_cmddel As OleDbCommand = Nothing
        If _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            ' TEID must be GUID text. Access uses a {guid {...}} literal and SQL a quoted string,
            ' the same forms used to select the row.
            lv_cmddel = New OleDbCommand("DELETE FROM TimeEntry WHERE TEID=" & "{guid {" & New Guid(CStr(TEID)).ToString() & "}};", _Connection)
        ElseIf _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL Then
            lv_cmddel = New OleDbCommand("DELETE FROM TimeEntry WHERE TEID=" & "'{" & New Guid(CStr(TEID)).ToString() & "}'", _Connection)
        End If

        lv_cmddel.ExecuteNonQuery()
        _ReturnMessage = "Data deleted successfully."
    End Sub
    ''' <summary>
    ''' Works like the overload above but uses the TEID property.
    ''' </summary>
    Public Sub DeleteTimeEntry()
        If GetTimeEntryDetails(TEID) = False Then
            Exit Sub
        End If

        UpdateProjectTable(-_TEHours, True, _TEBillRate, _TECostRate)
        Dim lv_cmddel As OleDbCommand = Nothing
        If _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            lv_cmddel = New OleDbCommand("DELETE FROM TimeEntry WHERE TEID=" & "{guid {" & New Guid(_TEID).ToString() & "}};", _Connection)
        ElseIf _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL Then
            lv_cmddel = New OleDbCommand("DELETE FROM TimeEntry WHERE TEID=" & "'{" & New Guid(_TEID).ToString() & "}'", _Connection)
        End If

        lv_cmddel.ExecuteNonQuery()
        _ReturnMessage = "Data deleted successfully."
    End Sub
    ''' <summary>
    ''' Loads a stored row into the fields and returns False with a message when no row matches.
    ''' Without an argument, the TEID property is used; either way the text must parse as a GUID.
    ''' Fields with no column read here, such as TEID, ShowMemoOnInvoice, ShowMemoOnJournal and
    ''' VendorBillID, keep their previous values.
    ''' </summary>
    Public Function GetTimeEntryDetails(Optional ByVal TEID As String = "") As Boolean
        If TEID = "" Then

            If _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL Then
                _da_TE = New OleDbDataAdapter("SELECT * FROM TimeEntry WHERE TEID='{" & New Guid(_TEID).ToString() & "}'", _Connection)
            Else
                _da_TE = New OleDbDataAdapter("SELECT * FROM TimeEntry WHERE TEID={guid {" & New Guid(_TEID).ToString() & "}}", _Connection)
            End If
        Else
            If _databaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.SQL Then
                _da_TE = New OleDbDataAdapter("SELECT * FROM TimeEntry WHERE TEID='{" & New Guid(TEID).ToString() & "}'", _Connection)
            Else
                _da_TE = New OleDbDataAdapter("SELECT * FROM TimeEntry WHERE TEID={guid {" & New Guid(TEID).ToString() & "}}", _Connection)
            End If
        End If
        Dim dt As New DataTable
        ' Clearing before Fill keeps only the requested row in the table, so Rows(0) below is that
        ' entry.
        If _ds_TE.Tables.Contains("TimeEntryDetails") Then _ds_TE.Tables("TimeEntryDetails").Clear()
        _da_TE.Fill(_ds_TE, "TimeEntryDetails")
        dt = _ds_TE.Tables("TimeEntryDetails")
        If dt.Rows.Count <= 0 Then
            _ReturnMessage = "This Time Entry does not exist."
            Return False
        End If
        With dt.Rows(0)
            ' & "" turns a DBNull ID into an empty string rather than throwing.
            _EmployeeID = .Item("EmployeeID") & ""
            _ProjectID = .Item("ProjectID") & ""
            _ActivityID = .Item("ActivityID") & ""
            If Not IsDBNull(.Item("TEHours")) Then
                _TEHours = .Item("TEHours")
            Else
                _TEHours = 0
            End If
            If Not IsDBNull(.Item("aHours")) Then
                _aHours = .Item("aHours")
            Else
                _aHours = 0
            End If
            _TEDescription = .Item("TEDescription") & ""
            ' The date is read without a DBNull check, so the column must hold a date.
            _TEDate = .Item("TEDate")

            If Not IsDBNull(.Item("TEBill")) Then
                _TEBill = .Item("TEBill")
            Else
                ' A null billable flag loads as -1, meaning billable.
                _TEBill = -1    'bug_id: TC-BUG-201
            End If

            If Not IsDBNull(.Item("TEBillRate")) Then
                _TEBillRate = .Item("TEBillRate")
            Else
                _TEBillRate = 0
            End If
            _TEBillStatus = IIf(IsDBNull(.Item("TEBillStatus")), "", .Item("TEBillStatus"))


            ' A stored memo is passed through CRTF2Text before being kept; a null memo becomes an
            ' empty string.
            _TEMemo = IIf(IsDBNull(.Item("TEMemo")), "", CRTF2Text(.Item("TEMemo") & ""))

            If Not IsDBNull(.Item("TECostRate")) Then
                _TECostRate = .Item("TECostRate")
            Else
                _TECostRate = 0
            End If
            If Not IsDBNull(.Item("TEXtraWork")) Then
                _TEXtraWork = .Item("TEXtraWork")
            Else
                _TEXtraWork = 0
            End If
            _ProjectName = .Item("ProjectName") & ""
            If Not IsDBNull(.Item("TEOT")) Then
                _TEOT = .Item("TEOT")
            Else
                _TEOT = 0
            End If
            If Not IsDBNull(.Item("TECompTime")) Then
                _TECompTime = .Item("TECompTime")
            Else
                _TECompTime = 0
            End If
            If Not IsDBNull(.Item("TEMemoExists")) Then
                _TEMemoExists = .Item("TEMemoExists")
            Else
                _TEMemoExists = 0
            End If
            If Not IsDBNull(.Item("TEFlag1")) Then
                _TEFlag1 = .Item("TEFlag1")
            Else
                _TEFlag1 = 0
            End If
            If Not IsDBNull(.Item("TEFlag2")) Then
                _TEFlag2 = .Item("TEFlag2")
            Else
                _TEFlag2 = 0
            End If
            If Not IsDBNull(.Item("TEFlag3")) Then
                _TEFlag3 = .Item("TEFlag3")
            Else
                _TEFlag3 = 0
            End If

            If Not IsDBNull(.Item("TEPosted")) Then
                _TEPosted = .Item("TEPosted")
            Else
                _TEPosted = 0
            End If


            If Not IsDBNull(.Item("TETax1")) Then
                _TETax1 = .Item("TETax1")
            Else
                _TETax1 = 0
            End If
            If Not IsDBNull(.Item("TETax2")) Then
                _TETax2 = .Item("TETax2")
            Else
                _TETax2 = 0
            End If
            If Not IsDBNull(.Item("TETax3")) Then
                _TETax3 = .Item("TETax3")
            Else
                _TETax3 = 0
            End If
            If Not IsDBNull(.Item("TETaxFlag")) Then
                _TETaxFlag = .Item("TETaxFlag")
            Else
                _TETaxFlag = 0
            End If
            If Not IsDBNull(.Item("IsSub")) Then
                _isSub = .Item("IsSub")
            Else
                _isSub = 0
            End If
            Try
                ' Stored slot numbers are turned back into DateTime values through
                ' ConvertToTimeFormat, with a null slot converted as 0. A failed conversion leaves
                ' the previous start time; the stop time below behaves the same way.
                _sstartTime = CDate(_GeneralTEFunction.ConvertToTimeFormat(CDbl(IIf(IsDBNull(.Item("StartTime")), 0.0, .Item("StartTime")))))
            Catch ex As Exception
            End Try
            Try
                _sstopTime = CDate(_GeneralTEFunction.ConvertToTimeFormat(CDbl(IIf(IsDBNull(.Item("StopTime")), 0.0, .Item("StopTime")))))

            Catch ex As Exception
            End Try

            _ApprovedBy = IIf(IsDBNull(.Item("ApprovedBy")), "", .Item("ApprovedBy") & "")
            If Not IsDBNull(.Item("ApprovalStatus")) Then
                _ApprovalStatus = .Item("ApprovalStatus")
            Else
                _ApprovalStatus = 0
            End If

            Try

                ' Wrapped in Try so that a table without a TEOther1 column leaves the field empty
                ' instead of failing the whole load.
                _TEOther1 = .Item("TEOther1") & ""
            Catch ex As Exception
                _TEOther1 = String.Empty
            End Try
        End With

        Return True
    End Function

End Class
End Namespace
