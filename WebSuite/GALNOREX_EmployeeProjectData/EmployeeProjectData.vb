' Keeps an in-memory copy of the EmployeeProjectData table and writes activity and expense
' assignments for one project and employee through an OleDb adapter. The caller sets the ID, unit
' and line properties, then calls InsertRecord, UpdateRecord, DeleteRecord or GetUnits, and most
' outcomes are reported through ConfirmationMessage as well as the return value. Inserts and
' updates go through the cached DataTable and the adapter's command builder. Deletes run a direct
' command and then drop the row locally. Duplicate checks look only at cached rows, and setting
' ProjectID limits later reloads to that project.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports WebSuite.BQENUMS

Namespace GALNOREX_EmployeeProjectData
Public Class EmployeeProjectData
#Region "private declarations"
    ''' <summary>
    ''' Held as Object so it can carry a Guid or its text. DeleteRecord and UpdateRecord call
    ''' ToString on it outside their Try blocks, so it must be set before either call or the
    ''' exception reaches the caller.
    ''' </summary>
    Private _LineID As Object = Nothing
    Private _EmployeeID As String = String.Empty
    Private _ProjectID As String = String.Empty
    Private _ActivityID As String = String.Empty
    Private _ExpenseID As String = String.Empty
    ''' <summary>
    ''' Only a prefix: DeleteRecord appends "?" and binds the key as a parameter.
    ''' </summary>
    Private _DelQuery As String = "DELETE FROM EmployeeProjectData WHERE LineID="
    Private Const _TableName As String = "EmployeeProjectData"
    Private _GetEmployeeProjectDataQuery As String = "SELECT * FROM EmployeeProjectData"
    Private _RtnMessage As String = "Data Saved Successfully"
    Private _AUnits As Double = 0
    Private _EUnits As Double = 0
    ''' <summary>
    ''' 0 marks an activity row and -1 an expense row; these are the values written to the IsExpense
    ''' column.
    ''' </summary>
    Private _IsExpense As Short = 0
    Private _lastUpdated As DateTime = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
    Private _Connection As OleDbConnection = Nothing
    Private _DatabaseType As DORVEDOR_DataBaseType = DORVEDOR_DataBaseType.MSAccess
    Private _ds_EmployeeProjectData As DataSet = Nothing
    Private _dt_EmployeeProjectData As DataTable = Nothing
    Private _da_EmployeeProjectData As OleDbDataAdapter = Nothing
    Private _cb_Transaction As OleDbCommandBuilder = Nothing
     Private _SortString As String = String.Empty
    ''' <summary>
    ''' Stays Nothing until ProjectID is assigned. _getEmployeeProjectData adds the "?" parameter
    ''' only when this is not Nothing, which keeps the parameter count in step with the query text
    ''' that the ProjectID setter installs.
    ''' </summary>
    Private _ProjectFilter As String = Nothing

#End Region
#Region "Constructor"
    ''' <summary>
    ''' The order matters. The first load fills the dataset's table and points _dt at it. The schema
    ''' step then fills that same table with zero rows and rebuilds _da and _cb on the schema query,
    ''' so later Update calls use that adapter until a reload replaces it.
    ''' </summary>
    Public Sub New(ByVal connection As OleDbConnection, ByVal databaseType As DORVEDOR_DataBaseType)
        _Connection = connection
        _DatabaseType = databaseType
        _ds_EmployeeProjectData = New DataSet
        _dt_EmployeeProjectData = New DataTable
        Me._getEmployeeProjectData()
        Me.GetEmployeeProjectDataTableSchema()
    End Sub
