' Part of the invoice review page: it exposes the request's profile and application object as
' typed properties, renames form labels and grid column headers from custom terms held in session
' state, and switches the filter controls into draft-invoice mode. The label method reads the
' session values and then rebinds the grid with no row selected.
Option Strict On
Option Explicit On

Imports System
Imports System.Math
Imports System.DateTime
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Util
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


Partial Public Class InvReview
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' The cast throws if the context's profile is not a DefaultProfile.
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Each Session entry used here must be set before this runs, since calling ToString on a
    ''' missing entry throws.
    ''' </summary>
    Private Sub fp_ImplementCustomLabels()
        '**********************
        'Primary Implementation
        '**********************
        '1) Project Labels
        Label1.Text = Session("gs_Project_CusLabels_0").ToString & ":"

        '2) Client Labels
        Label2.Text = Session("Client_CustomLabel").ToString & ":"
        Label5.Text = Session("Client_CustomLabel").ToString & " Group:"

        '3) HR Labels
        Label4.Text = Session("gs_Project_CusLabels_0").ToString & " Group:"
        Label3.Text = Session("gs_Project_CusLabels_0").ToString & " Mgr:"

        '******************
        'Secondary Implementation - Output Column Labels
        '******************
        gridIR.Columns(4).HeaderText = Session("gs_Project_CusLabels_0").ToString & " ID"
        gridIR.Columns(5).HeaderText = Session("gs_Project_CusLabels_0").ToString & " Name"
        gridIR.Columns(10).HeaderText = Session("Client_CustomLabel").ToString & "ID"

        ' Clearing the selection before DataBind leaves the rebuilt grid with no selected row.
        gridIR.SelectedIndex = -1
        gridIR.DataBind()

    End Sub

    Private Sub fp_ToggleDraftInv()
        ' Acts only when the box is checked: the printed, unprinted, ISC and ISO filters are
        ' cleared and disabled, and the mark-printed controls are relabelled to process draft
        ' invoices.
        If chkDraftInv.Checked = True Then
            chkPrinted.Checked = False
            chkPrinted.Enabled = False
            chkUnprinted.Checked = False
            chkUnprinted.Enabled = False
            chkISC.Checked = False
            chkISC.Enabled = False
            chkISO.Checked = False
            chkISO.Enabled = False

            cmdMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
            lnkMarkPrinted.Text = "Process Inv"
            lnkMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
        End If
    End Sub

End Class
