' Lets a user choose which employees are registered as users of the current product, with licence
' counts shown next to a paged grid. On first load the employee list is queried, cached in
' Session("EmpDT") and bound to the grid. Each row's checkbox is then set from the IsWebSuiteUser
' column. Paging, page-size, sort and refresh handlers rebind from that cached or requeried table
' and then reapply the checkboxes through fp_AddCheckboxControl and fp_BindGridCheckBox. Saving
' compares the checkboxes on the current page with the cached table, deletes and inserts WebUsers
' rows tagged with Session("ProdCode"), then reloads the table and recomputes the counts. The
' connection, provider name, product code, licence count and row limit all come from Session
' values set outside this page.
Option Explicit On

Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports WebSuite.mdlGProc
Imports WebSuite.logfile
Imports System.Web.Mail
Imports System.Web

Partial Public Class UserManagement : Inherits System.Web.UI.Page
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on every request, and the session check comes first so an expired session never reaches
    ''' the data code below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the stored ID differs from the current SessionID, or was never set, the user gets a
        ' message and Response.End stops the rest of the page.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Only the first request queries the database; postbacks rely on the grid's view state and
        ' on the table cached in Session("EmpDT").
        If Not Page.IsPostBack Then
            fp_FillWebUserGrid()
            ' Checkbox scripts and states are applied after DataBind, because binding rebuilds the
            ' grid items they attach to.
            fp_AddCheckboxControl(3)

            ' The offset is 0 because the first load always shows page one, and -1 is the column
            ' value that marks a box as checked.
            fp_BindGridCheckBox(Session("EmpDT"), Me.igridWebUsers, "ichkWebUsers", "IsWebSuiteUser", 0, Me.Page, CShort(3), CStr(-1))

            ' A missing session value counts as 0, so with no licence count stored the box shows
            ' 0.
            itxtnoOfLicense.Text = CStr(IIf(Session("gvi_NumOfPaidWebUsers") Is Nothing, 0, Session("gvi_NumOfPaidWebUsers")))
            itxtNoOfAssignedUsers.Text = CStr(IIf(Session("IntAssignedUsers") Is Nothing, 0, Session("IntAssignedUsers")))

            ' Available licences are paid minus assigned, so 25 paid and 7 assigned show 18; the
            ' figure goes negative when more users are assigned than paid for.
            itxtNoOfAvailableLicense.Text = CInt((IIf(Session("gvi_NumOfPaidWebUsers") Is Nothing, 0, Session("gvi_NumOfPaidWebUsers")) - IIf(Session("IntAssignedUsers") Is Nothing, 0, Session("IntAssignedUsers"))))
            fp_SetControlSize()
            fp_AddAttributesToControls()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Paging rebinds from the cached table rather than requerying, so database changes since the
    ''' last load only appear after Refresh or Save.
    ''' </summary>
    Private Sub igridWebUsers_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles igridWebUsers.PageIndexChanged
        ' Any exception here is caught and discarded, which leaves the grid as far as the handler
        ' got.
        Try
            igridWebUsers.CurrentPageIndex = e.NewPageIndex
            igridWebUsers.SelectedIndex = -1
            igridWebUsers.DataSource = CType(Session("EmpDT"), DataTable)
            igridWebUsers.DataBind()
            igridWebUsers.SelectedIndex = -1

            fp_AddCheckboxControl(3)

            ' The offset is the first table row on the new page, so page index 1 with a page size
            ' of 25 passes 25.
            fp_BindGridCheckBox(Session("EmpDT"), Me.igridWebUsers, "ichkWebUsers", "IsWebSuiteUser", igridWebUsers.CurrentPageIndex * igridWebUsers.PageSize, Me.Page, CShort(3), CStr(-1))

            ' The assigned count covers the whole cached table, not just the visible page. It is
            ' stored back in the session so later steps work from the same figure.
            itxtNoOfAssignedUsers.Text = CStr(CType(Session("EmpDT"), DataTable).Select("IsWebSuiteUser=-1").Length)
            Session("IntAssignedUsers") = itxtNoOfAssignedUsers.Text

            ' A licence box of 20 and an assigned count of 23 give -3.
            itxtNoOfAvailableLicense.Text = CStr(CDbl(itxtnoOfLicense.Text) - CDbl(itxtNoOfAssignedUsers.Text))


        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Changing the number of rows per page resets to the first page, so the old page index cannot
    ''' point past the end of the shorter page list.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        Dim dt As DataTable

        igridWebUsers.CurrentPageIndex = 0
        igridWebUsers.PageSize = CInt(ddRows.SelectedValue)
        igridWebUsers.SelectedIndex = -1

        dt = CType(Session("EmpDT"), DataTable)

        igridWebUsers.DataSource = dt
        igridWebUsers.DataBind()
        igridWebUsers.SelectedIndex = -1

        fp_AddCheckboxControl(3)

        fp_BindGridCheckBox(dt, Me.igridWebUsers, "ichkWebUsers", "IsWebSuiteUser", igridWebUsers.CurrentPageIndex * igridWebUsers.PageSize, Me.Page, CShort(3), CStr(-1))

        ' Only the assigned count is recomputed from the cached table here; the licence boxes keep
        ' their values.
        itxtNoOfAssignedUsers.Text = CStr(dt.Select("IsWebSuiteUser=-1").Length)
    End Sub

    ''' <summary>
    ''' Both Save controls call the same routine, so the image button and the link button behave the
    ''' same.
    ''' </summary>
    Private Sub ibtnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnSave.Click
        fp_UpdateWebUsers(Me.igridWebUsers)
    End Sub

    Private Sub ilnkbtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ilnkbtnSave.Click
        fp_UpdateWebUsers(Me.igridWebUsers)
    End Sub

    Private Sub ibtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnRefresh.Click
        ' fp_RefreshPage already stores its result in Session("EmpDT"), and this line stores the
        ' same table again.
        Session("EmpDT") = fp_RefreshPage()
    End Sub

    Private Sub ilnkbtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ilnkbtnRefresh.Click
        Session("EmpDT") = fp_RefreshPage()
    End Sub

    Private Sub ibtnReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnReturn.Click
        ' Clearing the cached table and count forces the next opening of the page to query afresh
        ' in Page_Load. The registered script then closes the browser window on the client.
        Session.Remove("EmpDT")
        Session.Remove("IntAssignedUsers")
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(UserManagement), "Alert Message", "<script language=Javascript> window.close();  </script>")

    End Sub

    Private Sub ilnkbtnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ilnkbtnReturn.Click
        ' These are the same steps as the image Return button.
        Session.Remove("EmpDT")
        Session.Remove("IntAssignedUsers")
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(UserManagement), "Alert Message", "<script language=Javascript> window.close();  </script>")

    End Sub


    ''' <summary>
    ''' Sorting requeries the database with an ORDER BY clause rather than sorting the cached table.
    ''' The last field and its direction are kept in the session.
    ''' </summary>
    Private Sub igridWebUsers_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles igridWebUsers.SortCommand
        Dim strNewSortOrder As String = String.Empty

        ' Unknown expressions are ignored because the sort text is appended to the SQL in
        ' fp_RefreshPage.
        If Not fp_IsSortField(e.SortExpression) Then Exit Sub

        ' Clicking the same column toggles the direction, and a new column always starts
        ' ascending, so three clicks on EmpLName give ASC, DESC, ASC.
        If Session("UMLastSortField") = CStr(e.SortExpression.ToString()) Then
            If Session("UMLastSortOrder") = "ASC" Then
                strNewSortOrder = e.SortExpression.ToString() & " DESC"
                Session("UMLastSortOrder") = "DESC"
            Else
                strNewSortOrder = e.SortExpression.ToString() & " ASC"
                Session("UMLastSortOrder") = "ASC"
            End If
        Else
            strNewSortOrder = e.SortExpression.ToString() & " ASC"
            Session("UMLastSortOrder") = "ASC"
        End If

        fp_RefreshPage(strNewSortOrder)
        ' The field is recorded after the query, so the next click on the same field toggles the
        ' direction.
        Session("UMLastSortField") = CStr(e.SortExpression.ToString())
    End Sub

    'Returns True when the field is a sort expression of the grid or a column of the listed employees
    Private Function fp_IsSortField(ByVal strField As String) As Boolean
        ' An empty or missing expression fails at once. Grid sort expressions match regardless of
        ' case; otherwise the name must be a column of the cached table, and the check is false
        ' when no table is cached.
        If String.IsNullOrEmpty(strField) Then Return False
        Dim col As DataGridColumn
        For Each col In igridWebUsers.Columns
            If String.Equals(col.SortExpression, strField, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Dim dtSort As DataTable = TryCast(Session("EmpDT"), DataTable)
        Return dtSort IsNot Nothing AndAlso dtSort.Columns.Contains(strField)
    End Function

    Private Sub fp_AddAttributesToControls()
        ' Each image button swaps between its normal and glow image through the client function
        ' btn_onmouseover, and the help link opens its topic through DisplayHelp.
        ibtnSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesbutton2007/SaveGlow.gif')")
        ibtnSave.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'imagesbutton2007/Save.gif')")
        ibtnReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesbutton2007/CloseGlow.gif')")
        ibtnReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'imagesbutton2007/Close.gif')")
        ibtnRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesbutton2007/RefreshGlow.gif')")
        ibtnRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'imagesbutton2007/Refresh.gif')")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/settings/web_user_management.htm',true)")
    End Sub

    'Returns a value as text that can be placed between single quotes in a SQL statement or filter
    Private Function fp_SqlText(ByVal value As Object) As String
        ' Doubling each single quote keeps the value inside its quoted literal, so O'Brien becomes
        ' O''Brien. Nothing and DBNull both give an empty string.
        If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
        Return CStr(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Groups by employee so that each employee appears once, even when they have several WebUsers
    ''' rows.
    ''' </summary>
    Private Sub fp_FillWebUserGrid(Optional ByVal intCurrentPage As Short = 0)
        Dim strSQL As String = String.Empty
        Dim dtTemp As DataTable

        If UCase(Session("gs_DataProvider")) = "SQL" Then
            ' MIN over -1 and 0 flags an employee when any of their WebUsers rows has the current
            ' product code: a row for this product and one for another give -1 and 0, so MIN is
            ' -1. Employees with no WebUsers row get a NULL Misc1 from the RIGHT JOIN and
            ' therefore 0.
            strSQL = "SELECT Employee.EmployeeID, Max(Employee.EmpLName) AS EmpLName, Max(Employee.EmpFName) as EmpFName, "
            strSQL = strSQL & "MIN(CASE WHEN WebUsers.Misc1 = '" & fp_SqlText(Session("ProdCode")) & "' THEN - 1 ELSE 0 END) AS IsWebSuiteUser "
            strSQL = strSQL & "FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID = Employee.EmployeeID "
            strSQL = strSQL & "GROUP BY Employee.EmployeeID "
        Else
            ' The Access branch uses IIf and Min over True and False. Access stores True as -1 and
            ' False as 0, so Min yields True when any row matches.
            strSQL = "SELECT Employee.EmployeeID, Max(Employee.EmpLName) AS EmpLName, Max(Employee.EmpFName) AS EmpFName, "
            strSQL = strSQL & "Min(IIf(WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "',True,False)) AS IsWebSuiteUser "
            strSQL = strSQL & "FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID = Employee.EmployeeID "
            strSQL = strSQL & "GROUP BY Employee.EmployeeID;"
        End If

        dtTemp = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL, intCurrentPage, CInt(10), CInt(Session("MaximumRecords")), True)

        ' Counts the WebUsers rows that carry the product code; Page_Load shows this figure as the
        ' assigned count.
        strSQL = "SELECT COUNT(WebUsers.EmployeeID) FROM WebUsers WHERE (WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "');"
        Dim cmd As New OleDb.OleDbCommand()
        cmd.CommandType = CommandType.Text
        cmd.CommandText = strSQL
        cmd.Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)
        ' ExecuteScalar returns the COUNT, which is the first column of the first row.
        Session("IntAssignedUsers") = cmd.ExecuteScalar()

        If Not (cmd Is Nothing) Then cmd = Nothing

        igridWebUsers.DataSource = dtTemp
        igridWebUsers.DataBind()
        ' Session.Add replaces any earlier table cached under the same key, so later handlers
        ' rebind from this result.
        Session.Add("EmpDT", dtTemp)
    End Sub


    ''' <summary>
    ''' Attaches a client click handler to every checkbox on the current page. It is called after
    ''' each DataBind because binding rebuilds the items.
    ''' </summary>
    Private Sub fp_AddCheckboxControl(ByVal CtrlStartCount As Short)
        Dim intRowCount As Integer
        Dim i As Integer
        Dim strChkBoxCtrlId As String = String.Empty
        Dim objChkBox As CheckBox
        Dim strCtrlName As String = String.Empty

        intRowCount = igridWebUsers.Items.Count()

        For i = 0 To intRowCount - 1
            ' Each row's checkbox is found in its grid item.
            If i + CtrlStartCount < 10 Then
                strChkBoxCtrlId = "0" & CStr(i + CtrlStartCount)
            Else
                strChkBoxCtrlId = CStr(i + CtrlStartCount)
            End If

            strCtrlName = "igridWebUsers$ctl" & strChkBoxCtrlId & "$ichkWebUsers"

            ' The checkbox is found by its server ID inside the row item, and rows without one are
            ' skipped.
            objChkBox = CType(igridWebUsers.Items(i).FindControl("ichkWebUsers"), CheckBox)

            If Not objChkBox Is Nothing Then
                ' chkWebUser is a client-side function that receives the rendered ClientID of the
                ' box.
                objChkBox.Attributes.Add("onclick", "javascript:chkWebUser('" & objChkBox.ClientID & "')")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves only the rows visible on the current grid page. Unchecked rows that the cached table
    ''' marks as assigned are deleted from WebUsers for this product code; checked rows not yet in
    ''' WebUsers for it are inserted. Example: A checked and unassigned, B unchecked and assigned,
    ''' and C checked and assigned give one delete for B, one insert for A, and nothing for C.
    ''' </summary>
    Private Sub fp_UpdateWebUsers(ByRef Grid As DataGrid)
        Dim objCmd As New OleDb.OleDbCommand()
        Dim dtTable As DataTable
        Dim dr As DataRow
        Dim dgItem As DataGridItem
        Dim i As Integer
        Dim chkUser As CheckBox
        Dim intNumOfPaidWebUsers As Integer = CInt(Session("gvi_NumOfPaidWebUsers"))
        Dim intAssignedUsers As Integer = CInt(Session("IntAssignedUsers"))
        Dim strEmployeeID As String = String.Empty
        ' The arrays are sized to the row count of the page and trimmed later to the number of
        ' entries actually filled.
        Dim strNewEmployeeID() As String = New String(Grid.Items.Count - 1) {}
        Dim strRemoveEmployeeID() As String = New String(Grid.Items.Count - 1) {}
        Dim strSQL As String = String.Empty
        Dim strAddWebUsersEmployeeID() As String = New String(Grid.Items.Count - 1) {}
        Dim strRemoveWebUsersEmployeeID() As String = New String(Grid.Items.Count - 1) {}
        Dim n As Integer
        Dim j As Integer
        Dim intCnt As Integer

        i = 0
        j = 0
        '************Store employeID of Checked user in strNewEmployeeID() and UnChecked in strRemoveEmployeeID() Starts Here ****************'

        For Each dgItem In Grid.Items
            ' The code expects the checkbox as the second control in the first cell and the
            ' employee ID as the text of the second cell; with a different column layout this cast
            ' fails.
            chkUser = CType(dgItem.Cells(0).Controls(1), CheckBox)

            If chkUser.Checked Then
                strNewEmployeeID(i) = dgItem.Cells(1).Text()
                i = i + 1
            ElseIf Not chkUser.Checked Then
                strRemoveEmployeeID(j) = dgItem.Cells(1).Text()
                j = j + 1
            End If
        Next

        ' ReDim to i - 1 trims the array to the filled entries; when none were filled, i - 1 is -1
        ' and the array becomes empty.
        ReDim Preserve strNewEmployeeID(i - 1)
        ReDim Preserve strRemoveEmployeeID(j - 1)
        '************Store employeID of Checked user in strNewEmployeeID() and UnChecked in strRemoveEmployeeID() Ends Here ****************'

        '************Store employeID of UnChecked user but exist in WebUsers table so that These records can be deleted With WebSuite product code Starts Here ****************'
        dtTable = CType(Session("EmpDT"), DataTable)

        strSQL = ""

        ' An unchecked ID is queued for deletion only when the cached table shows it as assigned
        ' (-1), so unchecked rows that were never assigned produce no SQL.
        For Each dr In dtTable.Rows
            For i = 0 To strRemoveEmployeeID.Length - 1
                If strRemoveEmployeeID(i) = dr("EmployeeID") And dr("IsWebSuiteUser") = -1 Then
                    strRemoveWebUsersEmployeeID(intCnt) = strRemoveEmployeeID(i)
                    intCnt = intCnt + 1
                    ' Exit For stops at the first match, so each table row adds an ID at most
                    ' once.
                    Exit For
                End If
            Next
        Next
        '************Store employeID of UnChecked user but exist in WebUsers table so that These records can be deleted With WebSuite product code Ends Here*************'
        ReDim Preserve strRemoveWebUsersEmployeeID(intCnt - 1)
        objCmd.CommandType = CommandType.Text
        objCmd.Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)

        If UCase(Session("gs_DataProvider")) = "SQL" Then
            ' The two providers get different DELETE text, and both restrict the delete by the
            ' product code and the ID list built below.
            strSQL = "DELETE FROM WebUsers WHERE Misc1='" & fp_SqlText(Session("ProdCode")) & "' AND  EmployeeID IN ("
        Else
            strSQL = "DELETE WebUsers.EmployeeID FROM WebUsers WHERE Misc1='" & fp_SqlText(Session("ProdCode")) & "' AND  EmployeeID IN ("
        End If

        '************ Generate SQL for delete Starts Here ****************'

        If strRemoveWebUsersEmployeeID.Length = 1 And strRemoveWebUsersEmployeeID.Length > 0 Then
            ' A single ID closes the list at once, no IDs skip the delete, and several IDs are
            ' joined with commas, so E1, E2 and E3 give IN ('E1','E2','E3').
            strSQL = strSQL & "'" & fp_SqlText(strRemoveWebUsersEmployeeID(0)) & "');"
            objCmd.CommandText = strSQL
            objCmd.ExecuteScalar()
        ElseIf strRemoveWebUsersEmployeeID.Length = 0 Then
            GoTo Skip
        Else
            For n = 0 To strRemoveWebUsersEmployeeID.Length - 2
                strSQL = strSQL & "'" & fp_SqlText(strRemoveWebUsersEmployeeID(n)) & "',"
            Next
            strSQL = strSQL & "'" & fp_SqlText(strRemoveWebUsersEmployeeID(strRemoveWebUsersEmployeeID.Length - 1)) & "')"
            objCmd.CommandText = strSQL
            objCmd.ExecuteScalar()
        End If
