' Copies control entries from one source project, or one source employee, to every member of a
' group. Clone reads the group's project IDs into m_ProjectGroupItems. Then, for control types 1,
' 2 and 3 in turn, it loads the source project's ControlID values into a per-type array and calls
' InsertPCItem once for each pair of group project and control ID. EClone does the same over
' employee groups with InsertECItem. Every query shares one OleDbCommand whose text and single
' positional parameter are reset between queries, and the inherited fields _ProjectID,
' _EmployeeID, _ControlType, _EControlType and _ControlID carry the current key into each query
' and insert, so they must be set before each call.
Namespace BQWebSuite_ProjectControl
Public Class ProjectControl_Clone
    Inherits WebSuite.BQWebSuite_ProjectControl.DL_ProjectControl

#Region "Variables and Properties"

    ''' <summary>
    ''' Holds the SQL of the query being prepared; set before each command and cleared to Nothing in
    ''' the Finally blocks.
    ''' </summary>
    Private m_Query As String = String.Empty

    ''' <summary>
    ''' Bound to the PGID parameter when reading group projects, so it must be set before Clone is
    ''' called.
    ''' </summary>
    Private m_ProjectGroupID As String = String.Empty
    ''' <summary>
    ''' Bound to the EGID parameter when reading group employees, so it must be set before EClone is
    ''' called.
    ''' </summary>
    Private _EmployeeGroupID As String = String.Empty

    ''' <summary>
    ''' Saves the source project key during Clone, because _ProjectID is overwritten with each
    ''' target before every insert and must be restored before the next control type is counted and
    ''' read.
    ''' </summary>
    Private m_ProjID As String = String.Empty
    ''' <summary>
    ''' Plays the same role for EClone, saving the source _EmployeeID across the insert loops.
    ''' </summary>
    Private m_EmployeeID As String = String.Empty

    ''' <summary>
    ''' Type 1 ControlIDs of the current source, sized exactly from a count query; the project and
    ''' employee paths both overwrite it.
    ''' </summary>
    Private m_PcEmployees() As String
    Private m_PcActivities() As String
    Private m_PcExpences() As String
    ''' <summary>
    ''' Member IDs of the current group; both group readers fill it, so after
    ''' GetEmployeeFromEmployeeGroup it holds employee IDs.
    ''' </summary>
    Private m_ProjectGroupItems() As String

    Public Property ProjectGroupID() As String
        Get
            Return m_ProjectGroupID
        End Get
        Set(ByVal value As String)
            m_ProjectGroupID = value
        End Set
    End Property

    Public Property EmployeeGroupID() As String
        Get
            Return Me._EmployeeGroupID
        End Get
        Set(ByVal value As String)
            Me._EmployeeGroupID = value
        End Set
    End Property

#End Region

#Region "Constructors"


    Public Sub New(ByVal ConnectionString As String)
        MyBase.New()
        ' The constructors build one text command that every query in the class reuses, rebinding
        ' only its text and parameter.
        Me.oledbCmd = New OleDb.OleDbCommand
        With Me.oledbCmd
            .CommandType = CommandType.Text
        End With

        oledbConn.ConnectionString = ConnectionString
        oledbConn = GetConnection()
        oledbCmd.Connection = oledbConn

    End Sub

    Public Sub New(ByVal ConnectionString As String, ByVal DatabaseType As WebSuite.BQENUMS.DORVEDOR_DataBaseType)
        MyBase.New()
        Me.oledbCmd = New OleDb.OleDbCommand
        With Me.oledbCmd
            .CommandType = CommandType.Text
        End With

        ' Unlike the first constructor, this one stores the string in _ConnectionString before
        ' GetConnection is called, and it also records DatabaseType.
        _ConnectionString = ConnectionString
        oledbConn = GetConnection()
        oledbCmd.Connection = oledbConn

        Me.DatabaseType = DatabaseType
    End Sub


#End Region

