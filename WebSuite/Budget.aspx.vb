' Declares the server-side code for the Budget web page: the WebForms controls it exposes to
' markup, private OleDb and DataTable fields for working with data, three running totals, and an
' empty constructor. Implementing IRequiresSessionState gives each request read-write access to
' session state. Declaring controls WithEvents lets handler methods attach to their events through
' Handles clauses. Nothing declared here assigns the data fields or the totals, so they start as
' Nothing and 0 on every request.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class Budget
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Each control field must keep the same name as the id of its control in the markup, because
    ''' ASP.NET assigns page controls to protected fields with matching names. Renaming a field
    ''' without changing its id leaves the field Nothing at run time.
    ''' </summary>
    Protected WithEvents gridService As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents GridExpense As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblBudgetID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtCreatedby As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddBudgetId As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBudgetDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddEFS As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddSFS As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkApprove As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkShowVendors As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkbtnshowEst As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Despite its list-style name, this is an Image, so only Image members such as ImageUrl are
    ''' reachable through it.
    ''' </summary>
    Protected WithEvents lstEmp As Global.System.Web.UI.WebControls.Image
    Protected WithEvents pnlMain As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtTotal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLabTotal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMiscAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExpTotal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnExpense As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlExpense As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnService As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlService As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents chkGetRatesFromActivity As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtEmp As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtact As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExp As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddEmpGroupId As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddXGID As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddAGID As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblXGID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAC As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtTax3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTax3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtTax2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTax2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblHrs As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtUnit As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCost As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtRate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMU As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMU As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblAGID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEC As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDone As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTax1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHrs As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblRate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUnit As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTax1 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These three are Image controls, not links or buttons, so they raise no server-side click
    ''' event. Any action tied to them cannot run through a Handles clause.
    ''' </summary>
    Protected WithEvents lnkEmpList As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lnkactList As Global.System.Web.UI.WebControls.Image
    Protected WithEvents lnkExpList As Global.System.Web.UI.WebControls.Image
    Protected WithEvents Panel7 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkUpdate As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancel As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdCancel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkAddNewAct As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkAddNewExp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents imgaddExp As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgaddAct As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDeleteBudget As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCreateEst As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkInvoice As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkAssign As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDeleteBudget As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdEstimate As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdInvoice As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdAssign As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlBottom As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents imgBudget As Global.System.Web.UI.WebControls.Image
    ''' <summary>
    ''' A HiddenField round-trips its Value through the browser on each postback. Value is always a
    ''' string, so numeric use needs parsing, and an empty or non-numeric value must be allowed for.
    ''' </summary>
    Protected WithEvents txtDecPlaces As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Controls that post back must sit inside this server-side form, or ASP.NET throws when
    ''' rendering them.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' A Dim at class level is Private, so sSql behaves like the fields below and starts as
    ''' Nothing.
    ''' </summary>
    Dim sSql As String
#Region " Variable declaration "

    ''' <summary>
    ''' A new Page instance is built for every request, so these fields share state only between
    ''' methods within one request. Anything needed on the next postback must be kept in ViewState,
    ''' Session or the controls.
    ''' </summary>
    Private dt As DataTable
    Private dr As DataRow
    Private cmd As OleDbCommand
    ''' <summary>
    ''' While this reader is open, its connection cannot run another command. It must be closed
    ''' before the same connection is reused.
    ''' </summary>
    Private dreader As OleDbDataReader

    ''' <summary>
    ''' Double is binary floating point, so money sums can carry small residues: 0.1 + 0.2 gives
    ''' 0.30000000000000004. Totals need rounding before they are shown or compared. All three reset
    ''' to 0 with each new page instance.
    ''' </summary>
    Private totalExp, totalLab, totalMisc As Double
#End Region

    ''' <summary>
    ''' A DataColumn can belong to only one DataTable at a time. Adding this same instance to a
    ''' second table throws an ArgumentException.
    ''' </summary>
    Private dc As DataColumn

    ''' <summary>
    ''' ASP.NET creates the page through this public parameterless constructor on every request. The
    ''' control fields are still Nothing while it runs, because the framework fills them in only
    ''' after construction.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
