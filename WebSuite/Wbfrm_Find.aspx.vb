' Search form that turns a table choice, up to five keyword rows and a match mode into a SELECT
' statement and a WHERE/ORDER BY clause, then hands both to the result page through session state.
' The list-box selection is mirrored into TextBox1, and that text drives both the field list
' filled by fp_FillCombo and the query built by fp_FindValues. Each checked row becomes one
' parenthesized condition, either on the single field chosen in ddl_values or, with the all-fields
' option, an OR across the table's columns from ff_FilterAll. Under the SQL data provider,
' single-field conditions go through ff_MakeSQLCompatible, which reads column types from an empty
' probe query so Decimal columns can be compared as text or as numbers. Keywords have their quotes
' doubled by ff_SqlText before they go into any literal.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.Security

Public Partial Class Wbfrm_Find
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Unspaced table name taken from the selection, e.g. "TimeEntry" for "Time Entry". Like every
    ''' field here, it starts empty on each request, because a new page instance serves each one.
    ''' </summary>
    Dim fs_Table As String = String.Empty

    ''' <summary>
    ''' Schema-only table filled by the probe queries in ff_FilterAll and ff_MakeSQLCompatible. Each
    ''' call replaces it, so it holds only the last probe's columns.
    ''' </summary>
    Dim dtCmbFields As DataTable
    ''' <summary>
    ''' Display name of the selected table, set from TextBox1 when the selection changes and again
    ''' in fp_FindValues.
    ''' </summary>
    Dim getTable As String = String.Empty
    ''' <summary>
    ''' fp_FillCombo and both filter functions declare locals named lArrayCombo and dAdapter, so
    ''' these fields are not the ones they fill.
    ''' </summary>
    Dim dAdapter As OleDbDataAdapter
    Dim lArrayCombo() As String

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' On the first request it wires client script, fills the field list and sizes the controls. On
    ''' every request, postbacks included, it then copies the list-box selection into TextBox1,
    ''' which requires lb_DataTables to have a selected item.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then

            fp_ControlAttributes()
            ' This runs before the selection is copied into TextBox1, so it uses whatever text
            ' TextBox1 starts with. Text that matches none of the six cases leaves ddl_values
            ' unbound.
            fp_FillCombo(TextBox1.Text)
            fp_ControlStyles()

        End If
        TextBox1.Text = lb_DataTables.SelectedItem.Text
    End Sub

    ''' <summary>
    ''' Runs after Page_Load on the postback, so TextBox1 already holds the new selection. It
    ''' rebinds ddl_values to the new table's column names.
    ''' </summary>
    Private Sub lb_datatables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_DataTables.SelectedIndexChanged
        TextBox1.Text = lb_DataTables.SelectedItem.Text
        getTable = TextBox1.Text
        fp_FillCombo(getTable)
    End Sub

    ''' <summary>
    ''' Maps a display name to its table name in fs_Table and binds ddl_values to that table's
    ''' column names, which fp_FindValues later reads back as the field to search. Names are matched
    ''' exactly. Any other text leaves fs_Table equal to the input and the drop-down as it was.
    ''' </summary>
    Private Sub fp_FillCombo(ByVal getTable As String)
        Dim lArrayCombo() As String
        fs_Table = getTable
        Select Case getTable
            Case "Activity"
                fs_Table = "Activity"
                lArrayCombo = New String() {"ActivityID", _
                                                "ActivityDescription", _
                                                "AC_CostRate", _
                                                "AC_BillRate"}
                ' Binding a String array makes each name both the text and the value of an item.
                ' fp_FindValues uses SelectedItem.Text directly as a column name, so these entries
                ' must be real column names.
                ddl_values.DataSource = lArrayCombo
                ddl_values.DataBind()
            Case "Expense"
                fs_Table = "Expense"
                lArrayCombo = New String() {"ExpID", _
                                                "ExpDescription", _
                                                "ExpCost", _
                                                "ExpMarkup"}
                ddl_values.DataSource = lArrayCombo
                ddl_values.DataBind()
            Case "Client"
                fs_Table = "Client"
                lArrayCombo = New String() {"ClientID", _
                                                "ClientCompany", _
                                                "ClientFName", _
                                                "ClientLName", _
                                                "ClientMainPhone", _
                                                "ClientMainFax", _
                                                "ClientEmail", _
                                                "ClientStreet", _
                                                "ClientCity", _
                                                "ClientZip"}
                ddl_values.DataSource = lArrayCombo
                ddl_values.DataBind()
            Case "Project"
                fs_Table = "Project"
                lArrayCombo = New String() {"ProjectID", _
                                                "ProjectName", _
                                                "ProjectStreet", _
                                                "ProjectCity", _
                                                "ProjectState", _
                                                "ProjectZip", _
                                                "ClientID", _
                                                "EmployeeID", _
                                                "FSID", _
                                                "ProjectConAmt"}
                ddl_values.DataSource = lArrayCombo
                ddl_values.DataBind()
            ' The display name has a space but the table name does not. Both filter helpers switch
            ' on the unspaced form held in fs_Table.
            Case "Time Entry"
                fs_Table = "TimeEntry"
                lArrayCombo = New String() {"TEDate", _
                                                "EmployeeID", _
                                                "ProjectID", _
                                                "ActivityID", _
                                                "TEHours", _
                                                "aHours", _
                                                "TECostRate", _
                                                "TEBillRate", _
                                                "TEDescription", _
                                                "ProjectName"}
                ddl_values.DataSource = lArrayCombo
                ddl_values.DataBind()
            Case "Expense Log"
                fs_Table = "ExpenseLog"
                lArrayCombo = New String() {"ELDate", _
                                                "ExpID", _
                                                "EmployeeID", _
                                                "ProjectID", _
                                                "ELUnits", _
                                                "ELChgAmt", _
                                                "ELCost", _
                                                "ELDescription"}
                ddl_values.DataSource = lArrayCombo
                ddl_values.DataBind()
        End Select
    End Sub

    ''' <summary>
    ''' Builds the SELECT for the table named in TextBox1 and a criteria string from the five
    ''' keyword rows, then stores both in session and redirects. Rows are handled in order from 1 to
    ''' 5. The first checked row opens the clause with " WHERE ", and each later checked row is
    ''' joined by AND or OR. The per-user restriction and the ORDER BY are appended last, after all
    ''' row conditions.
    ''' </summary>
    Private Sub fp_FindValues()
        Dim ls_FieldText1 As String = String.Empty
        Dim ls_CriteriaText As String = String.Empty
        Dim ls_CriteriaText1 As String = String.Empty
        Dim ls_Table As String = String.Empty
        Dim ls_Additional As String = String.Empty
        Dim ls_TEAdditional As String = String.Empty
        ' to trim [ (From ProjectID, TE,etc...) so that it won't error 
        txt_keyword1.Text = txt_keyword1.Text.Replace("[", "")
        txt_keyword2.Text = txt_keyword2.Text.Replace("[", "")
        txt_keyword3.Text = txt_keyword3.Text.Replace("[", "")
        txt_keyword4.Text = txt_keyword4.Text.Replace("[", "")
        txt_keyword5.Text = txt_keyword5.Text.Replace("[", "")
        ' Page fields are empty again on this request, so the table is read once more from
        ' TextBox1, which Page_Load has just set from the list box.
        getTable = TextBox1.Text
        fs_Table = getTable
        ' Aliases here rename only the result columns. Criteria use the raw column names from
        ' ddl_values or from the probe queries.
        Select Case getTable
            Case "Activity"
                fs_Table = "Activity"
                ls_FieldText1 = "SELECT ActivityID as ID, ActivityDescription as Description, AC_CostRate as CR,"
                ls_FieldText1 = ls_FieldText1 & "AC_BillRate as BR FROM Activity"
                ' ORDER BY has to come after any per-user restriction, which is why it is kept
                ' apart and appended at the very end.
                ls_Additional = " ORDER BY ActivityID"

            Case "Expense"
                fs_Table = "Expense"
                ls_FieldText1 = "SELECT ExpID, ExpDescription as Description, "
                ls_FieldText1 = ls_FieldText1 & "ExpMarkup FROM Expense"
                ls_Additional = " ORDER BY ExpID"
            Case "Client"
                fs_Table = "Client"
                ls_FieldText1 = "SELECT ClientID as ID, ClientCompany as Company, ClientFName as First_Name, ClientLName as Last_Name, "
                ls_FieldText1 = ls_FieldText1 & "ClientMainPhone as Phone, ClientMainFax as Fax, ClientEmail as Email, "
                ls_FieldText1 = ls_FieldText1 & "ClientStreet as Street,ClientCity as City,"
                ls_FieldText1 = ls_FieldText1 & "ClientZip as Zip FROM Client"
                ls_Additional = " ORDER BY ClientID"
            Case "Project"
                fs_Table = "Project"
                ls_FieldText1 = "SELECT ProjectID as ID, ProjectName as Name, ProjectStreet as Street, ProjectCity as City, "
                ls_FieldText1 = ls_FieldText1 & "ProjectState as State, ProjectZip as Zip, ClientID, EmployeeID, "
                ls_FieldText1 = ls_FieldText1 & "FSID, ProjectConAmt as Contract_Amt "
                ls_FieldText1 = ls_FieldText1 & "FROM Project "

                ls_Additional = " ORDER BY ProjectID"

            Case "Time Entry"
                fs_Table = "TimeEntry"
                ls_FieldText1 = "SELECT TEDate, EmployeeID, ProjectID,"
                ls_FieldText1 = ls_FieldText1 & "ActivityID,TEHours as BHrs,aHours as AHrs, "
                ' The session flag changes only the SELECT list, adding or omitting the bill rate
                ' column. It does not change which rows match.
                If Session("gi_TEShowBill_CostRates") = False Then
                    ls_FieldText1 = ls_FieldText1 & "TEDescription as Description, ProjectName FROM TimeEntry "

                Else
                    ls_FieldText1 = ls_FieldText1 & "TEBillRate as Bill_Rate,TEDescription as Description, ProjectName FROM TimeEntry "

                End If
                ls_Additional = " ORDER BY TEDate"
                ' With security on and the own-entries flag False, rows are limited to the user's
                ' EmployeeID. The text starts with AND because it follows the row conditions. The
                ' wrap step before the redirect puts parentheses around the rows so that OR joins
                ' among them cannot bypass the restriction.
                If (Session("gb_SecurityOn") = True AndAlso Session("giTERUDNUrTEs") = False) Then
                    ls_TEAdditional = " AND (EmployeeID = '" & Session("gs_UserID") & "') "
                End If
            Case "Expense Log"
                fs_Table = "ExpenseLog"
                ls_FieldText1 = "SELECT ELDate, ExpID, EmployeeID, ProjectID, ELUnits, "
                ls_FieldText1 = ls_FieldText1 & "ELChgAmt as Charge_Amt,ELDescription as Description FROM ExpenseLog"
                ls_Additional = " ORDER BY ELDate"
                ' restricted access to only Employees except Read-All data 
                If (Session("gb_SecurityOn") = True AndAlso Session("giELReadAllEmpData") = False) Then
                    ' Same restriction as for time entries, keyed on the Expense Log read-all
                    ' flag.
                    ls_TEAdditional = " AND (EmployeeID = '" & Session("gs_UserID") & "') "
                End If
        End Select
        ' ls_Table carries the unspaced table name into ff_FilterAll and ff_MakeSQLCompatible.
        ls_Table = fs_Table
        ls_CriteriaText = ""
        ls_CriteriaText1 = ""

        ' Row 1 never adds a connector. If it is unchecked, the first checked later row opens the
        ' WHERE instead, and that row's AND/OR choice goes unused.
        If ckb_1.Checked Then
            If ls_CriteriaText = "" Then
                ls_CriteriaText = " WHERE "
            End If
            ls_CriteriaText1 = Trim(txt_keyword1.Text) & ""
            ' One all-fields option serves all five rows. When it is selected, the row's keyword
            ' is matched against every eligible column and the field in ddl_values is ignored. The
            ' keyword is trimmed on this path but not on the single-field path.
            If chk_optall.Items(0).Selected = True Then

                ls_CriteriaText1 = ff_FilterAll(ls_Table, Trim(txt_keyword1.Text), Trim(cmbMatch1.SelectedItem.Text))
            Else
                ' The trailing space is intentional. ff_MakeSQLCompatible trims it before
                ' comparing against column captions, and on the other path it separates the name
                ' from the operator, which yields a double space such as "ClientCity  LIKE".
                ls_CriteriaText1 = Trim(ddl_values.SelectedItem.Text) & " "
                ' The provider value is upper-cased first, so "sql" in any case takes the typed
                ' path. Every other provider value uses plain text comparisons built inline.
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    ' Handles the type of the search fields 
                    Select Case cmbMatch1.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword1.Text, Trim(cmbMatch1.SelectedItem.Text))
                        Case "Whole Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword1.Text, Trim(cmbMatch1.SelectedItem.Text))
                        Case "Start of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword1.Text, Trim(cmbMatch1.SelectedItem.Text))
                    End Select
                Else
                    ' Worked example: field ClientCity, Start of Field and keyword O'Ha give
                    ' ClientCity  LIKE 'O''Ha%'. Any Part of Field would give LIKE '%O''Ha%', and
                    ' Whole Field an = comparison.
                    Select Case cmbMatch1.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '%" & ff_SqlText(txt_keyword1.Text) & "%'"

                        Case "Whole Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " = '" & ff_SqlText(txt_keyword1.Text) & "'"
                        Case "Start of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '" & ff_SqlText(txt_keyword1.Text) & "%'"
                    End Select
                End If
            End If
            ' Each row is parenthesized so that an OR set from ff_FilterAll stays one unit. For
            ' example, two checked rows joined by AND give " WHERE (A OR B) AND (C)".
            ls_CriteriaText = ls_CriteriaText & "(" & ls_CriteriaText1 & ")"
        End If
        ' The checkbox before a row decides how that row joins the rows above it: chk1 for row 2,
        ' chk2 for row 3, and so on. A selected first item means AND; otherwise the join is OR.
        If ckb_2.Checked Then
            If ls_CriteriaText = "" Then
                ls_CriteriaText = " WHERE "
            Else
                Select Case chk1.Items(0).Selected
                    Case True
                        ls_CriteriaText = ls_CriteriaText & " AND "
                    Case False
                        ls_CriteriaText = ls_CriteriaText & " OR "
                End Select
            End If
            If chk_optall.Items(0).Selected = True Then
                ls_CriteriaText1 = ff_FilterAll(ls_Table, Trim(txt_keyword2.Text), Trim(cmbMatch2.SelectedItem.Text))

            Else
                ls_CriteriaText1 = Trim(ddl_values.SelectedItem.Text) & " "
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    Select Case cmbMatch2.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword2.Text, Trim(cmbMatch2.SelectedItem.Text))
                        Case "Whole Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword2.Text, Trim(cmbMatch2.SelectedItem.Text))
                        Case "Start of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword2.Text, Trim(cmbMatch2.SelectedItem.Text))
                    End Select
                Else
                    Select Case cmbMatch2.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '%" & ff_SqlText(txt_keyword2.Text) & "%'"
                        Case "Whole Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " = '" & ff_SqlText(txt_keyword2.Text) & "'"
                        Case "Start of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '" & ff_SqlText(txt_keyword2.Text) & "%'"
                    End Select
                End If
            End If

            ls_CriteriaText = ls_CriteriaText & "(" & ls_CriteriaText1 & ")"
        End If

        ' Same steps as row 2, using txt_keyword3 and cmbMatch3, with chk2 choosing the connector.
        If ckb_3.Checked Then
            If ls_CriteriaText = "" Then
                ls_CriteriaText = " WHERE "
            Else
                Select Case chk2.Items(0).Selected
                    Case True
                        ls_CriteriaText = ls_CriteriaText & " AND "
                    Case False
                        ls_CriteriaText = ls_CriteriaText & " OR "
                End Select
            End If

            If chk_optall.Items(0).Selected = True Then
                ls_CriteriaText1 = ff_FilterAll(ls_Table, Trim(txt_keyword3.Text), Trim(cmbMatch3.SelectedItem.Text))
            Else
                ls_CriteriaText1 = Trim(ddl_values.SelectedItem.Text) & " "
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    Select Case cmbMatch3.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword3.Text, Trim(cmbMatch3.SelectedItem.Text))
                        Case "Whole Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword3.Text, Trim(cmbMatch3.SelectedItem.Text))
                        Case "Start of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword3.Text, Trim(cmbMatch3.SelectedItem.Text))
                    End Select
                Else
                    Select Case cmbMatch3.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '%" & ff_SqlText(txt_keyword3.Text) & "%'"
                        Case "Whole Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " = '" & ff_SqlText(txt_keyword3.Text) & "'"
                        Case "Start of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '" & ff_SqlText(txt_keyword3.Text) & "%'"
                    End Select
                End If
            End If

            ls_CriteriaText = ls_CriteriaText & "(" & ls_CriteriaText1 & ")"
        End If
        ' Same steps for row 4, with chk3 choosing the connector.
        If ckb_4.Checked Then
            If ls_CriteriaText = "" Then
                ls_CriteriaText = " WHERE "
            Else
                Select Case chk3.Items(0).Selected
                    Case True
                        ls_CriteriaText = ls_CriteriaText & " AND "
                    Case False
                        ls_CriteriaText = ls_CriteriaText & " OR "
                End Select
            End If
            If chk_optall.Items(0).Selected = True Then
                ls_CriteriaText1 = ff_FilterAll(ls_Table, Trim(txt_keyword4.Text), Trim(cmbMatch4.SelectedItem.Text))
            Else
                ls_CriteriaText1 = Trim(ddl_values.SelectedItem.Text) & " "
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    Select Case cmbMatch4.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword4.Text, Trim(cmbMatch4.SelectedItem.Text))
                        Case "Whole Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword4.Text, Trim(cmbMatch4.SelectedItem.Text))
                        Case "Start of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword4.Text, Trim(cmbMatch4.SelectedItem.Text))
                    End Select
                Else
                    Select Case cmbMatch4.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '%" & ff_SqlText(txt_keyword4.Text) & "%'"
                        Case "Whole Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " = '" & ff_SqlText(txt_keyword4.Text) & "'"
                        Case "Start of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '" & ff_SqlText(txt_keyword4.Text) & "%'"
                    End Select
                End If
            End If

            ls_CriteriaText = ls_CriteriaText & "(" & ls_CriteriaText1 & ")"
        End If
        ' Same steps for row 5, with chk4 choosing the connector.
        If ckb_5.Checked Then
            If ls_CriteriaText = "" Then
                ls_CriteriaText = " WHERE "
            Else
                Select Case chk4.Items(0).Selected
                    Case True
                        ls_CriteriaText = ls_CriteriaText & " AND "
                    Case False
                        ls_CriteriaText = ls_CriteriaText & " OR "
                End Select

            End If
            If chk_optall.Items(0).Selected = True Then
                ls_CriteriaText1 = ff_FilterAll(ls_Table, Trim(txt_keyword5.Text), Trim(cmbMatch5.SelectedItem.Text))
            Else

                ls_CriteriaText1 = Trim(ddl_values.SelectedItem.Text) & " "
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    Select Case cmbMatch5.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword5.Text, Trim(cmbMatch5.SelectedItem.Text))
                        Case "Whole Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword5.Text, Trim(cmbMatch5.SelectedItem.Text))
                        Case "Start of Field"
                            ls_CriteriaText1 = ff_MakeSQLCompatible(ls_Table, ls_CriteriaText1, txt_keyword5.Text, Trim(cmbMatch5.SelectedItem.Text))
                    End Select
                Else
                    Select Case cmbMatch5.SelectedItem.Text
                        Case "Any Part of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '%" & ff_SqlText(txt_keyword5.Text) & "%'"
                        Case "Whole Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " = '" & ff_SqlText(txt_keyword5.Text) & "'"
                        Case "Start of Field"
                            ls_CriteriaText1 = ls_CriteriaText1 & " LIKE '" & ff_SqlText(txt_keyword5.Text) & "%'"
                    End Select
                End If
            End If

            ls_CriteriaText = ls_CriteriaText & "(" & ls_CriteriaText1 & ")"
        End If


        ' With no checked row the criteria stay empty. The user gets a message and no redirect
        ' happens, so the per-user restriction is never sent without a WHERE.
        If ls_CriteriaText = "" Then
            lblStatus1.Text = "Please select filters to search the data."
        Else
            If ls_TEAdditional <> "" Then
                ' Worked example: " WHERE (A) OR (B)" becomes " WHERE ((A) OR (B))", and the next
                ' step adds " AND (EmployeeID = 'E7') ORDER BY TEDate". Substring skips the seven
                ' characters of " WHERE ", which every non-empty criteria string starts with.
                ls_CriteriaText = " WHERE (" & ls_CriteriaText.Substring(" WHERE ".Length) & ")"
            End If
            ls_CriteriaText = ls_CriteriaText & ls_TEAdditional & ls_Additional
            ' The SELECT and the criteria go into session separately. ls_FieldText1 ends with the
            ' FROM clause, so the criteria text fits directly after it.
            Session("sSQl") = ls_FieldText1
            Session("ls_criteria") = ls_CriteriaText
            ' Redirect ends the current response, so nothing after it runs in this request.
            Response.Redirect("Wbfrm_result.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Returns an OR-joined condition that tests ValToFind against every eligible column of
    ''' tablewanted, which must be the unspaced table name. It learns the columns and their .NET
    ''' types by filling a DataTable from a query whose WHERE 1=2 returns no rows. Project and
    ''' Client keep only text and date columns. Under the SQL provider, Decimal columns of the other
    ''' four tables are matched as text through CONVERT. An unknown table name leaves the probe
    ''' query empty.
    ''' </summary>
    Private Function ff_FilterAll(ByVal tablewanted As String, ByVal ValToFind As String, ByVal matchtype As String) As String

        Dim FieldValue As String = String.Empty
        Dim FieldText As String = String.Empty
        Dim FieldSelect As String = String.Empty
        Dim RetStr As String = ""

        ' Quotes are doubled once here, so callers must pass the raw keyword. A keyword escaped
        ' beforehand would have its quotes doubled again.
        ValToFind = ff_SqlText(ValToFind)

        Select Case tablewanted
            Case "Activity"
                FieldSelect = "SELECT ActivityID, ActivityDescription, "
                FieldSelect = FieldSelect & "AC_BillRate FROM Activity WHERE 1=2;"

            Case "Expense"
                FieldSelect = "SELECT ExpID, ExpDescription, "
                FieldSelect = FieldSelect & "ExpMarkup FROM Expense WHERE 1=2;"

            Case "Client"
                FieldSelect = "SELECT ClientID, ClientCompany, ClientFName, ClientLName, "
                FieldSelect = FieldSelect & "ClientMainPhone, ClientMainFax, ClientEmail, "
                FieldSelect = FieldSelect & "ClientStreet,ClientCity,"
                FieldSelect = FieldSelect & "ClientZip FROM Client WHERE 1=2;"
            Case "ExpenseLog"
                FieldSelect = "SELECT ELDate, ExpID, EmployeeID, ProjectID, ELUnits, "
                FieldSelect = FieldSelect & "ELChgAmt,ELDescription FROM ExpenseLog WHERE 1=2;"

            Case "Project"
                FieldSelect = "SELECT Project.ProjectID, Project.ProjectName, Project.ProjectStreet, Project.ProjectCity, "
                FieldSelect = FieldSelect & "Project.ProjectState, Project.ProjectZip, Project.ClientID, Project.EmployeeID, "
                FieldSelect = FieldSelect & "Project.FSID, Project.ProjectConAmt FROM Project WHERE 1=2;"

            Case "TimeEntry"
                FieldSelect = "SELECT TimeEntry.TEDate, TimeEntry.EmployeeID, TimeEntry.ProjectID, TimeEntry.ActivityID,TimeEntry.TEHours, "
                FieldSelect = FieldSelect & "TimeEntry.aHours, TimeEntry.TECostRate,TimeEntry.TEBillRate, TimeEntry.TEDescription, TimeEntry.ProjectName "
                FieldSelect = FieldSelect & "FROM TimeEntry WHERE 1=2; "
        End Select

        ' The adapter uses the connection stored in session under cnGlobal. Fill opens it if it is
        ' closed and closes it again afterwards. The probe returns only the column schema.
        Dim dAdapter As New OleDbDataAdapter(FieldSelect, CType(Session("cnGlobal"), OleDbConnection))
        dtCmbFields = Nothing
        dtCmbFields = New DataTable("Fields")
        dAdapter.Fill(dtCmbFields)
        Dim cnt As Integer = dtCmbFields.Columns.Count
        FieldValue = ""
        For j As Integer = 0 To cnt - 1
            Dim coltype As Type
            ' For Project and Client, only String and DateTime columns are searched, plus TimeSpan
            ' under the SQL provider. Columns of any other type are skipped.
            If UCase(tablewanted) = "PROJECT" Or UCase(tablewanted) = "CLIENT" Then

                coltype = dtCmbFields.Columns(j).DataType
                ' gs_DataProvider must be present in session. CStr of a missing value gives
                ' Nothing, and ToUpper would then throw.
                Dim currentValue As String = CStr(Session("gs_DataProvider")).ToUpper

                Select Case currentValue

                    Case "SQL"

                        If coltype IsNot Type.GetType("System.TimeSpan") And _
                            coltype IsNot Type.GetType("System.String") And _
                        coltype IsNot Type.GetType("System.DateTime") Then
                            ' The skip happens before any OR is added, so excluded columns leave
                            ' no stray connector.
                            Continue For

                        End If
                    Case Else
                        If coltype IsNot Type.GetType("System.DateTime") And _
                             coltype IsNot Type.GetType("System.String") Then
                            Continue For

                        End If
                End Select

            End If

            ' Under the SQL provider, Decimal columns of TimeEntry, ExpenseLog, Activity and
            ' Expense are cast to text so that LIKE patterns can match their digits. These columns
            ' then bypass the plain path below through Continue For.
            Select Case CStr(Session("gs_DataProvider")).ToUpper
                Case "SQL"
                    If UCase(tablewanted) = "TIMEENTRY" Or UCase(tablewanted) = "EXPENSELOG" _
                        Or UCase(tablewanted) = "ACTIVITY" _
                        Or UCase(tablewanted) = "EXPENSE" Then
                        coltype = dtCmbFields.Columns(j).DataType
                        If coltype Is Type.GetType("System.Decimal") Then
                            If Not FieldValue = "" Then

                                FieldValue = FieldValue & " OR "
                            End If


                            FieldText = dtCmbFields.Columns(j).Caption

                            ' Example: AC_BillRate with Start of Field and keyword 12 gives
                            ' CONVERT(char(20),[AC_BillRate]) LIKE '12%'.
                            FieldText = "CONVERT(char(20),[" & Trim(FieldText) & "])"
                            Select Case matchtype
                                Case "Any Part of Field"
                                    FieldText = FieldText & " LIKE '%" & ValToFind & "%'"
                                Case "Whole Field"
                                    FieldText = FieldText & " = '" & ValToFind & "'"
                                Case "Start of Field"
                                    FieldText = FieldText & " LIKE '" & ValToFind & "%'"
                            End Select

                            FieldValue = FieldValue & FieldText
                            ' The length is checked after each addition, so the result can pass
                            ' 1149 characters by one condition. Any remaining columns are dropped
                            ' without notice.
                            If Len(FieldValue) > 1149 Then
                                Exit For
                            End If
                            Continue For
                        End If
                    End If
                Case Else
            End Select
            ' Plain path for every other kept column: the bare column name is followed by a LIKE
            ' pattern.
            If Not FieldValue = "" Then

                FieldValue = FieldValue & " OR "
            End If


            FieldText = dtCmbFields.Columns(j).Caption


            FieldText = Trim(FieldText) & " "

            Select Case matchtype
                Case "Any Part of Field"

                    FieldText = FieldText & " LIKE '%" & ValToFind & "%'"
                Case "Whole Field"
                    ' Whole Field here uses LIKE without added wildcards rather than =, so a % or
                    ' _ typed in the keyword still acts as a wildcard.
                    FieldText = FieldText & " LIKE '" & ValToFind & "'"
                Case "Start of Field"

                    FieldText = FieldText & " LIKE '" & ValToFind & "%'"

            End Select

            FieldValue = FieldValue & FieldText


            If Len(FieldValue) > 1149 Then
                Exit For
            End If

        Next j


        RetStr = FieldValue

        Return RetStr

    End Function

    ''' <summary>
    ''' Builds the condition for the single column picked in ddl_values; fp_FindValues calls it only
    ''' under the SQL provider. It probes the schema the same way as ff_FilterAll, then handles only
    ''' the column whose caption matches FieldName. For Decimal columns of TimeEntry, ExpenseLog,
    ''' Activity and Expense, Whole Field compares numerically when the keyword parses and uses text
    ''' through CONVERT otherwise. A column that is missing, or skipped by the Project/Client type
    ''' filter, yields an empty string.
    ''' </summary>
    Private Function ff_MakeSQLCompatible(ByVal tablewanted As String, ByVal FieldName As String, ByVal ValToFind As String, ByVal matchtype As String) As String

        Dim FieldValue As String = String.Empty
        Dim FieldText As String = String.Empty
        Dim coltype As Type = Nothing
        Dim FieldSelect As String = String.Empty
        Dim RetStr As String = ""

        ValToFind = ff_SqlText(ValToFind)

        ' Each probe must list every column fp_FillCombo offers for that table. Otherwise a chosen
        ' field finds no matching caption and the result is empty.
        Select Case tablewanted
            Case "Activity"
                FieldSelect = "SELECT ActivityID, ActivityDescription, AC_CostRate, "
                FieldSelect = FieldSelect & "AC_BillRate FROM Activity WHERE 1=2;"

            Case "Expense"
                FieldSelect = "SELECT ExpID, ExpDescription, ExpCost, "
                FieldSelect = FieldSelect & "ExpMarkup FROM Expense WHERE 1=2;"
            Case "Client"
                FieldSelect = "SELECT ClientID, ClientCompany, ClientFName, ClientLName, "
                FieldSelect = FieldSelect & "ClientMainPhone, ClientMainFax, ClientEmail, "
                FieldSelect = FieldSelect & "ClientStreet,ClientCity,"
                FieldSelect = FieldSelect & "ClientZip FROM Client WHERE 1=2;"
            Case "ExpenseLog"
                FieldSelect = "SELECT ELDate, ExpID, EmployeeID, ProjectID, ELUnits, "
                FieldSelect = FieldSelect & "ELChgAmt,ELCost,ELDescription FROM ExpenseLog WHERE 1=2;"
            Case "Project"
                FieldSelect = "SELECT Project.ProjectID, Project.ProjectName, Project.ProjectStreet, Project.ProjectCity, "
                FieldSelect = FieldSelect & "Project.ProjectState, Project.ProjectZip, Project.ClientID, Project.EmployeeID, "
                FieldSelect = FieldSelect & "Project.FSID, Project.ProjectConAmt FROM Project WHERE 1=2;"

            Case "TimeEntry"
                FieldSelect = "SELECT TimeEntry.TEDate, TimeEntry.EmployeeID, TimeEntry.ProjectID, TimeEntry.ActivityID,TimeEntry.TEHours, "
                FieldSelect = FieldSelect & "TimeEntry.aHours, TimeEntry.TECostRate,TimeEntry.TEBillRate, TimeEntry.TEDescription, TimeEntry.ProjectName "
                FieldSelect = FieldSelect & "FROM TimeEntry WHERE 1=2; "
        End Select

        Dim dAdapter As New OleDbDataAdapter(FieldSelect, CType(Session("cnGlobal"), OleDbConnection))
        dtCmbFields = Nothing
        dtCmbFields = New DataTable("Fields")
        dAdapter.Fill(dtCmbFields)
        Dim cnt As Integer = dtCmbFields.Columns.Count
        FieldValue = ""
        Dim sValToFind, sMatchType As String
        sValToFind = String.Empty
        sMatchType = String.Empty

        For j As Integer = 0 To cnt - 1
            ' FieldName arrives with a trailing space from the caller, hence the Trim. Fill leaves
            ' each caption equal to its column name, and column names are unique within a
            ' DataTable, so at most one column passes this test.
            If UCase(dtCmbFields.Columns(j).Caption) = Trim(UCase(FieldName)) Then
                ' Same type filter as in ff_FilterAll. A picked Project or Client column of
                ' another type is skipped, which leaves the result empty.
                If UCase(tablewanted) = "PROJECT" Or UCase(tablewanted) = "CLIENT" Then

                    coltype = dtCmbFields.Columns(j).DataType
                    Dim currentValue As String = CStr(Session("gs_DataProvider")).ToUpper

                    Select Case currentValue
                        Case "SQL"

                            If coltype IsNot Type.GetType("System.TimeSpan") And _
                                coltype IsNot Type.GetType("System.String") And _
                            coltype IsNot Type.GetType("System.DateTime") Then
                                Continue For
                            End If
                        Case Else
                            If coltype IsNot Type.GetType("System.DateTime") And _
                                coltype IsNot Type.GetType("System.String") Then
                                Continue For

                            End If
                    End Select

                End If

                Select Case CStr(Session("gs_DataProvider")).ToUpper
                    Case "SQL"
                        If UCase(tablewanted) = "TIMEENTRY" Or UCase(tablewanted) = "EXPENSELOG" _
                            Or UCase(tablewanted) = "ACTIVITY" _
                            Or UCase(tablewanted) = "EXPENSE" Then
                            coltype = dtCmbFields.Columns(j).DataType
                            If coltype Is Type.GetType("System.Decimal") Then
                                If Not FieldValue = "" Then

                                    FieldValue = FieldValue & " OR "
                                End If
                                FieldText = dtCmbFields.Columns(j).Caption
                                Select Case matchtype
                                    Case "Any Part of Field"
                                        FieldText = "CONVERT(char(20),[" & Trim(FieldText) & "])"
                                        FieldText = FieldText & " LIKE '%" & ValToFind & "%'"
                                    Case "Whole Field"
                                        ' Numeric comparison needs a plain invariant-culture
                                        ' decimal. For example, "12.50" gives AC_BillRate = 12.50,
                                        ' while "12,50" or "$12" fail to parse and fall back to
                                        ' CONVERT(char(20),[AC_BillRate]) = '12,50'.
                                        If coltype Is Type.GetType("System.Decimal") AndAlso Decimal.TryParse(ValToFind, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture, Nothing) Then
                                            FieldText = FieldText & " = " & ValToFind & ""
                                        Else
                                            FieldText = "CONVERT(char(20),[" & Trim(FieldText) & "])"
                                            FieldText = FieldText & " = '" & ValToFind & "'"
                                        End If
                                    Case "Start of Field"
                                        FieldText = "CONVERT(char(20),[" & Trim(FieldText) & "])"
                                        FieldText = FieldText & " LIKE '" & ValToFind & "%'"
                                End Select


                                FieldValue = FieldValue & FieldText
                                If Len(FieldValue) > 1149 Then
                                    Exit For
                                End If
                                Continue For
                            End If
                        End If
                    Case Else
                End Select
                If Not FieldValue = "" Then

                    FieldValue = FieldValue & " OR "
                End If
                FieldText = dtCmbFields.Columns(j).Caption

                FieldText = Trim(FieldText) & " "

                Select Case matchtype
                    Case "Any Part of Field"
                        FieldText = FieldText & " LIKE '%" & ValToFind & "%'"
                    Case "Whole Field"
                        ' The value goes in unquoted only when coltype is Decimal and IsNumeric
                        ' accepts the keyword. Anything else is compared as a quoted literal, e.g.
                        ' ClientZip  = '02134'.
                        If coltype Is Type.GetType("System.Decimal") AndAlso IsNumeric(ValToFind) Then
                            FieldText = FieldText & " = " & ValToFind & ""
                        Else
                            FieldText = FieldText & " = '" & ValToFind & "'"
                        End If

                    Case "Start of Field"

                        FieldText = FieldText & " LIKE '" & ValToFind & "%'"

                End Select

                FieldValue = FieldValue & FieldText


                ' Same length cap as in ff_FilterAll. With at most one matching column it only
                ' matters for very long keywords.
                If Len(FieldValue) > 1149 Then
                    Exit For
                End If
            End If
        Next j


        RetStr = FieldValue

        Return RetStr

    End Function

    ' Doubles single quotes so that a keyword stays a text literal in the criteria
    Private Function ff_SqlText(ByVal value As String) As String
        ' Concatenating with "" turns a Nothing argument into an empty string before Replace. For
        ' example, O'Neil becomes O''Neil.
        Return (value & "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' The text button and the image button cmdClear2 run the same reset.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        fp_clearValues()

    End Sub

    ''' <summary>
    ''' cmdSearch and the image button cmdFind both run the same search.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        fp_FindValues()
    End Sub
    ''' <summary>
    ''' Resets only the five keyword rows: their text, match type and row checkbox. The table
    ''' choice, field drop-down, all-fields option and AND/OR checkboxes keep their state.
    ''' </summary>
    Private Sub fp_clearValues()
        txt_keyword1.Text = ""
        txt_keyword2.Text = ""
        txt_keyword3.Text = ""
        txt_keyword4.Text = ""
        txt_keyword5.Text = ""


        cmbMatch1.ClearSelection()

        cmbMatch2.ClearSelection()

        cmbMatch3.ClearSelection()

        cmbMatch4.ClearSelection()

        cmbMatch5.ClearSelection()
        ckb_1.Checked = False
        ckb_2.Checked = False
        ckb_3.Checked = False
        ckb_4.Checked = False
        ckb_5.Checked = False

    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdFind.Click
        fp_FindValues()
    End Sub


    Private Sub cmdClear2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClear2.Click
        fp_clearValues()
    End Sub
    ''' <summary>
    ''' Attaches client-side handlers by function name, so those functions must exist in the page's
    ''' client script. It is called only on the first request, because WebControl attributes are
    ''' kept in view state across postbacks.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        cmdHelp.Attributes.Add("href", "javascript:DisplayHelp('find.htm',true)")
        cmdClose.Attributes.Add("onclick", "javascript:CloseMe()")
        txt_keyword1.Attributes.Add("onblur", "javascript:CheckMe()")
        txt_keyword2.Attributes.Add("onblur", "javascript:CheckMe()")
        txt_keyword3.Attributes.Add("onblur", "javascript:CheckMe()")
        txt_keyword4.Attributes.Add("onblur", "javascript:CheckMe()")
        txt_keyword5.Attributes.Add("onblur", "javascript:CheckMe()")
        ddl_values.Attributes.Add("onchange", "javascript:CheckMe_ddl()")
        cmdClear2.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesbutton2007/clearglow.gif')")
        cmdClear2.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesbutton2007/clear.gif')")
        cmdFind.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesbutton2007/findglow.gif')")
        cmdFind.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesbutton2007/Find.gif')")

    End Sub
    ''' <summary>
    ''' Fixed pixel widths, set on the first request only. Control styles are kept in view state, so
    ''' postbacks keep the same widths.
    ''' </summary>
    Private Sub fp_ControlStyles()
        lb_DataTables.Style.Add("width", "144px")
        txt_keyword1.Style.Add("width", "175px")
        txt_keyword2.Style.Add("width", "148px")
        txt_keyword3.Style.Add("width", "148px")
        txt_keyword4.Style.Add("width", "148px")
        txt_keyword5.Style.Add("width", "148px")
        cmbMatch1.Style.Add("width", "142px")
        cmbMatch2.Style.Add("width", "142px")
        cmbMatch3.Style.Add("width", "142px")
        cmbMatch4.Style.Add("width", "142px")
        cmbMatch5.Style.Add("width", "142px")
        ddl_values.Style.Add("width", "142px")

    End Sub
End Class
