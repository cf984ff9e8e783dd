' Stand-in for System.Data.OleDb.OleDbDataReader (Mono has no OleDb; see OleDbConnection.vb): hands every
' call on to the Mono.Data.Sqlite reader, and frees the SQLite command when closed. A computed column
' (no declared type, e.g. Max(TEDate)) that holds a stored date's text gives a Date, as Jet does; so does a
' date column that was given a date as text in another form. Its schema tells keys and columns that refuse
' nulls only when the command asked for CommandBehavior.KeyInfo, as an OleDb reader does.

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly _cmd As SqliteCommand
        Private ReadOnly _r As SqliteDataReader
        Private ReadOnly _behavior As CommandBehavior

        Friend Sub New(ByVal cmd As SqliteCommand, ByVal reader As SqliteDataReader, ByVal behavior As CommandBehavior)
            _cmd = cmd
            _r = reader
            _behavior = behavior
        End Sub

        Public Overrides Sub Close()
            _r.Close()
            _cmd.Dispose()
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Dim t As DataTable = _r.GetSchemaTable()
            ' Without KeyInfo, every row is also marked as not unique, along with not a key and
            ' nullable, whatever the SQLite schema reports.
            If (_behavior And CommandBehavior.KeyInfo) = 0 Then
                For Each row As DataRow In t.Rows
                    row("IsKey") = False
                    row("IsUnique") = False
                    row("AllowDBNull") = True
                Next
            End If
            Return t
        End Function

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return _r.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _r.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _r.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _r.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _r.RecordsAffected
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                ' Both indexers go through GetValue, so they get the same Date conversions. The
                ' typed getters, such as GetString and GetDateTime, pass the SQLite value on
                ' unchanged.
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(_r.GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            Return _r.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return _r.NextResult()
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return _r.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return _r.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return _r.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return _r.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return _r.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return _r.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return _r.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return _r.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return _r.GetDouble(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return _r.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return _r.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return _r.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return _r.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return _r.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return _r.GetInt64(ordinal)
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return _r.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return _r.GetOrdinal(name)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return _r.GetString(ordinal)
        End Function

        Private Shared ReadOnly StoredDate As New Global.System.Text.RegularExpressions.Regex("^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}(\.\d{1,7})?$")

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Dim v As Object
            Try
                v = _r.GetValue(ordinal)
            Catch ex As FormatException
                ' A date column holding a date the code wrote as US text (LastUpdated='12/14/2026 10:22:28 PM') reads as Jet reads it.
                Return Date.Parse(_r.GetString(ordinal), Global.System.Globalization.CultureInfo.GetCultureInfo("en-US"))
            End Try
            ' Only a column with no declared type counts as computed, so a column declared as text
            ' whose value looks like a stored date still comes back as a String, while the same
            ' text from Max(TEDate) comes back as a Date.
            If TypeOf v Is String AndAlso StoredDate.IsMatch(CStr(v)) AndAlso _r.GetDataTypeName(ordinal) = "" Then
                Return Date.Parse(CStr(v), Global.System.Globalization.CultureInfo.InvariantCulture)
            End If
            Return v
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return _r.IsDBNull(ordinal)
        End Function

    End Class

End Namespace
