Imports System.Data.OleDb

Public Class LastTen
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Before anything is loaded, the stored Session("ID") must equal the current SessionID. If it
    ''' does not, a plain expiry message is written and Response.End stops the page, so nothing
    ''' below runs. Both grids are filled only on first load; after that they are reloaded only
    ''' through the refresh handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Check is session is valid
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        If Not Page.IsPostBack Then
            fp_RefreshProjects()
            fp_RefreshActivities()
        End If

    End Sub

    ''' <summary>
    ''' Fills gridProjectList with the projects the employee in Session("ItemID") has entries for,
    ''' most recently updated first. Session("ReturnURL") picks the source. The expense log page,
    ''' matched case-insensitively through UCase, reads ExpenseLog joined to Project for the names.
    ''' Any other value reads TimeEntry, which carries its own ProjectName.
    ''' </summary>
    Private Sub fp_RefreshProjects()

        Dim rsTemp As New DataTable
        Dim strSQL As String

        If UCase(Session("ReturnURL")) = "TIMEEXPENSE/EL1.ASPX" Then
            'expense log

            strSQL = "SELECT ExpenseLog.ProjectID, Max(Project.ProjectName) AS ProjectName "
            strSQL += "FROM ExpenseLog, Project "
            ' Single quotes in the employee ID are doubled before the ID is placed inside the
            ' string literal, so O'Neil becomes O''Neil.
            strSQL += "WHERE ((ExpenseLog.ProjectID = Project.ProjectID) AND ((ExpenseLog.EmployeeID)='" & Replace(Convert.ToString(Session("ItemID")), "'", "''") & "'))"
            strSQL += "GROUP BY ExpenseLog.ProjectID "
            ' Grouping by ProjectID lists each project once, ranked by its latest LastUpdated.
            ' Max(ProjectName) only serves to pick one name per group.
            strSQL += "ORDER BY Max(ExpenseLog.LastUpdated) DESC;"

            lblActivity.Text = "Latest Expense List:"

        Else


            strSQL = "SELECT TimeEntry.ProjectID, Max(TimeEntry.ProjectName) AS ProjectName "
            strSQL += "FROM TimeEntry "
            strSQL += "WHERE (((TimeEntry.EmployeeID)='" & Replace(Convert.ToString(Session("ItemID")), "'", "''") & "'))"
            strSQL += "GROUP BY TimeEntry.ProjectID "
            strSQL += "ORDER BY Max(TimeEntry.LastUpdated) DESC;"

            lblActivity.Text = "Latest Activity List:"

        End If

        ' A Nothing result and a table with no rows are handled alike: the grid is hidden rather
        ' than shown empty.
        rsTemp = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 50, 50, False)
        If Not rsTemp Is Nothing Then
            If rsTemp.Rows.Count > 0 Then
                gridProjectList.Visible = True
                gridProjectList.DataSource = rsTemp
                gridProjectList.DataBind()
            Else
                gridProjectList.Visible = False
            End If
        Else
            gridProjectList.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The link and the image button run the same query, so either control refreshes the project
    ''' list.
    ''' </summary>
    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        fp_RefreshProjects()
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        fp_RefreshProjects()
    End Sub

    ''' <summary>
    ''' Builds the activity list the same way as the project list. In expense mode each ExpID
    ''' becomes one row with its description; otherwise TimeEntry rows are grouped by ActivityID.
    ''' Both queries alias the key as ID and the text as Description, so gridActivityList binds to
    ''' the same column names whichever source is used.
    ''' </summary>
    Private Sub fp_RefreshActivities()
        Dim rsTemp As New DataTable
        Dim strSQL As String

        If UCase(Session("ReturnURL")) = "TIMEEXPENSE/EL1.ASPX" Then
            'expense log

            strSQL = "SELECT ExpenseLog.ExpID as ID, Max(ExpenseLog.ELDescription) AS Description "
            strSQL += "FROM ExpenseLog "
            strSQL += "WHERE (((ExpenseLog.EmployeeID)='" & Replace(Convert.ToString(Session("ItemID")), "'", "''") & "'))"
            strSQL += "GROUP BY ExpenseLog.ExpID "
            strSQL += "ORDER BY Max(ExpenseLog.LastUpdated) DESC;"

        Else

            strSQL = "SELECT TimeEntry.ActivityID as ID, Max(TimeEntry.TEDescription) AS Description "
            strSQL += "FROM TimeEntry "
            strSQL += "WHERE (((TimeEntry.EmployeeID)='" & Replace(Convert.ToString(Session("ItemID")), "'", "''") & "'))"
            strSQL += "GROUP BY TimeEntry.ActivityID "
            strSQL += "ORDER BY Max(TimeEntry.LastUpdated) DESC;"

        End If

        ' This uses the same session connection and the same empty-or-Nothing rule as the project
        ' list, hiding gridActivityList when no rows come back.
        rsTemp = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 50, 50, False)
        If Not rsTemp Is Nothing Then
            If rsTemp.Rows.Count > 0 Then
                gridActivityList.Visible = True
                gridActivityList.DataSource = rsTemp
                gridActivityList.DataBind()
            Else
                gridActivityList.Visible = False
            End If
        Else
            gridActivityList.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' lnkRefresh2 and cmdRefresh2 reload only the activity grid and leave the project grid as it
    ''' was.
    ''' </summary>
    Private Sub lnkRefresh2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh2.Click
        fp_RefreshActivities()
    End Sub

    Private Sub cmdRefresh2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh2.Click
        fp_RefreshActivities()
    End Sub


End Class
