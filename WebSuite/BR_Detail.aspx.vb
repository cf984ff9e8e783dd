' Lets a user apply a write-up or write-down factor to one project's time entries that have bill
' status 'L', TEPosted and TEBill of -1, and a date in the billing range. The project, dates and
' connection come from session values. The first load reads these entries into a DataTable kept in
' Session("BR_WUDTimeEntries"), fills the view-by and from/to lists, and shows the net service
' amount; the filter, sort and update handlers all work from that stored table. The view-by index
' (0 employee, 1 employee group, 2 activity, 3 activity group) drives both the from/to list query
' and the grid filter, so its item order must stay as built. Each SQL string is built in two
' dialects, chosen by the gs_DataProvider session value.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Text

Imports System.Web.UI.MasterPage
Imports System.Web.HttpApplication

Imports System.Web.Profile


Partial Public Class WriteUpPage
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rejects the request unless Session("ID") matches the current session ID, and on the first
    ''' request builds the page in an order the helpers depend on.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A missing Session("ID") compares as an empty string in VB, so it also fails this check;
        ' Response.End stops the request here, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Only the first request loads data; postbacks rely on control view state for the lists
        ' and grid and on the session table for the entries.
        If Not Page.IsPostBack Then
            Call fp_FillProjectInfo()
            ' This must run before fp_FloodFromToCombos, whose query is chosen by
            ' cmbViewBy.SelectedIndex; on an empty list that index is -1, no case matches and the
            ' SQL stays empty.
            Call fp_FillViewByCombo()
            Call fp_FloodFromToCombos()
            Call fp_FillCalcServiceAmt()
            Call fp_FloodTimeEntryGrid()

            ' Selecting the last item makes the default range run from the first listed item to
            ' the last.
            If cmbTo.Items.Count > 0 Then cmbTo.SelectedIndex = (cmbTo.Items.Count - 1)

            cmbViewBy.Style.Add("width", "152px")
            cmbFrom.Style.Add("width", "257px")
            cmbTo.Style.Add("width", "257px")
            txtWUDPercentage.Style.Add("width", "64px")

            'Action buttons
            cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
            cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")

            cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
            cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")

            cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/updateGlow.gif')")
            cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/update.gif')")

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('write_up_write_down.htm',false)")

            ' Labels are applied after the grid is loaded because fp_ImplementCustomLabels rebinds
            ' gridTE to show its new header texts.
            fp_ImplementCustomLabels()

        End If
    End Sub

    ''' <summary>
    ''' Builds captions from the custom label session values, so a label "Matter" gives "Matter ID"
    ''' and "Matter Name"; grid columns 3, 4 and 5 take the project, employee and activity labels. A
    ''' missing session key makes ToString fail on Nothing.
    ''' </summary>
    Private Sub fp_ImplementCustomLabels()
        lblProjectID.Text = Session("gs_Project_CusLabels_0").ToString & " ID"
        lblProjectName.Text = Session("gs_Project_CusLabels_0").ToString & " Name"

        gridTE.Columns(3).HeaderText = Session("gs_Project_CusLabels_0").ToString & " ID"
        gridTE.Columns(4).HeaderText = Session("gs_Employee_CusLabels_0").ToString & " ID"
        gridTE.Columns(5).HeaderText = Session("Activity_CustomLabel").ToString & " ID"
        ' The DataGrid builds its header row during DataBind, so new header texts only show after
        ' this rebind.
        gridTE.DataBind()
    End Sub

    ''' <summary>
    ''' Filters the stored entries by the chosen from/to range for the current view-by mode and
    ''' binds the result to gridTE. Any exception inside the Try, such as a posted value without the
    ''' separator, is swallowed and leaves the grid as it was.
    ''' </summary>
    Private Sub fp_FilterTEntryGrid()
        Dim dtView As New DataView(CType(Session("BR_WUDTimeEntries"), DataTable))
        Dim strStartValue, strEndValue As String
        Dim strSQL As String

        Try
            ' The raw posted values are used and each is cut at the ';. ' separator that
            ' fp_FloodFromToCombos puts between an ID and its name, so "E005;. First Last" gives
            ' "E005".
            strStartValue = Request.Form("cmbFrom")
            strStartValue = strStartValue.Substring(0, strStartValue.IndexOf(";. "))

            strEndValue = Request.Form("cmbTo")
            strEndValue = strEndValue.Substring(0, strEndValue.IndexOf(";. "))

            ' Employee and activity ranges compare IDs as strings, so "E10" sorts before "E9".
            Select Case cmbViewBy.SelectedIndex
                Case 0 'employee
                    ' When To is below From the bounds are swapped: From "E20" and To "E05" give
                    ' EmployeeID <= 'E20' AND EmployeeID >= 'E05'.
                    If strEndValue > strStartValue Then
                        dtView.RowFilter = "EmployeeID >='" & strStartValue & "'" & " AND " & "EmployeeID <='" & strEndValue & "'"
                    Else
                        dtView.RowFilter = "EmployeeID <='" & strStartValue & "'" & " AND " & "EmployeeID >='" & strEndValue & "'"
                    End If
                    dtView.Sort = "EmployeeID"
                Case 1 'employee group
                    'Formulate the sql statment to get employee groups details
                    strSQL = "SELECT MAX([EmployeeGroupDetail].[EmployeeID]) "
                    strSQL = strSQL & " FROM EmployeeGroup INNER JOIN EmployeeGroupDetail ON [EmployeeGroup].[EGID]=[EmployeeGroupDetail].[EGID]"
                    ' BETWEEN needs From not above To, so a reversed pair matches no group.
                    ' Grouping by EmployeeID with MAX returns each member ID once even when it
                    ' belongs to several groups in the range.
                    strSQL = strSQL & _
                                                "  WHERE ((([EmployeeGroup].[EGID]) Between '" & _
                                                 strStartValue.Replace("'", "''") & _
                                                 "' And '" & _
                                                 strEndValue.Replace("'", "''") & "'))" & _
                                                "GROUP BY [EmployeeGroupDetail].[EmployeeID];"

                    Dim dtEmpGroups As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 10, CInt(Session("MaximumRecords")), True)
                    Dim empIDs As String = ""
                    ' Each ID is followed by "','", so IDs A and B give "A','B','"; removing the
                    ' last three characters leaves "A','B", which the IN clause wraps as
                    ' ('A','B').
                    For Each drow As DataRow In dtEmpGroups.Rows
                        empIDs += drow(0) & "','"
                    Next
                    If empIDs <> "" Then
                        empIDs = empIDs.Remove(empIDs.Length - 3, 3)
                    End If

                    ' With no members the filter becomes IN (''), which keeps only entries with an
                    ' empty EmployeeID.
                    dtView.RowFilter = "EmployeeID IN ('" & empIDs & "')"
                    dtView.Sort = "EmployeeID"
                Case 2 'activity
                    If strEndValue > strStartValue Then
                        dtView.RowFilter = "ActivityID >='" & strStartValue & "'" & " AND " & "ActivityID <='" & strEndValue & "'"
                    Else
                        dtView.RowFilter = "ActivityID <='" & strStartValue & "'" & " AND " & "ActivityID >='" & strEndValue & "'"
                    End If
                    dtView.Sort = "ActivityID"
                Case 3 'activity group
                    'Formulate the sql statment to get activity groups details
                    strSQL = "SELECT MAX([ActivityGroupDetail].[ActivityID]) "
                    strSQL = strSQL & " FROM ActivityGroup INNER JOIN ActivityGroupDetail ON [ActivityGroup].[AGID]=[ActivityGroupDetail].[AGID]"
                    ' Same range rule as the employee-group query: BETWEEN on AGID, one row per
                    ' member activity.
                    strSQL = strSQL & _
                                                "  WHERE ((([ActivityGroup].[AGID]) BETWEEN '" & _
                                                 strStartValue.Replace("'", "''") & _
                                                 "' AND '" & _
                                                 strEndValue.Replace("'", "''") & "'))" & _
                                                "GROUP BY [ActivityGroupDetail].[ActivityID];"

                    Dim dtActivityGroups As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 10, CInt(Session("MaximumRecords")), True)
                    Dim activityIDs As String = ""
                    For Each drow As DataRow In dtActivityGroups.Rows
                        activityIDs += drow(0) & "','"
                    Next
                    If activityIDs <> "" Then
                        activityIDs = activityIDs.Remove(activityIDs.Length - 3, 3)
                    End If

                    ' Joined the same way as employee IDs; an empty list gives IN ('').
                    dtView.RowFilter = "ActivityID IN ('" & activityIDs & "')"
                    dtView.Sort = "ActivityID"
            End Select

            ' The filter text is kept in Session("WUDRowFilter"); the sort handler builds its own
            ' view without it.
            Session("WUDRowFilter") = dtView.RowFilter

            ' CurrentRows shows edited values and hides deleted rows.
            dtView.RowStateFilter = DataViewRowState.CurrentRows
            gridTE.DataSource = dtView
            gridTE.DataBind()
        Catch ex As Exception
        Finally
            ' The grid has read the rows during DataBind, so the view can be disposed.
            dtView.Dispose()
        End Try
    End Sub

    Private Sub fp_FillProjectInfo()

        lblBillingDateFrom.Text = Session("BR_WUDDateFrom").ToString()
        lblBillingDateTo.Text = Session("BR_WUDDateTo").ToString()

        lblTextProjectID.Text = Session("BR_TEDProjectID").ToString()
        lblTextProjectName.Text = Session("BR_TEDProjectName").ToString()

    End Sub
    ''' <summary>
    ''' Item order fixes the SelectedIndex values 0 to 3 that fp_FloodFromToCombos and
    ''' fp_FilterTEntryGrid switch on: employee, employee group, activity, activity group.
    ''' </summary>
    Private Sub fp_FillViewByCombo()

        cmbViewBy.Items.Clear()

        cmbViewBy.Items.Add(Session("gs_Employee_CusLabels_0").ToString)
        cmbViewBy.Items.Add(Session("gs_Employee_CusLabels_0").ToString & " Group")
        cmbViewBy.Items.Add(Session("Activity_CustomLabel").ToString)
        cmbViewBy.Items.Add(Session("Activity_CustomLabel").ToString & " Group")

    End Sub
    ''' <summary>
    ''' Fills cmbFrom and cmbTo from one query chosen by the view-by index, each row giving a text
    ''' of the form ID + ';. ' + name that fp_FilterTEntryGrid later splits. Employee and activity
    ''' modes list only IDs that have entries for the project and date range; group modes list every
    ''' group.
    ''' </summary>
    Private Sub fp_FloodFromToCombos()

        Dim SQL As String = String.Empty
        Dim datFrom As String = String.Empty
        Dim datTo As String = String.Empty

        ' The session dates go to text and back through CDate, both in the current culture, before
        ' MakeUSDATE formats them for the query.
        datFrom = FormatDateTime(CType(Session("BR_WUDDateFrom"), Date), DateFormat.GeneralDate)
        datTo = FormatDateTime(CType(Session("BR_WUDDateTo"), Date), DateFormat.GeneralDate)

        'Prepare the SQL statement to get the From and To Employees/activities..default (ID <> NULL)
        Select Case cmbViewBy.SelectedIndex
            Case 0 'employee
                ' The "SQL" provider joins strings with + and quotes dates; any other value uses &
                ' and # date delimiters.
                Select Case UCase(Session("gs_DataProvider"))
                    Case Is = "SQL"
                        ' DISTINCT applies to the whole joined text, so each ID and name pair is
                        ' listed once.
                        SQL = "SELECT Distinct(TimeEntry.EmployeeID) + ';. ' + Employee.EmpFName + ' ' + Employee.EmpLName AS ID "
                    Case Else
                        SQL = "SELECT Distinct(TimeEntry.EmployeeID) & ';. ' & Employee.EmpFName & ' ' & Employee.EmpLName AS ID "
                End Select
                ' The comma join with the EmployeeID match at the end of the WHERE acts as an
                ' inner join.
                SQL = SQL & "FROM TimeEntry , Employee "
                SQL = SQL & "WHERE TEBillStatus='L' AND "
                SQL = SQL & "ProjectID='" & _
                            Session("BR_TEDProjectID").ToString.Replace("'", "''") & _
                            "'"
                ' These conditions match the grid query in fp_FloodTimeEntryGrid, so the list
                ' offers only IDs the grid can show.
                SQL = SQL & " AND TEPosted=-1 AND TEBill=-1 AND "
                Select Case UCase(Session("gs_DataProvider"))
                    Case Is = "SQL"
                        SQL = SQL & _
                            "((TimeEntry.TEDate) BETWEEN " & _
                                                             "'" & MakeUSDATE(CDate(datFrom), False) & "'" & _
                                                             " And " & _
                                                             "'" & MakeUSDATE(CDate(datTo), False) & "'" & _
                                                             ") "
                    Case Else
                        SQL = SQL & _
                            "((TimeEntry.TEDate) BETWEEN #" & MakeUSDATE(CDate(datFrom), False) & _
                                                             "# And " & _
                                                             "#" & MakeUSDATE(CDate(datTo), False) & "#" & _
                                                             ") "
                End Select

                SQL = SQL & " AND TimeEntry.EmployeeID = Employee.EmployeeID;"
            Case 1 'employee group
                Select Case UCase(Session("gs_DataProvider"))
                    Case Is = "SQL"
                        ' Group lists are not limited to groups that have entries in the range.
                        SQL = "SELECT EmployeeGroup.EGID  + ';. ' + EmployeeGroup.EGName AS ID From EmployeeGroup;"
                    Case Else
                        SQL = "SELECT EmployeeGroup.EGID  & ';. ' & EmployeeGroup.EGName AS ID From EmployeeGroup;"
                End Select

            Case 2 'activity
                Select Case UCase(Session("gs_DataProvider"))
                    Case Is = "SQL"
                        SQL = "SELECT Distinct(TimeEntry.ActivityID) + ';. ' + Activity.ActivityDescription + ' ' + Activity.ActivityBillable AS ID "
                    Case Else
                        SQL = "SELECT Distinct(TimeEntry.ActivityID) & ';. ' & Activity.ActivityDescription & ' ' & Activity.ActivityBillable AS ID "
                End Select
                SQL = SQL & "FROM TimeEntry , Activity "
                SQL = SQL & "WHERE TEBillStatus='L' AND "
                SQL = SQL & "ProjectID='" & _
                            Session("BR_TEDProjectID").ToString.Replace("'", "''") & _
                            "'"
                SQL = SQL & " AND TEPosted=-1 AND TEBill=-1 AND "
                Select Case CType(Session("gs_DataProvider"), String).ToUpper
                    Case Is = "SQL"
                        SQL = SQL & _
                            "((TimeEntry.TEDate) BETWEEN " & _
                                                             "'" & MakeUSDATE(CDate(datFrom), False) & "'" & _
                                                             " And " & _
                                                             "'" & MakeUSDATE(CDate(datTo), False) & "'" & _
                                                             ") "
                    Case Else
                        SQL = SQL & _
                            "((TimeEntry.TEDate) BETWEEN #" & MakeUSDATE(CDate(datFrom), False) & _
                                                             "# And " & _
                                                             "#" & MakeUSDATE(CDate(datTo), False) & "#" & _
                                                             ") "
                End Select
                SQL = SQL & " AND TimeEntry.ActivityID = Activity.ActivityID;"

            Case 3 'activity group
                Select Case UCase(Session("gs_DataProvider"))
                    Case Is = "SQL"
                        SQL = "SELECT ActivityGroup.AGID + ';. ' + ActivityGroup.AGDesc AS ID FROM ActivityGroup;"
                    Case Else
                        SQL = "SELECT ActivityGroup.AGID & ';. ' & ActivityGroup.AGDesc AS ID FROM ActivityGroup;"
                End Select
        End Select

        ' One table feeds both lists, so From and To offer identical items.
        Dim dt As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SQL, 0, 10, CInt(Session("MaximumRecords")), True)

        cmbFrom.DataSource = dt
        cmbFrom.DataBind()

        cmbTo.DataSource = dt
        cmbTo.DataBind()

        ' Both lists copy their items during DataBind, so the table is no longer needed.
        If Not dt Is Nothing Then
            dt.Dispose()
        End If

    End Sub

    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Call fp_Return()
    End Sub
    ''' <summary>
    ''' Clears this page's billing session keys and redirects to Session("ReturnURL");
    ''' Response.Redirect ends the request, so nothing after it runs.
    ''' </summary>
    Private Sub fp_Return()
        'Cleare the BR_Summary sessions
        Session("BR_TEDProjectID") = Nothing
        Session("BR_WUDTimeEntries") = Nothing
        Session("BR_WUDDateFrom") = Nothing
        Session("BR_WUDDateTo") = Nothing
        Session("BR_TEDProjectName") = Nothing
        Session("BR_SelectedBillNo") = Nothing
        Session("BR_TEDProjectName") = Nothing
        Session("BR_TEDClientID") = Nothing

        MaintainScrollPositionOnPostBack = False
        Response.Redirect(CType(Session("ReturnURL"), String))
    End Sub
    ''' <summary>
    ''' Changing the mode only reloads the from/to lists; the grid keeps its rows until a refresh
    ''' applies the new range.
    ''' </summary>
    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        Call fp_FloodFromToCombos()
    End Sub
    ''' <summary>
    ''' Computes the net service amount over the same entries as the grid. One query sums WUD ×
    ''' hours × rate, a second sums that product times the three tax percentages over 100, and the
    ''' two are added. Example: one entry with WUD 1.1 and 10 hours at 50 gives 550; taxes of 5, 2
    ''' and 0 give 550 × 0.07 = 38.5; the total shown is 588.5. With fillOriginalServAmt False only
    ''' the current amount changes, so the original label keeps its first-load value.
    ''' </summary>
    Private Sub fp_FillCalcServiceAmt(Optional ByVal fillOriginalServAmt As Boolean = True)
        Dim dblServExp As Double
        Dim dblServTax1 As Double
        Dim dblServTax2 As Double
        Dim dblServTax3 As Double
        Dim dblTotTaxAmt As Double
        Dim dblTotBillAmt As Double
        Dim strAmt1 As String = "0"
        Dim strAmt2 As String = "0"
        Dim datFrom As String
        Dim datTo As String
        Dim stSQL As String

        datFrom = FormatDateTime(CType(Session("BR_WUDDateFrom"), Date), DateFormat.GeneralDate)
        datTo = FormatDateTime(CType(Session("BR_WUDDateTo"), Date), DateFormat.GeneralDate)
        
        stSQL = "SELECT SUM((TimeEntry.WUD)*TimeEntry.TEHours*"
        stSQL = stSQL & "TimeEntry.TEBillRate) AS ServiceAmt "
        stSQL = stSQL & "FROM TimeEntry "
        stSQL = stSQL & "WHERE (((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1) AND "
        Select Case CType(Session("gs_DataProvider"), String).ToUpper
            Case Is = "SQL"
                stSQL = stSQL & _
                    "((TimeEntry.TEDate) Between " & _
                     "'" & MakeUSDATE(CDate(datFrom), False) & _
                     "' And '" & MakeUSDATE(CDate(datTo), False) & _
                     "') AND "
            Case Else
                stSQL = stSQL & _
                    "((TimeEntry.TEDate) Between #" & MakeUSDATE(CDate(datFrom), False) & _
                     "# And #" & MakeUSDATE(CDate(datTo), False) & _
                     "#) AND "
        End Select
        stSQL = stSQL & " (TimeEntry.ProjectID = '" & Session("BR_TEDProjectID").ToString().Replace("'", "''") & "') "
        stSQL = stSQL & " AND ((TimeEntry.TEPosted)=-1)); "

        strAmt1 = gf_ExecuteQueryScalar(stSQL, CType(Session("cnGlobal"), OleDbConnection))

        ' An empty result is read as 0 so the Double conversion below succeeds.
        If strAmt1 = "" Then
            strAmt1 = "0"
        End If

        stSQL = "SELECT SUM((TimeEntry.WUD)*TimeEntry.TEHours*TimeEntry.TEBillRate*((((TimeEntry.tetax1)+ "
        stSQL = stSQL & "(TimeEntry.tetax2)+(TimeEntry.tetax3))/100))) AS AmtBillable FROM TimeEntry "
        stSQL = stSQL & "WHERE (((TimeEntry.TEBillStatus)='L') AND ((TimeEntry.TEBill)=-1) AND "
        Select Case CType(Session("gs_DataProvider"), String).ToUpper
            Case Is = "SQL"
                stSQL = stSQL & _
                    "((TimeEntry.TEDate) Between " & _
                     "'" & MakeUSDATE(CDate(datFrom), False) & _
                     "' And '" & MakeUSDATE(CDate(datTo), False) & _
                     "') AND "
            Case Else
                stSQL = stSQL & _
                    "((TimeEntry.TEDate) Between #" & MakeUSDATE(CDate(datFrom), False) & _
                     "# And #" & MakeUSDATE(CDate(datTo), False) & _
                     "#) AND "
        End Select
        stSQL = stSQL & " (TimeEntry.ProjectID = '" & Session("BR_TEDProjectID").ToString().Replace("'", "''") & "') "
        stSQL = stSQL & " AND ((TimeEntry.TEPosted)=-1)); "

        strAmt2 = gf_ExecuteQueryScalar(stSQL, CType(Session("cnGlobal"), OleDbConnection))

        If strAmt2 = "" Then
            strAmt2 = "0"
        End If

        ' The tax and bill variables only copy the two queried figures; the total is service plus
        ' tax.
        dblServExp = CType(strAmt1, Double)
        dblServTax3 = dblServExp
        dblServTax2 = CType(strAmt2, Double)
        dblServTax1 = dblServTax2
        dblTotTaxAmt = dblServExp + dblServTax2
        dblTotBillAmt = dblTotTaxAmt

        If fillOriginalServAmt Then
            ' FormatCurrency rounds to the digit count in Session("No_Decimals").
            lblOrgNetServiceAmt.Text = FormatCurrency(dblTotTaxAmt, CInt(Session("No_Decimals")))
        End If
        lblCurrentNetServiceAmt.Text = FormatCurrency(dblTotBillAmt, CInt(Session("No_Decimals")))

    End Sub
    ''' <summary>
    ''' Loads the entries, binds them through BindGrid and keeps the table in
    ''' Session("BR_WUDTimeEntries") for the sort, filter and update handlers. WUD2 shows the factor
    ''' as a percent change: WUD 1.15 gives 15 and WUD 0.8 gives -20.
    ''' </summary>
    Private Sub fp_FloodTimeEntryGrid()
        Dim sb As New StringBuilder
        Dim dt As New DataTable
        Dim datFrom As String = FormatDateTime(CType(Session("BR_WUDDateFrom"), Date), DateFormat.GeneralDate)
        Dim datTo As String = FormatDateTime(CType(Session("BR_WUDDateTo"), Date), DateFormat.GeneralDate)

        sb.Append("SELECT TEID, TEDate , ProjectID, EmployeeID, ActivityID, TEHours, ")
        sb.Append("TEDescription, TEBillRate, TEBillStatus, TEPosted, LastUpdated, WUD, 100*(WUD-1) as WUD2 ")
        sb.Append("FROM TimeEntry ")
        sb.Append("WHERE TEBillStatus='L' AND ")
        sb.Append("ProjectID='" & Session("BR_TEDProjectID").ToString().Replace("'", "''") & "' ")
        sb.Append("AND TEPosted=-1 AND TEBill=-1 AND ")
        Select Case UCase(Session("gs_DataProvider"))
            Case Is = "SQL"

                sb.Append("((TimeEntry.TEDate) BETWEEN " & _
                          "'" & MakeUSDATE(CDate(datFrom), False) & "' AND " & _
                          "'" & MakeUSDATE(CDate(datTo), False) & "');")
            Case Else
                sb.Append("((TimeEntry.TEDate) BETWEEN #" & MakeUSDATE(CDate(datFrom), False) & _
                          "# AND #" & MakeUSDATE(CDate(datTo), False) & "#);")
        End Select

        ' Fill opens the shared connection itself if it is closed and closes it again afterwards.
        Dim dAdapter As New OleDbDataAdapter(sb.ToString(), CType(Session("cnGlobal"), OleDbConnection))
        dAdapter.Fill(dt)
        Call BindGrid(gridTE, dt)


        '.:: store records in the session for sorting
        Session("BR_WUDTimeEntries") = dt
        dAdapter.Dispose()
        dt.Dispose()
    End Sub
    ''' <summary>
    ''' Sorts the stored entries by the clicked column. Clicking the same column again flips between
    ''' ASC and DESC, and a new column starts at ASC: TEDate gives "TEDate ASC", TEDate again
    ''' "TEDate DESC", then EmployeeID "EmployeeID ASC". The view has no RowFilter, so sorting shows
    ''' all stored entries, not the range from the last refresh.
    ''' </summary>
    Private Sub gridTE_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridTE.SortCommand
        Dim strSortExp As String = String.Empty
        Dim sortView As DataView = Nothing

        Try
            ' On the first sort the session key is Nothing, which VB compares as an empty string,
            ' so the column starts ascending.
            If Session("WUDLastSortField") = e.SortExpression.ToString() Then
                If Session("WUDLastSortOrder") = "ASC" Then
                    strSortExp = e.SortExpression.ToString() + " DESC"
                    Session("WUDLastSortOrder") = "DESC"
                Else
                    strSortExp = e.SortExpression.ToString() + " ASC"
                    Session("WUDLastSortOrder") = "ASC"
                End If
            Else
                strSortExp = e.SortExpression.ToString() + " ASC"
                Session("WUDLastSortOrder") = "ASC"
            End If

            sortView = New DataView(CType(Session("BR_WUDTimeEntries"), DataTable))

            sortView.Sort = strSortExp
            '.:: bind the sorted view
            gridTE.DataSource = sortView
            gridTE.DataBind()

            Session("WUDLastSortField") = e.SortExpression.ToString()
        Catch exp As Exception
        Finally
            sortView.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Both refresh controls apply the from/to range to the stored entries without querying the
    ''' database again.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        Call fp_FilterTEntryGrid()
    End Sub
    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        Call fp_FilterTEntryGrid()
    End Sub
    ''' <summary>
    ''' Wires the header's chkSelectAll checkbox to the client-side selectAll function, passing the
    ''' checkbox's rendered ClientID.
    ''' </summary>
    Private Sub gridTE_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridTE.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                If e.Item.FindControl("chkSelectAll") IsNot Nothing Then
                    CType(e.Item.FindControl("chkSelectAll"), CheckBox).Attributes.Add("onclick", "javascript: selectAll('" & CType(e.Item.FindControl("chkSelectAll"), CheckBox).ClientID & "');")
                End If
        End Select
    End Sub
    Private Sub LinkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkReturn.Click
        Call fp_Return()
    End Sub
    ''' <summary>
    ''' Returns the Checked state of the named checkbox, or False when the item has no such control.
    ''' rowID must be below gridTE.Items.Count or the item lookup throws.
    ''' </summary>
    Private Function ff_GetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String) As Boolean
        Dim ctlID As String

        ' The checkbox is looked up in the grid item at index rowID.
        If rowID + 2 <= 9 Then
            ctlID = "0" & rowID + 2
        Else
            ctlID = (rowID + 2).ToString
        End If
        Dim chkSelect As CheckBox = CType(gridTE.Items(rowID).FindControl(controlName), CheckBox)

        If Not chkSelect Is Nothing Then
            ff_GetTemplateCellValue = chkSelect.Checked
        End If

    End Function
    ''' <summary>
    ''' Saves the new factor first, then recomputes only the current net amount and leaves the
    ''' original amount as loaded.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        Call fp_UpdateWUDField()
        Call fp_FillCalcServiceAmt(False)
    End Sub
    ''' <summary>
    ''' Turns the entered value into a WUD factor, writes it to each ticked grid row in the session
    ''' table, saves those rows and reloads the grid. With a trailing % the factor is 1 + value/100,
    ''' so "15%" gives 1.15. A plain number uses the same formula only when the ticked rows have a
    ''' positive hours × rate total, and otherwise gives 1. Non-numeric text and values below -100
    ''' raise an alert and nothing is saved.
    ''' </summary>
    Private Sub fp_UpdateWUDField()
        Dim fltWUD As Single = 0
        ' A blank box counts as 0, which gives a factor of 1.
        Dim strRateValue As String = CType(IIf(txtWUDPercentage.Text.Trim() = "", "0", txtWUDPercentage.Text.Trim()), String)
        Dim dtTimeEntries As DataTable = CType(Session("BR_WUDTimeEntries"), DataTable)

        Try
            If strRateValue.EndsWith("%") Then
                '.:: update the WUD
                strRateValue = txtWUDPercentage.Text.Substring(0, txtWUDPercentage.Text.Length - 1)
                If Not IsNumeric(strRateValue) Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(WriteUpPage), "Alert Message", "<script language=Javascript> alert('Write-Up / Write Down % is incorrect'); </script>")
                    Return
                End If
                ' -100 is accepted and gives a factor of 0, which zeroes the amount; anything
                ' lower would make it negative.
                If Convert.ToSingle(strRateValue) < -100 Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(WriteUpPage), "Alert Message", "<script language=Javascript> alert('You cannot Write down more than 100%'); </script>")
                    Return
                End If
                fltWUD = 1 + Convert.ToSingle(strRateValue) / 100

            Else
                Dim isValueSet As Boolean
                Dim drows() As DataRow
                If Not IsNumeric(strRateValue) Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(WriteUpPage), "Alert Message", "<script language=Javascript> alert('Write-Up / Write Down Amount is incorrect'); </script>")
                    Return
                End If
                If Convert.ToSingle(strRateValue) < -100 Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(WriteUpPage), "Alert Message", "<script language=Javascript> alert('You cannot Write down more than 100%'); </script>")
                    Return
                End If
                Dim dcmWUDAmount As Decimal = 0

                ' Rows are found in the session table by the TEID in cell 0 of each grid item, so
                ' the grid's sort or filter order does not matter.
                For i As Integer = 0 To gridTE.Items.Count - 1
                    isValueSet = ff_GetTemplateCellValue(i, "chkSelect")
                    If isValueSet Then
                        drows = dtTimeEntries.Select("TEID='" & gridTE.Items(i).Cells(0).Text & "'")
                        ' Example: ticked rows of 2 hours at 100 and 1 hour at 50 total 250, which
                        ' is above 0, so "10" yields 1.1.
                        dcmWUDAmount += Convert.ToDecimal(drows(0)("TEHours")) * Convert.ToDecimal(drows(0)("TEBillRate"))
                    End If
                Next i

                If dcmWUDAmount > 0 Then
                    fltWUD = (1 + (Convert.ToSingle(strRateValue) / 100))
                Else
                    fltWUD = 1
                End If

            End If
        Catch ex As Exception
            ' Any exception while reading the value, such as a TEID missing from the table, ends
            ' the update silently.
            Return
        End Try
        '.:: update the datatable and the Database
        Dim oAdapter As New OleDbDataAdapter("SELECT TEID, WUD FROM TimeEntry;", CType(Session("cnGlobal"), OleDbConnection))
        ' The command builder derives the UPDATE from the TEID/WUD select, which needs TEID to be
        ' a key of TimeEntry. Its WHERE clause compares the loaded values, so a row whose stored
        ' WUD changed since loading fails to update.
        Dim oCmdBuilder As New OleDbCommandBuilder(oAdapter)
        Try
            Dim isValueSet As Boolean
            Dim drows() As DataRow
            ' Every ticked row gets the same factor; unticked rows keep their WUD.
            For i As Integer = 0 To gridTE.Items.Count - 1
                isValueSet = ff_GetTemplateCellValue(i, "chkSelect")
                If isValueSet Then
                    drows = dtTimeEntries.Select("TEID='" & gridTE.Items(i).Cells(0).Text & "'")
                    drows(0).BeginEdit()
                    drows(0)("WUD") = fltWUD
                    drows(0).EndEdit()
                End If
            Next
            ' Update is skipped when no box was ticked. Any error while saving is shown in an
            ' alert, and the reload below then shows what the database holds.
            If Not dtTimeEntries.GetChanges() Is Nothing Then
                ' Fill leaves loaded rows Unchanged, so only rows edited above are Modified and
                ' Update sends one UPDATE for each of them.
                oAdapter.Update(dtTimeEntries)
            End If
        Catch ex As Exception
            ' A concurrency error from the generated UPDATE also lands here.
            Page.ClientScript.RegisterClientScriptBlock(GetType(WriteUpPage), "Alert Message", "<script language=Javascript> alert('Write-Up / Write Down could not be saved'); </script>")
        Finally
            oAdapter.Dispose()
            oCmdBuilder.Dispose()
            ' The session table is disposed here; the reload below replaces it with a fresh one
            ' that has no range filter or sort applied.
            If Not dtTimeEntries Is Nothing Then dtTimeEntries.Dispose()
        End Try

        '.:: rebind the grid
        Call fp_FloodTimeEntryGrid()
    End Sub
    ''' <summary>
    ''' Does the same as cmdUpdate, with the same order of steps.
    ''' </summary>
    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        Call fp_UpdateWUDField()
        Call fp_FillCalcServiceAmt(False)
    End Sub
End Class
