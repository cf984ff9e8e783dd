' Lists a project's posted expense log entries whose ELBilled status is 'L', lets the user tick
' per-row checkboxes to change that status, and writes the result back to the ExpenseLog table.
' Page_Load first checks the session and permission, then on the first request loads the rows into
' the grid and keeps the DataTable in Session("ExpenseDetails"). Sorting and saving both reuse
' that stored table instead of querying again. The project comes from Session("BR_TEDProjectID"),
' and returning clears the related session keys before redirecting to Session("ReturnURL").
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.web.mail
Imports System.Text
Imports System.Web.UI.WebControls

Partial Class ExpDetails
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region "Local Variables declarations"
    
#End Region

#Region "Page Events"
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Response.End stops the request here, so neither the permission check nor the grid
            ' loading runs.
            Response.End()
        End If

        If Session("ViewExpDetails_BR") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page" & _
            "<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' The grid and the session table are built only on the first request; postbacks work from
        ' the grid's view state and Session("ExpenseDetails").
        If Not Page.IsPostBack Then
            fp_PopulateGrid()
            ' Runs after fp_PopulateGrid because it rebinds the grid so that the new header texts
            ' show.
            fp_SetCustomLabels()
            cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
            cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
            cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
            cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
        End If

    End Sub
#End Region

#Region "User Defined Procedures"

    Private Sub fp_SetCustomLabels()
        ' Columns 4 to 6 show the project, employee and expense IDs, so their headers take the
        ' user's custom labels, e.g. a label "Job" gives "Job ID".
        gridED.Columns(4).HeaderText = Session("gs_Project_CusLabels_0").ToString & " ID"
        gridED.Columns(5).HeaderText = Session("gs_Employee_CusLabels_0").ToString & " ID"
        gridED.Columns(6).HeaderText = Session("EC_CustomLabel").ToString & " ID"
        gridED.DataBind()
        Label1.Text = Session("EC_CustomLabel").ToString & " Details"
    End Sub
    Private Sub fp_PopulateGrid()
        Dim sSQL As New StringBuilder
        Dim oda As OleDb.OleDbDataAdapter = Nothing
        Dim dt As New DataTable
        Try
            ' Selects only rows still marked 'L' in ELBilled and posted (ELPosted = -1) for one
            ' project, oldest date first.
            sSQL.Append("SELECT ELID, ELDate, ProjectID, EmployeeID, ExpID, ELDescription, ELUnits, ")
            sSQL.Append("ELCost, ELMarkup, ELTaxFlag, ELChgAmt, ElPosted, ELBillable, ")
            sSQL.Append("ELBilled, ELTax1, ELTax2, ELTax3 ")
            sSQL.Append("FROM ExpenseLog ")
            sSQL.Append("WHERE (((ELBilled)='L') AND ")
            sSQL.Append("((ProjectID)= ?) ")
            sSQL.Append("AND ((ELPosted)=-1)) ")
            sSQL.Append(" ORDER BY ELDate;")

            oda = New OleDb.OleDbDataAdapter(sSQL.ToString(), CType(Session("cnGlobal"), OleDb.OleDbConnection))
            ' OleDb binds '?' placeholders by position, so this single parameter fills the
            ' ProjectID slot and its name is only a label.
            oda.SelectCommand.Parameters.AddWithValue("ProjectID", Session("BR_TEDProjectID").ToString)
            oda.Fill(dt)

            mdlGProc.BindGrid(gridED, dt)
            ' Kept in session so that sorting and saving can use the same rows without another
            ' query.
            Session("ExpenseDetails") = dt
        Catch ex As Exception
            Throw
        Finally
            sSQL = Nothing : oda.Dispose() : dt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the project-specific keys so the next visit starts fresh; Response.Redirect then ends
    ''' this request.
    ''' </summary>
    Private Sub fp_Return()
        Session("BR_TEDProjectID") = Nothing
        Session("ExpenseDetails") = Nothing
        Session("BR_SelectedBillNo") = Nothing
        Session("BR_TEDProjectName") = Nothing
        Session("BR_TEDClientID") = Nothing
        MaintainScrollPositionOnPostBack = False
        Response.Redirect(CType(Session("ReturnURL"), String))
    End Sub
    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        fp_Return()
    End Sub

    Private Sub fp_UpdateExpenseEntries()
        Dim dt As DataTable = CType(Session("ExpenseDetails"), DataTable)
        Dim sSQL As New StringBuilder
        Dim oda As OleDb.OleDbDataAdapter = Nothing
        Dim odb As OleDb.OleDbCommandBuilder = Nothing

        Try
            sSQL.Append("SELECT ELID, ELDate, ProjectID, EmployeeID, ExpID, ELDescription, ELUnits, ")
            sSQL.Append("ELCost, ELMarkup, ELTaxFlag, ELChgAmt, ElPosted, ELBillable, ")
            sSQL.Append("ELBilled, ELTax1, ELTax2, ELTax3 ")
            ' The command builder generates the UPDATE from this SELECT, which is why it lists the
            ' same columns as the grid query, including the ELID key the builder needs to locate
            ' rows.
            sSQL.Append("FROM ExpenseLog;")

            oda = New OleDb.OleDbDataAdapter(sSQL.ToString(), CType(Session("cnGlobal"), OleDb.OleDbConnection))
            odb = New OleDb.OleDbCommandBuilder(oda)

            ' Each grid item is matched to its session row through the ELID shown in cell 0; dr(0)
            ' assumes that exact ELID is present in the stored table.
            For iRowCtr As Integer = 0 To gridED.Items.Count - 1
                Dim sELID As String = gridED.Items(iRowCtr).Cells(0).Text
                Dim dr() As DataRow = dt.Select("ELID='" & sELID & "'")
                Dim blnIncludeCB As Boolean = ff_GetTemplateCellValue(iRowCtr, "chkExclude")
                Dim blnMarkBilledCB As Boolean = ff_GetTemplateCellValue(iRowCtr, "chkMarkBilled")

                dr(0).BeginEdit()
                ' The exclude box takes precedence: if both boxes are ticked the row becomes 'N',
                ' only the mark-billed box gives 'P', and neither box leaves 'L'.
                If blnIncludeCB = True Then
                    dr(0).Item("ELBilled") = "N"
                ElseIf blnMarkBilledCB = True Then
                    dr(0).Item("ELBilled") = "P"
                Else
                    dr(0).Item("ELBilled") = "L"
                End If
                dr(0).EndEdit()
            Next
            ' Sends the edited rows to ExpenseLog using the UPDATE commands built from the SELECT
            ' above.
            oda.Update(dt)

            Session("ExpenseDetails") = dt
            Session("BR_ENTRIES_UPDATED") = "ENTRYDETAILS_UPDATED"
        Catch ex As Exception
            Throw

        Finally
            If Not dt Is Nothing Then dt.Dispose()
            oda.Dispose() : odb.Dispose()
            sSQL = Nothing
        End Try
    End Sub
    Private Function ff_GetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String)
        Dim controlIDpostfix As String
        If rowID + 2 <= 9 Then
            controlIDpostfix = "0" & CType(rowID + 2, String)
        Else
            controlIDpostfix = CType(rowID + 2, String)
        End If
        ' Looks the checkbox up by its server ID inside the given grid item and returns False if
        ' it is not found.
        Dim cb As CheckBox = CType(gridED.Items(rowID).FindControl(controlName), CheckBox)
        Dim returnValue As Boolean

        If Not cb Is Nothing Then
            returnValue = cb.Checked
        End If
        Return returnValue
    End Function
