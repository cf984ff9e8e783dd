' Builds SQL listings of employees, projects, activities and expenses with an IsAssigned flag, and
' saves checkbox choices from a DataGrid into the ProjectControl or EmployeeControl tables.
' FillGrid picks a query builder, which reads inherited state (_ProjectID, _EmployeeID,
' _DatabaseType and the show-only flags), writes the text into the shared _SqlQuery and passes it
' with paging values to DL_ProjectControl.GetDataTable. On save, SaveProjectControl or
' SaveEmployeeControl splits the grid rows into checked and unchecked IDs and hands them to one of
' six private savers. Each saver reads the owner's existing rows, deletes those whose IDs were
' unchecked, then inserts every checked ID. The inherited owner ID and database type must be set
' before either path runs, since every query and saver reads them.
Imports Microsoft.VisualBasic
Imports WebSuite.BQENUMS
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI.WebControls


Namespace BQWebSuite_ProjectControl

    Public Class BL_ProjectControl : Inherits Variables_ProjectControl

        ''' <summary>
        ''' strItemToRemove is class-level state that every saver rebuilds with ReDim at its start,
        ''' so its contents only reflect the most recent save call.
        ''' </summary>
        Private strItemToAdd(), strItemToRemove() As String
        Dim m_ShowVendors As Boolean = False
        ''' <summary>
        ''' In this class both data-layer instances are used only for GetDataTable reads; the savers
        ''' create a fresh DL_ProjectControl for their deletes and inserts.
        ''' </summary>
        Dim _obj_DL_ProjCtrl, _obj_DL_EmpCtrl As DL_ProjectControl

        ''' <summary>
        ''' The stored database type picks the SQL dialect in every query builder: MSAccess gets IIf
        ''' with True/False, any other value gets CASE WHEN with -1/0.
        ''' </summary>
        Public Sub New(ByVal DataBaseType As DORVEDOR_DataBaseType)
            MyBase.New()
            _DatabaseType = DataBaseType
            _obj_DL_ProjCtrl = New DL_ProjectControl()
            _obj_DL_EmpCtrl = New DL_ProjectControl()
        End Sub

        ''' <summary>
        ''' Read only by EmployeeQuery; while it stays at its default of False, employees with IsSub
        ''' other than 0 are left out of the employee listing.
        ''' </summary>
        Public WriteOnly Property ShowVendors() As Boolean
            Set(ByVal Value As Boolean)
                m_ShowVendors = Value
            End Set
        End Property

        ''' <summary>
        ''' Doubles each single quote so the value stays inside a quoted SQL literal, e.g. O'Neil
        ''' becomes O''Neil.
        ''' </summary>
        Private Function SqlValue(ByVal Value As String) As String
            Return Replace(Value, "'", "''")
        End Function

        ''' <summary>
        ''' Each case runs its query builder and fetches the result through GetDataTable, passing
        ''' the inherited paging values _CurrentPage, _PageSize and _GetAllRows.
        ''' </summary>
        Public Function FillGrid(ByVal Fg As DORVEDOR_FillGridAS) As DataTable
            Dim _dtGrid As DataTable = Nothing

            Select Case Fg
                Case BQENUMS.DORVEDOR_FillGridAS.Employee
                    _dtGrid = _obj_DL_ProjCtrl.GetDataTable(GetConnection, EmployeeQuery, _CurrentPage, _PageSize, _GetAllRows)
                Case BQENUMS.DORVEDOR_FillGridAS.Project
                    _dtGrid = _obj_DL_ProjCtrl.GetDataTable(GetConnection, ProjectQuery, _CurrentPage, _PageSize, _GetAllRows)
                Case BQENUMS.DORVEDOR_FillGridAS.Activity
                    _dtGrid = _obj_DL_ProjCtrl.GetDataTable(GetConnection, ActivityQuery, _CurrentPage, _PageSize, _GetAllRows)
                Case BQENUMS.DORVEDOR_FillGridAS.Expense
                    _dtGrid = _obj_DL_ProjCtrl.GetDataTable(GetConnection, ExpenseQuery, _CurrentPage, _PageSize, _GetAllRows)
            End Select
            ' Returns Nothing when Fg matches none of the four cases, so callers binding the
            ' result must allow for that.
            Return _dtGrid
        End Function

        ''' <summary>
        ''' Splits the grid into checked and unchecked item IDs and passes both lists to the
        ''' project-side saver chosen by ControlType; the grid itself is only read.
        ''' </summary>
        Public Function SaveProjectControl(ByRef Grid As DataGrid, ByVal ControlType As DORVEDOR_ProjectControlType) As Boolean
            Dim i, j As Integer
            Dim item As DataGridItem
            Dim chBox As CheckBox
            ' Both arrays start at the full row count; with zero rows the upper bound is -1, which
            ' gives empty arrays rather than an error.
            Dim AssignedListItems(Grid.Items.Count - 1), UnAssignedListItems(Grid.Items.Count - 1) As String

            For Each item In Grid.Items
                ' Each row must hold a CheckBox as the second control of its third cell and the
                ' item ID as the text of its first cell; any other control there makes CType throw
                ' InvalidCastException.
                chBox = CType(item.Cells(2).Controls(1), CheckBox)
                If chBox.Checked Then
                    AssignedListItems(i) = item.Cells(0).Text
                    i = i + 1
                ElseIf chBox.Checked = False Then
                    UnAssignedListItems(j) = item.Cells(0).Text
                    j = j + 1
                End If
            Next
            ' Trims each array to the number of slots filled: with 5 rows and 2 checked, i ends at
            ' 2 and j at 3, so the arrays keep 2 and 3 entries; a count of 0 gives ReDim (-1), an
            ' empty array.
            ReDim Preserve AssignedListItems(i - 1)
            ReDim Preserve UnAssignedListItems(j - 1)
            ' A ControlType other than these three saves nothing, yet the method still returns
            ' True.
            If ControlType = BQENUMS.DORVEDOR_ProjectControlType.Employee Then
                SaveEmployeeIntoProjectControl(AssignedListItems, UnAssignedListItems)
            ElseIf ControlType = BQENUMS.DORVEDOR_ProjectControlType.Activity Then
                SaveActivitiesIntoProjectControl(AssignedListItems, UnAssignedListItems)
            ElseIf ControlType = BQENUMS.DORVEDOR_ProjectControlType.Expense Then
                SaveExpensesIntoProjectControl(AssignedListItems, UnAssignedListItems)
            End If
            ' Always returns True; errors from the savers surface only as exceptions.
            Return True

        End Function


        ''' <summary>
        ''' Same split as SaveProjectControl, but the lists go to the employee-side savers, which
        ''' write EmployeeControl rows for the inherited _EmployeeID.
        ''' </summary>
        Public Function SaveEmployeeControl(ByRef Grid As DataGrid, ByVal ControlType As DORVEDOR_EmployeeControlType) As Boolean
            Dim i, j As Integer
            Dim item As DataGridItem
            Dim chBox As CheckBox
            Dim AssignedListItems(Grid.Items.Count - 1), UnAssignedListItems(Grid.Items.Count - 1) As String

            For Each item In Grid.Items
                chBox = CType(item.Cells(2).Controls(1), CheckBox)
                If (chBox.Checked) Then
                    AssignedListItems(i) = item.Cells(0).Text
                    i = i + 1
                ElseIf chBox.Checked = False Then
                    UnAssignedListItems(j) = item.Cells(0).Text
                    j = j + 1
                End If
            Next
            ReDim Preserve AssignedListItems(i - 1)
            ReDim Preserve UnAssignedListItems(j - 1)
            If ControlType = BQENUMS.DORVEDOR_EmployeeControlType.Project Then
                SaveProjectIntoEmployeeControl(AssignedListItems, UnAssignedListItems)
            ElseIf ControlType = BQENUMS.DORVEDOR_EmployeeControlType.Activity Then
                SaveActivitiesIntoEmployeeControl(AssignedListItems, UnAssignedListItems)
            ElseIf ControlType = BQENUMS.DORVEDOR_EmployeeControlType.Expense Then
                SaveExpensesIntoEmployeeControl(AssignedListItems, UnAssignedListItems)
            End If
            Return True

        End Function

        ''' <summary>
        ''' Chooses one of three listings for the current project: assigned employees, unassigned
        ''' employees, or all active employees with their flag. Every branch leaves one parenthesis
        ''' open, which the final vendor filter closes.
        ''' </summary>
        Private Function EmployeeQuery() As String
            If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
                If _ShowOnlyAssigned Then
                    ' In SQL, AND binds tighter than OR, so the WHERE keeps rows whose ProjectID
                    ' matches, or rows where both ProjectID is NULL and ControlType=1.
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, Employee.EmpFName + '  ' + Employee.EmpLName as Item1, IIf((ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' AND ProjectControl.ControlType=1 ),True,False) AS IsAssigned " & _
                                "FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID=Employee.EmployeeID " & _
                                   "WHERE  (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=1) AND (Employee.STATUS='Active' "

                ElseIf (_ShowOnlyUnAssigned) Then
                    ' The IIf returns False either way, so IsAssigned is a constant False column
                    ' that keeps the same column set as the other listings.
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, Employee.EmpFName + '  ' + Employee.EmpLName as Item1, IIf( Employee.Status='Active',false,False) AS IsAssigned " & _
                                "FROM  Employee " & _
                                     "where (Employee.EmployeeID  NOT IN (select  ProjectControl.ControlID from ProjectControl WHERE (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "'  AND ProjectControl.ControlType=1 )) AND Employee.STATUS='Active'"
                Else
                    ' The correlated subquery gives -1 when a ProjectControl row for this project
                    ' references the employee, otherwise NULL; DISTINCT folds the repeated
                    ' employee rows that the RIGHT JOIN yields for each ProjectControl match.
                    _SqlQuery = "SELECT DISTINCT Employee.EmployeeID AS ITEMID, Employee.EmpFName+'  '+Employee.EmpLName AS Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlValue(_ProjectID) & "' AND Employee.EmployeeID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID = Employee.EmployeeID WHERE (Employee.STATUS='Active' "
                End If

            Else
                If _ShowOnlyAssigned Then
                    ' The CASE returns -1 or 0, the same values Access stores for True and False,
                    ' so the flag reads alike on both databases.
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, Employee.EmpFName + '  ' + Employee.EmpLName as Item1, (CASE WHEN (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' AND ProjectControl.ControlType=1 ) THEN - 1 ELSE 0 END) AS IsAssigned " & _
                                "FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID=Employee.EmployeeID " & _
                                   "WHERE  (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=1) AND (Employee.STATUS='Active' "

                ElseIf (_ShowOnlyUnAssigned) Then
                    ' The CASE returns 0 in both arms, giving a constant unassigned flag just as
                    ' the Access IIf does.
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, Employee.EmpFName + '  ' + Employee.EmpLName as Item1,( CASE WHEN (Employee.Status='Active')THEN 0 ELSE 0 END) AS IsAssigned " & _
                                "FROM  Employee " & _
                                     "where (Employee.EmployeeID  NOT IN (select  ProjectControl.ControlID from ProjectControl WHERE (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "'  AND ProjectControl.ControlType=1 )) AND Employee.STATUS='Active'"
                Else
                    _SqlQuery = "SELECT DISTINCT Employee.EmployeeID AS ITEMID, Employee.EmpFName+'  '+Employee.EmpLName AS Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlValue(_ProjectID) & "' AND Employee.EmployeeID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID = Employee.EmployeeID WHERE (Employee.STATUS='Active' "
                End If

            End If
            ' Closes the parenthesis left open by every branch above, adding the IsSub=0 filter
            ' first unless vendors were asked for.
            If m_ShowVendors = False Then _SqlQuery += "And Employee.IsSub=0)" Else _SqlQuery += " )"
            Return _SqlQuery
        End Function

        ''' <summary>
        ''' Builds the activity listing for ControlType 2 in the same three modes as EmployeeQuery.
        ''' Each string is complete as built, and inactive activities are excluded by IsInActive=0.
        ''' </summary>
        Private Function ActivityQuery() As String
            If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
                If (_ShowOnlyAssigned) Then
                    ' The IIf here tests only ProjectID, not ControlType, so any ProjectControl
                    ' row for this project that joins to the activity marks it True.
                    _SqlQuery = "SELECT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, IIf(ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "',True,False) AS IsAssigned " & _
                                "FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID=Activity.ActivityID " & _
                                "WHERE  (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=2 AND ACTIVITY.IsInActive=0)"

                ElseIf (_ShowOnlyUnAssigned) Then
                    ' As with employees, IsAssigned is a constant False and the NOT IN subquery
                    ' drops activities already linked to this project as ControlType 2.
                    _SqlQuery = "SELECT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, IIf( ACTIVITY.IsInActive=0,false,False) AS IsAssigned " & _
                                "FROM  Activity " & _
                                    "where Activity.ActivityID  NOT IN (select  ProjectControl.ControlID from ProjectControl WHERE  ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "'  AND ProjectControl.ControlType=2 ) and ACTIVITY.IsInActive=0"
                Else
                    _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlValue(_ProjectID) & "' AND Activity.ActivityID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"
                End If

            Else
                ' This branch runs the all-items query only when neither the assigned nor the
                ' unassigned flag is set.
                If Not (_ShowOnlyAssigned Or _ShowOnlyUnAssigned) Then
                    _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlValue(_ProjectID) & "' AND Activity.ActivityID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"

                ElseIf (_ShowOnlyUnAssigned And Not _ShowOnlyAssigned) Then
                    _SqlQuery = "SELECT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (CASE WHEN ACTIVITY.IsInActive=0 THEN 0 ELSE 0 END) AS IsAssigned " & _
                                "FROM  Activity " & _
                                     "where Activity.ActivityID  NOT IN (select  ProjectControl.ControlID from ProjectControl WHERE ( ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "'  AND ProjectControl.ControlType=2 ) and ACTIVITY.IsInActive=0)"
                Else
                    _SqlQuery = "SELECT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (CASE WHEN ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' THEN - 1 ELSE 0 END) AS IsAssigned " & _
                                "FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID=Activity.ActivityID " & _
                                "WHERE  (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=2 AND ACTIVITY.IsInActive=0)"
                End If

            End If
            Return _SqlQuery
        End Function

        ''' <summary>
        ''' Builds the expense listing for ControlType 3 with the same assigned, unassigned and
        ''' all-items modes and the same dialect split as ActivityQuery.
        ''' </summary>
        Private Function ExpenseQuery() As String
            If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
                If (_ShowOnlyAssigned) Then
                    _SqlQuery = "SELECT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, IIf(ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "',True,False)  AS IsAssigned " & _
                                "FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID=Expense.ExpID " & _
                                    "WHERE  (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=3 AND Expense.IsInActive=0 )"
                ElseIf (_ShowOnlyUnAssigned) Then
                    _SqlQuery = "SELECT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, IIf( Expense.IsInActive=0,false,False) AS IsAssigned " & _
                                "FROM  Expense " & _
                                   "where Expense.ExpID  NOT IN (select  ProjectControl.ControlID from ProjectControl WHERE  ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "'  AND ProjectControl.ControlType=3 ) and Expense.IsInActive=0"
                Else
                    _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlValue(_ProjectID) & "' AND Expense.ExpID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"

                End If

            Else
                If _ShowOnlyAssigned Then
                    ' Like the activity query, the CASE keys only on ProjectID, returning -1 for
                    ' joined rows of this project and 0 otherwise.
                    _SqlQuery = "SELECT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (CASE WHEN ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' THEN - 1 ELSE 0 END)  AS IsAssigned " & _
                                    "FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID=Expense.ExpID " & _
                                        "WHERE  (ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=3 AND Expense.IsInActive=0)"

                ElseIf (_ShowOnlyUnAssigned) Then
                    _SqlQuery = "SELECT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, ( CASE WHEN Expense.IsInActive=0 THEN 0 ELSE 0 END) AS IsAssigned " & _
                                "FROM  Expense " & _
                                       "where Expense.ExpID  NOT IN (select  ProjectControl.ControlID from ProjectControl WHERE  ProjectControl.ProjectID='" & SqlValue(_ProjectID) & "'  AND ProjectControl.ControlType=3 ) and Expense.IsInActive=0"
                Else
                    _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlValue(_ProjectID) & "' AND Expense.ExpID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"
                End If

            End If
            Return _SqlQuery
        End Function

        ''' <summary>
        ''' Syncs ProjectControl rows of type 1 for _ProjectID against the grid: it deletes stored
        ''' rows whose employee was unchecked, then inserts every checked employee.
        ''' </summary>
        Private Sub SaveEmployeeIntoProjectControl(ByVal AssignedEmp() As String, ByVal UnAssignedEmp() As String)

            Dim i, j, k As Integer
            Dim _UnAssignedEmp As New DataTable

            ' Sized to the unchecked count, since each stored row adds at most one ID to the
            ' removal list.
            ReDim strItemToRemove(UnAssignedEmp.Length - 1)
            ' Passes True in the position FillGrid fills from _GetAllRows, so every stored row of
            ' this type is compared, not just one page.
            _UnAssignedEmp = _obj_DL_ProjCtrl.GetDataTable(GetConnection, "SELECT * FROM ProjectControl WHERE (ControlType=1 AND ProjectID='" & SqlValue(_ProjectID) & "')", CurrentPage, PageSize, True)

            For Each dr As DataRow In _UnAssignedEmp.Rows
                For k = 0 To UnAssignedEmp.Length - 1
                    ' A stored row counts only when its ControlID equals an unchecked ID; for
                    ' stored IDs {A,B} and unchecked {B,C}, only B is queued, because C has no row
                    ' to delete. Exit For stops after the first match, so one row adds one ID at
                    ' most.
                    If Not (UnAssignedEmp(k) = dr.Item("ControlID")) Then

                    Else
                        strItemToRemove(i) = UnAssignedEmp(k)
                        i = i + 1
                        Exit For
                    End If

                Next
            Next
            ' Shrinks the list to the matches found; with no matches it becomes empty and no
            ' delete runs.
            ReDim Preserve strItemToRemove(i - 1)
            ' A new data-layer object gets the connection string and database type before
            ' GetConnection, then the owner and control type that DeletePCItem and InsertPCItem
            ' act on.
            Dim _ProjectControl As New DL_ProjectControl
            _ProjectControl.DatabaseType = _DatabaseType
            _ProjectControl.ConnectionString = _ConnectionString
            _ProjectControl.GetConnection()

            _ProjectControl.ProjectID = _ProjectID
            _ProjectControl.ControlType = BQENUMS.DORVEDOR_ProjectControlType.Employee

            ' Three cases: exactly one ID is deleted directly, zero IDs delete nothing, and
            ' several are deleted one at a time in a loop.
            If ((strItemToRemove.Length = 1) And strItemToRemove.Length > 0) Then
                _ProjectControl.ControlID = strItemToRemove(0)
                _ProjectControl.DeletePCItem()

            ElseIf strItemToRemove.Length = 0 Then
            Else
                For k = 0 To strItemToRemove.Length - 1
                    _SqlQuery += "'" & strItemToRemove(k) & "',"
                    _ProjectControl.ControlID = strItemToRemove(k)
                    _ProjectControl.DeletePCItem()
                Next
            End If

            ' Inserts every checked ID, whether or not a stored row already held it; deletes run
            ' first, so an ID can be removed and inserted in the same save only if it appears in
            ' both lists.
            For j = 0 To AssignedEmp.Length - 1
                _ProjectControl.ControlID = AssignedEmp(j)
                _ProjectControl.InsertPCItem()
            Next

            If _ProjectControl IsNot Nothing Then
                _ProjectControl = Nothing
            End If
        End Sub


        ''' <summary>
        ''' Mirror of the project-side saver for the employee side: compares EmployeeControl rows of
        ''' type 1 for _EmployeeID with the grid's project IDs, then deletes with DeleteECItem and
        ''' inserts with InsertECItem.
        ''' </summary>
        Private Sub SaveProjectIntoEmployeeControl(ByVal AssignedEmp() As String, ByVal UnAssignedEmp() As String)

            Dim i, j, k As Integer
            Dim _UnAssignedEmp As New DataTable

            ReDim strItemToRemove(UnAssignedEmp.Length - 1)
            _UnAssignedEmp = _obj_DL_EmpCtrl.GetDataTable(GetConnection, "SELECT * FROM EmployeeControl WHERE (ControlType=1 AND EmployeeID='" & SqlValue(_EmployeeID) & "')", CurrentPage, PageSize, True)

            For Each dr As DataRow In _UnAssignedEmp.Rows
                For k = 0 To UnAssignedEmp.Length - 1
                    If Not (UnAssignedEmp(k) = dr.Item("ControlID")) Then

                    Else
                        strItemToRemove(i) = UnAssignedEmp(k)
                        i = i + 1
                        Exit For
                    End If

                Next
            Next
            ReDim Preserve strItemToRemove(i - 1)
            Dim _EmployeeControl As New DL_ProjectControl
            _EmployeeControl.DatabaseType = _DatabaseType
            _EmployeeControl.ConnectionString = _ConnectionString
            _EmployeeControl.GetConnection()

            ' EControlType, not ControlType, carries the type on the employee side, and it must be
            ' set before the delete and insert calls.
            _EmployeeControl.EmployeeID = _EmployeeID
            _EmployeeControl.EControlType = BQENUMS.DORVEDOR_EmployeeControlType.Project
            If ((strItemToRemove.Length = 1) And strItemToRemove.Length > 0) Then
                _EmployeeControl.ControlID = strItemToRemove(0)
                _EmployeeControl.DeleteECItem()

            ElseIf strItemToRemove.Length = 0 Then
            Else
                For k = 0 To strItemToRemove.Length - 1
                    _SqlQuery += "'" & strItemToRemove(k) & "',"
                    _EmployeeControl.ControlID = strItemToRemove(k)
                    _EmployeeControl.DeleteECItem()
                Next
            End If
            For j = 0 To AssignedEmp.Length - 1
                _EmployeeControl.ControlID = AssignedEmp(j)
                _EmployeeControl.InsertECItem()
            Next

            If _EmployeeControl IsNot Nothing Then
                _EmployeeControl = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Same sync as SaveEmployeeIntoProjectControl, applied to ProjectControl rows of type 2
        ''' for the activities in the grid.
        ''' </summary>
        Private Sub SaveActivitiesIntoProjectControl(ByVal AssignedActivities() As String, ByVal UnAssignedActivities() As String)

            Dim i, j, k As Integer
            Dim _UnAssignedActivities As New DataTable

            ReDim strItemToRemove(UnAssignedActivities.Length - 1)
            _UnAssignedActivities = _obj_DL_ProjCtrl.GetDataTable(GetConnection, "SELECT * FROM ProjectControl WHERE (ControlType=2 AND ProjectID='" & SqlValue(_ProjectID) & "')", CurrentPage, PageSize, True)

            For Each dr As DataRow In _UnAssignedActivities.Rows
                For k = 0 To UnAssignedActivities.Length - 1
                    If Not (UnAssignedActivities(k) = dr.Item("ControlID")) Then

                    Else
                        strItemToRemove(i) = UnAssignedActivities(k)
                        i = i + 1
                        Exit For
                    End If

                Next
            Next
            ReDim Preserve strItemToRemove(i - 1)

            Dim _ProjectControl As New DL_ProjectControl
            _ProjectControl.ConnectionString = _ConnectionString
            _ProjectControl.DatabaseType = _DatabaseType
            _ProjectControl.GetConnection()
            _ProjectControl.ProjectID = _ProjectID
            _ProjectControl.ControlType = BQENUMS.DORVEDOR_ProjectControlType.Activity

            If ((strItemToRemove.Length = 1) And strItemToRemove.Length > 0) Then
                _ProjectControl.ControlID = strItemToRemove(0)
                _ProjectControl.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then
            Else
                For k = 0 To strItemToRemove.Length - 1
                    _SqlQuery += "'" & strItemToRemove(k) & "',"
                    _ProjectControl.ControlID = strItemToRemove(k)
                    _ProjectControl.DeletePCItem()
                Next
            End If

            For j = 0 To AssignedActivities.Length - 1
                _ProjectControl.ControlID = AssignedActivities(j)
                _ProjectControl.InsertPCItem()
            Next
            If _ProjectControl IsNot Nothing Then
                _ProjectControl = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Employee-side sync of activity assignments: EmployeeControl rows of type 2 for
        ''' _EmployeeID are compared, unchecked matches deleted, checked IDs inserted.
        ''' </summary>
        Private Sub SaveActivitiesIntoEmployeeControl(ByVal AssignedActivities() As String, ByVal UnAssignedActivities() As String)

            Dim i, j, k As Integer
            Dim _UnAssignedActivities As New DataTable

            ReDim strItemToRemove(UnAssignedActivities.Length - 1)
            _UnAssignedActivities = _obj_DL_EmpCtrl.GetDataTable(GetConnection, "SELECT * FROM EmployeeControl WHERE (ControlType=2 AND EmployeeID='" & SqlValue(_EmployeeID) & "')", CurrentPage, PageSize, True)

            For Each dr As DataRow In _UnAssignedActivities.Rows
                For k = 0 To UnAssignedActivities.Length - 1
                    If Not (UnAssignedActivities(k) = dr.Item("ControlID")) Then

                    Else
                        strItemToRemove(i) = UnAssignedActivities(k)
                        i = i + 1
                        Exit For
                    End If

                Next
            Next
            ReDim Preserve strItemToRemove(i - 1)

            Dim _EmployeeControl As New DL_ProjectControl
            _EmployeeControl.ConnectionString = _ConnectionString
            _EmployeeControl.DatabaseType = _DatabaseType
            _EmployeeControl.GetConnection()
            _EmployeeControl.EmployeeID = _EmployeeID
            _EmployeeControl.EControlType = BQENUMS.DORVEDOR_EmployeeControlType.Activity

            If ((strItemToRemove.Length = 1) And strItemToRemove.Length > 0) Then
                _EmployeeControl.ControlID = strItemToRemove(0)
                _EmployeeControl.DeleteECItem()
            ElseIf strItemToRemove.Length = 0 Then
            Else
                For k = 0 To strItemToRemove.Length - 1
                    _SqlQuery += "'" & strItemToRemove(k) & "',"
                    _EmployeeControl.ControlID = strItemToRemove(k)
                    _EmployeeControl.DeleteECItem()
                Next
            End If
            For j = 0 To AssignedActivities.Length - 1
                _EmployeeControl.ControlID = AssignedActivities(j)
                _EmployeeControl.InsertECItem()
            Next
            If _EmployeeControl IsNot Nothing Then
                _EmployeeControl = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Project-side sync of expense assignments using ProjectControl rows of type 3, in the
        ''' same delete-then-insert order as the other savers.
        ''' </summary>
        Private Sub SaveExpensesIntoProjectControl(ByVal AssignedExp() As String, ByVal UnAssignedExp() As String)

            Dim i, j, k As Integer
            Dim _UnAssignedExpenses As New DataTable

            ReDim strItemToRemove(UnAssignedExp.Length - 1)
            _UnAssignedExpenses = _obj_DL_ProjCtrl.GetDataTable(GetConnection, "SELECT * FROM ProjectControl WHERE (ControlType=3 AND ProjectID='" & SqlValue(_ProjectID) & "')", CurrentPage, PageSize, True)

            For Each dr As DataRow In _UnAssignedExpenses.Rows
                For k = 0 To UnAssignedExp.Length - 1
                    If Not (UnAssignedExp(k) = dr.Item("ControlID")) Then

                    Else
                        strItemToRemove(i) = UnAssignedExp(k)
                        i = i + 1
                        Exit For
                    End If

                Next
            Next
            ReDim Preserve strItemToRemove(i - 1)
            Dim _ProjectControl As New DL_ProjectControl
            _ProjectControl.ConnectionString = _ConnectionString
            _ProjectControl.DatabaseType = _DatabaseType
            _ProjectControl.GetConnection()
            _ProjectControl.ProjectID = _ProjectID
            _ProjectControl.ControlType = BQENUMS.DORVEDOR_ProjectControlType.Expense

            If ((strItemToRemove.Length = 1) And strItemToRemove.Length > 0) Then
                _ProjectControl.ControlID = strItemToRemove(0)
                _ProjectControl.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then
            Else
                For k = 0 To strItemToRemove.Length - 1
                    _ProjectControl.ControlID = strItemToRemove(k)
                    _ProjectControl.DeletePCItem()
                Next
            End If

            For j = 0 To AssignedExp.Length - 1
                _ProjectControl.ControlID = AssignedExp(j)
                _ProjectControl.InsertPCItem()
            Next
            If _ProjectControl IsNot Nothing Then
                _ProjectControl = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Employee-side sync of expense assignments using EmployeeControl rows of type 3 for
        ''' _EmployeeID.
        ''' </summary>
        Private Sub SaveExpensesIntoEmployeeControl(ByVal AssignedExp() As String, ByVal UnAssignedExp() As String)

            Dim i, j, k As Integer
            Dim _UnAssignedExpenses As New DataTable

            ReDim strItemToRemove(UnAssignedExp.Length - 1)
            _UnAssignedExpenses = _obj_DL_EmpCtrl.GetDataTable(GetConnection, "SELECT * FROM EmployeeControl WHERE (ControlType=3 AND EmployeeID='" & SqlValue(_EmployeeID) & "')", CurrentPage, PageSize, True)

            For Each dr As DataRow In _UnAssignedExpenses.Rows
                For k = 0 To UnAssignedExp.Length - 1
                    If Not (UnAssignedExp(k) = dr.Item("ControlID")) Then

                    Else
                        strItemToRemove(i) = UnAssignedExp(k)
                        i = i + 1
                        Exit For
                    End If

                Next
            Next
            ReDim Preserve strItemToRemove(i - 1)
            Dim _EmployeeControl As New DL_ProjectControl
            _EmployeeControl.ConnectionString = _ConnectionString
            _EmployeeControl.DatabaseType = _DatabaseType
            _EmployeeControl.GetConnection()
            _EmployeeControl.EmployeeID = _EmployeeID
            _EmployeeControl.EControlType = BQENUMS.DORVEDOR_EmployeeControlType.Expense

            If ((strItemToRemove.Length = 1) And strItemToRemove.Length > 0) Then
                _EmployeeControl.ControlID = strItemToRemove(0)
                _EmployeeControl.DeleteECItem()
            ElseIf strItemToRemove.Length = 0 Then
            Else
                For k = 0 To strItemToRemove.Length - 1
                    _EmployeeControl.ControlID = strItemToRemove(k)
                    _EmployeeControl.DeleteECItem()
                Next
            End If

            For j = 0 To AssignedExp.Length - 1
                _EmployeeControl.ControlID = AssignedExp(j)
                _EmployeeControl.InsertECItem()
            Next
            If _EmployeeControl IsNot Nothing Then
                _EmployeeControl = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Lists projects for the employee side, keyed by _EmployeeID against EmployeeControl. Only
        ''' _ShowOnlyAssigned is checked here, so the unassigned flag has no effect and any
        ''' non-assigned request returns all active projects.
        ''' </summary>
        Private Function ProjectQuery() As String
            If _DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
                ' The all-projects form flags a project -1 when an EmployeeControl row for this
                ' employee references it, otherwise NULL, and DISTINCT folds repeats from the
                ' RIGHT JOIN.
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Project.ProjectID AS ITEMID,Project.ProjectName AS Item1" & _
                                ", (SELECT -1 From EmployeeControl WHERE EmployeeID='" & SqlValue(_EmployeeID) & "' AND Project.ProjectID=EmployeeControl.ControlID ) AS IsAssigned" & _
                              " FROM EmployeeControl RIGHT JOIN Project ON EmployeeControl.ControlID = Project.ProjectID WHERE (Project.ProjectStatus='Active' "
                Else
                    ' The assigned form filters on Project.STATUS, while the all-projects form
                    ' filters on Project.ProjectStatus.
                    _SqlQuery = "SELECT  Project.ProjectID AS ITEMID,Project.ProjectName as Item1, IIf((EmployeeControl.EmployeeID='" & SqlValue(_EmployeeID) & "' AND EmployeeControl.ControlType=1 ),True,False) AS IsAssigned " & _
                                       "FROM  EmployeeControl RIGHT JOIN Project ON EmployeeControl.ControlID = Project.ProjectID " & _
                                           "WHERE  (EmployeeControl.EmployeeID='" & SqlValue(_EmployeeID) & "' OR EmployeeControl.EmployeeID IS NULL AND EmployeeControl.ControlType=1) AND (Project.STATUS='Active' "
                End If
            Else
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Project.ProjectID AS ITEMID,Project.ProjectName AS Item1" & _
                                ", (SELECT -1 From EmployeeControl WHERE EmployeeID='" & SqlValue(_EmployeeID) & "' AND Project.ProjectID=EmployeeControl.ControlID ) AS IsAssigned" & _
                              " FROM EmployeeControl RIGHT JOIN Project ON EmployeeControl.ControlID = Project.ProjectID WHERE (Project.ProjectStatus='Active' "
                Else
                    _SqlQuery = "SELECT  Project.ProjectID AS ITEMID,Project.ProjectName as Item1, (CASE WHEN (EmployeeControl.EmployeeID='" & SqlValue(_EmployeeID) & "' AND EmployeeControl.ControlType=1 ) THEN - 1 ELSE 0 END) AS IsAssigned " & _
                                       "FROM  EmployeeControl RIGHT JOIN Project ON EmployeeControl.ControlID = Project.ProjectID " & _
                                           "WHERE  (EmployeeControl.EmployeeID='" & SqlValue(_EmployeeID) & "' OR EmployeeControl.EmployeeID IS NULL AND EmployeeControl.ControlType=1) AND (Project.STATUS='Active' "
                End If
            End If
            ' Both branches leave the final WHERE parenthesis open, and this append closes it.
            _SqlQuery += " )"
            Return _SqlQuery
        End Function

    End Class

End Namespace
