' Guards the client page and sets it up on each load. The Load handler checks the stored session
' ID and the client-page permission; if either check fails, it writes a message and ends the
' response. On the first request it then applies security, the sort order, the custom column
' headers and the grid. On every request the general-tab routine sets focus and enabling from
' Session("ClientMode"), applies general-tab security and labels on first load, and rebuilds the
' project and employee lookup tables kept in session. Session keys carry the state shared with the
' rest of the class. The mode checks run after the security settings so they override them.
Partial Public Class Client
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        '** Check for Session Time Out
        If Session("ID") <> Me.Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Response.End stops processing, so none of the setup below runs for an expired
            ' session.
            Response.End()
        End If

        '** Check Security for this Page
        If Session("MainSecurity_CLIENT") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        '** Assign Titles
        Me.Page.Title = Session("Client_CustomLabel")
        txtDecPlaces.Value = Session("No_Decimals")

        '**  Set Global Client Vars
        mdlGProc.gp_AddGlobalClientVar(Me.Page)

        If Not Page.IsPostBack Then

            ' Security is reloaded for the current user before fp_ImplementClientSecurity applies
            ' it.
            fp_GetClientSecurity(Session("gs_UserID").ToString)   ' Reset Session Security

            '** Implement Client Security
            fp_ImplementClientSecurity()

            ' Reads the MAX_RECORDS setting, falling back to Session("MaximumRecords") when it is
            ' not set.
            Me.fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "")

            txtFind.Style.Add("width", "132px")

            Session("fs_ClieLastSortOrder") = "ASC"

            fp_GetClientCustomLabel()

            'Custom Label for first column
            If Session("Client_CustomLabel") & "" <> "" Then
                ' Columns are addressed by position, so these indexes must follow the grid's
                ' column order.
                gridClient.Columns(1).HeaderText = Session("Client_CustomLabel") & " ID:"
            End If

            'Custom Label for Second(Company) column
            If Session("CompanyCustomLabel") & "" <> "" Then
                gridClient.Columns(2).HeaderText = Session("CompanyCustomLabel")
            End If

            ' The sort field is a per-user setting keyed by the upper-cased user ID, defaulting to
            ' Client.ClientID, for example "ORDER BY Client.ClientID".
            Session("fs_ClieOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "CLIENT_GRID_SORTFLD", "Client.ClientID", True, Session("gs_UserID").ToUpper)

            '** Grid Setup
            fp_HideShowControls()
            ' The grid is filled with the current page index before fp_ClickNew runs.
            fp_PopulateClientGrid(gridClient.CurrentPageIndex, False)
            fp_ClickNew()

            'Adding Functionality
            Session("cClientID") = ""
            fp_ClientAccountsLoad()

            mdlGProc.gp_SetDDmonthDDdayLocation(cmbMonth, cmbDay)
        ElseIf Session("NewCCloneID") <> "" Then
            'make sure to clear out the new client it added.
            fp_PopulateClientGrid(gridClient.CurrentPageIndex, False)
            ' Clearing the flag makes the clone refresh happen once, not on every later postback.
            Session("NewCCloneID") = ""
        End If

        Session("MainImageCover") = True
        ' These two loads run on every request, after the first-load setup above.
        fp_ClientGeneralLoad()
        fp_ClientDetailsLoad()

        ' Runs last so New mode disables update and contact actions even if earlier steps enabled
        ' them.
        If Session("ClientMode") & "" = "New" Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdContact.Enabled = False
            LnkContact.Enabled = False
        End If

    End Sub

    Private Sub fp_ClientGeneralLoad()

        Try
            '** set focus to ClientID and disable if Edit
            If Session("ClientMode") & "" = "Edit" Then
                txtCliID.Enabled = False
                ' Focus is set only when the posted Hidden3 field is not 1. Any exception in this
                ' block is ignored and loading continues.
                If Request.Form("Hidden3") <> 1 Then
                    txtCliCo.Focus()
                End If

            ElseIf Session("ClientMode") & "" = "New" Then
                txtCliID.Enabled = True
                If Request.Form("Hidden3") <> 1 Then
                    txtCliID.Focus()
                End If
            End If
        Catch ex As Exception
        End Try

        ' General-tab security, settings and labels are applied only on the first request.
        If Not Page.IsPostBack Then
            fp_ImplementClientSecurityClientGeneral()
            fp_MacSettingsClientGeneral()
            fp_DisplayCustomLabelsClientGeneral()
        End If

        ' Both lookup tables are rebuilt on every request, so the current state of chkFilters is
        ' applied.
        fp_FillProjectID()
        fp_FillClientManager()

        fp_HideShowControlsClientGeneral()

    End Sub

    Private Sub fp_ImplementClientSecurityClientGeneral()

        cmdUpdate.Enabled = Session("AllowUpdate_Client")
        lnkUpdate.Enabled = Session("AllowUpdate_Client")
        chkAutoAdd.Enabled = Session("AllowAutoAddProject")
        txtcProjectID.Enabled = Session("AllowAutoAddProject")
        txtProjCode.Enabled = Session("AllowAutoAddProject")
        txtProjPhase.Enabled = Session("AllowAutoAddProject")
        ' New mode overrides the AllowUpdate_Client permission for the update buttons.
        If Session("ClientMode") & "" = "New" Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If

    End Sub

    Private Sub fp_FillProjectID()

        Try

            Dim lsSQL As String

            ' Checking whether the opened connection belongs to SQL or Access
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                lsSQL = "SELECT   ProjectID + ' || ' + coalesce(ProjectName,'')  as ID "
            Else
                lsSQL = "SELECT  ProjectID & "" || "" & ProjectName  as ID "
            End If

            lsSQL = lsSQL & " FROM Project "

            ' The list is limited to projects controlled by the user (ControlType 1 rows) only
            ' when the skip flag is False, security is on, and the user is not SUPERVISOR. Single
            ' quotes in the user ID are doubled before being placed in the SQL.
            If Session("giClient_SkipEmployeeControl") = False And
                Session("gb_SecurityOn") = True And
                Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                lsSQL += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') EC "
                lsSQL += " ON Project.ProjectID = EC.ControlID "
            End If

            lsSQL = lsSQL & " WHERE (ProjectStatus IS NULL OR ProjectStatus='Active') "

            Dim lsFilters As String = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "PROJ_FILTERS", "", True, UCase(Session("gs_UserID")))

            ' A stored list ending in a comma, such as "'A','B',", is trimmed to "'A','B'" so the
            ' IN clause stays well formed.
            If lsFilters.EndsWith(",") Then
                lsFilters = lsFilters.Substring(0, lsFilters.Length - 1)
            End If

            ' The saved filter list is used only when the Filters box is checked and the list is
            ' not empty.
            If chkFilters.Checked = True AndAlso lsFilters <> "" Then
                lsSQL = lsSQL & "AND ProjectID IN(" & lsFilters & ") "
            End If

            lsSQL &= " ORDER BY ProjectID;"
            Dim ldtProjectID As DataTable = gf_GetDataTable(CType(Session("CnGlobal"), OleDb.OleDbConnection), lsSQL, 1, 10, Session("MaximumRecords"), True)

            ' The result table is kept in session, where other requests can read it.
            Session("cProjectTableAjax") = ldtProjectID
        Catch ex As Exception
        Finally
        End Try

    End Sub

    Private Sub fp_FillClientManager()

        Try

            Dim lsSQL As String

            ' Checking whether the opened connection belongs to SQL or Access
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ' Joins five employee fields into one ID string. In the SQL branch nulls become
                ' empty, so a missing middle initial gives "E1 || Smith || John ||  || Manager".
                lsSQL = "SELECT EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || '  + coalesce(EmpFName,'') + ' || ' + coalesce(EmpMI,'') + ' || ' +  coalesce(EmpTitle,'') as ID"
            Else
                lsSQL = "SELECT EmployeeID & "" || "" & EmpLName & "" || ""  & EmpFName & "" || "" & EmpMI & "" || "" &  EmpTitle as ID"
            End If

            lsSQL = lsSQL & " FROM Employee WHERE ((Status IS NULL OR Status='Active')) "

            Dim lsFilters As String = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))

            If lsFilters.EndsWith(",") Then
                lsFilters = lsFilters.Substring(0, lsFilters.Length - 1)
            End If

            If chkFilters.Checked = True AndAlso lsFilters <> "" Then
                ' Uses the same trailing-comma trim and checkbox rule as the project list.
                lsSQL = lsSQL & "AND EmployeeID IN(" & lsFilters & ") "
            End If

            lsSQL &= " ORDER BY EmployeeID;"
            Dim ldtEmployeeID As DataTable = gf_GetDataTable(CType(Session("CnGlobal"), OleDb.OleDbConnection), lsSQL, 1, 10, Session("MaximumRecords"), True)

            Session("cEmployeeTableAjax") = ldtEmployeeID

        Catch ex As Exception
        Finally
        End Try

    End Sub

    Private Sub fp_MacSettingsClientGeneral()
    End Sub

    Private Sub fp_DisplayCustomLabelsClientGeneral()
        Try
            ' Each label is replaced only when its custom text is set; otherwise the designer text
            ' stays.
            If Session("Client_CustomLabel") & "" <> "" Then
                lblClient.Text = Session("Client_CustomLabel") & " ID:"
            End If

            If Session("CompanyCustomLabel") & "" <> "" Then
                lblCompany.Text = Session("CompanyCustomLabel") & ":"
            End If


            If Session("Client_CustomLabel") & "" <> "" Then
                Label17.Text = Session("Client_CustomLabel") & " Manager:"
            End If
            If Session("Client_CustomLabel") & "" <> "" Then
                Label6.Text = Session("Client_CustomLabel") & " Since:"
            End If


            If Session("gs_Project_CusLabels_0") & "" <> "" Then
                chkAutoAdd.Text = "Auto Add New " & Session("gs_Project_CusLabels_0")
            End If

            If Session("Client_CustomLabel_1") & "" <> "" Then
                lblClientOther1.Text = Session("Client_CustomLabel_1") & ":"
            End If

            ' For labels 2, 6 and 7, Trim means whitespace-only custom text also leaves the
            ' default.
            If Trim(Session("Client_CustomLabel_2") & "") <> "" Then
                lblClientOther2.Text = Session("Client_CustomLabel_2") & ":"
            End If

            If Trim(Session("Client_CustomLabel_6") & "") <> "" Then
                lblClientState.Text = Session("Client_CustomLabel_6") & ":"
            End If

            If Trim(Session("Client_CustomLabel_7") & "") <> "" Then
                lblClientZip.Text = Session("Client_CustomLabel_7") & ":"
            End If

            If Session("Client_CustomLabel") & "" <> "" Then
                cmdClone.ToolTip = "Clone Current " & Session("Client_CustomLabel")
                lnkClone.ToolTip = "Clone Current " & Session("Client_CustomLabel")
                cmdGroup.ToolTip = Session("Client_CustomLabel") & " Groups"
                lnkGroup.ToolTip = Session("Client_CustomLabel") & " Groups"
            End If
        Catch
        End Try

    End Sub

    Private Sub fp_HideShowControlsClientGeneral()
        Try
            ' Buttons are left unchanged when ClientMode is neither Edit nor New.
            If Session("ClientMode") & "" = "Edit" Or Session("ClientMode") & "" = "New" Then

                If Session("ClientMode") & "" = "Edit" Then
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                    cmdUpdate.Enabled = Session("AllowUpdate_Client")
                    lnkUpdate.Enabled = Session("AllowUpdate_Client")
                Else
                    ' In New mode, save follows the add permission and update stays off.
                    cmdSave.Enabled = Session("AllowAddNew_Client")
                    lnkSave.Enabled = Session("AllowAddNew_Client")
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                End If
            End If
        Catch
        End Try

    End Sub
End Class
