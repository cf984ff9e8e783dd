' Code-behind for a time-entry page that sorts the entry grid, cancels edits, reloads lookup
' tables when the employee or project box changes, and sets up the form just before it is
' rendered. The cmbViewBy index decides which box holds what: at index 0 or 2 txtEmpProj holds the
' employee (or vendor) and txtEmpProj2 the project, while at index 1 they are swapped. The cancel
' handlers store their sender in _RequestingControl. Page_PreRender reads it afterwards to clear
' the entry fields, which works because ASP.NET raises postback events before PreRender.
' Page_PreRender also builds the popup-list scripts from the current IDs.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Color
Imports System.Math
Imports System.Web.Mail
Imports System.Web.HttpServerUtility
Imports WebSuite.AJAXEngine


Partial Public Class TC2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the sender of a cancel click for Page_PreRender to inspect. It is an instance field,
    ''' so it lasts only for the current request, and it is typed Object so that its ID is read
    ''' late-bound.
    ''' </summary>
    Dim _RequestingControl As Object

    ''' <summary>
    ''' PreRender sets this label's text to the custom caption for the second box in the current
    ''' view.
    ''' </summary>
    Protected WithEvents lblEmpProj2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These two labels are shown or hidden together with txtaHours and txtTEHours.
    ''' </summary>
    Protected WithEvents lblaHours As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTEHours As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Toggles the sort direction when the same column is clicked again and starts at ascending for
    ''' a new column. For example, with last field "Date" and order ASC, clicking Date gives "
    ''' DESC", while clicking another column gives " ASC".
    ''' </summary>
    Private Sub gridTE_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridTE.SortCommand
        Dim strAppend As String
        If Session("UMLastSortField") = e.SortExpression.ToString Then
            If Session("UMLastSortOrder") = "ASC" Then
                strAppend = " DESC"
                Session("UMLastSortOrder") = "DESC"
            Else
                strAppend = " ASC"
                Session("UMLastSortOrder") = "ASC"
            End If
        Else
            strAppend = " ASC"
            Session("UMLastSortOrder") = "ASC"
        End If
        ' The leading space in strAppend lets it be appended directly after a field name when the
        ' grid is refreshed.
        fp_Refresh(0, strAppend)
        Session("UMLastSortField") = e.SortExpression.ToString
        ' Saves the direction suffix as a user setting under TCWV_GRD_SORTFLD, keyed by the
        ' upper-cased user ID.
        mdlGProc.gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_GRD_SORTFLD", strAppend, True, Session("gs_UserID").ToUpper)
    End Sub

    ''' <summary>
    ''' Returns the toolbar to its idle state: only New stays enabled, and the cover image is shown
    ''' again. setSecurity runs after these defaults are set.
    ''' </summary>
    Private Sub cmdCancelAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancelAll.Click
        cmdUpdate.Enabled = False
        cmdDelete.Enabled = False
        cmdSave.Enabled = False
        lnkUpdate.Enabled = False
        lnkDelete.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = True
        lnkNew.Enabled = True
        cmdCancelAll.Enabled = False
        lnkCancelAll.Enabled = False
        ImgCover.Visible = True
        setSecurity()
        ' Recorded so that Page_PreRender knows a cancel happened and clears the entry fields.
        _RequestingControl = sender
    End Sub

    ''' <summary>
    ''' Link version of the cancel button, with the same steps, so both controls leave the page in
    ''' the same state.
    ''' </summary>
    Private Sub lnkCancelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancelAll.Click
        cmdUpdate.Enabled = False
        cmdDelete.Enabled = False
        cmdSave.Enabled = False
        lnkUpdate.Enabled = False
        lnkDelete.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = True
        lnkNew.Enabled = True
        cmdCancelAll.Enabled = False
        lnkCancelAll.Enabled = False
        ImgCover.Visible = True
        setSecurity()
        _RequestingControl = sender
    End Sub

    ''' <summary>
    ''' Pushes the current employee and project IDs and the session's security flags into
    ''' obj_GetDataTable, then reloads the five active lookup tables into session. Page_PreRender
    ''' also calls it directly, passing txtEmpProj as sender.
    ''' </summary>
    Protected Sub txtEmpProj_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpProj2.TextChanged, txtEmpProj.TextChanged
        ' Views 0 and 2 keep the employee in the first box; view 1 swaps the roles of the two
        ' boxes.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text
            Dim txtbox As TextBox
            If sender Is Nothing Then

            Else
                txtbox = CType(sender, TextBox)
                ' Moves focus forward: after the first box the next stop is the second box, and
                ' after the second box it is txtActivity.
                If txtbox.ID = "txtEmpProj" Then
                    Session("gs_TC2FocusID") = "txtEmpProj2"
                Else
                    Session("gs_TC2FocusID") = "txtActivity"
                End If
            End If
        Else
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            Dim txtbox As TextBox
            txtbox = CType(sender, TextBox)
            If txtbox.ID = "txtEmpProj" Then
                Session("gs_TC2FocusID") = "txtEmpProj2"
            Else
                Session("gs_TC2FocusID") = "txtActivity"
            End If
        End If

        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        ' Lookup display text joins the project ID and name with ";.", for example "P100;.Main
        ' Street".
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
        ' Falls back to a cap of 1000 records when no session limit is set.
        If Session("MaximumRecords") IsNot Nothing Then
            obj_GetDataTable.MaximumRecords = Session("MaximumRecords")
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If

        If Session("UseProjectCtrl") IsNot Nothing Then
            obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")
        Else
            obj_GetDataTable.ProjectControl = False
        End If

        obj_GetDataTable.SkipEmployeeControl = Session("giTE_SkipEmployeeControl")
        obj_GetDataTable.GetAllEmployeeData = Session("giTERUDNUrTEs")
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")

        ' Each table is stored under its own session key, so every call here replaces the copy
        ' loaded on an earlier postback.
        Session("TcWVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVActivityTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        fp_SaveDisplaySettings()
    End Sub


    ''' <summary>
    ''' Runs after the postback events, so it sees the final state of the view selector, the filters
    ''' and _RequestingControl when it builds the output.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        'set users employee id
        If Session("gs_UserID") <> "" AndAlso Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
            ' When the user may not edit others' entries and is not an employee manager, their own
            ' ID is forced into the employee box, that box is made read-only, and the other box is
            ' left editable.
            If Session("giTERUDNUrTEs") = False Then
                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then

                Else
                    If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                        txtEmpProj.Text = Session("gs_UserID")
                        txtEmpProj.ReadOnly = True
                        txtEmpProj2.ReadOnly = False
                    Else
                        txtEmpProj2.Text = Session("gs_UserID")
                        txtEmpProj2.ReadOnly = True
                        txtEmpProj.ReadOnly = False
                    End If
                End If
            End If

            ' With project control on, the lookup tables are rebuilt on every render of a
            ' non-supervisor session. The session value is compared to the string "True".
            If Session("UseProjectCtrl") IsNot Nothing Then
                If Session("UseProjectCtrl") = "True" Then
                    txtEmpProj_TextChanged(txtEmpProj, Nothing)
                End If
            End If
        End If

        Dim strEmpID As String = String.Empty
        Dim strPrjID As String = String.Empty
        ' Picks the employee and project IDs from the boxes according to the current view,
        ' matching the mapping used in txtEmpProj_TextChanged.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            strEmpID = txtEmpProj.Text
            strPrjID = txtEmpProj2.Text
        Else
            strEmpID = txtEmpProj2.Text
            strPrjID = txtEmpProj.Text
        End If
        ' Encodes the IDs before they go into the single-quoted script strings below. For example,
        ' "O'Neil 1" becomes "O%27Neil+1".
        strEmpID = fp_ScriptUrlValue(strEmpID)
        strPrjID = fp_ScriptUrlValue(strPrjID)

        If cmbViewBy.SelectedIndex = 0 Then     'EmpProj
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"

            ' txtBx tells the popup which box to fill, ReqObj gives the view index, and
            ' reqtextbxName names the target control. In view 0 only the second box's script
            ' carries SkipEmployeeControl.
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx" & "?frm=tc2" & "&txtBx=1" & "&ReqObj=0" _
                & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") _
                & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") _
                & "&cEID=" & strEmpID _
                & "&CRul=" & "True" _
                & "&cPID=" & strPrjID _
                & "&PC=" & Session("UseProjectCtrl") _
                & "&reqtextbxName=" & "txtEmpProj" _
                & "&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx" & "?frm=tc2" & "&txtBx=2" & "&ReqObj=0" _
                & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") _
                & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") _
                & "&cEID=" & strEmpID _
                & "&CRul=" & "True" _
                & "&cPID=" & strPrjID _
                & "&PC=" & Session("UseProjectCtrl") _
                & "&reqtextbxName=" & "txtEmpProj2" _
                & "&flts=" & chkFilters.Checked _
                & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") _
                & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 1 Then     'ProjEmp
            ' In project-first view the second box accepts either an employee or a vendor, so its
            ' caption joins both labels.
            lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"

            ' In view 1 both box scripts carry SkipEmployeeControl.
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx" & "?frm=tc2" & "&txtBx=1" & "&ReqObj=1" _
                & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") _
                & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") _
                & "&cEID=" & strEmpID _
                & "&CRul=" & "True" _
                & "&cPID=" & strPrjID _
                & "&PC=" & Session("UseProjectCtrl") _
                & "&reqtextbxName=" & "txtEmpProj" _
                & "&flts=" & chkFilters.Checked _
                & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") _
                & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx" & "?frm=tc2" & "&txtBx=2" & "&ReqObj=1" _
                & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") _
                & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") _
                & "&cEID=" & strEmpID _
                & "&CRul=" & "True" _
                & "&cPID=" & strPrjID _
                & "&PC=" & Session("UseProjectCtrl") _
                & "&reqtextbxName=" & "txtEmpProj2" _
                & "&flts=" & chkFilters.Checked _
                & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            ' In view 2 the first box holds a vendor.
            lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"

            ' The spacing inside this script literal differs from the other branches, but the
            ' arguments passed are the same.
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx" & "?frm=tc2" & "&txtBx=1" & "&ReqObj=2" _
                & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") _
                & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") _
                & "&cEID=" & strEmpID _
                & "&CRul=" & "True" _
                & "&cPID=" & strPrjID _
                & "&PC=" & Session("UseProjectCtrl") _
                & "&reqtextbxName=" & "txtEmpProj" _
                & "&flts=" & chkFilters.Checked & "' ,'List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx" & "?frm=tc2" & "&txtBx=2" & "&ReqObj=2" _
                & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") _
                & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") _
                & "&cEID=" & strEmpID _
                & "&CRul=" & "True" _
                & "&cPID=" & strPrjID _
                & "&PC=" & Session("UseProjectCtrl") _
                & "&reqtextbxName=" & "txtEmpProj2" _
                & "&flts=" & chkFilters.Checked _
                & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") _
                & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
        End If

        'ReqObj=index in the customized_txtEmpProj


        lstActivity.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx" & "?frm=tc2" & "&txtBx=3" & "&ReqObj=" & cmbViewBy.SelectedIndex _
            & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") _
            & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") _
            & "&cEID=" & strEmpID _
            & "&CRul=" & "True" _
            & "&cPID=" & strPrjID _
            & "&PC=" & Session("UseProjectCtrl") _
            & "&reqtextbxName=" & "txtActivity" _
            & "&flts=" & chkFilters.Checked _
            & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") _
            & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")


        ' The start and stop time pickers and their captions are shown or hidden as one group.
        If Session("SHOW_START_STOP") = True Then
            ddStartTime.Visible = True
            ddStopTime.Visible = True
            Label1.Visible = True
            Label2.Visible = True
        Else
            ddStartTime.Visible = False
            ddStopTime.Visible = False
            Label1.Visible = False
            Label2.Visible = False
        End If

        ' The a-hours and b-hours inputs are each controlled by their own session flag.
        If Session("ShowAHrs") = False Then
            txtaHours.Visible = False
            lblaHours.Visible = False
        Else
            txtaHours.Visible = True
            lblaHours.Visible = True
        End If
        If Session("ShowBHrs") = False Then
            txtTEHours.Visible = False
            lblTEHours.Visible = False
        Else
            txtTEHours.Visible = True
            lblTEHours.Visible = True
        End If

        ' The cover-image check applies only when a requesting control was recorded. After a
        ' cancel, the entry fields are cleared; in view 2 the project name is cleared as well.
        If _RequestingControl IsNot Nothing Then
            If _RequestingControl.ID.ToString.ToUpper = "CMDCANCELALL" Or _RequestingControl.ID.ToString.ToUpper = "LNKCANCELALL" Or ImgCover.Visible = True Then
                If cmbViewBy.SelectedIndex = 2 Then
                    txtProjectName.Text = String.Empty
                    txtEmpProj2.Text = String.Empty
                Else
                    txtEmpProj2.Text = String.Empty
                End If
                txtTEBillRate.Text = String.Empty
                txtTECostRate.Text = String.Empty
                txtTEDescription.Text = String.Empty
                txtTEMemo.Text = String.Empty
                txtTETax1.Text = String.Empty
                txtTETax2.Text = String.Empty
                txtTETax3.Text = String.Empty
                txtActivity.Text = String.Empty
            ElseIf _RequestingControl.ID.ToString.ToUpper = "CMDNEW" Or _RequestingControl.ID.ToString.ToUpper = "LNKNEW" Then
                ddDay2.Visible = True
                ddMonth2.Visible = True
                ddYear2.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string for Nothing. The apostrophe is replaced by hand because
    ''' HttpUtility.UrlEncode leaves it as is, and a bare apostrophe would end the quoted script
    ''' argument early.
    ''' </summary>
    Private Shared Function fp_ScriptUrlValue(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return HttpUtility.UrlEncode(value).Replace("'", "%27")
    End Function
End Class
