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
    ''' Appends a range test on field tblDate2 to Selection_Formula and returns the whole formula,
    ''' so repeated calls join conditions with " and ". The bounds come from date2a, date2b and hash
    ''' as already set; the session values are only checked for presence.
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
            ' Selection_Formula keeps any earlier conditions; only the return value is empty.
            filterDate2 = String.Empty
        End If
    End Function
    Private Sub Hide_Controls()
        CrystalReportViewer1.Visible = False
        lnkfirst.Visible = False
        lnkfirst.Visible = False
        lnknext.Visible = False
        lnkprev.Visible = False
        lnklnklast.Visible = False
    End Sub
    Private Sub message_SecurityOn()
        ' Written straight into the response output rather than into a page control.
        Response.Write("<CENTER><br><br><br><br><br><br><br><br><br><FONT Face= 'Verdana' Color ='Red'>You are not Authorized to view this Report...</B></FONT><br><P><P><FONT Face= 'Verdana'  size='2'>Contact your administrator.<BR>Thank You!</FONT></CENTER>")
    End Sub


End Class
