Option Strict On
Imports System.Data.OleDb
Namespace AJAXEngine
''' <summary>
''' Builds lookup lists as DataTables. Properties set the options, and each GetDataTable call stores
''' the status and calling page and assembles one SQL statement in _ssql for the chosen list. That
''' statement is narrowed by employee control, manager security, project control rows, the project's
''' budget or saved user filters, then sorted, and at most MaximumRecords rows are filled. Most
''' lists join ID parts with ';. ', the project-control union uses ';.' and items use '||'.
''' </summary>
Public Class GetDataTables
#Region "Variables"
    Private _Connection As OleDbConnection = Nothing
    Private _CurrentProjectID As String = String.Empty
    Private _CurrentUserLoggedIn As String = String.Empty
    ''' <summary>
    ''' Most queries write ';. ', so parts split on this value keep a leading space, e.g. "E1;. Ann
    ''' Lee" gives "E1" and " Ann Lee".
    ''' </summary>
    Private _DelimiterCharacter As String = ";."
    Private _EmployeeManagerSecurity As Boolean = False
    Private _FieldNames As String = String.Empty
    Private _FilterList As String = String.Empty
    Private _FiltersONOFF As Boolean = False
    Private _GetAllEmployeeData As Boolean = False
    ''' <summary>
    ''' Cap passed to every Fill. Every call here uses GetAllRows True, so this is the largest row
    ''' count any list returns.
    ''' </summary>
    Private _MaximumRecords As Integer = 1000
    Private _ProjectControl As Boolean = False
    ''' <summary>
    ''' True by default. When False, projects, activities and expenses come only through the
    ''' logged-in user's EmployeeControl rows (ControlType 1, 2 and 3 respectively), and the project
    ''' control and budget steps for activities and expenses are skipped.
    ''' </summary>
    Private _SkipEmployeeControl As Boolean = True
    ''' <summary>
    ''' Set by each GetDataTable call; only the project queries read it.
    ''' </summary>
    Private _Status As BQENUMS.DORVEDOR_Status = BQENUMS.DORVEDOR_Status.Active
    Private _DataBaseType As BQENUMS.DORVEDOR_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess
    ''' <summary>
    ''' Working SQL shared by the list methods. Each one assigns a base query, appends its clauses
    ''' and ORDER BY, then runs it.
    ''' </summary>
    Private _ssql As String = String.Empty
    Private _BudgetID As String = String.Empty
    Private _CurrentEmployeeID As String = String.Empty
    Private _EmpFilter As String = String.Empty
    ''' <summary>
    ''' Holds the calling page enum's numeric value as text; GetDataTable and the CallingPage setter
    ''' write it.
    ''' </summary>
    Public _CallingPage As String = String.Empty
    ''' <summary>
    ''' Only the exact text "True" lets GenerateQueryForProject skip the per-user EmployeeID
    ''' restriction.
    ''' </summary>
    Public _View_all_proj As String = "True"
#End Region

    Public Sub New(ByVal Connection As OleDbConnection)
        _Connection = Connection
    End Sub

    Public Sub New(ByVal Connection As OleDbConnection, ByVal DataBaseType As BQENUMS.DORVEDOR_DataBaseType)
        _Connection = Connection
        _DataBaseType = DataBaseType
    End Sub

#Region "Properties"
    Public WriteOnly Property DataBaseType() As BQENUMS.DORVEDOR_DataBaseType
        Set(ByVal value As BQENUMS.DORVEDOR_DataBaseType)
            _DataBaseType = value
        End Set
    End Property
    Public Property ProjectControl() As Boolean
        Get
            Return _ProjectControl
        End Get
        Set(ByVal value As Boolean)
            _ProjectControl = value
        End Set
    End Property
    Public Property SkipEmployeeControl() As Boolean
        Get
            Return _SkipEmployeeControl
        End Get
        Set(ByVal value As Boolean)
            _SkipEmployeeControl = value
        End Set
    End Property
    Public WriteOnly Property CurrentEmployeeID() As String
        Set(ByVal value As String)
            _CurrentEmployeeID = value
        End Set
    End Property
    Public Property Allow_View_all_proj() As String
        Get
            Return _View_all_proj
        End Get
        'Allow all projects to be viewed.
        Set(ByVal value As String)
            _View_all_proj = value
        End Set
    End Property

    Public WriteOnly Property ProjectFieldNames() As String
        Set(ByVal value As String)
            _FieldNames = value
        End Set
    End Property
    Public ReadOnly Property DelimiterCharacter() As String
        Get
            Return _DelimiterCharacter
        End Get
    End Property
    Public Property FiltersONOFF() As Boolean
        Get
            Return _FiltersONOFF
        End Get
        Set(ByVal value As Boolean)
            _FiltersONOFF = value
        End Set
    End Property
    Public WriteOnly Property CurrentUserLoggedIn() As String
        Set(ByVal value As String)
            _CurrentUserLoggedIn = value
        End Set
    End Property
    Public WriteOnly Property CurrentProjectID() As String
        Set(ByVal value As String)
            _CurrentProjectID = value
        End Set
    End Property
    Public Property GetAllEmployeeData() As Boolean
        Get
            Return _GetAllEmployeeData
        End Get
        Set(ByVal value As Boolean)
            _GetAllEmployeeData = value
        End Set
    End Property
    Public WriteOnly Property Connection() As OleDbConnection
        Set(ByVal value As OleDbConnection)
            _Connection = value
        End Set
    End Property
    Public Property EmployeeManagerSecurity() As Boolean
        Get
            Return _EmployeeManagerSecurity
        End Get
        Set(ByVal value As Boolean)
            _EmployeeManagerSecurity = value
        End Set

    End Property
    Public Property MaximumRecords() As Integer
        Get
            Return _MaximumRecords
        End Get
        Set(ByVal value As Integer)
            _MaximumRecords = value
        End Set
    End Property
    Public WriteOnly Property EmpFilter() As String
        Set(ByVal value As String)
            _EmpFilter = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the enum as its numeric text and converts that text back on read. It must not be read
    ''' before GetDataTable or the setter stores a value, because the initial empty text does not
    ''' convert.
    ''' </summary>
    Public Property CallingPage() As BQENUMS.DORVEDOR_CallingPage
        Get
            Return CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage)
        End Get
        Set(ByVal value As BQENUMS.DORVEDOR_CallingPage)
            _CallingPage = CType(value, String)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns empty text for Nothing and doubles each single quote, e.g. O'Hara becomes O''Hara,
    ''' so an ID can sit inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the employee/vendor list. "E" keeps IsSub &lt;&gt; -1, "V" keeps IsSub = -1, and "EV"
    ''' keeps both and adds VEN or EMP as a third part. Each ID reads "EmployeeID;. First Last",
    ''' with missing names as empty text. After _EmpFilter, GetAllEmployeeData picks either manager
    ''' security or the project control, budget and filter steps, and the result is ordered by
    ''' EmployeeID.
    ''' </summary>
    Private Function GetEmpVenData(ByVal str_TableName As String, Optional ByVal pCallingPage As BQENUMS.DORVEDOR_CallingPage = BQENUMS.DORVEDOR_CallingPage.TimeCardPage) As DataTable
        Dim EmployeeGroupControl As String = String.Empty
        Dim strBudgetID As String = String.Empty
        Dim Use_EmpfromBudgetOnly As Boolean
        ' Budget settings are looked up only when a project is set. The flag is read only when a
        ' BudgetID exists, so it stays False otherwise.
        If (_CurrentProjectID <> String.Empty) Then
            strBudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            If (strBudgetID.Length <> 0) Then
                Use_EmpfromBudgetOnly = CBool(gf_ExecuteQueryScalar("SELECT Use_EmpfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection))
            End If
        End If

        'Works for both manager and employee case
        If (str_TableName = "E") Then

            If (_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess) Then
                _ssql = "SELECT EmployeeID + ';. ' + iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) as ID FROM Employee WHERE ((Status = 'Active' AND IsSub <> -1)) "
            ElseIf (_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL) Then
                _ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') as ID FROM Employee WHERE ((Status = 'Active' AND IsSub <> -1)) "
            End If

        ElseIf (str_TableName = "V") Then
            If (_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess) Then
                _ssql = "SELECT EmployeeID + ';. ' + iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) as ID FROM Employee WHERE ((Status = 'Active' AND IsSub = -1)) "
            ElseIf (_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL) Then
                _ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') as ID FROM Employee WHERE ((Status = 'Active' AND IsSub = -1)) "
            End If

        ElseIf (str_TableName = "EV") Then
            If (_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess) Then
                _ssql = "SELECT EmployeeID + ';. ' +iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) + ';. ' + IIf(Employee.IsSub=-1,'VEN','EMP') as ID FROM Employee WHERE ((Status = 'Active'))"
            ElseIf (_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL) Then
                _ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') + ';. ' + (CASE WHEN Employee.IsSub='-1' then 'VEN' ELSE 'EMP' END) as ID FROM Employee WHERE ((Status = 'Active'))"
            End If

        End If

        'Manager Timecard Filters
        If _EmpFilter <> "" Then
            ' Appended as given, so the caller's fragment must be valid SQL that begins with its
            ' own conjunction.
            _ssql &= _EmpFilter
        End If

        If Not _GetAllEmployeeData Then
            ' The whole user-or-managed test is wrapped in parentheses, so it joins the base WHERE
            ' with AND as one condition. The subquery repeats the base Status and IsSub test.
            If (_EmployeeManagerSecurity) Then
                'Make sure the user is able to view his or her own record.
                If (str_TableName = "E") Then
                    _ssql &= " AND (Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active' AND IsSub <> -1))))) "
                ElseIf (str_TableName = "V") Then
                    _ssql &= " AND (Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active' AND IsSub = -1))))) "
                ElseIf (str_TableName = "EV") Then
                    _ssql &= " AND (Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active'))))) "
                End If
            End If
        Else
            ' ControlType 1 rows are counted only when project control is on and a project is set;
            ' otherwise the count is "0".
            If (Not _CurrentProjectID = String.Empty) And (_ProjectControl) Then
                EmployeeGroupControl = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 1 AND ProjectID ='" & SqlText(_CurrentProjectID) & "'", _Connection)
            Else
                EmployeeGroupControl = CStr(0)
            End If

            ' Project control wins: the listed ControlIDs are the only employees kept, and both
            ' the budget clause and saved filters are skipped.
            If (EmployeeGroupControl <> "0") Then
                _ssql &= " AND EmployeeID IN("
                _ssql &= " SELECT ControlID FROM ProjectControl WHERE ControlType= 1 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
                _ssql &= ") "
            ElseIf (strBudgetID.Length <> 0 And Use_EmpfromBudgetOnly = True) Then
                If (pCallingPage = BQENUMS.DORVEDOR_CallingPage.TimeCardPage) Then
                    Dim strEGID As String = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetActivity WHERE BudgetID = '" & SqlText(strBudgetID) & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE BudgetActivity.BudgetID = '" & SqlText(strBudgetID) & "'))) "
                    _ssql &= strEGID
                Else
                    Dim strEGID As String = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetExpense WHERE BudgetID = '" & SqlText(strBudgetID) & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetExpense INNER JOIN EmployeeGroupDetail ON BudgetExpense.EGID = EmployeeGroupDetail.EGID WHERE BudgetExpense.BudgetID = '" & SqlText(strBudgetID) & "'))) "
                    _ssql &= strEGID
                End If
            End If

            ' This step is not tied to the budget branch, so with no control rows the EMP_FILTERS
            ' list is added on top of a budget clause. The setting text goes inside IN() as given.
            If (EmployeeGroupControl = "0") And _FiltersONOFF Then
                _FilterList = gf_GetSettings(_Connection, "EMP_FILTERS", "", True, _CurrentUserLoggedIn)
                If (_FilterList.Length <> 0) Then
                    _ssql &= " AND (EmployeeID IN(" & _FilterList & ")) "
                End If
            End If
        End If

        ' ORDER BY must follow every WHERE clause, so it is appended last.
        If (_ssql <> "") Then
            _ssql += " ORDER BY Employee.EmployeeID ASC "
        End If

        ' The page arguments 0 and 10 are ignored because GetAllRows is True.
        Return gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)

    End Function

    ''' <summary>
    ''' Builds the base project query, using _FieldNames (set through ProjectFieldNames) as the
    ''' selected ID expression. In the "True" branch, Active keeps every active project, while
    ''' InActive and All also drop PreventTEEL = -1. The other branch drops PreventTEEL = -1 for
    ''' every status and keeps only Project rows whose EmployeeID is the logged-in user.
    ''' </summary>
    Private Function GenerateQueryForProject() As String
        Dim strQuery As String = String.Empty

        If (Allow_View_all_proj = "True") Then

            strQuery = "SELECT " & _FieldNames & " AS ID FROM PROJECT  "

            'Only filter the projects viewable by employees using project control when in the
            'timecard page. Managers should always see all projects in the project look-up
            'form.
            If (_SkipEmployeeControl = False) Then
                ' The inner join with the user's ControlType 1 EmployeeControl rows keeps only the
                ' projects assigned to that user. It comes before the status clause because that
                ' clause opens the WHERE.
                strQuery += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & SqlText(_CurrentUserLoggedIn) & "') EC "
                strQuery += "ON Project.ProjectID = EC.ControlID "
            End If

            'Make sure projects are viewed based on their status.
            If (_Status = BQENUMS.DORVEDOR_Status.Active) Then

                strQuery += " WHERE (ProjectStatus = 'Active')"

            ElseIf (_Status = BQENUMS.DORVEDOR_Status.InActive) Then

                strQuery += " WHERE (ProjectStatus = 'InActive') AND (PreventTEEL <> -1)"

            ElseIf (_Status = BQENUMS.DORVEDOR_Status.All) Then

                strQuery += " WHERE (PreventTEEL <> -1)"

            End If

            ' Return the constructed query.
            Return strQuery.ToString

        Else

            ' This branch adds no EmployeeControl join, whatever SkipEmployeeControl holds.
            strQuery = "SELECT " & _FieldNames & " AS ID FROM PROJECT WHERE "

            'Make sure projects are viewed based on their status.
            If (_Status = BQENUMS.DORVEDOR_Status.Active) Then

                strQuery += " (ProjectStatus = 'Active')  AND (PreventTEEL <> -1)"

            ElseIf (_Status = BQENUMS.DORVEDOR_Status.InActive) Then

                strQuery += " (ProjectStatus = 'InActive') AND (PreventTEEL <> -1)"

            ElseIf (_Status = BQENUMS.DORVEDOR_Status.All) Then

                strQuery += " (PreventTEEL <> -1)"

            End If

            strQuery += " AND ( EmployeeID ='" & SqlText(_CurrentUserLoggedIn) & "')"

            ' Return the constructed query.
            Return strQuery.ToString

        End If
    End Function

    ''' <summary>
    ''' With SkipEmployeeControl on, project control may replace the base query, and saved filters
    ''' apply only when project control is off. With it off, the EmployeeControl-joined base query
    ''' is kept and saved filters may always apply. Results are ordered by Project.ProjectID.
    ''' </summary>
    Private Function GetProjects() As DataTable

        _ssql = GenerateQueryForProject()

        'Make sure the current user has security access to view only his or her projects.
        If (_SkipEmployeeControl) Then

            'Extra condition
            If (_ProjectControl) AndAlso Not (_CurrentEmployeeID = "") Then
                ' This union joins parts with ';.' and no space, e.g. "P1;.Alpha", and returns ID,
                ' ProjectID and ProjectName instead of _FieldNames. Its first part keeps projects
                ' whose ControlType 1 rows name the employee.
                _ssql = "SELECT Project.ProjectID + ';.' + Project.ProjectName as ID, Project.ProjectID, Project.ProjectName " _
                    & " FROM Project "

                '// v8.5.1
                'Secured: exclude inactive projects when current employee is assigned to an inactive project 
                'in ProjectControl table, send 0 as result count
                _ssql += " LEFT JOIN ProjectControl ON Project.ProjectID = ProjectControl.ProjectID "
                'Make sure projects are viewed based on their status.
                If _Status = BQENUMS.DORVEDOR_Status.Active Then
                    _ssql += "WHERE (ProjectStatus = 'Active') "
                ElseIf (_Status = BQENUMS.DORVEDOR_Status.All) Then
                    ' (1=1) gives the following AND clause a WHERE to attach to when no status
                    ' test is needed.
                    _ssql += "WHERE (1=1) "
                ElseIf (_Status = BQENUMS.DORVEDOR_Status.InActive) Then
                    _ssql += "WHERE (ProjectStatus = 'InActive')  "
                End If
                _ssql += " AND (((ProjectControl.ProjectID) Is Not Null) AND ((ProjectControl.ControlType)=1) AND ((ProjectControl.ControlID)='" & SqlText(_CurrentEmployeeID) & "')) "

                ' The second part adds projects with no ControlType 1 rows. So if P1 is controlled
                ' for E5 and P2 is uncontrolled, E5 sees P1 and P2 while E6 sees only P2.
                _ssql += " UNION SELECT Project.ProjectID + ';.' + Project.ProjectName as ID , Project.ProjectID, Project.ProjectName"
                _ssql += " FROM Project LEFT JOIN (SELECT ProjectControl.ProjectID FROM ProjectControl WHERE ControlType=1) dProjectControl ON Project.ProjectID = dProjectControl.ProjectID "

                'Make sure projects are viewed based on their status.
                If _Status = BQENUMS.DORVEDOR_Status.Active Then
                    _ssql += " WHERE (ProjectStatus = 'Active')  "
                ElseIf (_Status = BQENUMS.DORVEDOR_Status.All) Then
                    _ssql += " WHERE (1=1) "
                ElseIf (_Status = BQENUMS.DORVEDOR_Status.InActive) Then
                    _ssql += " WHERE (ProjectStatus = 'InActive') "
                End If

                _ssql += "  AND  (((dProjectControl.ProjectID) Is  Null)) "
            End If

            'Manager Timecard Filters
            If ((_ProjectControl = False) And _FiltersONOFF) Then
                ' One trailing comma is removed before the list goes inside IN(), e.g.
                ' "'P1','P2'," becomes "'P1','P2'".
                _FilterList = gf_GetSettings(_Connection, "PROJ_FILTERS", "", True, _CurrentUserLoggedIn)
                'Remove the trailing comma of the filter list,
                'so it prevent SQL error for the joining with comma
                If (_FilterList.EndsWith(",")) Then
                    _FilterList = _FilterList.Substring(0, _FilterList.Length - 1)
                End If
                If (_FilterList.Length <> 0) Then
                    _ssql &= "AND (Project.ProjectID IN(" & _FilterList & ")) "
                End If
            End If

        Else

            'Manager Timecard Filters
            If (_FiltersONOFF) Then
                ' Here the filter ignores ProjectControl, so users under employee control are
                ' narrowed further by their saved PROJ_FILTERS.
                _FilterList = gf_GetSettings(_Connection, "PROJ_FILTERS", "", True, _CurrentUserLoggedIn)
                'Remove the trailing comma of the filter list,
                'so it prevent SQL error for the joining with comma
                If (_FilterList.EndsWith(",")) Then
                    _FilterList = _FilterList.Substring(0, _FilterList.Length - 1)
                End If
                If (_FilterList.Length <> 0) Then
                    _ssql &= " AND (Project.ProjectID IN(" & _FilterList & ")) "
                End If
            End If

        End If

        ' Appended after the union, so the order applies to the whole combined result.
        If (_ssql <> "") Then
            _ssql += " ORDER BY Project.ProjectID ASC "
        End If

        Return gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)


    End Function
    ''' <summary>
    ''' Builds the expense list with ID "ExpID;. Description;. B or NB;. Cost;. MarkUp;. R or NR"
    ''' and ExpID as its own column. When employee control is on, it replaces project control and
    ''' budget. Otherwise project ControlType 3 rows come first, then the budget, then saved
    ''' filters.
    ''' </summary>
    Private Function GetExpenses() As DataTable
        Dim strBudgetID As String = String.Empty
        Dim ExpenseGroupControl As String = "0"
        Dim Use_ECfromBudgetOnly As Boolean
        'Project Control Filtering
        If Not _SkipEmployeeControl Then
            If _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                _ssql = "SELECT [Expense].[ExpID], [Expense].[ExpID]+';. '+[Expense].[ExpDescription] " & _
                    "+';. ' & (IIf([Expense].[ExpBillable]=-1,'B','NB')) & ';. ' & [ExpCost] & ';. ' &  [ExpMarkUp] & ';. ' + (IIf([Expense].[Reimbursable]=-1,'R','NR')) AS ID FROM Expense  "
            ElseIf _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL Then
                _ssql = "SELECT Expense.ExpID,Expense.ExpID + ';. ' + Expense.ExpDescription + ';. ' + (CASE WHEN Expense.ExpBillable= '-1' THEN 'B' ELSE 'NB' END)  + ';. ' + cast(ExpCost as varchar) + ';. ' + cast(ExpMarkUp as varchar)  + ';. ' + (CASE WHEN Expense.Reimbursable= '-1' THEN 'R' ELSE 'NR' END) as ID FROM Expense "
            End If
            ' Keeps only the expenses in the user's ControlType 3 EmployeeControl rows. This path
            ' leaves strBudgetID empty and ExpenseGroupControl at "0", so afterwards only saved
            ' filters can narrow it.
            _ssql = _ssql & " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 3 AND EmployeeControl.EmployeeID = '" & SqlText(_CurrentUserLoggedIn) & "') EC "
            _ssql = _ssql & " ON Expense.ExpID = EC.ControlID "

            ' Bracketed names are accepted by both Access and SQL Server, so one WHERE serves both
            ' database types.
            _ssql = _ssql & " WHERE ([Expense].[IsInActive] = 0 Or [Expense].[IsInActive] Is Null) "

        Else
            'Budget Filtering
            If (_CurrentProjectID <> String.Empty) Then
                strBudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
                If (strBudgetID.Length > 0) Then
                    ' CBool is required under Option Strict; the flag is read only when a BudgetID
                    ' exists.
                    Use_ECfromBudgetOnly = CBool(gf_ExecuteQueryScalar("SELECT Use_ECfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection))
                End If
            End If
            If _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                _ssql = "SELECT [Expense].[ExpID], [Expense].[ExpID]+';. '+[Expense].[ExpDescription] " & _
                    "+';. ' & (IIf([Expense].[ExpBillable]=-1,'B','NB')) & ';. ' & [ExpCost] & ';. ' &  [ExpMarkUp] & ';. ' + (IIf([Expense].[Reimbursable]=-1,'R','NR')) AS ID FROM Expense WHERE ([Expense].[IsInActive] = 0 Or [Expense].[IsInActive] Is Null) "
            ElseIf _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL Then
                _ssql = "SELECT Expense.ExpID,Expense.ExpID + ';. ' + Expense.ExpDescription + ';. ' + (CASE WHEN Expense.ExpBillable= '-1' THEN 'B' ELSE 'NB' END)  + ';. ' + cast(ExpCost as varchar) + ';. ' + cast(ExpMarkUp as varchar)  + ';. ' + (CASE WHEN Expense.Reimbursable= '-1' THEN 'R' ELSE 'NR' END) as ID FROM Expense WHERE (Expense.IsInActive = 0 OR Expense.IsInActive IS NULL) "
            End If
            ExpenseGroupControl = CStr(0)
            'only employee users will apply in project ExpenseGroup control list.
            If ((_ProjectControl = True) AndAlso (_CurrentProjectID <> String.Empty)) Then

                ExpenseGroupControl = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 3 AND ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
                'In the employee timecard page, the ExpenseGroup control list is the first priority
                'to filter the Expense. If the ExpenseGroup control list is nothing,then the calendar
                'binding budget and related expenseGroup list is the next filter to the Expense.
                If (ExpenseGroupControl <> "0") Then
                    _ssql = _ssql & "AND ExpID IN("

                    _ssql = _ssql & "SELECT ControlID FROM ProjectControl WHERE ControlType= 3 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"

                    _ssql = _ssql & ") "
                End If

            End If

        End If

        'Step1: Try to fetch Expenses from ProjectControl table
        '          else
        'Step2: Try to fetch Expenses from Budget
        If CDbl(ExpenseGroupControl) = 0 And Not strBudgetID.Length = 0 And Use_ECfromBudgetOnly = True Then
            ' Budget mode keeps expenses named in BudgetExpense directly or through
            ' ExpenseGroupDetail joined by XGID. CDbl turns the count text into a number for the
            ' zero test.
            Dim strEGID As String = "AND ((ExpID IN (SELECT DISTINCT ExpID FROM BudgetExpense WHERE BudgetID = '" & SqlText(strBudgetID) & "')) OR (ExpID IN(SELECT ExpenseGroupDetail.ExpID FROM BudgetExpense INNER JOIN ExpenseGroupDetail ON BudgetExpense.XGID = ExpenseGroupDetail.XGID WHERE BudgetExpense.BudgetID = '" & SqlText(strBudgetID) & "')))"
            _ssql = _ssql & strEGID
        Else
            'The last filter is to check the flag about exist employeeGroup control list
            If CDbl(ExpenseGroupControl) = 0 And _FiltersONOFF Then
                _FilterList = gf_GetSettings(_Connection, "EXPENSE_FILTERS", "", True, _CurrentUserLoggedIn)
                If _FilterList.Length <> 0 Then
                    _ssql = _ssql & " AND (ExpID IN(" & _FilterList & ")) "
                End If
            End If
        End If

        If _ssql <> "" Then
            _ssql += " ORDER BY Expense.ExpID ASC "
        End If
        Return gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)

    End Function
    ''' <summary>
    ''' Builds the activity list with ID "ActivityID;. Description;. B or NB;. AC_MinHours" and
    ''' ActivityID as its own column. It follows the expense order: employee ControlType 2 rows when
    ''' employee control is on, otherwise project ControlType 2 rows, then the budget, then saved
    ''' filters.
    ''' </summary>
    Private Function GetActivities() As DataTable

        Dim EmployeeGroupControl As String = "0"
        Dim Use_ACfromBudgetOnly As Boolean = False
        Dim strBudgetID As String = String.Empty
        'Project Control Filtering
        If Not _SkipEmployeeControl Then


            If _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                _ssql = "SELECT ActivityID,ActivityID & ';. ' & ActivityDescription & ';. ' & (IIf(Activity.ActivityBillable=-1,'B','NB')) & ';. ' &  AC_MinHours AS ID FROM Activity "
            Else
                _ssql = "SELECT ActivityID,ActivityID + ';. ' + ActivityDescription + ';. ' + (CASE WHEN Activity.ActivityBillable = '-1' THEN 'B' ELSE 'NB' END) + ';. ' +  cast(AC_MinHours as varchar) AS ID FROM Activity "
            End If
            ' The join must sit between FROM and WHERE, so the base text here stops before its
            ' WHERE.
            _ssql = _ssql & "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & SqlText(_CurrentUserLoggedIn) & "') EC "
            _ssql = _ssql & "ON Activity.ActivityID = EC.ControlID "
            _ssql = _ssql & " WHERE (IsInActive = 0 OR IsInActive IS NULL) "

        Else

            If _CurrentProjectID <> String.Empty Then
                strBudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
                If (strBudgetID.Length > 0) Then
                    Use_ACfromBudgetOnly = CBool(gf_ExecuteQueryScalar("SELECT Use_ACfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection))
                End If
            End If

            If _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                _ssql = "SELECT ActivityID,ActivityID & ';. ' & ActivityDescription & ';. ' & (IIf(Activity.ActivityBillable=-1,'B','NB')) & ';. ' &  AC_MinHours AS ID FROM Activity "
            Else
                _ssql = "SELECT ActivityID,ActivityID + ';. ' + ActivityDescription + ';. ' + (CASE WHEN Activity.ActivityBillable = '-1' THEN 'B' ELSE 'NB' END) + ';. ' +  cast(AC_MinHours as varchar) AS ID FROM Activity "
            End If
            _ssql += " WHERE(IsInActive = 0 Or IsInActive Is NULL) "

            EmployeeGroupControl = CStr(0)

            'only employee users will apply in project activity group control list.
            If ((_CurrentProjectID <> "") And (_ProjectControl = True)) Then

                ' Project control rows take priority; only when none exist does the budget or
                ' filter step run.
                EmployeeGroupControl = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 2 AND ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
                'In the employee timecard page, the activityGroup control list is the first priority
                'to filter the activities. If the activityGroup control list is nothing,then the calendar
                'binding budget and related activityGroup list is the next filter to the activities.
                If (EmployeeGroupControl <> "0") Then

                    _ssql = _ssql & "AND ActivityID IN("
                    _ssql = _ssql & "SELECT ControlID FROM ProjectControl WHERE ControlType= 2 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
                    _ssql = _ssql & ") "

                End If
            End If
        End If

        'The last filter is to check the flag about exist activityGroup control list
        If EmployeeGroupControl = "0" And strBudgetID IsNot String.Empty And Use_ACfromBudgetOnly = True Then
            ' The budget clause needs no control rows and a set Use_ACfromBudgetOnly flag, which
            ' can only be True once a BudgetID was found. It keeps activities in BudgetActivity
            ' directly or through ActivityGroupDetail joined by AGID.
            Dim strEGID As String = " AND ((ActivityID IN(SELECT DISTINCT ActivityID FROM BudgetActivity WHERE BudgetID = '" & SqlText(strBudgetID) & "')) OR (ActivityID IN(SELECT ActivityGroupDetail.ActivityID FROM BudgetActivity INNER JOIN ActivityGroupDetail ON BudgetActivity.AGID = ActivityGroupDetail.AGID WHERE BudgetActivity.BudgetID = '" & SqlText(strBudgetID) & "')))"
            _ssql += strEGID
        ElseIf EmployeeGroupControl = "0" And _FiltersONOFF Then
            ' ACTIVITY_FILTERS apply only when no control rows exist and the budget clause was not
            ' used.
            _FilterList = gf_GetSettings(_Connection, "ACTIVITY_FILTERS", "", True, _CurrentUserLoggedIn)
            If _FilterList.Length <> 0 Then
                _ssql = _ssql & " AND (ActivityID IN(" & _FilterList & ")) "
            End If
        End If

        If Not _ssql = "" Then
            _ssql += " ORDER BY Activity.ActivityID ASC "
        End If

        Return gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)

    End Function
    ''' <summary>
    ''' Lists activities and expenses together as two-column rows whose ID reads
    ''' "Code||Description||Flag", with flag '1' for an activity and '0' for an expense. Only the
    ''' IsInActive test and the saved ACTIVITY_FILTERS and EXPENSE_FILTERS narrow it; no project
    ''' control, budget or employee control applies.
    ''' </summary>
    Private Function GetItems() As DataTable

        If _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            _ssql = "SELECT ActivityID,ActivityID & '||' & ActivityDescription & '||' &  '1' AS ID FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
        Else
            _ssql = "SELECT ActivityID,ActivityID + '||' + ActivityDescription + '||' +  '1' AS ID FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
        End If

        ' The activity filter is added before the UNION text, so it narrows only the activity
        ' half.
        If _FiltersONOFF Then
            _FilterList = gf_GetSettings(_Connection, "ACTIVITY_FILTERS", "", True, _CurrentUserLoggedIn)
            If _FilterList.Length <> 0 Then
                _ssql = _ssql & " AND (ActivityID IN(" & _FilterList & ")) "
            End If
        End If

        'To perform the union with the expense table the activity query
        'has the same number of columns as the expense query.
        _ssql = _ssql & "UNION "

        ' UNION drops duplicate rows, but an activity and an expense with the same code and
        ' description both stay because their flags differ, e.g. "A1||Travel||1" and
        ' "A1||Travel||0".
        If _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            _ssql = _ssql & "SELECT ExpID,ExpID & '||' & ExpDescription & '||' &  '0' AS ID FROM Expense WHERE (IsInActive = 0 OR IsInActive IS NULL) "
        Else
            _ssql = _ssql & "SELECT ExpID,ExpID + '||' + ExpDescription + '||' +  '0' AS ID FROM Expense WHERE (IsInActive = 0 OR IsInActive IS NULL) "
        End If

        If _FiltersONOFF Then
            _FilterList = gf_GetSettings(_Connection, "EXPENSE_FILTERS", "", True, _CurrentUserLoggedIn)
            If _FilterList.Length <> 0 Then
                _ssql = _ssql & " AND (ExpID IN(" & _FilterList & ")) "
            End If
        End If

        ' ORDER BY ID sorts the combined rows by their ID text, so activities and expenses
        ' interleave by code.
        If Not _ssql = "" Then
            _ssql = _ssql & " ORDER BY ID ASC "
        End If

        _ssql = _ssql & ";"

        Return gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)


    End Function
    ''' <summary>
    ''' Fills a DataSet table named "WS" and returns it, with EnforceConstraints off so constraint
    ''' checks do not stop the fill. With GetAllRows it reads the first maxRecords rows; otherwise
    ''' it reads page pCurrentPage of size pPageSize, e.g. page 2 of 10 skips 20 rows and reads 10.
    ''' Any exception inside the Try returns Nothing, so callers must test for it.
    ''' </summary>
    Private Function gf_GetDataTable(ByRef pcnGlobal As OleDbConnection, _
   ByVal SQL As String, _
   ByVal pCurrentPage As Int16, _
   ByVal pPageSize As Int16, _
   ByVal maxRecords As Integer, _
   Optional ByVal GetAllRows As Boolean = False) As DataTable

        Dim dad As New OleDbDataAdapter(SQL, pcnGlobal)
        Dim ds As New DataSet
        Dim dtWS As New DataTable
        ' The product is computed as Int16 before CInt and outside the Try, so a page times size
        ' above 32767 throws rather than returning Nothing.
        Dim FirstCount = CInt((pCurrentPage * pPageSize))
        Try
            ds.EnforceConstraints = False
            If GetAllRows Then
                dad.Fill(ds, 0, maxRecords, "WS")
                dtWS = ds.Tables("WS")
            Else
                dad.Fill(ds, FirstCount, pPageSize, "WS")
                dtWS = ds.Tables("WS")
            End If

            Return dtWS

        Catch ex As Exception

            Return Nothing
        Finally
            dtWS.Dispose()
            ds.Dispose()
            dad.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Records Status and the calling page on the instance, then hands the request to the matching
    ''' list builder. Items goes to GetItems, and any other unlisted name returns Nothing.
    ''' </summary>
    Public Function GetDataTable(ByVal TableName As BQENUMS.DORVEDOR_TableName, _
                                ByVal Status As BQENUMS.DORVEDOR_Status, _
                                Optional ByVal pCallingPage As BQENUMS.DORVEDOR_CallingPage = BQENUMS.DORVEDOR_CallingPage.TimeCardPage _
                                ) As DataTable

        _Status = Status
        _CallingPage = CType(pCallingPage, String)

        If (TableName = BQENUMS.DORVEDOR_TableName.Activities) Then

            Return GetActivities()

        ElseIf (TableName = BQENUMS.DORVEDOR_TableName.Employees) Then

            ' The stored text converts back to the enum, giving the same value that was passed in.
            Return GetEmpVenData("E", CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage))

        ElseIf (TableName = BQENUMS.DORVEDOR_TableName.EmpVen) Then

            Return GetEmpVenData("EV", CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage))


        ElseIf (TableName = BQENUMS.DORVEDOR_TableName.Expenses) Then

            Return GetExpenses()

        ElseIf (TableName = BQENUMS.DORVEDOR_TableName.Projects) Then

            Return GetProjects()

        ElseIf (TableName = BQENUMS.DORVEDOR_TableName.Vendors) Then

            Return GetEmpVenData("V", CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage))

        ElseIf (TableName = BQENUMS.DORVEDOR_TableName.Items) Then

            Return GetItems()

        Else

            Return Nothing

        End If


    End Function

End Class
End Namespace
