' Lets a user apply one action (submit to an approver, unsubmit, approve or reject) to time
' entries and expense log rows whose IDs earlier pages stored in session. Page_Load reads session
' flags to find the calling page. It enables approve and reject from permission flags, fills the
' approver list, and preselects a routing choice from the user's Employee.SubmitTo value. The OK
' handlers call cmdSubmit_ClickTC and/or cmdSubmit_ClickEL. These load rows using a WHERE text
' kept in session, change ApprovalStatus, ApprovedBy, the posted flag and LastUpdated in memory,
' and write the modified rows back. The OK and cancel handlers then redirect to the page matched
' by the same session flags.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data.SqlClient
Public Class SubmitForm
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''Requestor would be SimpleTE (from SimpleTe button) or reviewer (from TEReviewer.aspx)
    Dim _ReqPage As Integer = 0
    ''' <summary>
    ''' This and the other radio buttons below choose the action the submit methods perform. Their
    ''' If/ElseIf order sets precedence: unsubmit, then approve, then reject, then the
    ''' approver-routing options.
    ''' </summary>
    Protected WithEvents rbReject As System.Web.UI.WebControls.RadioButton
    Protected WithEvents lnkCancel As System.Web.UI.WebControls.LinkButton

#Region " Web Form Designer Generated Code "
    Protected WithEvents rbApprove As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbUnSubmit As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbSubmitTo As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbEmpManager As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbClientmanager As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbProjManager As System.Web.UI.WebControls.RadioButton
    Protected WithEvents imgbtnOK As System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgbtnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmbEmp As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkOK As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Runs its work only on the first request. On postbacks the OK or cancel handler runs instead,
    ''' and the list and radio states come back from view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Me.Page.IsPostBack Then
            ' Client-side click hooks must be added before the first render so every radio button
            ' carries them.
            addattributes()
            ' Starts disabled. It is enabled below only when the stored SubmitTo choice is 0, the
            ' choice that uses this explicit approver list.
            cmbEmp.Enabled = False
            ' The first combination is the TC2 caller and the second is the TC1 caller. Here these
            ' combinations are tested before the AJAX and SIMPLETE flags. The OK handlers test
            ' those two flags first.
            If (Session.Item("FROM_TCSV2") = False And Session.Item("FROM_EL2") = False And Session.Item("FROM_TCWV2") = True) Or (Session.Item("FROM_TCSV1") = True And Session.Item("FROM_EL1") = False And Session.Item("FROM_TCWV1") = False) Then
                ' Approve and reject are offered only when the time-entry approval permission flag
                ' in session is set.
                If (Session.Item("giAllowToApproveTEs") = False) Then
                    rbApprove.Enabled = False
                    rbReject.Enabled = False
                Else
                    rbApprove.Enabled = True
                    rbReject.Enabled = True
                End If
                _ReqPage = 0
                ' The time-entry callers pass the TCSV_ project and employee IDs. The list always
                ' comes from ff_Build_ddTables, so its items have the composite ID format.
                cmbEmp.DataSource = ff_Build_ddTables(CType(Session.Item("SubmitFilterOn"), Boolean), UCase(Session.Item("gs_UserID")), CType(Session.Item("MaximumRecords"), Integer), UCase(Session.Item("gs_DataProvider")), CType(Session.Item("cnGlobal"), OleDbConnection), CStr(Session.Item("TCSV_CurrentProjectID")), CStr(Session.Item("TCSV_CurrentEmployeeID")))

            ElseIf (Session.Item("FROM_TCSV3") = False And Session.Item("FROM_EL3") = True And Session.Item("FROM_TCWV3") = False) Then
                ' Expense log callers are gated by the expense posting permission flag instead of
                ' the time-entry one.
                If (Session.Item("giELAllowPost") = False) Then
                    rbApprove.Enabled = False
                    rbReject.Enabled = False
                Else
                    rbApprove.Enabled = True
                    rbReject.Enabled = True
                End If
                _ReqPage = 1
                ' Same list source as the time-entry branch, but it passes the EL_ project and
                ' employee IDs from session.
                cmbEmp.DataSource = ff_Build_ddTables(CType(Session.Item("SubmitFilterOn"), Boolean), UCase(Session.Item("gs_UserID")), CType(Session.Item("MaximumRecords"), Integer), UCase(Session.Item("gs_DataProvider")), CType(Session.Item("cnGlobal"), OleDbConnection), CStr(Session.Item("EL_CurrentProjectID")), CStr(Session.Item("EL_CurrentEmployeeID")))
            ElseIf Session.Item("AJAX") = True Or Session.Item("SIMPLETE") = True Then
                If (Session.Item("giAllowToApproveTEs") = False) Then
                    rbApprove.Enabled = False
                    rbReject.Enabled = False

                Else
                    rbApprove.Enabled = True
                    rbReject.Enabled = True
                End If
                _ReqPage = 0
                cmbEmp.DataSource = ff_Build_ddTables(CType(Session.Item("SubmitFilterOn"), Boolean), UCase(Session.Item("gs_UserID")), CType(Session.Item("MaximumRecords"), Integer), UCase(Session.Item("gs_DataProvider")), CType(Session.Item("cnGlobal"), OleDbConnection), CStr(Session.Item("TCSV_CurrentProjectID")), CStr(Session.Item("TCSV_CurrentEmployeeID")))

            End If


            ' Value and text use the same composite ID string, such as "E01;. First Last;. EMP".
            ' The submit methods therefore recover the bare employee ID by cutting the value at
            ' the first ";. ".
            cmbEmp.DataValueField = "ID"
            cmbEmp.DataTextField = "ID"

            ' With default settings DataBind replaces the list items, so the extra SUPERVISOR
            ' entry must be added after this call.
            cmbEmp.DataBind()
            ' Inserting at Count appends SUPERVISOR as the last item. This is the one item without
            ' the ";. " separator, and the submit methods test for it by name.
            cmbEmp.Items.Insert(cmbEmp.Items.Count, "SUPERVISOR")

            '*** Look for submit to information on user record ***
            Dim sSubmitTo As String
            ' Reads the current user's stored routing choice. Doubling any apostrophe keeps the
            ' user ID inside the SQL string literal.
            Dim sSQL As String = "SELECT SubmitTo FROM Employee WHERE EmployeeID='" & Replace(CStr(Session.Item("gs_UserID")), "'", "''") & "'"
            Dim CN As OleDbConnection = Session.Item("cnGlobal")
            sSubmitTo = gf_ExecuteQueryScalar(sSQL, CN)
            ' The string result is compared with numeric cases. Values 0 to 3 check one radio
            ' button each, and a numeric value outside that range leaves all four unchecked.
            Select Case sSubmitTo
                Case 0
                    rbSubmitTo.Checked = True
                    cmbEmp.Enabled = True
                Case 1
                    Me.rbClientmanager.Checked = True
                Case 2
                    Me.rbProjManager.Checked = True
                Case 3
                    Me.rbEmpManager.Checked = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Each of the seven radio buttons calls the client function EnableRB on click, so the browser
    ''' can react to a change before any postback.
    ''' </summary>
    Private Sub addattributes()
        Me.rbApprove.Attributes.Add("onclick", "javascript:EnableRB()")
        Me.rbClientmanager.Attributes.Add("onclick", "javascript:EnableRB()")
        Me.rbEmpManager.Attributes.Add("onclick", "javascript:EnableRB()")
        Me.rbProjManager.Attributes.Add("onclick", "javascript:EnableRB()")
        Me.rbReject.Attributes.Add("onclick", "javascript:EnableRB()")
        Me.rbSubmitTo.Attributes.Add("onclick", "javascript:EnableRB()")
        Me.rbUnSubmit.Attributes.Add("onclick", "javascript:EnableRB()")
    End Sub

    ''' <summary>
    ''' Builds the approver list rows. Each row has one column ID holding EmployeeID, the full name
    ''' and a VEN or EMP tag joined by ";. ". For example, IsSub of -1 gives "E01;. First Last;.
    ''' VEN". Only employees whose Status is 'Active' or NULL are returned.
    ''' </summary>
    Function ff_Build_ddTables(ByVal FiltersOn As Boolean, ByVal pUserID As String, ByVal MaxRecords As Integer, ByVal pDataProvider As String, ByRef CN As oledb.OleDbConnection, ByVal pProjectID As String, ByVal pEmployeeID As String) As DataTable

        Dim DT As New DataTable
        Dim sSQL As String
        'join the employee's ID, a semi-colon, a period and a space, and the employee's first and last name
        If pDataProvider = "JET" Then
            sSQL = "SELECT EmployeeID + ';. ' + EmpFName + ' ' + EmpLName + ';. ' + IIf(Employee.IsSub=-1,'VEN','EMP') as ID" & _
               " FROM Employee "
        Else
            sSQL = "SELECT EmployeeID + ';. ' + EmpFName + ' ' + EmpLName + ';. ' + (CASE WHEN Employee.IsSub='-1' then 'VEN' ELSE 'EMP' END) as ID" & _
               " FROM Employee "
        End If
        sSQL += " WHERE (Status='Active' OR Status IS NULL) "
        ' The table comes from the shared helper in mdlGProc, called with this connection and the
        ' fixed arguments shown.
        DT = mdlGProc.gf_GetDataTable(CN, sSQL, 0, 10, 0, True)

        Return DT

    End Function

    ''' <summary>
    ''' Applies the chosen action to expense log rows. It loads ExpenseLog rows with a WHERE text
    ''' from session and matches each ID in SubmitELIDs to a loaded row. It changes only rows whose
    ''' ELPosted is 0, then sends the modified rows back in one adapter update. SubmitELIDs must
    ''' hold a string array, because the loop enumerates it directly.
    ''' </summary>
    Friend Sub cmdSubmit_ClickEL(ByVal conn As OleDbConnection)
        Dim sSQL As String
        Dim sl_IDs() As String = CType(Session.Item("SubmitELIDs"), String())
        Dim ds As New DataSet
        ' The command builder generates the UPDATE for da.Update from this SELECT. It relies on
        ' the key column ELID being among the selected columns.
        Dim cb As OleDbCommandBuilder
        sSQL = "SELECT ExpenseLog.ELID, ExpenseLog.EmployeeID, ExpenseLog.ProjectID, ExpenseLog.ExpID, " & _
                                  "ExpenseLog.ELDescription, ExpenseLog.ELCost, ExpenseLog.ELMarkup, " & _
                                  "ExpenseLog.ELBillable, ExpenseLog.ELChgAmt, ExpenseLog.ELMemo, " & _
                                   "ExpenseLog.ELBilled, ExpenseLog.ELBilled, " & _
                                "ExpenseLog.ELDate, ExpenseLog.TransactionID, " & _
                                      "ExpenseLog.ELUnits, ExpenseLog.TransNumOld, " & _
                                   "ExpenseLog.ELMemoFlag, ExpenseLog.ELPosted, " & _
                                "ExpenseLog.ELFlag1, ExpenseLog.ELFlag2, ExpenseLog.ELFlag3, " & _
                                "ExpenseLog.ELTax1, ExpenseLog.ELTax2, ExpenseLog.ELTax3, " & _
                                "ExpenseLog.ELTaxFlag, ExpenseLog.Reimbursable, " & _
                                "ExpenseLog.ELPaid, ExpenseLog.IsProduct, ExpenseLog.isSub, " & _
                                "ExpenseLog.LastUpdated, ExpenseLog.ApprovedBy, " & _
                                "ExpenseLog.ApprovalStatus FROM ExpenseLog "
        ' The session WHERE text is appended straight after "FROM ExpenseLog ", so it must start
        ' with its own WHERE keyword or be empty. Reviewer calls use the reviewer filter and all
        ' others use EL_Where.
        If Session.Item("TEReviewer") = False Then
            sSQL = sSQL + Session.Item("EL_Where")
        Else
            sSQL = sSQL + Session.Item("ELRevSqlWhere")
        End If

        Dim da As New OleDbDataAdapter(sSQL, conn)
        cb = New OleDbCommandBuilder(da)
        da.Fill(ds, "DataEL")
        Dim smsg As String = "Selected entries were successfully Submitted for Approval"
        Dim dr() As DataRow
        ' An ID with no matching loaded row is passed over silently. When several rows match, only
        ' the first is changed.
        For Each sl_sID As String In sl_IDs
            dr = ds.Tables("DataEL").Select("ELID='" & sl_sID.ToString & "'")
            If (dr.Length > 0) Then
                ' Rows that are already posted are left untouched, and the message switches to the
                ' skipped wording.
                If (dr(0).Item("ELPosted") = 0) Then
                    If (rbUnSubmit.Checked) Then
                        ' Unsubmit returns a row to status 0 only when its status is empty or 1.
                        ' Rows in any other status keep it and get only a new LastUpdated.
                        If IsDBNull(dr(0).Item("ApprovalStatus")) OrElse dr(0).Item("ApprovalStatus") = 1 Then
                            dr(0).BeginEdit()
                            dr(0).Item("ApprovalStatus") = 0
                            dr(0).EndEdit()
                        End If
                    ElseIf (rbApprove.Checked) Then
                        ' A user may approve their own row when the own-time flag is set,
                        ' comparing IDs case-insensitively. Otherwise approval needs the expense
                        ' posting flag. Approval sets status 2 and ELPosted -1, so later runs skip
                        ' the row as posted.
                        If ((Session.Item("gi_ELAllowApproveOwnTime") = True) And (dr(0).Item("EmployeeID").ToString.ToUpper() = Session.Item("gs_UserID").ToUpper())) Then
                            dr(0).BeginEdit()
                            dr(0).Item("ApprovalStatus") = 2
                            dr(0).Item("ELPosted") = -1
                            dr(0).EndEdit()
                        ElseIf (Session.Item("giELAllowPost") = False) Then
                        Else
                            dr(0).BeginEdit()
                            dr(0).Item("ApprovalStatus") = 2
                            dr(0).Item("ELPosted") = -1
                            dr(0).EndEdit()
                        End If
                    ElseIf (rbReject.Checked) Then

                        ' Reject moves only rows in status 1 or 3 to status 4. The IsDBNull test
                        ' comes first with AndAlso, so an empty status is never compared.
                        If Not IsDBNull(dr(0).Item("ApprovalStatus")) AndAlso (dr(0).Item("ApprovalStatus") = 1 Or dr(0).Item("ApprovalStatus") = 3) Then
                            dr(0).BeginEdit()
                            dr(0).Item("ApprovalStatus") = 4
                            dr(0).EndEdit()
                        End If
                    Else
                        ' This edit stays open through the routing steps and is closed by the
                        ' EndEdit after LastUpdated is set.
                        dr(0).BeginEdit()
                        Dim sApproverID As String = ""

                        If rbClientmanager.Checked Or rbProjManager.Checked Or rbEmpManager.Checked Then
                            If rbClientmanager.Checked Then
                                ' Client-manager routing takes the EmployeeID of the project's
                                ' client. If that is blank, it falls back to the project's own
                                ' EmployeeID.
                                sApproverID = gf_ExecuteQueryScalar("SELECT Client.EmployeeID FROM Project LEFT JOIN Client ON Project.ClientID = Client.ClientID WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", CType(Session.Item("cnGlobal"), OleDbConnection))
                                If sApproverID.Trim = "" Then
                                    sApproverID = gf_ExecuteQueryScalar("SELECT Project.EmployeeID FROM Project WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", conn)
                                End If
                            End If
                            If rbProjManager.Checked Then
                                sApproverID = gf_ExecuteQueryScalar("SELECT Project.EmployeeID FROM Project WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", conn)
                            End If
                            If rbEmpManager.Checked Then
                                ' The SUPERVISOR login skips the EmpManager lookup and always
                                ' routes to the project's EmployeeID. Any other user falls back to
                                ' the project's EmployeeID only when no manager is recorded.
                                If Session.Item("gs_UserID").ToUpper <> ("SUPERVISOR") Then
                                    sApproverID = gf_ExecuteQueryScalar("SELECT Employee.EmpManager FROM Employee WHERE EmployeeID='" & Replace(CStr(Session.Item("gs_UserID")), "'", "''") & "';", CType(Session.Item("cnGlobal"), OleDbConnection))
                                End If
                                If sApproverID.Trim() = "" Or Session.Item("gs_UserID").ToUpper = ("SUPERVISOR") Then
                                    sApproverID = gf_ExecuteQueryScalar("SELECT Project.EmployeeID FROM Project WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", conn)
                                End If
                            End If
                            ' Status moves for routing. Empty, 0 or 4 become 1 with the new
                            ' approver. Status 1 becomes 3 when the approver differs, for example
                            ' from "E01" to "E02", and ApprovedBy is always rewritten. Status 2 or
                            ' 3 keeps its status and approver.
                            If IsDBNull(dr(0).Item("ApprovalStatus")) Then
                                dr(0).Item("ApprovalStatus") = 1
                                dr(0).Item("ApprovedBy") = sApproverID
                            ElseIf dr(0).Item("ApprovalStatus") = 0 Then
                                dr(0).Item("ApprovalStatus") = 1
                                dr(0).Item("ApprovedBy") = sApproverID
                            ElseIf dr(0).Item("ApprovalStatus") = 1 Then
                                If sApproverID <> dr(0).Item("ApprovedBy") Then
                                    dr(0).Item("ApprovalStatus") = 3
                                End If
                                dr(0).Item("ApprovedBy") = sApproverID
                            ElseIf dr(0).Item("ApprovalStatus") = 4 Then
                                dr(0).Item("ApprovalStatus") = 1
                                dr(0).Item("ApprovedBy") = sApproverID
                            End If
                        End If
                        ' Explicit routing uses the selected list value, uppercased and trimmed. A
                        ' value other than SUPERVISOR is cut at its first ";. ", so "E01;. FIRST
                        ' LAST;. EMP" becomes "E01". An empty list ends the method before any
                        ' update is written.
                        If rbSubmitTo.Checked Then
                            If cmbEmp.Items.Count = 0 Then Exit Sub
                            Dim sApprover As String = cmbEmp.SelectedValue.ToString.ToUpper.Trim()
                            If sApprover <> "SUPERVISOR" Then sApprover = sApprover.Substring(0, sApprover.IndexOf(";. "))
                            If IsDBNull(dr(0).Item("ApprovalStatus")) Then
                                dr(0).Item("ApprovalStatus") = 1
                                dr(0).Item("ApprovedBy") = sApprover

                            ElseIf dr(0).Item("ApprovalStatus") = 0 Then
                                dr(0).Item("ApprovalStatus") = 1
                                dr(0).Item("ApprovedBy") = sApprover

                            ElseIf dr(0).Item("ApprovalStatus") = 1 Then
                                If sApprover <> dr(0).Item("ApprovedBy") Then
                                    dr(0).Item("ApprovalStatus") = 3
                                End If
                                dr(0).Item("ApprovedBy") = sApprover
                            ElseIf dr(0).Item("ApprovalStatus") = 4 Then
                                dr(0).Item("ApprovalStatus") = 1
                                dr(0).Item("ApprovedBy") = sApprover
                            End If
                        End If

                    End If
                    ' Every unposted matched row gets a new timestamp, even when its branch
                    ' changed nothing else. That row therefore counts as modified and is written
                    ' back. The value is the server's local time converted to UTC.
                    dr(0).Item("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now())
                    dr(0).EndEdit()
                Else
                    smsg = "Some of the Entries were skipped because they were already Approved"
                End If
            End If
        Next
        ' Only rows in the ModifiedCurrent state are passed to Update, so unchanged loaded rows
        ' cause no database writes.
        If ds.HasChanges(DataRowState.Modified) Then
            da.Update(ds.Tables("DataEL").Select(Nothing, Nothing, DataViewRowState.ModifiedCurrent))

        End If
        dr = Nothing
    End Sub

    ''' <summary>
    ''' Applies the chosen action to time entries, with the same transitions as the expense version
    ''' but using TEPosted and the time-entry permission flags. The WHERE text is taken from the
    ''' first session flag set among FROM_TCSV, FROM_TCWV, SIMPLETE and TEReviewer. When none is
    ''' set, no WHERE is added and every TimeEntry row is loaded.
    ''' </summary>
    Friend Sub cmdSubmit_ClickTC(ByVal conn As OleDbConnection)
        Dim smsg As String
        Dim sl_IDs() As String = CType(Session.Item("SubmitTEIDs"), String())
        Dim ds As New DataSet
        Dim sSQL As String
        Dim da As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        ' The command builder needs the key TEID in this column list to build the UPDATE used
        ' below.
        sSQL = "SELECT TimeEntry.ProjectID, TimeEntry.EmployeeID,TimeEntry.TEPosted, TimeEntry.LastUpdated,TimeEntry.TEBillStatus,TimeEntry.TEID,TimeEntry.ApprovedBy, TimeEntry.ApprovalStatus" & _
               " FROM TimeEntry "
        If Session.Item("FROM_TCSV") = True Then
            sSQL = sSQL + Session.Item("TCSV_Where")
        ElseIf Session.Item("FROM_TCWV") = True Then
            sSQL = sSQL + Session.Item("TCWV_Where")
        ElseIf Session.Item("SIMPLETE") = True Then
            sSQL = sSQL + Session.Item("TCST_Where")
        ElseIf Session.Item("TEReviewer") = True Then
            sSQL = sSQL + Session.Item("TERevSqlWhere")
        End If


        da = New OleDbDataAdapter(sSQL, conn)
        cb = New OleDbCommandBuilder(da)
        ' Constraint checks are turned off before Fill, so loading the rows does not raise on
        ' constraint violations in the filled table.
        ds.EnforceConstraints = False
        da.Fill(ds, "dataTE")
        Try

            Dim dr() As DataRow
            smsg = "Selected entries were successfully Submitted for Approval"
            For Each sl_sID As String In sl_IDs
                ' Nothing entries in the ID array are skipped instead of being put into the filter
                ' expression.
                If sl_sID IsNot Nothing Then
                    dr = ds.Tables("dataTE").Select("TEID='" & sl_sID.ToString & "'")
                Else
                    dr = Nothing
                End If
                If dr IsNot Nothing Then
                    If (dr.Length > 0) Then
                        If (dr(0).Item("TEPosted") = 0) Then
                            If (rbUnSubmit.Checked) Then
                                If IsDBNull(dr(0).Item("ApprovalStatus")) OrElse dr(0).Item("ApprovalStatus") = 1 Then
                                    dr(0).BeginEdit()
                                    dr(0).Item("ApprovalStatus") = 0
                                    dr(0).EndEdit()
                                End If
                            ElseIf (rbApprove.Checked) Then
                                ' Own-time approval uses the time-entry own-time flag. Otherwise
                                ' approval needs giAllowToApproveTEs. When neither allows it, the
                                ' row keeps its status but still gets a new LastUpdated.
                                If ((Session.Item("gi_TEAllowApproveOwnTime") = True) And (dr(0).Item("EmployeeID").ToString.ToUpper() = Session.Item("gs_UserID").ToUpper())) Then
                                    dr(0).BeginEdit()
                                    dr(0).Item("ApprovalStatus") = 2
                                    dr(0).Item("TEPosted") = -1
                                    dr(0).EndEdit()
                                ElseIf Session.Item("giAllowToApproveTEs") = False Then
                                Else
                                    dr(0).BeginEdit()
                                    dr(0).Item("ApprovalStatus") = 2
                                    dr(0).Item("TEPosted") = -1
                                    dr(0).EndEdit()
                                End If
                            ElseIf (rbReject.Checked) Then

                                If Not IsDBNull(dr(0).Item("ApprovalStatus")) AndAlso (dr(0).Item("ApprovalStatus") = 1 Or dr(0).Item("ApprovalStatus") = 3) Then
                                    dr(0).BeginEdit()
                                    dr(0).Item("ApprovalStatus") = 4
                                    dr(0).EndEdit()
                                End If
                            Else
                                dr(0).BeginEdit()
                                Dim sApproverID As String = ""
                                ' The approver lookups mirror the expense version, except that
                                ' every lookup here runs on the conn argument.
                                If rbClientmanager.Checked Or rbProjManager.Checked Or rbEmpManager.Checked Then
                                    If rbClientmanager.Checked Then
                                        sApproverID = gf_ExecuteQueryScalar("SELECT Client.EmployeeID FROM Project LEFT JOIN Client ON Project.ClientID = Client.ClientID WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", conn)
                                        If sApproverID.Trim = "" Then
                                            sApproverID = gf_ExecuteQueryScalar("SELECT Project.EmployeeID FROM Project WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", conn)
                                        End If
                                    End If
                                    If rbProjManager.Checked Then
                                        sApproverID = gf_ExecuteQueryScalar("SELECT Project.EmployeeID FROM Project WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", conn)
                                    End If
                                    If rbEmpManager.Checked Then
                                        If Session.Item("gs_UserID").ToUpper <> ("SUPERVISOR") Then
                                            sApproverID = gf_ExecuteQueryScalar("SELECT Employee.EmpManager FROM Employee WHERE EmployeeID='" & Replace(CStr(Session.Item("gs_UserID")), "'", "''") & "';", conn)
                                        End If
                                        If sApproverID.Trim() = "" Or Session.Item("gs_UserID").ToUpper = ("SUPERVISOR") Then
                                            sApproverID = gf_ExecuteQueryScalar("SELECT Project.EmployeeID FROM Project WHERE Project.ProjectID ='" & Replace(Trim(dr(0).Item("ProjectID")), "'", "''") & "'", conn)
                                        End If
                                    End If
                                    If IsDBNull(dr(0).Item("ApprovalStatus")) Then
                                        dr(0).Item("ApprovalStatus") = 1
                                        dr(0).Item("ApprovedBy") = sApproverID
                                    ElseIf dr(0).Item("ApprovalStatus") = 0 Then
                                        dr(0).Item("ApprovalStatus") = 1
                                        dr(0).Item("ApprovedBy") = sApproverID
                                    ElseIf dr(0).Item("ApprovalStatus") = 1 Then
                                        If sApproverID <> dr(0).Item("ApprovedBy") Then
                                            dr(0).Item("ApprovalStatus") = 3
                                            dr(0).Item("ApprovedBy") = sApproverID
                                        End If
                                    ElseIf dr(0).Item("ApprovalStatus") = 4 Then
                                        dr(0).Item("ApprovalStatus") = 1
                                        dr(0).Item("ApprovedBy") = sApproverID
                                    End If
                                End If
                                If rbSubmitTo.Checked Then
                                    ' Leaving here with an empty list skips the update below, so
                                    ' no row from this call is saved.
                                    If cmbEmp.Items.Count = 0 Then Exit Sub
                                    Dim sApprover As String = cmbEmp.SelectedValue.ToString.ToUpper.Trim()
                                    If sApprover <> "SUPERVISOR" Then sApprover = sApprover.Substring(0, sApprover.IndexOf(";. "))
                                    If IsDBNull(dr(0).Item("ApprovalStatus")) Then
                                        dr(0).Item("ApprovalStatus") = 1
                                        dr(0).Item("ApprovedBy") = sApprover

                                    ElseIf dr(0).Item("ApprovalStatus") = 0 Then
                                        dr(0).Item("ApprovalStatus") = 1
                                        dr(0).Item("ApprovedBy") = sApprover

                                    ElseIf dr(0).Item("ApprovalStatus") = 1 Then
                                        If sApprover <> dr(0).Item("ApprovedBy") Then
                                            dr(0).Item("ApprovalStatus") = 3
                                        End If
                                        dr(0).Item("ApprovedBy") = sApprover
                                    ElseIf dr(0).Item("ApprovalStatus") = 4 Then
                                        dr(0).Item("ApprovalStatus") = 1
                                        dr(0).Item("ApprovedBy") = sApprover
                                    End If
                                End If
                            End If
                            ' The stamp is applied to every unposted matched row, so each one is
                            ' written back even when no other column changed.
                            dr(0).Item("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now())
                            dr(0).EndEdit()
                        Else
                            smsg = "Some of the Time Entries were skipped because they were already Approved"
                        End If
                    End If
                End If
            Next

            ' Only the modified rows go to the adapter, which runs one generated UPDATE per row.
            If ds.HasChanges(DataRowState.Modified) Then
                da.Update(ds.Tables("dataTE").Select(Nothing, Nothing, DataViewRowState.ModifiedCurrent))
            End If
            dr = Nothing
        Catch ex As Exception
            Dim se As String = ex.Message
            ' Throw with no argument rethrows the original exception. The caller's redirect then
            ' never runs, and the user sees the failure instead of a return to the calling page.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The one-shot flags SIMPLETE, AJAX and TEReviewer are tested before the FROM_ combinations,
    ''' so they take precedence. Each flag is cleared before Response.Redirect, because the redirect
    ''' ends the request. A reviewer call processes both time entries and expense rows. When no
    ''' condition matches, nothing is saved and the page stays.
    ''' </summary>
    Private Sub imgbtnok_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnOK.Click
        Dim conn As OleDbConnection = Session.Item("cnGlobal")
        If Session.Item("SIMPLETE") = True Then
            cmdSubmit_ClickTC(conn)
            Session.Item("SIMPLETE") = False
            Response.Redirect("..\TimeExpense\SimpleTE.aspx")
        ElseIf Session.Item("AJAX") = True Then
            cmdSubmit_ClickTC(conn)
            Session.Item("AJAX") = False
            Response.Redirect("..\TimeExpense\TC1_AJAX.aspx")
        ElseIf Session.Item("TEReviewer") = True Then
            cmdSubmit_ClickTC(conn)
            cmdSubmit_ClickEL(conn)
            Session.Item("TEReviewer") = False
            Response.Redirect("..\TimeExpense\Reviewer.aspx")
        ElseIf (Session.Item("FROM_TCSV2") = False And Session.Item("FROM_EL2") = False And Session.Item("FROM_TCWV2") = True) Then
            cmdSubmit_ClickTC(conn)
            Response.Redirect("..\TimeExpense\TC2.aspx")
        ElseIf (Session.Item("FROM_TCSV1") = True And Session.Item("FROM_EL1") = False And Session.Item("FROM_TCWV1") = False) Then
            cmdSubmit_ClickTC(conn)
            Response.Redirect("..\TimeExpense\TC1.aspx")
        ElseIf (Session.Item("FROM_TCSV3") = False And Session.Item("FROM_EL3") = True And Session.Item("FROM_TCWV3") = False) Then
            cmdSubmit_ClickEL(conn)
            Response.Redirect("..\TimeExpense\EL1.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Routing matches the image button's handler. In the TEReviewer branch, however, only the
    ''' time-entry pass runs here and expense rows are not processed.
    ''' </summary>
    Private Sub lnkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkOK.Click
        Dim conn As OleDbConnection = Session.Item("cnGlobal")
        If Session.Item("SIMPLETE") = True Then
            cmdSubmit_ClickTC(conn)
            Session.Item("SIMPLETE") = False
            Response.Redirect("..\TimeExpense\SimpleTE.aspx")
        ElseIf Session.Item("AJAX") = True Then
            cmdSubmit_ClickTC(conn)
            Session.Item("AJAX") = False
            Response.Redirect("..\TimeExpense\TC1_AJAX.aspx")
        ElseIf Session.Item("TEReviewer") = True Then
            cmdSubmit_ClickTC(conn)
            Session.Item("TEReviewer") = False
            Response.Redirect("..\TimeExpense\Reviewer.aspx")
        ElseIf (Session.Item("FROM_TCSV2") = False And Session.Item("FROM_EL2") = False And Session.Item("FROM_TCWV2") = True) Then
            cmdSubmit_ClickTC(conn)
            Response.Redirect("..\TimeExpense\TC2.aspx")
        ElseIf (Session.Item("FROM_TCSV1") = True And Session.Item("FROM_EL1") = False And Session.Item("FROM_TCWV1") = False) Then
            cmdSubmit_ClickTC(conn)
            Response.Redirect("..\TimeExpense\TC1.aspx")
        ElseIf (Session.Item("FROM_TCSV3") = False And Session.Item("FROM_EL3") = True And Session.Item("FROM_TCWV3") = False) Then
            cmdSubmit_ClickEL(conn)
            Response.Redirect("..\TimeExpense\EL1.aspx")
        End If
    End Sub


    ''' <summary>
    ''' Discards the pending time-entry ID list without saving. AJAX is tested first, then the three
    ''' FROM_ combinations. Because Response.Redirect ends the request, the SIMPLETE and TEReviewer
    ''' resets further down run only when none of those combinations holds.
    ''' </summary>
    Private Sub imgbtnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnCancel.Click
        Session.Remove("SubmitTEIDs")
        If Session.Item("AJAX") = True Then
            Session.Item("AJAX") = False
            Response.Redirect("..\TimeExpense\TC1_AJAX.aspx")
        Else
            If (Session.Item("FROM_TCSV2") = False And Session.Item("FROM_EL2") = False And Session.Item("FROM_TCWV2") = True) Then
                Response.Redirect("..\TimeExpense\TC2.aspx")
            ElseIf (Session.Item("FROM_TCSV1") = True And Session.Item("FROM_EL1") = False And Session.Item("FROM_TCWV1") = False) Then
                Response.Redirect("..\TimeExpense\TC1.aspx")
            ElseIf (Session.Item("FROM_TCSV3") = False And Session.Item("FROM_EL3") = True And Session.Item("FROM_TCWV3") = False) Then
                Response.Redirect("..\TimeExpense\EL1.aspx")
            End If
            If Session.Item("SIMPLETE") = True Then
                Session.Item("SIMPLETE") = False
                Response.Redirect("..\TimeExpense\SimpleTE.aspx")
            ElseIf Session.Item("TEReviewer") = True Then
                Session.Item("TEReviewer") = False
                Response.Redirect("..\TimeExpense\Reviewer.aspx")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same cancel routing as the image button: the ID list is removed, the one-shot flag is
    ''' cleared just before its redirect, and the first matching redirect ends the request.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        Session.Remove("SubmitTEIDs")
        If Session.Item("AJAX") = True Then
            Session.Item("AJAX") = False
            Response.Redirect("..\TimeExpense\TC1_AJAX.aspx")
        Else
            If (Session.Item("FROM_TCSV2") = False And Session.Item("FROM_EL2") = False And Session.Item("FROM_TCWV2") = True) Then
                Response.Redirect("..\TimeExpense\TC2.aspx")
            ElseIf (Session.Item("FROM_TCSV1") = True And Session.Item("FROM_EL1") = False And Session.Item("FROM_TCWV1") = False) Then
                Response.Redirect("..\TimeExpense\TC1.aspx")
            ElseIf (Session.Item("FROM_TCSV3") = False And Session.Item("FROM_EL3") = True And Session.Item("FROM_TCWV3") = False) Then
                Response.Redirect("..\TimeExpense\EL1.aspx")
            End If
            If Session.Item("SIMPLETE") = True Then
                Session.Item("SIMPLETE") = False
                Response.Redirect("..\TimeExpense\SimpleTE.aspx")
            ElseIf Session.Item("TEReviewer") = True Then
                Session.Item("TEReviewer") = False
                Response.Redirect("..\TimeExpense\Reviewer.aspx")
            End If
        End If
    End Sub
End Class
