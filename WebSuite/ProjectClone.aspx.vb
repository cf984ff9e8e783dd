Imports System
Imports System.Web
Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState
Imports WELLEZA.WebUI
Imports System.Data
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' Lets a signed-in user copy an existing project record under a new code and phase, and can also
''' copy that project's phase records. On first load, Page_Load checks the session and wires
''' client-side script. It then enables the inputs by permission, sets custom labels, caches the
''' project list in Session("ProjCloneData") and prefills the source from Session("ProjectID"). Both
''' save controls call fp_CreateClone, which validates the new ID, rejects duplicates and copies
''' rows through a command builder. It then updates group tables for each new ID, closes the popup
''' and asks the opener to refresh. Session values supply the connection, the provider type and the
''' security flags that shape the SQL and access.
''' </summary>
Public Class ProjectClone
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Adapter whose select text and parameter are set in fp_PopulateProjectDataTable.
    ''' </summary>
    Private OleDbDataAdapter1 As New System.Data.OleDb.OleDbDataAdapter()

    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Target table that fp_PopulateProjectDataTable fills with the row for Session("ProjectID").
    ''' </summary>
    Dim f_dtProject As DataTable

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A Session("ID") that differs from the current SessionID means this session was not the
        ' one that logged in; Response.End stops the rest of the page.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Setup runs only on the first request, so postbacks keep what the user typed instead of
        ' resetting it.
        If Not Page.IsPostBack Then
            Call fp_ControlAttributes()
            ' The AllowAddNew_Proj permission governs both the new-ID inputs and both save
            ' controls, so without it the page can be viewed but nothing can be saved.
            txtCloneCode.Enabled = Session("AllowAddNew_Proj")
            txtClonePhase.Enabled = Session("AllowAddNew_Proj")
            txtCloneDescrpt.Enabled = Session("AllowAddNew_Proj")
            cmdSave.Enabled = Session("AllowAddNew_Proj")
            lnkSave.Enabled = Session("AllowAddNew_Proj")
            Call fp_MacSettings()
            Call fp_DisplayCustomLabels()
            Call fp_PopulateCloneCombo()
            ' The source project starts as the one the calling page left in Session("ProjectID").
            txtProjClone.Text = CType(Session("ProjectID"), String)
            txtCloneCode.Focus()
        End If
    End Sub
    Private Sub fp_DisplayCustomLabels()
        Try
            ' The session's custom label replaces the word for a project; the empty Catch keeps a
            ' missing label from breaking the page.
            lblPrj.Text = "New " & Session("gs_Project_CusLabels_0")
            chkClonePhase.Text = "Clone " & Session("gs_Project_CusLabels_0") & " Phase also."
        Catch Excep As Exception  ' Trap your error if any
        End Try
    End Sub
    Private Sub fp_MacSettings()
        txtCloneID.Style.Add("width", "266")
        txtCloneCode.Style.Add("width", "266")
        txtClonePhase.Style.Add("width", "266")
        txtCloneDescrpt.Style.Add("width", "266")
        chkClonePhase.Style.Add("width", "185")
    End Sub
    Private Sub fp_ControlAttributes()
        ' Changes to code or phase run page scripts, and onblur strips characters the ID rules
        ' reject before the postback.
        txtCloneCode.Attributes.Add("onchange", "javascript:getValue();")
        txtClonePhase.Attributes.Add("onchange", "javascript:getValue2();")
        txtCloneCode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtClonePhase.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCloneDescrpt.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        cmdCancel.Attributes.Add("onclick", "javascript:window.close()")
        lnkCancel.Attributes.Add("onclick", "javascript:window.close()")
    End Sub
    Private Sub fp_PopulateCloneCombo()
        Dim lsSQL As String

        ' The provider picks the concatenation syntax: + with coalesce for SQL so a null
        ' ProjectName doesn't blank the whole label, & otherwise. A row yields an ID such as
        ' "A100: || Office || C1 || E7".
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            lsSQL = "SELECT ProjectID, ProjectID + ' || ' + coalesce(ProjectName,'') + ' || ' +  ClientID + ' || ' + EmployeeID as ID "
        Else
            lsSQL = "SELECT ProjectID, ProjectID & ' || ' & ProjectName & ' || ' &  ClientID & ' || ' & EmployeeID as ID "
        End If
        lsSQL &= " FROM Project  "
        ' If Global settings not set to skip Project Supervisor logic
        If Session("giProject_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
            lsSQL += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE " & _
                " ControlType = 1 AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC "
            lsSQL += " ON Project.ProjectID = EC.ControlID "
        End If
        lsSQL += " ORDER BY ProjectID;"

        ' refer to mdlGProc.vb for the code behind this function
        Dim ldt As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), lsSQL, 0, 10, 1000, True)
        ' The result is cached in session rather than bound to a control on this page.
        Session("ProjCloneData") = ldt
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        Call fp_CreateClone()
        ' ProjectMode is cleared after every attempt, including ones stopped by validation.
        Session("ProjectMode") = ""
    End Sub

    Private Sub fp_CreateClone()
        Try
            Dim liRow As Int16
            Dim lsSQL As String
            Dim lrsClone As DataRow
            Dim lsNewParentID, lsProjectID As String
            ' The new ID is code, colon, phase: code "A100" with phase "02" gives "A100:02"; an
            ' empty phase gives "A100:".
            txtCloneID.Text = txtCloneCode.Text + ":" + txtClonePhase.Text
            ' capture the Project ID (entered manually or selected from the list)
            lsProjectID = txtProjClone.Text
            ' The source ID is written back to session because both later queries read it from
            ' there.
            Session("ProjectID") = lsProjectID
            ' Checks run in order: blank code, then a quote or period in the combined ID, then
            ' duplicates. Each one registers an alert and exits before anything is written.
            If Trim(txtCloneCode.Text) = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectClone), "Alert Message", "<script language=Javascript> alert('Project code cannot be left blank.') </script>")
                Exit Sub

            ElseIf InStr(txtCloneID.Text, "'") > 0 Or _
                    InStr(txtCloneID.Text, ".") > 0 Or _
                    txtCloneID.Text.Trim = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectClone), "Alert Message", "<script language=Javascript> alert('Status: Please type in a Valid ProjectID in the Clone.') </script>")
                Exit Sub
            ElseIf ff_IsDuplicateProjectID(txtCloneID.Text.Trim) = True Then
                Exit Sub
            End If

            ' Only a source whose ProjectStatus is 'Main' qualifies for phase cloning; if none
            ' matches, the Else branch runs instead.
            lsSQL = "SELECT * FROM Project" & " WHERE ProjectID=? And  ProjectStatus ='Main' "
            Dim daView As New OleDbDataAdapter(lsSQL, CType(Session("CnGlobal"), OleDbConnection))
            daView.SelectCommand.Parameters.AddWithValue("@ProjectID", Trim(Session("ProjectID")))
            Dim dtView As New DataTable
            ' The command builder derives an INSERT from the select, so Update writes the rows
            ' added to dtView; it must exist before Update is called.
            Dim objCmdBuilder As New OleDbCommandBuilder(daView)

            ' insert only
            daView.Fill(dtView)

            If chkClonePhase.Checked = True And dtView.Rows.Count > 0 Then
                ' The new parent takes the code plus a colon and an empty phase, e.g. "B200:",
                ' matching the ParentProjectID given to the copied phases.
                lsNewParentID = txtCloneCode.Text.Trim & ":"
                lrsClone = dtView.NewRow
                ' Copying the whole ItemArray carries every column over before the identifying
                ' fields are replaced.
                lrsClone.ItemArray = dtView.Rows(0).ItemArray
                lrsClone.Item("ProjectID") = lsNewParentID
                lrsClone.Item("ProjectCode") = txtCloneCode.Text.Trim
                lrsClone.Item("ProjectPhase") = ""
                lrsClone.Item("ProjectStatus") = "Main"
                If Not (txtCloneDescrpt.Text.Trim = "") Then
                    lrsClone.Item("ProjectName") = txtCloneDescrpt.Text.Trim
                End If
                dtView.Rows.Add(lrsClone)
                daView.Update(dtView)

                gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDbConnection), lsNewParentID, "Project", CType(Session("gs_DataProvider"), String), "")
                ' The second pass loads the source's phase rows, those whose ParentProjectID is
                ' the source and whose ProjectIsPhase is -1.
                lsSQL = "SELECT * FROM Project" & " WHERE (ParentProjectID = ? And ProjectIsPhase = -1) "
                ' Clearing drops the already saved parent row so Update doesn't touch it again;
                ' parameter 0 is reused with the new text.
                dtView.Clear()
                daView.SelectCommand.CommandText = lsSQL
                daView.SelectCommand.Parameters(0).Value = Trim(Session("ProjectID").ToString)
                ' A new builder is made because the select text changed.
                objCmdBuilder = New OleDbCommandBuilder(daView)

                daView.Fill(dtView)

                ' The loop end is evaluated once, so only the loaded phase rows are copied, not
                ' the copies added inside the loop; Int16 caps the count at 32767.
                For liRow = 0 To CType(dtView.Rows.Count - 1, Int16)
                    lrsClone = dtView.NewRow
                    lrsClone.ItemArray = dtView.Rows(liRow).ItemArray
                    ' The new ID joins the clone code with each original phase, e.g. phase "03"
                    ' becomes "B200:03".
                    lrsClone.Item(0) = txtCloneCode.Text & ":" & lrsClone.Item("ProjectPhase").ToString
                    lrsClone.Item(1) = txtCloneCode.Text
                    lrsClone.Item("ParentProjectID") = txtCloneCode.Text & ":"
                    dtView.Rows.Add(lrsClone)

                    ' update group tables
                    gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDbConnection), CType(lrsClone.Item(0), String), "Project", CType(Session("gs_DataProvider"), String), "")
                Next

                'MAKE SURE DATAADAPTER DATATABLE ROW STATES R MODIFIED
                daView.Update(dtView)
                dtView.Clear()

            Else
                ' The single-row path drops the status filter; if the source is gone, Rows(0)
                ' throws and the Catch shows the not-available alert.
                lsSQL = "SELECT Project.* FROM Project" & " WHERE ProjectID=?"
                daView = New OleDbDataAdapter(lsSQL, CType(Session("CnGlobal"), OleDbConnection))
                daView.SelectCommand.Parameters.AddWithValue("@ProjectID", Trim(Session("ProjectID")))
                dtView = New DataTable
                objCmdBuilder = New OleDbCommandBuilder(daView)

                daView.Fill(dtView)

                lrsClone = dtView.NewRow
                lrsClone.ItemArray = dtView.Rows(0).ItemArray
                lrsClone.Item("ProjectID") = txtCloneID.Text
                lrsClone.Item("ProjectCode") = txtCloneCode.Text.Trim
                lrsClone.Item("ProjectPhase") = txtClonePhase.Text.Trim
                If Not (txtCloneDescrpt.Text.Trim = "") Then
                    lrsClone.Item("ProjectName") = txtCloneDescrpt.Text.Trim
                End If
                dtView.Rows.Add(lrsClone)

                'MAKE SURE DATAADAPTER DATATABLE ROW STATES R MODIFIED
                daView.Update(dtView)

                gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDbConnection), txtCloneID.Text, "Project", CType(Session("gs_DataProvider"), String), "")
                ' The new project's ID is left in session after a single-row clone.
                Session("NewPCloneID") = txtCloneID.Text.Trim

            End If
            ' The script closes the popup and calls the opener's RefreshOpener; its try/catch
            ' covers an opener without that function.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectClone), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            txtCloneID.Text = ""
            txtCloneCode.Text = ""
            txtClonePhase.Text = ""
            txtCloneCode.Text = ""
            txtCloneDescrpt.Text = ""

        Catch ex As Exception
            ' Any exception in querying or saving lands here and shows the same alert, whatever
            ' its cause.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectClone), "Alert Message", "<script language=Javascript> alert('Status: Record used for Cloning is not available in the BillQuick Database. It may be deleted by another user.') </script>")
        End Try
    End Sub

    ''' <summary>
    ''' Counts rows with the trimmed ID; any count above zero means the ID is taken. Exceptions are
    ''' rethrown to fp_CreateClone's handler, and Finally disposes the command either way.
    ''' </summary>
    Private Function ff_IsDuplicateProjectID(ByVal ProjID As String) As Boolean
        Dim IsDupProject As New System.Data.OleDb.OleDbCommand("SELECT Count(*) FROM Project" & " WHERE ProjectID=?", CType(Session("cnGlobal"), OleDbConnection))
        IsDupProject.Parameters.AddWithValue("@ProjectID", Trim(ProjID))

        Try
            If IsDupProject.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectClone), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate Project ID. Code and Phase combination must be unique.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch Excep As Exception
            Throw
        Finally
            IsDupProject.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Fills only when the table is empty or FillTable is True; prefixing "" turns a null session
    ''' value into an empty string.
    ''' </summary>
    Private Sub fp_PopulateProjectDataTable(Optional ByVal FillTable As Boolean = False)
        If f_dtProject.Rows.Count < 1 Or FillTable = True Then
            OleDbDataAdapter1.SelectCommand.CommandText = "SELECT Project.* FROM Project" & " WHERE ProjectID=?"
            OleDbDataAdapter1.SelectCommand.Parameters.Clear()
            OleDbDataAdapter1.SelectCommand.Parameters.AddWithValue("@ProjectID", "" & CType(Session("ProjectID"), String))
            OleDbDataAdapter1.Fill(f_dtProject)
        End If
    End Sub
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        Call fp_CreateClone()
        Session("ProjectMode") = ""
    End Sub

    ''' <summary>
    ''' PreRender runs on every request, postbacks included, so these attributes are applied each
    ''' time. The list popup is told to write its choice into txtProjClone and gets the same skip
    ''' flag used by the SQL filter.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        imgList.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&CRul=True&reqtextbxName=txtProjClone&flts=False&SkipEmployeeControl=" & Session("giProject_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        ' Typing '[' clears the box, and GetItems offers matches; autocomplete is off so the
        ' browser's own list doesn't cover lstMatch.
        txtProjClone.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtProjClone.Attributes.Add("autocomplete", "off")
        txtProjClone.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'ProjectClone.aspx','||')")
        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
    End Sub

End Class
