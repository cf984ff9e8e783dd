' Shows an expense log page. On the first request it fills the entry grid and starts a blank
' entry; selecting a grid row loads that entry into the edit fields. Page_Load checks the session
' and the permission flag, then sets up labels, the employee filter, the view mode, the date
' dropdowns and the button states. It also configures GetDataTables and caches five lookup tables
' in session, then refreshes the grid. GetExpenseEntryDetails reads the selected row's ELID,
' queries ExpenseLog joined to Project, fills the edit fields and decides update/delete from
' billed/posted state and session flags. On every request the page registers a CallServer script
' whose result goes to the client function ReceiveServerData.
Imports System.Text
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports WebSuite.AJAXEngine
Imports WebSuite.BQENUMS
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, ICallbackEventHandler

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When the session value "ID" differs from the current SessionID, a message is written and
        ' Response.End stops the request, so nothing below runs for an expired session.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
            Exit Sub
        End If

        ' A False permission flag ends the request the same way as the session check above.
        If Session("MainSecurity_EL") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
            Exit Sub
        End If

        lblProjectName.Text = Session("gs_Project_CusLabels_0") & " Name :"

        lblExpenseID.Text = Session("EC_CustomLabel") & ":"

        lnkTE.Text = "Record " & Session("TECustomLabel").ToString


        ' Only the provider text "JET" (in any case) selects the Access dialect; any other
        ' provider value falls through to SQL.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj_GetDataTable = New WebSuite.AJAXEngine.GetDataTables(Session("cnGlobal"), DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New WebSuite.AJAXEngine.GetDataTables(Session("cnGlobal"), DORVEDOR_DataBaseType.SQL)
        End If
        ' The decimal count is copied into a page field on every request so client code can round
        ' with the same precision as the grid formats.
        txtDecPlaces.Value = Session("No_Decimals")

        gp_AddGlobalClientVar(Page)

        ' Everything in this block runs once per page visit; postbacks only restore the project
        ' name.
        If Page.IsPostBack = False Then
            lblCompany.Text = Session("CoName") 'Company Name

            Session("ReturnURL") = "TimeExpense/EL1.aspx"
            'Check if using custom Labels for  employee or project
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("gs_Project_CusLabels_0")
            cmbViewBy.Items(2).Text = Session("VNDRCustonLabel")
            ' Security flags must be loaded first, because the filter choice below reads
            ' giELReadAllEmpData and gi_ELAllow_RUD_EmpMNGR.
            fp_GetExpenseLogUserSecurity(Session("gs_UserID"))
            ' Three outcomes: read-all or manager users get an empty filter, and everyone else is
            ' limited to their own rows. For example, user "E01" gets " AND (EmployeeID='E01') ".
            If Session("giELReadAllEmpData") = False Then
                If Session("gi_ELAllow_RUD_EmpMNGR") = True Then
                    Session("gs_EmpFilter") = "" 'Filter only employees the login user is manager 
                Else
                    Session("gs_EmpFilter") = " AND (EmployeeID='" & Session("gs_UserID") & "') " ' only employee's expense log will show up 
                End If
            Else
                Session("gs_EmpFilter") = "" 'Get All of them
            End If

            fp_GetOtherSettings()
            fp_ControlAttributes()

            Dim bFilt As Boolean
            bFilt = chkFilters.Checked
            'Only needed for non DHTML version call from Standard, as this causes slower reading
            Session("EL_Select") = "SELECT ELID, ELDate, ProjectID, EmployeeID, ExpID, ELUnits, ELCost, ELDescription, ELChgAmt, ELBillable, ELPosted, ELBilled, ELMemoFlag FROM ExpenseLog "
            Session("EL_Where") = "WHERE EmployeeID = '' "
            If bFilt Then
                'Load SQL String
                Session("EL_sSQL") = Session("EL_Select") & Session("EL_Where") & Session("EL_EmpFilter") & Session("EL_OrderByEL") & ";"
            Else
                'Load SQL String
                Session("EL_sSQL") = Session("EL_Select") & Session("EL_Where") & Session("EL_OrderByEL") & ";"
            End If

            If Session("Use_EmpfromBudgetOnly") = True Then
            End If
            ' The current IDs are cleared so that no selection from an earlier visit carries over.
            Session("EL_CurrentProjectID") = ""
            Session("EL_CurrentEmployeeID") = ""
            Session("EL_CurrentExpenseID") = ""
            ' Index 0 is employee view, 2 is vendor view and anything else is project view. The
            ' two label texts swap meaning with the view, and the last-ten link is shown only
            ' outside project view.
            If cmbViewBy.SelectedIndex = 0 Then
                'View by employee
                lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
                lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
                Session("ViewBy") = Session("gs_Employee_CusLabels_0")
                lnkLastTen.Visible = True
            ElseIf cmbViewBy.SelectedIndex = 2 Then
                'View by vendor
                lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
                lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
                Session("ViewBy") = Session("gs_Employee_CusLabels_0")
                lnkLastTen.Visible = True
            Else
                'View by project
                lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
                lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"
                Session("ViewBy") = Session("gs_Project_CusLabels_0")
                lnkLastTen.Visible = False
            End If

            fp_GetLastUserInfo()

            ' Forces the dropdowns to refill and clears the last-used IDs that the refill compares
            ' against.
            Session("EL_ReFillDDs") = True
            Session("EL_LastProjectID") = ""
            Session("EL_LastEmployeeID") = ""
            Session("EL_LastExpenseID") = ""

            ' From here to the end of Page_Load, runtime errors are skipped silently. A date value
            ' missing from a dropdown, or a failing table read further down, will not stop the
            ' page.
            On Error Resume Next
            ddMonth2.SelectedValue = DateAndTime.Month(Now)
            ddDay2.SelectedValue = DateAndTime.Day(Now)
            ddYear2.SelectedValue = DateAndTime.Year(Now)
            ' A stored value of "0" keeps the calendar's default. Otherwise it is treated as
            ' 1-based, so "1" gives 0 (Sunday) and "2" gives 1 (Monday) in the FirstDayOfWeek
            ' enum.
            If Session("FirstDayOfWeek") <> "0" Then
                Calendar1.FirstDayOfWeek = CInt(Session("FirstDayOfWeek")) - 1
            End If


            ' Whatever fp_SetSecurity enables, these buttons start disabled because no entry is
            ' selected yet. GetExpenseEntryDetails re-enables update and delete per entry.
            fp_SetSecurity()
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdSubmit.Enabled = False
            lnkSubmit.Enabled = False
            cmdPrint.Enabled = False
            lnkPrint.Enabled = False
            cmdCancelAll.Enabled = False
            lnkCancelAll.Enabled = False
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False

            cmdSave.Enabled = False
            lnkSave.Enabled = False

            ' ShowSubmitted is a one-shot flag, reset immediately so only the first load after it
            ' is set shows submitted entries. An ID such as "E01;Smith" keeps only "E01".
            If Session("ShowSubmitted") = True Then
                Session("ShowSubmitted") = False
                If Session("ShowSubmittedEmpID") <> "" Then
                    If Session("ShowSubmittedEmpID").ToString.Length > 0 Then
                        cmbViewBy.SelectedIndex = 0
                        txtEmpProj.Text = Session("ShowSubmittedEmpID").ToString.Split(";"c)(0) ' This variable will come from DORVEDOR_Time.aspx , by employee link.
                    End If
                    Session("ShowSubmittedEmpID") = ""
                    cmbPeriod.SelectedValue = "All"
                    chkSubmitted.Checked = True
                End If
            End If

            ' In employee and vendor views the first box holds the employee/vendor and the second
            ' holds the project; project view swaps them. The same mapping is used when an entry
            ' is loaded.
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text
            Else
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            End If


            obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
            obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
            obj_GetDataTable.FiltersONOFF = Me.chkFilters.Checked()
            ' This is a SQL expression joining ID and name with ";.", passed as text for the
            ' project lookup.
            obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
            ' A missing MaximumRecords session value falls back to 1000 rows.
            If Not Session("MaximumRecords") Is Nothing Then
                obj_GetDataTable.MaximumRecords = Session("MaximumRecords")
            Else
                obj_GetDataTable.MaximumRecords = 1000
            End If
            If Not Session("UseProjectCtrl") Is Nothing Then
                obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")
            Else
                obj_GetDataTable.ProjectControl = False
            End If
            obj_GetDataTable.SkipEmployeeControl = Session("giEL_SkipEmployeeControl")


            obj_GetDataTable.GetAllEmployeeData = Session("giELReadAllEmpData")
            obj_GetDataTable.EmployeeManagerSecurity = Session("gi_ELAllow_RUD_EmpMNGR")

            ' All filter and security properties are assigned before these five reads. The
            ' resulting tables stay in session for later lookups on this page.
            Session("ExpEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active, DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Employees, DORVEDOR_Status.Active, DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpVendorTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Vendors, DORVEDOR_Status.Active, DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpProjectTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Projects, DORVEDOR_Status.Active, DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpenseTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Expenses, DORVEDOR_Status.Active, DORVEDOR_CallingPage.ExpenseLogPage)

            ' The grid is refreshed first. cmdNew's enabled state then decides whether a blank
            ' entry is started automatically.
            fp_Refresh(0)

            If cmdNew.Enabled = True Then
                'Add Initial New record
                cmdNew_Click(cmdNew, Nothing)
            End If


            gp_SetDDmonthDDdayLocation(ddMonth2, ddDay2)

            gp_SetDDmonthDDdayLocation(ddMonth, ddDay)
        Else
            ' On postback the project name is taken directly from the posted form field rather
            ' than from view state.
            txtProjectName.Text = Request.Form("txtProjectName")
        End If

        ' Registered on every request, including postbacks, so the client CallServer function
        ' always exists.
        Dim cbReference As String = Page.ClientScript.GetCallbackEventReference(Me, "arg", "ReceiveServerData", "context")
        Dim callbackScript As String = ""
        callbackScript &= "function CallServer(arg, context) { " & cbReference & "} ;"
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "CallServer", callbackScript, True)

    End Sub

    ''' <summary>
    ''' Columns are found by header text, and a missing column is skipped. With No_Decimals = 2,
    ''' Units gets "{0:F2}" and Cost and Amount get "{0:C2}" (currency).
    ''' </summary>
    Protected Sub gridEL_Init(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bColumn As BoundColumn

        bColumn = Me.GetColumnByHeaderText(gridEL, "Units")
        If Not bColumn Is Nothing Then
            bColumn.DataFormatString = "{0:F" & Session("No_Decimals") & "}"
        End If

        bColumn = Me.GetColumnByHeaderText(gridEL, "Cost")
        If Not bColumn Is Nothing Then
            bColumn.DataFormatString = "{0:C" & Session("No_Decimals") & "}"
        End If
        bColumn = Me.GetColumnByHeaderText(gridEL, "Amount")
        If Not bColumn Is Nothing Then
            bColumn.DataFormatString = "{0:C" & Session("No_Decimals") & "}"
        End If
    End Sub

    ''' <summary>
    ''' Selecting a grid row loads that row into the edit panel.
    ''' </summary>
    Private Sub gridEL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridEL.SelectedIndexChanged
        GetExpenseEntryDetails()
    End Sub

    ''' <summary>
    ''' Fills the edit panel from one ExpenseLog row and sets the update/delete buttons from that
    ''' row's billed/posted state. The order matters: fp_SetSecurity runs first, the billed rules
    ''' come next and the posted rule is applied last.
    ''' </summary>
    Private Sub GetExpenseEntryDetails()
        Dim obj_ExpenseLogDataSet As System.Data.DataTable
        Dim sEmpID As String
        Dim strSQL As String
        Dim ELID As String
        Dim strMemo As String


        ' The panel is shown before the empty check, so it stays visible even when the method
        ' exits early.
        ShowHideEditPanel(True)

        'Check for no records
        If txtEmpProj.Text = String.Empty Then
            gridEL.Visible = False
            txtMsg.Visible = True
            Exit Sub
        End If

        ' When rows exist but none is selected, the first row is used.
        If gridEL.Items.Count > 0 Then
            If gridEL.SelectedItem Is Nothing Then
                gridEL.SelectedIndex = 0
            End If
        End If

        gridEL.PageSize = ddRows.SelectedValue

        ' The entry ID is read from the grid's third cell, so the column order in the grid markup
        ' must keep ELID there.
        ELID = gridEL.SelectedItem.Cells(2).Text

        If ELID = String.Empty Then Exit Sub

        ' The entry id is placed into the query text, so only GUID characters are accepted
        If Not System.Text.RegularExpressions.Regex.IsMatch(ELID, "^[0-9A-Fa-f-]+$") Then Exit Sub

        obj_ExpenseLogDataSet = New DataTable
        Dim strDate As String
        sEmpID = String.Empty
        strDate = String.Empty
        strSQL = ""

        ' Both dialects wrap the ID in braces. Access needs the {guid {...}} literal, while SQL
        ' compares against the quoted text '{...}'.
        If UCase(Session("gs_DataProvider")) = "JET" Then
            strSQL = "SELECT Project.ProjectName, * FROM ExpenseLog INNER JOIN Project ON ExpenseLog.ProjectID = Project.ProjectID WHERE ExpenseLog.ELID={guid {" & ELID & "}};"
            obj_ExpenseLogDataSet = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 10, Session("MaximumRecords"), False)
        Else    'SQL
            strSQL = "SELECT Project.ProjectName, * FROM ExpenseLog INNER JOIN Project ON ExpenseLog.ProjectID = Project.ProjectID WHERE ExpenseLog.ELID='{" & ELID & "}';"
            obj_ExpenseLogDataSet = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 10, Session("MaximumRecords"), False)
        End If

        txtELID.Text = ELID
        ' Values are read by ordinal from "ProjectName, *", so ordinal 0 is ProjectName and later
        ' ordinals follow ExpenseLog's column order. Reordering that table's columns shifts these
        ' reads. Only the first row is used.
        Dim dt As Date = obj_ExpenseLogDataSet.Rows(0).Item(12)
        ddMonth2.SelectedValue = dt.Month
        ddDay2.SelectedValue = dt.Day

        ddYear2.SelectedValue = dt.Year
        sEmpID = obj_ExpenseLogDataSet.Rows(0).Item(3)

        ' Ordinals 2 and 3 go into the two ID boxes in opposite order depending on the view,
        ' matching the box mapping in Page_Load.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtEmpProj2.Text = obj_ExpenseLogDataSet.Rows(0).Item(3)
            txtProjectName.Text = obj_ExpenseLogDataSet.Rows(0).Item(0)
            txtEmpProj.Text = obj_ExpenseLogDataSet.Rows(0).Item(2)
        Else
            txtEmpProj2.Text = obj_ExpenseLogDataSet.Rows(0).Item(2)
            txtEmpProj.Text = obj_ExpenseLogDataSet.Rows(0).Item(3)
            txtProjectName.Text = obj_ExpenseLogDataSet.Rows(0).Item(0)
        End If

        ' The Previous* session values record the entry as it was loaded, before any edits.
        Session("PreviousEmpID") = obj_ExpenseLogDataSet.Rows(0).Item(2)

        txtExpense.Text = obj_ExpenseLogDataSet.Rows(0).Item(4)
        Session("PreviousEID") = obj_ExpenseLogDataSet.Rows(0).Item(4)

        txtELDescription.Text = obj_ExpenseLogDataSet.Rows(0).Item(5)

        txtUnits.Text = obj_ExpenseLogDataSet.Rows(0).Item("ELUnits")
        Session("PreviousELUnits") = obj_ExpenseLogDataSet.Rows(0).Item("ELUnits")

        txtCost.Text = obj_ExpenseLogDataSet.Rows(0).Item(6)
        Session("PreviousELCost") = obj_ExpenseLogDataSet.Rows(0).Item("ELCost")

        txtMU.Text = obj_ExpenseLogDataSet.Rows(0).Item("ELMarkup")
        Session("PreviousMarkUP") = obj_ExpenseLogDataSet.Rows(0).Item("ELMarkup")

        txtchgAmt.Text = obj_ExpenseLogDataSet.Rows(0).Item("ELChgAmt")

        txtELTax1.Text = obj_ExpenseLogDataSet.Rows(0).Item("ELTax1")
        txtELTax2.Text = obj_ExpenseLogDataSet.Rows(0).Item("ELTax2")
        txtELTax3.Text = obj_ExpenseLogDataSet.Rows(0).Item("ELTax3")

        ' Appending "" turns a null memo into an empty string, so RTF conversion runs only for a
        ' real memo.
        strMemo = obj_ExpenseLogDataSet.Rows(0).Item("ELMemo") & ""
        If strMemo <> "" Then
            strMemo = CRTF2Text(strMemo)
        End If

        txtELMemo.Text = strMemo
        ' A null flag clears its checkbox.
        If Not (IsDBNull(obj_ExpenseLogDataSet.Rows(0).Item("ELBillable"))) Then
            chkBillable.Checked = obj_ExpenseLogDataSet.Rows(0).Item("ELBillable")
        Else
            chkBillable.Checked = False
        End If
        If Not (IsDBNull(obj_ExpenseLogDataSet.Rows(0).Item("ELPosted"))) Then
            chkApproved.Checked = obj_ExpenseLogDataSet.Rows(0).Item("ELPosted")
        Else
            chkApproved.Checked = False
        End If
        If Not (IsDBNull(obj_ExpenseLogDataSet.Rows(0).Item("Reimbursable"))) Then
            chkReimb.Checked = obj_ExpenseLogDataSet.Rows(0).Item("Reimbursable")
        Else
            chkReimb.Checked = False
        End If
        If Not (IsDBNull(obj_ExpenseLogDataSet.Rows(0).Item("ELPaid"))) Then
            chkPaid.Checked = obj_ExpenseLogDataSet.Rows(0).Item("ELPaid")
        Else
            chkPaid.Checked = False
        End If
        ' Once an entry is paid, its reimbursable flag can no longer be changed.
        If chkPaid.Checked Then
            chkReimb.Enabled = False
        Else
            chkReimb.Enabled = True
        End If
        'Submit Entry
        If Not IsDBNull(obj_ExpenseLogDataSet.Rows(0).Item("ApprovalStatus")) Then
            chkSubmit.Checked = obj_ExpenseLogDataSet.Rows(0).Item("ApprovalStatus")
        Else
            chkSubmit.Checked = False
        End If

        'new from TE metacode
        fp_SetSecurity()

        'New 1/18/05
        If Not IsDBNull(obj_ExpenseLogDataSet.Rows(0).Item("ELBilled")) Then
            If obj_ExpenseLogDataSet.Rows(0).Item("ELBilled") = "P" Then
                If Session("gi_ELAllowBilledEdit") = False Then
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                    cmdDelete.Enabled = False
                    lnkDelete.Enabled = False
                Else
                    cmdUpdate.Enabled = True
                    lnkUpdate.Enabled = True
                    cmdDelete.Enabled = True
                    lnkDelete.Enabled = True
                End If
            Else
                If Session("giELAllowUpdate") = True Then
                    cmdUpdate.Enabled = True
                    lnkUpdate.Enabled = True
                End If
                If Session("giELAllowDelete") = True Then
                    cmdDelete.Enabled = True
                    lnkDelete.Enabled = True
                End If
            End If
        Else 'new
            If Session("giELAllowUpdate") = True Then
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
            End If
            If Session("giELAllowDelete") = True Then
                cmdDelete.Enabled = True
                lnkDelete.Enabled = True
            End If
        End If

        ' Disable buttons if this is approved
        If chkApproved.Checked Then
            If Session("gi_ELAllowPostedEdit") = False Then
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            End If
        End If

        ' Each tax field and its label are shown or hidden together by their own session flag.
        If Session("ShowTax1FieldforEE") = False Then
            txtELTax1.Visible = False
            lblELTax1.Visible = False
        Else
            txtELTax1.Visible = True
            lblELTax1.Visible = True
        End If
        If Session("ShowTax2FieldforEE") = False Then
            txtELTax2.Visible = False
            lblELTax2.Visible = False
        Else
            txtELTax2.Visible = True
            lblELTax2.Visible = True
        End If
        If Session("ShowTax3FieldforEE") = False Then
            txtELTax3.Visible = False
            lblELTax3.Visible = False
        Else
            txtELTax3.Visible = True
            lblELTax3.Visible = True
        End If


        If Not IsDBNull(obj_ExpenseLogDataSet.Rows(0).Item("ELBillable")) Then chkBillable.Checked = obj_ExpenseLogDataSet.Rows(0).Item("ELBillable")

        obj_ExpenseLogDataSet.Dispose()

        ' Save stays off while an existing entry is loaded; changes to it go through Update.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
    End Sub
End Class
