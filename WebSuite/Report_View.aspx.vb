' Shows a Crystal report in a viewer and prepares the page's print, help, close and export links.
' On the first request, Page_Load clears stored filter ranges when the report came from the
' navigator. For the invoice (IR) and bill (BR) reports it checks the selection and the print
' permission. It briefly switches the session data provider from SQL to JET while ff_SetReportFile
' and the viewer setup run, then switches it back. The filter functions build one record-selection
' formula in the shared Selection_Formula field, so the order in which they are called sets the
' order of the clauses.
Imports System.IO
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Dynamic

Partial Public Class Report_View
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lnkExport As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmbExportType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkfirst As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnknext As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkprev As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnklnklast As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlHeaderLeft As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents CrystalReportViewer1 As Global.CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents pnlHeaderRight As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlReportViewer As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Typed wrappers over the current HttpContext, giving the page its profile and application
    ''' instance without a cast at each use.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

#Region "Web Form Designer Generated Code"
    ''' <summary>
    ''' Holds the selection formula as it grows: the first filter with both bounds set starts it,
    ''' and each later one appends its clause after " and ".
    ''' </summary>
    Private Selection_Formula As String = String.Empty
    Private Record_Selection As String = String.Empty
    Private s_RName As String = String.Empty
    ''' <summary>
    ''' Bounds that filterDate1 writes into its clause, each wrapped in the text of the hash field.
    ''' </summary>
    Private date1a As String = String.Empty
    Private date1b As String = String.Empty
    Private date2a As String = String.Empty
    Private date2b As String = String.Empty
    Private hash As String = String.Empty
    Private crReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
    ''' <summary>
    ''' Shared, so one value is used by every instance of this page in the application; it is reset
    ''' to 0 on each first load.
    ''' </summary>
    Shared LastPageNumber As Integer
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Public Sub New()
    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Visible = False
        ' A report opened from the navigator starts with no stored ranges. Each filter function
        ' needs both ends of its range, so clearing all ten keys makes every one of them add
        ' nothing.
        If Session("ReportFromNavigator") = True Then
            Session("DateFilter1a") = Nothing
            Session("DateFilter1b") = Nothing
            Session("DateFilter2a") = Nothing
            Session("DateFilter2b") = Nothing
            Session("OtherFilter1a") = Nothing
            Session("OtherFilter1b") = Nothing
            Session("OtherFilter2a") = Nothing
            Session("OtherFilter2b") = Nothing
            Session("OtherFilter3a") = Nothing
            Session("OtherFilter3b") = Nothing
        End If

        ' All setup happens only on the first request; postbacks skip the whole block.
        If (Not Page.IsPostBack) Then
            LastPageNumber = 0
            Session("CalledFrom") = ""
            If Session("Report_Name") = "IR" Then
                Session("CalledFrom") = "Billing\InvReview.aspx"
                ' Appending "" turns a missing session value into an empty string, so Trim cannot
                ' fail on Nothing. A blank contract type shows the message, hides the viewer and
                ' stops the load.
                If (Session("IR_ContractType") & "").Trim = "" Then
                    Label1.Visible = True
                    Label1.Text = "Please select an Invoice before printing"
                    CrystalReportViewer1.Visible = False
                    GoTo End_Page_Load
                End If

                ' Without the print permission the user is redirected to the default page, and
                ' Response.End ends the request so nothing below runs.
                If Session("AllowtoPrintPrevInvs_IR") = False Then
                    MaintainScrollPositionOnPostBack = False
                    Response.Redirect("default.aspx")
                    Response.End()
                End If

                ' Saves the fact that the provider was SQL and switches it to JET for the
                ' report-file step. Example: provider "SQL" gives Original "SQL" and provider
                ' "JET"; after the call the provider is "SQL" again and Original is "". If the
                ' provider started as "JET", Original stays "" and nothing is restored.
                Session("gs_DataProvider_Original") = ""
                If Session("gs_DataProvider") = "SQL" Then
                    Session("gs_DataProvider_Original") = "SQL"
                    Session("gs_DataProvider") = "JET"
                End If

                ' The restore must happen on the failure path too, or the session would stay on
                ' JET after the load is skipped.
                If ff_SetReportFile() = False Then
                    If Session("gs_DataProvider_Original") = "SQL" Then
                        Session("gs_DataProvider_Original") = ""
                        Session("gs_DataProvider") = "SQL"
                    End If
                    GoTo End_Page_Load
                End If

                If Session("gs_DataProvider_Original") = "SQL" Then
                    Session("gs_DataProvider_Original") = ""
                    Session("gs_DataProvider") = "SQL"
                End If

            ElseIf Session("Report_Name") = "BR" Then
                ' Follows the IR branch but uses the bill's project ID and the AllowPrint_BR
                ' permission.
                Session("CalledFrom") = "Billing\BReview.aspx"
                If (Session("BR_TEDProjectID") & "").Trim = "" Then
                    Label1.Visible = True
                    Label1.Text = "Please select a Bill before printing"
                    CrystalReportViewer1.Visible = False
                    GoTo End_Page_Load
                End If

                If Session("AllowPrint_BR") = False Then
                    MaintainScrollPositionOnPostBack = False
                    Response.Redirect("default.aspx")
                    Response.End()
                End If

                Session("gs_DataProvider_Original") = ""
                If Session("gs_DataProvider") = "SQL" Then
                    Session("gs_DataProvider_Original") = "SQL"
                    Session("gs_DataProvider") = "JET"
                End If

                If ff_SetReportFile() = False Then
                    If Session("gs_DataProvider_Original") = "SQL" Then
                        Session("gs_DataProvider_Original") = ""
                        Session("gs_DataProvider") = "SQL"
                    End If
                    GoTo End_Page_Load
                End If

                If Session("gs_DataProvider_Original") = "SQL" Then
                    Session("gs_DataProvider_Original") = ""
                    Session("gs_DataProvider") = "SQL"
                End If

            End If

            ' The print link and button run the client-side PrintReport script instead of posting
            ' back.
            lnkPrint.Attributes.Add("href", "javascript:PrintReport()")
            cmdPrint.Attributes.Add("onclick", "javascript:PrintReport()")

            ' The same SQL-to-JET switch covers the report source setup below and is undone right
            ' after it.
            Session("gs_DataProvider_Original") = ""
            If Session("gs_DataProvider") = "SQL" Then
                Session("gs_DataProvider_Original") = "SQL"
                Session("gs_DataProvider") = "JET"
            End If

            ' A ReportDocument cached in session under "currentReport" is reused; only when none
            ' exists does InitCrystalViewer set up the viewer.
            If Not Session("currentReport") Is Nothing Then
                CrystalReportViewer1.ReportSource = CType(Session("currentReport"), CrystalDecisions.CrystalReports.Engine.ReportDocument)
            Else
                Dim success As Boolean = InitCrystalViewer()
            End If

            If Session("gs_DataProvider_Original") = "SQL" Then
                Session("gs_DataProvider_Original") = ""
                Session("gs_DataProvider") = "SQL"
            End If

            Dim Path As String = String.Empty
            ' The per-session export folder is the physical application path, then ReportExports\,
            ' then the session ID, for example C:\site\ReportExports\abc123. It is kept in
            ' Session("Path").
            Path = Request.PhysicalApplicationPath & "ReportExports\" & Session.SessionID
            Session("Path") = Path

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/report_selection.htm','false')")
            lnkClose.Attributes.Add("href", "javascript:window.close();")
            cmdClose.Attributes.Add("onclick", "javascript:window.close();")

        End If