#End Region
#Region "Public Properties"
    Public Property LineID() As Object
        Get
            Return _LineID
        End Get
        Set(ByVal value As Object)
            _LineID = value
        End Set
    End Property

    Public Property EmployeeID() As String
        Get
            Return _EmployeeID
        End Get
        Set(ByVal Value As String)
            _EmployeeID = Value
        End Set
    End Property
    Public Property SortString() As String
        Get
            Return _SortString
        End Get
        Set(ByVal Value As String)
            _SortString = Value
        End Set
    End Property

    Public Property ProjectID() As String
        Get
            Return _ProjectID
        End Get
        Set(ByVal Value As String)
            _ProjectID = Value
            ' Nothing becomes "", so once ProjectID has been assigned the parameterized query
            ' always receives a value.
            _ProjectFilter = If(Value, String.Empty)
            _GetEmployeeProjectDataQuery = "SELECT * FROM EmployeeProjectData WHERE EmployeeProjectData.PROJECTID=?"
        End Set
    End Property

    Public Property ActivityID() As String
        Get
            Return _ActivityID
        End Get
        Set(ByVal Value As String)
            _ActivityID = Value
        End Set
    End Property
    Public Property ExpenseID() As String
        Get
            Return _ExpenseID
        End Get
        Set(ByVal Value As String)
            _ExpenseID = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the absolute value, so -2.5 is kept as 2.5. It becomes Units on activity rows.
    ''' </summary>
    Public Property ControlHours() As Double
        Get
            Return _AUnits
        End Get
        Set(ByVal Value As Double)
            If Value < 0 Then
                _AUnits = -Value
            Else
                _AUnits = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stores the absolute value, as ControlHours does. It becomes Units on expense rows.
    ''' </summary>
    Public Property ControlUnits() As Double
        Get
            Return _EUnits
        End Get
        Set(ByVal Value As Double)
            If Value < 0 Then
                _EUnits = -Value
            Else
                _EUnits = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Converts the Short to Boolean: 0 gives False and -1 gives True. It reflects the kind of row
    ''' last handled by an insert or update.
    ''' </summary>
    Public ReadOnly Property IsExpense() As Boolean
        Get
            Return _IsExpense
        End Get
    End Property


    Public WriteOnly Property DatabaseType() As DORVEDOR_DataBaseType
        Set(ByVal Value As DORVEDOR_DataBaseType)
            _DatabaseType = Value
        End Set
    End Property

    Public ReadOnly Property ConfirmationMessage() As String
        Get
            Return _RtnMessage
        End Get
    End Property

    ''' <summary>
    ''' Each read queries the database again and replaces the adapter and command builder, so every
    ''' access costs a round trip.
    ''' </summary>
    Public ReadOnly Property GetEmployeeProjectData() As DataTable
        Get
            _getEmployeeProjectData()
            Return _dt_EmployeeProjectData
        End Get
    End Property

#End Region


