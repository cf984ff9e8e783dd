' Runs a page for maintaining the non-system rows of the ReportList table. A DataGrid lists the
' rows, and toolbar buttons add, update, delete, cancel or close; each button has an image version
' and a link version that call the same routine. On first load the page checks the session, wires
' client-side script, reads MAX_RECORDS, fills the grid and puts the form in new-record mode.
' Selecting a row copies that record into the text boxes and enables Update. The grid SQL and the
' sort state are kept in Session keys shared by the fill and sort handlers, so sorting depends on
' a fill having stored fs_ReportSelect first.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Web
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Public Class ReportList
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the last page of rows loaded by the fill or sort routines, which then bind it to
    ''' gridReportList.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Read from the MAX_RECORDS setting on the initial load and passed to gf_GetDataTable together
    ''' with the fixed page size of 10.
    ''' </summary>
    Dim fs_MaxRecords As Integer

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Shadows the base Profile property so callers get it already cast to DefaultProfile.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base property so the running application object comes back as the typed
    ''' global_asax class.
    ''' </summary>
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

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
        ' A request counts as logged in only when the stored Session("ID") matches the current
        ' SessionID; otherwise a message is written and Response.End stops the rest of the page
        ' from running.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Copied on every request, postbacks included, so the hidden field always reflects the
        ' session's decimal setting.
        txtDecPlaces.Value = Session("No_Decimals")
        If Not Page.IsPostBack Then
            ' Opens Resources.aspx in a separate window and passes Textbox1's name in the query
            ' string.
            cmdBrowse.Attributes.Add("onclick", "javascript:var Nwnd= window.open('Resources.aspx?reqtextbxName=Textbox1','TestRepFile','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            ' On focus, every "::" in Textbox1 is replaced by a single space (global,
            ' case-insensitive regex).
            Textbox1.Attributes.Add("onfocus", "javascript:var regEx = new RegExp ('::', 'gi');this.value=this.value.replace(regEx,' ');")
            fp_ControlAttributes()
            fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "")
            ' The sort direction is reset to ASC so that the first click on a column header in
            ' gridExp_SortCommand starts from a known state.
            Session("fs_ReportListLastSortOrder") = "ASC"
            fp_HideShowControls()
            Session("fs_ReportListLastSortOrder") = "ASC"
            fp_fillReportListGrid(gridReportList.CurrentPageIndex)
            ' Runs after the grid fill so the form opens with no row selected, Save enabled and
            ' empty fields.
            fp_ClickNew()

        End If
    End Sub
    Private Sub fp_GetExpenseSecurity(ByVal UID As String)
    End Sub
    Private Sub fp_ImplementExpenseSecurity()
    End Sub
    Private Sub fp_MacSettings()
        ' Gives the three entry boxes fixed CSS widths.
        txtReportName.Style.Add("width", "96")
        txtReportFile.Style.Add("width", "96")
        txtGroupName.Style.Add("width", "289")
    End Sub

    ''' <summary>
    ''' Puts the toolbar in its idle state: Update and Cancel stay off until a row is selected or
    ''' new entry begins.
    ''' </summary>
    Private Sub fp_HideShowControls()
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub
    Private Sub fp_ControlAttributes()
        ' The onblur and onkeypress handlers call client-side functions that must be defined in
        ' the page's script.
        txtReportName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtReportFile.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtGroupName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtReportName.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtReportFile.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtGroupName.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/print.gif')")

    End Sub
    ''' <summary>
    ''' Counts the non-system rows to decide whether the grid is shown, then loads one page of 10
    ''' rows. A sort stored in Session("fs_ReportListOrderBy") is reused; otherwise rows come newest
    ''' first by LastUpdated. IsUpdate is passed on to BindGrid so an update keeps the current
    ''' selection. All errors are swallowed.
    ''' </summary>
    Private Sub fp_fillReportListGrid(Optional ByVal PageNumber As Integer = 0, _
                                     Optional ByVal IsUpdate As Boolean = False)
        Try
            Dim ls_Sql As String
            ls_Sql = "SELECT COUNT(*) FROM ReportList WHERE isSystemReport=0 "
            Dim recordCount As Integer
            Dim cmdCount As New OleDbCommand(ls_Sql, Session("cnGlobal"))
            ' A DBNull count is treated as 1, which keeps the grid visible.
            If Not IsDBNull(cmdCount.ExecuteScalar) Then
                recordCount = cmdCount.ExecuteScalar
            Else
                recordCount = 1
            End If
            cmdCount.Dispose()
            cmdCount = Nothing


            If recordCount > 0 Then
                gridReportList.Visible = True
            Else
                gridReportList.Visible = False
            End If
            Dim SelectStr As String
            SelectStr = "SELECT ReportID,ReportName,ReportFileName,ReportGroup FROM ReportList WHERE isSystemReport=0"
            ' Stored so gridExp_SortCommand can rebuild the query with its own WHERE and ORDER BY
            ' parts.
            Session("fs_ReportSelect") = SelectStr
            Dim orderStr As String

            If Session("fs_ReportListOrderBy") <> "" Then
                orderStr = Session("fs_ReportListOrderBy")

            Else
                orderStr = " ORDER BY LastUpdated DESC"
            End If

            ' This query ignores Session("fs_ReportListWhere"), which only the sort handler adds.
            LS_SQL = SelectStr + orderStr + ";"


            Session("fs_ReportListSQL") = LS_SQL
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), _
               CStr(Session("fs_ReportListSQL")), _
                PageNumber, _
                10, fs_MaxRecords, True)
            If IsUpdate Then
                BindGrid(gridReportList, dt, 1)
            Else
                BindGrid(gridReportList, dt, 0)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebinds the grid to pTable. When IsUpdate is False, SelectedIndex is set to -1, so no row
    ''' stays highlighted after a fresh fill. Binding errors are shown in Label3 rather than thrown.
    ''' </summary>
    Public Sub BindGrid(ByRef grid As DataGrid, ByRef pTable As DataTable, Optional ByVal IsUpdate As Boolean = False)
        Try
            grid.DataSource = Nothing
            grid.DataSource = pTable
            grid.DataBind()
            If IsUpdate = False Then
                grid.SelectedIndex = -1
            End If


        Catch ex As Exception
            Label3.Text = ex.Message.ToString()

        End Try
    End Sub
    Private Sub gridExp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridReportList.SelectedIndexChanged

        fp_DisplaySelectedRecord()
    End Sub
    ''' <summary>
    ''' Switches the toolbar into edit mode for the selected row: Update and Cancel on, Save off,
    ''' and Print following Session("AllowPrint_Exp").
    ''' </summary>
    Private Sub fp_DisplaySelectedRecord()
        Try
            cmdUpdate.Enabled = True
            lnkUpdate.Enabled = True
            cmdPrint.Enabled = Session("AllowPrint_Exp")
            lnkPrint.Enabled = Session("AllowPrint_Exp")
            cmdSave.Enabled = False
            lnkSave.Enabled = False

            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            txtGroupName.Focus()

            Dim ls_ReportID As String
            ' Cell 1 of the selected row must hold the ReportID; the update and delete routines
            ' read the key from this same cell.
            ls_ReportID = gridReportList.SelectedItem.Cells(1).Text

            fp_ProcessSessionVariables(True, True, ls_ReportID)
            cmdDelete.Attributes.Remove("onclick")
            lnkDelete.Attributes.Remove("onclick")
            ' The browser asks for confirmation before posting a delete, but only while a row is
            ' selected; fp_ClickNew removes this handler again.
            cmdDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")
            lnkDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With pDoFlood set and a non-empty pID, reads the ReportList row with that ReportID and
    ''' copies its name, file name and group into the text boxes. The pDoReset branch does nothing.
    ''' </summary>
    Private Sub fp_ProcessSessionVariables(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")
        Try
            If pDoReset Then

            End If

            If pDoFlood Then

                Dim ds_Records As OleDbDataReader = Nothing
                Dim cmd_Records As OleDbCommand = Nothing
                Dim ls_sql As String = String.Empty
                Dim ls_SubSQL As String = String.Empty


                If pID <> "" Then
                    ls_sql = "SELECT * FROM ReportList WHERE ReportID = '" & pID & "';"
                    cmd_Records = New OleDbCommand(ls_sql, Session("CnGlobal"))

                    Try
                        ds_Records = cmd_Records.ExecuteReader
                        While ds_Records.Read()
                            ' Appending "" turns a DBNull column into an empty string; if several
                            ' rows matched, the last one read would win.
                            txtReportName.Text = ds_Records("ReportName") & ""
                            txtReportFile.Text = ds_Records("ReportFileName") & ""
                            txtGroupName.Text = ds_Records("ReportGroup") & ""
                        End While
                    Catch ex As Exception
                    Finally
                        cmd_Records.Dispose()
                        cmd_Records = Nothing
                        ls_sql = Nothing
                        ds_Records.Close()
                        ds_Records = Nothing
                        ls_SubSQL = Nothing
                    End Try
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

#Region "Toolbar"
#Region "Close"

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        On Error Resume Next
        Page.MaintainScrollPositionOnPostBack = False
        ' Registers a script block that closes the browser window once the response reaches the
        ' client.
        Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub

    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        On Error Resume Next
        Page.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub

#End Region
#Region "New"

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        ' Clears the mode flag that cmdUpdate_Click and lnkUpdate_Click set to "update".
        Session("ReportListMode") = ""
        fp_ClickNew()
    End Sub

    Private Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        Session("ReportListMode") = ""
        fp_ClickNew()
    End Sub
    ''' <summary>
    ''' Prepares the form for a new record: Save and Cancel on, Update off, grid selection cleared
    ''' and fields emptied.
    ''' </summary>
    Private Sub fp_ClickNew()
        Try
            txtReportFile.Enabled = True
            txtReportName.Enabled = True
            txtReportName.Focus()
            cmdSave.Enabled = True
            lnkSave.Enabled = True
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            fp_ProcessSessionVariables(True)
            gridReportList.SelectedIndex = -1

            ' With the confirmation removed, a delete click with no selection goes straight to
            ' fp_DeleteCP, which alerts instead.
            cmdDelete.Attributes.Remove("onclick")
            lnkDelete.Attributes.Remove("onclick")
            fp_ClearControls()

        Catch ex As Exception

        End Try
    End Sub
    Sub fp_ClearControls()
        txtGroupName.Text = ""
        txtReportFile.Text = ""
        txtReportName.Text = ""
        Textbox1.Text = ""
    End Sub
    ''' <summary>
    ''' After a delete, turns Update off and reloads page 0 with its first row selected.
    ''' </summary>
    Sub fp_CancelCP()
        Try
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            SetGridEditMode()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With flag True the grid is refilled from page 0 first. Either way row 0 is selected and
    ''' shown, which assumes the current page has at least one row.
    ''' </summary>
    Private Sub SetGridEditMode(Optional ByVal flag As Boolean = True)
        Try
            If flag = True Then
                fp_fillReportListGrid(0)
            End If
            gridReportList.SelectedIndex = 0
            fp_DisplaySelectedRecord()
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Cancel"
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        Session("ReportListMode") = ""
        fp_fillReportListGrid()
        fp_ClickNew()
        ' Drops any WHERE part that the next sort would otherwise add to the query.
        Session("fs_ReportListWhere") = ""
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False

    End Sub

    Private Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click

        fp_fillReportListGrid()
        fp_ClickNew()
        Session("fs_ReportListWhere") = ""
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub
#End Region
#Region "Save"
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveRecord()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveRecord()
    End Sub
    ''' <summary>
    ''' Either a browsed file name (Textbox1) or a typed one (txtReportFile) is enough; only when
    ''' both are empty is the user alerted and the save or update stopped.
    ''' </summary>
    Private Function ff_GeneralRequiredFieldsExists() As Boolean
        If (Textbox1.Text = "" And txtReportFile.Text = "") Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert Message", "<script language=Javascript> alert('ReportFile Name is a required field'); </script>")
            txtReportFile.Focus()
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Only a name in Textbox1 is checked against the table; when Textbox1 is empty the function
    ''' returns False at once. Any exception also returns False, because a Function that ends
    ''' without a Return yields False.
    ''' </summary>
    Private Function ff_IsDuplicate() As Boolean
        Try
            Dim ls_Filename As String
            If Textbox1.Text <> "" Then
                ls_Filename = Textbox1.Text.Trim
            Else
                ls_Filename = txtReportFile.Text.Trim
                Return False
            End If
            Dim ls_Sql As String
            ' CHECK WHETHER THE REPORT FILE ALREADY EXISTS OR NOT'
            If ls_Filename <> String.Empty Then
                ls_Sql = "SELECT COUNT(*) FROM ReportList WHERE ReportFileName=?"
                Dim cmd_Count As New OleDbCommand(ls_Sql, Session("cnGlobal"))
                ' OleDb binds "?" placeholders by position, so the parameter name is only a label.
                cmd_Count.Parameters.AddWithValue("@ReportFileName", ls_Filename)
                Dim ls_Count As String = CStr(cmd_Count.ExecuteScalar())
                cmd_Count.Dispose()
                If ls_Count <> "0" Then
                    ' The file name passes through ff_JsEncode before it goes into the JavaScript
                    ' string literal.
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert", "<script language=Javascript> alert('Either the Uploaded file Alraedy exists or\n Cannot Upload " & ff_JsEncode(Textbox1.Text) & "');</script>")

                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
        Finally

        End Try
    End Function
    Private Shared Function ff_JsEncode(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c OrElse c = "."c OrElse c = "_"c OrElse c = "-"c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Inserts a new ReportList row built from the form, after the required-field and duplicate
    ''' checks pass. Then it resets the toolbar, refills the grid and returns to new-record mode. On
    ''' any failure it alerts and leaves the form as it was.
    ''' </summary>
    Private Sub fp_SaveRecord()

        Dim ls_NewExptID As String = String.Empty
        If ff_GeneralRequiredFieldsExists() = False Then
            Exit Sub
        End If
        If ff_IsDuplicate() Then
            Exit Sub
        End If
        ' The condition 1 = 2 matches no rows, so Fill only loads the table's columns, giving an
        ' empty DataTable to add the new row to.
        Dim ls_sql As String = "SELECT * FROM ReportList WHERE 1 = 2 ;"
        Dim da As New OleDbDataAdapter(ls_sql, CType(Session("CnGlobal"), OleDbConnection))
        ' This local table hides the page-level dt field within this routine.
        Dim dt As New DataTable
        Dim cb As New OleDbCommandBuilder(da)
        Try
            da.Fill(dt)
            Dim dr As DataRow = dt.NewRow

            dr("ReportID") = Guid.NewGuid
            dr("ReportName") = gf_CleanString(txtReportName.Text.Trim)
            ' A browsed file name in Textbox1 takes priority over the typed one, the same choice
            ' fp_ReportListUpdate makes.
            dr("ReportFileName") = gf_CleanString(IIf(Textbox1.Text = "", txtReportFile.Text, Textbox1.Text.Trim))
            dr("ReportGroup") = gf_CleanString(txtGroupName.Text.Trim)
            dr("isSystemReport") = 0
            dr("LastUpdated") = DateTime.UtcNow
            dt.Rows.Add(dr)

            da.UpdateCommand = cb.GetUpdateCommand
            ' The row is in the Added state, so Update sends an INSERT that the command builder
            ' generates from the SELECT.
            da.Update(dt)
            Try
            Catch ex As Exception
            End Try

            fp_HideShowControls()

            fp_fillReportListGrid()
            fp_ClickNew()

        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert Message", "<script language=Javascript> alert('The report could not be saved.'); </script>")
        Finally
            da.Dispose()
            da = Nothing
            dt.Dispose()
            dt = Nothing
            cb.Dispose()
            cb = Nothing
            ls_sql = Nothing
        End Try
    End Sub
    Private Function ff_IsDuplicateClientID(ByVal NewExptID As String) As Boolean

    End Function
