''' <summary>
''' The employee security editor the settings navigator opens (Security/FrmSecurity.aspx): choose an
''' employee (Session("SUser"), as NSS reads it), tick each stored module's flags and save them.
''' Module 0 begins with the password field, which is kept as stored and never shown.
''' </summary>
Partial Public Class FrmSecurity
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Session("MainSecurity_SECURITY") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have Websuite permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        If Not Page.IsPostBack Then
            ddlEmployee.DataSource = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "SELECT DISTINCT EmployeeID FROM SecurityTable ORDER BY EmployeeID", 0, 10, 1000, True)
            ddlEmployee.DataBind()
            If ddlEmployee.Items.FindByValue(Session("SUser") & "") IsNot Nothing Then ddlEmployee.SelectedValue = Session("SUser")
            fp_ShowSettings()
        End If
    End Sub

    Private Sub ddlEmployee_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlEmployee.SelectedIndexChanged
        fp_ShowSettings()
    End Sub

    ''' <summary>The chosen employee's SecurityTable rows, in module order.</summary>
    Private Function fp_GetSettings() As DataTable
        Dim da As New OleDbDataAdapter("SELECT ModuleID, Settings FROM SecurityTable WHERE EmployeeID=? ORDER BY ModuleID", CType(Session("cnGlobal"), OleDbConnection))
        da.SelectCommand.Parameters.AddWithValue("@EmployeeID", Session("SUser") & "")
        Dim dt As New DataTable
        da.Fill(dt)
        Return dt
    End Function

    Private Sub fp_ShowSettings()
        Session("SUser") = ddlEmployee.SelectedValue
        rptModules.DataSource = fp_GetSettings()
        rptModules.DataBind()
    End Sub

    Private Sub rptModules_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptModules.ItemDataBound
        Dim row As DataRowView = CType(e.Item.DataItem, DataRowView)
        Dim moduleID As Integer = CInt(row("ModuleID"))
        Dim s As String = row("Settings") & ""
        ' Module 0: the flags follow the password field (as gf_GetSecuritySettings removes it).
        If moduleID = ToolbarButtons.GEN Then s = If(s.IndexOf("|") < 0, "", s.Substring(s.IndexOf("|") + 1))
        If s.EndsWith("|") Then s = s.Substring(0, s.Length - 1)
        CType(e.Item.FindControl("hidModule"), HiddenField).Value = CStr(moduleID)
        CType(e.Item.FindControl("lblModule"), Label).Text = If([Enum].GetName(GetType(ToolbarButtons), moduleID), CStr(moduleID))
        Dim chk As CheckBoxList = CType(e.Item.FindControl("chkFlags"), CheckBoxList)
        If s = "" Then Exit Sub
        Dim flags() As String = Split(s, "|")
        For i As Integer = 0 To flags.Length - 1
            ' An empty flag counts as 1, as frmLogin reads them.
            chk.Items.Add(New ListItem(CStr(i)) With {.Selected = flags(i) <> "0"})
        Next
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim dt As DataTable = fp_GetSettings()
        Dim strErrMsg As String = String.Empty
        For Each item As RepeaterItem In rptModules.Items
            Dim chk As CheckBoxList = CType(item.FindControl("chkFlags"), CheckBoxList)
            Dim moduleID As Integer = CInt(CType(item.FindControl("hidModule"), HiddenField).Value)
            Dim rows() As DataRow = dt.Select("ModuleID=" & moduleID)
            If chk.Items.Count = 0 OrElse rows.Length = 0 Then Continue For
            Dim s As String = String.Empty
            ' Module 0 keeps its stored password field (up to the first "|") as CopyTo and NSS do.
            If moduleID = ToolbarButtons.GEN Then s = CStr(rows(0)("Settings")).Substring(0, CStr(rows(0)("Settings")).IndexOf("|") + 1)
            ' Mono's CheckBoxList does not take the posted ticks back, so they are read from the form.
            For i As Integer = 0 To chk.Items.Count - 1
                s &= If(String.IsNullOrEmpty(Request.Form(chk.UniqueID & "$" & i)), "0", "1") & "|"
            Next
            mdlGProc.gf_setSecuritySettings(moduleID, Session("SUser") & "", s, strErrMsg)
        Next
        fp_ShowSettings()
    End Sub
End Class
