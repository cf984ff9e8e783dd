''' <summary>
''' The new service fee schedule window that ServiceFeeSchedule opens (FeeSchedule/AddNewSFS.aspx): it adds
''' the schedule and hands its ID back through Session("NewSFSID") and Session("ShowNewInfo").
''' </summary>
Partial Public Class AddNewSFS
    Inherits System.Web.UI.Page

    Protected WithEvents txtNewScheduleID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNewScheduleDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents img_Nsave As Global.System.Web.UI.WebControls.ImageButton

    ''' <summary>
    ''' Unless Session("ID") matches this session's ID, Response.End stops the request here, so the
    ''' save handler never runs. AlternateCheck becomes True only when NoRecords is True.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("ID") <> Session.SessionID Then
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        Session("AlternateCheck") = (Session("NoRecords") = True)
    End Sub

    Private Sub img_Nsave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles img_Nsave.Click
        Dim id As String = txtNewScheduleID.Text.Trim
        Dim con As OleDbConnection = CType(Session("cnGlobal"), OleDbConnection)
        ' The ID is trimmed first. An empty ID, or one containing a comma or an apostrophe, gets
        ' an alert and nothing is written.
        If id = "" Or id.IndexOf(",") >= 0 Or id.IndexOf("'") >= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(AddNewSFS), "Message", "<script language=Javascript> alert('Please enter a valid SFS ID'); </script>")
            Exit Sub
        End If
        ' OleDb binds "?" markers by position, so each parameter's name is ignored.
        Dim cmdDupe As New OleDbCommand("Select count(*) from FeeSchedule where FSID=?", con)
        cmdDupe.Parameters.AddWithValue("?", id)
        If cmdDupe.ExecuteScalar > 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(AddNewSFS), "Message", "<script language=Javascript> alert('Duplicate Schedule ID.'); </script>")
            Exit Sub
        End If
        ' The parameters must be added in column order: ID first, then the trimmed description.
        Dim cmdAdd As New OleDbCommand("INSERT INTO FeeSchedule (FSID, FSName, Status) VALUES (?, ?, 'Active')", con)
        cmdAdd.Parameters.AddWithValue("?", id)
        cmdAdd.Parameters.AddWithValue("?", txtNewScheduleDesc.Text.Trim)
        cmdAdd.ExecuteNonQuery()
        ' These session values are set before the script that closes the window and calls the
        ' opener's RefreshOpener is registered.
        Session("NewSFSID") = id
        Session("ShowNewInfo") = True
        Session("NoRecords") = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(AddNewSFS), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub
End Class