#End Region
#Region "Update"
    Private Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        Session("ReportListMode") = "update"
        fp_ReportListUpdate()
    End Sub
    Private Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        Session("ReportListMode") = "update"
        fp_ReportListUpdate()
    End Sub
    ''' <summary>
    ''' Writes the edited fields back to the selected row, then refills the grid while keeping its
    ''' selection. Zero affected rows or an exception each produce an alert.
    ''' </summary>
    Private Sub fp_ReportListUpdate()

        If ff_GeneralRequiredFieldsExists() = False Then
            Exit Sub
        End If
        If ff_IsDuplicate() Then
            Exit Sub
        End If
        Dim ls_sql As String
        Try


            ls_sql = "UPDATE ReportList SET "
            ls_sql = ls_sql & "ReportName = ?, "
            ls_sql = ls_sql & "ReportFileName = ? ,"
            ls_sql = ls_sql & "ReportGroup = ? ,"
            ' The three "?" placeholders are filled by position, so the three AddWithValue calls
            ' below must stay in this order. LastUpdated is written into the SQL as literal text.
            ls_sql = ls_sql & "LastUpdated= '" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "'"

            ' The key comes from cell 1 of the selected row and is written as a guid literal in
            ' braces.
            ls_sql = ls_sql & " WHERE ReportID =  {guid {" & gridReportList.SelectedItem.Cells(1).Text & "}};"

            Dim cmd_Update As OleDbCommand
            cmd_Update = New OleDbCommand(ls_sql, Session("cnGlobal"))
            cmd_Update.Parameters.AddWithValue("@ReportName", gf_CleanString(txtReportName.Text))
            cmd_Update.Parameters.AddWithValue("@ReportFileName", gf_CleanString(IIf(Textbox1.Text = "", txtReportFile.Text, Textbox1.Text.Trim)))
            cmd_Update.Parameters.AddWithValue("@ReportGroup", gf_CleanString(txtGroupName.Text))
            If cmd_Update.ExecuteNonQuery > 0 Then
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert Message", "<script language=Javascript> alert('The report was not updated.'); </script>")
            End If

            Try

            Catch ex As Exception

            End Try

            ' IsUpdate True makes BindGrid keep the selected index, so the edited row stays
            ' highlighted.
            fp_fillReportListGrid(0, 1)
            cmd_Update.Dispose()
            cmd_Update = Nothing

        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert Message", "<script language=Javascript> alert('The report was not updated.'); </script>")
        Finally
            ls_sql = Nothing
        End Try
    End Sub
