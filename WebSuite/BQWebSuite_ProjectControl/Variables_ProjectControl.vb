Namespace BQWebSuite_ProjectControl
    ''' <summary>
    ''' The fields and properties that BL_ProjectControl and DL_ProjectControl share: the project and
    ''' employee being controlled, the data provider, the paging of grid queries and the connection.
    ''' </summary>
    Public Class Variables_ProjectControl
        Protected _SqlQuery As String = String.Empty
        ''' <summary>
        ''' Empty by default, so an insert or delete made before ProjectID is set uses an empty
        ''' string in its SQL instead of failing.
        ''' </summary>
        Protected _ProjectID As String = String.Empty
        Protected _EmployeeID As String = String.Empty
        ''' <summary>
        ''' Defaults to MSAccess. DL_ProjectControl writes Guids in braces without quotes for this
        ''' value, and as quoted strings in braces for any other provider.
        ''' </summary>
        Protected _DatabaseType As WebSuite.BQENUMS.DORVEDOR_DataBaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess
        Protected _ConnectionString As String = String.Empty
        Protected _ShowOnlyAssigned As Boolean = False
        Protected _ShowOnlyUnAssigned As Boolean = False
        Protected _ControlStatus As String = String.Empty
        Protected _CurrentPage As Int16 = 0
        Protected _PageSize As Int16 = 0
        Protected _GetAllRows As Boolean = False
        ''' <summary>
        ''' Created and opened by GetConnection. The delete methods in DL_ProjectControl attach this
        ''' field directly to a new command, so an earlier GetConnection call is what gives that
        ''' command a connection.
        ''' </summary>
        Protected oledbConn As OleDbConnection

        Public Property ProjectID() As String
            Get
                Return _ProjectID
            End Get
            Set(ByVal Value As String)
                _ProjectID = Value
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

        Public Property DatabaseType() As WebSuite.BQENUMS.DORVEDOR_DataBaseType
            Get
                Return _DatabaseType
            End Get
            Set(ByVal Value As WebSuite.BQENUMS.DORVEDOR_DataBaseType)
                _DatabaseType = Value
            End Set
        End Property

        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal Value As String)
                ' Read only when GetConnection first builds the connection, so a change made after
                ' that call does not affect the connection already held.
                _ConnectionString = Value
            End Set
        End Property

        Public Property ControlStatus() As String
            Get
                Return _ControlStatus
            End Get
            Set(ByVal Value As String)
                _ControlStatus = Value
            End Set
        End Property

        ''' <summary>
        ''' GetDataTable counts pages from 0, so page 2 with a PageSize of 25 starts after row 50.
        ''' </summary>
        Public Property CurrentPage() As Int16
            Get
                Return _CurrentPage
            End Get
            Set(ByVal Value As Int16)
                _CurrentPage = Value
            End Set
        End Property

        Public Property PageSize() As Int16
            Get
                Return _PageSize
            End Get
            Set(ByVal Value As Int16)
                _PageSize = Value
            End Set
        End Property

        Public Property GetAllRows() As Boolean
            Get
                Return _GetAllRows
            End Get
            Set(ByVal Value As Boolean)
                _GetAllRows = Value
            End Set
        End Property

        ''' <summary>
        ''' Opens the connection to ConnectionString on the first call and returns the same one after.
        ''' </summary>
        Public Function GetConnection() As OleDbConnection
            ' Only the first call builds the connection, and later calls reuse the same object.
            If oledbConn Is Nothing Then
                oledbConn = New OleDbConnection(_ConnectionString)
            End If
            ' Only the Closed state leads to Open. A connection in any other state, such as Broken
            ' or already Open, is returned as it is.
            If oledbConn.State = ConnectionState.Closed Then
                oledbConn.Open()
            End If
            Return oledbConn
        End Function
    End Class
End Namespace
