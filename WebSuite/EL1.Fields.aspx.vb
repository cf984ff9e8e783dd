' Declares the server controls and per-request fields of the EL1 page, which derives from Page,
' answers client-script callbacks through ICallbackEventHandler and gets read-write session access
' through IRequiresSessionState. ASP.NET fills each WithEvents control field from the markup
' control whose ID matches, so handlers can attach with Handles clauses; a field whose name
' matches no control ID stays Nothing. The tables, flags and callback string are instance fields,
' so every request, postback or callback starts with empty tables, zero flags and no response
' text. Because of the session interface, ASP.NET holds the session lock, so requests from one
' session to this page run one at a time.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Security.AntiXss

Imports System.Web.Script.Serialization

Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.ReportAppServer
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel

Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.UI.ICallbackEventHandler, System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' ImageButton fields raise Click with ImageClickEventArgs, which carries the clicked pixel
    ''' position, while the LinkButton fields raise Click with plain EventArgs; one handler serving
    ''' a link and image pair needs a parameter type that accepts both, such as EventArgs.
    ''' </summary>
    Protected WithEvents cmdDummy As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Controls ending in 2 are separate fields from their unsuffixed counterparts further down,
    ''' such as lnkPreviousDay, so each maps to its own control ID in the markup and must be read or
    ''' set on its own.
    ''' </summary>
    Protected WithEvents lnkPreviousDay2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNextDay2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkPaid As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkReimb As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSubmit As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkExpenseFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtExpense As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEmpProj2 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Year, day and month are separate lists, so nothing here stops an impossible pick such as day
    ''' 31 with month 2; building a DateTime from those three values throws for that input unless it
    ''' is checked first.
    ''' </summary>
    Protected WithEvents ddYear2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTEDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblExpenseID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblELDescription As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtELDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUnits As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCost As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblmu As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblchgAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblELTax1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblELTax2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblELTax3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjectName As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These boxes expose their values only as Text strings, so arithmetic on them needs parsing
    ''' first; an empty box makes Decimal.Parse throw, whereas Val returns 0 for it.
    ''' </summary>
    Protected WithEvents txtUnits As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMU As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtchgAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtELTax1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtELTax2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtELTax3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProjectName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkBillable As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkApproved As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkBillStatus As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtELMemo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkEmpProj2Filters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkMatchByName As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Despite the lst prefix these are declared as Image, so code reaching them through these
    ''' fields gets only Image members such as ImageUrl, not list items.
    ''' </summary>
    Protected WithEvents lstcmbEmp2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lstExpense As Global.System.Web.UI.WebControls.Image
    Protected WithEvents pnlMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblCompany As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImgCover As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lnkPrintEL As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkSubmitted As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkSubmit As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSubmit As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkLastTen As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancelAll As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdCancelAll As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkFind As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkUpdate As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkFilters As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlTB As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtELID As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' DataGrid keeps its rendered items in ViewState across postbacks but does not keep its
    ''' DataSource, so rebinding in a later request needs its table filled again in that request.
    ''' </summary>
    Protected WithEvents gridEL As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lnkPreviousDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNextDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LnkEmpProjFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblRows As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddRows As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblViewBy As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriod As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriodIncl As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRefresh As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmbViewBy As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtEmpProj As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmbPeriod As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkRefresh As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstcmbEmp1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents pnlSelection As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtMsg As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Two RadioButtons exclude each other in the browser only if the markup gives them the same
    ''' GroupName; otherwise both can be checked at once.
    ''' </summary>
    Protected WithEvents rViewBy As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents rViewBy2 As Global.System.Web.UI.WebControls.RadioButton
    ''' <summary>
    ''' SelectedDate is DateTime.MinValue while no day is selected, so reading it before a selection
    ''' yields that value rather than Nothing.
    ''' </summary>
    Protected WithEvents Calendar1 As Global.System.Web.UI.WebControls.Calendar
    Protected WithEvents lnkTE As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlCalendar As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' A HiddenField is posted back with the form, so client script can read or change its Value
    ''' and the server sees the change on the next postback.
    ''' </summary>
    Protected WithEvents txtDecPlaces As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Server controls that post back must sit inside this server-side form.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Initialised with New on every page instance, so the table starts empty on each request and
    ''' keeps nothing between postbacks unless saved elsewhere, for example in Session.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Short fields set to 0 here are reset to 0 for each request, since a new page object is built
    ''' per request.
    ''' </summary>
    Dim fi_isOT As Short = 0
    Dim fi_isComp As Short = 0

    ''' <summary>
    ''' Each table is a distinct empty instance; filling one leaves the others untouched, and none
    ''' of them survives past the end of the request.
    ''' </summary>
    Dim dt_Emp As New DataTable
    Dim dt_Proj As New DataTable
    Dim dt_Expense As New DataTable
    Dim dt_vendor As New DataTable
    Dim dt_emp_ven As New DataTable

    ''' <summary>
    ''' Declared without New, so it is Nothing until assigned, and any member call before assignment
    ''' throws NullReferenceException.
    ''' </summary>
    Dim obj_GetDataTable As WebSuite.AJAXEngine.GetDataTables
    
    ''' <summary>
    ''' Starts as Nothing on each request; ASP.NET calls RaiseCallbackEvent and then
    ''' GetCallbackResult on the same page object, so an instance field can carry text from the
    ''' first call to the second within one callback.
    ''' </summary>
    Dim fs_callBackResponse As String

    ''' <summary>
    ''' Field initialisers, including the New DataTable fields, run inside this constructor after
    ''' the base Page constructor and before its empty body, so the tables exist before any page
    ''' event fires.
    ''' </summary>
    Public Sub New()
    End Sub
    
End Class