#End Region
#Region "Delete"
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteCP()
    End Sub
    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteCP()
    End Sub
    ''' <summary>
    ''' Deletes the selected row through gf_DeleteRecord, with the key from cell 1 wrapped in
    ''' braces. With no selection it only shows an alert.
    ''' </summary>
    Private Sub fp_DeleteCP()

        Dim ll_ret As Short = 0
        Dim ls_Msg As String = String.Empty

        If gridReportList.SelectedIndex < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList), "Alert Message", "<script language=Javascript> alert('Select a record to delete'); </script>")
            Exit Sub
        End If

        Try
            ll_ret = gf_DeleteRecord("{" & gridReportList.SelectedItem.Cells(1).Text & "}", "ReportID", _
                                 "ReportList", Session("gs_DataProvider"), CType(Session("cnGlobal"), OleDbConnection))
            ' Comparing the Short to False turns False into 0, so fp_CancelCP runs only when
            ' gf_DeleteRecord returns 0.
            If ll_ret = False Then
                fp_CancelCP()
            End If
        Catch ex As Exception
        Finally
            ll_ret = Nothing
        End Try
    End Sub
#End Region
#End Region
    ''' <summary>
    ''' Re-sorts the grid on the clicked column, then selects and shows row 0 without refilling
    ''' again.
    ''' </summary>
    Private Sub gridExp_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridReportList.SortCommand
        Try
            Dim ls_Order As String
            ' Clicking the same column again flips the direction. A different column always starts
            ' ascending, and fs_ReportListLastSortOrder is reset to ASC.
            If Session("fs_ReportListSortField") = e.SortExpression.ToString Then

                If Session("fs_ReportListLastSortOrder") = "ASC" Then
                    ls_Order = e.SortExpression.ToString & " DESC"
                    Session("fs_ReportListLastSortOrder") = "DESC"
                Else
                    ls_Order = e.SortExpression.ToString & " ASC"
                    Session("fs_ReportListLastSortOrder") = "ASC"
                End If
            Else
                ls_Order = e.SortExpression.ToString & " ASC"
                Session("fs_ReportListLastSortOrder") = "ASC"
            End If
            ' The stored ORDER BY is also reused by later fp_fillReportListGrid calls, so the
            ' chosen sort lasts across saves and cancels.
            Session("fs_ReportListOrderBy") = " ORDER BY " & ls_Order
            ' fs_ReportSelect is set by fp_fillReportListGrid. The WHERE part is whatever
            ' Session("fs_ReportListWhere") holds, and cancelling empties it.
            Session("fs_ReportListSQL") = Session("fs_ReportSelect") & Session("fs_ReportListWhere") & Session("fs_ReportListOrderBy") & ";"
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), _
             CStr(Session("fs_ReportListSQL")), _
              gridReportList.CurrentPageIndex, _
              10, Session("MaximumRecords"), True)
            BindGrid(gridReportList, dt)
            ' Saved after binding so the next click can tell whether the same column was clicked
            ' again.
            Session("fs_ReportListSortField") = e.SortExpression.ToString
            fp_ProcessSessionVariables(True)
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            ' 0 converts to False, so the rows just bound are kept rather than reloaded from page
            ' 0.
            SetGridEditMode(0)
        Catch ex As Exception

        End Try

    End Sub


    Protected Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

    End Sub
End Class
