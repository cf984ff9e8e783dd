' Code-behind for a global settings page that saves settings, fills activity dropdowns and
' switches auto-approval on or off for time entries and expense logs. Every query uses the OleDb
' connection kept in session state. The activity list is read once and bound to four dropdowns.
' Each auto-approve handler first writes the flag to every project and, only when it is being
' switched on, marks all unposted records as posted.
Imports System.Web.UI
Imports WebSuite.mdlGProc
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportAppServer
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.ReportAppServer.ClientDoc
Imports CrystalDecisions.ReportAppServer.DataDefModel

Partial Public Class GlobalSettings
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves first and then registers a script that closes the browser window once the postback
    ''' response loads.
    ''' </summary>
    Protected Sub lnkSave_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles lnkSave.Click

        fp_SaveSettings()

        Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), _
        "Alert Message", "<script language=Javascript> window.close(); </script>")


    End Sub
    Public Sub fp_populateActivity()
        'Activity
        Dim sSQLstring As String
        Dim xcbn As OleDb.OleDbConnection
        Dim xDataTable As DataTable

        Try
            ' The concatenation syntax depends on the provider. For SQL, "+" with coalesce gives
            ' "VAC || Vacation" for ActivityID "VAC" and description "Vacation", and "VAC || "
            ' when the description is null. Other providers use "&" and have no coalesce.
            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    sSQLstring = "SELECT ActivityID, ActivityID + ' || ' + coalesce(ActivityDescription,'')  as ID"
                Case Else
                    sSQLstring = "SELECT ActivityID, ActivityID & "" || "" & ActivityDescription  as ID"
            End Select
            sSQLstring = sSQLstring & " FROM Activity WHERE IsInActive = 0 ORDER BY ActivityID; "

            xcbn = Session("CnGlobal")
            xDataTable = gf_GetDataTable(xcbn, sSQLstring, 1, 100, Session("MaximumRecords"), True)

            Me.ddVacationTime.DataValueField = "ActivityID"
            Me.ddVacationTime.DataTextField = "ID"
            Me.ddSickTime.DataValueField = "ActivityID"
            Me.ddSickTime.DataTextField = "ID"
            Me.ddHolidayTime.DataValueField = "ActivityID"
            Me.ddHolidayTime.DataTextField = "ID"
            Me.ddCompTime.DataValueField = "ActivityID"
            Me.ddCompTime.DataTextField = "ID"
            ' One table feeds all four dropdowns, so each lists the same active activities, shows
            ' the combined text and posts back the ActivityID.
            Me.ddVacationTime.DataSource = xDataTable
            Me.ddVacationTime.DataBind()
            Me.ddSickTime.DataSource = xDataTable
            Me.ddSickTime.DataBind()
            Me.ddHolidayTime.DataSource = xDataTable
            Me.ddHolidayTime.DataBind()
            Me.ddCompTime.DataSource = xDataTable
            Me.ddCompTime.DataBind()

        Catch ex As Exception
            ' Any failure in the query or binding shows only a generic alert and leaves the
            ' dropdowns unbound.
            Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), _
            "Activity Load Message", "<script language=Javascript>alert('Activities could not be loaded.') </script>")
        Finally

        End Try
    End Sub


    Protected Sub cmdApplyAutoApproveTE_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles cmdApplyAutoApproveTE.Click
        Dim sSql As String
        Dim nAuto As Short

        If chkTEAuto.Checked = True Then
            ' Checked is stored as -1 and unchecked as 0, which matches the Boolean True and False
            ' values that VB converts to integers.
            nAuto = -1
        Else
            nAuto = 0
        End If

        ' With no WHERE clause, the flag is written to every project row.
        sSql = "UPDATE PROJECT SET AutoApproveTE = " & nAuto & ";"

        gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSql)

        ' Runs only when the box is checked, and counts NULL as unposted.
        If nAuto = -1 Then
            sSql = "UPDATE TimeEntry SET TEPosted = -1 WHERE (TEPosted IS NULL) OR (TEPosted = 0);"

            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSql)
        End If

        Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), _
        "Alert Message", "<script language=Javascript>alert('Update was successful!') </script>")

    End Sub

    ''' <summary>
    ''' Mirrors the time-entry handler, but uses the expense-log checkbox, column and table.
    ''' </summary>
    Protected Sub cmdApplyAutoApproveEL_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles cmdApplyAutoApproveEL.Click
        Dim sSql As String
        Dim nAuto As Short

        If chkAppExpLog.Checked = True Then
            nAuto = -1
        Else
            nAuto = 0
        End If

        ' With no WHERE clause, AutoApproveEL is set on every project at once.
        sSql = "UPDATE PROJECT SET AutoApproveEL = " & nAuto & ";"

        gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSql)


        ' Like the time entry update, this posts every unposted expense log only when the
        ' checkbox is checked.
        If nAuto = -1 Then
            sSql = "UPDATE ExpenseLog SET ELPosted = -1 " & _
                  "WHERE (ELPosted IS NULL) OR(ELPosted = 0);"

            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSql)
        End If

        ' The success alert is registered after the queries have run, whichever branch was taken.
        Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), _
        "Alert Message", "<script language=Javascript>alert('Update was successful!') </script>")
    End Sub
End Class
