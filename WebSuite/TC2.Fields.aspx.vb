' Declares TC2's page fields: server controls bound with WithEvents, plus empty per-instance data
' tables and numeric and Boolean flags with their starting values.
Imports System.Web.Security
Imports System.Web.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports WebSuite.UIHelpers
Imports WebSuite.AJAXEngine

Partial Public Class TC2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' WithEvents lets methods of this class attach to these controls' events through Handles
    ''' clauses.
    ''' </summary>
    Protected WithEvents cmdDummy As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblOther1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lnkNextDay2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPreviousDay2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkActivityFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblTEDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTEDescription As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTETax1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTETax2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTETax3 As Global.System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Each DataTable starts empty for every new page object; ASP.NET builds a fresh page per
    ''' request, so their rows do not carry over between postbacks.
    ''' </summary>
    Dim dt As New DataTable
    Dim fi_isOT As Short = 0
    Dim fi_isComp As Short = 0
    Dim dt_Emp As New DataTable
    Dim dt_Proj As New DataTable
    Dim dt_Activity As New DataTable
    Dim dt_Vendor As New DataTable
    Dim dt_emp_ven As New DataTable

    Dim IGNORE_OTRatesFor_COMP_VAC_SICK_HOL As Boolean = False

    ''' <summary>
    ''' The constructor does nothing itself, but VB runs the field initializers above as part of
    ''' construction.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
