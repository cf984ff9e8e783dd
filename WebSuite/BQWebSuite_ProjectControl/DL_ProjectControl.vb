' Writes and deletes rows in PROJECTCONTROL and EmployeeControl, which link a project or an
' employee to a control of a given type and ID. It also reads query results into DataTables,
' either all at once or one page at a time. Callers first fill in the project or employee ID, the
' control type and ControlID. The insert and delete methods then build SQL text from those fields
' and run it through the shared oledbCmd. Each insert first counts matching rows and skips the
' insert when one already exists. GUID keys are written in braces, bare for MSAccess and inside
' quotes for other database types.
Imports System.Data.OleDb
Imports System.Text
Imports WebSuite.BQENUMS

Namespace BQWebSuite_ProjectControl
	Public Class DL_ProjectControl
		Inherits Variables_ProjectControl
		''' <summary>
		''' Set by InsertPCItem to a new GUID string on each call. DeletePCItemUsingProjectControlID
		''' reads it and needs it to parse as a GUID.
		''' </summary>
		Protected _ProjectControlID As String
		''' <summary>
		''' Every InsertECItem call overwrites this with a new GUID, even when a matching row
		''' already exists and nothing is inserted.
		''' </summary>
		Protected _EmployeeControlID As String
		''' <summary>
		''' Holds the code 1, 2 or 3 that is written into the ControlType column of PROJECTCONTROL.
		''' It stays 0 until ControlType is set.
		''' </summary>
		Protected _ControlType As Integer
		Protected _EControlType As Integer
		Protected _ControlID As String = String.Empty
		''' <summary>
		''' Taken once when the object is built, as the current local time converted to UTC. Every
		''' insert made through the same object writes this same value.
		''' </summary>
		Protected _LastUpdated As Date = System.TimeZone.CurrentTimeZone.ToUniversalTime(Now)

		Public Property ProjectControlID() As String
			Get
				Return _ProjectControlID
			End Get
			Set(ByVal Value As String)
				_ProjectControlID = Value
			End Set
		End Property

		Public Property EmployeeControlID() As String
			Get
				Return _EmployeeControlID
			End Get
			Set(ByVal Value As String)
				_EmployeeControlID = Value
			End Set
		End Property

		''' <summary>
		''' Write-only, so the numeric code cannot be read back. Enum values other than Employee,
		''' Activity and Expense leave the previous code unchanged.
		''' </summary>
		Public WriteOnly Property ControlType() As DORVEDOR_ProjectControlType
			Set(ByVal Value As DORVEDOR_ProjectControlType)
				If Value = DORVEDOR_ProjectControlType.Employee Then
					_ControlType = 1 ' Employee
				ElseIf Value = DORVEDOR_ProjectControlType.Activity Then
					_ControlType = 2
				ElseIf Value = DORVEDOR_ProjectControlType.Expense Then
					_ControlType = 3
				End If
			End Set
		End Property

		''' <summary>
		''' Same mapping as ControlType but for EmployeeControl rows: Project is 1, Activity 2 and
		''' Expense 3. Any other value keeps the old code.
		''' </summary>
		Public WriteOnly Property EControlType() As DORVEDOR_EmployeeControlType
			Set(ByVal Value As DORVEDOR_EmployeeControlType)
				If Value = DORVEDOR_EmployeeControlType.Project Then
					_EControlType = 1 ' PROJECT
				ElseIf Value = DORVEDOR_EmployeeControlType.Activity Then
					_EControlType = 2
				ElseIf Value = DORVEDOR_EmployeeControlType.Expense Then
					_EControlType = 3
				End If
			End Set
		End Property

		Public Property ControlID() As String
			Get
				Return _ControlID
			End Get
			Set(ByVal Value As String)
				_ControlID = Value
			End Set
		End Property

		''' <summary>
		''' Created on first use by any insert or delete method and kept between calls, so its
		''' connection carries over from one call to the next.
		''' </summary>
		Protected oledbCmd As OleDbCommand
		''' <summary>
		''' Rebuilt at the start of each insert or delete and set to Nothing when that call
		''' finishes.
		''' </summary>
		Protected str_Query As System.Text.StringBuilder

		''' <summary>
		''' Doubles each single quote so the text fits inside a quoted SQL literal; for example,
		''' O'Neil becomes O''Neil. Nothing stays Nothing, which Append and &amp; treat as empty, so
		''' the literal becomes ''.
		''' </summary>
		Private Shared Function SqlText(ByVal value As String) As String
			If value Is Nothing Then Return Nothing
			Return value.Replace("'", "''")
		End Function

		Public Sub InsertPCItem()
			str_Query = New System.Text.StringBuilder
			If oledbCmd Is Nothing Then
				oledbCmd = New OleDbCommand
			End If

			' The INSERT text is built before the duplicate check, but it only runs when no
			' matching row is found.
			str_Query.Append("INSERT INTO PROJECTCONTROL (ProjectControlID,ProjectID,ControlType,ControlID,LastUpdated) Values (")
			' Create internal Guid due to internal Projectcontrol for a project.
			_ProjectControlID = Guid.NewGuid.ToString
			' For MSAccess the key is appended as {guid}; for other database types it is appended
			' as the quoted text '{guid}'.
			If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
				str_Query.Append("{")
				str_Query.Append(_ProjectControlID)
				str_Query.Append("},'")
			Else
				str_Query.Append("'{")
				str_Query.Append(_ProjectControlID)
				str_Query.Append("}','")
			End If

			str_Query.Append(SqlText(_ProjectID))
			str_Query.Append("',")
			str_Query.Append(_ControlType)
			str_Query.Append(",'")
			str_Query.Append(SqlText(_ControlID))
			str_Query.Append("','")
			str_Query.Append(MakeUSDATE(_LastUpdated, True))
			str_Query.Append("')")
			oledbCmd.CommandType = CommandType.Text
			' Inserts always take their connection from GetConnection, replacing any connection
			' the command already had.
			oledbCmd.Connection = Me.GetConnection
			Dim TestSQL As String
			' If the count query fails, the error is passed on to the caller and no insert is
			' attempted.
			Try
				TestSQL = "SELECT Count(*) FROM ProjectControl WHERE ("
				TestSQL &= "ProjectID='" & SqlText(_ProjectID) & "' AND "
				TestSQL &= "ControlType=" & _ControlType & " AND "
				TestSQL &= "ControlID='" & SqlText(_ControlID) & "')"
				oledbCmd.CommandText = TestSQL
				' A count of zero means no row yet links this project, type code and ControlID.
				' Any other count ends the method without inserting, so calling it twice adds only
				' one row.
				Dim iCount As Integer = CInt(oledbCmd.ExecuteScalar)
				If iCount <> 0 Then
					Exit Sub
				End If
			Catch ex As Exception
				Throw
			Finally
				TestSQL = Nothing
				oledbCmd.CommandText = Nothing
			End Try

			' Insert errors are passed on to the caller as well.
			Try
				oledbCmd.CommandText = str_Query.ToString
				oledbCmd.ExecuteNonQuery()
			Catch ex As Exception
				Throw
			Finally
				str_Query = Nothing
				oledbCmd.CommandText = Nothing
			End Try
		End Sub

		''' <summary>
		''' Mirrors InsertPCItem for EmployeeControl. It generates a new GUID key, counts rows
		''' matching EmployeeID, the EControlType code and ControlID, and inserts only when the
		''' count is zero.
		''' </summary>
		Public Sub InsertECItem()
			str_Query = New System.Text.StringBuilder
			If oledbCmd Is Nothing Then
				oledbCmd = New OleDbCommand
			End If

			str_Query.Append("INSERT INTO EmployeeControl (EmployeeControlID,EmployeeID,ControlType,ControlID,LastUpdated) Values (")

			_EmployeeControlID = Guid.NewGuid.ToString
			If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
				str_Query.Append("{")
				str_Query.Append(_EmployeeControlID)
				str_Query.Append("},'")
			Else
				str_Query.Append("'{")
				str_Query.Append(_EmployeeControlID)
				str_Query.Append("}','")
			End If

			str_Query.Append(SqlText(_EmployeeID))
			str_Query.Append("',")
			str_Query.Append(_EControlType)
			str_Query.Append(",'")
			str_Query.Append(SqlText(_ControlID))
			str_Query.Append("','")
			str_Query.Append(MakeUSDATE(_LastUpdated, True))
			str_Query.Append("')")
			oledbCmd.CommandType = CommandType.Text
			oledbCmd.Connection = Me.GetConnection
			Dim TestSQL As String
			Try
				TestSQL = "SELECT Count(*) FROM EmployeeControl WHERE ("
				TestSQL &= "EmployeeID='" & SqlText(_EmployeeID) & "' AND "
				TestSQL &= "ControlType=" & _EControlType & " AND "
				TestSQL &= "ControlID='" & SqlText(_ControlID) & "')"
				oledbCmd.CommandText = TestSQL
				Dim iCount As Integer = CInt(oledbCmd.ExecuteScalar)
				If iCount <> 0 Then
					Exit Sub
				End If
			Catch ex As Exception
				Throw
			Finally
				TestSQL = Nothing
				oledbCmd.CommandText = Nothing
			End Try

			Try
				oledbCmd.CommandText = str_Query.ToString
				oledbCmd.ExecuteNonQuery()
			Catch ex As Exception
				Throw
			Finally
				str_Query = Nothing
				oledbCmd.CommandText = Nothing
			End Try
		End Sub

		Public Sub DeletePCItemUsingProjectControlID()
			Dim parsedControlID As Guid
			' A value that does not parse as a GUID, including Nothing, ends the call with nothing
			' deleted and no error raised.
			If Not Guid.TryParse(_ProjectControlID, parsedControlID) Then
				Exit Sub
			End If

			str_Query = New System.Text.StringBuilder
			If oledbCmd Is Nothing Then
				oledbCmd = New OleDbCommand
			End If

			' The text of _ProjectControlID is written as it stands, not the parsed Guid.
			str_Query.Append("DELETE FROM PROJECTCONTROL WHERE PROJECTCONTROLID=")
			If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
				str_Query.Append("{")
				str_Query.Append(_ProjectControlID)
				str_Query.Append("}")
			Else
				str_Query.Append("'{")
				str_Query.Append(_ProjectControlID)
				str_Query.Append("}'")
			End If
			oledbCmd.CommandText = str_Query.ToString
			oledbCmd.CommandType = CommandType.Text

			Try
				' A connection left on the command by an earlier call is reused. oledbConn is
				' assigned only when the command has no connection yet.
				If oledbCmd.Connection Is Nothing Then
					oledbCmd.Connection = oledbConn
				End If
				oledbCmd.ExecuteScalar()
			Catch ex As Exception
				Throw
			Finally
				str_Query = Nothing
			End Try

		End Sub

		''' <summary>
		''' Matches on the same three values that the insert uses to detect duplicates. It removes
		''' every row linking this project to this control type code and ControlID.
		''' </summary>
		Public Sub DeletePCItem()
			str_Query = New System.Text.StringBuilder
			If oledbCmd Is Nothing Then
				oledbCmd = New OleDbCommand
			End If

			str_Query.Append("DELETE FROM PROJECTCONTROL WHERE ")
			str_Query.Append("(ProjectID='")
			str_Query.Append(SqlText(_ProjectID))
			str_Query.Append("' AND ControlType=")
			str_Query.Append(_ControlType)
			str_Query.Append(" AND ControlID='")
			str_Query.Append(SqlText(_ControlID))
			str_Query.Append("')")
			oledbCmd.CommandText = str_Query.ToString
			oledbCmd.CommandType = CommandType.Text

			Try
				If oledbCmd.Connection Is Nothing Then
					oledbCmd.Connection = oledbConn
				End If
				oledbCmd.ExecuteScalar()
			Catch ex As Exception
				Throw
			Finally
				str_Query = Nothing
			End Try

		End Sub

		''' <summary>
		''' Employee counterpart of DeletePCItem. It matches EmployeeID, the EControlType code and
		''' ControlID.
		''' </summary>
		Public Sub DeleteECItem()
			str_Query = New System.Text.StringBuilder
			If oledbCmd Is Nothing Then
				oledbCmd = New OleDbCommand
			End If

			str_Query.Append("DELETE FROM EmployeeControl WHERE ")
			str_Query.Append("(EmployeeID='")
			str_Query.Append(SqlText(_EmployeeID))
			str_Query.Append("' AND ControlType=")
			str_Query.Append(_EControlType)
			str_Query.Append(" AND ControlID='")
			str_Query.Append(SqlText(_ControlID))
			str_Query.Append("')")
			oledbCmd.CommandText = str_Query.ToString
			oledbCmd.CommandType = CommandType.Text

			Try
				If oledbCmd.Connection Is Nothing Then
					oledbCmd.Connection = oledbConn
				End If
				oledbCmd.ExecuteScalar()
			Catch ex As Exception
				Throw
			Finally
				str_Query = Nothing
			End Try


		End Sub


		''' <summary>
		''' Runs SQL on pcnGlobal through a data adapter and returns the rows in a table named WS.
		''' With GetAllRows set, the page arguments are ignored. Any exception during the fill
		''' returns Nothing instead of being raised.
		''' </summary>
		Public Function GetDataTable(ByRef pcnGlobal As OleDbConnection, ByVal SQL As String, ByVal pCurrentPage As Int16, ByVal pPageSize As Int16, Optional ByVal GetAllRows As Boolean = False) As DataTable
			Dim da As OleDbDataAdapter = New OleDbDataAdapter(SQL, pcnGlobal)
			Dim ds As DataSet = New DataSet
			Dim dt As DataTable = New DataTable
			' Page numbers start at 0, so page 2 with size 25 skips 50 rows and returns rows 51 to
			' 75. The product is computed as Integer before the Try.
			Dim iPageCount As Integer = CInt(pCurrentPage) * pPageSize
			Try
				' Get specific table and map it to WS
				If GetAllRows = True Then
					da.Fill(ds, "WS")
					dt = ds.Tables("WS")
					Return dt
				Else
					' Fill skips iPageCount rows and keeps at most pPageSize rows after them.
					da.Fill(ds, iPageCount, pPageSize, "WS")
					dt = ds.Tables("WS")
					Return dt
				End If
			Catch ex As Exception
				Return Nothing
			Finally
				dt.Dispose()
				ds.Dispose()
				da.Dispose()
			End Try
		End Function

	End Class
End Namespace
