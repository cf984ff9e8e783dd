Imports System.Data.OleDb
Imports System.web.UI.WebControls
Imports System.Data

''' <summary>
''' Maintains the groups of one group table, chosen by the VWBY query string value (Client,
''' Employee, Vendor, Project, Activity or Expense). Most handlers branch on that value to pick the
''' table, key column and permissions. State that must survive postbacks is kept in Session: the
''' grid query (GSQLQ), the loaded table (GrpsDtable), the sort direction, the selected record's
''' fields and the permission flags.
''' </summary>
Public Class Groups
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the most recently loaded table only for the current request; page fields are rebuilt
    ''' on each postback, so BindGrid also caches the table in Session("GrpsDtable") for sorting.
    ''' </summary>
    Dim dt As New DataTable

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A request whose session ID differs from the one stored at login gets only the expiry
        ' message; Response.End stops the page before any control or data work.
        If Session("ID") <> Session.SessionID Then
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Runs on every request, including postbacks, so the title and the name length limit are
        ' reapplied each time.
        fp_CheckPageTitle()
        ' First load only. Permissions are read and applied before the grid is bound and before
        ' fp_NewGroups, because fp_NewGroups enables Save from Groups_AllowAddNew.
        If Not Page.IsPostBack Then
            Session("FrmGroups") = Nothing
            Session("ParentPageGroups") = Nothing
            fp_getUserSecurity(Session("gs_UserID"))
            fp_ImlementSecurities()
            fp_BindGrid()
            ' Stored as ASC so that the first sort click in the grid sorts descending.
            Session("Grps_LastSortOrder") = "ASC"
            fp_NewGroups()
            fp_setControlAttributes()
            gp_SetCSSGrid(gridGrps)
        End If


    End Sub
    Public Sub fp_CheckPageTitle()
        Try
            ' Names are limited to 35 characters by default; only the Activity case raises this to
            ' 50. For an unknown VWBY value, the title and label keep their markup defaults.
            txtGrpName.MaxLength = 35
            Select Case (Request.QueryString("VWBY"))
                Case "Client"
                    Page.Title = Session("Client_CustomLabel") & " Groups"
                    lblTitle.Text = Session("Client_CustomLabel") & " Groups"
                Case "Employee"
                    Page.Title = Session("gs_Employee_CusLabels_0") & " Groups"
                    lblTitle.Text = Session("gs_Employee_CusLabels_0") & " Groups"
                Case "Vendor"
                    Page.Title = Session("VNDRCustonLabel") & " Groups"
                    lblTitle.Text = Session("VNDRCustonLabel") & " Groups"
                Case "Project"
                    Page.Title = Session("gs_Project_CusLabels_0") & " Groups"
                    lblTitle.Text = Session("gs_Project_CusLabels_0") & " Groups"
                Case "Activity"
                    txtGrpName.MaxLength = 50
                    Page.Title = Session("Activity_CustomLabel") & " Groups"
                    lblTitle.Text = Session("Activity_CustomLabel") & " Groups"
                Case "Expense"
                    Page.Title = Session("EC_CustomLabel") & " Groups"
                    lblTitle.Text = Session("EC_CustomLabel") & " Groups"
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Public Sub fp_BindGrid()
        Try
            ' Every query aliases its ID and name columns to GID and GNAME, so one grid layout
            ' serves all six tables. The query is kept in Session("GSQLQ") so that save, update,
            ' delete and cancel can rebind the grid without knowing the table.
            Select Case (Request.QueryString("VWBY"))

                Case "Client"
                    Session("GSQLQ") = "SELECT CGID AS GID,CGNAME AS GNAME,IsInActive from ClientGroup ;"
                    BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
                    Session("ParentPageGroups") = "Client/ClientGroup.aspx"

                Case "Employee"
                    ' Employee and vendor groups share the EmployeeGroup table and are told apart
                    ' by IsVendorGroup: 0 for employees, -1 for vendors.
                    Session("GSQLQ") = "SELECT EGID AS GID,EGNAME AS GNAME,IsInActive from EmployeeGroup where IsVendorGroup=0;"
                    BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
                    Session("ParentPageGroups") = "Employee/EmployeeGroup.aspx"

                Case "Vendor"
                    Session("GSQLQ") = "SELECT EGID AS GID,EGNAME AS GNAME,IsInActive from EmployeeGroup where IsVendorGroup=-1;"

                    BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
                    Session("ParentPageGroups") = "Vendor/VendorGroup.aspx"

                Case "Project"
                    Session("GSQLQ") = "SELECT PGID AS GID,PGNAME AS GNAME,IsInActive from ProjectGroup ;"
                    BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
                    Session("ParentPageGroups") = "Project/ProjectGroup.aspx"

                Case "Activity"
                    Session("GSQLQ") = "SELECT AGID AS GID,AGDesc AS GNAME,IsInActive from ActivityGroup ;"
                    BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
                    Session("ParentPageGroups") = "Activity/ActivityGroup.aspx"

                Case "Expense"
                    Session("GSQLQ") = "SELECT XGID AS GID,XGNAME AS GNAME,IsInActive from ExpenseGroup ;"
                    BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
                    ' Unlike the other cases, this parent page path has no folder prefix.
                    Session("ParentPageGroups") = "ExpenseGroup.aspx"

            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Sub fp_SetBrowserCompatabilitySettings()
    End Sub
    Private Sub fp_setControlAttributes()
        'Sets the control attributes
        Select Case Request.QueryString("VWBY")

            Case "Client"
                cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/new_client_group.htm',true);return false;")
                lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/new_client_group.htm',true);")
            Case "Employee"
                cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/new_employee_group.htm',true);return false;")
                lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/new_employee_group.htm',false);")
            Case "Vendor"
                cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/new_vendor_group.htm',true);return false;")
                lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/new_vendor_group.htm',false);")

            Case "Project"
                cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/new_project_group.htm',true);return false;")
                lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/new_project_group.htm',true);")

            Case "Activity"
                cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/new_activity_group.htm',true);return false;")
                lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/new_activity_group.htm',true);")

            Case "Expense"
                cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/new_expense_group.htm',true);return false;")
                lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/new_expense_group.htm',true);")
        End Select

        ' Each image button swaps between a normal and a glow image on hover, using client-side
        ' helper functions the page is expected to load.
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/save.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/update.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/delete.gif')")
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/help.gif')")
        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/cancel.gif')")

        ' The group ID is filtered twice: alphanumeric keys only while typing, and invalid
        ' characters removed on blur. The name is only cleaned on blur.
        txtGrpID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtGrpID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtGrpName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

    End Sub
    ''' <summary>
    ''' Turns the session permission flags into control states. Any permission not explicitly False
    ''' leaves its controls as they are, so this can only disable.
    ''' </summary>
    Private Sub fp_ImlementSecurities()
        ' This procedure checks for the user security settings.
        ' If these seetings are True then the necessary controls are enabled.


        If Session("Groups_AllowRead") = False Then
            ' Without read permission, the page writes a notice and ends the response, so nothing
            ' below, including the grid binding, runs.
            MaintainScrollPositionOnPostBack = False
            Response.Write("<CENTER><br><br><br><br><br><br><br><br><br>" & _
            "<FONT Face= 'Verdana' Color ='Navy'>" & _
            "You don't have Websuite permissions to access this page." & _
            "</B></FONT><br><P><P><FONT Face= 'Verdana' Color ='Navy' size='2'>" & _
            "Contact your administrator.<BR>Thank You!</FONT></CENTER>")
            Response.End()
        End If
        If Session("Groups_AllowUpdate") = False Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If
        If Session("Groups_AllowDelete") = False Then
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
        End If
        ' Add-new permission governs both the New and the Save controls, because saving always
        ' inserts a new row.
        If Session("Groups_AllowAddNew") = False Then
            cmdNew.Enabled = False
            lnkNew.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Starts with every permission granted, then lets fp_GetSecurity revoke some. The arguments
    ''' are a module number and four positions in that module's security string, for read, update,
    ''' delete and add. Employee and Vendor use the same module and positions. The Boolean return
    ''' value is never assigned.
    ''' </summary>
    Private Function fp_getUserSecurity(ByVal UID As String) As Boolean
        'This function gets the user security for Groups  page.

        Session("Groups_AllowRead") = True
        Session("Groups_AllowUpdate") = True
        Session("Groups_AllowDelete") = True
        Session("Groups_AllowAddNew") = True
        Session("Groups_AllowPrint") = True
        Select Case Request.QueryString("VWBY")
            Case "Client"
                fp_GetSecurity(6, 4, 5, 6, 7)
            Case "Employee"
                fp_GetSecurity(9, 5, 6, 7, 8)
            Case "Vendor"
                fp_GetSecurity(9, 5, 6, 7, 8)
            Case "Project"
                fp_GetSecurity(16, 5, 6, 7, 8)
            Case "Activity"
                fp_GetSecurity(1, 5, 6, 7, 8)
            Case "Expense"
                fp_GetSecurity(21, 5, 6, 7, 8)
        End Select
    End Function
    Public Sub fp_GetSecurity(ByVal ModID As Integer, ByVal SecBit1 As Int16, ByVal SecBit2 As Int16, ByVal SecBit3 As Int16, ByVal SecBit4 As Int16)
        ' Has 21 slots, indexes 0 to 20, all preset to 1 (allowed). The string "1" is converted to
        ' the byte 1.
        Dim mbytSecSet(20) As Byte
        Dim sSecs As String
        Dim K As Int16

        'Initialize security array
        For K = 0 To 20
            mbytSecSet(K) = "1"
        Next

        'Get the security bits from SecSet table
        sSecs = gf_GetSecuritySettings(ModID, Session("gs_UserID"), Session("cnGlobal"), True)

        ' Each pass turns an empty field "||" into "|1|". Three passes are needed because a single
        ' Replace skips overlapping matches. For example, "|||" becomes "|1||" and then "|1|1|".
        ' Empty fields therefore count as allowed.
        sSecs = sSecs.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

        'Go thru the security string and set the security array
        Dim qIndex As Int16
        ' Reads every second character, so single-character values separated by one delimiter map
        ' to consecutive slots. For example, "1|0|1" sets slots 0, 1 and 2 to 1, 0 and 1.
        For K = 0 To Len(Trim(sSecs)) - 1 Step 2
            Try
                ' The slot is reset to 1 first, so a character that fails byte conversion in the
                ' next step leaves the slot allowed. Past slot 20, both assignments throw and are
                ' ignored.
                mbytSecSet(qIndex) = "1"
            Catch ex As Exception
            End Try

            Try
                mbytSecSet(qIndex) = sSecs.Substring(K, 1)
            Catch ex As Exception
            End Try
            qIndex += 1
        Next

        ' Permissions are revoked only while security is switched on; otherwise all four flags
        ' keep the True set by fp_getUserSecurity.
        If Session("gb_SecurityOn") = True Then
            If mbytSecSet(SecBit1) = 0 Then Session("Groups_AllowRead") = False
            If mbytSecSet(SecBit2) = 0 Then Session("Groups_AllowUpdate") = False
            If mbytSecSet(SecBit3) = 0 Then Session("Groups_AllowDelete") = False
            If mbytSecSet(SecBit4) = 0 Then Session("Groups_AllowAddNew") = False
        End If
    End Sub
    Private Sub HideShowControls()
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub


    Private Sub fp_GetActivityCodeCustomLabel()
    End Sub

    Private Sub fp_DisplayActivityCustomLabels()
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads the query through the shared connection and caches the result in
    ''' Session("GrpsDtable"), which the sort handler reuses without querying again.
    ''' </summary>
    Private Sub BindGrid(ByVal SSQL As String, Optional ByVal sortfield As String = "ORDER BY CGID;")

        Try
            dt = gf_GetDataTable(Session("cnGlobal"), SSQL, 0, 100, Session("MaximumRecords"), False)
            Session("GrpsDtable") = dt
            gridGrps.DataSource = dt
            gridGrps.DataBind()

        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Error Message", "<script language=Javascript> alert('Unable to load the groups.'); </script>")
        Finally
            ' Runs even after a load failure, so an empty or failed load hides the grid instead of
            ' showing stale rows.
            If gridGrps.Items.Count > 0 Then
                gridGrps.Visible = True
            Else
                gridGrps.Visible = False
            End If

        End Try
    End Sub

    Public Sub ItemsGrid_Cancel(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridGrps.CancelCommand
        gridGrps.EditItemIndex = -1
    End Sub
    ''' <summary>
    ''' Searches the grid rows in order, comparing the ID in cell 1 with ActID, and returns the
    ''' first matching row index. If no row matches, the function returns its default value of 0.
    ''' </summary>
    Public Function fp_setSelectedIndex(ByVal grdItmCount As Integer, ByVal ActID As String) As Integer
        'This function finds the Selected index of the grid item

        For intCount = 0 To grdItmCount - 1

            If ActID = gridGrps.Items(intCount).Cells(1).Text Then
                fp_setSelectedIndex = CInt(intCount)
                Exit For
            End If
        Next
    End Function
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click




        fp_NewGroups()



    End Sub
    Private Sub fp_initializeControlValues()
        txtGrpID.Text = ""
        txtGrpName.Text = ""
        chkinactive.Checked = False
        txtGrpID.Focus()
    End Sub
    ''' <summary>
    ''' Sets the FrmGroups flag, then has the browser resubmit the opener's first form before
    ''' closing, presumably so the parent page can refresh its group lists. Errors in the script are
    ''' caught on the client side.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        On Error Resume Next
        MaintainScrollPositionOnPostBack = False
        fp_DisposeSessionVariables()
        Session("FrmGroups") = "yes"
        Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Close Window", "<script language=Javascript> try{ window.opener.document.forms(0).submit(); window.close(); }catch(e){} </script>")

    End Sub
    Private Sub fp_DisposeSessionVariables()
    End Sub

    ''' <summary>
    ''' Closes the window without the opener submit and without setting the FrmGroups flag.
    ''' </summary>
    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        On Error Resume Next
        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Close Window", "<script language=Javascript> window.close(); </script>")
    End Sub
    Private Sub cmdedit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        fp_fillControls()


    End Sub

    ''' <summary>
    ''' Runs the given one-parameter query and copies the record's first two columns into
    ''' Session("CGID") and Session("CGNAME"), for fp_fillControls to read. The columns are read by
    ''' position, so the table's first two columns must be the ID and the name.
    ''' </summary>
    Private Sub fp_UpdateSessionVars(ByVal sSQL As String, ByVal sGroupID As String)

        Try
            If gridGrps.SelectedIndex < 0 Then  'if there is no selection in the grid
                Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Alert Message", "<script language=Javascript> alert('Select the record from grid'); </script>")
                Exit Sub
            End If
            ' OleDb binds parameters by position, not by name, so the single @GID value fills the
            ' single ? in the query.
            Dim sqlcmd As New OleDbCommand(sSQL, Session("CnGlobal"))
            sqlcmd.Parameters.AddWithValue("@GID", sGroupID)
            Dim reader As OleDbDataReader
            reader = sqlcmd.ExecuteReader()

            ' If several rows match, the last one wins. When IsInActive is null, the previous
            ' record's CGIsInActive value stays in Session.
            While reader.Read() = True

                Session("CGID") = reader.Item(0) & ""
                Session("CGNAME") = reader.Item(1) & ""
                If Not IsDBNull(reader("IsInActive")) Then
                    ' Stored as the text "True" or "False"; fp_fillControls converts it back when
                    ' setting the checkbox.
                    Session("CGIsInActive") = CBool(reader("IsInActive")) & ""
                End If
            End While
            reader.Close()
            reader = Nothing
        Catch
        End Try
    End Sub

    Private Sub fp_fillControls()
        'This procedure is used for populating the controls
        'with the details of the particular field to edit.
        'It is called on the click event of edit link.

        txtGrpID.Text = Session("CGID")
        txtGrpName.Text = Session("CGNAME")
        ' A missing session value converts to False, leaving the checkbox clear.
        chkinactive.Checked = Session("CGIsInActive")
    End Sub
    Protected Sub gridGrps_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridGrps.ItemDataBound

        'This event handler makes the All & ALL V rows,disabled.


        If (e.Item.Cells(1).Text.Trim = "ALL") Or (e.Item.Cells(1).Text.Trim = "ALL V") Then
            e.Item.Enabled = False
        End If


    End Sub
    Protected Sub gridActivity_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridGrps.PageIndexChanged

    End Sub
    ''' <summary>
    ''' Switches the form to editing the selected grid row. Save is disabled and Update, Delete and
    ''' Cancel are enabled. The ID box is locked because the ID is the key the update and delete
    ''' statements match on.
    ''' </summary>
    Private Sub SetGridEditMode()
        Try

            cmdSave.Enabled = False
            lnkSave.Enabled = False

            cmdUpdate.Enabled = True
            lnkUpdate.Enabled = True
            cmdDelete.Enabled = True
            lnkDelete.Enabled = True
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True

            txtGrpID.Enabled = False


            txtGrpName.Focus()
            Try
                Select Case Request.QueryString("VWBY")

                    Case "Client"

                        ' Each case reads the selected row's ID from cell 1 and loads that record
                        ' into Session through the table's own key column.
                        fp_UpdateSessionVars("SELECT * FROM ClientGroup WHERE CGID = ?;", gridGrps.SelectedItem.Cells(1).Text)

                    Case "Employee"

                        fp_UpdateSessionVars("SELECT * FROM EmployeeGroup WHERE EGID = ?;", gridGrps.SelectedItem.Cells(1).Text)
                    Case "Vendor"

                        fp_UpdateSessionVars("SELECT * FROM EmployeeGroup WHERE EGID = ? ;", gridGrps.SelectedItem.Cells(1).Text)

                    Case "Project"

                        fp_UpdateSessionVars("SELECT * FROM ProjectGroup WHERE PGID = ?;", gridGrps.SelectedItem.Cells(1).Text)

                    Case "Activity"

                        fp_UpdateSessionVars("SELECT * FROM ActivityGroup WHERE AGID = ?;", gridGrps.SelectedItem.Cells(1).Text)
                    Case "Expense"

                        fp_UpdateSessionVars("SELECT * FROM ExpenseGroup WHERE XGID = ?;", gridGrps.SelectedItem.Cells(1).Text)
                End Select
                ' fp_ImlementSecurities runs after the buttons were enabled above, so users
                ' without update or delete permission get those controls disabled again.
                fp_fillControls()
                fp_ImlementSecurities()
                ' The confirmation is attached only in edit mode; fp_NewGroups removes it again.
                cmdDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You Want To Delete The Selected Row ?');")
                lnkDelete.Attributes.Add("onclick", "javascript:  return confirm('Are You  Sure You  Want To Delete The Selected Row ?');")

            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Selecting a grid row loads it for editing.
    ''' </summary>
    Private Sub gridActivity_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridGrps.SelectedIndexChanged

        SetGridEditMode()
    End Sub


    Public Sub fp_ChkAndSaveRec()
        Dim sSQl As String
        Try

            Select Case (Request.QueryString("VWBY"))

                Case "Client"
                    ' The 1 = 2 query returns no rows but does return the table schema.
                    ' fp_saveRecord fills from it so the command builder can generate the INSERT.
                    ' The second query counts existing rows with the same ID; for employees and
                    ' vendors, it counts only within the matching IsVendorGroup value.
                    fp_saveRecord("SELECT * FROM ClientGroup WHERE 1 = 2 ;", "SELECT Count(*) FROM ClientGroup WHERE CGID=?;")
                Case "Employee"
                    fp_saveRecord("SELECT * FROM EmployeeGroup WHERE 1 = 2 ;", "SELECT Count(*) FROM EmployeeGroup WHERE EGID=? and IsVendorGroup=0;")
                Case "Vendor"
                    fp_saveRecord("SELECT * FROM EmployeeGroup WHERE 1 = 2 ;", "SELECT Count(*) FROM EmployeeGroup WHERE EGID=? AND IsVendorGroup=-1;")
                Case "Project"
                    fp_saveRecord("SELECT * FROM ProjectGroup WHERE 1 = 2 ;", "SELECT Count(*) FROM ProjectGroup WHERE PGID=?;")

                Case "Activity"
                    fp_saveRecord("SELECT * FROM ActivityGroup WHERE 1 = 2 ;", "SELECT Count(*) FROM ActivityGroup WHERE AGID=?;")
                Case "Expense"
                    fp_saveRecord("SELECT * FROM ExpenseGroup WHERE 1 = 2 ;", "SELECT Count(*) FROM ExpenseGroup WHERE XGID=?;")
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_ChkAndSaveRec()
    End Sub

    ''' <summary>
    ''' Returns True when the count query finds the ID, and also when the check itself fails. Either
    ''' way the caller abandons the save, and an alert says which case happened.
    ''' </summary>
    Private Function ff_IsDuplicateID(ByVal SQLcount As String, ByVal sGroupID As String) As Boolean
        Dim sSQL As String = ""
        Dim cnTemp As OleDbConnection = Session("cnGlobal")
        Dim cmdtemp As New OleDbCommand(SQLcount, cnTemp)
        cmdtemp.Parameters.AddWithValue("@GID", sGroupID)
        Try
            If cmdtemp.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Alert Message", "<script language=Javascript> alert('Group already exists.' ); </script>")

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Error Message", "<script language=Javascript> alert('Unable to check the group ID. The group was not saved.'); </script>")
            Return True
        Finally
            cmdtemp.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Resets the form for entering a new group. The ID box is unlocked, Save follows add
    ''' permission, Update and Delete are off, the delete confirmation is removed, and the grid
    ''' selection is cleared.
    ''' </summary>
    Private Sub fp_NewGroups()
        txtGrpID.Enabled = True
        txtGrpID.Focus()
        cmdSave.Enabled = Session("Groups_AllowAddNew")
        lnkSave.Enabled = Session("Groups_AllowAddNew")
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        cmdDelete.Attributes.Remove("onclick")
        lnkDelete.Attributes.Remove("onclick")
        gridGrps.SelectedIndex = -1


        fp_initializeControlValues()
    End Sub


    ''' <summary>
    ''' Inserts one group. The reserved IDs ALL and ALL V (compared case-insensitively) are dropped
    ''' without any message. Duplicates alert and clear the ID box. Otherwise a row is added to the
    ''' empty schema table, and the adapter's Update runs the builder-generated INSERT.
    ''' </summary>
    Private Sub fp_saveRecord(ByVal sSQL1 As String, ByVal SQLCount As String)
        Try



            If txtGrpID.Text.Trim().ToUpper() = "ALL" Or txtGrpID.Text.Trim().ToUpper() = "ALL V" Then

                Exit Sub
            End If



            If ff_IsDuplicateID(SQLCount, txtGrpID.Text.Trim()) = True Then
                txtGrpID.Text = "" : txtGrpID.Focus() : Exit Sub
            End If


            Dim uda As New OleDbDataAdapter(sSQL1, CType(Session("CnGlobal"), OleDbConnection))
            Dim dtSet As New DataTable
            Dim udc As New OleDbCommandBuilder(uda)
            Dim dtRow As DataRow
            uda.Fill(dtSet)
            dtRow = dtSet.NewRow
            Dim retValue As String = String.Empty
            ' The key and the name are set by column position. This relies on every group table
            ' starting with the ID column followed by the name column.
            dtRow(0) = txtGrpID.Text.Trim()
            dtRow(1) = txtGrpName.Text.Trim()

            If chkinactive.Checked = True Then
                ' Inactive is stored as -1 for true and 0 for false, the same values the update
                ' statements write.
                dtRow.Item("IsInActive") = -1
            Else
                dtRow.Item("IsInActive") = 0
            End If
            ' Only the shared EmployeeGroup table has IsVendorGroup; setting it for other views
            ' would fail, because their tables lack the column.
            If Request.QueryString("VWBY") = "Employee" Then
                dtRow.Item("IsVendorGroup") = 0
            ElseIf Request.QueryString("VWBY") = "Vendor" Then
                dtRow.Item("IsVendorGroup") = -1
            End If

            ' Converts local server time to UTC before storing it.
            dtRow.Item("LastUpdated") = System.TimeZone.CurrentTimeZone.ToUniversalTime(Now)

            dtSet.Rows.Add(dtRow)
            uda.Update(dtSet)
            ' After a successful insert, the grid is reloaded and the form is reset for the next
            ' new group.
            BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
            fp_NewGroups()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Error Message", "<script language=Javascript> alert('The group could not be saved.'); </script>")
        End Try
    End Sub
    ''' <summary>
    ''' Runs an UPDATE with two positional parameters. The name must be added before the ID because
    ''' the statement's first ? is the name and the second is the key.
    ''' </summary>
    Private Sub fp_UpdateRecord(ByVal strBuilder As String, ByVal sGroupName As String, ByVal sGroupID As String)
        Try

            Dim cmdtemp As New OleDbCommand(strBuilder, Session("cnGlobal"))
            cmdtemp.Parameters.AddWithValue("@GNAME", sGroupName)
            cmdtemp.Parameters.AddWithValue("@GID", sGroupID)
            cmdtemp.ExecuteNonQuery()

        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Error Message", "<script language=Javascript> alert('The group could not be updated.'); </script>")
        Finally

        End Try
    End Sub
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_ChkAndUpdateRec()
    End Sub
    Public Sub fp_ChkAndUpdateRec()
        Dim sSQL As String = ""
        Try

            ' The inactive value is written into the SQL as the literal -1 or 0, while the name
            ' and the ID go in as parameters. The ID comes from the selected grid row, trimmed and
            ' upper-cased. With no selection, SelectedItem is Nothing; the exception is swallowed,
            ' nothing is updated and the grid is not rebound.
            Select Case (Request.QueryString("VWBY"))

                Case "Client"


                    sSQL = "UPDATE ClientGroup set CGNAME=?,"
                    If chkinactive.Checked = True Then
                        sSQL = sSQL & " IsInactive=-1"
                    Else
                        sSQL = sSQL & " IsInactive=0"
                    End If
                    sSQL = sSQL & " WHERE CGID=?;"
                    fp_UpdateRecord(sSQL, txtGrpName.Text.Trim(), (gridGrps.SelectedItem.Cells(1).Text.Trim).ToUpper())


                Case "Employee"

                    sSQL = "UPDATE EmployeeGroup set EGNAME=?,"
                    If chkinactive.Checked = True Then
                        sSQL = sSQL & " IsInactive=-1,"

                    Else
                        sSQL = sSQL & " IsInactive=0,"
                    End If
                    ' Employee and vendor updates also rewrite IsVendorGroup to their own value,
                    ' since both share EmployeeGroup.
                    sSQL = sSQL & " IsVendorGroup=0"
                    sSQL = sSQL & " WHERE EGID=? ;"

                    fp_UpdateRecord(sSQL, txtGrpName.Text.Trim(), (gridGrps.SelectedItem.Cells(1).Text.Trim).ToUpper())
                Case "Vendor"

                    sSQL = "UPDATE EmployeeGroup set EGNAME=?,"
                    If chkinactive.Checked = True Then
                        sSQL = sSQL & " IsInactive=-1,"

                    Else
                        sSQL = sSQL & " IsInactive=0,"
                    End If
                    sSQL = sSQL & " IsVendorGroup=-1"
                    sSQL = sSQL & " WHERE EGID=? ;"

                    fp_UpdateRecord(sSQL, txtGrpName.Text.Trim(), (gridGrps.SelectedItem.Cells(1).Text.Trim).ToUpper())
                Case "Project"


                    sSQL = "UPDATE ProjectGroup set PGNAME=?,"
                    If chkinactive.Checked = True Then
                        sSQL = sSQL & " IsInactive=-1"
                    Else
                        sSQL = sSQL & " IsInactive=0"
                    End If
                    sSQL = sSQL & " WHERE PGID=?;"
                    fp_UpdateRecord(sSQL, txtGrpName.Text.Trim(), (gridGrps.SelectedItem.Cells(1).Text.Trim).ToUpper())

                Case "Activity"


                    sSQL = "UPDATE ActivityGroup set AGDesc=?,"
                    If chkinactive.Checked = True Then
                        sSQL = sSQL & " IsInactive=-1"
                    Else
                        sSQL = sSQL & " IsInactive=0"
                    End If
                    sSQL = sSQL & " WHERE AGID=?;"
                    fp_UpdateRecord(sSQL, txtGrpName.Text.Trim(), (gridGrps.SelectedItem.Cells(1).Text.Trim).ToUpper())

                Case "Expense"


                    sSQL = "UPDATE ExpenseGroup set XGNAME=?,"
                    If chkinactive.Checked = True Then
                        sSQL = sSQL & " IsInactive=-1"
                    Else
                        sSQL = sSQL & " IsInactive=0"
                    End If
                    sSQL = sSQL & " WHERE XGID=?;"
                    fp_UpdateRecord(sSQL, txtGrpName.Text.Trim(), (gridGrps.SelectedItem.Cells(1).Text.Trim).ToUpper())

            End Select
            ' Rebinds only when the Select Case finishes without an exception. An update failure
            ' inside fp_UpdateRecord is reported there and does not stop this rebind.
            BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
        Catch ex As Exception
        End Try

    End Sub
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_ChkAndDeleteRec()
    End Sub
    Public Sub fp_ChkAndDeleteRec()
        Try
            ' Employee and Vendor both delete from EmployeeGroup by EGID; the ID alone identifies
            ' the row, with no IsVendorGroup filter.
            Select Case Request.QueryString("VWBY")

                Case "Client"

                    fp_DelRecord(gridGrps.SelectedItem.Cells(1).Text.Trim, "CGID", "ClientGroup")

                Case "Employee"


                    fp_DelRecord(gridGrps.SelectedItem.Cells(1).Text.Trim, "EGID", "EmployeeGroup")
                Case "Vendor"


                    fp_DelRecord(gridGrps.SelectedItem.Cells(1).Text.Trim, "EGID", "EmployeeGroup")

                Case "Project"


                    fp_DelRecord(gridGrps.SelectedItem.Cells(1).Text.Trim, "PGID", "ProjectGroup")

                Case "Activity"

                    fp_DelRecord(gridGrps.SelectedItem.Cells(1).Text.Trim, "AGID", "ActivityGroup")

                Case "Expense"

                    fp_DelRecord(gridGrps.SelectedItem.Cells(1).Text.Trim, "XGID", "ExpenseGroup")
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Deletes by key through the shared helper, then fp_Cancel rebinds and selects the first row
    ''' for editing. The ID ALL is refused with an alert; the check is exact and case-sensitive.
    ''' </summary>
    Private Sub fp_DelRecord(ByVal GID As String, ByVal Gkey As String, ByVal TableName As String)
        ' Purpose : Delete record the database.
        Dim strActivityID As String = String.Empty
        Dim intRetVal As Int16 = 0
        If gridGrps.SelectedIndex < 0 Then  'if there is no selection in the grid
            Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Alert Message", "<script language=Javascript> alert('Select a record to delete'); </script>")
            Exit Sub
        End If
        Try
            If GID <> "ALL" Then
                intRetVal = gf_DeleteRecord(GID, Gkey, TableName, Session("gs_DataProvider"), Session("cnGlobal"))
                If intRetVal = 0 Then
                End If
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(Groups), "Alert Message", "<script language=Javascript> alert('Cannot Delete this Group'); </script>")
                Exit Sub
            End If
            'Re-Bind grid.
            BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
            fp_Cancel()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebinds from Session("GSQLQ"), which drops any sort applied from the cache. Then it returns
    ''' to new-entry mode with New and Cancel set by permission.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click


        BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
        fp_NewGroups()
        cmdNew.Enabled = Session("Groups_AllowAddNew")
        lnkNew.Enabled = Session("Groups_AllowAddNew")
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub
    ''' <summary>
    ''' Sorts the cached Session("GrpsDtable") rather than querying again. One direction flag is
    ''' shared by all columns, so each click flips it whatever column is clicked. Starting from ASC,
    ''' a first click on GNAME sorts GNAME DESC, and the next click on GID sorts GID ASC.
    ''' </summary>
    Private Sub gridActivity_SortCommand(ByVal source As Object, _
                                         ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridGrps.SortCommand
        'This procedure sorts the columns


        Try
            Dim dvSortedView As New DataView
            Dim dt As DataTable = Session("GrpsDtable")
            Dim strLastSortOrder As String
            Dim strSortExpression As String
            dvSortedView = dt.DefaultView

            If Session("Grps_LastSortOrder") = "ASC" Then
                strSortExpression = (e.SortExpression.ToString() & " DESC")
                Session("Grps_LastSortOrder") = "DESC"
            Else
                strSortExpression = (e.SortExpression.ToString() & " ASC")
                Session("Grps_LastSortOrder") = "ASC"

            End If
            dvSortedView.Sort = strSortExpression
            gridGrps.DataSource = dvSortedView
            gridGrps.DataBind()

            ' Row positions change after sorting, so the selection is cleared rather than left
            ' pointing at a different record.
            gridGrps.SelectedIndex = -1

        Catch ex As Exception
        End Try

    End Sub

    Private Sub fp_ChangeButtonCaption(ByVal setText As String)

    End Sub
    ''' <summary>
    ''' Fills and returns a new DataTable from the given SQL on the supplied connection. A query
    ''' failure propagates to the caller.
    ''' </summary>
    Public Function ff_findRows(ByRef pcnGlobal As OleDbConnection, ByVal SQL As String) As DataTable

        Dim dtSet As New DataTable
        Dim dtAdpt As New OleDbDataAdapter(SQL, pcnGlobal)

        dtAdpt.Fill(dtSet)

        ff_findRows = dtSet
    End Function
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_NewGroups()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_ChkAndSaveRec()
    End Sub

    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_ChkAndUpdateRec()
    End Sub

    ''' <summary>
    ''' Unlike cmdCancel_Click, this does not reset the New controls.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
        fp_NewGroups()
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub

    ''' <summary>
    ''' After a delete, selects row 0 and reloads it through SetGridEditMode, so the form shows the
    ''' first remaining group ready to edit.
    ''' </summary>
    Private Sub fp_Cancel()
        'This procedure calls BindGrid procedure
        'selects the first row and sets the grid edit mode
        Try
            BindGrid(Session("GSQLQ"), "ORDER BY CGID;")
            gridGrps.SelectedIndex = 0
            SetGridEditMode()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_ChkAndDeleteRec()
    End Sub
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
    End Sub
End Class
