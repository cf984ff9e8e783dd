' Sets up a time card page and decides what each user may see and do on it. Every request checks
' that the session is valid and that the user has access, builds a data-table helper for a Jet
' (Access) or SQL database, and refreshes the custom labels. Only on the first load does it build
' the employee filter and the starting SQL, cache the lookup tables in session, reset the
' row-tracking values, default the date to today, and apply setSecurity before starting a new
' entry. On postback it only copies back the posted text of read-only text boxes.
Option Explicit On
Option Strict Off

Imports System.Data.OleDb

Partial Public Class TC2
    Inherits System.Web.UI.Page

    Protected WithEvents lstcmbEmp1 As System.Web.UI.WebControls.Image
    Protected WithEvents pnlSelection As System.Web.UI.WebControls.Panel
    Protected WithEvents txtMsg As System.Web.UI.WebControls.TextBox
    Protected WithEvents Calendar1 As System.Web.UI.WebControls.Calendar
    Protected WithEvents rViewBy As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rViewBy2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents pnCalendar As System.Web.UI.WebControls.Panel
    Protected WithEvents ImgCover As System.Web.UI.WebControls.Image
    Protected WithEvents txtDecPlaces As System.Web.UI.WebControls.HiddenField
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Created again on every request in Page_Load, but its properties are set and its tables
    ''' fetched only inside the first-load branch.
    ''' </summary>
    Dim obj_GetDataTable As AJAXEngine.GetDataTables

    Protected WithEvents ddStartTime As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddStopTime As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpProj2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddYear2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblActivityID As System.Web.UI.WebControls.Label
    Protected WithEvents txtTEDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTECostRate As System.Web.UI.WebControls.Label
    Protected WithEvents lblTEBillRate As System.Web.UI.WebControls.Label
    Protected WithEvents lblProjectName As System.Web.UI.WebControls.Label
    Protected WithEvents txtTECostRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTEBillRate As System.Web.UI.WebControls.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' InitializeComponent has an empty body, so this handler does no work of its own.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Stamped on every request, postbacks included, before any check can end the response.
        Session("Timercount") = Now()
        ' Compares the ID stored at login with this session's ID. On a mismatch the message is
        ' written and Response.End stops the page, so nothing below it runs.
        If Not Session("ID") = Session.SessionID Then 'Check Session
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>" & "Session has been expired" & "<br>" & "Please login again.")
            Response.End()
        End If
        If Session("MainSecurity_TC") = False Then 'Check Main Security
            Response.Write("<center><font face=Arial><b>" & "You don't have BillQuick Permissions to access this page." & "<br>" & "Please contact your System Administrator." & "<br>" & "Thank You!")
            Response.End()
        End If

        ' The comparison ignores case because of ToUpper, so "jet" also selects MSAccess. Any
        ' other provider value selects SQL.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj_GetDataTable = New AJAXEngine.GetDataTables(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New AJAXEngine.GetDataTables(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        ' Both labels are rebuilt on postbacks too, so a changed custom label shows up on the next
        ' request.
        lblProjectName.Text = Session("gs_Project_CusLabels_0") & " Name :"
        lblActivityID.Text = Session("Activity_CustomLabel") & ":"

        Session("IS_FRMTC2_LOADED") = True

        ' Passes the decimal-places setting to the browser through a hidden field.
        txtDecPlaces.Value = Session("No_Decimals")

        mdlGProc.gp_AddGlobalClientVar(Me.Page)

        If Page.IsPostBack = False Then
            lblCompany.Text = Session("CoName")

            Session("ReturnURL") = "TimeExpense\TC2.aspx"

            ' The three items are, in order, employee, project and vendor. The SelectedIndex test
            ' further down depends on this order.
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("gs_Project_CusLabels_0")
            cmbViewBy.Items(2).Text = Session("VNDRCustonLabel")

            chkFlag1.Text = Session("TECustomLabelFlag1")
            chkFlag2.Text = Session("TECustomLabelFlag2")
            chkFlag3.Text = Session("TECustomLabelFlag3")

            ' These helpers run in this order before the control attributes are set. The start and
            ' stop time lists are filled from the time increment in session.
            fp_ControlStyleforMAC()
            fp_GetTimeCardUserSecurity(Session("gs_UserID"))
            fp_GetOtherSettings()
            mdlGProc.PopulateStartTimeAndEndTimeCombos(ddStartTime, ddStopTime, Session("SSTimeIncr")) 'Fill Start_Time, End_Time Dropdowns

            fp_ControlAttributes()
            'HERE CODE FOR READ ONLY FLAGS for Non-SYSAdmin
            If Session("giTERUDNUrTEs") = False Then
                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                    Session("gs_EmpFilter") = ""
                Else
                    Session("gs_EmpFilter") = " AND (EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
                End If
            Else
                Session("gs_EmpFilter") = ""
            End If


            Dim bFilter As Boolean
            bFilter = chkFilters.Checked
            ' The starting query is SELECT, then this WHERE, then gs_EmpFilter, then TCWV_OrderBy
            ' from session, then ";". The WHERE matches only rows whose EmployeeID is an empty
            ' string, so the first query lists no particular employee's entries.
            Session("TCWV_Select") = "SELECT TEID, TEDate, ProjectID, EmployeeID, ActivityID, aHours, TEHours, TEDescription, ProjectName, TEBill, TEPosted FROM TimeEntry "
            Session("TCWV_Where") = "WHERE EmployeeID = '' "

            Session("TCWV_sSQL") = Session("TCWV_Select") & Session("TCWV_Where") & Session("gs_EmpFilter") & Session("TCWV_OrderBy") & ";"

            ' The setting defaults to "0", and CBool("0") gives False, so overtime rates are not
            ' ignored unless the stored setting says so.
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") =
                CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_FRMTIMECARD_IGNORE_OT", "0"))

            'HERE CODE FOR THE REST OF THE SETTINGS
            Session("TCWV_CurrentProjectID") = ""
            Session("TCWV_CurrentEmployeeID") = ""
            Session("TCWV_CurrentActivityID") = ""
            'Fill Dgd with new TE Record
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then 'Employee 
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text
            Else 'Project
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            End If
            obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
            obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
            obj_GetDataTable.FiltersONOFF = chkFilters.Checked
            obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
            ' Without a session value, at most 1000 records is used. Project control likewise
            ' defaults to False.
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
            obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
            obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
            obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")
            ' Every property above must be set before these five calls, because each fetch of
            ' active rows uses the same helper state. Each result is cached in its own session
            ' key.
            Session("TcWVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, _
                                                                           BQENUMS.DORVEDOR_Status.Active, _
                                                                           BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, _
                                                                           BQENUMS.DORVEDOR_Status.Active, _
                                                                           BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, _
                                                                           BQENUMS.DORVEDOR_Status.Active, _
                                                                           BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, _
                                                                           BQENUMS.DORVEDOR_Status.Active, _
                                                                           BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVActivityTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, _
                                                                           BQENUMS.DORVEDOR_Status.Active, _
                                                                           BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            ' Runs after the lookup tables are cached in session.
            fp_GetLastUserInfo()

            ' Clears the row-tracking state and asks for the dropdowns to be refilled.
            Session("TCWV_ReFillDDs") = True
            Session("TCWV_LastProjectID") = ""
            Session("TCWV_LastEmployeeID") = ""
            Session("TCWV_LastActivityID") = ""
            Session("PreviousTEIDCol") = 0
            Session("PreviousRow") = 0

            'Set Date to Today
            On Error Resume Next

            ddMonth2.SelectedValue = Month(Now())
            ddDay2.SelectedValue = Day(Now())
            ddYear2.SelectedValue = Year(Now())

            ' The stored day is one-based, and "0" keeps the calendar's default. For example, "2"
            ' minus 1 gives 1, which is Monday in the FirstDayOfWeek enumeration.
            If Session("FirstDayOfWeek") <> "0" Then Calendar1.FirstDayOfWeek = CInt(Session("FirstDayOfWeek")) - 1 'Set calendar First day of the week

            ' Error trapping is turned off here, so failures inside setSecurity surface instead of
            ' being skipped.
            On Error GoTo 0
            Call setSecurity()
            On Error Resume Next
            ' These lines run after setSecurity, so on first load delete, submit, print and update
            ' end up disabled whatever setSecurity decided. Save, new and the check boxes keep
            ' setSecurity's settings.
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdSubmit.Enabled = False
            lnkSubmit.Enabled = False
            cmdPrint.Enabled = False
            lnkPrint.Enabled = False
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            ddStartTime.Visible = False
            ddStopTime.Visible = False
            Label1.Visible = False
            Label2.Visible = False

            On Error GoTo 0
            ' A blank entry is started only when cmdNew is still enabled. With security off,
            ' setSecurity never touches cmdNew, so its state from the page markup decides.
            If cmdNew.Enabled = True Then
                cmdNew_Click(cmdNew, Nothing)
            End If

            ' Applied to both month and day pairs, ddMonth/ddDay and ddMonth2/ddDay2.
            mdlGProc.gp_SetDDmonthDDdayLocation(ddMonth, ddDay)
            mdlGProc.gp_SetDDmonthDDdayLocation(ddMonth2, ddDay2)
        Else 'postback
            ' ASP.NET does not load posted values into a ReadOnly TextBox, so the posted text is
            ' copied back here by hand. The description is copied only when setSecurity left it editable.
            txtProjectName.Text = Request.Form("txtProjectName")
            If Not txtTEDescription.ReadOnly Then
                txtTEDescription.Text = Request.Form("txtTEDescription")
            End If
        End If
    End Sub

#Region " Security "

    ''' <summary>
    ''' Uses session permission flags only when gb_SecurityOn is True, and then each flag switches
    ''' its controls on or off together. Several flags have empty blocks and change nothing here.
    ''' When security is off, only print, submit and approval are enabled, and every other control
    ''' keeps its markup state.
    ''' </summary>
    Private Sub setSecurity()
        If Session("gb_SecurityOn") = True Then
            ' Lacking time card access ends the response here, so none of the settings below are
            ' applied.
            If Session("giAllowToUseTC") = False Then
                Response.Write("<center><font face=Arial><b>" & "You don't have BillQuick Permissions to access this page." & "<br>" & "Please contact your System Administrator." & "<br>" & "Thank You!")
                Response.End()
            End If

            ' The update permission also controls submit, so a user who cannot update cannot
            ' submit either.
            If Session("giTEAllowUpdate") = True Then
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
                cmdSubmit.Enabled = True
                lnkSubmit.Enabled = True
            Else
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmdSubmit.Enabled = False
                lnkSubmit.Enabled = False
            End If

            If Session("giTEAllowDelete") = True Then
                cmdDelete.Enabled = True
                lnkDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            End If

            ' The add-new permission covers both save and new. This decides whether Page_Load
            ' starts a blank entry automatically.
            If Session("giTEAllowAddNew") = True Then
                cmdSave.Enabled = True
                lnkSave.Enabled = True
                cmdNew.Enabled = True
                lnkNew.Enabled = True
            Else
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdNew.Enabled = False
                lnkNew.Enabled = False
            End If

            If Session("giTERUDNUrTEs") = True Then
            End If

            If Session("giAllowToApproveTEs") = True Then
                chkApproved.Enabled = True
            Else
                chkApproved.Enabled = False
            End If

            If Session("giAllowBN_NB") = True Then
                chkBillable.Enabled = True
            Else
                chkBillable.Enabled = False
            End If

            If Session("giTEAllowPrint") = True Then
                cmdPrint.Enabled = True
                lnkPrint.Enabled = True
            Else
                cmdPrint.Enabled = False
                lnkPrint.Enabled = False
            End If

            If Session("giTEAdjustDateBeyondSystemSettings") = True Then
            End If

            If Session("gi_TEAllowBilledEdit") = True Then
            End If

            If Session("giTEAllowMemo") = True Then
                txtTEMemo.Enabled = True
            Else
                txtTEMemo.Enabled = False
            End If

            ' Bill and cost rate boxes and their labels are shown or hidden together.
            If Session("gi_TEShowBill_CostRates") = True Then
                txtTEBillRate.Visible = True
                txtTECostRate.Visible = True
                lblTECostRate.Visible = True
                lblTEBillRate.Visible = True
            Else
                txtTEBillRate.Visible = False
                txtTECostRate.Visible = False
                lblTECostRate.Visible = False
                lblTEBillRate.Visible = False
            End If

            If Session("gi_TEAllowPostedEdit") = True Then
            End If

            ' The ReadOnly state set here also decides whether the description is copied from the
            ' form on later postbacks.
            If Session("gi_TEAllowDescriptionEdit") = True Then
                txtTEDescription.ReadOnly = False
            Else
                txtTEDescription.ReadOnly = True
            End If

            If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
            End If
            If Session("gi_TEAllow_OT") = True Then
                chkOT.Enabled = True
            Else
                chkOT.Enabled = False
            End If
            If Session("giTEAccesTopEval") = True Then
            End If
        Else
            'Since consultants ask this
            cmdPrint.Enabled = True
            lnkPrint.Enabled = True
            cmdSubmit.Enabled = True
            lnkSubmit.Enabled = True
            chkApproved.Enabled = True
        End If
    End Sub

#End Region

End Class
