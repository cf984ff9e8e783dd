Partial Public Class InvReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Restores the page's filters and dates on first load in one of three ways. When
    ''' ShowOpenUnPrinted is set, it uses today's dates and one preset status filter. When the
    ''' per-user IR_DisplaySettings list has more than three entries, it restores from that list.
    ''' Otherwise it falls back to today's dates. Each branch refills the invoice and lookup lists
    ''' after setting the checkboxes that those queries read.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()
        'PURPOSE: Prepopulate settings from prior user activity
        'INPUT:   No Input
        'RETURNS: No Return

        Dim saSettings() As String
        Dim sCurrUser As String
        Dim cnWS As OleDb.OleDbConnection

        ' Any failing line is skipped and the next one runs. Examples are a value missing from a
        ' dropdown, a saved index past a list's end, a settings list shorter than 29 entries, or
        ' text that does not convert to Boolean.
        On Error Resume Next

        ' This branch uses today's dates and ignores the saved settings. chkDated is cleared only
        ' here.
        If Session("ShowOpenUnPrinted") = True Then
            chkDated.Checked = False

            ddFromMonth.SelectedValue = Month(Now())
            ddFromDay.SelectedValue = Microsoft.VisualBasic.Day(Now())
            ddFromYear.SelectedValue = Microsoft.VisualBasic.Year(Now())

            ddToMonth.SelectedValue = Month(Now())
            ddToDay.SelectedValue = Microsoft.VisualBasic.Day(Now())
            ddToYear.SelectedValue = Microsoft.VisualBasic.Year(Now())

            ddLFMonth.SelectedValue = Month(Now())
            ddLFDay.SelectedValue = Microsoft.VisualBasic.Day(Now())
            ddLFYear.SelectedValue = Microsoft.VisualBasic.Year(Now())

            ddRows.SelectedIndex = 0

            chkFilters.Checked = False

            fp_FillInvoiceCombos(chkDraftInv.Checked)
            fp_FloodDropDownCombos()

            ' OPEN checks chkISO and UNPRINTED checks chkUnprinted. Any other value leaves both
            ' unchanged.
            If Session("ShowInvoiceType").ToString = "OPEN" Then
                chkISO.Checked = True
            ElseIf Session("ShowInvoiceType").ToString = "UNPRINTED" Then
                chkUnprinted.Checked = True
            End If

            ' The saved display settings are never read when this branch runs.
            Exit Sub
        End If


        sCurrUser = UCase(Session("gs_UserID"))
        cnWS = Session("cnGlobal")

        ' The default "0" splits into one entry, so UBound is 0 and the Else branch applies
        ' today's dates.
        Dim sSettings As String = mdlGProc.gf_GetSettings(cnWS, "IR_DisplaySettings", "0", True, sCurrUser)

        ' The list is read purely by position. Entries 0 to 11 are value and flag pairs for six
        ' filters. Entries 12 to 17 are the From and To date indexes, 18 to 21 are the status
        ' checkboxes, 22 is draft mode and 23 is the row count. Entry 24 is chkFilters, 25 to 27
        ' are the late fee date and 28 is the late fee checkbox.
        saSettings = Split(sSettings, ",")
        If UBound(saSettings) > 2 Then
            ' Draft mode is restored before fp_FillInvoiceCombos because that query chooses draft
            ' or posted invoices from it.
            chkDraftInv.Checked = saSettings(22)
            fp_FillInvoiceCombos(chkDraftInv.Checked)
            ' chkFilters is set before fp_FloodDropDownCombos because ff_GetDropDownDataTable
            ' reads chkFilters.Checked to decide whether to apply the saved filter lists.
            chkFilters.Checked = saSettings(24)
            fp_FloodDropDownCombos()

            ' A flag of "N" leaves that filter as it is. Any other flag passes the value and the
            ' flag to gp_SetFilterSettings. Only the invoice filter passes True as the last
            ' argument.
            If saSettings(1) <> "N" Then gp_SetFilterSettings(chkInv, lbInvNo, txtInvNo, saSettings(0), saSettings(1), True)
            If saSettings(3) <> "N" Then gp_SetFilterSettings(chkProj, lstMatch, txtProj, saSettings(2), saSettings(3), False)
            If saSettings(5) <> "N" Then gp_SetFilterSettings(chkClient, lbClient, txtClient, saSettings(4), saSettings(5), False)
            If saSettings(7) <> "N" Then gp_SetFilterSettings(chkCG, lbCG, txtCG, saSettings(6), saSettings(7), False)
            If saSettings(9) <> "N" Then gp_SetFilterSettings(chkPG, lbPG, txtPG, saSettings(8), saSettings(9), False)
            If saSettings(11) <> "N" Then gp_SetFilterSettings(chkPM, lbPM, txtPM, saSettings(10), saSettings(11), False)

            ' Dates are restored by SelectedIndex, not by value, so a saved index only means the
            ' same date while the dropdown items keep their order.
            ddFromDay.SelectedIndex = saSettings(12)
            ddFromMonth.SelectedIndex = saSettings(13)
            ddFromYear.SelectedIndex = saSettings(14)
            ddToDay.SelectedIndex = saSettings(15)
            ddToMonth.SelectedIndex = saSettings(16)
            ddToYear.SelectedIndex = saSettings(17)

            ' These assignments convert the saved text to Boolean, so "True" and "False" work and
            ' other text raises an error that is skipped.
            chkISC.Checked = saSettings(18)
            chkISO.Checked = saSettings(19)
            chkUnprinted.Checked = saSettings(20)
            chkPrinted.Checked = saSettings(21)

            ddRows.SelectedIndex = saSettings(23)

            ddLFDay.SelectedIndex = saSettings(25)
            ddLFMonth.SelectedIndex = saSettings(26)
            ddLFYear.SelectedIndex = saSettings(27)

            chkLateFee.Checked = saSettings(28)

        Else
            ' With no usable saved list, this sets the same defaults as the ShowOpenUnPrinted
            ' branch, but it leaves chkDated and the status checkboxes untouched.
            ddFromMonth.SelectedValue = Month(Now())
            ddFromDay.SelectedValue = Microsoft.VisualBasic.Day(Now())
            ddFromYear.SelectedValue = Microsoft.VisualBasic.Year(Now())

            ddToMonth.SelectedValue = Month(Now())
            ddToDay.SelectedValue = Microsoft.VisualBasic.Day(Now())
            ddToYear.SelectedValue = Microsoft.VisualBasic.Year(Now())

            ddLFMonth.SelectedValue = Month(Now())
            ddLFDay.SelectedValue = Microsoft.VisualBasic.Day(Now())
            ddLFYear.SelectedValue = Microsoft.VisualBasic.Year(Now())

            ddRows.SelectedIndex = 0
            chkFilters.Checked = False
            fp_FillInvoiceCombos(chkDraftInv.Checked)
            fp_FloodDropDownCombos()

        End If

    End Sub


    ''' <summary>
    ''' Builds the empty schema for the invoice grid and caches it as Session("dtIR"). Sorting,
    ''' paging and row-count changes all rebind from that cached table.
    ''' </summary>
    Private Sub fp_CreateGridTable()
        'PURPOSE: Create table structure for the grid populating InvReview
        'INPUT:   No Input
        'RETURNS: No Return
        Dim dtIR As DataTable = New DataTable("IR")
        ' Columns added without a type hold strings. Typed columns are the ones the grid sorts or
        ' formats as dates, amounts or integer flags.
        With dtIR.Columns
            .Add("Inv")
            .Add("Sta")
            .Add("Inv#")
            .Add("Date", System.Type.GetType("System.DateTime"))
            .Add("Project ID")
            .Add("Project Name")
            .Add("Net Amount", System.Type.GetType("System.Decimal"))
            .Add("TransactionID")
            .Add("TransactionInvSendBill")
            .Add("TransactionJointInv")
            .Add("Row", System.Type.GetType("System.Decimal"))
            .Add("Memo")
            .Add("Paid", System.Type.GetType("System.Decimal"))
            .Add("Balance", System.Type.GetType("System.Decimal"))
            .Add("Late Fee", System.Type.GetType("System.Decimal"))
            .Add("InvType")
            .Add("InvFile")
            .Add("StatementType")
            .Add("StatementFile")
            .Add("JointInvType")
            .Add("JointInvFile")
            .Add("EmailFlag")
            .Add("Client ID")
            .Add("Emp ID")
            .Add("ProjectIRateDays")
            .Add("ProjectIRate")
            .Add("ProjectConType")
            .Add("LateFeeRecd")
            .Add("ProjIDJoint")
            ' A new row that never sets ProjIDJoint holds an empty string instead of DBNull.
            dtIR.Columns("ProjIDJoint").DefaultValue = ""
            .Add("Amount", System.Type.GetType("System.Decimal"))
            .Add("MST", System.Type.GetType("System.Decimal"))
            .Add("MET", System.Type.GetType("System.Decimal"))
            .Add("Total Tax", System.Type.GetType("System.Decimal"))
            .Add("Due Date", System.Type.GetType("System.DateTime"))
            .Add("OverDue")
            .Add("IsVoid", System.Type.GetType("System.Int32"))
            .Add("IsManualInv", System.Type.GetType("System.Int32"))
        End With
        ' Each first load replaces any table left in the session by an earlier visit.
        Session("dtIR") = dtIR
    End Sub

    ''' <summary>
    ''' Sets fixed pixel sizes. The project and client lists are wider, at 257px against 194px, and
    ''' all six lists share the 128px height.
    ''' </summary>
    Private Sub fp_SetControlSizes()
        'PURPOSE: Set size of controls if entered in interface
        'INPUT:   No Input
        'RETURNS: No Return

        lbInvNo.Style.Add("width", "194px")
        lbInvNo.Style.Add("height", "128px")
        lstMatch.Style.Add("width", "257px")
        lstMatch.Style.Add("height", "128px")
        lbClient.Style.Add("width", "257px")
        lbClient.Style.Add("height", "128px")
        lbCG.Style.Add("width", "194px")
        lbCG.Style.Add("height", "128px")
        lbPG.Style.Add("width", "194px")
        lbPG.Style.Add("height", "128px")
        lbPM.Style.Add("width", "194px")
        lbPM.Style.Add("height", "128px")
        txtInvNo.Style.Add("width", "138px")
        txtProj.Style.Add("width", "138px")
        txtClient.Style.Add("width", "138px")
        txtPG.Style.Add("width", "138px")
        txtCG.Style.Add("width", "138px")
        txtPM.Style.Add("width", "138px")

    End Sub

    ''' <summary>
    ''' Only the project group and client group lists are bound to controls here. The client,
    ''' project and employee tables are only stored in the session under their AJAX keys. All five
    ''' honour chkFilters through ff_GetDropDownDataTable.
    ''' </summary>
    Private Sub fp_FloodDropDownCombos()
        lbPG.DataSource = ff_GetDropDownDataTable("PG")
        lbPG.DataBind()
        lbCG.DataSource = ff_GetDropDownDataTable("CG")
        lbCG.DataBind()
        Session("InvReviewClientTableAJAX") = ff_GetDropDownDataTable("Client")
        Session("InvReviewProjectTableAJAX") = Nothing
        Session("InvReviewProjectTableAJAX") = ff_GetDropDownDataTable("Project")
        Session("InvReviewEmployeeTableAJAX") = ff_GetDropDownDataTable("PM")
    End Sub

    ''' <summary>
    ''' Returns a one-column table whose ID values join the key and name with ";. ", so employee E01
    ''' named Ann Lee becomes "E01;. Ann Lee". fp_keepListsAlive keeps only values containing ";.".
    ''' An unknown tableName returns Nothing.
    ''' </summary>
    Private Function ff_GetDropDownDataTable(ByVal tableName As String) As DataTable
        Dim sSQL As String = String.Empty
        Dim bFilters As Boolean = chkFilters.Checked
        Dim cnWS As OleDb.OleDbConnection = Session("cnGlobal")
        Dim sCurrUser As String = UCase(Session("gs_UserID"))
        Dim iMaxRecords As Integer = Session("MaximumRecords")
        Dim dtResult As DataTable = Nothing
        Dim sFilterList As String

        Select Case tableName
            Case "PM"
                sSQL = "SELECT EmployeeID + ';. ' + EmpFName + ' ' + EmpLName as ID FROM Employee "
                sSQL &= "WHERE IsSub=0 "
                ' The session filter text is appended straight after "IsSub=0 " with no connective
                ' added, so the text itself must begin with one.
                If Session("gs_EmpFilter") <> "" Then sSQL += Session("gs_EmpFilter")
                If bFilters Then
                    Session("fs_EmployeeFilterList") = mdlGProc.gf_GetSettings(cnWS, "EMP_FILTERS", "", True, sCurrUser)
                    ' The saved filter list is placed inside IN( ) exactly as stored. The filter
                    ' is skipped when the list is empty.
                    If Session("fs_EmployeeFilterList") <> "" Then sSQL += "AND (EmployeeID IN(" & Session("fs_EmployeeFilterList") & ")) "
                End If
                ' An unset sort field falls back to EmployeeID, and that default is written back
                ' to the session for later calls.
                If Session("IR_EmployeeListSortField") = "" Then Session("IR_EmployeeListSortField") = "EmployeeID"
                sSQL += "ORDER BY " & Session("IR_EmployeeListSortField") & ";"
                dtResult = mdlGProc.gf_GetDataTable(cnWS, sSQL, 0, 10, iMaxRecords, True)

            Case "PG"
                ' JET queries use IIF(ISNULL(x),'',x) because ISNULL takes one argument there.
                ' Other providers use the two-argument ISNULL form.
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    sSQL = "SELECT PGID + ';. ' + IIF(ISNULL(PGName),'',PGName) AS ID FROM ProjectGroup  "
                Else
                    sSQL = "SELECT PGID + ';. ' + ISNULL(PGName,'') AS ID FROM ProjectGroup  "
                End If
                dtResult = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSQL, 0, 10, Session("MaximumRecords"), True)

            Case "Project"
                sSQL = "SELECT ProjectID + ';. ' + ProjectName as ID FROM Project  "
                ' Unless the skip flag is set, security is off or the user is SUPERVISOR, projects
                ' are limited to those linked to this user in EmployeeControl with ControlType 1.
                ' Quotes in the user ID are doubled, so O'Neil becomes O''Neil.
                If Session("giIR_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    sSQL += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC "
                    sSQL &= " ON Project.ProjectID = EC.ControlID "
                End If
                If bFilters Then
                    Session("fs_ProjectFilterList") = mdlGProc.gf_GetSettings(cnWS, "PROJ_FILTERS", "", True, sCurrUser)
                    sFilterList = Session("fs_ProjectFilterList")
                    ' Trims one trailing comma, so "'P1','P2'," becomes "'P1','P2'" before it goes
                    ' inside IN( ).
                    If sFilterList.EndsWith(",") Then sFilterList = sFilterList.Substring(0, sFilterList.Length - 1)
                    Session("fs_ProjectFilterList") = sFilterList
                    ' WHERE is added after any join above, so the filter applies to the joined
                    ' result.
                    If Session("fs_ProjectFilterList") <> "" Then sSQL += " WHERE (ProjectID IN(" & Session("fs_ProjectFilterList") & ")) "
                End If
                If Session("IR_ProjectListSortField") = "" Then Session("IR_ProjectListSortField") = "ProjectID"
                sSQL += " ORDER BY " & Session("IR_ProjectListSortField") & ";"
                dtResult = mdlGProc.gf_GetDataTable(cnWS, sSQL, 0, 10, iMaxRecords, True)

            Case "Client"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    sSQL = "SELECT Client.ClientID + ';. ' + IIF(ISNULL(ClientCompany),'',ClientCompany) AS ID FROM Client  "
                Else
                    sSQL = "SELECT Client.ClientID + ';. ' + ISNULL(ClientCompany,'') AS ID FROM Client  "
                End If
                ' Clients are limited to those owning at least one project the user controls.
                ' DISTINCT keeps a client with several such projects to a single row.
                If Session("giIR_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    sSQL &= "INNER JOIN (SELECT DISTINCT Project.CLIENTID FROM Project INNER JOIN "
                    sSQL &= "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    sSQL += "EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC2 "
                    sSQL &= "ON Project.ProjectID = EC2.ControlID) EC "
                    sSQL &= "ON Client.ClientID = EC.ClientID "
                End If
                If bFilters Then
                    Session("fs_ClientFilterList") = mdlGProc.gf_GetSettings(cnWS, "CLIENT_FILTERS", "", True, sCurrUser)
                    If Session("fs_ClientFilterList") <> "" Then sSQL += " WHERE (Client.ClientID IN(" & Session("fs_ClientFilterList") & ")) "
                End If
                If Session("IR_ClientListSortField") = "" Then Session("IR_ClientListSortField") = "ClientID"
                ' The sort field is prefixed with "Client." because the joined subquery also
                ' exposes a ClientID column.
                sSQL += " ORDER BY Client." & Session("IR_ClientListSortField") & ";"
                dtResult = mdlGProc.gf_GetDataTable(cnWS, sSQL, 0, 10, iMaxRecords, True)

            Case "CG"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    sSQL = "SELECT CGID + ';. ' + IIF(ISNULL(CGName),'',CGName) AS ID FROM ClientGroup  "
                Else
                    sSQL = "SELECT CGID + ';. ' + ISNULL(CGName,'') AS ID FROM ClientGroup  "
                End If
                dtResult = mdlGProc.gf_GetDataTable(cnWS, sSQL, 0, 10, iMaxRecords, True)
        End Select

        Return dtResult
    End Function

    ''' <summary>
    ''' Caches distinct invoice numbers for the invoice-number lookup and binds nothing. Draft mode
    ''' takes IsDraft = -1, and posted mode takes 0 or NULL. Invoice number '0' is excluded in both
    ''' modes.
    ''' </summary>
    Private Sub fp_FillInvoiceCombos(ByVal isDraft As Boolean)
        Dim sSQL As String

        If isDraft = True Then
            sSQL = " SELECT Distinct(TransactionInvNum) AS ID From TransactionTable WHERE TransactionInvNum <> '0' AND isDraft = -1 ORDER BY TransactionInvNum;"
        Else
            sSQL = " SELECT Distinct(TransactionInvNum) AS ID From TransactionTable WHERE TransactionInvNum <> '0' " & _
                    " AND ((IsDraft = 0) Or (IsDraft Is Null)) ORDER BY TransactionInvNum;"
        End If

        Session("InvReviewInvoiceTableAJAX") = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSQL, 0, 10, Session("MaximumRecords"), True)

    End Sub

End Class