#Region "Private Methods"
    ''' <summary>
    ''' Clears rows already cached under the table name before refilling, because Fill appends and
    ''' the rows would otherwise double. The result also becomes _dt, so callers and the duplicate
    ''' checks share one table.
    ''' </summary>
    Private Function _getEmployeeProjectData() As DataTable
        _da_EmployeeProjectData = New OleDbDataAdapter(_GetEmployeeProjectDataQuery, _Connection)
        If _ProjectFilter IsNot Nothing Then
            _da_EmployeeProjectData.SelectCommand.Parameters.AddWithValue("?", _ProjectFilter)
        End If
        _cb_Transaction = New OleDbCommandBuilder(_da_EmployeeProjectData)
        If _ds_EmployeeProjectData.Tables(_TableName) IsNot Nothing Then
            _ds_EmployeeProjectData.Tables(_TableName).Clear()
        End If
        _da_EmployeeProjectData.Fill(_ds_EmployeeProjectData, _TableName)
        _dt_EmployeeProjectData = _ds_EmployeeProjectData.Tables(_TableName)
        Return _dt_EmployeeProjectData
    End Function

    Private Sub GetEmployeeProjectDataTableSchema()
        ' "1=2" is never true, so Fill returns no rows but adds the columns and their types to
        ' _dt. The command builder derives its insert, update and delete commands from this query.
        _da_EmployeeProjectData = New OleDbDataAdapter("Select * from EmployeeProjectData where 1=2", _Connection)
        _da_EmployeeProjectData.Fill(_dt_EmployeeProjectData)
        _cb_Transaction = New OleDbCommandBuilder(_da_EmployeeProjectData)

    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value fits inside a DataTable.Select string literal: O'Brien
    ''' becomes 'O''Brien'. Nothing gives "".
    ''' </summary>
    Private Shared Function EscapeFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns True when no cached row matches ProjectID, EmployeeID and the given ID, meaning the
    ''' record may be written. It returns False with a message when a required field is empty or a
    ''' match exists.
    ''' </summary>
    Private Function CheckForDuplicateRecord(ByVal ID As String) As Boolean
        If _ProjectID.Equals(String.Empty) Or _EmployeeID.Equals(String.Empty) Then
            _RtnMessage = "Please enter all the required fields.Thank you!"
            Return False
        End If

        If _dt_EmployeeProjectData Is Nothing Then
            _dt_EmployeeProjectData = GetEmployeeProjectData()
        End If
        Dim drs As DataRow() = _dt_EmployeeProjectData.Select("ProjectID='" + EscapeFilterValue(_ProjectID) + "' AND EmployeeID='" + EscapeFilterValue(_EmployeeID) + "' AND ID='" + EscapeFilterValue(ID) + "'")
        If drs.Length = 0 Then
            Return True
        End If
        _RtnMessage = "Duplicate records not allowed."
        Return False
    End Function
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Adds an activity row, an expense row, or both for the current project and employee. Each row
    ''' is sent to the database as soon as it is added.
    ''' </summary>
    Public Function InsertRecord() As Boolean
        Dim flag As String = String.Empty
        If _ProjectID.Length = 0 Or _EmployeeID.Length = 0 Then
            _RtnMessage = "Please enter all the required fields.Thank you!"
            Return False
        End If
        If _dt_EmployeeProjectData Is Nothing Then
            _dt_EmployeeProjectData = Me._getEmployeeProjectData()
        End If
        Try
            ' Cuts at the first semicolon unless it is the first character: "P7;Alpha" becomes
            ' "P7", while ";x" is left unchanged.
            If _ProjectID.IndexOf(";") > 0 Then _ProjectID = _ProjectID.Substring(0, _ProjectID.IndexOf(";"))
            If _EmployeeID.IndexOf(";") > 0 Then _EmployeeID = _EmployeeID.Substring(0, _EmployeeID.IndexOf(";"))
            If _ActivityID.IndexOf(";") > 0 Then _ActivityID = _ActivityID.Substring(0, _ActivityID.IndexOf(";"))
            If _ExpenseID.IndexOf(";") > 0 Then _ExpenseID = _ExpenseID.Substring(0, _ExpenseID.IndexOf(";"))
            If Me._ActivityID.Length > 0 Then
                _IsExpense = 0
                If CheckForDuplicateRecord(_ActivityID) = True Then
                    Dim dr As DataRow = _dt_EmployeeProjectData.NewRow()
                    dr("LineID") = Guid.NewGuid()
                    If _ProjectID.IndexOf(";") > 0 Then
                        _ProjectID = _ProjectID.Substring(0, _ProjectID.IndexOf(";"))
                    End If
                    dr("ProjectID") = _ProjectID
                    If _EmployeeID.IndexOf(";") > 0 Then
                        _EmployeeID = _EmployeeID.Substring(0, _EmployeeID.IndexOf(";"))
                    End If
                    dr("EmployeeID") = _EmployeeID
                    dr("IsExpense") = _IsExpense
                    dr("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                    dr("Units") = _AUnits
                    If _ActivityID.IndexOf(";") > 0 Then
                        _ActivityID = _ActivityID.Substring(0, _ActivityID.IndexOf(";"))
                    End If
                    dr("ID") = _ActivityID
                    _dt_EmployeeProjectData.Rows.Add(dr)
                    ' Update writes this row at once, so it is stored before the expense row is
                    ' tried.
                    _da_EmployeeProjectData.Update(_dt_EmployeeProjectData)
                    ' Flag codes: "" means no ID was given, each saved step adds "3", "1" means
                    ' an activity duplicate and "2" an expense duplicate, so any "1" or "2" in the
                    ' flag marks a duplicate.
                    flag = "3"
                Else
                    flag = "1"
                End If
            End If
            ' The expense row has the same project and employee but uses -1 and ControlUnits, and
            ' its duplicate check uses ExpenseID.
            If Me._ExpenseID.Length > 0 Then
                _IsExpense = -1
                If CheckForDuplicateRecord(_ExpenseID) = True Then
                    Dim drNew As DataRow = _dt_EmployeeProjectData.NewRow()
                    drNew("LineID") = Guid.NewGuid()
                    If _ProjectID.IndexOf(";") > 0 Then
                        _ProjectID = _ProjectID.Substring(0, _ProjectID.IndexOf(";"))
                    End If
                    drNew("ProjectID") = _ProjectID
                    If _EmployeeID.IndexOf(";") > 0 Then
                        _EmployeeID = _EmployeeID.Substring(0, _EmployeeID.IndexOf(";"))
                    End If
                    drNew("EmployeeID") = _EmployeeID
                    drNew("IsExpense") = _IsExpense
                    drNew("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                    drNew("Units") = _EUnits
                    If _ExpenseID.IndexOf(";") > 0 Then
                        _ExpenseID = _ExpenseID.Substring(0, _ExpenseID.IndexOf(";"))
                    End If
                    drNew("ID") = _ExpenseID
                    _dt_EmployeeProjectData.Rows.Add(drNew)
                    _da_EmployeeProjectData.Update(_dt_EmployeeProjectData)
                    flag = flag + "3"
                Else
                    flag = flag + "2"
                End If
            End If
            ' Example: if the activity row is saved and the expense row is a duplicate, the flag
            ' is "32" and False is returned, even though the activity row is already in the
            ' database.
            If flag.Contains("1") Or flag.Contains("2") Then

                _RtnMessage = "Some of the entries were not successfully saved as they would create duplicate entries."
                Return False
            End If
            ' The flag stays empty only when both ActivityID and ExpenseID are empty after
            ' cutting.
            If flag = "" Then
                _RtnMessage = "Incomplete entry."
                Return False

            End If
            _RtnMessage = "Data saved successfully."
            Return True
        Catch ex As Exception
            ' RejectChanges undoes only rows not yet accepted. Rows that Update already wrote were
            ' accepted by the adapter and remain in the table and the database.
            _dt_EmployeeProjectData.RejectChanges()
            _RtnMessage = "An error occured while saving an entry."
            Return False
        End Try
    End Function

    Public Function DeleteRecord() As Boolean
        Dim lineKey As String = _LineID.ToString()
        Dim objCmd As OleDbCommand
        Try
            ' ExecuteNonQuery needs an open connection, and nothing here opens it. With a closed
            ' connection the method ends in the Catch and returns False.
            objCmd = New OleDbCommand(_DelQuery & "?", _Connection)
            ' Access receives a Guid. Key text that is not a GUID makes the Guid constructor
            ' throw, and the method returns False. Other database types receive the key wrapped in
            ' braces.
            If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
                objCmd.Parameters.AddWithValue("?", New Guid(lineKey))
            Else
                objCmd.Parameters.AddWithValue("?", "{" & lineKey & "}")
            End If
            objCmd.ExecuteNonQuery()
            ' Rows.Remove drops the cached rows outright rather than marking them deleted, so a
            ' later adapter Update sends no second DELETE.
            For Each drDel As DataRow In _dt_EmployeeProjectData.Select("LineID='" + EscapeFilterValue(lineKey) + "'")
                _dt_EmployeeProjectData.Rows.Remove(drDel)
            Next
            _RtnMessage = "Data deleted successfully."
            Return True

        Catch ex As Exception
            _RtnMessage = "An error occured while deleting an entry."
            Return False
        Finally
            objCmd = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Edits the cached row whose LineID matches, then pushes all pending table changes through the
    ''' adapter.
    ''' </summary>
    Public Function UpdateRecord() As Boolean
        Dim ischecked As Boolean = False
        Dim flag As String = String.Empty
        If _ProjectID.Equals(String.Empty) Or _EmployeeID.Equals(String.Empty) Then
            _RtnMessage = "Please enter all the required fields.Thank you!"
            Return False
        End If
        If _dt_EmployeeProjectData Is Nothing Then
            _dt_EmployeeProjectData = _getEmployeeProjectData()
        End If
        Dim drUpdate As DataRow() = Nothing
        drUpdate = _dt_EmployeeProjectData.Select("LineID='" + EscapeFilterValue(_LineID.ToString()) + "'")
        ' If no row matches, nothing is edited, yet Update still runs and True is returned with
        ' the required-fields message.
        If drUpdate.Length > 0 Then
            drUpdate(0).BeginEdit()
            If _ActivityID.Trim().Length > 0 Then
                ' When a matching record already exists, which may be the row being edited, only
                ' Units changes. Otherwise the keys and the row kind are rewritten as well.
                If CheckForDuplicateRecord(_ActivityID) = True Then
                    _IsExpense = 0
                    drUpdate(0)("ProjectID") = _ProjectID
                    drUpdate(0)("EmployeeID") = _EmployeeID
                    drUpdate(0)("ID") = _ActivityID
                    drUpdate(0)("IsExpense") = _IsExpense
                    drUpdate(0)("Units") = _AUnits
                    ischecked = True
                Else
                    drUpdate(0)("Units") = _AUnits
                    ischecked = True
                End If
            End If
            ' This runs after the activity block, so when both IDs are given the expense values
            ' win on this single row.
            If _ExpenseID.Trim().Length > 0 Then
                If CheckForDuplicateRecord(_ExpenseID) = True Then
                    _IsExpense = -1
                    drUpdate(0)("ProjectID") = _ProjectID
                    drUpdate(0)("EmployeeID") = _EmployeeID
                    drUpdate(0)("ID") = _ExpenseID
                    drUpdate(0)("IsExpense") = _IsExpense
                    drUpdate(0)("Units") = _EUnits
                    ischecked = True
                Else
                    drUpdate(0)("Units") = _EUnits
                    ischecked = True
                End If
            End If
            drUpdate(0)("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
            drUpdate(0).EndEdit()
        End If
        Try
            _da_EmployeeProjectData.Update(_dt_EmployeeProjectData)
            ' This replaces the duplicate message that CheckForDuplicateRecord may have set.
            If ischecked Then
                _RtnMessage = " Data Updated successfully."
            Else
                _RtnMessage = "Please enter all the required fields.Thank you!"
            End If
            ' True is returned even when no field was edited.
            Return True
        Catch ex As Exception
            _dt_EmployeeProjectData.RejectChanges()
            _RtnMessage = "An error occured while updating an entry."
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the Units of the cached row for this project, employee and ID, and copies that value
    ''' into both unit fields. When no row exists, execution falls through and the Double default,
    ''' 0, is returned. A found row also leaves the duplicate text in ConfirmationMessage.
    ''' </summary>
    Function GetUnits(ByVal ID As String) As Double

        If Me.CheckForDuplicateRecord(ID) = False AndAlso _ProjectID.Length > 0 AndAlso _EmployeeID.Length > 0 Then
            ' This is the same filter that CheckForDuplicateRecord just matched, so drs holds at
            ' least one row.
            Dim drs As DataRow() = _dt_EmployeeProjectData.Select("ProjectID='" + EscapeFilterValue(_ProjectID) + "' AND EmployeeID='" + EscapeFilterValue(_EmployeeID) + "' AND ID='" + EscapeFilterValue(ID) + "'")
            Me._EUnits = CType(drs(0)("Units"), Double)
            Me._AUnits = CType(drs(0)("Units"), Double)
            Return CType(drs(0)("Units"), Double)
        End If

    End Function
#End Region
End Class
End Namespace