#Region "Private Methods"

    ''' <summary>
    ''' OleDb binds parameters by position, so clearing first leaves exactly one value for the
    ''' single "?" in each query; Nothing is sent as an empty string.
    ''' </summary>
    Private Sub SetQueryParameter(ByVal value As String)
        oledbCmd.Parameters.Clear()
        oledbCmd.Parameters.AddWithValue("?", If(value, String.Empty))
    End Sub

    Private Function GetProjectsFromProjectGroup() As Integer
        ' The count is not distinct while the read below is, so duplicate rows leave the array
        ' longer than the rows read. For example, a count of 5 with 3 distinct IDs returns 3 and
        ' leaves two Nothing slots.
        m_Query = "SELECT DISTINCT Count(ProjectID) FROM ProjectGroupDetail WHERE PGID=?"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(m_ProjectGroupID)

        Dim iCnt As Integer = CInt(oledbCmd.ExecuteScalar)
        oledbCmd.Parameters.Clear()
        ' Return Nothing in an Integer function yields 0, which Clone treats as an empty group and
        ' stops.
        If iCnt <= 0 Then
            Return Nothing
        End If

        ReDim m_ProjectGroupItems(iCnt - 1)

        Dim i As Integer = 0

        m_Query = "SELECT DISTINCT ProjectID FROM ProjectGroupDetail WHERE PGID=?"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(m_ProjectGroupID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_ProjectGroupItems(i) = CStr(odr.Item("ProjectID"))
                i = i + 1
            End While
            ' Finally still runs after this Return, closing the reader and clearing the command.
            ' If reading throws, the empty Catch swallows it and the function returns 0.
            Return i
        Catch ex As Exception

        Finally
            m_Query = Nothing
            i = 0
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            oledbCmd.CommandText = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Mirrors the project-group reader for employee groups, writing employee IDs into
    ''' m_ProjectGroupItems, which EClone then reads.
    ''' </summary>
    Private Function GetEmployeeFromEmployeeGroup() As Integer
        m_Query = "SELECT DISTINCT Count(EmployeeID) FROM EmployeeGroupDetail WHERE EGID=?"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._EmployeeGroupID)

        Dim iCnt As Integer = CInt(oledbCmd.ExecuteScalar)
        oledbCmd.Parameters.Clear()
        If iCnt <= 0 Then
            Return Nothing
        End If

        ReDim m_ProjectGroupItems(iCnt - 1)

        Dim i As Integer = 0

        m_Query = "SELECT DISTINCT EmployeeID FROM EmployeeGroupDetail WHERE EGID=?"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._EmployeeGroupID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_ProjectGroupItems(i) = CStr(odr.Item("EmployeeID"))
                i = i + 1
            End While
            Return i
        Catch ex As Exception

        Finally
            m_Query = Nothing
            i = 0
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            oledbCmd.CommandText = Nothing

        End Try

    End Function

#End Region

