Imports System.Data.OleDb
Imports WebSuite.BQENUMS

Namespace AJAXEngine
	''' <summary>
	''' Keeps lookup options set through its properties. On each GetDataTable call it assembles one
	''' SQL statement in _ssql for the requested list and narrows it by manager security, project
	''' control rows, the project's budget or saved user filters. It then fills a DataTable of at
	''' most MaximumRecords rows, whose ID column joins its parts with ';. '.
	''' </summary>
	Public Class GetDataTables

		Private _Connection As OleDbConnection = Nothing
		Private _CurrentProjectID As String = String.Empty
		Private _CurrentUserLoggedIn As String = String.Empty
		''' <summary>
		''' Callers splitting on this value get parts that keep the space the queries add after it,
		''' e.g. "E1;. Ann Lee" splits into "E1" and " Ann Lee".
		''' </summary>
		Private _DelimiterCharacter As String = ";."
		Private _EmployeeManagerSecurity As Boolean = False
		Private _FieldNames As String = String.Empty
		Private _FilterList As String = String.Empty
		Private _FiltersONOFF As Boolean = False
		Private _GetAllEmployeeData As Boolean = False
		''' <summary>
		''' Passed to every Fill as the row cap. Every call here uses GetAllRows True, so no list
		''' returns more than this many rows.
		''' </summary>
		Private _MaximumRecords As Integer = 1000
		Private _ProjectControl As Boolean = False
		''' <summary>
		''' Overwritten by each GetDataTable call. Only the project queries read it, to choose the
		''' Active, InActive or All status clause.
		''' </summary>
		Private _Status As DORVEDOR_Status = DORVEDOR_Status.Active
		Private _DataBaseType As DORVEDOR_DataBaseType = DORVEDOR_DataBaseType.MSAccess
		''' <summary>
		''' Working SQL text shared by the list methods. Each one assigns a base query, appends its
		''' clauses and then runs it, so after a call this holds the last query built.
		''' </summary>
		Private _ssql As String = String.Empty
		Private _BudgetID As String = String.Empty
		Private _CurrentEmployeeID As String = String.Empty
		Private _EmpFilter As String = String.Empty
		''' <summary>
		''' Holds the calling page enum's integer value written as text. GetDataTable and the
		''' CallingPage setter write it.
		''' </summary>
		Public _CallingPage As String = String.Empty
		''' <summary>
		''' Compared with the exact text "True" in GenerateQueryForProject. Any other text adds the
		''' per-user EmployeeID restriction to the project query.
		''' </summary>
		Public _View_all_proj As String = "True"

		Public Sub New(ByVal Connection As OleDbConnection)
			_Connection = Connection
		End Sub

		Public Sub New(ByVal Connection As OleDbConnection, ByVal DataBaseType As DORVEDOR_DataBaseType)
			_Connection = Connection
			_DataBaseType = DataBaseType

		End Sub

		Public WriteOnly Property DataBaseType() As DORVEDOR_DataBaseType
			Set(ByVal value As DORVEDOR_DataBaseType)
				_DataBaseType = value
			End Set
		End Property

		Public Property ProjectControl() As Boolean
			Get
				ProjectControl = _ProjectControl
			End Get
			Set(ByVal Value As Boolean)
				_ProjectControl = Value
			End Set
		End Property

		Public WriteOnly Property CurrentEmployeeID As String
			Set(value As String)
				_CurrentEmployeeID = value
			End Set
		End Property

		Public Property Allow_View_all_proj As String
			Get
				Allow_View_all_proj = _View_all_proj
			End Get
			Set(value As String)
				_View_all_proj = value
			End Set
		End Property

		Public WriteOnly Property ProjectFieldNames As String
			Set(ByVal Value As String)
				_FieldNames = Value
			End Set
		End Property

		Public ReadOnly Property DelimiterCharacter() As String
			Get
				Return _DelimiterCharacter
			End Get
		End Property

		Public Property FiltersONOFF() As Boolean
			Get
				FiltersONOFF = _FiltersONOFF
			End Get
			Set(ByVal Value As Boolean)
				_FiltersONOFF = Value
			End Set
		End Property

		Public WriteOnly Property CurrentUserLoggedIn() As String
			Set(ByVal Value As String)
				_CurrentUserLoggedIn = Value
			End Set

		End Property

		Public WriteOnly Property CurrentProjectID() As String
			Set(ByVal Value As String)
				_CurrentProjectID = Value
			End Set

		End Property

		Public Property GetAllEmployeeData() As Boolean
			Get
				GetAllEmployeeData = _GetAllEmployeeData
			End Get
			Set(ByVal Value As Boolean)
				_GetAllEmployeeData = Value
			End Set
		End Property

		Public WriteOnly Property Connection() As OleDbConnection
			Set(ByVal Value As OleDbConnection)
				_Connection = Value
			End Set
		End Property

		Public Property EmployeeManagerSecurity() As Boolean
			Get
				EmployeeManagerSecurity = _EmployeeManagerSecurity
			End Get
			Set(ByVal Value As Boolean)
				_EmployeeManagerSecurity = Value
			End Set
		End Property

		Public Property MaximumRecords() As Integer
			Get
				MaximumRecords = _MaximumRecords
			End Get
			Set(ByVal Value As Integer)
				_MaximumRecords = Value
			End Set
		End Property

		Public WriteOnly Property EmpFilter() As String
			Set(ByVal value As String)
				_EmpFilter = value
			End Set
		End Property

		''' <summary>
		''' Round-trips through _CallingPage: the setter stores CInt of the enum and the getter
		''' parses it back. It must not be read before a value is stored, because the initial empty
		''' text does not convert.
		''' </summary>
		Public Property CallingPage() As DORVEDOR_CallingPage
			Get
				CallingPage = CType(CInt(_CallingPage), DORVEDOR_CallingPage)
			End Get
			Set(pcallingpage As DORVEDOR_CallingPage)
				_CallingPage = CInt(pcallingpage)
			End Set
		End Property

		''' <summary>
		''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Hara
		''' becomes O''Hara.
		''' </summary>
		Private Shared Function SqlText(ByVal value As String) As String
			Return Replace(value, "'", "''")
		End Function

		''' <summary>
		''' Builds the employee/vendor list. "E" keeps rows with IsSub &lt;&gt; -1, "V" keeps rows
		''' with IsSub = -1, and "EV" keeps both and adds VEN or EMP from IsSub as a third part.
		''' Each ID reads "EmployeeID;. First Last", with a missing name part turned into empty
		''' text. After _EmpFilter is added, GetAllEmployeeData picks one of two narrowing paths.
		''' </summary>
		Private Function GetEmpVenData(ByVal str_TableName As String, Optional ByVal pCallingPage As DORVEDOR_CallingPage = DORVEDOR_CallingPage.TimeCardPage) As DataTable

			Dim ProjectControlCount As String = String.Empty
			Dim BudgetID As String = String.Empty
			Dim UsefromBudgetOnly As Boolean
			' The budget lookups run only when a project is set. UsefromBudgetOnly is read only
			' when a BudgetID came back, so it stays False for projects without one.
			If Not _CurrentProjectID = String.Empty Then
				BudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				If Not BudgetID.Length = 0 Then
					UsefromBudgetOnly = gf_ExecuteQueryScalar("SELECT Use_EmpfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				End If
			End If
			If str_TableName = "E" Then
				If _DataBaseType = DORVEDOR_DataBaseType.MSAccess Then
					' Access handles nulls with iif(isnull(x),'',x) and SQL Server with
					' isnull(x,''). Both give the same ID text.
					_ssql = "SELECT EmployeeID + ';. ' + iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) as ID FROM Employee WHERE ((Status = 'Active' AND IsSub <> -1)) "
				ElseIf _DataBaseType = DORVEDOR_DataBaseType.SQL Then
					_ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') as ID FROM Employee WHERE ((Status = 'Active' AND IsSub <> -1)) "
				End If
			ElseIf str_TableName = "V" Then
				If _DataBaseType = DORVEDOR_DataBaseType.MSAccess Then
					_ssql = "SELECT EmployeeID + ';. ' + iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) as ID FROM Employee WHERE ((Status = 'Active' AND IsSub = -1)) "
				ElseIf _DataBaseType = DORVEDOR_DataBaseType.SQL Then
					_ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') as ID FROM Employee WHERE ((Status = 'Active' AND IsSub = -1)) "
				End If
			ElseIf str_TableName = "EV" Then
				If _DataBaseType = DORVEDOR_DataBaseType.MSAccess Then
					_ssql = "SELECT EmployeeID + ';. ' +iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) + ';. ' + IIf(Employee.IsSub=-1,'VEN','EMP') as ID FROM Employee WHERE ((Status = 'Active'))"
				ElseIf _DataBaseType = DORVEDOR_DataBaseType.SQL Then
					_ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') + ';. ' + (CASE WHEN Employee.IsSub='-1' then 'VEN' ELSE 'EMP' END) as ID FROM Employee WHERE ((Status = 'Active'))"
				End If
			End If

			' _EmpFilter is appended exactly as given, so it must be a complete SQL fragment that
			' begins with its own conjunction.
			If Not _EmpFilter = "" Then
				_ssql += _EmpFilter
			End If

			' With GetAllEmployeeData False, only manager security can narrow the list. Project
			' control, budget and saved filters apply only when it is True.
			If Not _GetAllEmployeeData Then
				If _EmployeeManagerSecurity = True Then
					If str_TableName = "E" Then
						' Adds the logged-in user's own row and the rows whose EmpManager is that
						' user. The subquery repeats the Status and IsSub test of the base query
						' for "E".
						_ssql += " AND Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active' AND IsSub <> -1)))) "
					ElseIf str_TableName = "V" Then
						_ssql += " AND Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active' AND IsSub = -1)))) "
					ElseIf str_TableName = "EV" Then
						_ssql += " AND Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active')))) "
					End If
				End If
			Else

				' ControlType 1 rows are counted only when ProjectControl is on and a project is
				' set. Otherwise the count is the string "0", assigned from Integer 0.
				If Not _CurrentProjectID = String.Empty And _ProjectControl = True Then
					ProjectControlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 1 AND ProjectID ='" & SqlText(_CurrentProjectID) & "'", _Connection)
				Else
					ProjectControlCount = 0
				End If
				' Project control wins: if the project has any ControlType 1 rows, only their
				' ControlIDs are kept and the budget clause is skipped.
				If Not ProjectControlCount = "0" Then
					_ssql += " AND EmployeeID IN("
					_ssql += " SELECT ControlID FROM ProjectControl WHERE ControlType= 1 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
					_ssql += ") "
				ElseIf Not BudgetID.Length = 0 And UsefromBudgetOnly Then
					Dim EmpSQL As String
					If pCallingPage = DORVEDOR_CallingPage.TimeCardPage Then
						EmpSQL = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetActivity WHERE BudgetID = '" & SqlText(BudgetID) & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE BudgetActivity.BudgetID = '" & SqlText(BudgetID) & "'))) "
					Else
						EmpSQL = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetExpense WHERE BudgetID = '" & SqlText(BudgetID) & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetExpense INNER JOIN EmployeeGroupDetail ON BudgetExpense.EGID = EmployeeGroupDetail.EGID WHERE BudgetExpense.BudgetID = '" & SqlText(BudgetID) & "'))) "
					End If
					_ssql += EmpSQL
				End If

				' This is not an Else of the budget test, so with no control rows the saved
				' EMP_FILTERS list is added even after a budget clause. The list is placed between
				' IN( and ) as given.
				If ProjectControlCount = "0" And _FiltersONOFF = True Then
					_FilterList = gf_GetSettings(_Connection, "EMP_FILTERS", "", True, _CurrentUserLoggedIn)
					If Not _FilterList.Length = 0 Then _ssql += " AND (EmployeeID IN(" & _FilterList & ")) "
				End If

			End If

			' The page arguments 0 and 10 are ignored because GetAllRows is True, so up to
			' _MaximumRecords rows are read.
			Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)

			Return dt
		End Function

		''' <summary>
		''' Builds the plain project query, using _FieldNames (set through ProjectFieldNames) as the
		''' selected ID expression, so it must be set first. Active keeps ProjectStatus 'Active',
		''' InActive keeps 'InActive', All keeps every status, and each one drops PreventTEEL = -1.
		''' When Allow_View_all_proj is not "True", the result is also limited to Project rows whose
		''' EmployeeID is the logged-in user.
		''' </summary>
		Private Function GenerateQueryForProject() As String

			Dim sSql As String = String.Empty
			If Allow_View_all_proj = "True" Then
				sSql = "SELECT " & _FieldNames & " AS ID FROM PROJECT WHERE "
				If _Status = DORVEDOR_Status.Active Then
					sSql += " (ProjectStatus = 'Active')  AND (PreventTEEL <> -1)"
				ElseIf _Status = DORVEDOR_Status.InActive Then
					sSql += "  (ProjectStatus = 'InActive') AND (PreventTEEL <> -1)"
				ElseIf _Status = DORVEDOR_Status.All Then
					sSql += " (PreventTEEL <> -1)"
				End If

				GenerateQueryForProject = sSql.ToString
			Else
				sSql = "SELECT " & _FieldNames & " AS ID FROM PROJECT WHERE "
				If _Status = DORVEDOR_Status.Active Then
					sSql += " (ProjectStatus = 'Active')  AND (PreventTEEL <> -1)"
				ElseIf _Status = DORVEDOR_Status.InActive Then
					sSql += "  (ProjectStatus = 'InActive') AND (PreventTEEL <> -1)"
				ElseIf _Status = DORVEDOR_Status.All Then
					sSql += " (PreventTEEL <> -1)"
				End If
				sSql += " AND ( EmployeeID ='" & SqlText(_CurrentUserLoggedIn) & "')"

				GenerateQueryForProject = sSql.ToString
			End If

			Return GenerateQueryForProject
		End Function

		''' <summary>
		''' Starts from GenerateQueryForProject. With ProjectControl on and an employee ID set, it
		''' replaces that text with a UNION of two sets: projects whose ControlType 1 rows name the
		''' employee, and projects with no ControlType 1 rows at all. Example: if P1 is controlled
		''' for E5 and P2 is uncontrolled, E5 sees P1 and P2 while E6 sees only P2. This branch
		''' ignores _FieldNames and returns ID, ProjectID and ProjectName.
		''' </summary>
		Private Function GetProjects() As DataTable

			_ssql = GenerateQueryForProject()

			If _ProjectControl = True AndAlso _CurrentEmployeeID <> "" Then
				_ssql = "SELECT Project.ProjectID + ';. ' + Project.ProjectName as ID, Project.ProjectID, Project.ProjectName  FROM Project "
				_ssql += " LEFT JOIN ProjectControl ON Project.ProjectID = ProjectControl.ProjectID "
				If _Status = DORVEDOR_Status.Active Then
					_ssql += "WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1) "
				ElseIf _Status = DORVEDOR_Status.All Then
					_ssql += "WHERE (PreventTEEL <> -1) "
				ElseIf _Status = DORVEDOR_Status.InActive Then
					_ssql += "WHERE (ProjectStatus = 'InActive') AND (PreventTEEL <> -1) "
				End If
				_ssql += " AND (((ProjectControl.ProjectID) Is Not Null) AND ((ProjectControl.ControlType)=1) AND ((ProjectControl.ControlID)='" & SqlText(_CurrentEmployeeID) & "')) "
				_ssql += " UNION SELECT Project.ProjectID + ';. ' + Project.ProjectName as ID , Project.ProjectID, Project.ProjectName"
				' The derived table lists every controlled project, so a null join match marks a
				' project that has no control list.
				_ssql += " FROM Project LEFT JOIN (SELECT ProjectControl.ProjectID FROM ProjectControl WHERE ControlType=1) dProjectControl ON Project.ProjectID = dProjectControl.ProjectID "
				If _Status = DORVEDOR_Status.Active Then
					_ssql += " WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1) "
				ElseIf _Status = DORVEDOR_Status.All Then
					_ssql += " WHERE (PreventTEEL <> -1) "
				ElseIf _Status = DORVEDOR_Status.InActive Then
					_ssql += " WHERE (ProjectStatus = 'InActive') AND (PreventTEEL <> -1) "
				End If
				_ssql += "  AND  (((dProjectControl.ProjectID) Is  Null)) "
			End If
			' Saved filters apply only when project control is off. One trailing comma is cut
			' before the list goes inside IN(), e.g. "'P1','P2'," becomes "'P1','P2'".
			If _ProjectControl = False And _FiltersONOFF = True Then
				_FilterList = gf_GetSettings(_Connection, "PROJ_FILTERS", "", True, _CurrentUserLoggedIn)
				If _FilterList.EndsWith(",") Then _FilterList = _FilterList.Substring(0, _FilterList.Length - 1)
				If Not _FilterList.Length = 0 Then _ssql += "AND (Project.ProjectID IN(" & _FilterList & ")) "
			End If

			Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)
			Return dt

		End Function

		''' <summary>
		''' Builds the expense list. Each ID reads "ExpID;. Description;. B or NB;. Cost;. MarkUp;.
		''' R or NR", with B when ExpBillable is -1 and R when Reimbursable is -1, and ExpID is also
		''' returned as its own first column. Narrowing tries project ControlType 3 rows first, then
		''' the budget, then saved filters.
		''' </summary>
		Private Function GetExpenses() As DataTable

			Dim BudgetID As String = String.Empty
			Dim UsefromBudgetOnly As Boolean
			If Not _CurrentProjectID = String.Empty Then
				BudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				If BudgetID.Length > 0 Then
					UsefromBudgetOnly = gf_ExecuteQueryScalar("SELECT Use_ECfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				End If
			End If

			If _DataBaseType = DORVEDOR_DataBaseType.MSAccess Then
				_ssql = "SELECT [Expense].[ExpID], [Expense].[ExpID]+';. '+[Expense].[ExpDescription] +';. ' & (IIf([Expense].[ExpBillable]=-1,'B','NB')) & ';. ' & [ExpCost] & ';. ' &  [ExpMarkUp] & ';. ' + (IIf([Expense].[Reimbursable]=-1,'R','NR')) AS ID FROM Expense WHERE ([Expense].[IsInActive] = 0 Or [Expense].[IsInActive] Is Null) "
			ElseIf _DataBaseType = DORVEDOR_DataBaseType.SQL Then
				_ssql = "SELECT Expense.ExpID,Expense.ExpID + ';. ' + Expense.ExpDescription + ';. ' + (CASE WHEN Expense.ExpBillable= '-1' THEN 'B' ELSE 'NB' END)  + ';. ' + cast(ExpCost as varchar) + ';. ' + cast(ExpMarkUp as varchar)  + ';. ' + (CASE WHEN Expense.Reimbursable= '-1' THEN 'R' ELSE 'NR' END) as ID FROM Expense WHERE (Expense.IsInActive = 0 OR Expense.IsInActive IS NULL) "
			End If

			' Starts as "0", so the later tests see no control rows when project control is off or
			' no project is set.
			Dim ProjectControlCount As String = 0
			If _ProjectControl = True AndAlso Not _CurrentProjectID = String.Empty Then
				ProjectControlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 3 AND ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				If Not ProjectControlCount = "0" Then
					_ssql += "AND ExpID IN("
					_ssql += "SELECT ControlID FROM ProjectControl WHERE ControlType= 3 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
					_ssql += ") "
				End If
			End If

			' Budget mode needs no control rows, a BudgetID and the project's Use_ECfromBudgetOnly
			' flag. It keeps expenses named in BudgetExpense directly or through
			' ExpenseGroupDetail joined by XGID, and saved filters are then skipped.
			If ProjectControlCount = 0 And (Not BudgetID.Length = 0) And UsefromBudgetOnly Then
				Dim ExpSQL As String = "AND ((ExpID IN (SELECT DISTINCT ExpID FROM BudgetExpense WHERE BudgetID = '" & SqlText(BudgetID) & "')) OR (ExpID IN(SELECT ExpenseGroupDetail.ExpID FROM BudgetExpense INNER JOIN ExpenseGroupDetail ON BudgetExpense.XGID = ExpenseGroupDetail.XGID WHERE BudgetExpense.BudgetID = '" & SqlText(BudgetID) & "')))"
				_ssql += ExpSQL
			Else
				If ProjectControlCount = 0 And _FiltersONOFF = True Then
					_FilterList = gf_GetSettings(_Connection, "EXPENSE_FILTERS", "", True, _CurrentUserLoggedIn)
					If Not _FilterList.Length = 0 Then _ssql += "AND (ExpID IN(" & _FilterList & ")) "
				End If
			End If

			Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)
			Return dt

		End Function

		''' <summary>
		''' Builds the activity list. Each ID reads "ActivityID;. Description;. B or NB;.
		''' AC_MinHours", and ActivityID is also returned as its own column. It narrows in the same
		''' order as expenses, using ControlType 2 and BudgetActivity.
		''' </summary>
		Private Function GetActivities() As DataTable

			Dim UsefromBudgetOnly As Boolean = False
			Dim BudgetID As String = String.Empty

			If (Not _CurrentProjectID = String.Empty) Then
				BudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				If BudgetID.Length > 0 Then
					UsefromBudgetOnly = gf_ExecuteQueryScalar("SELECT Use_ACfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				End If
			End If

			Dim ProjectControlCount As String = String.Empty
			If _DataBaseType = DORVEDOR_DataBaseType.MSAccess Then
				_ssql = "SELECT ActivityID,ActivityID & ';. ' & ActivityDescription & ';. ' & (IIf(Activity.ActivityBillable=-1,'B','NB')) & ';. ' &  AC_MinHours AS ID FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
			Else
				_ssql = "SELECT ActivityID,ActivityID + ';. ' + ActivityDescription + ';. ' + (CASE WHEN Activity.ActivityBillable = '-1' THEN 'B' ELSE 'NB' END) + ';. ' +  cast(AC_MinHours as varchar) AS ID FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
			End If

			ProjectControlCount = 0
			If Not _CurrentProjectID = "" And _ProjectControl = True Then
				ProjectControlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 2 AND ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
				If Not ProjectControlCount = "0" Then
					_ssql += "AND ActivityID IN("
					_ssql += "SELECT ControlID FROM ProjectControl WHERE ControlType= 2 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
					_ssql += ") "
				End If
			End If

			' UsefromBudgetOnly can be True only when a BudgetID was found, since it is read only
			' then. The budget clause joins ActivityGroupDetail by AGID, and the saved
			' ACTIVITY_FILTERS list is used only when the budget clause is not chosen.
			If ProjectControlCount = "0" And Not BudgetID Is String.Empty And UsefromBudgetOnly = True Then
				Dim ActSQL As String = " AND ((ActivityID IN(SELECT DISTINCT ActivityID FROM BudgetActivity WHERE BudgetID = '" & SqlText(BudgetID) & "')) OR (ActivityID IN(SELECT ActivityGroupDetail.ActivityID FROM BudgetActivity INNER JOIN ActivityGroupDetail ON BudgetActivity.AGID = ActivityGroupDetail.AGID WHERE BudgetActivity.BudgetID = '" & SqlText(BudgetID) & "')))"
				_ssql += ActSQL
			ElseIf ProjectControlCount = "0" And _FiltersONOFF Then
				_FilterList = gf_GetSettings(_Connection, "ACTIVITY_FILTERS", "", True, _CurrentUserLoggedIn)
				If Not _FilterList.Length = 0 Then _ssql += "AND (ActivityID IN(" & _FilterList & ")) "
			End If

			Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)
			Return dt
		End Function

		''' <summary>
		''' Fills a DataSet table named "WS" and returns it, with EnforceConstraints off so
		''' constraint checks do not stop the fill. With GetAllRows it reads the first maxRecords
		''' rows; otherwise it reads page pCurrentPage of size pPageSize, e.g. page 2 of 10 skips 20
		''' rows and reads 10. Any exception inside the Try gives Nothing, so callers must test for
		''' it.
		''' </summary>
		Private Function gf_GetDataTable(ByRef pcnGlobal As OleDbConnection, ByVal SQL As String, ByVal pCurrentPage As Short, ByVal pPageSize As Short, ByVal maxRecords As Integer, Optional ByVal GetAllRows As Boolean = False) As DataTable

			Dim da As OleDbDataAdapter = New OleDbDataAdapter(SQL, pcnGlobal) 'Populate Adapter with SQL
			Dim ds As DataSet = New DataSet 'DataSet is Collection of DataTables
			Dim dt As DataTable = New DataTable 'Use DataTable instead of DataSet
			' The product is Short arithmetic outside the Try, so a page times size above 32767
			' throws instead of returning Nothing.
			Dim StartRow As Short = pCurrentPage * pPageSize

			Try

				ds.EnforceConstraints = False
				If GetAllRows Then
					da.Fill(ds, 0, maxRecords, "WS") 'Load DS with selected number of records (Page)
					dt = ds.Tables("WS")
				Else
					da.Fill(ds, StartRow, pPageSize, "WS") 'Load DS with selected number of records (Page)
					dt = ds.Tables("WS")
				End If

				Return dt

			Catch ex As Exception

				Return Nothing

			Finally

				dt.Dispose()
				ds.Dispose()
				da.Dispose()

			End Try

		End Function

		''' <summary>
		''' Stores Status and the calling page on the instance, then sends the request to the
		''' matching list builder. Any table name not listed here returns Nothing.
		''' </summary>
		Public Function GetDataTable(ByVal TableName As DORVEDOR_TableName, ByVal Status As DORVEDOR_Status, Optional ByVal pCallingPage As DORVEDOR_CallingPage = DORVEDOR_CallingPage.TimeCardPage) As DataTable
			_Status = Status
			_CallingPage = CInt(pCallingPage)
			If TableName = DORVEDOR_TableName.Activities Then
				Return GetActivities()
			ElseIf TableName = DORVEDOR_TableName.Employees Then
				' The _CallingPage text converts back to the enum here, giving the value just
				' passed in.
				Return GetEmpVenData("E", _CallingPage)
			ElseIf TableName = DORVEDOR_TableName.EmpVen Then
				Return GetEmpVenData("EV", _CallingPage)
			ElseIf TableName = DORVEDOR_TableName.Expenses Then
				Return GetExpenses()
			ElseIf TableName = DORVEDOR_TableName.Projects Then
				Return GetProjects()
			ElseIf TableName = DORVEDOR_TableName.Vendors Then
				Return GetEmpVenData("V", _CallingPage)
			Else
				Return Nothing
			End If

		End Function

	End Class
End Namespace
