' Shows the time entries of one project that match status 'L' with TEPosted -1, and lets the user
' change each entry's billing status and billable flag. The entries are loaded once on first load
' and kept in Session("TimeDetails"). Sorting rebinds the grid from that stored table, and saving
' reads the grid's checkboxes back into the same table. The changes are then written to TimeEntry
' through a command-builder adapter. Both return controls clear the page's session keys and
' redirect to Session("ReturnURL").
Imports System.Web.UI.WebControls

Public Class TEDetails
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' This permission flag is checked only after the session check, and it likewise ends the
        ' response when it is False.
        If Session("ViewTD_BR") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        ' The grid is filled and labelled only on the first request. On postbacks it keeps its
        ' rendered rows, which the save routine reads back.
        If Not Page.IsPostBack Then
            fp_PopulateGrid()
            fp_SetCustomLabels()
            Me.cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
            Me.cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
            Me.cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
            Me.cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
        End If
    End Sub

    Private Sub fp_SetCustomLabels()
        ' Columns 4, 5 and 6 are addressed by position, so reordering the grid's columns would put
        ' these custom labels on the wrong headers.
        gridTD.Columns(4).HeaderText = Session("gs_Project_CusLabels_0").ToString() + " ID"
        gridTD.Columns(5).HeaderText = Session("gs_Employee_CusLabels_0").ToString() + " ID"
        gridTD.Columns(6).HeaderText = Session("Activity_CustomLabel").ToString() + " ID"
        gridTD.DataBind()
        Label2.Text = Session("TECustomLabel").ToString() + " Details"
    End Sub

    Private Sub fp_PopulateGrid()
        Dim strSql As New System.Text.StringBuilder
        Dim Table1 As New DataTable
        Dim Adapt1 As System.Data.OleDb.OleDbDataAdapter
        Try
            strSql.Append("SELECT TEID, TEDate, TEMemo, ProjectID, EmployeeID, ActivityID, TEHours, TEDescription, ")
            strSql.Append("ProjectName, TECostRate, TEBillRate, TEOT, TEXtraWork, TEBill, TEBillStatus, TEPosted, ")
            strSql.Append("TETax1, TETax2, TETax3, TEMemoExists, WUD ")
            ' TEAmount is bill rate × hours × WUD, plus the same product times the sum of the
            ' three tax percentages over 100. For example, rate 100, hours 2, WUD 1 and taxes 5, 3
            ' and 2 give 200 + 200 × 0.10 = 220.
            strSql.Append(",((TEBillRate*TEHours*WUD )+")
            strSql.Append("(TimeEntry.WUD*TimeEntry.TEHours*TimeEntry.TEBillRate*((((TimeEntry.tetax1)+ ")
            strSql.Append("(TimeEntry.tetax2)+(TimeEntry.tetax3))/100))) ) AS TEAmount ")
            strSql.Append("FROM TimeEntry ")
            strSql.Append("WHERE TEBillStatus='L' AND ")
            strSql.Append("ProjectID=?")
            strSql.Append(" AND TEPosted=-1;")
            Adapt1 = New System.Data.OleDb.OleDbDataAdapter(strSql.ToString, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            ' OleDb parameters are matched by position, so the "?" name does not matter; the
            ' single value fills the ProjectID placeholder.
            Adapt1.SelectCommand.Parameters.AddWithValue("?", Session("BR_TEDProjectID").ToString())
            Adapt1.Fill(Table1)
            mdlGProc.BindGrid(gridTD, Table1)
            ' The filled table is shared through the session with the sort handler and the save
            ' routine.
            Session("TimeDetails") = Table1
        Catch ex As Exception
            Throw
        Finally
            Table1.Dispose()
        End Try
    End Sub

    Private Sub cmdReturn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        fp_Return()
    End Sub

    Private Sub LinkReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkReturn.Click
        fp_Return()
    End Sub

    Private Sub fp_Return()
        ' These keys are cleared before redirecting, so a later visit starts without the previous
        ' project or selection.
        Session("BR_TEDProjectID") = Nothing
        Session("TimeDetails") = Nothing
        Session("BR_SelectedBillNo") = Nothing
        Session("BR_TEDProjectName") = Nothing
        Session("BR_TEDClientID") = Nothing
        Me.MaintainScrollPositionOnPostBack = False
        Response.Redirect(Session("ReturnURL"))
    End Sub

    Private Sub gridTD_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridTD.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                ' chkMarkBilled is looked up only when chkExclude exists in the row. Each checkbox
                ' gets its own client ID plus the grid name passed to the client-side toggle
                ' functions.
                If Not e.Item.FindControl("chkExclude") Is Nothing Then
                    CType(e.Item.FindControl("chkExclude"), CheckBox).Attributes.Add("onclick", "javascript: toggleExcludeCheckBox('" + CType(e.Item.FindControl("chkExclude"), CheckBox).ClientID + "','gridTD');")
                    CType(e.Item.FindControl("chkMarkBilled"), CheckBox).Attributes.Add("onclick", "javascript: toggleBillCheckBox('" + CType(e.Item.FindControl("chkMarkBilled"), CheckBox).ClientID + "','gridTD');")
                End If
        End Select
    End Sub

    Private Sub fp_UpdateTimeEntries()
        Dim TimeTable As DataTable
        Dim strSql As New System.Text.StringBuilder
        Dim Adapt1 As System.Data.OleDb.OleDbDataAdapter
        Dim cb1 As System.Data.OleDb.OleDbCommandBuilder
        Dim i As Integer
        Dim strTEID As String
        Dim rowEntries() As DataRow
        Dim lngRowIDExcluded As Boolean
        Dim blnMarkBilled As Boolean
        Dim blnBillable As Boolean
        ' Rows are taken from the session table, not reloaded, so each grid row must have a
        ' matching TEID in it.
        TimeTable = Session("TimeDetails")
        Try
            strSql.Append("SELECT TEID, TEBillStatus, TEBill ")
            strSql.Append("FROM TimeEntry ")
            Adapt1 = New System.Data.OleDb.OleDbDataAdapter(strSql.ToString, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            ' The command builder derives the UPDATE statement from this SELECT of TEID,
            ' TEBillStatus and TEBill, which Adapt1.Update then uses.
            cb1 = New System.Data.OleDb.OleDbCommandBuilder(Adapt1)
            For i = 0 To gridTD.Items.Count - 1
                strTEID = CType(gridTD.Items(i).Cells(0).Text, String)
                ' Cell 0 holds the TEID, and the first row matching it is the one edited.
                rowEntries = TimeTable.Select("TEID='" + strTEID + "'")
                lngRowIDExcluded = CBool(ff_GetTemplateCellValue(CInt(i), "chkExclude"))
                blnMarkBilled = CBool(ff_GetTemplateCellValue(CInt(i), "chkMarkBilled"))
                blnBillable = CBool(ff_GetTemplateCellValue(CInt(i), "chkBillable"))
                rowEntries(0).BeginEdit()
                ' Exclude takes precedence over mark-billed. If both are checked, the status
                ' becomes 'N', and if neither is checked it becomes 'L'.
                If lngRowIDExcluded = True Then
                    rowEntries(0).Item("TEBillStatus") = "N"
                ElseIf blnMarkBilled = True Then
                    rowEntries(0).Item("TEBillStatus") = "P"
                Else
                    rowEntries(0).Item("TEBillStatus") = "L"
                End If
                ' The billable checkbox maps to -1 when checked and to 0 when not.
                If blnBillable = True Then
                    rowEntries(0).Item("TEBill") = -1
                Else
                    rowEntries(0).Item("TEBill") = 0
                End If
                rowEntries(0).EndEdit()
            Next i
            ' The table is written back to TimeEntry in a single call after every grid row has
            ' been applied.
            Adapt1.Update(TimeTable)
            Session("TimeDetails") = TimeTable
            Session("BR_ENTRIES_UPDATED") = "ENTRYDETAILS_UPDATED"
        Catch ex As Exception
            Throw
        Finally
            If Not TimeTable Is Nothing Then TimeTable.Dispose()
            Adapt1.Dispose()
            cb1.Dispose()
            strSql = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads a checkbox from grid row rowID. If no such control is found it returns False.
    ''' </summary>
    Private Function ff_GetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String)
        Dim strCtlLineID As String
        Dim chkExclude As CheckBox
        Dim blReturn As Boolean
        If rowID <= 9 Then
            strCtlLineID = "0" + CType(rowID + 2, String)
        Else
            strCtlLineID = CType(rowID + 2, String)
        End If
        ' The control is looked up by its ID within the given row. When it is not found, blReturn
        ' keeps its default of False.
        chkExclude = CType(gridTD.Items(rowID).FindControl(controlName), CheckBox)
        If Not chkExclude Is Nothing Then
            blReturn = chkExclude.Checked
        End If
        Return blReturn
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_UpdateTimeEntries()
    End Sub

    Private Sub gridTD_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridTD.SortCommand
        Dim dvSort As DataView = Nothing
        Try
            Dim strSort As String
            ' Clicking the same column again flips between ASC and DESC, while a different column
            ' always starts at ASC. For example, TEDate, TEDate, ProjectID gives TEDate ASC, then
            ' TEDate DESC, then ProjectID ASC.
            If Session("TDLastSortField") = CType(e.SortExpression.ToString(), String) Then
                If Session("TDLastSortOrder") = "ASC" Then
                    strSort = CType(e.SortExpression.ToString(), String) + " DESC"
                    Session("TDLastSortOrder") = "DESC"
                Else
                    strSort = CType(e.SortExpression.ToString(), String) + " ASC"
                    Session("TDLastSortOrder") = "ASC"
                End If
            Else
                strSort = CType(e.SortExpression.ToString(), String) + " ASC"
                Session("TDLastSortOrder") = "ASC"
            End If
            ' The view sorts the session-held table, so sorting needs no new query.
            dvSort = New DataView(Session("TimeDetails"))
            dvSort.Sort = strSort
            gridTD.DataSource = dvSort
            gridTD.DataBind()
            ' The field is stored only after a successful bind, and the next click compares
            ' against it.
            Session("TDLastSortField") = CType(e.SortExpression.ToString(), String)
        Catch ex As Exception

        Finally
            dvSort.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The link and the image button run the same save routine.
    ''' </summary>
    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_UpdateTimeEntries()
    End Sub
End Class
