Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls.HtmlContainerControl
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Maintains service fee schedules: a header row in FeeSchedule (ID, name, status) and its detail
''' rows in FeeScheduleDetail, where each detail row pairs an employee or an employee group with an
''' activity or an activity group and carries rates, multipliers, minimum hours and a memo.
''' Page_Load checks the session and permissions, loads the schedule list into the FSID drop-down
''' and fills SFSGrid with the selected schedule's details. Later postbacks first write any edited
''' schedule name or status back to the database. Selecting a grid row puts the entry controls into
''' edit mode (Session("UpdateSFSDetail") = True) for fp_UpdateRecord, while fp_NewRecord and
''' fp_AddNewMode put them into add mode for fp_SaveRecord. State shared across postbacks lives in
''' Session: cached lookup tables, permission flags, the selected detail row's FSCounter and the
''' original name and status used to detect edits.
''' </summary>
Public Class ServiceFeeSchedule : Inherits System.Web.UI.Page

    '**********************************************************************************
    '   Description :           This module performs the creation, modification and deletion of the service 
    '                           fee schedules and its items. You can also attach the service fee schedule to 
    '                           a project
    '*********************************************************************************

    Dim con As New OleDbConnection
    ''' <summary>
    ''' Permission flags filled by fp_CheckSecurity on the first load only; they start True and are
    ''' cleared per security slot, and most of them are then copied into control states or Session
    ''' keys so that later postbacks can still read them.
    ''' </summary>
    Private b_AllowRead As Boolean
    Private b_AllowUpdate As Boolean
    Private b_AllowDeleteSFS As Boolean
    Private b_AllowDeleteSFS_Row As Boolean
    Private b_AllowAddNew As Boolean
    Private b_AllowPrint As Boolean
    Protected UserResponse As String

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' On the first request the page checks security, wires the client-side scripts and binds the
    ''' first schedule; on postbacks it saves edits to the schedule header and reloads the page
    ''' after a new schedule has been added.
    ''' </summary>
    Sub Page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A request whose Session("ID") does not match the current session ID gets an expiry
        ' message, and Response.End stops all further processing of the page.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Every database call on this page goes through this shared connection, which is taken
        ' from Session on each request.
        con = Session("cnGlobal")
        ' Clearing the grid selection on every request means a highlighted row only appears when
        ' SFSGrid_SelectedIndexChanged runs during this same postback.
        SFSGrid.SelectedIndex = -1
        ' This must run before any event handler, because a sort on the previous postback set
        ' Session("FindMode") and that decides whether the Find caption and the sort field are
        ' kept.
        CheckFindMode()
        gp_AddGlobalClientVar(Page)
        If Page.IsPostBack = False Then
            ' Security must be checked before the script wiring below, because the Enabled states
            ' it sets decide whether the add-new link and the delete confirmations get their
            ' scripts.
            fp_CheckSecurity(Session("gs_UserID"))
            fp_AssignCustomLabels()
            fp_HardCodeControlwidth()
            fp_BuildAJAXDataTables()
            fp_AllowImageGlowOnButtons()
            ' In the browser, an employee and an employee group are alternatives, and so are an
            ' activity and an activity group; these handlers react on the client when one of each
            ' pair changes, which matches the either/or rule that the save and update code
            ' enforce.
            cboNewEmpGID.Attributes.Add("OnChange", "JavaScript:Disable(2,'txtEmp','txtNewBillRate','txtNewCostRate')")
            txtActivity.Attributes.Add("OnChange", "JavaScript:Disable(1,'cboNewActivityGID')")
            txtActivity.Attributes.Add("Onfocus", "JavaScript:Change(this,'cboNewActivityGID')")
            cboNewActivityGID.Attributes.Add("OnChange", "JavaScript:Disable(1,'txtActivity')")
            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/management/service_fee_schedule.htm','false')")
            ' The trailing "return false" stops the image button from posting back, so a click
            ' only opens the add-schedule pop-up window.
            cmdAddNewSFS.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../FeeSchedule/AddNewSFS.aspx','AddNew','status=0,top=300,left=250,toolbar=0,height=210,scrollbars=0,resizable=0, width=454');Nwnd.focus();return false;")
            ' The link gets its pop-up script only when fp_CheckSecurity left cmdAddNewSFS
            ' enabled, that is, when the user may add new schedules.
            If cmdAddNewSFS.Enabled = True Then
                LnkAddNewSFS.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../FeeSchedule/AddNewSFS.aspx','AddNew','status=0,top=300,left=250,toolbar=0,height=210,scrollbars=0,resizable=0, width=454');Nwnd.focus();")
            End If
            ' The confirmation prompt is attached only when row deletion is enabled; cancelling
            ' the prompt stops the postback that would run fp_DeleteRecord.
            If cmdDelete.Enabled = True Then
                cmdDelete.Attributes.Add("onclick", "JavaScript:return confirm('Are You Sure You want To Delete the Selected Row ?');")
                lnkDelete.Attributes.Add("onclick", "JavaScript:return confirm('Are You Sure You want To Delete the Selected Row ?');")
            End If
            txtEmp.Attributes.Add("onkeyup", "javascript:GetItems(this,'Emp',event)")
            txtEmp.Attributes.Add("autocomplete", "off")
            txtEmp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmp')")
            txtActivity.Attributes.Add("onkeyup", "javascript:GetItems(this,'Act',event)")
            txtActivity.Attributes.Add("autocomplete", "off")
            txtActivity.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtActivity')")
            imgListEmp.Attributes.Add("onclick", "javascript:SetList('txtEmp');document.getElementById('Hidden1').value=1;")
            ' The current skip-employee-control flag is written into the script, so the
            ' client-side activity list is given the same setting that fp_BuildAJAXDataTables
            ' used.
            ImgListActivity.Attributes.Add("onclick", "javascript:SetList('txtActivity','" & Session("giSFS_SkipEmployeeControl") & "')")
            imgListEmp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            imgListEmp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
            ImgListActivity.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            ImgListActivity.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
            ' When txtEmp gains focus after the list icon was used, this raises a postback with
            ' txtEmp as the event target, so the server can fill in the rates for the chosen
            ' employee.
            txtEmp.Attributes.Add("onfocus", "if( document.getElementById('Hidden1').value==1) __doPostBack('txtEmp','');")
            Dim PColumn(1) As DataColumn
            Dim FindSFSID(0) As Object
            Dim SFS_sSQL As String
            Dim SFS_Table As DataTable
            SFS_sSQL = "SELECT FSID,FSName,Status FROM FeeSchedule ;"
            ' The schedule list is cached in Session("FSTable"); fp_ResetSessionVars clears it
            ' when the page is closed, and the reload paths replace it after schedules are added,
            ' deleted or edited.
            If Not Session("FSTable") Is Nothing Then
                SFS_Table = Session("FSTable")
            Else
                SFS_Table = gf_GetDataTable(con, SFS_sSQL, 0, 10, 5000, True)
                Session("FSTable") = SFS_Table
            End If

            ' With no schedules at all, the page disables the schedule controls and, if the user
            ' may add schedules, opens the add pop-up at once so that a first schedule can be
            ' created.
            If SFS_Table.Rows.Count = 0 Then ' no service fee schedule exist in the database
                fp_NoRecordsFound()
                If Session("SFS_AddNew") = True Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Open Window", "<script language=Javascript>var Nwnd= window.open('../FeeSchedule/AddNewSFS.aspx','AddNew','status=0,top=300,left=250,toolbar=0,height=210,scrollbars=0,resizable=0, width=454');Nwnd.focus();</script>")
                End If
                Exit Sub
            Else ' service fee schedule(s) exist in the database
                ' Display the FSID in the drop down.
                PColumn(0) = SFS_Table.Columns("FSID")
                ' Making FSID the primary key is what allows Rows.Find to look up the name and
                ' status of the selected schedule.
                SFS_Table.PrimaryKey = PColumn
                FSID.DataValueField = "FSID"
                FSID.DataSource = SFS_Table
                FSID.DataBind()
                ' On the first load the first schedule in the list is always selected.
                FSID.SelectedIndex = 0
                Dim CurrRow As DataRow
                ' The selected drop-down entry serves as the key for finding the matching
                ' FeeSchedule row.
                FindSFSID(0) = FSID.SelectedItem
                CurrRow = SFS_Table.Rows.Find(FindSFSID)
                ' Update the SFS Description and SFS Status textbox
                TxtSFSName.Text = CurrRow("FSName").ToString
                ' Taken from the drop-down value, which is bound to FSID, so it is the key used in
                ' the detail query below.
                Dim CurrFSID As String = FSID.SelectedValue
                Dim CurrStatus As String = CurrRow("Status").ToString
                ' Any status other than exactly "Active" selects the second status entry; for
                ' example, "Inactive" or an empty status both give index 1.
                If CurrStatus = "Active" Then
                    SFSStatus.SelectedIndex = 0
                Else
                    SFSStatus.SelectedIndex = 1
                End If
                ' Fill the Grid
                Dim SFS_DetailTable As DataTable
                Dim sDetailSQL As String
                ' The user's saved grid sort is read from the GRIDSORTFIELD_SFS setting, falling
                ' back to EmployeeID; GridSFS_SortCommand writes it back, so the chosen order
                ' stays in effect across visits.
                Dim sFieldName As String = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_SFS", "EmployeeID", True, Session("gs_UserID").ToUpper)
                Dim sOrderBySFS As String = "ORDER BY " & sFieldName

                ' The query selects the columns the grid expects at fixed cell positions;
                ' SFSGrid_SelectedIndexChanged reads them back by index, with FScounter in cell
                ' 12.
                sDetailSQL = "Select FScounter,EmployeeID,EGID,ActivityID,AGID,FSBillRate,FSCostRate,FSOTMulti,FSDirectMulti,FSBRMarkup,FSMinHours,FSMemo from FeeScheduledetail where FSID='" & CurrFSID & "' " & sOrderBySFS
                SFS_DetailTable = gf_GetDataTable(con, sDetailSQL, 0, 10, 5000, True)
                SFSGrid.DataSource = SFS_DetailTable
                SFSGrid.DataBind()
                ' These snapshot values are the baseline that CheckNameStatusChange compares
                ' against on the next postback to detect an edited name or status.
                Session("OrgDesc") = TxtSFSName.Text.Trim
                Session("OrgStatus") = SFSStatus.SelectedItem.Text.Trim
                Session("FSID") = FSID.SelectedItem.Text.Trim
                ' Shows whether any project already uses this schedule.
                fp_CheckifSFSAssigned()
                ' Leaves the entry row empty and in add mode, ready for a new detail line.
                fp_AddNewMode()
            End If

        Else  ' it is a post back
            ' Restores the controls that fp_NoRecordsFound disabled, once records are reported as
            ' existing again.
            If Session("NoRecords") = False And Session("AlternateCheck") = True Then
                fp_ReverseNoRecordsFound()
            End If
            ' Runs before any change handler; if the user edits the name and then picks another
            ' schedule, the edit is saved under Session("FSID"), which still holds the previous
            ' schedule, before FSID_SelectedIndexChanged switches to the new one.
            CheckNameStatusChange()

            ' Session("ShowNewInfo") asks for a full reload after a schedule was added outside
            ' this page: the list is read fresh, ignoring the cache, and the entry held in
            ' Session("NewSFSID") is selected.
            If Session("ShowNewInfo") = True Then
                Dim PColumn(1) As DataColumn
                Dim FindSFSID(0) As Object
                Dim SFSID As String = Session("NewSFSID")
                Dim SFS_sSQL As String
                Dim SFS_Table As DataTable
                SFS_sSQL = "SELECT FSID,FSName,Status FROM FeeSchedule ;"
                SFS_Table = gf_GetDataTable(con, SFS_sSQL, 0, 10, 5000, True)
                Session("FSTable") = SFS_Table
                ' Display the FSID in the drop down.
                PColumn(0) = SFS_Table.Columns("FSID")
                SFS_Table.PrimaryKey = PColumn
                FSID.DataValueField = "FSID"
                FSID.DataSource = SFS_Table
                FSID.DataBind()
                ' Selecting by value rather than by index puts the newly added schedule in view
                ' wherever its row falls in the list.
                FSID.SelectedValue = SFSID
                Dim CurrRow As DataRow
                FindSFSID(0) = FSID.SelectedItem
                CurrRow = SFS_Table.Rows.Find(FindSFSID)
                ' Update the SFS Description and SFS Status textbox
                TxtSFSName.Text = CurrRow("FSName").ToString
                Dim CurrFSID As String = FSID.SelectedValue
                Dim CurrStatus As String = CurrRow("Status").ToString
                If CurrStatus = "Active" Then
                    SFSStatus.SelectedIndex = 0
                Else
                    SFSStatus.SelectedIndex = 1
                End If
                ' Fill the Grid
                Dim SFS_DetailTable As DataTable
                Dim sDetailSQL As String
                Dim sFieldName As String = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_SFS", "EmployeeID", True, Session("gs_UserID").ToUpper)
                Dim sOrderBySFS As String = "ORDER BY " & sFieldName

                sDetailSQL = "Select FSCounter,EmployeeID,EGID,ActivityID,AGID,FSBillRate,FSCostRate,FSOTMulti,FSDirectMulti,FSBRMarkup,FSMinHours,FSMemo from FeeScheduledetail where FSID='" & CurrFSID & "'" & sOrderBySFS
                SFS_DetailTable = gf_GetDataTable(con, sDetailSQL, 0, 10, 5000, True)
                SFSGrid.DataSource = SFS_DetailTable
                SFSGrid.DataBind()
                ' Reset so the reload happens only once per new schedule.
                Session("ShowNewInfo") = False
                ' Refreshes the name and status baseline for the newly selected schedule, so the
                ' next postback does not see it as an edit.
                Assignvals()
                fp_CheckifSFSAssigned()
                fp_AddNewMode()
            End If
        End If

        ' Cleared at the end of every load; a sort handler that runs after Load sets it back to
        ' True through fp_ChangeFindCaption, so on the next request CheckFindMode keeps the sorted
        ' column's Find caption instead of resetting it to employee.
        Session("FindMode") = False

    End Sub

    ''' <summary>
    ''' Attaches mouse-over and mouse-out handlers to each image button, switching between its
    ''' normal image and its glow image.
    ''' </summary>
    Sub fp_AllowImageGlowOnButtons()

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdAssign.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdAssign.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdAddNewSFS.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdAddNewSFS.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")

        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdDeleteSFS.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDeleteSFS.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")

        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")


    End Sub

    ''' <summary>
    ''' Switches the page to another schedule: it takes the name and status from the cached list,
    ''' reloads the detail grid and resets the entry row.
    ''' </summary>
    Private Sub FSID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FSID.SelectedIndexChanged
        Dim PColumn(1) As DataColumn
        Dim FindSFSID(0) As Object
        ' Relies on the list that Page_Load stored in Session("FSTable"); if that entry is empty,
        ' the lookup below fails.
        Dim SFS_Table As DataTable = CType(Session("FSTable"), DataTable)
        Dim CurrRow As DataRow
        FindSFSID(0) = FSID.SelectedItem
        CurrRow = SFS_Table.Rows.Find(FindSFSID)
        TxtSFSName.Text = CurrRow("FSName").ToString
        Dim CurrFSID As String = FSID.SelectedValue
        ' Sets the status by value here, whereas the load paths choose index 0 or 1 from the
        ' "Active" test.
        SFSStatus.SelectedValue = CurrRow("Status").ToString
        ' Fill the Grid
        Dim SFS_DetailTable As DataTable
        Dim sDetailSQL As String
        Dim sFieldName As String = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_SFS", "EmployeeID", True, Session("gs_UserID").ToUpper)
        Dim sOrderBySFS As String = "ORDER BY " & sFieldName

        sDetailSQL = "Select FSCounter,EmployeeID,EGID,ActivityID,AGID,FSBillRate,FSCostRate,FSOTMulti,FSDirectMulti,FSBRMarkup,FSMinHours,FSMemo from FeeScheduledetail where FSID='" & CurrFSID & "'" & sOrderBySFS
        SFS_DetailTable = gf_GetDataTable(con, sDetailSQL, 0, 10, 5000, True)
        SFSGrid.DataSource = SFS_DetailTable
        SFSGrid.DataBind()
        ' Must come after the name and status are loaded so that the change-detection baseline
        ' matches what is shown.
        Assignvals()
        fp_CheckifSFSAssigned()
        ' Re-enables header saving in CheckNameStatusChange, which a previous schedule deletion
        ' had turned off.
        Session("SFSDeleted") = False
        fp_Reset_Add_Edit_Record_Controls()
        ' Rebinding the group drop-downs also stores the new schedule ID in
        ' Session("CurrentFSID"), which fp_SaveRecord writes into new detail rows.
        fp_FillEmployeeActivityDropDDS()
    End Sub

    Private Sub cmdAddNewRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddNewRecord.Click
        fp_NewRecord()
    End Sub

    ''' <summary>
    ''' Loads the chosen detail row into the entry controls and switches to edit mode: Save is
    ''' disabled, Update and Delete follow the permissions, and Session("FSCounter") identifies the
    ''' row for update or delete.
    ''' </summary>
    Private Sub SFSGrid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SFSGrid.SelectedIndexChanged
        fp_Reset_Add_Edit_Record_Controls()
        fp_Hide_UnHideCombos(True)
        LnkSave.Enabled = False
        cmdSave.Enabled = False
        Session("UpdateSFSDetail") = True
        ' Cell 12 holds the row's FSCounter key, which both UpdateSFSDetail and fp_DeleteRecord
        ' use in their WHERE clauses.
        Session("FSCounter") = SFSGrid.SelectedItem.Cells(12).Text.Trim
        Dim sSQL As String = "Select EmployeeID,EmpBillRate,EmpCostRate,EmpCostRate*OverheadFactor as CostRatewithOHF from Employee  ORDER By EmployeeID;"
        Dim EmpTable As DataTable
        ' Employee rates are cached in Session("FSEmp_Table"), shared with txtEmp_TextChanged and
        ' fp_NewRecord, so the query runs at most once until the session keys are reset.
        If Not Session("FSEmp_Table") Is Nothing Then
            EmpTable = Session("FSEmp_Table")
        Else
            EmpTable = gf_GetDataTable(con, sSQL, 0, 10, 5000, True)
            Session("FSEmp_Table") = EmpTable
        End If
        Dim strEmp As String
        strEmp = SFSGrid.SelectedItem.Cells(1).Text.Trim
        ' The grid renders empty cells as "&nbsp;", so that marker is treated as "no value" and
        ' the control is left blank.
        If strEmp <> "&nbsp;" Then
            txtEmp.Text = strEmp
        End If
        sSQL = "Select EGID from EmployeeGroup where IsInActive <> -1;"
        Dim EmpGrpTable As DataTable
        If Not Session("FSEmpGrp_Table") Is Nothing Then
            EmpGrpTable = Session("FSEmpGrp_Table")
        Else
            EmpGrpTable = gf_GetDataTable(con, sSQL, 0, 10, 5000, True)
            Session("FSEmpGrp_Table") = EmpGrpTable
        End If
        cboNewEmpGID.DataValueField = "EGID"
        cboNewEmpGID.DataSource = EmpGrpTable
        cboNewEmpGID.DataBind()
        ' A blank first entry means "no group"; the save and update checks treat SelectedIndex 0
        ' as no group chosen.
        cboNewEmpGID.Items.Insert(0, "")
        cboNewEmpGID.SelectedIndex = 0
        Dim strEmpGroup As String

        strEmpGroup = SFSGrid.SelectedItem.Cells(2).Text.Trim
        If strEmpGroup <> "&nbsp;" Then
            ' Selects the row's employee group, handing it to gf_HandleMissingComboItem rather
            ' than setting SelectedValue directly.
            gf_HandleMissingComboItem(cboNewEmpGID, strEmpGroup)
        End If

        sSQL = "Select AGID from ActivityGroup where IsInActive <> -1;"
        Dim ActivityGrpTable As DataTable
        If Not Session("FSActivityGrp_Table") Is Nothing Then
            ActivityGrpTable = Session("FSActivityGrp_Table")
        Else
            ActivityGrpTable = gf_GetDataTable(con, sSQL, 0, 10, 5000, True)
            Session("FSActivityGrp_Table") = ActivityGrpTable
        End If
        cboNewActivityGID.DataValueField = "AGID"
        cboNewActivityGID.DataSource = ActivityGrpTable
        cboNewActivityGID.DataBind()
        cboNewActivityGID.Items.Insert(0, "")
        cboNewActivityGID.SelectedIndex = 0

        Dim strActivityGroup As String
        strActivityGroup = SFSGrid.SelectedItem.Cells(4).Text.Trim
        If strActivityGroup <> "&nbsp;" Then
            gf_HandleMissingComboItem(cboNewActivityGID, strActivityGroup)
        End If

        ' This table is cached for later use but not bound to any control in this handler.
        sSQL = "Select ActivityId from Activity WHERE IsInActive=0 ORDER By ActivityID;"
        Dim Activity_Table As DataTable
        If Not Session("FSActivity_Table") Is Nothing Then
            Activity_Table = Session("FSActivity_Table")
        Else
            Activity_Table = gf_GetDataTable(con, sSQL, 0, 10, 5000, True)
            Session("FSActivity_Table") = Activity_Table
        End If

        Dim strActivity As String
        strActivity = SFSGrid.SelectedItem.Cells(3).Text.Trim

        If strActivity <> "&nbsp;" Then
            txtActivity.Text = strActivity
        End If

        ' Cells 5 to 11 map in order to bill rate, bill rate multiplier, cost rate, cost rate
        ' multiplier, overtime multiplier, minimum hours and memo; each one is copied only when it
        ' is not the empty "&nbsp;" marker.
        If SFSGrid.SelectedItem.Cells(5).Text <> "&nbsp;" Then
            txtNewBillRate.Text = SFSGrid.SelectedItem.Cells(5).Text
        End If
        If SFSGrid.SelectedItem.Cells(6).Text <> "&nbsp;" Then
            txtNewBRMult.Text = SFSGrid.SelectedItem.Cells(6).Text
        End If
        If SFSGrid.SelectedItem.Cells(7).Text <> "&nbsp;" Then
            txtNewCostRate.Text = SFSGrid.SelectedItem.Cells(7).Text
        End If
        If SFSGrid.SelectedItem.Cells(8).Text <> "&nbsp;" Then
            txtNewCostRateMult.Text = SFSGrid.SelectedItem.Cells(8).Text
        End If

        If SFSGrid.SelectedItem.Cells(9).Text <> "&nbsp;" Then
            txtNewOTMul.Text = SFSGrid.SelectedItem.Cells(9).Text
        End If
        If SFSGrid.SelectedItem.Cells(10).Text <> "&nbsp;" Then
            txtNewMinHrs.Text = SFSGrid.SelectedItem.Cells(10).Text
        End If
        If SFSGrid.SelectedItem.Cells(11).Text <> "&nbsp;" Then
            txtNewMemo.Text = SFSGrid.SelectedItem.Cells(11).Text
        End If
        ' While a row is being edited, starting a new row is blocked until an update, cancel or
        ' delete returns the page to add mode.
        cmdAddNewRecord.Enabled = False
        cmdNew.Enabled = False
        Session("RecallIndex") = txtEmp.Text
        Session("BRvalue") = txtNewBillRate.Text
        Session("CRvalue") = txtNewCostRate.Text
        ' The employee's master bill and cost rates are kept in Session because UpdateSFSDetail
        ' multiplies them by the entered multipliers; if the lookup fails, they are blanked and
        ' the user is warned.
        If txtEmp.Text <> "" Then
            Try
                Session("OrgBR") = fp_GetRateforEmp(strEmp, "BR")
                Session("orgCR") = fp_GetRateforEmp(strEmp, "CR")
            Catch ex As Exception
                Session("OrgBR") = ""
                Session("orgCR") = ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Alert Message", "<script language=Javascript> alert('Employee rates could not be read.' ); </script>")
            End Try
        End If
    End Sub

    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_UpdateRecord()
    End Sub

    ''' <summary>
    ''' Empties the employee group list and the employee text.
    ''' </summary>
    Private Sub fp_ResetControls()

        cboNewEmpGID.Items.Clear()
        txtEmp.Text = ""
    End Sub
    ''' <summary>
    ''' Reloads SFSGrid for the selected schedule using the user's saved sort order; it is called
    ''' after every insert, update or delete of a detail row.
    ''' </summary>
    Private Sub fp_UpdateGrid()
        Dim CurrFSID As String = FSID.SelectedValue
        Dim sDetailSQL As String
        Dim sFieldName As String = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_SFS", "EmployeeID", True, Session("gs_UserID").ToUpper)
        Dim sOrderBySFS As String = "ORDER BY " & sFieldName

        sDetailSQL = "Select FSCounter,EmployeeID,EGID,ActivityID,AGID,FSBillRate,FSCostRate,FSOTMulti,FSDirectMulti,FSBRMarkup,FSMinHours,FSMemo from FeeScheduledetail where FSID='" & CurrFSID & "'" & sOrderBySFS
        Dim SFS_DetailTable As DataTable = gf_GetDataTable(con, sDetailSQL, 0, 10, 5000, True)
        SFSGrid.DataSource = SFS_DetailTable
        SFSGrid.DataBind()
    End Sub
    ''' <summary>
    ''' Builds an UPDATE for the detail row in Session("FSCounter") from the entry controls. Each
    ''' entered value becomes a positional "?" parameter and each empty one is set to NULL. OleDb
    ''' binds parameters by position, so the order of sValues must match the order in which the
    ''' placeholders are appended.
    ''' </summary>
    Private Sub UpdateSFSDetail()
        Dim FSCounter As String = Session("FSCounter")
        Dim sSQL As String = "UPDATE FeeScheduledetail SET "
        Dim sValues As New List(Of Object)
        Try

            ' Choosing an employee clears the group column, and choosing a group clears the
            ' employee column, so normally only one of the two is set.
            If txtEmp.Text <> "" Then
                sSQL = sSQL & "EmployeeId=?,"
                sValues.Add(txtEmp.Text.Trim)
                sSQL = sSQL & "EGID=NULL,"
            End If
            If cboNewEmpGID.SelectedIndex <> 0 Then
                sSQL = sSQL & "EGID=?,"
                sValues.Add(cboNewEmpGID.SelectedValue.Trim)
                sSQL = sSQL & "EmployeeId=NULL,"
            End If
            If txtActivity.Text <> "" Then
                sSQL = sSQL & "ActivityID=?,"
                sValues.Add(txtActivity.Text.Trim)
                sSQL = sSQL & "AGID=NULL,"
            End If
            If cboNewActivityGID.SelectedIndex <> 0 Then
                sSQL = sSQL & "AGID=?,"
                sValues.Add(cboNewActivityGID.SelectedValue.Trim)
                sSQL = sSQL & "ActivityID=NULL,"
            End If

            Dim BillRateAmt As Double
            ' Bill rate priority when an employee is chosen: a cost rate multiplier wins (OrgCR
            ' times that multiplier), then a bill rate multiplier (OrgBR times that multiplier),
            ' and otherwise the typed bill rate. For example, OrgBR 100 with multiplier 1.2 stores
            ' 120, and OrgCR 50 with cost multiplier 2.5 stores 125. For a group, the typed bill
            ' rate is stored as is.
            If txtNewBillRate.Text.Trim <> "" Then
                If txtEmp.Text <> "" Then
                    If txtNewCostRateMult.Text.Trim = "" Then
                        If txtNewBRMult.Text.Trim <> "" Then
                            BillRateAmt = CDbl(Session("OrgBR")) * CDbl(txtNewBRMult.Text.Trim)
                            sSQL = sSQL & "FSBillRate=?,"
                            sValues.Add(BillRateAmt)
                        Else
                            sSQL = sSQL & "FSBillRate=?,"
                            sValues.Add(CDbl(txtNewBillRate.Text.Trim))
                        End If
                    Else
                        BillRateAmt = CDbl(Session("OrgCR")) * CDbl(txtNewCostRateMult.Text.Trim)
                        sSQL = sSQL & "FSBillRate=?,"
                        sValues.Add(BillRateAmt)
                    End If
                Else
                    sSQL = sSQL & "FSBillRate=?,"
                    sValues.Add(CDbl(txtNewBillRate.Text.Trim))
                End If
            Else
                sSQL = sSQL & "FSBillRate= NULL ,"

            End If
            ' The bill rate markup is stored only when it drove the bill rate, that is, when no
            ' cost rate multiplier was entered.
            If txtNewBRMult.Text.Trim <> "" And txtNewCostRateMult.Text.Trim = "" Then
                sSQL = sSQL & "FSBRMarkup=?,"
                sValues.Add(CDbl(txtNewBRMult.Text.Trim))
            Else
                sSQL = sSQL & "FSBRMarkup= NULL ,"
            End If
            If txtNewCostRate.Text.Trim <> "" Then
                sSQL = sSQL & "FSCostRate=?,"
                sValues.Add(CDbl(txtNewCostRate.Text.Trim))
            Else
                sSQL = sSQL & "FSCostRate= NULL ,"
            End If
            If txtNewCostRateMult.Text.Trim <> "" Then
                sSQL = sSQL & "FSDirectMulti=?,"
                sValues.Add(CDbl(txtNewCostRateMult.Text.Trim))
            Else
                sSQL = sSQL & "FSDirectMulti= NULL ,"
            End If
            If txtNewOTMul.Text.Trim <> "" Then
                sSQL = sSQL & "FSOTMulti=?,"
                sValues.Add(CDbl(txtNewOTMul.Text.Trim))
            Else
                sSQL = sSQL & "FSOTMulti= NULL ,"
            End If
            If txtNewMinHrs.Text.Trim <> "" Then
                sSQL = sSQL & "FSMinHours=?,"
                sValues.Add(CDbl(txtNewMinHrs.Text.Trim))
            Else
                sSQL = sSQL & "FSMinHours= NULL ,"
            End If
            If txtNewMemo.Text.Trim <> "" Then
                sSQL = sSQL & "FSMemo=?,"
                sValues.Add(txtNewMemo.Text.Trim)
            Else
                sSQL = sSQL & "FSMemo= NULL ,"
            End If

            ' LastUpdated is written as a literal built from UTC now by MakeUSDATE rather than as
            ' a parameter, so it adds no entry to sValues.
            sSQL = sSQL & "LastUpdated='" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "' "
            ' The key is wrapped in braces, matching the GUID values that fp_SaveRecord generates
            ' for FSCounter.
            sSQL = sSQL & "WHERE FSCounter= '{" & FSCounter & "}';"
            Dim updatecmd As New OleDbCommand(sSQL.ToString, Session("cnGlobal"))
            ' Parameter names such as @p0 and @p1 only need to be distinct; the values bind in
            ' list order.
            For Each sValue As Object In sValues
                updatecmd.Parameters.AddWithValue("@p" & updatecmd.Parameters.Count, sValue)
            Next
            updatecmd.ExecuteNonQuery()

            fp_UpdateGrid()
            ' Leaves edit mode only after a successful update; on failure the alert is shown and
            ' the page stays in edit mode.
            Session("UpdateSFSDetail") = False
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Alert Message", "<script language=Javascript> alert('Data Save / Update Error' ); </script>")
        End Try
    End Sub

    ''' <summary>
    ''' Flips the sort direction when the same column is clicked again, otherwise sorts ascending;
    ''' the choice is saved as the user's GRIDSORTFIELD_SFS setting so the other grid loads use it.
    ''' </summary>
    Private Sub GridSFS_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles SFSGrid.SortCommand
        Dim sOrder As String
        Dim sFieldName As String = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_SFS", "EmployeeID", True, Session("gs_UserID").ToUpper)
        ' The saved setting ends with its direction; for example, "FSBillRate DESC" gives DESC
        ' here.
        If Right(sFieldName, 4) = "DESC" Then
            Session("SFS_LastSortOrder") = "DESC"
        Else
            Session("SFS_LastSortOrder") = "ASC"
        End If

        ' Removes the last four characters from the saved setting to get the bare field name; for
        ' example, "FSBillRate DESC" and "FSBillRate ASC" both become "FSBillRate".
        Session("SFS_LastSortField") = Replace(sFieldName, Right(sFieldName, 4), "").Trim

        ' Clicking FSBillRate while the saved order is "FSBillRate ASC" gives "FSBillRate DESC";
        ' clicking any other column gives that column with ASC.
        If Session("SFS_LastSortField") = e.SortExpression.ToString Then
            If Session("SFS_LastSortOrder") = "ASC" Then
                sOrder = e.SortExpression.ToString & " DESC"
            Else
                sOrder = e.SortExpression.ToString & " ASC"
            End If
        Else
            sOrder = e.SortExpression.ToString & " ASC"
        End If
        Dim CurrFSID As String = FSID.SelectedValue
        Session("SFS_OrderBySFS") = "ORDER BY " & sOrder
        ' This query selects every column and keeps it in Session("SFS_sSQL"), unlike the fixed
        ' column list used by fp_UpdateGrid.
        Session("SFS_sSQL") = "SELECT * FROM FeeScheduleDetail where FSID='" & CurrFSID & "' " & Session("SFS_OrderBySFS") & ";"
        Dim dt As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), _
                        CType(Session("SFS_sSQL"), String), CType(SFSGrid.CurrentPageIndex, Short), _
                        CType(Session("MaximumRecords_AC"), Integer), _
                        CType(0, Integer), False)
        BindGrid(SFSGrid, dt)
        ' Saving the new order means that fp_UpdateGrid and the next page load keep sorting the
        ' same way.
        gf_WriteSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_SFS", sOrder, True, Session("gs_UserID").ToUpper)
        ' The sort column also becomes the column that cmdFind_Click searches.
        Session("SortField") = e.SortExpression
        fp_ChangeFindCaption(e.SortExpression.ToString)

    End Sub

    Private Sub lnkDeleteSFS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDeleteSFS.Click
        fp_DeleteSFS()
    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteRecord()
    End Sub

    ''' <summary>
    ''' Reloads the schedule list after a deletion and keeps the selection close to where it was:
    ''' the same index unless the deleted entry was the last one, in which case the one before it is
    ''' selected.
    ''' </summary>
    Private Sub UpdatePage()
        Dim PColumn(1) As DataColumn
        Dim FindSFSID(0) As Object
        Dim LastIndex As Integer
        ' For example, with three schedules and index 2 (the last) deleted, index 1 is selected;
        ' deleting index 0 of three keeps index 0, which now shows the schedule that followed it.
        If FSID.SelectedIndex + 1 <> FSID.Items.Count Then
            LastIndex = FSID.SelectedIndex
        Else
            LastIndex = FSID.SelectedIndex - 1
        End If
        Dim SFSID As String = Session("NewSFSID")
        Dim SFS_sSQL As String = "SELECT FSID,FSName,Status FROM FeeSchedule ;"

        Dim SFS_Table As DataTable
        SFS_Table = gf_GetDataTable(con, SFS_sSQL, 0, 10, 5000, True)
        Session("FSTable") = SFS_Table
        ' Deleting the only schedule leaves the table empty, so the page switches to its
        ' no-records state.
        If SFS_Table.Rows.Count = 0 Then ' no service fee schedule exist in the database
            fp_NoRecordsFound()
        Else ' service fee schedule(s) exist in the database
            ' Display the FSID in the drop down.
            PColumn(0) = SFS_Table.Columns("FSID")
            SFS_Table.PrimaryKey = PColumn
            FSID.DataValueField = "FSID"
            FSID.DataSource = SFS_Table
            FSID.DataBind()
            FSID.SelectedIndex = LastIndex
            Dim CurrRow As DataRow
            FindSFSID(0) = FSID.SelectedItem
            CurrRow = SFS_Table.Rows.Find(FindSFSID)
            ' Update the SFS Description and SFS Status textbox
            TxtSFSName.Text = CurrRow("FSName").ToString
            Dim CurrFSID As String = FSID.SelectedValue
            Dim CurrStatus As String = CurrRow("Status").ToString
            If CurrStatus = "Active" Then
                SFSStatus.SelectedIndex = 0
            Else
                SFSStatus.SelectedIndex = 1
            End If

            fp_UpdateGrid()
            fp_CheckifSFSAssigned()
        End If
    End Sub
    ''' <summary>
    ''' Clears every entry control in the add/edit row, leaving both group drop-downs without a
    ''' selection.
    ''' </summary>
    Private Sub fp_Reset_Add_Edit_Record_Controls()


        cboNewEmpGID.SelectedIndex = -1
        cboNewActivityGID.SelectedIndex = -1
        txtEmp.Text = ""
        txtActivity.Text = ""
        txtNewBillRate.Text = ""
        txtNewBRMult.Text = ""
        txtNewCostRate.Text = ""
        txtNewCostRateMult.Text = ""
        txtNewOTMul.Text = ""
        txtNewMinHrs.Text = ""
        txtNewMemo.Text = ""
    End Sub
    ''' <summary>
    ''' Only a True argument has any effect: it shows the entry controls, enables Cancel, and
    ''' enables Delete, Update and Save according to the permissions in Session; False changes
    ''' nothing.
    ''' </summary>
    Private Sub fp_Hide_UnHideCombos(ByVal value As Boolean)

        If value = True Then
            cboNewEmpGID.Visible = True
            cboNewActivityGID.Visible = True
            lnkCancel.Enabled = True
            cmdCancel.Enabled = True
            txtEmp.Visible = True
            txtActivity.Visible = True

            If Session("SFS_AllowSFSRowDelete") = True Then
                lnkDelete.Enabled = True
            Else
                lnkDelete.Enabled = False
            End If
            If Session("SFS_AllowSFSRowDelete") = True Then
                cmdDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
            End If
            If Session("SFS_AllowUpdate") = True Then
                lnkUpdate.Enabled = True
            Else
                lnkUpdate.Enabled = False
            End If
            If Session("SFS_AllowUpdate") = True Then
                LnkSave.Enabled = True
            Else
                LnkSave.Enabled = False
            End If
            If Session("SFS_AllowUpdate") = True Then
                cmdUpdate.Enabled = True
            Else
                cmdUpdate.Enabled = False
            End If
            If Session("SFS_AllowUpdate") = True Then
                cmdSave.Enabled = True
            Else
                cmdSave.Enabled = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' Records the current name, status and schedule ID as the baseline for CheckNameStatusChange,
    ''' and enables adding rows when the user has update rights.
    ''' </summary>
    Private Sub Assignvals()

        Session("OrgDesc") = TxtSFSName.Text.Trim
        Session("OrgStatus") = SFSStatus.SelectedItem.Text.Trim
        Session("FSID") = FSID.SelectedItem.Text.Trim

        If Session("SFS_AllowUpdate") = True Then
            cmdAddNewRecord.Enabled = True
        Else
            cmdAddNewRecord.Enabled = False
        End If
        If Session("SFS_AllowUpdate") = True Then
            cmdNew.Enabled = True
        Else
            cmdNew.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Writes either the schedule name (when FieldName is "Desc") or, for any other value, the
    ''' status back to FeeSchedule for the schedule ID in Session("FSID"). Users without update
    ''' rights return at once, so their edits are never saved.
    ''' </summary>
    Private Sub UpdateSFSTable(ByVal FieldName As String)

        If Session("SFS_AllowUpdate") = False Then
            Exit Sub
        End If

        Dim FSID As String = Session("FSID")
        Dim sSQL As String = "UPDATE FeeSchedule SET "
        Dim sValue As String
        Try
            If FieldName = "Desc" Then      ' need to update the Description
                sSQL = sSQL & "FSName=? "
                sValue = TxtSFSName.Text.Trim
            Else ' Need to update the status
                sSQL = sSQL & "Status=? "
                sValue = SFSStatus.SelectedItem.Text.Trim
            End If
            sSQL = sSQL & "WHERE FSID=  '" & FSID & "';"
            Dim updatecmd As New OleDbCommand(sSQL.ToString, Session("cnGlobal"))
            ' The new name or status is the only "?" placeholder, so it is bound as the single
            ' positional parameter.
            updatecmd.Parameters.AddWithValue("@p0", sValue)
            updatecmd.ExecuteNonQuery()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Alert Message", "<script language=Javascript> alert('Data Save / Update Error' ); </script>")
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the schedule list and refreshes the name and status for the schedule at the current
    ''' index, without touching the detail grid.
    ''' </summary>
    Private Sub UpdateSFSinfo()
        Dim PColumn(1) As DataColumn
        Dim FindSFSID(0) As Object
        Dim CurrIndex As Integer = FSID.SelectedIndex
        Dim strSQL As String = "SELECT FSID,FSName,Status FROM FeeSchedule ;"
        Dim SFS_Table As DataTable
        SFS_Table = gf_GetDataTable(con, strSQL, 0, 10, 5000, True)
        Session("FSTable") = SFS_Table
        ' Display the FSID in the drop down.
        PColumn(0) = SFS_Table.Columns("FSID")
        SFS_Table.PrimaryKey = PColumn
        FSID.DataValueField = "FSID"
        FSID.DataSource = SFS_Table
        FSID.DataBind()
        FSID.SelectedIndex = CurrIndex
        Dim CurrRow As DataRow
        FindSFSID(0) = FSID.SelectedItem
        CurrRow = SFS_Table.Rows.Find(FindSFSID)
        ' Update the SFS Description and SFS Status textbox
        TxtSFSName.Text = CurrRow("FSName").ToString
        Dim CurrFSID As String = FSID.SelectedValue
        Dim CurrStatus As String = CurrRow("Status").ToString
        If CurrStatus = "Active" Then
            SFSStatus.SelectedIndex = 0
        Else
            SFSStatus.SelectedIndex = 1
        End If
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        LstReports.Visible = True
    End Sub


    ''' <summary>
    ''' The first report entry opens the report without costs, and any other entry opens the one
    ''' with cost; the list is hidden again afterwards.
    ''' </summary>
    Private Sub LstReports_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstReports.SelectedIndexChanged
        If LstReports.SelectedIndex = 0 Then
            gp_OpenReport("Service Fee Schedule Report", Session, Page, True, False)
        Else
            gp_OpenReport("Service Fee Schedule with cost", Session, Page, True, False)
        End If

        LstReports.Visible = False

    End Sub

    ''' <summary>
    ''' Clears this page's Session state before the client script leaves the page, so the next visit
    ''' reloads its cached tables.
    ''' </summary>
    Private Sub LnlClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnlClose.Click
        fp_ResetSessionVars()
        Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Close Window", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_Cancel()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_ResetSessionVars()
        Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Close Window", "<script language=Javascript> LogoutNavigator();</script>")
    End Sub

    ''' <summary>
    ''' Puts the page into its empty state: schedule, print and find controls are disabled, the grid
    ''' is hidden, a warning is shown and Session("NoRecords") is set so that a later postback can
    ''' restore the controls.
    ''' </summary>
    Private Sub fp_NoRecordsFound()

        cmdAddNewRecord.Enabled = False
        cmdNew.Enabled = False
        lnkDeleteSFS.Enabled = False
        cmdDeleteSFS.Enabled = False
        FSID.Enabled = False
        TxtSFSName.Enabled = False
        SFSStatus.Enabled = False
        lblScheduleID.Enabled = False
        lblScheduleDesc.Enabled = False
        lblScheduleStatus.Enabled = False
        lnkPrint.Enabled = False
        cmdPrint.Enabled = False
        lblWarning.Visible = True
        FSID.Items.Clear()
        TxtSFSName.Text = ""
        SFSGrid.Visible = False
        lblWarning.Text = "There are no existing Service Fee Schedule records in your datafile"
        Session("NoRecords") = True
        txtFind.Enabled = False
        cmdFind.Enabled = False

    End Sub

    ''' <summary>
    ''' Reverses fp_NoRecordsFound and clears Session("NoRecords") and Session("AlternateCheck"), so
    ''' the restore runs only once.
    ''' </summary>
    Private Sub fp_ReverseNoRecordsFound()

        cmdAddNewRecord.Enabled = True
        cmdNew.Enabled = True
        lnkDeleteSFS.Enabled = True
        cmdDeleteSFS.Enabled = True
        FSID.Enabled = True
        TxtSFSName.Enabled = True
        SFSStatus.Enabled = True
        lblScheduleID.Enabled = True
        lblScheduleDesc.Enabled = True
        lblScheduleStatus.Enabled = True
        lnkPrint.Enabled = True
        cmdPrint.Enabled = True
        lblWarning.Visible = False
        lblWarning.Text = ""
        SFSGrid.Visible = True
        Session("NoRecords") = False
        Session("AlternateCheck") = False
        txtFind.Enabled = True
        cmdFind.Enabled = True

    End Sub

    ''' <summary>
    ''' Sets the Find button caption for the column the grid is sorted by, using the custom employee
    ''' and activity labels where they apply, and marks find mode so that CheckFindMode keeps this
    ''' caption. Any unlisted column shows "Find Employee".
    ''' </summary>
    Private Sub fp_ChangeFindCaption(ByVal setText As String)
        Dim sCase As String = setText

        Select Case sCase
            Case "EmployeeID"
                cmdFind.Text = "Find " & Session("gs_Employee_CusLabels_0")
            Case "EGID"
                cmdFind.Text = "Find EGID"
            Case "ActivityID"
                cmdFind.Text = "Find Activity"
                ' This assignment replaces the caption from the line above, so the custom activity
                ' label is what is shown.
                cmdFind.Text = "Find " & Session("Activity_CustomLabel")
            Case "AGID"
                cmdFind.Text = "Find AGID"
            Case "AC_CostRate"
                cmdFind.Text = "Find Cost Rate"
            Case "FSBillRate"
                cmdFind.Text = "Find Bill Rate"
            Case "FSBRMarkup"
                cmdFind.Text = "Find BR Mult."
            Case "FSCostRate"
                cmdFind.Text = "Find Cost Rate"
            Case "FSDirectMulti"
                cmdFind.Text = "Find CR Mult."
            Case "FSOTMulti"
                cmdFind.Text = "Find OT Mult."
            Case "FSMinHours"
                cmdFind.Text = "Find Min Hrs"
            Case Else
                cmdFind.Text = "Find Employee"
        End Select
        Session("FindMode") = True
        cmdSave.Enabled = False
        LnkSave.Enabled = False
        cmdNew.Enabled = True
        cmdAddNewRecord.Enabled = True
    End Sub

    ''' <summary>
    ''' Filters the current schedule's detail rows by a substring match on the sort column, or on
    ''' EmployeeID when no sort column is set; an empty search box shows every row of the schedule.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        Try
            Dim ReportTable As New DataTable

            If txtFind.Text = "" Then
                Session("WhereClause") = ""
            ElseIf Session("SortField") <> "" Then
                ' Single quotes in the search text are doubled so they stay inside the SQL string
                ' literal; for example, O'Neil becomes O''Neil.
                Session("WhereClause") = " AND " & Session("SortField") & " like '%" & txtFind.Text.Trim.Replace("'", "''") & "%'"
            Else
                Session("WhereClause") = " AND EmployeeID like '%" & txtFind.Text.Trim.Replace("'", "''") & "%'"
            End If

            Dim adapter As New OleDbDataAdapter("Select * from FeeScheduleDetail where FSID='" & FSID.SelectedItem.Text.Trim & "'" & Session("WhereClause"), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))

            adapter.Fill(ReportTable)
            SFSGrid.DataSource = ReportTable
            ' When nothing matches, the grid is not rebound and keeps its previous rows while the
            ' alert explains how to clear the search.
            If CBool(ReportTable.Rows.Count) = False Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
            Else
                SFSGrid.DataBind()
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Alert Message", "<script language=Javascript> alert('Your search could not be completed.' ); </script>")
        End Try
    End Sub
    ''' <summary>
    ''' Outside find mode, the Find button goes back to searching employees by their custom label,
    ''' and the search column returns to EmployeeID.
    ''' </summary>
    Private Sub CheckFindMode()

        If Session("FindMode") = True Then
            Exit Sub
        Else
            cmdFind.Text = "Find " & Session("gs_Employee_CusLabels_0")
            Session("SortField") = "EmployeeID"
        End If

    End Sub


    ''' <summary>
    ''' Reads this screen's permission string for the user and turns it into flags, enabled states
    ''' and Session keys. Every permission starts as allowed and is only revoked when security is on
    ''' and the matching slot is 0. Users without access get a message and the response ends.
    ''' </summary>
    Private Sub fp_CheckSecurity(ByVal UID As String)

        If Session("MainSecurity_SFS") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If


        Dim iCount As Int16
        Dim sSecurityString As String
        Dim SecurityArray(7) As Byte
        Dim ctr As Int16

        Try
            b_AllowRead = True
            b_AllowUpdate = True
            b_AllowDeleteSFS = True
            b_AllowDeleteSFS_Row = True
            b_AllowAddNew = True
            b_AllowPrint = True
            Session("giSFS_SkipEmployeeControl") = True

            ' All eight slots default to 1 (allowed), so a short or missing security string grants
            ' the slots it does not cover.
            For iCount = 0 To 7
                SecurityArray(iCount) = "1"
            Next

            'get the security for the given user and the Service Fee Schedule Screen
            sSecurityString = gf_GetSecuritySettings(11, Session("gs_UserID"), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), True)

            ' The string is "|"-separated; each empty field "||" becomes "|1|", and the replace is
            ' repeated because one pass skips neighbours: "0|||1" becomes "0|1||1" after the first
            ' pass and "0|1|1|1" after the second.
            sSecurityString = sSecurityString.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

            ' Reads every second character on the assumption of single-digit fields; for example,
            ' "1|0|1" gives slots 0, 1 and 2 the values 1, 0 and 1.
            For iCount = 0 To CType(Len(Trim(sSecurityString)) - 1, Short) Step 2
                ' The reset and the parse are each wrapped, so a position past slot 7 or a
                ' character that is not a digit leaves the slot at its default or stops that read
                ' without ending the loop.
                Try
                    SecurityArray(ctr) = "1"
                Catch
                End Try
                Try
                    SecurityArray(ctr) = CByte(sSecurityString.Substring(iCount, 1))
                Catch
                End Try
                ctr += 1
            Next


            ' Slot order: 0 read, 1 update, 2 delete schedule, 3 add schedule, 4 delete row, 5
            ' print, 6 activity restriction.
            If Session("gb_SecurityOn") = True Then
                If SecurityArray(0) = 0 Then
                    b_AllowRead = False
                End If
                If SecurityArray(1) = 0 Then
                    b_AllowUpdate = False
                End If
                If SecurityArray(2) = 0 Then
                    b_AllowDeleteSFS = False
                End If
                If SecurityArray(3) = 0 Then
                    b_AllowAddNew = False
                End If
                If SecurityArray(4) = 0 Then
                    b_AllowDeleteSFS_Row = False
                End If
                If SecurityArray(5) = 0 Then
                    b_AllowPrint = False
                End If
                ' With fewer than five paid users, slot 6 is ignored and the activity list is
                ' never restricted; otherwise a 0 in slot 6 turns the restriction on in
                ' fp_BuildAJAXDataTables.
                If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                    Session("giSFS_SkipEmployeeControl") = True
                Else
                    If SecurityArray(6) = 0 Then
                        Session("giSFS_SkipEmployeeControl") = False
                    Else
                        Session("giSFS_SkipEmployeeControl") = True
                    End If
                End If
            End If

            If Not b_AllowRead Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<CENTER><br><br><br><br><br><br><br><br><br><FONT Face= 'Verdana' Color ='Navy'>You don't have BillQuick permissions to access this page.</B></FONT><br><P><P><FONT Face= 'Verdana' Color ='Navy' size='2'>Contact your administrator.<BR>Thank You!</FONT></CENTER>")
                Response.End()
            End If


            If b_AllowAddNew Then
                LnkAddNewSFS.Enabled = True
                Session("SFS_AddNew") = True
            Else
                LnkAddNewSFS.Enabled = False
                Session("SFS_AddNew") = False
            End If
            If b_AllowAddNew Then
                cmdAddNewSFS.Enabled = True
            Else
                cmdAddNewSFS.Enabled = False
            End If

            If b_AllowUpdate Then
                cmdAddNewRecord.Enabled = True
            Else
                cmdAddNewRecord.Enabled = False
            End If
            If b_AllowUpdate Then
                cmdNew.Enabled = True
            Else
                cmdNew.Enabled = False
            End If

            ' Update rights are copied to Session because the flags in this class are not kept
            ' between postbacks, while fp_Cancel, fp_AddNewMode and the other handlers need them
            ' on later requests.
            If b_AllowUpdate Then
                Session("SFS_AllowUpdate") = True
            Else
                Session("SFS_AllowUpdate") = False
            End If


            If b_AllowDeleteSFS Then
                lnkDeleteSFS.Enabled = True
            Else
                lnkDeleteSFS.Enabled = False
            End If
            If b_AllowDeleteSFS Then
                cmdDeleteSFS.Enabled = True
            Else
                cmdDeleteSFS.Enabled = False
            End If
            If b_AllowPrint Then
                lnkPrint.Enabled = True
            Else
                lnkPrint.Enabled = False
            End If
            If b_AllowPrint Then
                cmdPrint.Enabled = True
            Else
                cmdPrint.Enabled = False
            End If

            ' Row deletion rights are read from Session by fp_Hide_UnHideCombos whenever a row is
            ' selected for editing.
            If b_AllowDeleteSFS_Row Then
                Session("SFS_AllowSFSRowDelete") = True
            Else
                Session("SFS_AllowSFSRowDelete") = False
            End If


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Renames the employee and activity grid headers (columns 1 and 3) and their labels when the
    ''' user has custom labels that differ from the defaults.
    ''' </summary>
    Private Sub fp_AssignCustomLabels()
        If Session("gs_Employee_CusLabels_0") <> "Employee" Then
            SFSGrid.Columns(1).HeaderText = Session("gs_Employee_CusLabels_0")
            LblEmp.Text = Session("gs_Employee_CusLabels_0")
        End If
        If Session("Activity_CustomLabel") <> "Activity" Then
            SFSGrid.Columns(3).HeaderText = Session("Activity_CustomLabel")
            lblActivity.Text = Session("Activity_CustomLabel")
        End If
    End Sub

    ''' <summary>
    ''' Sets fixed inline widths and heights on the entry controls, the lists and the grid.
    ''' </summary>
    Private Sub fp_HardCodeControlwidth()
        txtEmp.Style.Add("WIDTH", "137")
        txtActivity.Style.Add("WIDTH", "137")
        cboNewEmpGID.Style.Add("WIDTH", "137")
        cboNewActivityGID.Style.Add("WIDTH", "137")
        txtNewBillRate.Style.Add("WIDTH", "66")
        txtNewBRMult.Style.Add("WIDTH", "66")
        txtNewCostRate.Style.Add("WIDTH", "66")
        txtNewCostRateMult.Style.Add("WIDTH", "66")
        txtNewOTMul.Style.Add("WIDTH", "66")
        txtNewMinHrs.Style.Add("WIDTH", "66")
        txtNewMemo.Style.Add("WIDTH", "296")
        txtNewMemo.Style.Add("HEIGHT", "58")
        LstReports.Style.Add("HEIGHT", "40")
        LstReports.Style.Add("WIDTH", "184")
        FSID.Style.Add("WIDTH", "168")
        TxtSFSName.Style.Add("WIDTH", "249")
        SFSStatus.Style.Add("WIDTH", "98")
        SFSGrid.Style.Add("WIDTH", "785")
        LstReports.Style.Add("WIDTH", "184")
        txtFind.Style.Add("WIDTH", "120")
        cmdFind.Style.Add(" WIDTH", "144")

    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_NewRecord()
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_UpdateRecord()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteRecord()
    End Sub

    Private Sub cmdDeleteSFS_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDeleteSFS.Click
        fp_DeleteSFS()
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        LstReports.Visible = True

    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_Cancel()
    End Sub
    ''' <summary>
    ''' Clears the cached tables, flags and snapshots this page keeps in Session, so the next visit
    ''' reloads the schedule list and the lookup tables from the database.
    ''' </summary>
    Private Sub fp_ResetSessionVars()
        Session("FSTable") = Nothing
        Session("OrgDesc") = Nothing
        Session("OrgStatus") = Nothing
        Session("FSID") = Nothing
        Session("NoRecords") = Nothing
        Session("AlternateCheck") = Nothing
        Session("ShowNewInfo") = Nothing
        Session("NewSFSID") = Nothing
        Session("FSTable") = Nothing
        Session("FindMode") = Nothing
        Session("SFSDeleted") = Nothing
        Session("UpdateSFSDetail") = Nothing
        Session("CurrentFSID") = Nothing
        Session("FSEmp_Table") = Nothing
        Session("FSEmpGrp_Table") = Nothing
        Session("FSActivityGrp_Table") = Nothing
        Session("FSActivityGrp_Table") = Nothing
        Session("FSActivity_Table") = Nothing
        Session("FSCounter") = Nothing
        Session("FSEmp_Table") = Nothing
        Session("FSEmpGrp_Table") = Nothing
        Session("SFS_LastSortField") = Nothing
        Session("SFS_OrderBySFS") = Nothing
        Session("SortField") = Nothing
        Session("SFS_AllowSFSRowDelete") = Nothing
        Session("SFS_AllowUpdate") = Nothing
        Session("OrgBR") = Nothing
        Session("OrgCR") = Nothing
        Session("FeeSchSEmpTable") = Nothing
        Session("FeeSch_EmployeeFilterList") = Nothing
        Session("FeeSchActivityTable") = Nothing
        Session("FeeSch_ACTFilterList") = Nothing
    End Sub

    ''' <summary>
    ''' Returns the label of the first non-empty numeric field that Convert.ToDecimal cannot parse,
    ''' or an empty string when all of them parse. The label is set before each conversion, so the
    ''' catch returns the failing field's name; for example, a valid bill rate and a multiplier of
    ''' "x" give "Bill Rate Multiplier". The memo is not checked.
    ''' </summary>
    Private Function fp_CheckNonNumericValues() As String
        Dim strLabel As String = String.Empty
        Dim strOutput As String = String.Empty

        Try
            If txtNewBillRate.Text.Trim <> "" Then

                strLabel = "Bill Rate"
                Dim dblCheck As Decimal = System.Convert.ToDecimal(txtNewBillRate.Text.Trim)
            End If
            If txtNewBRMult.Text.Trim <> "" Then
                strLabel = "Bill Rate Multiplier"
                Dim dblCheck As Decimal = System.Convert.ToDecimal(txtNewBRMult.Text.Trim)
            End If
            If txtNewCostRateMult.Text.Trim <> "" Then
                strLabel = "Cost Rate Multiplier"
                Dim dblCheck As Decimal = System.Convert.ToDecimal(txtNewCostRateMult.Text.Trim)
            End If
            If txtNewCostRate.Text.Trim <> "" Then
                strLabel = "Cost Rate"
                Dim dblCheck As Decimal = System.Convert.ToDecimal(txtNewCostRate.Text.Trim)
            End If
            If txtNewMinHrs.Text.Trim <> "" Then
                strLabel = "Minimum Hours"
                Dim dblCheck As Decimal = System.Convert.ToDecimal(txtNewMinHrs.Text.Trim)
            End If
            If txtNewOTMul.Text.Trim <> "" Then
                strLabel = "Over Time Multiplier"
                Dim dblCheck As Decimal = System.Convert.ToDecimal(txtNewOTMul.Text.Trim)
            End If
        Catch ex As Exception
            Return strLabel
        End Try

        Return strOutput
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveRecord()
    End Sub

    Private Sub LnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkSave.Click
        fp_SaveRecord()
    End Sub


    ''' <summary>
    ''' Looks up the employee's master bill or cost rate: "BR" returns the bill rate and any other
    ''' value returns the cost rate. An unknown employee or a non-numeric rate raises an exception,
    ''' which is rethrown to the caller.
    ''' </summary>
    Private Function fp_GetRateforEmp(ByVal Emp As String, ByVal RateType As String) As Double
        Dim strEmp As String = Emp.Trim
        Dim BR As Double
        Dim CR As Double

        Dim strSQL As String = "Select EmpBillRate,EmpCostRate from Employee where EmployeeID='" & strEmp & "';"
        Try
            Dim dt As DataTable = gf_GetDataTable(con, strSQL, 0, 10, 5000, True)
            BR = CDbl(dt.Rows(0)("EmpBillRate").ToString)
            CR = CDbl(dt.Rows(0)("EmpCostRate").ToString)

            If RateType = "BR" Then
                Return BR
            Else
                Return CR
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Compares the posted name and status with the baseline in Session and writes only the fields
    ''' that changed, then moves the baseline to the current values.
    ''' </summary>
    Private Sub CheckNameStatusChange()
        Dim RecOrgDesc As String = Session("OrgDesc")
        Dim RecOrgStatus As String = Session("OrgStatus")
        Dim NewRecDesc As String = TxtSFSName.Text.Trim
        Dim NewRecStatus As String = SFSStatus.SelectedItem.Text.Trim
        If NewRecDesc = RecOrgDesc And NewRecStatus = RecOrgStatus Then
            Exit Sub
        End If
        ' After a schedule is deleted, UpdatePage shows another schedule without refreshing the
        ' baseline; skipping the write here stops that schedule's name from being saved under the
        ' deleted schedule's ID.
        If Session("SFSDeleted") = False Then
            If NewRecDesc <> RecOrgDesc Or NewRecStatus <> RecOrgStatus Then
                If NewRecDesc <> RecOrgDesc Then
                    UpdateSFSTable("Desc")
                    If NewRecStatus <> RecOrgStatus Then
                        UpdateSFSTable("Status")
                    End If
                Else
                    UpdateSFSTable("Status")
                End If
            End If
        End If
        Session("OrgDesc") = TxtSFSName.Text
        Session("OrgStatus") = SFSStatus.Text
    End Sub

    ''' <summary>
    ''' Builds the employee and activity lookup tables that the type-ahead text boxes use and stores
    ''' them in Session. Each row is a single "ID;. description" string; for example, employee E01
    ''' named Ann Lee becomes "E01;. Ann Lee". When chkFilters is checked, both lists are narrowed
    ''' to the user's saved filter lists.
    ''' </summary>
    Private Sub fp_BuildAJAXDataTables()

        Dim SQL As String = String.Empty
        SQL = "SELECT EmployeeID + ';. ' + EmpFName + ' ' + EmpLName as ID FROM Employee "
        SQL = SQL & "WHERE Status='Active'"                 ' only active employees
        If chkFilters.Checked = True Then
            Session("FeeSch_EmployeeFilterList") = gf_GetSettings(con, "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
            If Session("FeeSch_EmployeeFilterList") <> "" Then
                ' The saved filter setting is inserted as it is into an IN list, so it must
                ' already be a comma-separated list of quoted IDs.
                SQL += "AND (EmployeeID IN(" & Session("FeeSch_EmployeeFilterList") & ")) "
            End If
        End If
        Dim SFS_EmpTable As DataTable = gf_GetDataTable(con, SQL, 0, 10, 5000, True)
        Session("FeeSchSEmpTable") = SFS_EmpTable
        SFS_EmpTable = Nothing

        SQL = "SELECT ActivityID + ';. ' + ActivityDescription as ID FROM Activity "
        ' When security is on, the restriction flag is off and the user is not SUPERVISOR, only
        ' activities listed for this user in EmployeeControl with ControlType 2 are offered.
        If (Session("giSFS_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
            SQL += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
            SQL = SQL & " ON Activity.ActivityID = EC.ControlID "
        End If
        SQL = SQL & " WHERE IsInActive=0 "
        Session("FeeSch_ACTFilterList") = gf_GetSettings(con, "ACTIVITY_FILTERS", "", True, UCase(Session("gs_UserID")))
        If chkFilters.Checked = True Then
            If Session("FeeSch_ACTFilterList") <> "" Then
                SQL += "AND (ActivityID IN(" & Session("FeeSch_ACTFilterList") & ")) "
            End If
        End If

        Dim SFS_ACTTable As DataTable = gf_GetDataTable(con, SQL, 0, 10, 5000, True)
        Session("FeeSchActivityTable") = SFS_ACTTable    ' set session variable to the activity table
        SFS_ACTTable = Nothing

    End Sub

    ''' <summary>
    ''' Fills the rates when an employee is typed or picked: it looks the ID up in the cached
    ''' employee table, and an unknown ID clears the box. Delete stays disabled, and Update or Save
    ''' is disabled depending on whether the page is adding or editing.
    ''' </summary>
    Protected Sub txtEmp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmp.TextChanged
        fp_Hide_UnHideCombos(True)
        lnkDelete.Enabled = False
        cmdDelete.Enabled = False
        If Session("UpdateSFSDetail") = False Then
            lnkUpdate.Enabled = False
            cmdUpdate.Enabled = False
        Else
            cmdSave.Enabled = False
            LnkSave.Enabled = False
        End If


        If txtEmp.Text = "" Then
            txtNewBillRate.Text = ""
        Else
            ' Builds the same cached table as SFSGrid_SelectedIndexChanged, including
            ' CostRatewithOHF, which is the cost rate multiplied by the overhead factor.
            Dim strSQL As String = "Select EmployeeID,EmpBillRate,EmpCostRate,EmpCostRate*OverheadFactor as CostRatewithOHF from Employee ORDER By EmployeeID;"
            Dim EmpTable As DataTable
            If Not Session("FSEmp_Table") Is Nothing Then
                EmpTable = Session("FSEmp_Table")
            Else
                EmpTable = gf_GetDataTable(con, strSQL, 0, 10, 5000, True)
                Session("FSEmp_Table") = EmpTable
            End If
            Dim PColumn(1) As DataColumn
            PColumn(0) = EmpTable.Columns("EmployeeID")
            ' A primary key on EmployeeID is needed before Rows.Find can look up the typed ID.
            EmpTable.PrimaryKey = PColumn
            Dim FindValue(0) As Object
            FindValue(0) = txtEmp.Text
            Dim CurrRow As DataRow = EmpTable.Rows.Find(FindValue)

            If CurrRow Is Nothing Then
                txtEmp.Text = ""
            Else
                ' The cost rate box shows the rate with overhead, while OrgCR keeps the plain cost
                ' rate used by the multipliers; for example, EmpCostRate 40 with OverheadFactor
                ' 1.5 shows 60 and stores 40.
                txtNewBillRate.Text = CurrRow("EmpBillRate").ToString
                txtNewCostRate.Text = CurrRow("CostRatewithOHF").ToString
                Session("OrgBR") = txtNewBillRate.Text
                Session("OrgCR") = CurrRow("EmpCostRate").ToString
                ' Old multipliers are cleared so that they are not applied to the new employee's
                ' rates.
                txtNewBRMult.Text = ""
                txtNewCostRateMult.Text = ""
                If cboNewEmpGID.Items.Count > 0 Then
                    ' Choosing an employee deselects any employee group, since a row stores one or
                    ' the other.
                    cboNewEmpGID.SelectedIndex = 0
                    If Session("NewRecord") = True Then
                        Session("RecallIndex") = txtEmp.Text
                        Session("BRvalue") = txtNewBillRate.Text
                        Session("CRvalue") = txtNewCostRate.Text
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the entry row and inserts a new detail row for the current schedule. It needs
    ''' numeric fields, an employee or an employee group, and an activity or an activity group; a
    ''' failed check shows an alert and leaves the entry in place.
    ''' </summary>
    Private Sub fp_SaveRecord()
        Dim st As String = fp_CheckNonNumericValues()
        If st <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "MyWin", "<script language=Javascript>alert ('Please enter a Numeric value for'+' " & st & "')</script>")
            fp_Hide_UnHideCombos(True)
            lnkUpdate.Enabled = False
            cmdUpdate.Enabled = False
            Exit Sub
        End If
        If (txtEmp.Text = "" And cboNewEmpGID.SelectedIndex = 0) Or (txtActivity.Text = "" And cboNewActivityGID.SelectedIndex = 0) Then
            If txtEmp.Text = "" And cboNewEmpGID.SelectedIndex = 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "MyWin", "<script language=Javascript>alert ('Please choose an " & Session("gs_Employee_CusLabels_0") & " or " & Session("gs_Employee_CusLabels_0") & " Group')</script>")
                fp_Hide_UnHideCombos(True)
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "MyWin", "<script language=Javascript>alert ('Please choose an  " & Session("Activity_CustomLabel") & " or " & Session("Activity_CustomLabel") & " Group')</script>")
                fp_Hide_UnHideCombos(True)
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
            End If
            Exit Sub
        Else
            Try
                ' Saves the Added Record to the Table
                Dim strSQL As String = "Select * from FeeScheduledetail where 1=2 ;"
                Dim adapter As New OleDbDataAdapter(strSQL, CType(Session("CnGlobal"), OleDb.OleDbConnection))
                Dim ds As New DataTable
                Dim bldr As New OleDbCommandBuilder(adapter)
                adapter.Fill(ds)
                Dim row As DataRow = ds.NewRow
                ' A typed employee or activity takes priority over a selected group; the other
                ' column of each pair is set to NULL.
                If txtEmp.Text <> "" Then
                    row("EmployeeId") = txtEmp.Text.Trim
                    row("EGID") = DBNull.Value
                Else
                    row("EGID") = cboNewEmpGID.SelectedValue.Trim
                    row("EmployeeId") = DBNull.Value
                End If
                If txtActivity.Text <> "" Then
                    row("ActivityId") = txtActivity.Text.Trim
                    row("AGID") = DBNull.Value
                Else
                    row("AGID") = cboNewActivityGID.SelectedValue.Trim
                    row("ActivityId") = DBNull.Value
                End If
                Dim BillRateAmt As Double
                ' The bill rate on insert is derived from the typed bill rate: a cost rate
                ' multiplier gives orgCR times that multiplier, a bill rate multiplier gives the
                ' typed rate times it, and otherwise the typed rate is stored. For example, 100
                ' with a multiplier of 1.1 stores 110.
                If txtNewBillRate.Text.Trim <> "" Then
                    If txtEmp.Text <> "" Then

                        If txtNewCostRateMult.Text.Trim = "" Then
                            If txtNewBRMult.Text.Trim <> "" Then
                                BillRateAmt = CDbl(txtNewBillRate.Text.Trim) * CDbl(txtNewBRMult.Text.Trim)
                                row("FSBillRate") = BillRateAmt
                            Else
                                row("FSBillRate") = CDbl(txtNewBillRate.Text.Trim)
                            End If
                        Else
                            BillRateAmt = CDbl(Session("orgCR")) * CDbl(txtNewCostRateMult.Text.Trim)
                            row("FSBillRate") = BillRateAmt
                        End If

                    Else
                        row("FSBillRate") = CDbl(txtNewBillRate.Text.Trim)
                    End If
                Else
                    row("FSBillRate") = DBNull.Value
                End If
                If txtNewBRMult.Text.Trim <> "" And txtNewCostRateMult.Text.Trim = "" Then
                    row("FSBRMarkup") = CDbl(txtNewBRMult.Text.Trim)
                Else
                    row("FSBRMarkup") = DBNull.Value
                End If
                If txtNewCostRate.Text.Trim <> "" Then
                    row("FSCostRate") = CDbl(txtNewCostRate.Text.Trim)
                Else
                    row("FSCostRate") = DBNull.Value
                End If
                If txtNewOTMul.Text.Trim <> "" Then
                    row("FSOTMulti") = CDbl(txtNewOTMul.Text.Trim)
                Else
                    row("FSOTMulti") = DBNull.Value
                End If

                If txtNewMinHrs.Text.Trim <> "" Then
                    row("FSMinHours") = CDbl(txtNewMinHrs.Text.Trim)
                Else
                    row("FSMinHours") = DBNull.Value
                End If
                ' The schedule ID comes from Session("CurrentFSID"), which fp_NewRecord and
                ' fp_FillEmployeeActivityDropDDS set from the selected schedule.
                row("FSID") = Session("CurrentFSID")
                row("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                If txtNewMemo.Text.Trim <> "" Then
                    row("FSMemo") = txtNewMemo.Text.Trim
                Else
                    row("FSMemo") = DBNull.Value
                End If

                If txtNewCostRateMult.Text.Trim <> "" Then
                    row("FSDirectMulti") = CDbl(txtNewCostRateMult.Text.Trim)
                Else
                    row("FSDirectMulti") = DBNull.Value
                End If

                ' A new GUID becomes the row key; SFSGrid_SelectedIndexChanged, UpdateSFSDetail
                ' and fp_DeleteRecord all find rows by it.
                Dim giid As Guid = Guid.NewGuid()
                row("FSCounter") = giid
                ds.Rows.Add(row)
                adapter.Update(ds)
                fp_UpdateGrid()

                ' put the form in Add Mode
                fp_AddNewMode()

            Catch ex As Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Alert Message", "<script language=Javascript> alert('Data Save / Update Error' ); </script>")
            End Try
        End If
        ' Whether the insert succeeded or failed, Save is disabled and New is enabled, so adding
        ' another row starts with New.
        cmdSave.Enabled = False
        LnkSave.Enabled = False
        cmdAddNewRecord.Enabled = True
        cmdNew.Enabled = True

    End Sub

    ''' <summary>
    ''' Checks the same rules as fp_SaveRecord, then updates the row only when the page is in edit
    ''' mode after a grid selection, and returns the entry row to add mode.
    ''' </summary>
    Private Sub fp_UpdateRecord()
        Dim strTest As String = fp_CheckNonNumericValues()
        If strTest <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "MyWin", "<script language=Javascript>alert ('Please enter a Numeric value for'+' " & strTest & "')</script>")
            fp_Hide_UnHideCombos(True)
            LnkSave.Enabled = False
            cmdSave.Enabled = False
            Exit Sub
        End If
        If (txtEmp.Text = "" And cboNewEmpGID.SelectedIndex = 0) Or (txtActivity.Text = "" And cboNewActivityGID.SelectedIndex = 0) Then
            If txtEmp.Text = "" And cboNewEmpGID.SelectedIndex = 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "MyWin", "<script language=Javascript>alert ('Please choose an Employee or Employee Group ' )</script>")
                fp_Hide_UnHideCombos(True)
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "MyWin", "<script language=Javascript>alert ('Please choose an Activity or Activity Group  ')</script>")
                fp_Hide_UnHideCombos(True)
            End If
            Exit Sub
        Else
            ' Outside edit mode there is no selected FSCounter, so no update is attempted.
            If Session("UpdateSFSDetail") = True Then
                UpdateSFSDetail()
            End If
            lnkUpdate.Enabled = False
            cmdUpdate.Enabled = False
            cmdAddNewRecord.Enabled = True
            cmdNew.Enabled = True

            ' put the form in Add Mode
            fp_AddNewMode()
        End If

    End Sub
    ''' <summary>
    ''' Starts a new detail row: it leaves edit mode, clears the entry controls, binds both group
    ''' lists with a blank first entry, enables Save and records the target schedule in
    ''' Session("CurrentFSID").
    ''' </summary>
    Private Sub fp_NewRecord()
        Session("UpdateSFSDetail") = False
        fp_Reset_Add_Edit_Record_Controls()
        fp_Hide_UnHideCombos(True)
        lnkDelete.Enabled = False
        cmdDelete.Enabled = False
        lnkUpdate.Enabled = False
        cmdUpdate.Enabled = False
        Session("CurrentFSID") = FSID.SelectedValue.Trim
        Dim strsql As String = "Select EmployeeID,EmpBillRate,EmpCostRate,EmpCostRate*OverheadFactor as CostRatewithOHF from Employee  ORDER By EmployeeID;"
        Dim EmpTable As DataTable
        If Not Session("FSEmp_Table") Is Nothing Then
            EmpTable = Session("FSEmp_Table")
        Else
            EmpTable = gf_GetDataTable(con, strsql, 0, 10, 5000, True)
            Session("FSEmp_Table") = EmpTable
        End If

        strsql = "Select EGID from EmployeeGroup where IsInActive <> -1;"
        Dim EmpGrpTable As DataTable
        If Not Session("FSEmpGrp_Table") Is Nothing Then
            EmpGrpTable = Session("FSEmpGrp_Table")
        Else
            EmpGrpTable = gf_GetDataTable(con, strsql, 0, 10, 5000, True)
            Session("FSEmpGrp_Table") = EmpGrpTable
        End If
        cboNewEmpGID.DataValueField = "EGID"
        cboNewEmpGID.DataSource = EmpGrpTable
        cboNewEmpGID.DataBind()
        cboNewEmpGID.Items.Insert(0, "")

        strsql = "Select AGID from ActivityGroup where IsInActive <>-1;"
        Dim ActivityGrpTable As DataTable
        If Not Session("FSActivityGrp_Table") Is Nothing Then
            ActivityGrpTable = Session("FSActivityGrp_Table")
        Else
            ActivityGrpTable = gf_GetDataTable(con, strsql, 0, 10, 5000, True)
            Session("FSActivityGrp_Table") = ActivityGrpTable
        End If
        cboNewActivityGID.DataValueField = "AGID"
        cboNewActivityGID.DataSource = ActivityGrpTable
        cboNewActivityGID.DataBind()

        cboNewActivityGID.Items.Insert(0, "")
        cmdSave.Enabled = True
        LnkSave.Enabled = True

        fp_Reset_Add_Edit_Record_Controls()
        ' Marks add mode so that txtEmp_TextChanged records the picked employee and its rates in
        ' Session.
        Session("NewRecord") = True
    End Sub

    ''' <summary>
    ''' Deletes the detail row last loaded by a grid selection, identified by Session("FSCounter"),
    ''' then reloads the grid and returns to add mode.
    ''' </summary>
    Private Sub fp_DeleteRecord()
        Dim FSCounter As String = Session("FSCounter")
        Dim sSQL As String = "DELETE FROM FeeScheduleDetail WHERE FSCounter='" & FSCounter & "';"
        con = CType(Session("cnGlobal"), OleDbConnection)
        Dim deletecmd As New OleDbCommand(sSQL, con)
        deletecmd.ExecuteNonQuery()
        fp_UpdateGrid()
        cmdAddNewRecord.Enabled = True
        cmdNew.Enabled = True
        fp_AddNewMode()
    End Sub
    ''' <summary>
    ''' Deletes the selected schedule and its detail rows and blanks the schedule on every project
    ''' that used it. Each command runs on its own in that order, so a failure alerts the user after
    ''' any earlier commands have already run.
    ''' </summary>
    Private Sub fp_DeleteSFS()
        Dim sSQL As String = String.Empty
        Dim sSQL1 As String = "DELETE FROM FeeSchedule WHERE FSID='" & FSID.SelectedItem.Text.Trim & "';"
        Dim sSQL2 As String = "DELETE FROM FeeScheduleDetail WHERE FSID='" & FSID.SelectedItem.Text.Trim & "';"

        ' need to remove assigned SFS from project table
        sSQL = "UPDATE Project "
        sSQL = sSQL & "SET FSID = '' "
        sSQL = sSQL & "WHERE FSID = '" & FSID.SelectedItem.Text.Trim & "';"

        Try
            con = CType(Session("cnGlobal"), OleDbConnection)
            Dim deletecmd As New OleDbCommand(sSQL1, con)
            Dim deletecm2 As New OleDbCommand(sSQL2, con)

            Dim updatecmd As New OleDbCommand(sSQL, con)
            deletecmd.ExecuteNonQuery()
            deletecm2.ExecuteNonQuery()
            updatecmd.ExecuteNonQuery()
            ' Reloads the list and selection before the flag is set, so CheckNameStatusChange
            ' skips saving on the next postback.
            UpdatePage()
            Session("SFSDeleted") = True
            fp_AddNewMode()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ServiceFeeSchedule), "Alert Message", "<script language=Javascript> alert('Data Save / Update Error' ); </script>")
        End Try
    End Sub

    ''' <summary>
    ''' Leaves edit mode and returns the entry row to add mode, with add buttons enabled only for
    ''' users with update rights.
    ''' </summary>
    Private Sub fp_Cancel()
        If Session("SFS_AllowUpdate") = True Then
            cmdAddNewRecord.Enabled = True
        Else
            cmdAddNewRecord.Enabled = False
        End If
        If Session("SFS_AllowUpdate") = True Then
            cmdNew.Enabled = True
        Else
            cmdNew.Enabled = False
        End If
        Session("UpdateSFSDetail") = False
        fp_AddNewMode()
    End Sub

    ''' <summary>
    ''' Writes "True" or "False" into TxtFSAssigned depending on whether any project references the
    ''' selected schedule; if the count query fails, the previous text stays.
    ''' </summary>
    Private Sub fp_CheckifSFSAssigned()
        Dim strSQL As String = "select count(*) from Project where FSID='" & FSID.SelectedItem.Text.Trim & "';"
        Try

            con = CType(Session("cnGlobal"), OleDbConnection)
            Dim cmd As New OleDbCommand(strSQL, con)
            If cmd.ExecuteScalar > 0 Then
                TxtFSAssigned.Text = CStr(True)
            Else
                TxtFSAssigned.Text = CStr(False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the lookup tables with or without the saved filters, then resets the entry row.
    ''' </summary>
    Protected Sub chkFilters_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        fp_BuildAJAXDataTables()
        fp_Hide_UnHideCombos(True)
        fp_AddNewMode()
    End Sub

    ''' <summary>
    ''' Clears the entry row, enables Save for users with update rights, disables Update and Delete,
    ''' and rebinds the group lists, which also refreshes Session("CurrentFSID").
    ''' </summary>
    Private Sub fp_AddNewMode()

        txtEmp.Visible = True
        txtActivity.Visible = True
        cboNewEmpGID.Visible = True
        cboNewActivityGID.Visible = True

        txtEmp.Text = ""
        txtActivity.Text = ""
        cboNewEmpGID.SelectedIndex = -1
        cboNewActivityGID.SelectedIndex = -1
        txtNewBillRate.Text = ""
        txtNewBRMult.Text = ""
        txtNewCostRate.Text = ""
        txtNewCostRateMult.Text = ""
        txtNewOTMul.Text = ""
        txtNewMinHrs.Text = ""
        txtNewMemo.Text = ""

        If Session("SFS_AllowUpdate") = True Then
            LnkSave.Enabled = True
        Else
            LnkSave.Enabled = False
        End If
        If Session("SFS_AllowUpdate") = True Then
            cmdSave.Enabled = True
        Else
            cmdSave.Enabled = False
        End If


        ' disable delete / Update button
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        fp_FillEmployeeActivityDropDDS()

    End Sub
    ''' <summary>
    ''' Binds both group drop-downs from the cached group tables with a blank first entry and
    ''' selects that blank, which the save and update checks read as "no group".
    ''' </summary>
    Private Sub fp_FillEmployeeActivityDropDDS()
        ' Fill in the Employee Group and Activity Group drop downs
        Dim strsql As String = String.Empty

        strsql = "Select EGID from EmployeeGroup where IsInActive <> -1;"
        Dim EmpGrpTable As DataTable
        If Not Session("FSEmpGrp_Table") Is Nothing Then
            EmpGrpTable = Session("FSEmpGrp_Table")
        Else
            EmpGrpTable = gf_GetDataTable(con, strsql, 0, 10, 5000, True)
            Session("FSEmpGrp_Table") = EmpGrpTable
        End If
        cboNewEmpGID.DataValueField = "EGID"
        cboNewEmpGID.DataSource = EmpGrpTable
        cboNewEmpGID.DataBind()
        cboNewEmpGID.Items.Insert(0, "")
        cboNewEmpGID.SelectedIndex = 0
        strsql = "Select AGID from ActivityGroup where IsInActive <> -1;"
        Dim ActivityGrpTable As DataTable
        If Not Session("FSActivityGrp_Table") Is Nothing Then
            ActivityGrpTable = Session("FSActivityGrp_Table")
        Else
            ActivityGrpTable = gf_GetDataTable(con, strsql, 0, 10, 5000, True)
            Session("FSActivityGrp_Table") = ActivityGrpTable
        End If
        cboNewActivityGID.DataValueField = "AGID"
        cboNewActivityGID.DataSource = ActivityGrpTable
        cboNewActivityGID.DataBind()
        cboNewActivityGID.Items.Insert(0, "")
        cboNewActivityGID.SelectedIndex = 0


        ' Keeps the schedule that new rows are saved under in step with the drop-down after every
        ' selection change or reset.
        Session("CurrentFSID") = FSID.SelectedValue

    End Sub

    ''' <summary>
    ''' Runs after all event handlers, so the assign and delete scripts always match the schedule
    ''' that is finally selected; inactive schedules cannot be assigned to projects.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            If FSID.SelectedIndex <> -1 Then
                If ff_CheckInActiveScheduleID() = False Then
                    cmdAssign.Enabled = True
                    LnkAssign.Enabled = True
                    ' The schedule ID is URL-encoded for the query string and then
                    ' JavaScript-encoded because it sits inside a quoted script string.
                    Dim ls_EncodedID As String = HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(FSID.SelectedItem.Text))
                    cmdAssign.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=SFS&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=70,left=70,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();return false;")
                    LnkAssign.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=SFS&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=70,left=70,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();return false;")
                    cmdAssign.ToolTip = "Assign Service Fee Schedule"
                Else
                    cmdAssign.Attributes.Remove("onclick")
                    LnkAssign.Attributes.Remove("onclick")
                    cmdAssign.ToolTip = "Cannot Assign InActive Service Fee Schedule"
                    cmdAssign.Enabled = False
                    LnkAssign.Enabled = False
                End If
            End If
            ' The delete confirmation is attached only while there are schedules, and removed when
            ' the list is empty.
            If FSID.Items.Count > 0 Then
                cmdDeleteSFS.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete The Selected SFS ?');return false;")
                lnkDeleteSFS.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete The Selected SFS ?');return false;")
            Else
                cmdDeleteSFS.Attributes.Remove("onclick")
                lnkDeleteSFS.Attributes.Remove("onclick")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the selected schedule's status is anything other than "Active". If the
    ''' query throws, the catch returns nothing and the function yields False, so the schedule is
    ''' treated as active.
    ''' </summary>
    Private Function ff_CheckInActiveScheduleID() As Boolean
        Dim cmdIsAvailable As OleDbCommand = Nothing
        Try
            cmdIsAvailable = New OleDbCommand("SELECT Count(*) FROM FeeSchedule WHERE FSID='" & FSID.SelectedItem.Text & "' AND status<>'Active'", CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            If cmdIsAvailable.ExecuteScalar > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        Finally
            cmdIsAvailable.Dispose()
            cmdIsAvailable = Nothing
        End Try
    End Function

End Class
