Imports System.Data.OleDb
Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.Profile
Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' On every request this first checks that the session matches and that project access is
    ''' allowed; each failed check writes a message and ends the response, so nothing below runs.
    ''' The setup block runs only on the first load, while the ajax table, focus, update handlers,
    ''' tooltips and client link are redone on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.") : Response.End()
        End If


        If Session("MainSecurity_PROJECT") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!") : Response.End()
        End If


        ' The session's decimal count is exposed to the browser through this field's value on each
        ' request.
        Me.txtDecPlaces.Value = CStr(Session("No_Decimals"))
        ' Now add the global client variable to ensure Session ID is maintained when inside an IFRAME, etc...
        gp_AddGlobalClientVar(Page)

        If Not Page.IsPostBack Then
            ' Macola Equipment Management functionality
            fp_MacSettings()

            ' Get the project security 
            fp_GetProjectSecurity(Session("gs_UserID").ToString)
            ' Both security reads come before fp_ImplementProjectSecurity, which turns the session
            ' flags they set into enabled buttons.
            fp_GetClientSecurity(Session("gs_UserID").ToString)
            fp_ImplementProjectSecurity()

            fp_ControlAttributes()

            Me.txtFind.Style.Add("width", "120")

            '- SORT ORDER
            Session("pfs_LastSortOrder") = "ASC"

            fp_PopulateAjaxTable(False)

            fp_GetProjectCustomLabel()

            ' renames the custom label on the data grid to reflect customization 
            ' and to be consistent with the custom screen tab
            If (Session("gs_Project_CusLabels_0") & "") <> "" Then
                ' The second grid column is renamed to the custom label plus " ID:", so a label of
                ' "Job" gives "Job ID:".
                Me.gridProject.Columns(1).HeaderText = Session("gs_Project_CusLabels_0") & " ID:"
            End If


            ' labeling customization
            Label40.Text = Session("Budget_CustomLabel") & ":"
            lbEstimate.Text = Session("Estimate_CustomLabel") & ":"
            Label14.Text = Session("Client_CustomLabel") & ":"
            ' This stores the ORDER BY clause and the record cap before the grid is filled on the
            ' next line.
            fp_GetProjectSettings()

            fp_PopulateProjectGrid(Me.gridProject.CurrentPageIndex)
            fp_HideShowControls()
            ' The ID is shown as a label and the code and phase entry controls are hidden, the
            ' same layout the save leaves after an insert.
            Me.lblID.Visible = True
            Me.lblProject.Visible = True
            Me.lblProjCode.Visible = False
            Me.txtPhase.Visible = False
            Me.lblProjPhase.Visible = False
            fp_PopulateCombos()
            fp_ClickNew()
            ' This runs after fp_ClickNew and after the security step, so New starts disabled
            ' whatever permission the user has.
            Me.cmdNew.Enabled = False
            Me.lnkNew.Enabled = False
            ' Force the user to refresh the Combos
            ' If no settings are updated in their profile
            If ddProjectTerm.SelectedValue <> "" Then
            Else
                ' Default the terms ddl to the customer's selection (if they don't have a Default Term in their Profile
                ' without a Default Term in their profile, the System settings are not defaulted in  
                fp_TermCurrencyCombo()
            End If
            ' The assignments after each call copy the locals back into the page fields, so
            ' whatever the helper leaves in them is kept. In both calls the month list is passed
            ' first and the day list second, even though the local names swap roles.
            Dim obj As DropDownList = Me.cmbDDMonth
            Dim objChild As DropDownList = Me.cmbDDDay
            Call gp_SetDDmonthDDdayLocation(obj, objChild)
            Me.cmbDDDay = objChild
            Me.cmbDDMonth = obj
            objChild = Me.cmbStartMonth
            obj = cmbStartDay
            Call gp_SetDDmonthDDdayLocation(objChild, obj)
            Me.cmbStartDay = obj
            Me.cmbStartMonth = objChild
        Else
            ' The save stores the new ID in NewPCloneID, so the first postback after a save
            ' refills the grid once and then clears the flag.
            If Session("NewPCloneID") <> "" Then
                fp_PopulateProjectGrid(Me.gridProject.CurrentPageIndex)
                Session("NewPCloneID") = ""
            End If
        End If


        ' This runs on every request, so the first load fills the ajax table twice.
        fp_PopulateAjaxTable(False)
        Me.txtCode.Enabled = True
        Me.txtCode.Focus()

        ' The client check is attached only when Update is enabled at this point in the request.
        If Me.cmdUpdate.Enabled Then
            cmdUpdate.Attributes.Add("onclick", "javascript:chkclient();")
            lnkUpdate.Attributes.Add("onclick", "javascript:chkclient();")

        End If

        ' An empty custom label leaves the tooltip as "Clone Current " with nothing after it.
        cmdClone.ToolTip = "Clone Current " & Session("gs_Project_CusLabels_0") & ""
        cmdGroup.ToolTip = "Edit Current " & Session("gs_Project_CusLabels_0") & ""

        SetFocus(txtCode)

        ' This runs after fp_ImplementProjectSecurity, so on the first load it overrides the value
        ' that method gave the on-the-fly client link. When MainSecurity_CLIENT is True, the link
        ' is enabled even if AllowAddNew_ClientProjScreen is not.
        If Session("MainSecurity_CLIENT") = False Then
            lnk_onflyClient.Enabled = False
        ElseIf Session("MainSecurity_CLIENT") = True Then
            lnk_onflyClient.Enabled = True
        End If

        
    End Sub

    Private Sub fp_GetProjectSettings()
        Try
            ' Must be called after the session variable G.S._userid has been created

            'Get the REFRESH settings
            Try
                ' A failed read or conversion here is ignored, so the session keeps any earlier
                ' value for the auto-increment flag.
                Session("chk_Auto_Inc_Proj_Code") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "AUTO_INCR_PROJ_CODE", "", True, Session("gs_UserID").ToUpper))
            Catch ex As Exception

            End Try

            ' The default sort field gives " ORDER BY ProjectID". An exception on this line skips
            ' the record-cap read below.
            Session("pfs_OrderBy") = " ORDER BY " & mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "PROJ_GRID_SORTFLD", "ProjectID", True, Session("gs_UserID").ToUpper)
            ' A value that cannot convert to an integer goes to the outer Catch and leaves
            ' fs_MaxRecords unchanged.
            fs_MaxRecords = CInt(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MAX_RECORDS", CStr(Session("MaximumRecords")), False, ""))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Every permission starts as allowed. They are narrowed only when security is on and the user
    ''' is not SUPERVISOR, and each slot that holds 0 clears one session flag.
    ''' </summary>
    Private Sub fp_GetProjectSecurity(ByVal UID As String)
        '*****************************************************************************
        '*	To get a byte array with Security Index (16 bytes)
        '*****************************************************************************

        Dim SecurityArray(15) As Byte
        Dim i As Short, ArrayIndex As Short

        For i = 0 To SecurityArray.Length - 1
            ' The string "1" converts to the byte 1, so every slot means allowed until it is
            ' parsed.
            SecurityArray(i) = "1"
        Next i

        Session("AllowToUse_Proj") = True
        Session("AllowUpdate_Proj") = True
        Session("AllowDelete_Proj") = True
        Session("AllowAddNew_Proj") = True
        Session("AllowReadUpdateDeleteAll_Proj") = True
        Session("AllowGroupToUse_Proj") = True
        Session("AllowGroupUpdate_Proj") = True
        Session("AllowGroupDelete_Proj") = True
        Session("AccessToAccTab_Proj") = True
        Session("AllowSetBillingInfo_Proj") = True
        Session("AccessToDetailTab_Proj") = True
        Session("Show_Proj_History") = True
        Session("giProject_SkipEmployeeControl") = True

        Dim strResult As String

        Try
            If (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR") Then
                strResult = mdlGProc.gf_GetSecuritySettings(16, UID, Session("cnGlobal"), True)
                ' An empty slot between two pipes becomes 1, so "|1||0|" turns into "|1|1|0|".
                strResult = strResult.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

                ' 07152014 - need to remove the first pipe (|) 
                If Microsoft.VisualBasic.Left(strResult, 1) = "|" Then

                    ' For "|1|0|1|" (length 7) this takes 5 characters from position 2, which
                    ' gives "1|0|1".
                    strResult = Microsoft.VisualBasic.Mid(strResult, 2, strResult.Length - 2)
                End If

                ' Now split this resultset and traverse the string and its equiv control is enabled/disabled




                ArrayIndex = 0
                ' Only every other character is read, since values are single digits separated by
                ' pipes. For "1|0|1", i takes the values 0, 2 and 4, so slots 0 to 2 get 1, 0 and
                ' 1, and AllowUpdate_Proj becomes False.
                For i = 0 To Len(Trim(strResult)) - 1 Step 2
                    Try
                        ' The slot is reset to 1 first, so a character that cannot convert to a
                        ' byte leaves it allowed. Once the index passes 15, both assignments throw
                        ' and are ignored.
                        SecurityArray(ArrayIndex) = "1"
                    Catch
                    End Try
                    Try
                        SecurityArray(ArrayIndex) = strResult.Substring(i, 1)
                    Catch
                    End Try
                    ArrayIndex += 1
                Next i

                ' Use permission is checked before the others because a 0 here ends the response
                ' at once.
                If SecurityArray(0) = 0 Then Session("AllowToUse_Proj") = False

                If Session("AllowToUse_Proj") = False Then
                    MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!") : Response.End()
                End If

                If SecurityArray(1) = 0 Then Session("AllowUpdate_Proj") = False
                If SecurityArray(2) = 0 Then Session("AllowDelete_Proj") = False

                If SecurityArray(3) = 0 Then Session("AllowAddNew_Proj") = False
                If SecurityArray(4) = 0 Then Session("AllowReadUpdateDeleteAll_Proj") = False
                If SecurityArray(5) = 0 Then Session("AllowGroupToUse_Proj") = False
                If SecurityArray(6) = 0 Then Session("AllowGroupUpdate_Proj") = False
                If SecurityArray(7) = 0 Then Session("AllowGroupDelete_Proj") = False


                If SecurityArray(9) = 0 Then Session("AccessToAccTab_Proj") = False

                ' Allow user to set billing info
                If SecurityArray(10) = 0 Then
                    Session("AllowSetBillingInfo_Proj") = False
                End If

                If SecurityArray(11) = 0 Then Session("AccessToDetailTab_Proj") = False

                ' Allow to view Item history
                If SecurityArray(13) = 0 Then Session("Show_Proj_History") = False

                ' Below five paid users, employee control is always skipped. At five or more, slot
                ' 14 decides it.
                If gvi_NumOfPaidUsers < 5 Then
                    Session("giProject_SkipEmployeeControl") = True
                Else
                    Session("giProject_SkipEmployeeControl") = SecurityArray(14) <> 0
                End If
            End If

        Catch ex As Exception
            ' Default access to true if any problem
        End Try
    End Sub

    ''' <summary>
    ''' Each permission flag drives a button and its link together. Save and Clone share the add-new
    ''' flag with New.
    ''' </summary>
    Private Sub fp_ImplementProjectSecurity()

        '*****************************************************************************
        '*	Implement the user access
        '*****************************************************************************

        Me.cmdNew.Enabled = CBool(Session("AllowAddNew_Proj"))
        lnkNew.Enabled = CBool(Session("AllowAddNew_Proj"))

        Me.cmdSave.Enabled = CBool(Session("AllowAddNew_Proj"))
        lnkSave.Enabled = CBool(Session("AllowAddNew_Proj"))

        Me.cmdClone.Enabled = CBool(Session("AllowAddNew_Proj"))
        lnkClone.Enabled = CBool(Session("AllowAddNew_Proj"))

        If (Session("AllowGroupToUse_Proj") = True) Then
            ' Both branches register under the same key, so the page receives exactly one of these
            ' scripts. It sets the cmdGroup element's disabled state in the browser, alongside the
            ' server-side Enabled set below.
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Security", "<script language=Javascript> document.getElementById('cmdGroup').disabled = false; </script>")
        Else
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Security", "<script language=Javascript> document.getElementById('cmdGroup').disabled = true; </script>")
        End If
        Me.cmdGroup.Enabled = CBool(Session("AllowGroupToUse_Proj"))
        lnkGroup.Enabled = CBool(Session("AllowGroupToUse_Proj"))

        Me.cmdDelete.Enabled = CBool(Session("AllowDelete_Proj"))
        lnkDelete.Enabled = CBool(Session("AllowDelete_Proj"))

        Me.btnBilling.Enabled = CBool(Session("AllowSetBillingInfo_Proj"))
        Me.btnOptions.Enabled = CBool(Session("AccessToDetailTab_Proj"))

        Me.cmdUpdate.Enabled = CBool(Session("AllowUpdate_Proj"))
        lnkUpdate.Enabled = CBool(Session("AllowUpdate_Proj"))

        ' The on-the-fly client link is enabled only when the add-new client flag is True.
        ' Page_Load can still change it later in the request.
        If Session("AllowAddNew_ClientProjScreen") = True Then

            lnk_onflyClient.Enabled = CBool(Session("AllowAddNew_ClientProjScreen"))
        Else
            lnk_onflyClient.Enabled = False
        End If

    End Sub

End Class
