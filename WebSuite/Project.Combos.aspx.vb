Imports System.Web.UI.WebControls 'Label 'TextBox 'Button 'DropDownList
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.Data.OleDb
Imports System.Text.RegularExpressions  '### 5/21/07

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets the billing flag of the current project's time entries, using -1 for billable and 0 for
    ''' not billable. Passing True marks unbilled entries as billable only when their activity is
    ''' itself billable. Passing False clears every billable entry of the project whatever its
    ''' activity. Exceptions are caught and ignored, so the caller carries on whether or not any row
    ''' changed.
    ''' </summary>
    Private Sub fp_MarkTEasBillable(ByVal blnBillable As Boolean)

        Dim lsSQL As String = String.Empty

        ' blnBillable is a Boolean, so one of the two branches always runs and lsSQL is never left
        ' empty when the command is built.
        If blnBillable Then
            lsSQL = "UPDATE TimeEntry SET TEBill = -1 WHERE ((ProjectID = ?"
            lsSQL &= ") AND (TEBill = 0)  AND (ActivityID IN (SELECT ActivityID FROM "
            lsSQL &= "Activity WHERE ActivityBillable = -1)));"
        ElseIf blnBillable = False Then
            lsSQL = "UPDATE TimeEntry SET TEBill = 0 WHERE ((ProjectID = ?"
            lsSQL &= ") AND (TEBill = -1));"
        End If

        Try
            ' Runs on the connection kept in Session("cnGlobal"). OleDb binds "?" placeholders by
            ' position, not by name, so parameters must be added in the order the placeholders
            ' appear.
            Dim sltTimeEntry As New OleDbCommand(lsSQL, Session("cnGlobal"))
            sltTimeEntry.Parameters.AddWithValue("?", Convert.ToString(Session("ProjectID")))
            sltTimeEntry.ExecuteNonQuery()
            ' Dispose is reached only when the update succeeds.
            sltTimeEntry.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Moves the current project to the client typed in txtClientAjax by updating three tables in
    ''' turn: the project's transactions, the Project row, and the payments linked to those
    ''' transactions. All three statements share one Try, so a failure stops the later updates while
    ''' the earlier ones stay applied.
    ''' </summary>
    Private Sub fp_UpdatedClientID()


        '2011.11.05
        Try


            'update Client ID for Transactions. 
            Dim lsTrans As String = "UPDATE TransactionTable SET TransactionTable.ClientID = ? "
            lsTrans &= "WHERE TransactionTable.ProjectID = ?;"

            Dim sql As New OleDbCommand(lsTrans, Session("cnGlobal"))
            sql.Parameters.AddWithValue("?", txtClientAjax.Text)
            sql.Parameters.AddWithValue("?", Convert.ToString(Session("ProjectID")))
            sql.ExecuteNonQuery()

            ' Sets both CliConID and ClientID to the same client text, which needs three
            ' positional values: client, client, then project.
            lsTrans = "UPDATE Project SET Project.CliConID = ?,Project.ClientID=? "
            lsTrans &= "WHERE Project.ProjectID = ?;"

            sql = New OleDbCommand(lsTrans, Session("cnGlobal"))
            sql.Parameters.AddWithValue("?", txtClientAjax.Text)
            sql.Parameters.AddWithValue("?", txtClientAjax.Text)
            sql.Parameters.AddWithValue("?", Convert.ToString(Session("ProjectID")))
            sql.ExecuteNonQuery()

            'Update client ID for payments. 
            lsTrans = "UPDATE Payment SET Payment.ClientID = ? "
            ' Payments are matched through the PayID values of this project's transactions, not by
            ' a project column on Payment.
            lsTrans &= "WHERE Payment.PayID IN "
            lsTrans &= "(SELECT TransactionTable.PayID FROM TransactionTable WHERE "
            lsTrans &= "TransactionTable.ProjectID = ?);"

            sql = New OleDbCommand(lsTrans, Session("cnGlobal"))
            sql.Parameters.AddWithValue("?", txtClientAjax.Text)
            sql.Parameters.AddWithValue("?", Convert.ToString(Session("ProjectID")))
            sql.ExecuteNonQuery()
        Catch ex As Exception

        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Builds lookup tables and stores them in Session: "ClientData", then "ManagerData" and
    ''' "ProjPhaseData". With FloodClientOnly set, only the client table is built. Each section has
    ''' its own Try, so a failure in one still lets the later ones run.
    ''' </summary>
    Private Sub fp_PopulateAjaxTable(Optional ByVal FloodClientOnly As Boolean = False)
        Dim lsSQL As String
        Dim lsUser As String
        Dim lsFilterClients As String

        Try
            ' SQL Server joins strings with + and wraps the name columns in coalesce so a null
            ' part does not blank the whole label. The other branch uses &, which in Access SQL
            ' treats Null as empty. Either way a client C01 with last name Smith and no first name
            ' yields "C01 || Smith ||  || ...".
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                lsSQL = "SELECT Client.ClientID, Client.ClientID + ' || ' + coalesce(ClientLName,'') + ' || ' + coalesce(ClientFName,'') + ' || ' +  coalesce(ClientCompany,'') + ' || ' + coalesce(EmployeeID,'') as ID FROM Client "
            Else
                lsSQL = "SELECT Client.ClientID, Client.ClientID & "" || ""  & ClientLName & "" || ""   & ClientFName & "" || ""  & ClientCompany & "" || ""  & EmployeeID  as ID  FROM Client "
            End If

            'start new SQL 5/5/06
            If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                ' Limits clients to those owning at least one project the user is linked to
                ' through EmployeeControl with ControlType 1. This applies only when employee
                ' control is not skipped, security is on and the user is not SUPERVISOR. DISTINCT
                ' keeps each client to one row even when several of its projects match.
                lsSQL &= "INNER JOIN (SELECT DISTINCT Project.CLIENTID FROM Project INNER JOIN "
                lsSQL &= "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                lsSQL &= "EmployeeControl.EmployeeID = '" & fp_SqlText(Session("gs_UserID")) & "') EC2 "
                lsSQL &= "ON Project.ProjectID = EC2.ControlID) EC "
                lsSQL &= "ON Client.ClientID = EC.ClientID "
            End If
            lsSQL &= " WHERE (Status = 'Active'  OR Status Is Null) "
            lsFilterClients = gf_GetSettings(Session("cnGlobal"), "CLIENT_FILTERS", "", True, UCase(Session("gs_UserID")))
            ' The stored setting is spliced verbatim into IN(...), so it must already be a
            ' comma-separated list of quoted IDs such as 'C01','C02'. The filter is applied only
            ' when chkFilters is checked and the setting is non-empty.
            If Me.chkFilters.Checked AndAlso lsFilterClients <> "" Then
                lsSQL &= "AND Client.ClientID IN(" & lsFilterClients & ") " 'client filter settings.
            End If

            lsSQL &= " ORDER BY Client.ClientID;"

            Dim dt As DataTable = gf_GetDataTable(Session("cnGlobal"), lsSQL, 0, 10, 1000, True)
            ' Inserts a blank row at index 0 so the client list starts with an empty choice.
            Dim newRow As DataRow = dt.NewRow
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)
            Session("ClientData") = dt

        Catch ex As Exception
        End Try

        ' Callers that only need client data stop here, and the employee and project tables
        ' already in Session stay as they are.
        If FloodClientOnly = True Then Exit Sub

        Try
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                lsSQL = "SELECT EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || '  + coalesce(EmpFName,'') + ' || ' + coalesce(EmpMI,'') + ' || ' +  coalesce(EmpTitle,'') as ID"
            Else
                lsSQL = "SELECT EmployeeID & "" || "" & EmpLName & "" || ""  & EmpFName & "" || "" & EmpMI & "" || "" &  EmpTitle as ID"
            End If
            lsSQL &= " FROM Employee WHERE (  (Status IS NULL OR Status='Active')) "
            lsUser = gf_GetSettings(Session("cnGlobal"), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
            ' Drops one trailing comma so the list can sit inside IN(...). For example, 'E1','E2',
            ' becomes 'E1','E2'.
            If lsUser.EndsWith(",") Then
                'there should be only one comma.
                lsUser = lsUser.Substring(0, lsUser.Length - 1)
            End If
            If Me.chkFilters.Checked AndAlso lsUser <> "" Then
                lsSQL &= "AND EmployeeID IN(" & lsUser & ") " 'client filter settings.
            End If
            lsSQL &= " ORDER BY EmployeeID;"

            Dim dt As DataTable = gf_GetDataTable(Session("CnGlobal"), lsSQL, 1, 100, Session("MaximumRecords"), True)
            Session("ManagerData") = dt
            dt.Dispose()
        Catch ex As Exception
        End Try

        Try
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ' Project labels use ";. " as their separator rather than the " || " used by the
                ' client and employee lists.
                lsSQL = "SELECT ProjectID + ';. ' + coalesce(ProjectName,'')  AS ID FROM Project "
            Else
                lsSQL = "SELECT ProjectID & "";. ""  & ProjectName  AS ID   FROM Project "
            End If

            ' Unlike the client join, this restriction depends only on the skip flag and applies
            ' to SUPERVISOR too.
            If Session("giProject_SkipEmployeeControl") = False Then
                lsSQL &= " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & fp_SqlText(Session("gs_UserID")) & "') EC "
                lsSQL &= " ON Project.ProjectID = EC.ControlID "
            End If
            ' Keeps top-level rows: projects with no parent, or rows not flagged as a phase.
            lsSQL &= " WHERE (ParentProjectID IS NULL OR ParentProjectID = '' OR ProjectIsPhase=0) "

            ' Without the read/update/delete-all right, a non-SUPERVISOR user sees only projects
            ' whose EmployeeID is their own.
            If Session("AllowReadUpdateDeleteAll_Proj") = False And UCase(Session("gs_UserID")) <> "SUPERVISOR" Then
                lsSQL &= " AND EmployeeID='" & fp_SqlText(Session("gs_UserID")) & "'"
            End If


            lsSQL &= "  ORDER BY ProjectID;"
            Dim dt As DataTable = gf_GetDataTable(Session("CnGlobal"), lsSQL, 1, 100, Session("MaximumRecords"), True)
            Session("ProjPhaseData") = dt
            dt.Dispose()


        Catch ex As Exception
        End Try




    End Sub

    ''' <summary>
    ''' Binds the payment-terms and currency-country dropdowns from their tables, each with a blank
    ''' first item. Both lists reuse dt and newRow. On failure the catch disposes whichever table dt
    ''' holds last.
    ''' </summary>
    Private Sub fp_TermCurrencyCombo()

        Dim SQL As String = String.Empty
        Dim dt As DataTable = Nothing
        Dim newRow As DataRow = Nothing

        Try
            '2011.09.07 This does not seem to be used!
            SQL = "SELECT Name FROM TermsTable;"
            ' The value and text fields are set before DataBind, so each item shows and submits
            ' the term name.
            ddProjectTerm.DataValueField = "Name"
            ddProjectTerm.DataTextField = "Name"
            dt = gf_GetDataTable(Session("CnGlobal"), SQL, 1, 10, Session("MaximumRecords"), True)

            newRow = dt.NewRow()
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)

            ddProjectTerm.DataSource = dt
            ddProjectTerm.DataBind()


            '2011.09.07: this does not appear to be used!
            SQL = "SELECT Country FROM CurrencyMultiplier;"
            ddProjectCurrency.DataValueField = "Country"
            ddProjectCurrency.DataTextField = "Country"

            dt = gf_GetDataTable(Session("CnGlobal"), SQL, 1, 10, Session("MaximumRecords"), True)

            newRow = dt.NewRow()
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)

            ddProjectCurrency.DataSource = dt
            ddProjectCurrency.DataBind()

            dt.Dispose()
            dt = Nothing
            newRow = Nothing
        Catch ex As Exception
            If dt IsNot Nothing Then dt.Dispose()
            dt = Nothing
            newRow = Nothing
        Finally
            SQL = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Fills the fee schedule, default fee schedule, expense fee schedule, budget, contact and
    ''' estimate dropdowns, each with a blank first item. Each list loads in its own Try, so one
    ''' failed query leaves the other lists to bind.
    ''' </summary>
    Private Sub fp_PopulateCombos()
        Dim SQL As String = "" 'SQL string for obtaining recordset


        Try
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                SQL = "SELECT FSID, FSID + ' || ' + coalesce(FSName,'')  as myText "
            Else
                SQL = "SELECT FSID, FSID & "" || ""  & FSName   as myText "
            End If
            SQL = SQL & " FROM FeeSchedule WHERE (status IS NULL OR status = 'Active') ORDER BY FSID;"

            Me.cmbFS2.DataTextField = Nothing 'Must make this explicit to work
            Dim dt As DataTable
            dt = gf_GetDataTable(Session("cnGlobal"), SQL, 0, 10, 1000, True)

            Dim newRow As DataRow = dt.NewRow
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)
            cmbFS2.DataSource = dt
            cmbFS2.DataBind()

        Catch ex As Exception
        End Try

        'now populate DFS AJAX table one time.
        Try
            dt = Nothing
            ' Reuses the fee schedule query still held in SQL, so cmbDFS2 gets the same list as
            ' cmbFS2 but from its own freshly fetched table.
            dt = gf_GetDataTable(Session("cnGlobal"), SQL, 0, 10, 1000, True)
            Dim newRow As DataRow = dt.NewRow
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)
            cmbDFS2.DataSource = dt
            cmbDFS2.DataBind()
        Catch ex As Exception
        End Try

        Try

            SQL = String.Empty

            If UCase(Session("gs_DataProvider")) = "SQL" Then
                SQL = "SELECT FSExpID, FSExpID + ' || ' + coalesce(FSName,'')  as myText "
            Else
                SQL = "SELECT FSExpID, FSExpID & "" || ""  & FSName   as myText "
            End If
            SQL = SQL & " FROM FeeScheduleExp WHERE (status IS NULL OR status = 'Active') ORDER BY FSExpID;"

            dt = Nothing
            dt = gf_GetDataTable(Session("cnGlobal"), SQL, 0, 10, 1000, True)
            Dim newRow As DataRow = dt.NewRow
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)
            cmbFSExp2.DataSource = dt
            cmbFSExp2.DataBind()

        Catch ex As Exception
        End Try


        Try

            SQL = String.Empty

            If UCase(Session("gs_DataProvider")) = "SQL" Then
                SQL = "SELECT BudgetID, BudgetID + ' || ' + coalesce(BudgetGroupDesc,'')  as myText "
            Else
                SQL = "SELECT BudgetID, BudgetID & "" || ""  & BudgetGroupDesc   as myText "
            End If
            ' IsEstimate = 0 keeps ordinary budgets here, while the estimate list further down
            ' takes IsEstimate = -1, so each budget lands in one list only.
            SQL = SQL & " FROM Budget WHERE IsEstimate = 0 AND (status IS NULL OR status = 'Active') ORDER BY BudgetID;"

            dt = Nothing
            dt = gf_GetDataTable(Session("cnGlobal"), SQL, 0, 10, 1000, True)
            Dim newRow As DataRow = dt.NewRow
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)
            cmbBudget.DataSource = dt
            cmbBudget.DataBind()

        Catch ex As Exception
        End Try

        Try
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                SQL = "SELECT CliConID, CliConID + ' || ' + coalesce(CliConLName,'') + ' || ' + coalesce(CliConFName,'') as myText "
            Else
                SQL = "SELECT CliConID, CliConID & "" || ""  & CliConLName & "" || ""  &  CliConFName as myText "
            End If
            ' Contacts are limited to the client in Session("pClientID"), with quotes doubled, so
            ' O'Neil is sent as O''Neil.
            SQL = SQL & " FROM ClientContact WHERE ClientID = '" & fp_SqlText(Session("pClientID")) & "' ORDER BY CliConID;"


            dt = Nothing
            dt = gf_GetDataTable(Session("cnGlobal"), SQL, 0, 10, 1000, True)
            Dim newRow As DataRow = dt.NewRow
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)
            cmbContact2.DataSource = dt
            cmbContact2.DataBind()

        Catch ex As Exception
        End Try


        'Get Budgeting codes for estimate.
        Try
            SQL = String.Empty

            If UCase(Session("gs_DataProvider")) = "SQL" Then
                SQL = "SELECT BudgetID, BudgetID + ' || ' + coalesce(BudgetGroupDesc,'')  as myText "
            Else
                SQL = "SELECT BudgetID, BudgetID & "" || ""  & BudgetGroupDesc   as myText "
            End If
            SQL = SQL & " FROM Budget WHERE IsEstimate = -1 AND (status IS NULL OR status = 'Active') ORDER BY BudgetID;"
            dt = Nothing
            dt = gf_GetDataTable(Session("cnGlobal"), SQL, 0, 10, 1000, True)
            Dim newRow As DataRow = dt.NewRow
            newRow(0) = ""
            dt.Rows.InsertAt(newRow, 0)
            ddlEstimate.DataSource = dt
            ddlEstimate.DataBind()
        Catch ex As Exception
        End Try





    End Sub

    Private Sub fp_MacSettings()
    End Sub

    ''' <summary>
    ''' Click handler for the update link; all of the work is done in fp_Update.
    ''' </summary>
    Protected Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        fp_Update()
    End Sub

    'Doubles single quotes so a value can stand inside a quoted SQL literal.
    Private Function fp_SqlText(ByVal value As Object) As String
        ' Convert.ToString turns Nothing into an empty string, so a missing session value becomes
        ' '' in the query rather than raising an error. For example, O'Brien becomes O''Brien.
        Return Replace(Convert.ToString(value), "'", "''")
    End Function
End Class
