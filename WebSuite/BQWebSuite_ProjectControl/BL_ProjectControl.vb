' Builds SQL for paged grids that list employees, projects, activities or expenses with an
' IsAssigned flag, and saves the checked rows of such a grid as ProjectControl or EmployeeControl
' rows. FillGrid picks one of four query builders by grid kind and passes the resulting text to
' DL_ProjectControl.GetDataTable with the current paging values. Each builder reads the shared
' _DatabaseType, _ProjectID or _EmployeeID and the _ShowOnlyAssigned and _ShowOnlyUnAssigned
' switches; the activity and expense builders also read ControlStatus. Each builder writes its
' text into the shared _SqlQuery. SaveProjectControl and SaveEmployeeControl split a posted grid
' into checked and unchecked keys and pass both lists to one of six save routines. Each save
' routine deletes stored rows whose keys were unchecked and then inserts every checked key.
Imports System.Data.OleDb

Namespace BQWebSuite_ProjectControl
    Public Class BL_ProjectControl
        Inherits Variables_ProjectControl
        ''' <summary>
        ''' strItemToRemove is rebuilt at the start of every save routine and then trimmed to the
        ''' unchecked keys that match a stored row, so its contents describe only the most recent
        ''' save.
        ''' </summary>
        Private strItemToAdd(), strItemToRemove() As String
        ''' <summary>
        ''' Read only by EmployeeQuery. False, the default, appends an Employee.IsSub=0 condition so
        ''' that only rows with IsSub 0 are listed; True closes the WHERE clause without that
        ''' condition.
        ''' </summary>
        Private m_ShowVendors As Boolean = False
        ''' <summary>
        ''' Two separate DL_ProjectControl instances. In this class they serve only GetDataTable
        ''' calls: the first handles every FillGrid query and the ProjectControl lookups in the save
        ''' routines, and the second handles the EmployeeControl lookups.
        ''' </summary>
        Private _obj_DL_ProjCtrl As DL_ProjectControl
        Private _obj_DL_EmpCtrl As DL_ProjectControl


        ''' <summary>
        ''' This Class cantains the properties of Project Control Control
        ''' </summary>
        ''' <param name="DataBaseType"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal DataBaseType As WebSuite.BQENUMS.DORVEDOR_DataBaseType)
            ' This value decides, in every query builder, which SQL dialect is written. MSAccess
            ' gets IIf with True/False, and any other value takes the branch that uses CASE with
            ' -1/0.
            _DatabaseType = DataBaseType
            _obj_DL_ProjCtrl = New DL_ProjectControl
            _obj_DL_EmpCtrl = New DL_ProjectControl
        End Sub

        ''' <summary>
        ''' The property is write-only, so it has no getter. Callers must set it before FillGrid
        ''' builds an employee grid for the vendor filter to take effect.
        ''' </summary>
        Public WriteOnly Property ShowVendors() As Boolean
            Set(ByVal value As Boolean)
                m_ShowVendors = value
            End Set
        End Property
        ''' <summary>
        ''' Doubles the single quotes of a value placed inside a SQL string literal
        ''' </summary>
        ''' <param name="value"></param>
        ''' <returns>string</returns>
        ''' <remarks></remarks>
        Private Function SqlText(ByVal value As String) As String
            ' Each single quote is doubled so that the value stays inside the surrounding '...'
            ' literal of the built SQL. For example, ab'c becomes ab''c. Every _ProjectID and
            ' _EmployeeID that the builders and save lookups place in a literal passes through
            ' here.
            Return Replace(value, "'", "''")
        End Function
        ''' <summary>
        ''' To Fill the employee,project,expence,activity grid
        ''' </summary>
        ''' <param name="Fg"></param>
        ''' <returns>System.Data.dataTable </returns>
        ''' <remarks></remarks>
        Public Function FillGrid(ByVal Fg As WebSuite.BQENUMS.DORVEDOR_FillGridAS) As System.Data.DataTable
            ' The result starts as Nothing, so a grid kind outside the four handled values returns
            ' Nothing rather than an empty DataTable.
            Dim _dt As DataTable = Nothing
            ' Each branch only chooses the query builder. The paging arguments _CurrentPage and
            ' _PageSize and the _GetAllRows flag are passed through to GetDataTable unchanged for
            ' every kind.
            If Fg = WebSuite.BQENUMS.DORVEDOR_FillGridAS.Employee Then
                ' The employee grid lists employees against the current _ProjectID, using
                ' ProjectControl rows of ControlType 1.
                _dt = _obj_DL_ProjCtrl.GetDataTable(GetConnection, EmployeeQuery(), _CurrentPage, _PageSize, _GetAllRows)
            ElseIf Fg = WebSuite.BQENUMS.DORVEDOR_FillGridAS.Project Then
                ' The project grid lists projects against the current _EmployeeID, using
                ' EmployeeControl rows of ControlType 1.
                _dt = _obj_DL_ProjCtrl.GetDataTable(GetConnection, ProjectQuery(), _CurrentPage, _PageSize, _GetAllRows)
            ElseIf Fg = WebSuite.BQENUMS.DORVEDOR_FillGridAS.Activity Then
                ' For activity and expense grids, ControlStatus must already be "Project" or
                ' "Employee". Any other value makes the builder return the previous _SqlQuery
                ' text.
                _dt = _obj_DL_ProjCtrl.GetDataTable(GetConnection, ActivityQuery(), _CurrentPage, _PageSize, _GetAllRows)
            ElseIf Fg = WebSuite.BQENUMS.DORVEDOR_FillGridAS.Expense Then
                _dt = _obj_DL_ProjCtrl.GetDataTable(GetConnection, ExpenseQuery(), _CurrentPage, _PageSize, _GetAllRows)
            End If
            ' The table holds the ItemID, Item1 and IsAssigned columns that every builder aliases.
            ' Access branches use the ITEMID spelling in some queries, which works only because
            ' column names are not case-sensitive.
            Return _dt
        End Function
        ''' <summary>
        ''' To save the checked and unchecked Items
        ''' </summary>
        ''' <param name="Grid"></param>
        ''' <param name="ControlType"></param>
        ''' <returns>Boolean Ture or False</returns>
        ''' <remarks></remarks>
        Public Function SaveProjectControl(ByRef Grid As Web.UI.WebControls.DataGrid, ByVal ControlType As WebSuite.BQENUMS.DORVEDOR_ProjectControlType) As Boolean
            Dim itm As System.Web.UI.WebControls.DataGridItem
            ' Both arrays start with one slot per grid row, which is enough for the case where
            ' every row falls into one list. An empty grid gives upper bound -1, an empty array,
            ' and the loop below then does nothing.
            Dim AssignedItemKeys(Grid.Items.Count - 1), _
            UnAssignedItemKeys(Grid.Items.Count - 1) As String
            Dim ch As System.Web.UI.WebControls.CheckBox
            Dim assignedCount, unassignedCount As Int32
            For Each itm In Grid.Items
                ' The grid layout is fixed: the checkbox must be control index 1 of the third
                ' cell, and the key must be the text of the first cell. If that control is not a
                ' CheckBox, the CType throws; a missing control throws an index error.
                ch = CType(itm.Cells(2).Controls(1), System.Web.UI.WebControls.CheckBox)
                ' Every row goes to exactly one list, so assignedCount plus unassignedCount always
                ' equals Grid.Items.Count.
                If ch.Checked = True Then
                    AssignedItemKeys(assignedCount) = itm.Cells(0).Text
                    assignedCount += 1
                ElseIf ch.Checked = False Then
                    UnAssignedItemKeys(unassignedCount) = itm.Cells(0).Text
                    unassignedCount += 1
                End If
            Next
            ' Trimming to count - 1 keeps only the filled slots. For example, 5 rows with 3
            ' checked give 3 assigned keys at indexes 0 to 2 and 2 unassigned keys. A count of
            ' zero gives upper bound -1, an empty array, which the save routines treat as nothing
            ' to insert or delete.
            ReDim Preserve AssignedItemKeys(assignedCount - 1)
            ReDim Preserve UnAssignedItemKeys(unassignedCount - 1)
            ' A ControlType outside the three handled values saves nothing.
            If ControlType = WebSuite.BQENUMS.DORVEDOR_ProjectControlType.Employee Then
                ' Saving the Employees of Project
                Call SaveEmployeeIntoProjectControl(AssignedItemKeys, UnAssignedItemKeys)
            ElseIf ControlType = WebSuite.BQENUMS.DORVEDOR_ProjectControlType.Activity Then
                ' Saving the Activities of Project
                Call SaveActivitiesIntoProjectControl(AssignedItemKeys, UnAssignedItemKeys)
            ElseIf ControlType = WebSuite.BQENUMS.DORVEDOR_ProjectControlType.Expense Then
                ' Saving the Expenses of Project
                Call SaveExpensesIntoProjectControl(AssignedItemKeys, UnAssignedItemKeys)
            End If
            ' True is returned on every path that completes. Failures surface only as exceptions
            ' from the grid reads or the save routines, because nothing here catches them.
            Return True
        End Function
        ''' <summary>
        ''' To save the checked and unchecked Items
        ''' </summary>
        ''' <param name="Grid"></param>
        ''' <returns>Boolean True or False</returns>
        ''' <remarks></remarks>
        Public Function SaveEmployeeControl(ByRef Grid As Web.UI.WebControls.DataGrid, ByVal ControlType As WebSuite.BQENUMS.DORVEDOR_EmployeeControlType) As Boolean
            ' The split is the same as in SaveProjectControl, but the keys come from an employee's
            ' grid and are saved against _EmployeeID through the EmployeeControl routines. The
            ' grid must have the same layout: the checkbox is control 1 of cell 2, and the key is
            ' in cell 0.
            Dim itm As System.Web.UI.WebControls.DataGridItem
            Dim AssignedItemKeys(Grid.Items.Count - 1), _
            UnAssignedItemKeys(Grid.Items.Count - 1) As String
            Dim ch As System.Web.UI.WebControls.CheckBox
            Dim assignedCount, unassignedCount As Int32
            For Each itm In Grid.Items
                ch = CType(itm.Cells(2).Controls(1), System.Web.UI.WebControls.CheckBox)
                If ch.Checked = True Then
                    AssignedItemKeys(assignedCount) = itm.Cells(0).Text
                    assignedCount += 1
                ElseIf ch.Checked = False Then
                    UnAssignedItemKeys(unassignedCount) = itm.Cells(0).Text
                    unassignedCount += 1
                End If
            Next
            ReDim Preserve AssignedItemKeys(assignedCount - 1)
            ReDim Preserve UnAssignedItemKeys(unassignedCount - 1)
            ' A ControlType outside the three handled values saves nothing, and True is still
            ' returned.
            If ControlType = WebSuite.BQENUMS.DORVEDOR_EmployeeControlType.Project Then
                ' Saving the Projects of Employee
                Call SaveProjectIntoEmployeeControl(AssignedItemKeys, UnAssignedItemKeys)
            ElseIf ControlType = WebSuite.BQENUMS.DORVEDOR_EmployeeControlType.Activity Then
                ' Saving the Activities of Employee
                Call SaveActivitiesIntoEmployeeControl(AssignedItemKeys, UnAssignedItemKeys)
            ElseIf ControlType = WebSuite.BQENUMS.DORVEDOR_EmployeeControlType.Expense Then
                ' Saving the Expenses of Employee
                Call SaveExpensesIntoEmployeeControl(AssignedItemKeys, UnAssignedItemKeys)
            End If
            Return True
        End Function
        ''' <summary>
        ''' Function to Query the Employees of Project
        ''' </summary>
        ''' <returns>string  SqlQuery</returns>
        ''' <remarks></remarks>
        Private Function EmployeeQuery() As String
            ' The modes are checked in order, so _ShowOnlyAssigned wins when both switches are
            ' set. Assigned-only right-joins ProjectControl to Employee; because AND binds tighter
            ' than OR, its filter reads "ProjectID matches, or (ProjectID IS NULL and
            ' ControlType=1)". Its IsAssigned is true only when the joined row is ControlType 1
            ' for this project. Unassigned-only lists active employees whose ID is absent from
            ' this project's ControlType 1 rows, and its IsAssigned is always false.
            If _DatabaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                ''''''''''' Code Used For MS Access Database '''''''''''
                If _ShowOnlyAssigned = True Then
                    'Fill only assigned employee in grid
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, " & _
                       "Employee.EmpFName + '  ' + Employee.EmpLName as Item1, " & _
                       "IIf((ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' AND ProjectControl.ControlType=1 ),True,False) AS IsAssigned " & _
                       "FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID=Employee.EmployeeID " & _
                       "WHERE  (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' OR ProjectControl.ProjectID " & _
                       "IS NULL AND ProjectControl.ControlType=1) AND (Employee.STATUS='Active' "
                ElseIf _ShowOnlyUnAssigned = True Then
                    'Fill only UnAssigned employee to assign
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, " & _
                                   "Employee.EmpFName + '  ' + Employee.EmpLName as Item1, " & _
                                   "IIf( Employee.Status='Active',false,False) AS IsAssigned " & _
                                   "FROM  Employee " & _
                                   "where (Employee.EmployeeID " & _
                                   " NOT IN (select  ProjectControl.ControlID from ProjectControl" & _
                                   " WHERE (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "'" & _
                                   "  AND ProjectControl.ControlType=1 )) AND Employee.STATUS='Active'"
                Else
                    ' List-all mode takes every active employee. The correlated subquery yields -1
                    ' when a ProjectControl row for this project has this employee as its
                    ' ControlID, and NULL otherwise; it matches on ProjectID and ControlID only.
                    ' DISTINCT removes the duplicate employee rows that the right join produces
                    ' when one employee appears in several ProjectControl rows.
                    _SqlQuery = "SELECT DISTINCT Employee.EmployeeID AS ITEMID, Employee.EmpFName+'  '+Employee.EmpLName AS Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlText(_ProjectID) & "'" & _
                    " AND Employee.EmployeeID=ProjectControl.ControlID ) AS IsAssigned " & _
                    "FROM ProjectControl RIGHT JOIN Employee " & _
                    "ON ProjectControl.ControlID = Employee.EmployeeID WHERE (Employee.STATUS='Active' "
                End If
            Else
                ''''''''''' Code Used For MS sql Server Database '''''''''''
                If _ShowOnlyAssigned = True Then
                    'Fill only assigned employee in grid
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, " & _
                       "Employee.EmpFName + '  ' + Employee.EmpLName as Item1, " & _
                       "(CASE WHEN (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' AND ProjectControl.ControlType=1 ) THEN - 1 ELSE 0 END) AS IsAssigned " & _
                       "FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID=Employee.EmployeeID " & _
                       "WHERE  (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' OR ProjectControl.ProjectID " & _
                       "IS NULL AND ProjectControl.ControlType=1) AND (Employee.STATUS='Active' "
                ElseIf _ShowOnlyUnAssigned = True Then
                    'Fill only UnAssigned employee to assign
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, " & _
                                   "Employee.EmpFName + '  ' + Employee.EmpLName as Item1," & _
                                   "( CASE WHEN (Employee.Status='Active')THEN 0 ELSE 0 END) AS IsAssigned " & _
                                   "FROM  Employee " & _
                                   "where (Employee.EmployeeID " & _
                                   " NOT IN (select  ProjectControl.ControlID from ProjectControl" & _
                                   " WHERE (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "'" & _
                                   "  AND ProjectControl.ControlType=1 )) AND Employee.STATUS='Active'"
                Else
                    ' This is the same text as the Access list-all query. The -1 or NULL from the
                    ' subquery needs neither IIf nor CASE, so both database types share it.
                    _SqlQuery = "SELECT DISTINCT Employee.EmployeeID AS ITEMID, Employee.EmpFName+'  '+Employee.EmpLName AS Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlText(_ProjectID) & "'" & _
                    " AND Employee.EmployeeID=ProjectControl.ControlID ) AS IsAssigned " & _
                    "FROM ProjectControl RIGHT JOIN Employee " & _
                    "ON ProjectControl.ControlID = Employee.EmployeeID WHERE (Employee.STATUS='Active' "
                End If
            End If
            ' Every branch above leaves one parenthesis open, around either the status test or the
            ' NOT IN test, and each suffix here closes it. Changing an opening in a branch without
            ' changing this suffix produces unbalanced SQL. With vendors hidden, the closing text
            ' also requires Employee.IsSub=0 for every mode.
            If m_ShowVendors = False Then
                _SqlQuery += "And Employee.IsSub=0)"
            Else
                _SqlQuery += " )"
            End If
            ' The finished text is also left in _SqlQuery, which the other builders overwrite on
            ' their next call.
            Return _SqlQuery
        End Function
        ''' <summary>
        ''' Function to query the activities of project
        ''' </summary>
        ''' <returns>string  SqlQuery</returns>
        ''' <remarks></remarks>
        Private Function ActivityQuery() As String
            ' ControlStatus chooses the side. "Project" reads ProjectControl keyed by _ProjectID,
            ' and "Employee" reads EmployeeControl keyed by _EmployeeID; activity rows use
            ' ControlType 2 in both tables. Any other ControlStatus assigns nothing in either
            ' dialect, so whatever _SqlQuery held from an earlier call is returned.
            If _DatabaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                ''''''''''' Code Used For MS Access Database '''''''''''
                If ControlStatus = "Project" Then
                    ' In the Access assigned-only mode for a project, IsAssigned tests only the
                    ' ProjectID match, not ControlType. AND-over-OR precedence makes the filter
                    ' read "ProjectID matches, or (ProjectID IS NULL and ControlType=2 and the
                    ' activity is active)". The unassigned-only mode keeps active activities
                    ' missing from this project's ControlType 2 rows.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned activity in grid
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "IIf(ProjectControl.ProjectID='" & SqlText(_ProjectID) & "',True,False) AS IsAssigned " & _
                           "FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID=Activity.ActivityID " & _
                           "WHERE  (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' OR ProjectControl.ProjectID " & _
                           "IS NULL AND ProjectControl.ControlType=2 AND ACTIVITY.IsInActive=0)"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned activity to assign
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "IIf( ACTIVITY.IsInActive=0,false,False) AS IsAssigned " & _
                           "FROM  Activity " & _
                           "where Activity.ActivityID " & _
                           " NOT IN (select  ProjectControl.ControlID from ProjectControl" & _
                           " WHERE  ProjectControl.ProjectID='" & SqlText(_ProjectID) & "'" & _
                           "  AND ProjectControl.ControlType=2 ) and ACTIVITY.IsInActive=0"
                    Else
                        ' List-all mode takes every activity with IsInActive=0. The subquery gives
                        ' -1 for activities whose ID is a ControlID of this project and NULL for
                        ' the rest, and DISTINCT folds the rows repeated by the right join.
                        _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlText(_ProjectID) & "'" & _
                     " AND Activity.ActivityID=ProjectControl.ControlID ) AS IsAssigned " & _
                     "FROM ProjectControl RIGHT JOIN Activity " & _
                     "ON ProjectControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"
                    End If
                ElseIf ControlStatus = "Employee" Then
                    ' This is the employee-side counterpart of the project branch, with
                    ' EmployeeControl and _EmployeeID taking the place of ProjectControl and
                    ' _ProjectID. Assigned-only uses the same AND-over-OR grouping, and
                    ' unassigned-only keeps active activities missing from this employee's
                    ' ControlType 2 rows.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned activity in grid
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "IIf(EmployeeCOntrol.EmployeeID='" & SqlText(_EmployeeID) & "',True,False) AS IsAssigned " & _
                           "FROM EmployeeControl RIGHT JOIN Activity ON EmployeeControl.ControlID=Activity.ActivityID " & _
                           "WHERE  (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "' OR EmployeeControl.EmployeeID " & _
                           "IS NULL AND EmployeeControl.ControlType=2 AND ACTIVITY.IsInActive=0)"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned activity to assign
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "IIf( ACTIVITY.IsInActive=0,false,False) AS IsAssigned " & _
                           "FROM  Activity " & _
                           "where Activity.ActivityID " & _
                           " NOT IN (select  EmployeeControl.ControlID from EmployeeControl" & _
                           " WHERE  EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                           "  AND EmployeeControl.ControlType=2 ) and ACTIVITY.IsInActive=0"
                    Else
                        ' List-all for an employee: every active activity, with -1 where an
                        ' EmployeeControl row for _EmployeeID names it and NULL otherwise.
                        _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From EmployeeCOntrol WHERE EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                     " AND Activity.ActivityID=EmployeeControl.ControlID ) AS IsAssigned " & _
                     "FROM EmployeeControl RIGHT JOIN Activity " & _
                     "ON EmployeeControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"
                    End If
                End If
            Else
                ''''''''''' Code Used For MS sql Server Database '''''''''''
                If ControlStatus = "Project" Then
                    ' The SQL Server project side uses CASE instead of IIf. CASE returns -1 for a
                    ' ProjectID match and 0 otherwise, the same numbers Access stores for True and
                    ' False, so the grid sees the same values from either database.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned activity in grid
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "(CASE WHEN ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' THEN - 1 ELSE 0 END) AS IsAssigned " & _
                           "FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID=Activity.ActivityID " & _
                           "WHERE  (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' OR ProjectControl.ProjectID " & _
                           "IS NULL AND ProjectControl.ControlType=2 AND ACTIVITY.IsInActive=0)"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned activity to assign
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "(CASE WHEN ACTIVITY.IsInActive=0 THEN 0 ELSE 0 END) AS IsAssigned " & _
                           "FROM  Activity " & _
                           "where Activity.ActivityID " & _
                           " NOT IN (select  ProjectControl.ControlID from ProjectControl" & _
                           " WHERE ( ProjectControl.ProjectID='" & SqlText(_ProjectID) & "'" & _
                           "  AND ProjectControl.ControlType=2 ) and ACTIVITY.IsInActive=0)"
                    Else
                        ' The SQL Server list-all query is the same as the Access one, because the
                        ' subquery's -1 or NULL needs no dialect-specific function.
                        _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From ProjectControl WHERE ProjectID='" & SqlText(_ProjectID) & "'" & _
                        " AND Activity.ActivityID=ProjectControl.ControlID ) AS IsAssigned " & _
                        "FROM ProjectControl RIGHT JOIN Activity " & _
                        "ON ProjectControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"
                    End If
                ElseIf ControlStatus = "Employee" Then
                    ' The SQL Server employee side has the same shape as the Access employee
                    ' branch, with CASE giving -1/0 in place of IIf.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned activity in grid
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "(CASE WHEN EmployeeCOntrol.EmployeeID='" & SqlText(_EmployeeID) & "'THEN - 1 ELSE 0 END) AS IsAssigned " & _
                           "FROM EmployeeControl RIGHT JOIN Activity ON EmployeeControl.ControlID=Activity.ActivityID " & _
                           "WHERE  (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "' OR EmployeeControl.EmployeeID " & _
                           "IS NULL AND EmployeeControl.ControlType=2 AND ACTIVITY.IsInActive=0)"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned activity to assign
                        _SqlQuery = "SELECT Activity.ActivityID as ItemID, " & _
                           "Activity.ActivityDescription as Item1, " & _
                           "(CASE WHEN ACTIVITY.IsInActive=0 THEN 0 ELSE 0 END) AS IsAssigned " & _
                           "FROM  Activity " & _
                           "where Activity.ActivityID " & _
                           " NOT IN (select  EmployeeControl.ControlID from EmployeeControl" & _
                           " WHERE  EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                           "  AND EmployeeControl.ControlType=2 ) and ACTIVITY.IsInActive=0"
                    Else
                        ' List-all for an employee on SQL Server: active activities, with -1 from
                        ' the EmployeeControl subquery where linked and NULL otherwise.
                        _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From EmployeeCOntrol WHERE EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                        " AND Activity.ActivityID=EmployeeControl.ControlID ) AS IsAssigned " & _
                        "FROM EmployeeControl RIGHT JOIN Activity " & _
                        "ON EmployeeControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"
                    End If
                End If
            End If
            ' When ControlStatus matched neither side, this returns the earlier text unchanged.
            Return _SqlQuery
        End Function
        ''' <summary>
        ''' Function to Query the Expenses of Project
        ''' </summary>
        ''' <returns>string  SqlQuery</returns>
        ''' <remarks></remarks>
        Private Function ExpenseQuery() As String
            ' The structure mirrors ActivityQuery over the Expense table, with ControlType 3.
            ' ControlStatus picks ProjectControl with _ProjectID or EmployeeControl with
            ' _EmployeeID. Any other value leaves the previous _SqlQuery in place, and that text
            ' is returned.
            If _DatabaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                ''''''''''' Code Used For MS Access Database '''''''''''
                If ControlStatus = "Project" Then
                    ' In the Access assigned-only mode, IsAssigned tests only the ProjectID match.
                    ' The filter groups as "ProjectID matches, or (ProjectID IS NULL and
                    ' ControlType=3 and the expense is active)". The unassigned-only mode lists
                    ' active expenses whose ExpID is absent from this project's ControlType 3
                    ' rows.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned expense in grid
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                           "Expense.ExpDescription as Item1, " & _
                           "IIf(ProjectControl.ProjectID='" & SqlText(_ProjectID) & "',True,False)  AS IsAssigned " & _
                           "FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID=Expense.ExpID " & _
                           "WHERE  (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' OR ProjectControl.ProjectID " & _
                           "IS NULL AND ProjectControl.ControlType=3 AND Expense.IsInActive=0 )"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned expense to assign
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                           "Expense.ExpDescription as Item1, " & _
                           "IIf( Expense.IsInActive=0,false,False) AS IsAssigned " & _
                           "FROM  Expense " & _
                           "where Expense.ExpID " & _
                           " NOT IN (select  ProjectControl.ControlID from ProjectControl" & _
                           " WHERE  ProjectControl.ProjectID='" & SqlText(_ProjectID) & "'" & _
                           "  AND ProjectControl.ControlType=3 ) and Expense.IsInActive=0"
                    Else
                        ' List-all mode takes every expense with IsInActive=0. The subquery gives
                        ' -1 where this project has the ExpID as a ControlID and NULL otherwise,
                        ' and DISTINCT folds the join duplicates.
                        _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlText(_ProjectID) & "'" & _
                           " AND Expense.ExpID=ProjectControl.ControlID ) AS IsAssigned " & _
                           "FROM ProjectControl RIGHT JOIN Expense " & _
                           "ON ProjectControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"
                    End If
                ElseIf ControlStatus = "Employee" Then
                    ' This is the employee-side counterpart, reading EmployeeControl rows for
                    ' _EmployeeID with the same grouping. Unassigned-only keeps active expenses
                    ' not listed as this employee's ControlType 3 rows.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned expense in grid
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                           "Expense.ExpDescription as Item1, " & _
                           "IIf(EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "',True,False)  AS IsAssigned " & _
                           "FROM EmployeeControl RIGHT JOIN Expense ON EmployeeControl.ControlID=Expense.ExpID " & _
                           "WHERE  (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "' OR EmployeeControl.EmployeeID " & _
                           "IS NULL AND EmployeeControl.ControlType=3 AND Expense.IsInActive=0 )"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned expense to assign
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                           "Expense.ExpDescription as Item1, " & _
                           "IIf( Expense.IsInActive=0,false,False) AS IsAssigned " & _
                           "FROM  Expense " & _
                           "where Expense.ExpID " & _
                           " NOT IN (select  EmployeeControl.ControlID from EmployeeControl" & _
                           " WHERE  EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                           "  AND EmployeeControl.ControlType=3 ) and Expense.IsInActive=0"
                    Else
                        ' List-all for an employee: active expenses, with -1 where an
                        ' EmployeeControl row for _EmployeeID names the ExpID and NULL otherwise.
                        _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From EmployeeControl WHERE EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                           " AND Expense.ExpID=EmployeeControl.ControlID ) AS IsAssigned " & _
                           "FROM EmployeeControl RIGHT JOIN Expense " & _
                           "ON EmployeeControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"
                    End If
                End If
            Else
                ''''''''''' Code Used For MS sql Server Database '''''''''''
                If ControlStatus = "Project" Then
                    ' The SQL Server project side replaces IIf with a CASE that yields -1 on a
                    ' ProjectID match and 0 otherwise. The unassigned-only CASE yields 0 on both
                    ' arms, so every row there is reported as not assigned.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned expense in grid
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                           "Expense.ExpDescription as Item1, " & _
                           "(CASE WHEN ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' THEN - 1 ELSE 0 END)  AS IsAssigned " & _
                           "FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID=Expense.ExpID " & _
                           "WHERE  (ProjectControl.ProjectID='" & SqlText(_ProjectID) & "' OR ProjectControl.ProjectID " & _
                           "IS NULL AND ProjectControl.ControlType=3 AND Expense.IsInActive=0)"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned expense to assign
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                         "Expense.ExpDescription as Item1, " & _
                         "(CASE WHEN Expense.IsInActive=0 THEN 0 ELSE 0 END) AS IsAssigned " & _
                         "FROM  Expense " & _
                         "where Expense.ExpID " & _
                         " NOT IN (select  ProjectControl.ControlID from ProjectControl" & _
                         " WHERE  ProjectControl.ProjectID='" & SqlText(_ProjectID) & "'" & _
                         "  AND ProjectControl.ControlType=3 ) and Expense.IsInActive=0"
                    Else
                        ' The SQL Server list-all query for a project is the same text as the
                        ' Access version.
                        _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & SqlText(_ProjectID) & "'" & _
                            " AND Expense.ExpID=ProjectControl.ControlID ) AS IsAssigned " & _
                            "FROM ProjectControl RIGHT JOIN Expense " & _
                            "ON ProjectControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"
                    End If
                ElseIf ControlStatus = "Employee" Then
                    ' The SQL Server employee side uses CASE giving -1/0 for the EmployeeID match
                    ' and the same AND-over-OR grouping as the Access employee branch.
                    If _ShowOnlyAssigned = True Then
                        'Fill only assigned expense in grid
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                           "Expense.ExpDescription as Item1, " & _
                           "(CASE WHEN EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "' THEN -1 ELSE 0 END)  AS IsAssigned " & _
                           "FROM EmployeeControl RIGHT JOIN Expense ON EmployeeControl.ControlID=Expense.ExpID " & _
                           "WHERE  (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "' OR EmployeeControl.EmployeeID " & _
                           "IS NULL AND EmployeeControl.ControlType=3 AND Expense.IsInActive=0 )"
                    ElseIf _ShowOnlyUnAssigned = True Then
                        'Fill only UnAssigned expense to assign
                        _SqlQuery = "SELECT Expense.ExpID as ItemID, " & _
                            "Expense.ExpDescription as Item1, " & _
                            "(CASE WHEN Expense.IsInActive=0 THEN 0 ELSE 0 END) AS IsAssigned " & _
                            "FROM  Expense " & _
                            "where Expense.ExpID " & _
                            " NOT IN (select  EmployeeControl.ControlID from EmployeeControl" & _
                            " WHERE  EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                            "  AND EmployeeControl.ControlType=3 ) and Expense.IsInActive=0"
                    Else
                        ' The SQL Server list-all query for an employee is the same text as the
                        ' Access version.
                        _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From EmployeeControl WHERE EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                            " AND Expense.ExpID=EmployeeControl.ControlID ) AS IsAssigned " & _
                            "FROM EmployeeControl RIGHT JOIN Expense " & _
                            "ON EmployeeControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"
                    End If
                End If
            End If
            ' When ControlStatus matched neither side, this returns the earlier text unchanged.
            Return _SqlQuery
        End Function
        ''' <summary>
        ''' To save the project control employee
        ''' </summary>
        ''' <param name="AssignedEmp"></param>
        ''' <param name="UnAssignedEmp"></param>
        ''' <remarks></remarks>
        Private Sub SaveEmployeeIntoProjectControl(ByVal AssignedEmp() As String, ByVal UnAssignedEmp() As String)
            ' This routine turns the employee keys of one project's grid into ProjectControl
            ' changes with ControlType 1. Unchecked keys that have a stored row are deleted, and
            ' then every checked key is inserted.
            Dim EmpItem As DataRow
            Dim ItemCode As Int32
            Dim ItemCounter As Int32
            Dim PC_DS As New DataTable

            ' The array is sized for the worst case, in which every unchecked key has a stored
            ' row; it is trimmed once the matches are counted.
            ReDim strItemToRemove(UnAssignedEmp.Length - 1)
            ' Only unchecked keys that are already stored for this project as ControlType 1 are
            ' deleted. Unchecked keys with no stored row are ignored. This lookup reads every stored
            ' row, whatever page the grid shows.
            PC_DS = _obj_DL_ProjCtrl.GetDataTable(GetConnection, "SELECT * FROM ProjectControl WHERE (ControlType=1 AND ProjectID='" & SqlText(_ProjectID) & "')", CurrentPage, PageSize, True)
            ' Each stored row is compared with every unchecked key, and Exit For stops at the
            ' first match, so one stored row adds at most one key. For example, stored ControlIDs
            ' A, B and C with unchecked keys B and D give strItemToRemove = {B}.
            For Each EmpItem In PC_DS.Rows()
                For ItemCode = 0 To UnAssignedEmp.Length - 1
                    If UnAssignedEmp(ItemCode) = EmpItem("ControlID") Then
                        strItemToRemove(ItemCounter) = UnAssignedEmp(ItemCode)
                        ItemCounter = ItemCounter + 1
                        Exit For
                    End If
                Next
            Next
            ' Zero matches give upper bound -1, an empty array, which takes the do-nothing branch
            ' below.
            ReDim Preserve strItemToRemove(ItemCounter - 1)
            ' A fresh data-layer object carries the connection settings, ProjectID and
            ' ControlType, which are set once here. Only ControlID changes for each delete and
            ' insert below.
            Dim PCProp As New DL_ProjectControl
            PCProp.DatabaseType = _DatabaseType
            PCProp.ConnectionString = _ConnectionString
            PCProp.GetConnection()
            PCProp.ProjectID = _ProjectID
            PCProp.ControlType = WebSuite.BQENUMS.DORVEDOR_ProjectControlType.Employee
            ' The single-key branch and the loop make the same DeletePCItem call for each key, so
            ' every key in strItemToRemove gets exactly one delete.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                PCProp.ControlID = strItemToRemove(0)
                PCProp.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then
                ' do nothing
            Else
                For ItemCode = 0 To strItemToRemove.Length - 1
                    ' Besides deleting, this loop appends each quoted key and a comma to the
                    ' shared _SqlQuery. After a save with two or more removals, _SqlQuery
                    ' therefore holds the last built query followed by those keys, until a builder
                    ' overwrites it.
                    _SqlQuery = _SqlQuery + "'" + strItemToRemove(ItemCode) + "',"
                    PCProp.ControlID = strItemToRemove(ItemCode)
                    PCProp.DeletePCItem()
                Next
            End If
            ' Every checked key is passed to InsertPCItem, including keys that already have a
            ' stored row. How a repeated insert is handled is left to InsertPCItem.
            For ItemCode = 0 To AssignedEmp.Length - 1
                PCProp.ControlID = AssignedEmp(ItemCode)
                PCProp.InsertPCItem()
            Next
            If Not PCProp Is Nothing Then PCProp = Nothing
        End Sub
        ''' <summary>
        ''' To save the employee control project
        ''' </summary>
        ''' <param name="AssignedEmp"></param>
        ''' <param name="UnAssignedEmp"></param>
        ''' <remarks></remarks>
        Private Sub SaveProjectIntoEmployeeControl(ByVal AssignedEmp() As String, ByVal UnAssignedEmp() As String)
            ' This mirrors SaveEmployeeIntoProjectControl for an employee's project grid.
            ' EmployeeControl rows of ControlType 1 for _EmployeeID are matched against the
            ' unchecked project keys, matches are deleted through DeleteECItem, and every checked
            ' key is inserted through InsertECItem.
            Dim EmpItem As DataRow
            Dim ItemCode As Int32
            Dim ItemCounter As Int32
            Dim EC_DS As New DataTable

            ' The array is sized for the case where every unchecked project key has a stored row.
            ReDim strItemToRemove(UnAssignedEmp.Length - 1)
            ' As in the project-side routines, the last GetDataTable argument is True, so the
            ' CurrentPage and PageSize passed alongside do not decide which stored rows are
            ' compared.
            EC_DS = _obj_DL_EmpCtrl.GetDataTable(GetConnection, "SELECT * FROM EmployeeControl WHERE (ControlType=1 AND EmployeeID='" & SqlText(_EmployeeID) & "')", CurrentPage, PageSize, True)
            ' A stored row adds at most one key because of Exit For. A ControlID that appears in
            ' no unchecked key is left untouched.
            For Each EmpItem In EC_DS.Rows()
                For ItemCode = 0 To UnAssignedEmp.Length - 1
                    If UnAssignedEmp(ItemCode) = EmpItem("ControlID") Then
                        strItemToRemove(ItemCounter) = UnAssignedEmp(ItemCode)
                        ItemCounter = ItemCounter + 1
                        Exit For
                    End If
                Next
            Next
            ' An upper bound of -1 after no matches leaves an empty array, so no deletes are made.
            ReDim Preserve strItemToRemove(ItemCounter - 1)
            Dim PCProp As New DL_ProjectControl
            PCProp.DatabaseType = _DatabaseType
            PCProp.ConnectionString = _ConnectionString
            PCProp.GetConnection()
            ' EmployeeID and EControlType take the place of ProjectID and ControlType here and are
            ' set once, before the per-key DeleteECItem and InsertECItem calls.
            PCProp.EmployeeID = _EmployeeID
            PCProp.EControlType = WebSuite.BQENUMS.DORVEDOR_EmployeeControlType.Project
            ' Both branches make one DeleteECItem call per key to remove.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                PCProp.ControlID = strItemToRemove(0)
                PCProp.DeleteECItem()
            ElseIf strItemToRemove.Length = 0 Then
                ' do nothing
            Else
                For ItemCode = 0 To strItemToRemove.Length - 1
                    ' This loop also appends each quoted key to the shared _SqlQuery, as in the
                    ' project-side employee routine.
                    _SqlQuery = _SqlQuery + "'" + strItemToRemove(ItemCode) + "',"
                    PCProp.ControlID = strItemToRemove(ItemCode)
                    PCProp.DeleteECItem()
                Next
            End If
            ' Every checked project key is inserted, whether or not it was stored before.
            For ItemCode = 0 To AssignedEmp.Length - 1
                PCProp.ControlID = AssignedEmp(ItemCode)
                PCProp.InsertECItem()
            Next
            If Not PCProp Is Nothing Then PCProp = Nothing
        End Sub
        ''' <summary>
        ''' To save the project control activity
        ''' </summary>
        ''' <param name="AssignedActivities"></param>
        ''' <param name="UnAssignedActivities"></param>
        ''' <remarks></remarks>
        Private Sub SaveActivitiesIntoProjectControl(ByVal AssignedActivities() As String, ByVal UnAssignedActivities() As String)
            ' This routine saves a project's activity grid as ProjectControl rows with ControlType
            ' 2. It deletes unchecked activities that have a stored row and then inserts every
            ' checked one.
            Dim EmpItem As DataRow
            Dim ItemCode As Int32
            Dim ItemCounter As Int32
            Dim PC_DS As New DataTable

            ' The array is sized to the number of unchecked activity keys, the most that can
            ' match.
            ReDim strItemToRemove(UnAssignedActivities.Length - 1)
            ' Only this project's ControlType 2 rows are read. The last argument True asks
            ' GetDataTable for all rows, not one grid page.
            PC_DS = _obj_DL_ProjCtrl.GetDataTable(GetConnection, "SELECT * FROM ProjectControl WHERE (ControlType=2 AND ProjectID='" & SqlText(_ProjectID) & "')", CurrentPage, PageSize, True)
            ' Each stored row is matched against the unchecked keys and contributes at most one
            ' key to remove.
            For Each EmpItem In PC_DS.Rows()
                For ItemCode = 0 To UnAssignedActivities.Length - 1
                    If UnAssignedActivities(ItemCode) = EmpItem("ControlID") Then
                        strItemToRemove(ItemCounter) = UnAssignedActivities(ItemCode)
                        ItemCounter = ItemCounter + 1
                        Exit For
                    End If
                Next
            Next
            ' No matches leave an empty array, which falls into the do-nothing branch.
            ReDim Preserve strItemToRemove(ItemCounter - 1)
            ' ProjectID and ControlType are fixed on this object once; ControlID is set per key
            ' below.
            Dim PCProp As New DL_ProjectControl
            PCProp.ConnectionString = _ConnectionString
            PCProp.DatabaseType = _DatabaseType
            PCProp.GetConnection()
            PCProp.ProjectID = _ProjectID
            PCProp.ControlType = WebSuite.BQENUMS.DORVEDOR_ProjectControlType.Activity
            ' Both the single-key branch and the loop make one DeletePCItem call per stored,
            ' unchecked activity.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                PCProp.ControlID = strItemToRemove(0)
                PCProp.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then
                ' do nothing
            Else
                For ItemCode = 0 To strItemToRemove.Length - 1
                    ' The multi-key loop also appends the quoted keys to the shared _SqlQuery.
                    _SqlQuery = _SqlQuery + "'" + strItemToRemove(ItemCode) + "',"
                    PCProp.ControlID = strItemToRemove(ItemCode)
                    PCProp.DeletePCItem()
                Next
            End If
            ' Every checked activity is passed to InsertPCItem, including ones already stored.
            For ItemCode = 0 To AssignedActivities.Length - 1
                PCProp.ControlID = AssignedActivities(ItemCode)
                PCProp.InsertPCItem()
            Next
            If Not PCProp Is Nothing Then PCProp = Nothing
        End Sub
        ''' <summary>
        ''' To save the employee control activity
        ''' </summary>
        ''' <param name="AssignedActivities"></param>
        ''' <param name="UnAssignedActivities"></param>
        ''' <remarks></remarks>
        Private Sub SaveActivitiesIntoEmployeeControl(ByVal AssignedActivities() As String, ByVal UnAssignedActivities() As String)
            ' This routine saves an employee's activity grid as EmployeeControl rows with
            ' ControlType 2, deleting stored unchecked activities and then inserting every checked
            ' one.
            Dim EmpItem As DataRow
            Dim ItemCode As Int32
            Dim ItemCounter As Int32
            Dim EC_DS As New DataTable

            ' The array has one slot for each unchecked activity key before trimming.
            ReDim strItemToRemove(UnAssignedActivities.Length - 1)
            ' The lookup reads this employee's ControlType 2 rows, with True as the last
            ' GetDataTable argument.
            EC_DS = _obj_DL_EmpCtrl.GetDataTable(GetConnection, "SELECT * FROM EmployeeControl WHERE (ControlType=2 AND EmployeeID='" & SqlText(_EmployeeID) & "')", CurrentPage, PageSize, True)
            ' Exit For limits each stored row to adding one key to remove.
            For Each EmpItem In EC_DS.Rows()
                For ItemCode = 0 To UnAssignedActivities.Length - 1
                    If UnAssignedActivities(ItemCode) = EmpItem("ControlID") Then
                        strItemToRemove(ItemCounter) = UnAssignedActivities(ItemCode)
                        ItemCounter = ItemCounter + 1
                        Exit For
                    End If
                Next
            Next
            ' An empty result gives upper bound -1, so nothing is deleted.
            ReDim Preserve strItemToRemove(ItemCounter - 1)
            ' EmployeeID and EControlType are set once on this object, and ControlID changes per
            ' key.
            Dim PCProp As New DL_ProjectControl
            PCProp.ConnectionString = _ConnectionString
            PCProp.DatabaseType = _DatabaseType
            PCProp.GetConnection()
            PCProp.EmployeeID = _EmployeeID
            PCProp.EControlType = WebSuite.BQENUMS.DORVEDOR_EmployeeControlType.Activity
            ' Each key to remove gets one DeleteECItem call in either branch.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                PCProp.ControlID = strItemToRemove(0)
                PCProp.DeleteECItem()
            ElseIf strItemToRemove.Length = 0 Then
                ' do nothing
            Else
                For ItemCode = 0 To strItemToRemove.Length - 1
                    ' The multi-key loop appends the quoted keys to the shared _SqlQuery as well.
                    _SqlQuery = _SqlQuery + "'" + strItemToRemove(ItemCode) + "',"
                    PCProp.ControlID = strItemToRemove(ItemCode)
                    PCProp.DeleteECItem()
                Next
            End If
            ' Every checked activity is passed to InsertECItem, whether or not it was already
            ' stored.
            For ItemCode = 0 To AssignedActivities.Length - 1
                PCProp.ControlID = AssignedActivities(ItemCode)
                PCProp.InsertECItem()
            Next
            If Not PCProp Is Nothing Then PCProp = Nothing
        End Sub
        ''' <summary>
        ''' To Save the project control expence
        ''' </summary>
        ''' <param name="AssignedExp"></param>
        ''' <param name="UnAssignedExp"></param>
        ''' <remarks></remarks>
        Private Sub SaveExpensesIntoProjectControl(ByVal AssignedExp() As String, ByVal UnAssignedExp() As String)
            ' This routine saves a project's expense grid as ProjectControl rows with ControlType
            ' 3. Unlike the employee and activity routines, its multi-key delete loop does not
            ' append to _SqlQuery.
            Dim EmpItem As DataRow
            Dim ItemCode As Int32
            Dim ItemCounter As Int32
            Dim PC_DS As New DataTable

            ' The array is sized to the unchecked expense keys before matching.
            ReDim strItemToRemove(UnAssignedExp.Length - 1)
            ' The lookup reads this project's ControlType 3 rows, with True as the last
            ' GetDataTable argument.
            PC_DS = _obj_DL_ProjCtrl.GetDataTable(GetConnection, "SELECT * FROM ProjectControl WHERE (ControlType=3 AND ProjectID='" & SqlText(_ProjectID) & "')", CurrentPage, PageSize, True)
            ' A stored row whose ControlID equals an unchecked key adds that key once, then
            ' matching moves to the next row.
            For Each EmpItem In PC_DS.Rows()
                For ItemCode = 0 To UnAssignedExp.Length - 1
                    If UnAssignedExp(ItemCode) = EmpItem("ControlID") Then
                        strItemToRemove(ItemCounter) = UnAssignedExp(ItemCode)
                        ItemCounter = ItemCounter + 1
                        Exit For
                    End If
                Next
            Next
            ' Zero matches leave an empty array and skip the deletes.
            ReDim Preserve strItemToRemove(ItemCounter - 1)
            ' ProjectID and ControlType are set once here, and only ControlID varies below.
            Dim PCProp As New DL_ProjectControl
            PCProp.ConnectionString = _ConnectionString
            PCProp.DatabaseType = _DatabaseType
            PCProp.GetConnection()
            PCProp.ProjectID = _ProjectID
            PCProp.ControlType = WebSuite.BQENUMS.DORVEDOR_ProjectControlType.Expense
            ' Either branch makes one DeletePCItem call per stored, unchecked expense.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                PCProp.ControlID = strItemToRemove(0)
                PCProp.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then
                ' do nothing
            Else
                For ItemCode = 0 To strItemToRemove.Length - 1
                    PCProp.ControlID = strItemToRemove(ItemCode)
                    PCProp.DeletePCItem()
                Next
            End If
            ' Every checked expense is passed to InsertPCItem, including ones already stored.
            For ItemCode = 0 To AssignedExp.Length - 1
                PCProp.ControlID = AssignedExp(ItemCode)
                PCProp.InsertPCItem()
            Next
            If Not PCProp Is Nothing Then PCProp = Nothing
        End Sub
        ''' <summary>
        ''' To save the employee control expence
        ''' </summary>
        ''' <param name="AssignedExp"></param>
        ''' <param name="UnAssignedExp"></param>
        ''' <remarks></remarks>
        Private Sub SaveExpensesIntoEmployeeControl(ByVal AssignedExp() As String, ByVal UnAssignedExp() As String)
            ' This routine saves an employee's expense grid as EmployeeControl rows with
            ' ControlType 3. It deletes stored unchecked expenses and then inserts every checked
            ' one, and, like the project expense routine, it does not append to _SqlQuery.
            Dim EmpItem As DataRow
            Dim ItemCode As Int32
            Dim ItemCounter As Int32
            Dim EC_DS As New DataTable

            ' The array has one slot for each unchecked expense key before trimming.
            ReDim strItemToRemove(UnAssignedExp.Length - 1)
            ' The lookup reads this employee's ControlType 3 rows, with True as the last
            ' GetDataTable argument.
            EC_DS = _obj_DL_EmpCtrl.GetDataTable(GetConnection, "SELECT * FROM EmployeeControl WHERE (ControlType=3 AND EmployeeID='" & SqlText(_EmployeeID) & "')", CurrentPage, PageSize, True)
            ' Each stored row adds at most one matching unchecked key.
            For Each EmpItem In EC_DS.Rows()
                For ItemCode = 0 To UnAssignedExp.Length - 1
                    If UnAssignedExp(ItemCode) = EmpItem("ControlID") Then
                        strItemToRemove(ItemCounter) = UnAssignedExp(ItemCode)
                        ItemCounter = ItemCounter + 1
                        Exit For
                    End If
                Next
            Next
            ' No matches give an empty array, so no deletes are made.
            ReDim Preserve strItemToRemove(ItemCounter - 1)
            ' EmployeeID and EControlType are set once on this object, and ControlID is set per
            ' key.
            Dim PCProp As New DL_ProjectControl
            PCProp.ConnectionString = _ConnectionString
            PCProp.DatabaseType = _DatabaseType
            PCProp.GetConnection()
            PCProp.EmployeeID = _EmployeeID
            PCProp.EControlType = WebSuite.BQENUMS.DORVEDOR_EmployeeControlType.Expense
            ' Each key to remove gets one DeleteECItem call in either branch.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                PCProp.ControlID = strItemToRemove(0)
                PCProp.DeleteECItem()
            ElseIf strItemToRemove.Length = 0 Then
                ' do nothing
            Else
                For ItemCode = 0 To strItemToRemove.Length - 1
                    PCProp.ControlID = strItemToRemove(ItemCode)
                    PCProp.DeleteECItem()
                Next
            End If
            ' Every checked expense is passed to InsertECItem, whether or not it was already
            ' stored.
            For ItemCode = 0 To AssignedExp.Length - 1
                PCProp.ControlID = AssignedExp(ItemCode)
                PCProp.InsertECItem()
            Next
            If Not PCProp Is Nothing Then PCProp = Nothing
        End Sub
        ''' <summary>
        ''' Function to Query the Projects of Employee
        ''' </summary>
        ''' <returns>string  SqlQuery</returns>
        ''' <remarks></remarks>
        Private Function ProjectQuery() As String
            ' This builder lists active projects for an employee, reading EmployeeControl rows of
            ' ControlType 1 for _EmployeeID. It ignores ControlStatus and the vendor setting.
            ' Modes are checked in the same order as in EmployeeQuery: assigned-only, whose
            ' IsAssigned needs both the EmployeeID match and ControlType 1, then unassigned-only,
            ' whose IsAssigned is always false, then list-all.
            If _DatabaseType = WebSuite.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                ''''''''''' Code Used For MS Access Database '''''''''''
                If _ShowOnlyAssigned = True Then
                    'Fill only assigned project in grid
                    _SqlQuery = "SELECT  Project.ProjectID AS ITEMID," & _
                              "Project.ProjectName as Item1," & _
                              "IIf((EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "' AND EmployeeControl.ControlType=1 ),True,False)" & _
                              " AS IsAssigned FROM  EmployeeControl" & _
                              " RIGHT JOIN Project " & _
                              "ON EmployeeControl.ControlID = Project.ProjectID" & _
                              " WHERE  (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                              " OR EmployeeControl.EmployeeID IS NULL AND EmployeeControl.ControlType=1)" & _
                              " AND (Project.ProjectStatus='Active' "
                ElseIf _ShowOnlyUnAssigned = True Then
                    'Fill only unassigned project to grid
                    _SqlQuery = "SELECT  Project.ProjectID AS ITEMID," & _
                       "Project.ProjectName as Item1," & _
                       "IIf(Project.ProjectStatus='Active',false,False)AS IsAssigned" & _
                       " FROM Project" & _
                       " where(Project.ProjectID" & _
                       " NOT IN (select  EmployeeControl.ControlID from EmployeeControl" & _
                       " WHERE (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                       "AND EmployeeControl.ControlType=1 )) AND Project.ProjectStatus='Active'"
                Else
                    ' List-all mode takes every active project. The subquery gives -1 where this
                    ' employee has an EmployeeControl row naming the project and NULL otherwise,
                    ' and DISTINCT folds the join duplicates.
                    _SqlQuery = "SELECT DISTINCT Project.ProjectID AS ITEMID,Project.ProjectName AS Item1," & _
                     " (SELECT -1 From EmployeeControl WHERE EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                     " AND Project.ProjectID=EmployeeControl.ControlID ) AS IsAssigned " & _
                     "FROM EmployeeControl RIGHT JOIN Project ON " & _
                     "EmployeeControl.ControlID = Project.ProjectID WHERE " & _
                     "(Project.ProjectStatus='Active'"
                End If
            Else
                ''''''''''' Code Used For MS sql Server Database '''''''''''
                If _ShowOnlyAssigned = True Then
                    'Fill only assigned project in grid
                    _SqlQuery = "SELECT  Project.ProjectID AS ITEMID," & _
                              "Project.ProjectName as Item1," & _
                              "(CASE WHEN (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "' AND EmployeeControl.ControlType=1 ) THEN - 1 ELSE 0 END)" & _
                              " AS IsAssigned FROM  EmployeeControl" & _
                              " RIGHT JOIN Project " & _
                              "ON EmployeeControl.ControlID = Project.ProjectID" & _
                              " WHERE  (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                              " OR EmployeeControl.EmployeeID IS NULL AND EmployeeControl.ControlType=1)" & _
                              " AND (Project.ProjectStatus='Active' "
                ElseIf _ShowOnlyUnAssigned = True Then
                    'Fill only unassigned project to grid
                    _SqlQuery = "SELECT  Project.ProjectID AS ITEMID," & _
                       "Project.ProjectName as Item1," & _
                       "(CASE WHEN (Project.ProjectStatus='Active')THEN 0 ELSE 0 END) AS IsAssigned" & _
                       " FROM Project" & _
                       " where(Project.ProjectID" & _
                       " NOT IN (select  EmployeeControl.ControlID from EmployeeControl" & _
                       " WHERE (EmployeeControl.EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                       "AND EmployeeControl.ControlType=1 )) AND Project.ProjectStatus='Active'"
                Else
                    ' This is the same list-all text as the Access branch, because the -1 or NULL
                    ' subquery needs no dialect-specific function.
                    _SqlQuery = "SELECT DISTINCT Project.ProjectID AS ITEMID,Project.ProjectName AS Item1," & _
                     " (SELECT -1 From EmployeeControl WHERE EmployeeID='" & SqlText(_EmployeeID) & "'" & _
                     " AND Project.ProjectID=EmployeeControl.ControlID ) AS IsAssigned " & _
                     "FROM EmployeeControl RIGHT JOIN Project ON " & _
                     "EmployeeControl.ControlID = Project.ProjectID WHERE " & _
                     "(Project.ProjectStatus='Active'"
                End If
            End If
            ' Each branch leaves the status or NOT IN parenthesis open. This suffix closes it and
            ' sorts by ProjectID ascending, so rows come back in key order for every mode and
            ' database type.
            _SqlQuery += ") ORDER BY Project.ProjectID ASC "
            ' The finished text is also left in the shared _SqlQuery.
            Return _SqlQuery
        End Function
    End Class
End Namespace
