' Declares the server controls and page-level state of a web page for entering a manual invoice.
' The controls fall into groups: money boxes for the subtotal, taxes, discount, retainer, amount
' paid and balance due; day, month and year drop-down trios for the invoice date and for a
' time-entry period; drop-downs for loading from a budget, an estimate or a previous invoice; a
' toolbar of link and image buttons; and a DataGrid for the invoice lines. The page implements
' IRequiresSessionState, so ASP.NET gives its requests read and write access to session state.
' Instance fields start fresh on each request because ASP.NET builds a new page object for each
' one, while the Shared fields persist across users and requests.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Protected WithEvents lets the page class that ASP.NET builds from the markup bind the
    ''' control whose ID matches this field name, and lets handlers attach with Handles, so renaming
    ''' a field without its ID breaks that link. Despite the lbl prefix this is a TextBox, as are
    ''' lblTaxTot, lblTotal, lblBalDue and lblClient, so their values are posted back with the form.
    ''' </summary>
    Protected WithEvents lblsubtotal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtExpAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtServiceAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRetAva As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClientRetainer As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTax As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTaxTot As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The msk fields are plain TextBox controls, and their declared type applies no input mask.
    ''' </summary>
    Protected WithEvents mskMisc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents mskDisc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents mskRetainer As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents mskPaidToday As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblBalDue As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtServiceTaxAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExpTaxAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TaxAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtProjectID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblProjectID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lnkdtPrev As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkdtToday As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkdtNext As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblInvoiceDate As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The day, month and year lists together give the invoice date, with lnkdtPrev, lnkdtToday and
    ''' lnkdtNext beside them. The same three-list pattern repeats below for the time-entry From and
    ''' To dates.
    ''' </summary>
    Protected WithEvents ddday As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblClient As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblBillTo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInvoiceNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtInv As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoadFrom As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblLoadFromTE As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddBudget As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddPrevInvoice As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddEstimate As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblBudget As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEstimate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPrevInvoiceNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlLoadFrom As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ddTEDayFrom As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddTEMonthFrom As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddTEYearFrom As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddTEDayTo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddTEMonthTo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddTEYearTo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblPeriodFrom As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriodTo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lnkTEFromPrev As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkTEFromToday As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkTEFromNext As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkTEToPrev As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkTEToToday As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkTEToNext As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' The field name spells Billlable with three l's, and the control ID in the markup must match
    ''' it exactly for binding to work.
    ''' </summary>
    Protected WithEvents chkNonBilllableItems As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkShowDates As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents cmdRefreshTE As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkRefreshTE As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlLoadFromTE As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ddInvNum As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents imgListProjectID As Global.System.Web.UI.WebControls.Image
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMemo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents cmdExpDetails As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Toolbar actions are declared as pairs of a LinkButton and an ImageButton with matching
    ''' suffixes, such as lnkPrint and cmdPrint, while lnkHelp has no image partner.
    ''' </summary>
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkTD As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdTD As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkExpDetails As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdProcess As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkProcess As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblRows As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddRows As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkFilters As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents cmdRefresh As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkRefresh As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkProjJournal As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdProjJournal As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlToolBar As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' This is a DataGrid rather than a GridView, so paging, sorting and editing follow the
    ''' DataGrid event model.
    ''' </summary>
    Protected WithEvents grdManualInv As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Form2 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' A Dim at class level makes these fields Private. obj_GetDataTable and myTable hold Nothing
    ''' until assigned. The five DataTable fields are created empty with each page object, that is
    ''' on every request, so their rows are gone after a postback unless they are loaded again or
    ''' kept elsewhere.
    ''' </summary>
    Dim obj_GetDataTable As AJAXEngine.GetDataTables
    Dim myTable As DataTable
    Dim dtBudget As New DataTable
    Dim dtProject As New DataTable
    Dim dtEstimate As New DataTable
    Dim dtInvoice As New DataTable
    Dim dtitems As New DataTable
    ''' <summary>
    ''' Starts False on each new page object.
    ''' </summary>
    Dim bToggle As Boolean
    ''' <summary>
    ''' The Private fields below from fg_TermID to fb_WarningDisplayed hold the invoice of this
    ''' page: SaveViewState (ManualInvoice.SharedState.aspx.vb) keeps them across its postbacks,
    ''' so each user's page has its own. f_dtLastRefreshed is Shared: one value per application
    ''' domain, used by all users and requests alike.
    ''' </summary>
    Private Const MAXROWS As Integer = 200
    ''' <summary>
    ''' Starts as DateTime.MinValue until assigned. On a page opened anew, the fields that follow
    ''' start as Guid.Empty (the Guids), False (the Booleans) and 0 (the Integers and Double).
    ''' </summary>
    Private Shared f_dtLastRefreshed As System.DateTime
    Private fg_TermID As Guid
    Private fg_CurID As Guid
    Private fg_CurrTransID As Guid
    Private fi_RowNum As Integer
    Private fi_LastRowNum As Integer
    ''' <summary>
    ''' The String fields start as Nothing. VB's = operator treats Nothing as equal to an empty
    ''' string, but calling a member such as Length on it throws.
    ''' </summary>
    Private fs_CurrTaxAmt As String
    Private fs_CurrTotal As String
    Private fi_CurrTEProcessed As Integer
    Private fi_CurrExpProcessed As Integer
    Private fs_CurrClientID As String
    Private fs_CurrCliConID As String
    Private fb_IsInvByEstimate As Boolean
    Private fb_IsInvByBudget As Boolean
    Private fb_TEDetailsClicked As Boolean
    Private fb_ELDetailsClicked As Boolean
    ''' <summary>
    ''' Double arithmetic rounds in binary, so sums stored here may not compare exactly with decimal
    ''' amounts.
    ''' </summary>
    Private li_RetAvail As Double
    Private fb_DeleteJournalEntries As Boolean
    Private fb_WarningDisplayed As Boolean
    ''' <summary>
    ''' fb_flag and sortField are Private because of Dim. sortField starts as String.Empty rather
    ''' than Nothing, so it can be compared or concatenated before anything sets it.
    ''' </summary>
    Dim fb_flag As Boolean
    Dim sortField As String = String.Empty
    ''' <summary>
    ''' Shared, so one value serves every user and request in the application domain, and a value
    ''' written during one user's request can be read during another's.
    ''' </summary>
    Shared fs_GotFocusText As String

    ''' <summary>
    ''' ASP.NET needs a public parameterless constructor to create the page. This one adds nothing,
    ''' so only the field initializers above run, such as the five New DataTable objects and
    ''' sortField.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
