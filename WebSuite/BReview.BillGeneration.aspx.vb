' Builds the lookup lists, invoice numbers and bill-review grid data for the bill review page. The
' lists are built from SQL text that joins an ID and a name with ";. ". fp_GenerateBills later
' splits the chosen list entry at that marker to get the From and To IDs, stores them in Session
' and fills f_dtBR through a fixed chain of helpers. f_funGetNextInvNo and fp_GetOtherValues query
' the shared Session("cnGlobal") connection. Most query choices depend on Session flags such as
' security, employee control and sort fields set elsewhere.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Text.RegularExpressions

Partial Public Class BReview
    Inherits System.Web.UI.Page

#Region " Declarations "

#End Region

#Region "Pre-Bills functions"
    'Function that builds a table of values depending on table name (pTableName)
    Private Function ff_Build_ddTables(ByVal pTableName As String, ByVal FiltersOn As Boolean, ByVal pUserID As String, ByVal MaxRecords As Integer, ByVal pDataProvider As String, ByRef CN As OleDbConnection) As DataTable
        'Local declarations
        Dim ls_SQL As String = String.Empty
        Dim lo_Table As New DataTable

        ' Each case returns a one-column table named ID holding "key;. name" text. A pTableName
        ' that matches no case falls out of the Select, so the function returns Nothing.
        Select Case pTableName

            Case "ProjectManager"
                ls_SQL = "SELECT EmployeeID + ';. ' + EmpFName + ' ' + EmpLName as ID FROM Employee "

                ls_SQL = ls_SQL & "WHERE IsSub=0 "

                ' gs_EmpFilter is appended as raw SQL, so it must begin with its own AND and leave
                ' a trailing space before the next clause.
                If Session.Item("gs_EmpFilter") <> "" Then
                    ls_SQL += Session.Item("gs_EmpFilter")
                End If

                If FiltersOn Then
                    ' The filter list is read fresh on each call and cached in Session. It is
                    ' pasted straight into IN(...), so it must already be a comma-separated list
                    ' of quoted IDs.
                    Session.Item("fs_EmployeeFilterList") = gf_GetSettings(CN, "EMP_FILTERS", "", True, pUserID)

                    If Session("fs_EmployeeFilterList") <> "" Then
                        ls_SQL += "AND (EmployeeID IN(" & _
                        Session.Item("fs_EmployeeFilterList") & ")) "
                    End If
                End If

                ' Users who may not bill for other managers see only their own employee row.
                If Session.Item("AllowBillOtherMgrs_BR") = False Then
                    ls_SQL = ls_SQL & " AND EmployeeID = '" & Replace(Session.Item("gs_UserID").ToString, "'", "''") & "' "
                End If

                ' The default sort field is saved back into Session, so later calls keep the same
                ' order until something else changes it.
                If Session.Item("BR_EmployeeListSortField") = "" Then
                    Session.Item("BR_EmployeeListSortField") = "EmployeeID"
                End If

                ls_SQL += "ORDER BY " & Session.Item("BR_EmployeeListSortField") & ";"

                lo_Table = gf_GetDataTable(CN, ls_SQL, 0, 10, MaxRecords, True)
                ' Only the ProjectManager, Project and Client lists are kept in BRTableAjax; the
                ' group lists are not.
                Session("BRTableAjax") = lo_Table
                Return lo_Table
            Case "Project"

                'SQL SELECT Statement
                ls_SQL = "SELECT ProjectID + ';. ' + ProjectName as ID FROM Project "

                ' With security on, employee control not skipped and a user other than SUPERVISOR,
                ' projects are limited to those linked to the user in EmployeeControl with
                ' ControlType 1.
                If Session.Item("giBR_SkipEmployeeControl") = False And Session.Item("gb_SecurityOn") = True And Session.Item("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    ls_SQL += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session.Item("gs_UserID")), "'", "''") & "') EC "
                    ls_SQL += " ON Project.ProjectID = EC.ControlID "
                End If

                ls_SQL = ls_SQL & " WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1) "

                If FiltersOn Then
                    'Get project filters (if any)
                    Session.Item("fs_ProjectFilterList") = _
                        gf_GetSettings(CN, "PROJ_FILTERS", "", True, pUserID)
                    Dim ls_Filters As String = Session.Item("fs_ProjectFilterList")

                    ' A trailing comma is trimmed so the IN list ends cleanly. For example,
                    ' "'P1','P2'," becomes "'P1','P2'".
                    If ls_Filters.EndsWith(",") Then ls_Filters = ls_Filters.Substring(0, ls_Filters.Length - 1)
                    Session.Item("fs_ProjectFilterList") = ls_Filters

                    If Session.Item("fs_ProjectFilterList") <> "" Then
                        ls_SQL += "AND (ProjectID IN(" & _
                        Session.Item("fs_ProjectFilterList") & ")) "
                    End If
                End If

                'Sort field
                If Session.Item("BR_ProjectListSortField") = "" Then
                    Session.Item("BR_ProjectListSortField") = "ProjectID"
                End If

                ls_SQL += "ORDER BY " & Session.Item("BR_ProjectListSortField") & ";"

                lo_Table = gf_GetDataTable(CN, ls_SQL, 0, 10, MaxRecords, True)
                Session("BRTableAjax") = lo_Table
                Return lo_Table
            Case "Client"

                'SQL SELECT Statement depending on provider type
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    ls_SQL = "SELECT Client.ClientID + ';. ' + IIF(ISNULL(ClientCompany),'',ClientCompany) AS ID FROM Client  "
                Else
                    ls_SQL = "SELECT Client.ClientID + ';. ' + ISNULL(ClientCompany,'') AS ID FROM Client  "
                End If

                ' Clients are limited through their projects: a client is kept if any of its
                ' projects is in the user's EmployeeControl set. DISTINCT stops a client with
                ' several such projects from being listed twice.
                If Session.Item("giBR_SkipEmployeeControl") = False And Session.Item("gb_SecurityOn") = True And Session.Item("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    ls_SQL += "INNER JOIN (SELECT DISTINCT Project.CLIENTID FROM Project INNER JOIN "
                    ls_SQL += "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    ls_SQL += "EmployeeControl.EmployeeID = '" & Replace(CStr(Session.Item("gs_UserID")), "'", "''") & "') EC2 "
                    ls_SQL += "ON Project.ProjectID = EC2.ControlID) EC "
                    ls_SQL += "ON Client.ClientID = EC.ClientID "
                End If

                If FiltersOn Then
                    'Get client filters (if any)
                    Session.Item("fs_ClientFilterList") = _
                        gf_GetSettings(CN, "CLIENT_FILTERS", "", True, pUserID)

                    If Session("fs_ClientFilterList") <> "" Then
                        ' WHERE is used here, not AND, because the Client query has no earlier
                        ' WHERE clause.
                        ls_SQL = ls_SQL & " WHERE (Client.ClientID IN(" & _
                            Session.Item("fs_ClientFilterList") & ")) "
                    End If
                End If

                'Sort field 
                If Session.Item("giBR_SkipEmployeeControl") = True Then
                    If Session.Item("AllowBillOtherMgrs_BR") = False Then
                        ' This branch builds a new statement and discards the one built above. It
                        ' lists only clients that have a non-Main project managed by the current
                        ' user.
                        If pDataProvider = "JET" Then
                            ls_SQL = "SELECT DISTINCT(Client.ClientID & ';. ' & Client.ClientCompany)  as ID "
                        Else
                            ls_SQL = "SELECT DISTINCT(Client.ClientID + ';. ' + ISNULL(Client.ClientCompany,''))  as ID "
                        End If
                        ls_SQL = ls_SQL & " FROM Client INNER JOIN Project ON Client.ClientID = Project.ClientID  "
                        ls_SQL = ls_SQL & " WHERE Project.EmployeeID ='" & Replace(Session.Item("gs_UserID").ToString, "'", "''") & "' AND Project.ProjectStatus <> 'Main' "
                    Else
                        If Session.Item("BR_ClientListSortField") = "" Then
                            Session.Item("BR_ClientListSortField") = "ClientID"
                        End If
                        ls_SQL += "ORDER BY Client." & Session.Item("BR_ClientListSortField") & ";"
                    End If
                End If

                lo_Table = gf_GetDataTable(CN, ls_SQL, 0, 10, MaxRecords, True)
                Session("BRTableAjax") = lo_Table
                Return lo_Table
            Case "ClientGroup"

                'SQL SELECT Statement depending on provider type
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    ls_SQL = "SELECT CGID + ';. ' + IIF(ISNULL(CGName),'',CGName) AS ID FROM ClientGroup  "
                Else
                    ls_SQL = "SELECT CGID + ';. ' + ISNULL(CGName,'') AS ID FROM ClientGroup  "
                End If

                'Sort field 
                If Session.Item("fs_CGListSortField") = "" Then
                    Session.Item("fs_CGListSortField") = "CGID"
                End If

                ls_SQL += "ORDER BY " & Session.Item("fs_CGListSortField") & ";"

                lo_Table = gf_GetDataTable(CN, ls_SQL, 0, 10, MaxRecords, True)
                Return lo_Table
            Case "ProjectGroup"

                'SQL SELECT Statement depending on provider type
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    ls_SQL = "SELECT PGID + ';. ' + IIF(ISNULL(PGName),'',PGName) AS ID FROM ProjectGroup  "
                Else
                    ls_SQL = "SELECT PGID + ';. ' + ISNULL(PGName,'') AS ID FROM ProjectGroup  "
                End If

                'Sort field 
                If Session.Item("fs_PGListSortField") = "" Then
                    Session.Item("fs_PGListSortField") = "PGID"
                End If

                ls_SQL += "ORDER BY " & Session.Item("fs_PGListSortField") & ";"

                lo_Table = gf_GetDataTable(CN, ls_SQL, 0, 10, MaxRecords, True)
                Return lo_Table
            Case "ProjectManagerGroup"

                'SQL SELECT Statement
                If pDataProvider = "JET" Then
                    ' JET joins strings with & and the other providers use +.
                    ls_SQL = "SELECT EGID & ';. ' & EGName  as ID FROM EmployeeGroup "
                Else
                    ls_SQL = "SELECT EGID + ';. ' + EGName  as ID FROM EmployeeGroup "
                End If

                'Sort field 
                If Session.Item("fs_PMGListSortField") = "" Then
                    Session.Item("fs_PMGListSortField") = "EGID"
                End If

                ls_SQL += "ORDER BY " & Session.Item("fs_PMGListSortField") & ";"

                lo_Table = gf_GetDataTable(CN, ls_SQL, 0, 10, MaxRecords, True)
                Return lo_Table
        End Select
    End Function

    ''' <summary>
    ''' Writes two totals into the given row for one project. TotalLabour adds up WUD/100 × hours ×
    ''' rate over its time entries. For example, WUD 50, 2 hours and rate 100 give 0.5 × 2 × 100 =
    ''' 100. TotalExpense adds up cost × units over its expense log rows.
    ''' </summary>
    Private Sub fp_GetOtherValues(ByRef dr As DataRow, ByVal ProjID As String)
        'To get Other columns TotalLabour TotalExpense
        Dim ls_SQL As String = String.Empty
        Dim ls_TotalLabour As String = String.Empty
        ls_SQL = "SELECT Sum((TimeEntry.WUD/100)*TEHours * TEBillRate) FROM TimeEntry WHERE ProjectID = '" & Replace(ProjID, "'", "''") & "'"
        ls_TotalLabour = gf_ExecuteQueryScalar(ls_SQL, CType(Session("cnGlobal"), OleDbConnection))
        ' SUM over no rows gives NULL, which comes back blank here; "0" is stored instead so the
        ' row never holds an empty total.
        If ls_TotalLabour.Trim() = "" Then ls_TotalLabour = "0"
        dr.Item("TotalLabour") = ls_TotalLabour

        ls_SQL = "SELECT SUM(ELCost*ELUnits) FROM ExpenseLog WHERE ProjectID = '" & Replace(ProjID, "'", "''") & "'"
        Dim ls_TotalExpense As String = gf_ExecuteQueryScalar(ls_SQL, CType(Session("cnGlobal"), OleDbConnection))
        If ls_TotalExpense.Trim() = "" Then ls_TotalExpense = "0"
        dr.Item("TotalExpense") = ls_TotalExpense
    End Sub

    ''' <summary>
    ''' Derives the next free invoice number from the braced numeric part of Session("LastInvNum").
    ''' Text with no "{...}" part gives an empty result. A braced part that is not a number throws
    ''' inside the Try, which also gives an empty result.
    ''' </summary>
    Private Function f_funGetNextInvNo() As String
        'Local declarations
        Dim ls_Result As String = String.Empty
        Dim ls_InvNumber As String = String.Empty

        ls_Result = Session("LastInvNum")

        Select Case ls_Result

            Case Else
                Try
                    Dim li_Start As Integer = ls_Result.IndexOf("{")
                    If li_Start >= 0 Then
                        Dim li_End As Integer = ls_Result.IndexOf("}", li_Start)
                        Dim ls_Before As String
                        Dim ls_Middle As String
                        Dim ls_End As String

                        If li_End > 0 And li_End > li_Start Then
                            'get values 
                            ls_Before = ls_Result.Substring(0, li_Start)
                            ' With "INV{0042}-A", li_Start is 3 and li_End is 8. The three parts
                            ' are "INV", "0042" and "-A", and li_Length is 4.
                            ls_Middle = ls_Result.Substring(li_Start + 1, (li_End - li_Start) - 1)
                            'Remove '{' and '}' if any
                            ls_Middle = Replace(ls_Middle, "{", "")
                            ls_Middle = Replace(ls_Middle, "}", "")
                            ls_End = ls_Result.Substring(li_End + 1)
                            'get length of the number
                            Dim li_Length As Integer = ls_Middle.Length()
                            'get next number
                            Dim lb_Exit As Boolean
                            ' Each pass adds one and pads with zeros back to the original width.
                            ' "0042" becomes "43" and then "0043". If the number grows wider than
                            ' li_Length, the For range is empty and no zeros are added.
                            Do
                                Dim lng_Number As Long = Convert.ToInt64(ls_Middle) + 1
                                ls_Middle = lng_Number.ToString()
                                'add zeros before the number to match original length
                                Dim ls_numZeros As String = ""
                                For i As Int16 = 0 To CShort(li_Length - ls_Middle.Length()) - 1
                                    ls_numZeros += "0"
                                Next
                                'concatenate
                                Dim ls_NumberNoZero As String = ls_Before & ls_Middle & ls_End
                                Dim ls_NumberWithZero As String = ls_Before & ls_numZeros & ls_Middle & ls_End
                                Dim ls_Current As String = ""
                                ' A candidate counts as taken if TransactionTable holds it either
                                ' padded ("INV0043-A") or unpadded ("INV43-A"). The loop keeps
                                ' going while a match is found.
                                ls_Current = gf_ExecuteQueryScalar("SELECT TransactionInvNum FROM TransactionTable WHERE TransactionInvNum ='" + Replace(ls_NumberNoZero, "'", "''") + "' OR TransactionInvNum ='" + Replace(ls_NumberWithZero, "'", "''") + "';", CType(Session("cnGlobal"), OleDbConnection))
                                If ls_Current = "" Then
                                    lb_Exit = False
                                    ' The braces are kept in the result, "INV{0043}-A", so the
                                    ' value can be fed back in as the next LastInvNum. The result
                                    ' is set only on the pass that finds a free number.
                                    ls_InvNumber = ls_Before & "{" & ls_numZeros & ls_Middle & "}" & ls_End
                                Else
                                    lb_Exit = True
                                End If
                            Loop While lb_Exit = True
                        End If
                    End If

                Catch ex As Exception
                    fp_ExceptionHandler(ex)
                End Try
        End Select

        Return ls_InvNumber.Trim()
    End Function

    ''' <summary>
    ''' Resets every time entry and expense row marked 'L' back to 'N' across both tables, not only
    ''' those in the current range. This clears earlier marks before bills are rebuilt.
    ''' </summary>
    Private Sub fp_ChangeLtoN()
        'Local declarations
        Dim lo_Cmd As OleDbCommand = New OleDbCommand
        Dim ls_SQL As String

        Try
            'Set cmd properties
            With lo_Cmd
                .CommandType = CommandType.Text
                .Connection = CType(Session("cnGlobal"), OleDbConnection)
                ' Both updates share one command on the shared connection, with a 90-second
                ' timeout.
                .CommandTimeout = 90
            End With

            'update time entries
            ls_SQL = "UPDATE TimeEntry "
            ls_SQL += "SET TEBillStatus = 'N' "
            ls_SQL += "WHERE (TEBillStatus = 'L');"

            lo_Cmd.CommandText = ls_SQL
            lo_Cmd.ExecuteNonQuery()

            'update expenses
            ls_SQL = "UPDATE ExpenseLog "
            ls_SQL += "SET ELBilled = 'N' "
            ls_SQL += "WHERE (ELBilled = 'L');"

            lo_Cmd.CommandText = ls_SQL
            lo_Cmd.ExecuteNonQuery()

        Catch Ex As Exception
            fp_ExceptionHandler(Ex)
        Finally
            lo_Cmd.Dispose()
        End Try
    End Sub

    Private Sub fp_GenerateBills()
        Try
            ' Generation stops early only if the combo range and the text range are both
            ' incomplete and joint invoice is off.
            If (cmbFrom.SelectedIndex < 0 Or cmbTo.SelectedIndex < 0) And (txtFrom.Text = "" Or txtTo.Text = "") And chkJointInvoice.Checked = False Then
                Exit Sub
            End If
            lblInvNum.Text = Session("LastInvNum").ToString
            'Fixing the From To list issue
            Dim ls_FromID As String = String.Empty
            Dim ls_ToID As String = String.Empty
            ' Clearing BR_TEDProjectID drops any project chosen in an earlier pass before the grid
            ' is rebuilt.
            Session("BR_TEDProjectID") = Nothing
            ' For a joint invoice the range is one item, so To is forced to equal From.
            If chkJointInvoice.Checked = True Then
                'List is disabled - Make the ToID = FromID
                txtTo.Text = txtFrom.Text
            End If

            'Change time entries and expenses 'TEBillStatus' from 'L' to 'N' (not billed)
            If Session.Item("BR_ENTRIES_UPDATED") <> "ENTRYDETAILS_UPDATED" Then
                fp_ChangeLtoN()
            End If

            ' View modes 0, 1, 2 and 6 take the range from the text boxes. The other modes read
            ' the combos and cut each entry at ";. ". For example, "P100;. Sample Project" gives
            ' "P100". Mode 7 uses the combo text as it is.
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 1 Or cmbViewBy.SelectedIndex = 2 Or cmbViewBy.SelectedIndex = 6 Then
                ls_FromID = txtFrom.Text
                ls_ToID = txtTo.Text
                Session.Item("FromID") = ls_FromID
                Session.Item("ToID") = ls_ToID
            Else
                ls_FromID = cmbFrom.SelectedItem.Text
                If cmbViewBy.SelectedIndex <> 7 Then ls_FromID = ls_FromID.Substring(0, ls_FromID.IndexOf(";. "))
                Session.Item("FromID") = ls_FromID

                ls_ToID = cmbTo.SelectedItem.Text
                If cmbViewBy.SelectedIndex <> 7 Then ls_ToID = ls_ToID.Substring(0, ls_ToID.IndexOf(";. "))
                Session.Item("ToID") = ls_ToID
            End If

            ' The order matters here: settings are loaded first, then an empty table with the
            ' grid's columns is made. Bills, recurring projects and always-shown projects are then
            ' added to that same f_dtBR in turn.
            fp_GetProjSettings()
            'BillsRev build new table with no rows (just structure)
            f_dtBR = ff_GetBillRevGridTable()
            'Retrieve bills and add them to the table
            fp_RetrieveBills(fs_OtherFilter)
            'Check for recurring projects and add them to the table
            fp_AddRecurringProjects(fs_OtherFilter)
            fp_AddAlwaysBRProjects(fs_OtherFilter)
            'set grid properties
            gridBR.CurrentPageIndex = 0
            ' The grid goes back to page 0 with the chosen page size, so an old page index cannot
            ' point past the new data.
            gridBR.PageSize = CInt(ddRows.SelectedValue)
            gridBR.SelectedIndex = -1

            ' The retainer boxes are zeroed before any auto-apply, so fp_AutoApplyRetainer starts
            ' from 0.
            txtRetainer.Text = "0"
            txtClientRetApplied.Text = "0"

            'Auto Apply Retainer
            Dim lo_Conn As OleDbConnection
            Dim ls_Setting As String

            ' On first load, the AUTOAPPLYRETAINER setting (default "0") decides whether the
            ' retainer is applied. On postbacks, the checkbox decides instead.
            If Not Page.IsPostBack Then
                lo_Conn = Session.Item("cnGlobal")
                ls_Setting = "AUTOAPPLYRETAINER"

                Dim lbValue = gf_GetSettings(lo_Conn, ls_Setting, "0", False, "")
                If lbValue.ToString.Trim().Length > 0 Then

                    If lbValue = True Then
                        fp_AutoApplyRetainer()
                    End If
                End If

            ElseIf chkAutoApplyRetainer.Checked Then
                fp_AutoApplyRetainer()
            End If

            ' The grid is passed through a local variable and then assigned back, so any grid
            ' object BindGrid sets is kept.
            Dim ldgBR As DataGrid = gridBR
            BindGrid(ldgBR, f_dtBR)
            gridBR = ldgBR

            'Custom Label
            fp_ImplementCustomLabels()
            'Session BR table
            Session.Item("dtBR") = f_dtBR

            ' The first row is selected and its details loaded only when there are rows and the
            ' cover image is hidden. Otherwise the cover is shown and nothing is selected.
            If gridBR.Items.Count > 0 And ImgCover.Visible = False Then
                gridBR.SelectedIndex = 0
                fp_FloodControls(gridBR.SelectedIndex)
            Else
                gridBR.SelectedIndex = -1
                ImgCover.Visible = True
            End If

            'Empty datatable to avoid security violations
            f_dtBR.Dispose()
        Catch ex As Exception
            fp_ExceptionHandler(ex)
        End Try
    End Sub
#End Region

End Class
