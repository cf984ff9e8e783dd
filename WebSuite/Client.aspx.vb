' Declares the server-side fields for a client page: one data grid, panels, image and link
' buttons, check boxes, drop-down lists, a hidden field, and many labels and text boxes for
' contact details, tax fields and money and hour totals. The constructor gives each page instance
' an empty DataTable in dt. A set of plain instance fields then holds a record limit and several
' string values. These fields live only as long as one request's page object, so nothing kept in
' them carries over to a postback.
Imports Application.Util
Imports WebSuite.GlobalData
Imports Jayrock.Json
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared

Partial Public Class Client
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each Protected WithEvents field is filled by ASP.NET from the markup control with the same
    ''' ID, so renaming an ID in the markup without renaming the field leaves the field Nothing at
    ''' run time. WithEvents lets page methods attach to the control's events with a Handles clause.
    ''' </summary>
    Protected WithEvents title1 As Global.System.Web.UI.HtmlControls.HtmlTitle
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    ''' <summary>
    ''' This is the page's only DataGrid field.
    ''' </summary>
    Protected WithEvents gridClient As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' These three fields are Panel controls despite their prefix. A Panel has no Click event, so a
    ''' Handles clause cannot attach a click handler to them.
    ''' </summary>
    Protected WithEvents btnAccount As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnOther As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnGeneral As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lnkClientHistory As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdGroup As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddRows As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdContact As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LnkContact As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents chk_Status As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlBottom As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' The totals from here through lblNetAmtBilled are TextBox controls despite their prefix.
    ''' Unlike a Label, a TextBox posts its Text back with the form, so on a postback code reads
    ''' whatever value the browser sent.
    ''' </summary>
    Protected WithEvents lblTotalAmtOwed As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotAmtPaid As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblRetainerPaid As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotAmtBilled As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotAmtBillable As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotExpBillAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotLbrBillAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblExtraLaborAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNetLaborBillAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTEHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblaHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The cost fields here are also TextBox controls, so the same postback rule applies to them.
    ''' </summary>
    Protected WithEvents lblTotalCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotExpCostAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblReimbExpCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNonReimbExpCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotLbrCostAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblExtraLaborCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNetLaborCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' btnRefresh and btnPrint are ImageButtons, each paired with a LinkButton. ImageButton.Click
    ''' passes ImageClickEventArgs, which derives from EventArgs, so Visual Basic lets one handler
    ''' with an (Object, EventArgs) signature serve both controls of a pair.
    ''' </summary>
    Protected WithEvents btnRefresh As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkRefresh As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Linkbutton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblRetainerAvail As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNetAmtBilled As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ClientAccounts As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A drop-down's selection is restored on postback only if its items match the ones it was
    ''' rendered with. Rebinding the items before reading SelectedValue can change or lose the
    ''' choice.
    ''' </summary>
    Protected WithEvents ddClientCurrency As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMI As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLastName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPhone As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtExt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFax As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblClientMST As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MainServiceTax As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblClientMET As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MainExpenseTax As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtOther3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblClientOther3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblClientOther4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtOther4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblClientOther5 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A check box that is left unchecked sends no form value, and ASP.NET reads that as Checked =
    ''' False on postback. Code therefore cannot tell "unchecked" apart from "not on the form".
    ''' </summary>
    Protected WithEvents chkEmailInvoice As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkJointInvoice As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents ddClientTerm As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddClientSalute As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMobile As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkTaxExempted As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMsgOnInvoice As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ClientDetails As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' A HiddenField is not shown to the user but sends its Value with every postback, so client
    ''' script can set it and the server can read it back.
    ''' </summary>
    Protected WithEvents txtDecPlaces As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Creating dt here means code can rely on it not being Nothing. Because ASP.NET builds a new
    ''' page object for each request, each request starts with a new, empty table.
    ''' </summary>
    Public Sub New()
        dt = New DataTable
    End Sub
    ''' <summary>
    ''' dt has no columns or rows until code adds them. Any schema or data it needs must be rebuilt
    ''' on each request.
    ''' </summary>
    Dim dt As DataTable

    ''' <summary>
    ''' An uninitialised Integer field starts at 0, so code using fs_MaxRecords as a limit sees 0
    ''' until it is assigned during the request.
    ''' </summary>
    Dim fs_MaxRecords As Integer
    ''' <summary>
    ''' These String fields start as Nothing, not as empty strings, until code assigns them. Calling
    ''' a method on one before then, such as Trim or Length, throws NullReferenceException. Like dt,
    ''' they reset on every request because each postback gets a new page object.
    ''' </summary>
    Dim f_strcmbProj As String
    Dim f_strProjCode As String
    Dim f_strProjPhase As String
    Dim f_strProjectManger As String
    Dim f_strCliID As String
    Dim f_strCliCo As String
    Dim f_strCliSt As String
    Dim f_strCliCity As String
    Dim f_strCliState As String
    Dim f_strCliZip As String
    Dim f_strCliMgr As String

End Class
