Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Web
Imports System.Drawing.Color
Imports System.Math

Imports System
Imports System.Web.HttpServerUtility

Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports System.IO


Partial Class ReportList_ReportSecurity
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Filled only by the paging handler, which passes it on for binding; it is never read back, so
    ''' nothing carries over between requests.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Set only on the first load. ASP.NET builds a new page object for every request, so on
    ''' postbacks this field is back to zero.
    ''' </summary>
    Private fs_MaxRecords As Integer

    '*Cutom Variables Declaration

    'Page Laod Event

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'GET RID OF THIS SCROLL POSITION MAINTENANCE ON POST BACK
        If Session("ID") <> Session.SessionID Then

            ' Runs when the session's stored ID differs from the current session ID. Response.End
            ' below stops the request, so none of the page logic runs for such a session.
            Me.MaintainScrollPositionOnPostBack = False

            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()

        End If
        If Not Page.IsPostBack Then

            ' The MAX_RECORDS setting is read with Session("MaximumRecords") passed in as an
            ' argument. The result is kept only in the field above and is not passed to any data
            ' call in this page.
            Me.fs_MaxRecords = CInt(gf_GetSettings(Session("cnGlobal"), "MAX_RECORDS", CStr((Session("MaximumRecords"))), False, ""))

            'SET CONTROL SIZES ( WIDTHS, VISIBLE/NOT VISIBLE, ETC)
            fp_SetControlSizes()

            'SET SORT ORDER PAGE LEVEL VARIABLE
            Session("fs_LastSortOrder_RepSecurity") = "ASC"

            ' The grid loads only when the opener supplies an employee in VWBY. Without it, the
            ' page shows an empty employee box and no rows until something else triggers a load.
            If Request.QueryString("VWBY") IsNot Nothing Then
                txtEmpID.Text = Request.QueryString("VWBY").Trim()
                ' CurrentPageIndex is still 0 on a first load, so this always loads the first
                ' page.
                fp_PopulateGrid(gridReportSecurity.CurrentPageIndex)
                fp_SetControlAttributes()
            End If
        End If


    End Sub

    Private Sub fp_GetProjectSecurity(ByVal UID As String)

    End Sub
    Private Sub fp_ImplementSecurity()


    End Sub

    ''' <summary>
    ''' Wires the client-side image swaps for the four buttons and points both help controls at the
    ''' same help page. Because this is done in the browser, the server-side help handlers never
    ''' need to act.
    ''' </summary>
    Public Sub fp_SetControlAttributes()

        'Add 'onmouseover' class attributes for forecolor change
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")

        'Add 'onmouseown' class attributes for forecolor change
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        'Add 'onmouseover' class attributes for forecolor change
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")

        'Add 'onmouseown' class attributes for forecolor change
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

        'Add 'onmouseover' class attributes for forecolor change
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")

        'Add 'onmouseown' class attributes for forecolor change
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

        'Add 'onmouseover' class attributes for forecolor change
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")

        'Add 'onmouseown' class attributes for forecolor change
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")


        'assign help path to help button.
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/report_security.htm',false);")

        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/report_security.htm',false);")
    End Sub


    ''' <summary>
    ''' Changing the rows-per-page list restarts at page 0 with the new page size. Any error is
    ''' swallowed, so a non-numeric SelectedValue leaves the grid as it was.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        'SET PAGE INDEX TO ZERO AND DO NOT PASS PAGENO, SinCE IT IS SET TO 0
        Try
            Me.gridReportSecurity.CurrentPageIndex = 0

            Me.gridReportSecurity.PageSize = CInt(Me.ddRows.SelectedValue)

            ' The grid is only reloaded when it already shows items. That means an employee must
            ' already be loaded, otherwise there is nothing to query for.
            If Me.gridReportSecurity.Items.Count > 0 Then

                fp_PopulateGrid(gridReportSecurity.CurrentPageIndex)

                Me.gridReportSecurity.SelectedIndex = -1
            End If

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Runs once per bound row, including header and footer items. For the exact text SUPERVISOR
    ''' (trimmed but case-sensitive), the fifth cell is disabled on every row, which stops that
    ''' employee's entries from being edited.
    ''' </summary>
    Protected Sub gridReportSecurity_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridReportSecurity.ItemDataBound
        If Me.txtEmpID.Text.Trim = "SUPERVISOR" Then
            e.Item.Cells.Item(4).Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Paging re-runs the query that fp_PopulateGrid stored in fs_AssignFS_RepSecurity, which is
    ''' ordered by REPORTNAME. It does not use the sorted query kept in fs_sSQL_RepSecurity.
    ''' </summary>
    Protected Sub gridReportSecurity_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridReportSecurity.PageIndexChanged
        'SET NEW PAGE INDEX
        Try
            Me.gridReportSecurity.CurrentPageIndex = e.NewPageIndex
            Me.dt = gf_GetDataTable(Session("cnGlobal"), CStr(Session("fs_AssignFS_RepSecurity")), e.NewPageIndex, CShort(Me.ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)
            'MAKE NECESSARY CHANGES TO DTABLE
            Me.fp_UpdateDtableFields(Me.dt)
        Catch ex As Exception
            ' RegisterClientScriptBlock ignores a second block with the same type and key in one
            ' request. So only the first "Alert Message" script registered in a request reaches
            ' the browser.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList_ReportSecurity), "Alert Message", "<script language=Javascript> alert('The report list could not be loaded.'); </script>")
        End Try

    End Sub


    ''' <summary>
    ''' Toggles the sort direction only when the same column is clicked again. Example: first click
    ''' on ReportName gives "ReportName ASC", the second gives "ReportName DESC", the third gives
    ''' "ReportName ASC" again. Clicking a different column always starts at ASC.
    ''' </summary>
    Private Sub gridReportSecurity_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridReportSecurity.SortCommand
        Dim sf_SortOrder As String = String.Empty

        Dim dtSort As New DataTable
        Try
            If Session("fs_LastSortField_RepSecurity") = e.SortExpression.ToString Then
                'Do sort toggle here
                If Session("fs_LastSortOrder_RepSecurity") = "ASC" Then
                    sf_SortOrder = e.SortExpression.ToString + " DESC"
                    Session("fs_LastSortOrder_RepSecurity") = "DESC"
                Else
                    sf_SortOrder = e.SortExpression.ToString() + " ASC"
                    Session("fs_LastSortOrder_RepSecurity") = "ASC"
                End If
            Else
                'No Sort toggle here
                sf_SortOrder = e.SortExpression.ToString() + " ASC"
                Session("fs_LastSortOrder_RepSecurity") = "ASC"
            End If

            'SET THE NAME OF THE SELECTED FIELD AS THE SORT ORDER IN THE PAGE LEVEL VARIABLE

            Session("SortField_RepSecurity") = e.SortExpression.ToString()

            ' Builds the same two-part UNION as fp_PopulateGrid. Reports that have a ReportControl
            ' row for this employee get Allow 0, and every other report gets Allow -1, so each
            ' report appears exactly once.
            Dim ssql As String = "SELECT 0 AS Allow ,ReportID, ReportName,ReportGroup,ReportFileName,isSystemReport,LastUpdated FROM ReportList "
            ssql += " WHERE ReportID IN(Select ReportID FROM ReportControl WHERE EmployeeID='"
            ssql += fp_SqlText(txtEmpID.Text.Trim)
            ssql += "') "
            ssql += "UNION SELECT -1 AS Allow ,ReportID, ReportName,ReportGroup,ReportFileName,isSystemReport,LastUpdated FROM ReportList "
            ssql += " WHERE ReportID NOT IN(Select ReportID FROM ReportControl WHERE EmployeeID='"
            ssql += fp_SqlText(txtEmpID.Text.Trim)
            ssql += "') "

            ' The ORDER BY is kept as a separate session value and then appended after the whole
            ' UNION. That way it sorts the combined result rather than one half of it.
            Session("fs_OrderBy_RepSecurity") = "ORDER BY " + sf_SortOrder

            Session("fs_sSQL_RepSecurity") = ssql
            'get table in ASC order
            Session("fs_sSQL_RepSecurity") = Session("fs_sSQL_RepSecurity") & " " & Session("fs_OrderBy_RepSecurity") & ";"

            ' This call passes Session("MaximumRecords_AC") as the page size and 0 as the record
            ' limit. The paging and populate calls pass the dropdown value and
            ' Session("MaximumRecords") instead.
            dtSort = gf_GetDataTable(Session("cnGlobal"), CStr(Session("fs_sSQL_RepSecurity")), Me.gridReportSecurity.CurrentPageIndex, CInt(Session("MaximumRecords_AC")), 0, False)


            ' The sorted table is bound directly here, not through fp_UpdateDtableFields.
            gridReportSecurity.DataSource = dtSort
            gridReportSecurity.DataBind()


            'SET SORT ORDER FIELD

            Session("fs_LastSortField_RepSecurity") = e.SortExpression.ToString

            ' Selects the first row of the newly sorted page.
            gridReportSecurity.SelectedIndex = 0


        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList_ReportSecurity), "Alert Message", "<script language=Javascript> alert('The report list could not be sorted.'); </script>")
        End Try

    End Sub

    ''' <summary>
    ''' Binds the table through its DefaultView. Any binding error is swallowed here, so callers
    ''' never see it.
    ''' </summary>
    Public Sub fp_UpdateDtableFields(ByRef dt As DataTable)

        Try

            Dim dvPresent As DataView = dt.DefaultView

            BindReportGrid(gridReportSecurity, dvPresent)
        Catch ex As Exception

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Setting DataSource to Nothing before assigning the view makes sure DataBind uses only the
    ''' new view.
    ''' </summary>
    Public Sub BindReportGrid(ByRef grid As DataGrid, ByRef dv As DataView)
        'Clear the datasource of the given grid and its pageno
        grid.DataSource = Nothing
        'bind the datagrid with the result
        grid.DataSource = dv
        grid.DataBind()
    End Sub
    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        ' Closing happens in the browser by returning a window.close script; no server state is
        ' changed.
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList_ReportSecurity), "Alert Message", "<script language=Javascript> window.close(); </script>")

    End Sub
    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList_ReportSecurity), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub

    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        ' Saving needs an employee ID. The grid is reloaded right after, so the checkboxes reflect
        ' the rows just written.
        If txtEmpID.Text <> "" Then
            fp_Save()
            fp_PopulateGrid(gridReportSecurity.CurrentPageIndex)
        End If

    End Sub
    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        If txtEmpID.Text <> "" Then
            fp_Save()
            fp_PopulateGrid(gridReportSecurity.CurrentPageIndex)
        End If

    End Sub

    Private Sub fp_ImplementCustomLabels()

    End Sub


    ''' <summary>
    ''' Gets the total row count first, so the grid can page virtually, then fetches only the
    ''' requested page. NotAllRows is not used in the body.
    ''' </summary>
    Public Sub fp_PopulateGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal NotAllRows As Boolean = False)
        Try
            ' Both branches end with CurrentPageIndex equal to PageNumber.
            If PageNumber = 0 Then
                gridReportSecurity.CurrentPageIndex = 0
            Else
                gridReportSecurity.CurrentPageIndex = PageNumber

            End If

            gridReportSecurity.PageSize = CInt(ddRows.SelectedValue)

            ' Counts every row in REPORTLIST, not per employee. This works because the UNION
            ' returns each report once regardless of employee.
            Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM REPORTLIST", Session("cnGlobal"))

            Dim RowCount As Integer
            If Not IsDBNull(cmd.ExecuteScalar()) Then
                RowCount = CInt(cmd.ExecuteScalar())
            Else
                ' A DBNull count falls back to 1, so the grid stays enabled.
                RowCount = 1
            End If
            cmd.Dispose()

            ' VirtualItemCount lets the DataGrid show pager links for all rows while only one page
            ' of data is bound.
            gridReportSecurity.VirtualItemCount = RowCount
            If RowCount > 0 Then
                gridReportSecurity.Visible = True
                gridReportSecurity.Enabled = True
            Else
                ' The grid stays visible even with zero rows, but it is disabled.
                gridReportSecurity.Visible = True
                gridReportSecurity.Enabled = False
            End If


            Dim ssql As String = "SELECT 0 AS Allow ,ReportID, ReportName,ReportGroup,ReportFileName,isSystemReport,LastUpdated FROM ReportList "
            ssql += " WHERE ReportID IN(Select ReportID FROM ReportControl WHERE EmployeeID='"
            ssql += fp_SqlText(txtEmpID.Text.Trim)
            ssql += "') "
            ssql += "UNION SELECT -1 AS Allow ,ReportID, ReportName,ReportGroup,ReportFileName,isSystemReport,LastUpdated FROM ReportList "
            ssql += " WHERE ReportID NOT IN(Select ReportID FROM ReportControl WHERE EmployeeID='"
            ssql += fp_SqlText(txtEmpID.Text.Trim)
            ssql += "') ORDER BY REPORTNAME"

            ' This query is stored so that page changes can re-run it without rebuilding the SQL.
            Session("fs_AssignFS_RepSecurity") = ssql
            Dim DtReports As New DataTable
            Try

                'popuate next page records in dtable
                DtReports = gf_GetDataTable(Session("cnGlobal"), CStr(Session("fs_AssignFS_RepSecurity")), PageNumber, CShort(ddRows.SelectedValue), CInt(Session("MaximumRecords")), False)

                'MAKE NECESSARY CHANGES TO DTABLE
                fp_UpdateDtableFields(DtReports)
            Catch ex As Exception
                ' The inner handler covers the fetch and bind; the outer one covers the count
                ' query and the grid setup.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList_ReportSecurity), "Alert Message", "<script language=Javascript> alert('The report list could not be loaded.'); </script>")
            Finally
                ssql = Nothing
                RowCount = 0
            End Try
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList_ReportSecurity), "Alert Message", "<script language=Javascript> alert('The report list could not be loaded.'); </script>")
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites this employee's ReportControl rows for the reports on the current grid page, inside
    ''' one transaction. First it deletes those rows, then it inserts one row per unchecked box.
    ''' </summary>
    Private Sub fp_Save()

        Dim StrReportID As String = String.Empty
        Dim RptId As String = String.Empty
        Dim tx As OleDbTransaction = Nothing
        Try
            ' Saves for SUPERVISOR are skipped. This check is done on the upper-cased text without
            ' trimming.
            If txtEmpID.Text.ToUpper = "SUPERVISOR" Then
                Exit Sub
            End If

            txtEmpID.Focus()
            Dim sSQL As String
            sSQL = String.Empty
            Dim NewGrid = gridReportSecurity.Items.Count

            Dim strRptId As String = String.Empty
            ' Builds an IN list from the first cell of each item on the current page. For IDs a
            ' and b the result is "'{a}' ,'{b}' ,".
            For i As Integer = 0 To (NewGrid - 1)
                Dim chkboxS As CheckBox = CType(gridReportSecurity.Items.Item(i).FindControl("ChkAsn"), CheckBox)
                StrReportID = StrReportID & "'{" & gridReportSecurity.Items.Item(i).Cells(0).Text & "}' ,"
            Next

            ' TrimEnd removes only the trailing comma, leaving "'{a}' ,'{b}' " with a trailing
            ' space, which SQL accepts.
            If StrReportID <> "" Then StrReportID = StrReportID.TrimEnd(New Char() {CChar(",")})

            If RptId <> "" Then RptId = RptId.TrimEnd(New Char() {CChar(",")})

            ' A single ID already produces at least 6 characters, like "'{a}' ", so this only
            ' skips the delete when the page had no items.
            If StrReportID.Length > 5 Then
                sSQL = "DELETE FROM ReportControl WHERE EmployeeID='" + fp_SqlText(txtEmpID.Text.Trim()) + "'"
                sSQL += " AND ReportID IN(" & StrReportID & ");"
            End If

            ' The delete and all inserts run on one transaction, so a failure in any statement
            ' undoes the whole save for this page. Rows for reports on other pages are never
            ' touched.
            tx = CType(Session("cnGlobal"), OleDbConnection).BeginTransaction()
            Dim cmd As New OleDbCommand(sSQL, Session("cnGlobal"))
            cmd.Transaction = tx
            ' An empty sSQL (no items) is not executed, but the transaction is still opened and
            ' later committed.
            If sSQL <> "" Then cmd.ExecuteNonQuery()

            NewGrid = gridReportSecurity.Items.Count

            For i As Integer = 0 To (NewGrid - 1)
                Dim chkboxS As CheckBox = CType(gridReportSecurity.Items.Item(i).FindControl("ChkAsn"), CheckBox)
                If Not chkboxS Is Nothing Then
                    ' Only unchecked boxes insert a ReportControl row. The grid queries show such
                    ' reports with Allow 0, and reports without a row with Allow -1.
                    If chkboxS.Checked = False Then

                        StrReportID = StrReportID & "'" & gridReportSecurity.Items.Item(i).Cells(0).Text & "',"

                        ' For the JET provider the timestamp is wrapped in # date delimiters; for
                        ' other providers it is wrapped in quotes. Both use the current time
                        ' converted to UTC.
                        If UCase(Session("gs_DataProvider")) <> "JET" Then
                            sSQL = "INSERT INTO ReportControl(ReportControlID,ReportID,EmployeeID, LastUpdated) VALUES "
                            ' Both the new row key and the report ID are written in braces, the
                            ' same {…} form used in the delete list.
                            sSQL = sSQL & " ( '{" & Guid.NewGuid.ToString & "}','{" & gridReportSecurity.Items.Item(i).Cells(0).Text.ToString & "}',"
                            sSQL = sSQL & "'" & fp_SqlText(txtEmpID.Text.Trim) & "', '" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "');"
                            cmd.CommandText = sSQL
                            cmd.ExecuteNonQuery()

                        Else
                            sSQL = "INSERT INTO ReportControl (ReportControlID,ReportID,EmployeeID, LastUpdated)  VALUES  "
                            sSQL = sSQL & " ('{" & Guid.NewGuid.ToString & "}','{" & gridReportSecurity.Items.Item(i).Cells(0).Text.ToString & "}',"
                            sSQL = sSQL & "'" & fp_SqlText(txtEmpID.Text.Trim) & "', #" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#);"
                            cmd.CommandText = sSQL
                            cmd.ExecuteNonQuery()
                        End If

                    End If
                End If
            Next
            ' Commit runs only after every insert has succeeded.
            tx.Commit()

        Catch ex As Exception
            ' tx is still Nothing if the failure happens before BeginTransaction, for example
            ' while reading the grid. In that case there is nothing to roll back.
            If tx IsNot Nothing Then tx.Rollback()
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ReportList_ReportSecurity), "Alert Message", "<script language=Javascript> alert('The report security could not be saved.'); </script>")
        End Try

    End Sub

    'Doubles single quotes so a value can stand inside a quoted SQL literal
    Private Function fp_SqlText(ByVal value As String) As String
        ' A Nothing input is returned as Nothing, which VB concatenation treats as an empty
        ' string.
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    Private Sub fp_SetControlSizes()

    End Sub

    Protected Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click

    End Sub

    Protected Sub lnkPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
    End Sub


    ''' <summary>
    ''' Help opens through the client-side onclick set in fp_SetControlAttributes, so this server
    ''' handler has no work to do.
    ''' </summary>
    Protected Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click

    End Sub
    Protected Sub lnkHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkHelp.Click

    End Sub


End Class