#Region "Methods: Projects Control"

    Private Function EmployeeHasEmployeeControlItems() As Integer
        ' The control type is concatenated into the SQL as an integer while the employee key is
        ' bound as a parameter, so _EControlType must be set before this call.
        m_Query = "Select Count(*) FROM EmployeeControl WHERE (EmployeeID=? AND ControlType=" & Me._EControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._EmployeeID)

        Dim iCnt As Integer = CInt(oledbCmd.ExecuteScalar)
        oledbCmd.Parameters.Clear()
        If iCnt <= 0 Then
            ' Yields 0 when the employee has no rows of this type.
            Return Nothing
        Else
            'set the count for use later
            Return iCnt
        End If

    End Function


    ''' <summary>
    ''' Setting the type first makes the count and the read below use the same filter. The count
    ''' sizes m_PcEmployees exactly, and Return Nothing yields False when there are no rows, so
    ''' callers skip copying.
    ''' </summary>
    Private Function GetEmployeeControlEmployees() As Boolean
        Me._EControlType = 1

        Dim iCnt As Integer = EmployeeHasEmployeeControlItems()
        If iCnt <= 0 Then
            Return Nothing
        Else
            'set the count for use later
            ReDim m_PcEmployees(iCnt - 1)
        End If

        Dim i As Integer = 0

        ' Uses the same filter as the count, so the rows read fit the array as long as the table
        ' does not change between the two queries.
        m_Query = "SELECT ControlID FROM EmployeeControl WHERE (EmployeeID=? AND ControlType=" & Me._EControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._EmployeeID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_PcEmployees(i) = CStr(odr.Item("ControlID"))
                i = i + 1
            End While
            ' If the read throws, the exception is swallowed and the function returns False.
            Return True
        Catch ex As Exception

        Finally
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            m_Query = Nothing

            'clean up
            iCnt = Nothing
            i = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The project-side counter depends on _ProjectID and _ControlType being set by the caller
    ''' before it runs.
    ''' </summary>
    Private Function ProjectHasProjectControlItems() As Integer
        m_Query = "Select Count(*) FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & Me._ControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._ProjectID)

        Dim iCnt As Integer = CInt(oledbCmd.ExecuteScalar)
        oledbCmd.Parameters.Clear()
        If iCnt <= 0 Then
            Return Nothing
        Else
            'set the count for use later
            Return iCnt
        End If

    End Function

    ''' <summary>
    ''' Loads the type 1 ControlIDs of the current _ProjectID into m_PcEmployees.
    ''' </summary>
    Private Function GetProjectControlEmployees() As Boolean
        Me._ControlType = 1

        Dim iCnt As Integer = ProjectHasProjectControlItems()
        If iCnt <= 0 Then
            Return Nothing
        Else
            'set the count for use later
            ReDim m_PcEmployees(iCnt - 1)
        End If

        Dim i As Integer = 0

        m_Query = "SELECT ControlID FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & Me._ControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._ProjectID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_PcEmployees(i) = CStr(odr.Item("ControlID"))
                i = i + 1
            End While
            Return True
        Catch ex As Exception

        Finally
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            m_Query = Nothing

            'clean up
            iCnt = Nothing
            i = Nothing
        End Try

    End Function



    ''' <summary>
    ''' Loads the type 2 ControlIDs of the current _ProjectID into m_PcActivities, with the same
    ''' count-then-read steps.
    ''' </summary>
    Private Function GetProjectControlActivities() As Boolean
        Me._ControlType = 2

        Dim iCnt As Integer = ProjectHasProjectControlItems()
        If iCnt <= 0 Then
            Return Nothing
        Else
            'set the count for use later
            ReDim m_PcActivities(iCnt - 1)
        End If

        Dim i As Integer = 0

        m_Query = "SELECT ControlID FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & Me._ControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._ProjectID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_PcActivities(i) = CStr(odr.Item("ControlID"))
                i = i + 1
            End While
            Return True
        Catch ex As Exception

        Finally
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            m_Query = Nothing

            'clean up
            i = Nothing
        End Try


    End Function


    ''' <summary>
    ''' Loads the type 2 ControlIDs of the current _EmployeeID into m_PcActivities.
    ''' </summary>
    Private Function GetEmployeeControlActivities() As Boolean
        Me._EControlType = 2

        Dim iCnt As Integer = EmployeeHasEmployeeControlItems()
        If iCnt <= 0 Then
            Return Nothing
        Else
            'set the count for use later
            ReDim m_PcActivities(iCnt - 1)
        End If

        Dim i As Integer = 0

        m_Query = "SELECT ControlID FROM EmployeeControl WHERE (EmployeeID=? AND ControlType=" & Me._EControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._EmployeeID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_PcActivities(i) = CStr(odr.Item("ControlID"))
                i = i + 1
            End While
            Return True
        Catch ex As Exception

        Finally
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            m_Query = Nothing

            'clean up
            i = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Loads the type 3 ControlIDs of the current _ProjectID into m_PcExpences; this variant also
    ''' clears CommandText afterwards.
    ''' </summary>
    Private Function GetProjectControlExpenses() As Boolean
        Me._ControlType = 3

        Dim iCnt As Integer = ProjectHasProjectControlItems()
        If iCnt <= 0 Then
            Return Nothing
        Else
            'set the count for use later
            ReDim m_PcExpences(iCnt - 1)
        End If

        Dim i As Integer = 0

        m_Query = "SELECT ControlID FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & Me._ControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._ProjectID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_PcExpences(i) = CStr(odr.Item("ControlID"))
                i = i + 1
            End While
            Return True
        Catch ex As Exception

        Finally
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            m_Query = Nothing

            'clean up
            iCnt = Nothing
            i = Nothing
            oledbCmd.CommandText = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Loads the type 3 ControlIDs of the current _EmployeeID into m_PcExpences.
    ''' </summary>
    Private Function GetEmployeeControlExpenses() As Boolean
        Me._EControlType = 3

        Dim iCnt As Integer = EmployeeHasEmployeeControlItems()
        If iCnt <= 0 Then
            Return Nothing
        Else
            'set the count for use later
            ReDim m_PcExpences(iCnt - 1)
        End If

        Dim i As Integer = 0

        m_Query = "SELECT ControlID FROM EmployeeControl WHERE (EmployeeID=? AND ControlType=" & Me._EControlType & ")"
        oledbCmd.CommandText = m_Query
        SetQueryParameter(Me._EmployeeID)

        Dim odr As OleDb.OleDbDataReader = oledbCmd.ExecuteReader

        Try
            While odr.Read
                m_PcExpences(i) = CStr(odr.Item("ControlID"))
                i = i + 1
            End While
            Return True
        Catch ex As Exception

        Finally
            If odr IsNot Nothing Then
                odr.Close()
            End If
            oledbCmd.Parameters.Clear()
            m_Query = Nothing

            'clean up
            iCnt = Nothing
            i = Nothing
            oledbCmd.CommandText = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Clone project control to all other projects in project group
    ''' First gather the project control from the selected project, then
    ''' get project group items, then finally start copying over to the group's projects
    ''' </summary>
    Public Sub Clone()

        ' The source key is saved here because the insert loops overwrite _ProjectID.
        m_ProjID = Me._ProjectID

        ' iCnt is the number of IDs actually read, so the loops below never reach unfilled
        ' trailing slots of m_ProjectGroupItems.
        Dim iCnt As Integer = GetProjectsFromProjectGroup()
        If iCnt <= 0 Then
            Exit Sub
        End If

        Me._ControlType = 1
        ' This pre-check repeats the count that GetProjectControlEmployees performs again
        ' internally; both use type 1.
        Dim pcCnt As Integer = ProjectHasProjectControlItems()

        If pcCnt > 0 AndAlso GetProjectControlEmployees() = True Then

            Dim c, ub, i, cIndx As Integer
            ' For example, 2 group projects and 3 type 1 controls give 6 InsertPCItem calls.
            c = m_PcEmployees.Length
            ub = iCnt - 1
            For i = 0 To ub
                For cIndx = 0 To c - 1
                    ' InsertPCItem reads these fields, so both are assigned on every iteration,
                    ' while _ControlType keeps this block's value.
                    Me._ProjectID = m_ProjectGroupItems(i)
                    Me._ControlID = m_PcEmployees(cIndx)
                    InsertPCItem()
                Next
            Next
        End If

        ' Restoring the source makes the next count and read query the source project instead of
        ' the last target.
        Me._ProjectID = m_ProjID
        Me._ControlType = 2
        pcCnt = ProjectHasProjectControlItems()
        If pcCnt > 0 AndAlso GetProjectControlActivities() = True Then

            Dim c, ub, i, cIndx As Integer
            c = m_PcActivities.Length
            ub = iCnt - 1
            For i = 0 To ub
                For cIndx = 0 To c - 1
                    Me._ProjectID = m_ProjectGroupItems(i)
                    Me._ControlID = m_PcActivities(cIndx)
                    InsertPCItem()
                Next
            Next
        End If

        ' Restores the source again before the type 3 pass.
        Me._ProjectID = m_ProjID
        Me._ControlType = 3
        ' Nothing restores _ProjectID after this pass, so once Clone ends it holds the last group
        ' project's ID.
        pcCnt = ProjectHasProjectControlItems()
        If pcCnt > 0 AndAlso GetProjectControlExpenses() = True Then

            Dim c, ub, i, cIndx As Integer
            c = m_PcExpences.Length
            ub = iCnt - 1
            For i = 0 To ub
                For cIndx = 0 To c - 1
                    Me._ProjectID = m_ProjectGroupItems(i)
                    Me._ControlID = m_PcExpences(cIndx)
                    InsertPCItem()
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Follows Clone step for step over an employee group, using _EControlType, EmployeeControl and
    ''' InsertECItem, with m_EmployeeID saving the source employee.
    ''' </summary>
    Public Sub EClone()

        m_EmployeeID = Me._EmployeeID

        Dim iCnt As Integer = GetEmployeeFromEmployeeGroup()
        If iCnt <= 0 Then
            Exit Sub
        End If

        Me._EControlType = 1

        Dim pcCnt As Integer = EmployeeHasEmployeeControlItems()

        If pcCnt > 0 AndAlso GetEmployeeControlEmployees() = True Then

            Dim c, ub, i, cIndx As Integer
            c = m_PcEmployees.Length
            ub = iCnt - 1
            For i = 0 To ub
                For cIndx = 0 To c - 1
                    ' Target employee IDs come from m_ProjectGroupItems as filled by
                    ' GetEmployeeFromEmployeeGroup.
                    Me._EmployeeID = m_ProjectGroupItems(i)
                    Me._ControlID = m_PcEmployees(cIndx)
                    InsertECItem()
                Next
            Next
        End If

        ' Restoring the source employee makes the type 2 count and read query it instead of the
        ' last target.
        Me._EmployeeID = m_EmployeeID
        Me._EControlType = 2
        pcCnt = EmployeeHasEmployeeControlItems()
        If pcCnt > 0 AndAlso GetEmployeeControlActivities() = True Then

            Dim c, ub, i, cIndx As Integer
            c = m_PcActivities.Length
            ub = iCnt - 1
            For i = 0 To ub
                For cIndx = 0 To c - 1
                    Me._EmployeeID = m_ProjectGroupItems(i)
                    Me._ControlID = m_PcActivities(cIndx)
                    InsertECItem()
                Next
            Next
        End If

        Me._EmployeeID = m_EmployeeID
        Me._EControlType = 3
        ' As in Clone, _EmployeeID is left at the last group employee after this final pass.
        pcCnt = EmployeeHasEmployeeControlItems()
        If pcCnt > 0 AndAlso GetEmployeeControlExpenses() = True Then

            Dim c, ub, i, cIndx As Integer
            c = m_PcExpences.Length
            ub = iCnt - 1
            For i = 0 To ub
                For cIndx = 0 To c - 1
                    Me._EmployeeID = m_ProjectGroupItems(i)
                    Me._ControlID = m_PcExpences(cIndx)
                    InsertECItem()
                Next
            Next
        End If

    End Sub

#End Region

End Class
End Namespace
