' Prepares a Crystal report for the page's viewer. InitCrystalViewer finds the report file and
' checks whether the user may see it. It then logs every report table on to the session's database
' and joins the filter clauses into one record selection formula for the viewer. The filter
' helpers read and extend the shared Selection_Formula field, so the hash and date fields must be
' set before they run. When a report is refused or fails to load, the page writes a message and
' Hide_Controls removes the viewer and its navigation links.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.Services
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Report_View
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Adds a range clause only when both second-date session values are present. It returns the
    ''' whole formula so far, not just the new clause, or an empty string when nothing was added.
    ''' For example, with Selection_Formula empty, field ExpenseLog.ELDate, date2a A and date2b B,
    ''' the formula becomes {ExpenseLog.ELDate} in #A# to #B#.
    ''' </summary>
    Function filterDate2(ByVal tblDate2 As String) As String
        If Not Session("DateFilter2a") = Nothing And Not Session("DateFilter2b") = Nothing Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblDate2 & "} in " & hash & date2a & hash & " to " & hash & date2b & hash
                filterDate2 = Selection_Formula
            Else
                Selection_Formula = Selection_Formula & " and " & "{" & tblDate2 & "} in " & hash & date2a & hash & " to " & hash & date2b & hash
                filterDate2 = Selection_Formula
            End If
        Else
            filterDate2 = String.Empty
        End If
    End Function
    ''' <summary>
    ''' Leaves only the written message on the page by hiding the viewer and its page links.
    ''' </summary>
    Private Sub Hide_Controls()
        CrystalReportViewer1.Visible = False
        lnkfirst.Visible = False
        lnkfirst.Visible = False
        lnknext.Visible = False
        lnkprev.Visible = False
        lnklnklast.Visible = False
    End Sub
    Private Sub message_SecurityOn()
        Response.Write("<CENTER><br><br><br><br><br><br><br><br><br><FONT Face= 'Verdana' Color ='Red'>You are not Authorized to view this Report...</B></FONT><br><P><P><FONT Face= 'Verdana'  size='2'>Contact your administrator.<BR>Thank You!</FONT></CENTER>")
    End Sub

    ''' <summary>
    ''' Written from its callers: loads the report that Session("Report_Name") names (a file path, or a
    ''' report name kept in ReportList, its file under Reports or a group folder of it), gives it the
    ''' session's date and range filters and the document the caller chose as its selection formula
    ''' and hands it to the viewer. A user barred from the report in ReportControl gets the security
    ''' message; a report that cannot be loaded gets the error screen.
    ''' </summary>
    Private Function InitCrystalViewer() As Boolean
        ' Appending an empty string turns a missing session value into an empty name instead of
        ' Nothing.
        s_RName = Session("Report_Name") & ""
        Try
            ' A value with a backslash is loaded as a file path as it stands; anything else is
            ' looked up as a report name.
            If Not s_RName.Contains("\") Then
                ' The employee test sits in the join, so the report row still comes back with a
                ' count of zero when the user has no ReportControl row. A name with no ReportList
                ' row reads nothing and is loaded as given.
                Dim cmd As New OleDb.OleDbCommand("SELECT ReportList.ReportFileName, Count(ReportControl.EmployeeID) FROM ReportList LEFT JOIN ReportControl ON ReportList.ReportID = ReportControl.ReportID AND ReportControl.EmployeeID = ? WHERE ReportList.ReportName = ? GROUP BY ReportList.ReportFileName", Session("cnGlobal"))
                cmd.Parameters.AddWithValue("EmployeeID", Session("gs_UserID") & "")
                cmd.Parameters.AddWithValue("ReportName", s_RName)
                Dim rd As OleDb.OleDbDataReader = cmd.ExecuteReader()
                If rd.Read() Then
                    ' While security is on, any ReportControl row for this user bars the report,
                    ' unless the user ID is SUPERVISOR in any letter case.
                    If Session("gb_SecurityOn") = True And UCase(Session("gs_UserID")) <> "SUPERVISOR" And rd.GetValue(1) > 0 Then
                        rd.Close()
                        message_SecurityOn()
                        Hide_Controls()
                        Return False
                    End If
                    s_RName = Request.PhysicalApplicationPath & "Reports\" & rd.GetValue(0)
                    'or in the group folder under Reports that holds it
                    Dim ls_InGroup As String = GetCorrectPath(Request.PhysicalApplicationPath & "Reports", "\" & rd.GetValue(0))
                    ' The group-folder path replaces the direct path only when the file is not
                    ' directly under Reports and a match was found.
                    If Not IO.File.Exists(s_RName) And ls_InGroup <> "" Then s_RName = ls_InGroup
                End If
                rd.Close()
            End If
            crReportDocument.Load(s_RName)
            Dim ci As New CrystalDecisions.Shared.ConnectionInfo With {.ServerName = Session("DBName") & "", .Password = vbLf & Session("Password")}
            ' Each table gets the same connection details, so every table in the report uses the
            ' session's server.
            For Each t As CrystalDecisions.CrystalReports.Engine.Table In crReportDocument.Database.Tables
                Dim li As CrystalDecisions.Shared.TableLogOnInfo = t.LogOnInfo
                li.ConnectionInfo = ci
                t.ApplyLogOnInfo(li)
            Next
            ' These fields must be set before the filter helpers run, because the helpers build
            ' their clauses from them.
            hash = "#"
            date1a = Session("DateFilter1a") & "" : date1b = Session("DateFilter1b") & ""
            date2a = Session("DateFilter2a") & "" : date2b = Session("DateFilter2b") & ""
            ' The helpers share Selection_Formula; filterDate2 adds its clause with and after any
            ' clause already there.
            filterDate1("TimeEntry.TEDate")
            filterDate2("ExpenseLog.ELDate")
            filterProjectID("Project.ProjectID")
            filterClientID("Client.ClientID")
            Record_Selection = filterEmployeeID("Employee.EmployeeID")
            'the document the caller chose: an invoice, a bill, a manual invoice or a payment
            Dim ls_Chosen As String = ""
            If Session("CalledFrom") = "Billing\InvReview.aspx" Then
                ls_Chosen = "{TransactionTable.TransactionID} = " & FormulaString(Session("IR_TransID"))
            ElseIf Session("CalledFrom") = "Billing\BReview.aspx" Then
                ls_Chosen = "{Project.ProjectID} = " & FormulaString(Session("BR_TEDProjectID"))
            ElseIf Session("Report_Name") = "Manual Invoice" Then
                ls_Chosen = "{TransactionTable.TransactionInvNum} = " & FormulaString(Session("MI_InvNum"))
            ElseIf Session("Report_Name") = "Account Transaction Details" And Session("PrevPayID") & "" <> "" Then
                ls_Chosen = "{TransactionTable.PayID} = " & FormulaString(Session("PrevPayID"))
            End If
            ' The chosen-document clause is joined last, so it narrows whatever date and range
            ' clauses already stand.
            If ls_Chosen <> "" Then Selection_Formula = IIf(Selection_Formula = "", ls_Chosen, Selection_Formula & " and " & ls_Chosen)
            crReportDocument.DataDefinition.RecordSelectionFormula = Selection_Formula
            Session("crReportDocument") = crReportDocument
            CrystalReportViewer1.ReportSource = crReportDocument
            Return True
        Catch ex As Exception
            ' A failure in the query, the load or the logon shows the formatted error text in
            ' place of the viewer.
            Label1.Visible = True
            Label1.Text = gf_BuildHTMLErrMsg(ex.Message)
            Hide_Controls()
            Return False
        End Try
    End Function

End Class