Skip:
        '************ Generate SQL for delete Ends Here ****************'

        i = 0
        n = 0

        ' The product's WebUsers IDs are read back after the delete, so the insert step sees the
        ' table as it now stands.
        strSQL = "SELECT WebUsers.EmployeeID FROM WebUsers WHERE WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "';"

        Dim dtTempWebUsers As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL, 0, CInt(10), CInt(Session("MaximumRecords")), True)
        Dim drr() As DataRow

        '******** Store those records which are not present in the WebUsers table with this product Code In strNewEmployeeID(i) to strAddWebUsersEmployeeID() Starts Here ********'

        If dtTempWebUsers.Rows.Count <> 0 Then
            ' This loop runs only when rows exist for the product; when none exist, the Else
            ' branch inserts every checked ID.
            For i = 0 To strNewEmployeeID.Length - 1
                ' The Select filter does not use dr. An ID missing from the table is therefore
                ' queued on the first pass and the loop exits, while an ID already present repeats
                ' the same search once per row and is never queued.
                For Each dr In dtTempWebUsers.Rows
                    strEmployeeID = "EmployeeID='" & fp_SqlText(strNewEmployeeID(i)) & "'"

                    drr = dtTempWebUsers.Select(strEmployeeID)

                    If drr.Length = 0 Then
                        strAddWebUsersEmployeeID(n) = strNewEmployeeID(i)
                        n = n + 1
                        Exit For
                    End If
                Next
            Next

            ' Trimmed like the other arrays, so having nothing to add leaves it empty.
            ReDim Preserve strAddWebUsersEmployeeID(n - 1)
        Else
            strAddWebUsersEmployeeID = strNewEmployeeID
        End If

        '******** Store those records which are not  present in the WebUsers table with this product Code In strNewEmployeeID(i) to strAddWebUsersEmployeeID() Ends Here ********'

        '******** Insert Checked records from strAddWebUsersEmployeeID() in WebUsers Table with Product Code Starts Here*************'

        For n = 0 To strAddWebUsersEmployeeID.Length - 1
            ' One INSERT runs per new ID, and each row is tagged with the product code in Misc1.
            strSQL = "INSERT INTO WebUsers (EmployeeID,Misc1) VALUES ('" & fp_SqlText(strAddWebUsersEmployeeID(n)) & "','" & fp_SqlText(Session("ProdCode")) & "');"
            objCmd.CommandText = strSQL
            objCmd.ExecuteScalar()
        Next
        '******** Insert Checked records from strAddWebUsersEmployeeID() in WebUsers Table with Product Code Ends Here*************'
        If ichkOnlyWebUsers.Checked Then
            ' With the filter on, the table is rebuilt through fp_RefreshPage, which also rebinds
            ' the grid and stores the table.
            Session("EmpDT") = fp_RefreshPage("EmployeeID ASC")

        Else
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ' Without the filter, every employee whose joined Misc1 is this product or NULL is
                ' reloaded, in ID order for SQL. The grid itself is not rebound in this branch.
                strSQL = "SELECT Employee.EmployeeID, Employee.EmpLName, Employee.EmpFName, (CASE WHEN WebUsers.Misc1 = '" & fp_SqlText(Session("ProdCode")) & "' THEN - 1 ELSE 0 END) AS IsWebSuiteUser FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID = Employee.EmployeeID WHERE (WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "' OR WebUsers.Misc1 IS NULL) ORDER BY Employee.EmployeeID "
            Else
                strSQL = "SELECT Employee.EmployeeID, Employee.EmpLName, Employee.EmpFName, iif(WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "',true,false) AS IsWebSuiteUser FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID=Employee.EmployeeID WHERE  (WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "' OR WebUsers.Misc1 IS NULL);"
            End If
            dtTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL, 0, CInt(10), CInt(Session("MaximumRecords")), True)

            Session("EmpDT") = dtTable
        End If

        ' The counts are recomputed from whichever table was stored above.
        dtTable = CType(Session("EmpDT"), DataTable)
        itxtNoOfAssignedUsers.Text = CStr(dtTable.Select("IsWebSuiteUser=-1").Length)
        ' An empty box counts as 0.
        Session("IntAssignedUsers") = IIf(itxtNoOfAssignedUsers.Text = "", 0, itxtNoOfAssignedUsers.Text)

        ' The text values are subtracted through late binding, so "20" minus "12" gives 8.
        itxtNoOfAvailableLicense.Text = CStr(IIf(itxtnoOfLicense.Text = "", 0, itxtnoOfLicense.Text) - IIf(itxtNoOfAssignedUsers.Text = "", 0, itxtNoOfAssignedUsers.Text))
        strNewEmployeeID = Nothing
        strAddWebUsersEmployeeID = Nothing
        strRemoveEmployeeID = Nothing
        strRemoveWebUsersEmployeeID = Nothing
        strSQL = Nothing
        chkUser = Nothing
        dr = Nothing
        dtTable = Nothing
        drr = Nothing

        If Not objCmd Is Nothing Then objCmd.Dispose()

    End Sub

    ''' <summary>
    ''' Requeries the data, rebinds the grid at page one and returns the new table, which it also
    ''' stores in Session("EmpDT").
    ''' </summary>
    Private Function fp_RefreshPage(Optional ByVal strSortOrder As String = "EmployeeID ASC") As DataTable
        Dim strSQL As String = String.Empty
        Dim dtTemp As DataTable = Nothing
        Dim strSortOrderClause As String = String.Empty

        ' The page index resets to 0 because the new row set can have fewer pages than the old
        ' one.
        igridWebUsers.CurrentPageIndex = 0
        igridWebUsers.PageSize = CInt(Me.ddRows.SelectedValue)
        igridWebUsers.SelectedIndex = -1

        ' IsWebSuiteUser is a computed column, so sorting on it orders by WebUsers.Misc1 instead.
        ' Substring(15) skips the 14-character name and its space, so "IsWebSuiteUser DESC"
        ' becomes "ORDER BY WebUsers.Misc1 DESC". Other fields are prefixed with Employee., so
        ' "EmpLName ASC" becomes "ORDER BY Employee.EmpLName ASC".
        If InStr(strSortOrder, "IsWebSuiteUser") > 0 Then
            strSortOrderClause = "ORDER BY WebUsers.Misc1 " & strSortOrder.Substring(15)
        Else
            strSortOrderClause = "ORDER BY Employee." & strSortOrder
        End If

        ' The checkbox limits the list to employees already registered for this product; otherwise
        ' employees with no WebUsers row are included too.
        If ichkOnlyWebUsers.Checked Then

            If UCase(Session("gs_DataProvider")) = "SQL" Then
                strSQL = "SELECT Employee.EmployeeID, Employee.EmpLName, Employee.EmpFName, (CASE WHEN WebUsers.Misc1 = '" & fp_SqlText(Session("ProdCode")) & "' THEN - 1 ELSE 0 END) AS IsWebSuiteUser FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID = Employee.EmployeeID WHERE WebUsers.Misc1 = '" & fp_SqlText(Session("ProdCode")) & "'" & strSortOrderClause
            Else
                strSQL = "SELECT Employee.EmployeeID, Employee.EmpLName, Employee.EmpFName, iif(WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "',true,false) AS IsWebSuiteUser FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID=Employee.EmployeeID WHERE WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "'" & strSortOrderClause
            End If

            dtTemp = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL, 0, CInt(10), CInt(Session("MaximumRecords")), True)
            Session("EmpDT") = dtTemp
        ElseIf Not ichkOnlyWebUsers.Checked Then

            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ' Misc1 IS NULL keeps employees whom the RIGHT JOIN paired with no WebUsers row.
                ' Employees whose only rows belong to another product are left out.
                strSQL = "SELECT Employee.EmployeeID, Employee.EmpLName, Employee.EmpFName, (CASE WHEN WebUsers.Misc1 = '" & fp_SqlText(Session("ProdCode")) & "' THEN - 1 ELSE 0 END) AS IsWebSuiteUser FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID = Employee.EmployeeID WHERE  (WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "' OR WebUsers.Misc1 IS NULL) " & strSortOrderClause
            Else
                strSQL = "SELECT Employee.EmployeeID, Employee.EmpLName, Employee.EmpFName, iif(WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "',true,false) AS IsWebSuiteUser FROM WebUsers RIGHT JOIN Employee ON WebUsers.EmployeeID=Employee.EmployeeID WHERE  (WebUsers.Misc1='" & fp_SqlText(Session("ProdCode")) & "' OR WebUsers.Misc1 IS NULL) " & strSortOrderClause
            End If

            dtTemp = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL, 0, CInt(10), CInt(Session("MaximumRecords")), True)
            Session("EmpDT") = dtTemp
        End If

        igridWebUsers.DataSource = dtTemp
        igridWebUsers.DataBind()
        igridWebUsers.SelectedIndex = -1

        fp_AddCheckboxControl(3)

        ' The offset is always 0 because the page index was reset above.
        fp_BindGridCheckBox(dtTemp, Me.igridWebUsers, "ichkWebUsers", "IsWebSuiteUser", igridWebUsers.CurrentPageIndex * igridWebUsers.PageSize, Me.Page, CShort(3), CStr(-1))

        itxtNoOfAssignedUsers.Text = CStr(dtTemp.Select("IsWebSuiteUser=-1").Length)
        Dim dt As DataTable

        dt = dtTemp

        itxtnoOfLicense.Text = CStr(Session("gvi_NumOfPaidWebUsers"))

        ' The available count uses Session("IntAssignedUsers") as last stored by Page_Load, paging
        ' or Save, not the assigned count just shown.
        itxtNoOfAvailableLicense.Text = CStr(CInt(Session("gvi_NumOfPaidWebUsers") - Session("IntAssignedUsers")))
        Return dt
    End Function

    ''' <summary>
    ''' Gives the three count boxes the same fixed width.
    ''' </summary>
    Private Sub fp_SetControlSize()
        itxtNoOfAssignedUsers.Style.Add("width", "70px")
        itxtNoOfAvailableLicense.Style.Add("width", "70px")
        itxtnoOfLicense.Style.Add("width", "70px")
    End Sub

    ''' <summary>
    ''' Clears the same cached values as Return, then redirects to Default.aspx instead of closing
    ''' the window.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        Session.Remove("EmpDT")
        Session.Remove("IntAssignedUsers")
        Me.MaintainScrollPositionOnPostBack = False
        Response.Redirect("Default.aspx")
    End Sub


    'This function compare all values of a column in EmpDT data table with the particular value passed in the function i.e "-1" in our case. if match found it will check the checkbox value else it will be false
    Public Sub fp_BindGridCheckBox(ByVal _Datatable As DataTable, ByRef gridName As DataGrid, ByVal chkBoxName As String, ByVal column_name As String, ByVal intRowNo As Short, ByVal CurrentPAGE As Page, ByVal CtrlStartCount As Short, ByVal ColVal As String)
        Dim intRowCount As Integer                        'Rows count in data table
        Dim strCtrlId As String = String.Empty            'Complete control ID from the grid like grid$ctl02$chkbox
        Dim Control_Page As Page                    'page control on which controls are found
        Dim chkbox_ControlName As String = String.Empty   'checkbox control name like 02$chkbox
        Dim c As Integer                            'for loop variable for each row in grid 
        Dim j As Integer                        'row index in data table
        Dim k As Integer                            'counter for generating chkbox_ControlName, starts from 0
        Dim ConditionVal As Object                  'column value which is being checked in if condition

        Try
            ' A table that is Nothing, or an offset past its last row, raises an exception that
            ' the Catch below discards; checkboxes already set keep their state.
            intRowCount = _Datatable.Rows.Count()
            strCtrlId = String.Empty
            Control_Page = CurrentPAGE
            chkbox_ControlName = String.Empty

            ' intRowNo is the table row shown first on this page and k counts grid rows from zero,
            ' so page index 2 with page size 10 reads table rows 20 to 29 into the checkboxes
            ' of grid rows 0 to 9, each found in its grid item.
            For c = intRowNo To intRowNo + gridName.Items.Count - 1 'since .count property show no of rows not index of rows so reduce count by -1
                j = c

                If k + CtrlStartCount < 10 Then                         'case when id is less than 10 then is id is 1 so take it 01
                    chkbox_ControlName = "0" & CStr(k + CtrlStartCount)
                Else
                    chkbox_ControlName = CStr(k + CtrlStartCount)
                End If
                'Following line will generate complete control id like grid$ctl02$chkbox
                strCtrlId = gridName.ID & "$ctl" & chkbox_ControlName & "$" & chkBoxName

                ' Grid items are indexed by k from zero while table rows use j. On the last page
                ' of 23 rows with a page size of 10 there are 3 items, so rows 20 to 22 go to
                ' items 0 to 2.
                Dim objChkBox As CheckBox = CType(gridName.Items(k).FindControl(chkBoxName), CheckBox)
                ConditionVal = _Datatable.Rows(j)(column_name)

                ' DBNull or 0 clears the box, a value equal to ColVal sets it, and any other value
                ' leaves the box as it was.
                If IsDBNull(ConditionVal) OrElse ConditionVal = 0 Then
                    If Not objChkBox Is Nothing Then
                        objChkBox.Checked = False
                    End If
                ElseIf ConditionVal = ColVal Then
                    If Not objChkBox Is Nothing Then
                        objChkBox.Checked = True
                    End If
                End If

                k = k + 1
            Next

        Catch ex As Exception

        End Try
    End Sub
End Class
