Imports System.Web
Partial Public Class NSS
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private dr As OleDb.OleDbDataReader
    ''' <summary>
    ''' Name of the logged-in user, read from Session("SUser") on every request in Page_Load. Page
    ''' fields do not survive between requests, so the click handlers rely on that reread. The save,
    ''' load and combo routines treat "SUPERVISOR" in any letter case as a special account.
    ''' </summary>
    Private l_user As String = String.Empty
    Private lsTemp As String = String.Empty

    ''' <summary>
    ''' Checks the session first and, on the first request only, wires the client scripts, shows the
    ''' user name and fills the template list. On postbacks it only restores l_user, which must
    ''' happen before any click handler runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            ' A stored Session("ID") that differs from the current session ID, including one that
            ' was never set, counts as expired. Response.End stops the request here, so neither
            ' the rest of Page_Load nor any click handler runs.
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Not Page.IsPostBack Then
            control_Attributes()
            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../WebiHelp/named_security_settings.htm',0)")
            l_user = CType(Session("SUser"), String)
            ' The name is appended only on the first load, so postbacks do not add it again.
            lbl_three.Text = lbl_three.Text + "  " + l_user
            fp_PopulateNSSCombo()
        Else
            l_user = CType(Session("SUser"), String)
        End If
        ' Runs on every request, postbacks included, so the hover scripts are always present on
        ' the rendered buttons.
        AddControlAttributes()
    End Sub

    ''' <summary>
    ''' Builds a list of employees, excluding rows where IsSub is -1, and stores the table in
    ''' Session("EmpCloneData"). Each row's display text joins ID, last name and first name with "
    ''' || ". For example, E1, Smith and John give "E1 || Smith || John".
    ''' </summary>
    Private Sub fp_PopulateCloneCombo()
        Dim l_Sql, lsProvider As String
        'laod the CloneEmp Combo
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            ' For the SQL provider, + concatenates and coalesce turns null names into empty text.
            ' The other branch concatenates with &.
            l_Sql = "SELECT EmployeeID, EmployeeID + ' || ' + coalesce(EmpLName,'')  + ' || ' + coalesce(EmpFName,'') as ID "
        Else
            l_Sql = "SELECT EmployeeID, EmployeeID & ' || ' & EmpLName  & ' || ' & EmpFName as ID "
        End If
        l_Sql &= " FROM Employee WHERE IsSub <>-1  "

        Session("EmpCloneData") = fp_GetDataTable(l_Sql)
    End Sub

    ''' <summary>
    ''' Fills a table from the session connection "CnGlobal". Any failure returns Nothing instead of
    ''' raising, so callers must expect Nothing.
    ''' </summary>
    Private Function fp_GetDataTable(ByVal SQL As String) As System.Data.DataTable
        Dim DA As New OleDb.OleDbDataAdapter(SQL, CType(Session("CnGlobal"), OleDb.OleDbConnection))
        Dim DT As New DataTable
        Try
            DA.Fill(DT)
            Return DT
        Catch Exp As Exception
            Return Nothing
        Finally
            DA.Dispose()
            DT.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Copies the current user's SecurityTable rows into EmpSecurityTemplate under the name in
    ''' cmdTemplate. Each ModuleID either updates the template row that already exists or adds a new
    ''' one. The supervisor account returns without saving anything.
    ''' </summary>
    Private Sub fp_SaveTemp()
        If l_user.ToString.ToUpper = "SUPERVISOR" Then Exit Sub

        Dim cmd As New System.Data.OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader = Nothing
        Try
            Dim DbConnection1 As New System.Data.OleDb.OleDbConnection
            Dim lsSQL As String

            cmd.Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)
            ' OleDb binds ? placeholders by position, not by the parameter name.
            lsSQL = "SELECT SecurityTable.* FROM SecurityTable WHERE EmployeeID=?;"
            cmd.CommandText = lsSQL
            cmd.Parameters.AddWithValue("@EmployeeID", l_user)
            dr = cmd.ExecuteReader()

            lsSQL = "SELECT EmpSecurityTemplate.* FROM EmpSecurityTemplate"
            Dim DA As New OleDb.OleDbDataAdapter(lsSQL, CType(Session("CnGlobal"), OleDb.OleDbConnection))
            Dim Tb As New DataTable
            ' The builder generates the insert and update commands that DA.Update uses. Generated
            ' updates need the selected table to expose a primary key or a unique column.
            Dim DBCmd As New OleDb.OleDbCommandBuilder(DA)

            DA.Fill(Tb)
            Dim XRow As DataRow
            Dim DRArr() As DataRow

            While dr.Read
                ' ModuleID is matched as a number, and the name is quoted with embedded quotes
                ' doubled. For example, module 3 and O'Brien give "ModuleID=3 and
                ' SettingName='O''Brien'".
                DRArr = Tb.Select("ModuleID=" & dr.Item("ModuleId") & " and SettingName='" & Replace(cmdTemplate.Text.Trim, "'", "''") & "'")
                If DRArr.Length > 0 Then
                    DRArr(0).Item("Settings") = dr.Item("Settings")
                Else
                    ' Columns are filled by position, so this relies on EmpSecurityTemplate's
                    ' column order being ModuleID, SettingName, Settings.
                    XRow = Tb.NewRow()
                    XRow.Item(0) = dr.Item("ModuleID")
                    XRow.Item(1) = cmdTemplate.Text.Trim
                    XRow.Item(2) = dr.Item("Settings")
                    Tb.Rows.Add(XRow)
                End If
            End While
            DA.Update(Tb)
        Catch exp As Exception
            ' Every failure ends in this browser alert. Registering by key means only one block
            ' named "Alert Message" is emitted per request.
            Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> alert('Unable to save the Security Template.'); </script>")
        Finally
            ' Closing the reader here releases the shared session connection for later commands,
            ' even after a failure.
            If dr IsNot Nothing Then dr.Close()
        End Try
    End Sub

    Sub control_Attributes()
        btnClose.Attributes.Add("onclick", "javascript:window.close()")
        btnClose.Attributes.Add("onclick", "javascript:window.close()")
    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        fp_SaveTemp()
    End Sub

    ''' <summary>
    ''' The reverse of fp_SaveTemp. It copies the chosen template's rows into the user's
    ''' SecurityTable rows, then records the template name in Employee.EmpNSS, then closes the
    ''' window. The supervisor account only triggers LogoutNavigator.
    ''' </summary>
    Sub fp_LoadTemp()
        Dim cmd As New System.Data.OleDb.OleDbCommand
        Dim tmp As String = String.Empty
        Dim tmp1 As String = String.Empty

        If l_user.ToString.ToUpper = "SUPERVISOR" Then
            MaintainScrollPositionOnPostBack = False
            Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
        Else
            Dim dr As OleDb.OleDbDataReader = Nothing
            Try
                Dim DbConnection1 As New System.Data.OleDb.OleDbConnection
                Dim l_Sql As String
                cmd.Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)
                l_Sql = "SELECT EmpSecurityTemplate.* FROM EmpSecurityTemplate WHERE SettingName=?;"
                cmd.CommandText = l_Sql
                cmd.Parameters.AddWithValue("@SettingName", cmdTemplate.Text)
                l_Sql = String.Empty
                dr = cmd.ExecuteReader()

                l_Sql = "SELECT SecurityTable.* FROM SecurityTable"
                Dim DA As New OleDb.OleDbDataAdapter(l_Sql, CType(Session("CnGlobal"), OleDb.OleDbConnection))
                Dim Tb As New DataTable
                Dim DBCmd As New OleDb.OleDbCommandBuilder(DA)

                DA.Fill(Tb)
                Dim XRow As DataRow
                Dim DRArr() As DataRow

                While dr.Read
                    DRArr = Tb.Select("ModuleID=" & dr.Item("ModuleId") & " and EmployeeID='" & Replace(l_user, "'", "''") & "'")
                    If DRArr.Length > 0 Then
                        ' Module 0 keeps the user's own text before the first "|" and takes the
                        ' template's text from its first "|" onward. For example, user "abc|1|2"
                        ' and template "xyz|9|9" give "abc|9|9". A non-empty user value with no
                        ' "|" throws, which ends in the load-failure alert.
                        If dr.Item("ModuleId") = 0 Then
                            If DRArr(0).Item("Settings") <> "" Then
                                tmp = DRArr(0).Item("Settings").Substring(0, DRArr(0).Item("Settings").IndexOf("|"))
                            End If
                            If dr.Item("Settings") <> "" Then
                                tmp1 = dr.Item("Settings")
                                tmp1 = tmp1.Remove(0, tmp1.IndexOf("|"))
                            End If
                            DRArr(0).Item("Settings") = tmp + tmp1
                        Else
                            DRArr(0).Item("Settings") = dr.Item("Settings")
                        End If
                    Else
                        ' A module the user has no row for gets the template's settings unchanged,
                        ' even for module 0.
                        XRow = Tb.NewRow()
                        XRow.Item(0) = dr.Item("ModuleID")
                        XRow.Item(1) = l_user
                        XRow.Item(2) = dr.Item("Settings")
                        Tb.Rows.Add(XRow)
                    End If
                End While

                DA.Update(Tb)
                ' The reader must be closed before cmd is executed again on the same connection.
                dr.Close()
                l_Sql = String.Empty
                l_Sql = "Update Employee SET EmpNSS=? WHERE EmployeeID=?;"
                cmd.CommandText = l_Sql
                ' Clearing removes the earlier SettingName parameter. The two added values then
                ' match the ? order EmpNSS, EmployeeID.
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@EmpNSS", cmdTemplate.Text.Trim)
                cmd.Parameters.AddWithValue("@EmployeeID", l_user)
                cmd.ExecuteNonQuery()
            Catch exp As Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> alert('Unable to load the Security Template.'); </script>")
                ' Leaving here skips the window close below, so the alert stays visible. Finally
                ' still closes the reader.
                Exit Sub
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            MaintainScrollPositionOnPostBack = False
            ' Closes the popup and asks the opener to refresh. If the opener or its RefreshOpener
            ' is missing, the catch only closes the window.
            Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
        End If
    End Sub

    ''' <summary>
    ''' Refuses the seven standard names, compared trimmed and in upper case, and refuses an empty
    ''' selection. Otherwise it deletes the template, resets the current user's security rows from
    ''' "Default" and moves every employee that used the deleted name to "Default".
    ''' </summary>
    Sub fp_deleteSecTempl()
        Dim secTpl As String
        secTpl = cmdTemplate.Text.Trim.ToUpper
        If secTpl = "BILLING ONLY" OrElse _
        secTpl = "DEFAULT" OrElse secTpl = "FULL ACCESS" OrElse _
        secTpl = "MANAGER LEVEL ACCESS" OrElse secTpl = "PRINCIPAL" OrElse _
        secTpl = "TIME AND EXPENSE ONLY" OrElse secTpl = "TIME ENTRY ONLY" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> alert('Cannot delete the standard Security Template .'); </script>")
            Exit Sub

        ElseIf secTpl = String.Empty Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> alert('Please select a Security Template you want to delete.'); </script>")
            Exit Sub
        End If

        Dim cmd As New System.Data.OleDb.OleDbCommand
        Dim Tb As New DataTable
        Dim l_Sql, defaultTemplate As String
        Dim DA As OleDb.OleDbDataAdapter
        defaultTemplate = "Default"

        Try
            cmd.Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)
            l_Sql = "SELECT COUNT(*) FROM EmpSecurityTemplate WHERE SettingName=?;"
            cmd.CommandText = l_Sql
            cmd.Parameters.AddWithValue("@SettingName", cmdTemplate.Text)
            Dim count As Integer = CType(cmd.ExecuteScalar(), Integer)
            ' The first DELETE removes all matching rows, so later passes affect nothing. A count
            ' of 0 skips deletion entirely.
            For i As Integer = 0 To count - 1
                l_Sql = "DELETE FROM EmpSecurityTemplate WHERE SettingName=?;"
                cmd.CommandText = l_Sql
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@SettingName", cmdTemplate.Text)
                cmd.ExecuteNonQuery()
            Next

            Dim xTmp As String
            Dim xSettings As String = String.Empty
            Dim NewSettingForUser As String = String.Empty
            Dim arr() As String
            xSettings = ""
            l_Sql = "SELECT Settings FROM SecurityTable WHERE ModuleID=0 AND EmployeeID = ?"
            cmd.CommandText = l_Sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@EmployeeID", l_user & "")
            ' Appending "" turns a missing or null result into empty text. Only the part before
            ' the first "|" is kept, so "abc|1|2" becomes "abc|". With nothing stored, the prefix
            ' is built from DoEncrypt of the user name instead.
            xSettings = cmd.ExecuteScalar & ""
            If xSettings.Trim = "" Then
                xSettings = DoEncrypt(l_user) & "|"
            Else
                arr = Split(xSettings, "|")
                xSettings = arr(0) & "|"
            End If

            'get the default template
            l_Sql = "SELECT ModuleID, Settings From EmpSecurityTemplate Where SettingName='" & defaultTemplate & "';"
            DA = New OleDb.OleDbDataAdapter(l_Sql, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            DA.Fill(Tb)
            For i As Integer = 0 To Tb.Rows.Count - 1
                ' For module 0, the default template's text after its first "|" is appended to the
                ' user's prefix. For example, "def|5|6" with "abc|" gives "abc|5|6". With no "|",
                ' IndexOf gives -1, so the whole text is kept.
                If Tb.Rows(i).Item(0) = "0" Then
                    xTmp = CStr(Tb.Rows(i).Item(1) & "")
                    xTmp = xTmp.Substring(xTmp.IndexOf("|") + 1)
                    NewSettingForUser = xSettings & xTmp & ""
                Else
                    NewSettingForUser = CStr(Tb.Rows(i).Item(1) & "")
                End If
                l_Sql = String.Empty
                ' Only existing SecurityTable rows are updated. A module the user lacks a row for
                ' gets no new row here.
                l_Sql = "UPDATE SecurityTable SET Settings='" & Replace(NewSettingForUser, "'", "''")
                l_Sql = l_Sql & "' WHERE ModuleID=" & Tb.Rows(i).Item(0) & "  AND EmployeeID='" & Replace(l_user, "'", "''") & "';"
                Call gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), l_Sql)
            Next

            l_Sql = String.Empty
            l_Sql = "UPDATE Employee SET EmpNSS=? WHERE  EmpNSS=?;"
            cmd.CommandText = l_Sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@NewEmpNSS", defaultTemplate)
            cmd.Parameters.AddWithValue("@OldEmpNSS", cmdTemplate.Text)
            cmd.ExecuteNonQuery()
        Catch exp As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> alert('Unable to delete the Security Template.'); </script>")
        Finally
            ' The cleanup runs on success and failure alike. DA may still be Nothing if the
            ' failure came before it was created.
            DA = Nothing
            Tb.Dispose()
            Tb = Nothing
            cmd.Dispose()
            cmd = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Runs after the client-side window.close added in control_Attributes. On the server it emits
    ''' the LogoutNavigator call, the same as lnkClose.
    ''' </summary>
    Protected Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClose.Click
        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    Protected Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveTemp()
    End Sub

    ''' <summary>
    ''' Fills cmdTemplate with the distinct template names plus a leading "Custom" entry, then
    ''' selects the user's current template. Both provider branches use the same query.
    ''' </summary>
    Sub fp_PopulateNSSCombo()
        Dim l_Sql As String = ""
        Try
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                l_Sql = "SELECT DISTINCT SettingName as myText FROM EmpSecurityTemplate "
            Else
                l_Sql = "SELECT DISTINCT SettingName as myText FROM EmpSecurityTemplate "
            End If
            Dim _DT As DataTable = fp_GetDataTable(l_Sql)
            Dim LNewRow As DataRow = _DT.NewRow()
            LNewRow(0) = "Custom"
            _DT.Rows.InsertAt(LNewRow, 0)
            cmdTemplate.DataSource = _DT
            cmdTemplate.DataBind()
            cmdTemplate.DataTextField = "myText"
            cmdTemplate.DataValueField = "myText"
        Catch ex As Exception
        End Try

        Try
            ' The supervisor always sees "Full Access", and other users see their stored EmpNSS. A
            ' stored name that is not in the list raises an exception, and the empty Catch
            ' swallows it, so the default selection stays.
            If l_user.ToUpper.Trim = "SUPERVISOR" Then
                cmdTemplate.SelectedValue = "Full Access"
            Else
                l_Sql = "SELECT EmpNSS FROM Employee WHERE EmployeeID=?"
                Dim cmd As New OleDb.OleDbCommand(l_Sql, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                cmd.Parameters.AddWithValue("@EmployeeID", l_user.Trim())
                Dim template As String = String.Empty
                If IsDBNull(cmd.ExecuteScalar()) = False Then
                    template = CType(cmd.ExecuteScalar(), String)
                    cmdTemplate.SelectedValue = template
                End If
                cmd.Dispose()
                cmd = Nothing
            End If
        Catch exp As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Swaps each image button's picture on hover through client functions that the page itself
    ''' must supply.
    ''' </summary>
    Sub AddControlAttributes()
        btnClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        btnClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        btnDel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/Refreshglow.gif')")
        btnDel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Refresh.gif')")

        cmbLoad.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/Cancelglow.gif')")
        cmbLoad.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Cancel.gif')")

    End Sub

    ''' <summary>
    ''' Each link and image button pair calls the same routine, so the two behave identically.
    ''' </summary>
    Protected Sub lnkDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDel.Click
        fp_deleteSecTempl()
    End Sub

    Protected Sub btnDel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDel.Click
        fp_deleteSecTempl()
    End Sub

    Protected Sub cmbLoad_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbLoad.Click
        fp_LoadTemp()
    End Sub

    Protected Sub lnkLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLoad.Click
        fp_LoadTemp()
    End Sub

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(NSS), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub


End Class
