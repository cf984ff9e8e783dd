Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' The timer that the navigator's timer button and the Timer tab open in a window of its own: the user
''' picks employee, project and activity, starts the timer and stops it, and the elapsed time is saved as
''' a time entry through GALNOREX_TimeEntry.TimeEntry. While the window is open IS_FRMTIMER_LOADED is True
''' (the callers' multiple-timer check and the timecards' Close read it); Close clears it.
''' </summary>
Public Class WbfrmTimer
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents cmbEmployee As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbProject As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbActivity As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Holds the start time as DateTime ticks between the Start and Stop postbacks; Stop turns it
    ''' back into a Date and then empties it.
    ''' </summary>
    Protected WithEvents hdnStartTime As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lblStatus As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdStart As Global.System.Web.UI.WebControls.Button
    Protected WithEvents cmdStop As Global.System.Web.UI.WebControls.Button
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.Button

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the session's stored ID no longer matches the current session, an expiry message is
        ' written and Response.End stops the request before the flag is set or any list is filled.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Set on every request, postbacks included, so the flag stays True while the window is in
        ' use; only Close removes it.
        Session("IS_FRMTIMER_LOADED") = True
        ' The lists are filled only on first load; on postbacks they and their selections come
        ' back from view state.
        If IsPostBack Then Exit Sub

        fp_Fill(cmbEmployee, "SELECT EmployeeID AS ID, EmployeeID + ' | ' + EmpFName + ' ' + EmpLName AS Name FROM Employee ORDER BY EmployeeID;")
        fp_Fill(cmbProject, "SELECT ProjectID AS ID, ProjectID + ' | ' + ProjectName AS Name FROM Project WHERE ProjectStatus='Active' ORDER BY ProjectID;")
        fp_Fill(cmbActivity, "SELECT ActivityID AS ID, ActivityID + ' | ' + ActivityDescription AS Name FROM Activity WHERE IsInActive is NULL or IsInActive=0 ORDER BY ActivityID;")
        ' The logged-in user is preselected only when present, because setting SelectedValue to a
        ' value not in the list throws.
        If cmbEmployee.Items.FindByValue(Session("gs_UserID")) IsNot Nothing Then cmbEmployee.SelectedValue = Session("gs_UserID")
        cmdStop.Enabled = False
    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        hdnStartTime.Value = Now.Ticks
        lblStatus.Text = "Timer started at " & Now.ToLongTimeString
        cmdStart.Enabled = False
        cmdStop.Enabled = True
    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        ' Rebuilds the start moment from the ticks saved by Start.
        Dim dtStart As Date = New Date(CLng(hdnStartTime.Value))
        Dim dtStop As Date = Now

        Dim objTimeEntry As GALNOREX_TimeEntry.TimeEntry
        ' A provider of "JET", in any letter case, selects the Access type; any other provider
        ' selects SQL.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        objTimeEntry.EmployeeTable = gf_GetRow(Session("cnGlobal"), "Employee", "EmployeeID", cmbEmployee.SelectedValue)
        objTimeEntry.ProjectTable = gf_GetRow(Session("cnGlobal"), "Project", "ProjectID", cmbProject.SelectedValue)
        objTimeEntry.ActivityTable = gf_GetRow(Session("cnGlobal"), "Activity", "ActivityID", cmbActivity.SelectedValue)
        ' Billable is taken from the first row of the looked-up activity.
        objTimeEntry.Billable = CInt(objTimeEntry.ActivityTable.Rows(0).Item("ActivityBillable"))
        objTimeEntry.StartTime = dtStart
        objTimeEntry.StopTime = dtStop
        ' Elapsed time in fractional hours: started 9:00:00 and stopped 10:30:00 gives 1.5, and
        ' TEHours starts equal to it.
        objTimeEntry.aHours = dtStop.Subtract(dtStart).TotalHours
        objTimeEntry.TEHours = objTimeEntry.aHours
        ' The FRMTIMECARD_TIMEINCR setting, defaulting to "0.25", is converted from US number
        ' format to the global decimal format before CDbl parses it.
        objTimeEntry.MinimumTimeIncrement = CDbl(gf_ConvertUSNumToGlobalDecimal(gf_GetSettings(Session("cnGlobal"), "FRMTIMECARD_TIMEINCR", "0.25", False, "")))
        ' The entry is dated by the start day, so a timer running past midnight is dated the day
        ' it began.
        objTimeEntry.TEDate = dtStart.Date
        objTimeEntry.InsertTimeEntry()

        ' The result message is shown, and the buttons are reset so another timing can start.
        lblStatus.Text = objTimeEntry.ReturnMessage
        hdnStartTime.Value = ""
        cmdStart.Enabled = True
        cmdStop.Enabled = False
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' The flag is removed before the window closes, so a later timer can open.
        Session.Remove("IS_FRMTIMER_LOADED")
        Page.ClientScript.RegisterClientScriptBlock(GetType(WbfrmTimer), "Close", "<script language=Javascript> window.close(); </script>")
    End Sub

    Private Sub fp_Fill(ByVal ddList As System.Web.UI.WebControls.DropDownList, ByVal strSQL As String)
        ' Each query aliases its columns as ID and Name to match the value and text fields bound
        ' here.
        ddList.DataSource = gf_GetDataTable(Session("cnGlobal"), strSQL, 0, 5000, 5000, True)
        ddList.DataTextField = "Name"
        ddList.DataValueField = "ID"
        ddList.DataBind()
    End Sub
End Class