' Target of every early exit from Page_Load.
End_Page_Load:
    End Sub

    ''' <summary>
    ''' Adds the range stored in OtherFilter1a/1b for the given field name. Example: "Project.ID"
    ''' with P1 and P9 gives {Project.ID} in 'P1' to 'P9'. The function returns the whole
    ''' accumulated formula, not just the new clause. It returns an empty string when either bound
    ''' is unset, even if Selection_Formula already holds clauses.
    ''' </summary>
    Public Function filterProjectID(ByVal tblProject As String) As String
        Dim formula As String

        ' Session values are compared to Nothing with late binding, so an empty string also counts
        ' as unset. And evaluates both sides.
        If Not (Session("OtherFilter1a") = Nothing) And Not (Session("OtherFilter1b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblProject & "} in " & FormulaString(Session("OtherFilter1a")) & " to " & FormulaString(Session("OtherFilter1b"))
                formula = Selection_Formula
            Else
                Selection_Formula = Selection_Formula + " and " & "{" & tblProject & "} in " & FormulaString(Session("OtherFilter1a")) & " to " & FormulaString(Session("OtherFilter1b"))
                formula = Selection_Formula
            End If

        Else
            formula = String.Empty
        End If
        Return formula
    End Function

    ''' <summary>
    ''' Same as filterProjectID, using the OtherFilter2a/2b range.
    ''' </summary>
    Public Function filterClientID(ByVal tblClient As String) As String
        Dim formula As String

        If Not (Session("OtherFilter2a") = Nothing) And Not (Session("OtherFilter2b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblClient & "} in " & FormulaString(Session("OtherFilter2a")) & " to " & FormulaString(Session("OtherFilter2b"))
                formula = Selection_Formula
            Else
                Selection_Formula = Selection_Formula + " and " & "{" & tblClient & "} in " & FormulaString(Session("OtherFilter2a")) & " to " & FormulaString(Session("OtherFilter2b"))
                formula = Selection_Formula
            End If
        Else
            formula = String.Empty
        End If
        Return formula
    End Function

    ''' <summary>
    ''' Same as filterProjectID, using the OtherFilter3a/3b range.
    ''' </summary>
    Public Function filterEmployeeID(ByVal tblEmployeeID As String) As String
        Dim formula As String

        If Not (Session("OtherFilter3a") = Nothing) And Not (Session("OtherFilter3b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblEmployeeID & "} in " & FormulaString(Session("OtherFilter3a")) & " to " & FormulaString(Session("OtherFilter3b"))
                formula = Selection_Formula
            Else
                Selection_Formula = Selection_Formula + " and " & "{" & tblEmployeeID & "} in " & FormulaString(Session("OtherFilter3a")) & " to " & FormulaString(Session("OtherFilter3b"))
                formula = Selection_Formula
            End If
        Else
            formula = String.Empty
        End If
        Return formula

    End Function

    ''' <summary>
    ''' Makes a value into a quoted string for the formula. Embedded single quotes are doubled so
    ''' they do not end the literal, for example O'Neil becomes 'O''Neil'.
    ''' </summary>
    Private Function FormulaString(ByVal value As Object) As String
        Return "'" & Convert.ToString(value).Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' The check uses the DateFilter1a/1b session keys, but the clause text comes from the date1a
    ''' and date1b fields wrapped in hash. Those values are not quoted through FormulaString. Like
    ''' the other filters, it returns the whole formula or an empty string.
    ''' </summary>
    Public Function filterDate1(ByVal tblDate1 As String) As String
        Dim formula As String
        If Not (Session("DateFilter1a") = Nothing) And Not (Session("DateFilter1b") = Nothing) Then
            If Selection_Formula = "" Then
                Selection_Formula = "{" & tblDate1 & "} in " & hash & date1a & hash & " to " & hash & date1b & hash
                formula = Selection_Formula
            Else
                Selection_Formula = Selection_Formula & " and {" & tblDate1 & "} in " & hash & date1a & hash & " to " & hash & date1b & hash
                formula = Selection_Formula
            End If
        Else
            formula = String.Empty
        End If
        Return formula

    End Function

End Class
