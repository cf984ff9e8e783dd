' Runs a pop-up page that adds a new record to the FeeScheduleExp table and can copy the detail
' rows of an existing schedule onto it. Each request first checks that Session("ID") matches the
' current session ID and ends the response if it does not. The first load fills the "based on"
' dropdown and stores the loaded table and its adapter in session. Both save controls call
' fp_saveNewScheduleID, which adds the row through those cached objects, so that first load must
' come before any save. A successful save sets session flags, closes the window and asks the
' opening window to refresh.
Imports System.Data.OleDb

Partial Class AddNewEFS
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' EFS_AlternateCheck is set on every request to mirror EFS_NoRecords.
        If Session("EFS_NoRecords") = True Then
            Session("EFS_AlternateCheck") = True
        Else
            Session("EFS_AlternateCheck") = False
        End If
        'Kill the page when user clicks on ie 'Back' button
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            ' Response.End stops the request here, so a stale page never reaches the save logic.
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Filling only on the first request keeps the user's dropdown choice and the cached table
        ' across postbacks.
        If Not IsPostBack Then
            fp_floodScheduleIdsDropDown()
            fp_getBrowsercompatability()
            fp_setAttributes()
        End If
    End Sub
    Private Sub fp_setAttributes()
        lnk_NHelp.Attributes.Add("href", "javascript:DisplayHelp('../WebiHelp/how_do_i/how_do_i_create_efs.htm','false')")
        img_NHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../WebiHelp/how_do_i/how_do_i_create_efs.htm','false');return false;")
        img_NCancel.Attributes.Add("onclick", "javascript:window.close()")
        lnk_NCancel.Attributes.Add("onclick", "javascript:window.close()")
    End Sub
    Private Sub fp_getBrowsercompatability()
        ddbasedOn.Style.Add("width", "266")
        txtNewScheduleID.Style.Add("width", "266")
        txtNewScheduleDesc.Style.Add("width", "266")
    End Sub
    Private Sub fp_floodScheduleIdsDropDown()
        Try
            Dim dt As New DataTable
            Dim da As New OleDbDataAdapter("Select FSExpID,FSNAME,Status from FeeScheduleExp", CType(Session("cnGlobal"), OleDbConnection))
            da.Fill(dt)
            ' The command builder gives the cached adapter an INSERT command derived from its
            ' SELECT, which the later Update call needs.
            Dim cbSchedules As New OleDbCommandBuilder(da)
            ddbasedOn.DataValueField = "FSExpID"
            ddbasedOn.DataSource = dt
            ddbasedOn.DataBind()
            ddbasedOn.DataValueField = "FSExpID"
            ddbasedOn.DataSource = dt
            ddbasedOn.DataBind()
            ' Later postbacks add the new row to this cached table and save it through the cached
            ' adapter.
            Session("dt_ExpSchedule") = dt
            Session("da_ExpSchedule") = da

        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub img_Nsave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles img_Nsave.Click
        fp_saveNewScheduleID()
    End Sub

    Private Sub fp_saveNewScheduleID()
        ' Rejects a blank ID, a leading space, a comma or a single quote. For example, " A1" fails
        ' because it starts with a space, even though it is not blank after trimming.
        If txtNewScheduleID.Text.Trim = "" Or txtNewScheduleID.Text.StartsWith(" ") Or txtNewScheduleID.Text.IndexOf(",") >= 0 Or txtNewScheduleID.Text.IndexOf("'") >= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(AddNewEFS), "Alert Message", "<script language=Javascript> var Msg='Please enter a valid EFS ID\n';Msg+='Try removing leading spaces and comma/single quotes from Fee Schedule ID';alert(Msg); </script>")
            Exit Sub
        End If
        If txtNewScheduleID.Text.Trim = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(AddNewEFS), "Message", "<script language=Javascript> alert('ScheduleID is Required.'); </script>")
            Exit Sub
        End If
        ' The duplicate check queries the database with the trimmed ID, so an ID saved elsewhere
        ' after the cache was loaded is still caught.
        If ff_chechkDupeID(txtNewScheduleID.Text.Trim) = True Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(AddNewEFS), "Message", "<script language=Javascript> alert('Duplicate Schedule ID.'); </script>")
        Else
            Dim newrow As DataRow = CType(Session("dt_ExpSchedule"), DataTable).NewRow
            newrow("FSExpID") = txtNewScheduleID.Text.Trim
            newrow("FSName") = txtNewScheduleDesc.Text.Trim
            newrow("Status") = "Active"
            CType(Session("dt_ExpSchedule"), DataTable).Rows.Add(newrow)
            ' Update sends only rows in the Added state, so only the new row is inserted.
            CType(Session("da_ExpSchedule"), OleDbDataAdapter).Update(CType(Session("dt_ExpSchedule"), DataTable))
            If chkBasedOn.Checked = True And Not ddbasedOn.SelectedItem Is Nothing Then
                ' Details are copied only after the parent row has been saved.
                fp_FillDetails()
                ' Reloading replaces the cached table and adapter with the current database
                ' contents, including the new row.
                fp_floodScheduleIdsDropDown()
            End If
            Session("NewRecordAdded") = True
            Session("EFS_NoRecords") = False
            ' The script closes the pop-up and calls RefreshOpener on the opener window. If that
            ' call throws, it tries to close the window again.
            Page.ClientScript.RegisterClientScriptBlock(GetType(AddNewEFS), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            Session("NewEFSID") = txtNewScheduleID.Text.Trim
            txtNewScheduleID.Text = ""
            txtNewScheduleDesc.Text = ""
            chkBasedOn.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Requires Session("dt_ExpScheduleDetails") and Session("da_ExpScheduleDetails") to already
    ''' hold the detail table and its adapter.
    ''' </summary>
    Private Sub fp_FillDetails()
        Try
            Dim da As New OleDbDataAdapter("select * from FeeScheduleDetailExp where FSExpID=?", CType(Session("CnGlobal"), OleDbConnection))
            da.SelectCommand.Parameters.AddWithValue("?", ddbasedOn.SelectedItem.Text.Trim)
            Dim dt As New DataTable
            Dim cb As New OleDbCommandBuilder(da)
            da.Fill(dt)
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim newrow As DataRow = CType(Session("dt_ExpScheduleDetails"), DataTable).NewRow
                ' Each row starts as a copy of a source row. It then gets a new GUID counter, the
                ' current UTC time and the new schedule ID, so copies do not repeat the source
                ' rows' counters.
                newrow.ItemArray = dt.Rows(i).ItemArray
                newrow("FSCounter") = System.Guid.NewGuid()
                newrow("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                newrow("FSExpID") = txtNewScheduleID.Text.Trim
                CType(Session("dt_ExpScheduleDetails"), DataTable).Rows.Add(newrow)
            Next
            CType(Session("da_ExpScheduleDetails"), OleDbDataAdapter).Update(CType(Session("dt_ExpScheduleDetails"), DataTable))
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Function ff_chechkDupeID(ByVal id As String) As Boolean
        Dim cmd_ChkDupe As New OleDbCommand("Select count(*) from FeeScheduleExp where FSExpID=?", CType(Session("cnGlobal"), OleDbConnection))
        cmd_ChkDupe.Parameters.AddWithValue("?", id)
        ' ExecuteScalar returns the row count. Any value above zero means the ID already exists.
        If cmd_ChkDupe.ExecuteScalar > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub lnk_Nsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnk_Nsave.Click
        fp_saveNewScheduleID()
    End Sub
End Class