#End Region


    ''' <summary>
    ''' Header and footer items are skipped; each data row gets client onclick handlers that receive
    ''' the checkbox's ClientID and the grid ID 'gridED'.
    ''' </summary>
    Private Sub gridED_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles gridED.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.EditItem, ListItemType.Item
                If Not e.Item.FindControl("chkExclude") Is Nothing Then
                    CType(e.Item.FindControl("chkExclude"), CheckBox).Attributes.Add("onclick", "javascript: toggleExcludeCheckBox('" & CType(e.Item.FindControl("chkExclude"), CheckBox).ClientID & "','gridED');")

                    ' Assumes that a row containing chkExclude also contains chkMarkBilled.
                    CType(e.Item.FindControl("chkMarkBilled"), CheckBox).Attributes.Add("onclick", "javascript: toggleBillCheckBox('" & CType(e.Item.FindControl("chkMarkBilled"), CheckBox).ClientID & "','gridED');")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The image button and lnkSave both run the same save routine.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_UpdateExpenseEntries()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_UpdateExpenseEntries()
    End Sub

    Private Sub gridED_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
                                                                                                    Handles gridED.SortCommand

        Dim mDataView As DataView = Nothing

        Try
            Dim strSortExpression As String
            ' Clicking the same column again flips the order, and a new column starts ascending,
            ' e.g. ELDate then ELDate gives "ELDate ASC" and then "ELDate DESC".
            If Session("EDLastSortField") = e.SortExpression.ToString Then
                If Session("EDLastSortOrder") = "ASC" Then
                    strSortExpression = e.SortExpression.ToString & " DESC"
                    Session("EDLastSortOrder") = "DESC"
                Else
                    strSortExpression = e.SortExpression.ToString & " ASC"
                    Session("EDLastSortOrder") = "ASC"
                End If
            Else
                strSortExpression = e.SortExpression.ToString & " ASC"
                Session("EDLastSortOrder") = "ASC"
            End If

            ' Sorts the stored session table through a view instead of running the query again.
            mDataView = New DataView(CType(Session("ExpenseDetails"), DataTable))
            mDataView.Sort = strSortExpression
            gridED.DataSource = mDataView
            gridED.DataBind()

            ' Recorded only after a successful bind, so that the next click on this column
            ' reverses the order.
            Session("EDLastSortField") = e.SortExpression.ToString
        Catch ex As Exception

        Finally
            mDataView.Dispose()
        End Try


    End Sub

    
    ''' <summary>
    ''' The link version of cmdReturn, doing the same cleanup and redirect.
    ''' </summary>
    Private Sub lnkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkReturn.Click
        fp_Return()
    End Sub
End Class
