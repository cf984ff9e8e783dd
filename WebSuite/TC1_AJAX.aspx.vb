' Holds the server controls, per-request working tables and flags of a Web Forms page that asks
' for read/write session state; Option Strict Off allows late binding and implicit narrowing
' conversions anywhere in the class.
Option Strict Off

Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System.Data.SqlClient
Imports ValbeLix.ValbeLix2005
Imports Jayrock.Json

Partial Public Class TC1_AJAX
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses rather than
    ''' manual AddHandler calls.
    ''' </summary>
    Protected WithEvents lblCompany As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMsg As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkPrintTE As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkSubmitted As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkSubmit As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSubmit As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkLastTen As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkFind As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents rViewBy2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents Calendar1 As Global.System.Web.UI.WebControls.Calendar
    Protected WithEvents pnlCalendar As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ImgCover As Global.System.Web.UI.WebControls.Image
    ''' <summary>
    ''' A HiddenField posts back its value as a string, so any numeric use of it relies on
    ''' conversion.
    ''' </summary>
    Protected WithEvents txtDecPlaces As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' ASP.NET builds a new page object for each request, so this and the other tables start empty
    ''' every time and keep nothing across postbacks.
    ''' </summary>
    Dim dt As New DataTable   'Declare temporary datatable
    ''' <summary>
    ''' These Short flags start at 0 on every request.
    ''' </summary>
    Dim fi_isOT As Short = 0
    Dim fi_isComp As Short = 0

    Dim dt_Emp As New DataTable
    Dim dt_Proj As New DataTable
    Dim dt_Activity As New DataTable
    Dim dt_Vendor As New DataTable
    Dim dt_Emp_Ven As New DataTable
    ''' <summary>
    ''' Declared without New, so it stays Nothing until assigned.
    ''' </summary>
    Dim obj_GetDataTable As WebSuite.AJAXEngine.GetDataTables
    Private IGNORE_OTRatesFor_COMP_VAC_SICK_HOL As Boolean = False

    ''' <summary>
    ''' The constructor does no work, so every field holds only its declared initializer until page
    ''' events run.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
