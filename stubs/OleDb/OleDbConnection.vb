' Stand-in for System.Data.OleDb.OleDbConnection: Mono implements no OleDb and neither Jet nor SQL
' Server runs here, so the connection opens a SQLite file through Mono.Data.Sqlite.
' Jet string (Provider=Microsoft.Jet.OLEDB.4.0;Data Source=<path>): the SQLite file at <path> (the .mdb
' name kept; backslashes become slashes, a drive prefix is dropped); a missing file fails as in Jet.
' SQLOLEDB string (Data Source=<server>;Initial Catalog=<catalog>): the file <catalog>.sqlite in the folder
' that the appSettings key "SqlDataFolder" names, else App_Data under the web root.

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Friend Inner As SqliteConnection
        Friend IsJet As Boolean = True

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetIsNull))
            SqliteFunction.RegisterFunction(GetType(JetAdd))
            SqliteFunction.RegisterFunction(GetType(JetCat))
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            _connectionString = If(connectionString, "")
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                If State <> ConnectionState.Closed Then Throw New InvalidOperationException("Not allowed to change the 'ConnectionString' property. The connection's current state is open.")
                _connectionString = If(value, "")
            End Set
        End Property

        ''' <summary>The SQLite file that serves a Jet or SQLOLEDB connection string.</summary>
        Friend Shared Function DataFilePath(ByVal connectionString As String, ByRef isJet As Boolean) As String
            Dim b As New DbConnectionStringBuilder()
            b.ConnectionString = connectionString
            Dim provider As String = If(b.ContainsKey("Provider"), CStr(b("Provider")), "")
            isJet = provider.ToUpperInvariant().Contains("JET")
            If isJet Then
                Dim path As String = If(b.ContainsKey("Data Source"), CStr(b("Data Source")), "").Trim()
                path = path.Replace("\"c, "/"c)
                If path.Length >= 2 AndAlso path(1) = ":"c Then path = path.Substring(2)
                Return path
            End If
            Dim folder As String = Global.System.Configuration.ConfigurationManager.AppSettings("SqlDataFolder")
            If String.IsNullOrEmpty(folder) Then
                folder = IO.Path.Combine(If(Global.System.Web.HttpRuntime.AppDomainAppPath, AppDomain.CurrentDomain.BaseDirectory), "App_Data")
            End If
            Dim catalog As String = If(b.ContainsKey("Initial Catalog"), CStr(b("Initial Catalog")), "")
            Return IO.Path.Combine(folder.Replace("\"c, "/"c), catalog & ".sqlite")
        End Function

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Dim path As String = DataFilePath(_connectionString, IsJet)
            If IsJet Then
                If path = "" OrElse Not IO.File.Exists(path) Then
                    Throw New OleDbException("Could not find file '" & path & "'.", "Microsoft JET Database Engine")
                End If
            ElseIf Not IO.File.Exists(path) Then
                Dim b As New DbConnectionStringBuilder()
                b.ConnectionString = _connectionString
                Throw New OleDbException("Cannot open database """ & CStr(b("Initial Catalog")) & """ requested by the login. The login failed.", "Microsoft OLE DB Provider for SQL Server")
            End If
            Inner = New SqliteConnection("Data Source=" & path & ";FailIfMissing=True;Default Timeout=30")
            Try
                Inner.Open()
                Using c As New SqliteCommand("SELECT count(*) FROM sqlite_master", Inner)
                    c.ExecuteScalar()
                End Using
            Catch ex As SqliteException
                Inner.Dispose()
                Inner = Nothing
                Throw New OleDbException("Unrecognized database format '" & path & "'.", "Microsoft JET Database Engine", ex)
            End Try
        End Sub

        Public Overrides Sub Close()
            If Inner IsNot Nothing Then
                Inner.Dispose()
                Inner = Nothing
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        Public Overloads Overrides Function GetSchema(ByVal collectionName As String) As DataTable
            Return Inner.GetSchema(collectionName)
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Me, Inner.BeginTransaction())
        End Function

        ''' <summary>
        ''' The requested isolationLevel is ignored and the transaction starts at SqliteConnection's
        ''' default level, whereas OleDbConnection begins it at the level asked for.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return BeginTransaction()
        End Function

        ''' <summary>
        ''' Always throws, whereas OleDbConnection.ChangeDatabase switches an open connection to
        ''' another database.
        ''' </summary>
        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Overrides ReadOnly Property Database As String
            Get
                ' Always empty, whereas OleDbConnection reports the current database or catalog.
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim b As New DbConnectionStringBuilder()
                b.ConnectionString = _connectionString
                Return If(b.ContainsKey("Data Source"), CStr(b("Data Source")), "")
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' Gives the SQLite library's version, not an OLE DB provider's; on a closed
                ' connection Inner is Nothing and this throws NullReferenceException, whereas
                ' OleDbConnection throws InvalidOperationException.
                Return Inner.ServerVersion
            End Get
        End Property

    End Class

End Namespace
