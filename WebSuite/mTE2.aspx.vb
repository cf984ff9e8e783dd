' Records one time entry for the signed-in user, dated today. On first load it fills the project
' and activity drop-downs, where each item's text and value are both "ID | name". On Save it takes
' the ID part of each selected value, looks up the employee, project and activity rows, and passes
' them with the form fields to a TimeEntry object that inserts the entry. Both steps use the
' connection held in session state, and Cancel goes back to mTimeEntry.aspx.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Partial Public Class mTE2
    Inherits System.Web.UI.Page
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strSQL As String
        Dim cnGlobal As OleDbConnection
        Dim dt As DataTable
        ' The lists are filled once; a postback keeps the chosen items for Save.
        If IsPostBack Then Exit Sub

        ' fill project
        strSQL = "SELECT ProjectID + ' | ' + ProjectName AS ID FROM Project WHERE ProjectStatus='Active';"
        cnGlobal = (Session("cnGlobal"))
        dt = gf_GetDataTable(cnGlobal, strSQL, 1, 5000, 5000, True)
        ' When no table comes back, the list is left unbound.
        If Not dt Is Nothing Then
            ddProjID.DataSource = dt
            ddProjID.DataTextField = "ID"
            ddProjID.DataValueField = "ID"
            ddProjID.DataBind()
        End If

        ' fill activity
        strSQL = "SELECT ActivityID + ' | ' + ActivityDescription AS ID FROM Activity WHERE IsInActive is NULL or IsInActive=0;"
        cnGlobal = (Session("cnGlobal"))
        dt = gf_GetDataTable(cnGlobal, strSQL, 1, 5000, 5000, True)
        If Not dt Is Nothing Then
            ddActID.DataSource = dt
            ddActID.DataTextField = "ID"
            ddActID.DataValueField = "ID"
            ddActID.DataBind()
        End If

    End Sub

    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If txtHours.Text.Trim = "" Then
            ' An empty or blank hours field stops the save before any lookup.
            Page.ClientScript.RegisterClientScriptBlock(GetType(mTE2), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Exit Sub
        End If
        ' The employee row is found by the session's user ID, and an empty result stops the save
        ' before any insert.
        Dim dtEmployee As DataTable = gf_GetRow(Session("cnGlobal"), "Employee", "EmployeeID", Session("gs_UserID"))
        If dtEmployee.Rows.Count = 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(mTE2), "Alert Message", "<script language=Javascript> alert('The signed-in user has no employee record.'); </script>")
            Exit Sub
        End If

        ' Written as SimpleTE writes an entry: TimeEntry applies the rates, overtime and comp time rules.
        Dim objTimeEntry As GALNOREX_TimeEntry.TimeEntry
        ' A provider of "JET", in any letter case, selects the Access database type, and any other
        ' value selects SQL.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        objTimeEntry.EmployeeTable = dtEmployee
        ' The ID is whatever precedes the first " | ", so "P100 | Bridge" gives "P100".
        objTimeEntry.ProjectTable = gf_GetRow(Session("cnGlobal"), "Project", "ProjectID", Split(ddProjID.SelectedValue, " | ")(0))
        objTimeEntry.ActivityTable = gf_GetRow(Session("cnGlobal"), "Activity", "ActivityID", Split(ddActID.SelectedValue, " | ")(0))
        objTimeEntry.Description = txtDesc.Text
        objTimeEntry.Memo = txtMemo.Text
        ' In VB, CInt(True) is -1, so a checked box stores -1 and an unchecked one stores 0.
        objTimeEntry.Billable = CInt(chkBillable.Checked)
        objTimeEntry.IsOverTime = chkOT.Checked
        objTimeEntry.IsApproved = CInt(chkApprove.Checked)
        objTimeEntry.ApprovedBy = UCase(Session("gs_UserID"))
        objTimeEntry.aHours = gf_ConvertUSNumToGlobalDecimal(txtHours.Text)
        ' Entered hours and time-entry hours start out equal.
        objTimeEntry.TEHours = objTimeEntry.aHours
        ' The setting's text, "0.25" when it is absent, goes through the same US-number conversion
        ' as the hours.
        objTimeEntry.MinimumTimeIncrement = CDbl(gf_ConvertUSNumToGlobalDecimal(gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TIMEINCR", "0.25", False, "")))
        objTimeEntry.TEDate = Today

        objTimeEntry.InsertTimeEntry()
        ' The alert shows whatever message the insert left, whether it succeeded or failed.
        Page.ClientScript.RegisterClientScriptBlock(GetType(mTE2), "Alert Message", "<script language=Javascript> alert('" & objTimeEntry.ReturnMessage & "'); </script>")
    End Sub

    Protected Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Passing True ends the current response once the redirect is issued.
        Response.Redirect("mTimeEntry.aspx", True)
    End Sub
End Class
