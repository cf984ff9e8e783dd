' Holds the server-side declarations for a Web Forms page whose markup supplies a toolbar of image
' and link buttons, filter check boxes paired with text boxes and list boxes, several groups of
' day, month and year drop-down lists, and a DataGrid inside panels. Each control field is
' Protected and WithEvents, so the page framework can bind it to the control with the same id in
' the markup, and handlers can attach to it through Handles clauses. The class implements
' IRequiresSessionState, which gives its requests read and write access to session state. With
' Option Strict Off, late binding and implicit narrowing conversions compile in this file, so a
' failed conversion, such as text that is not a number, appears only at run time.
Option Strict Off
Imports System.Data
Imports System.Web
Imports System.ComponentModel
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient

Partial Public Class InvReview
   Inherits System.Web.UI.Page
   Implements System.Web.SessionState.IRequiresSessionState

   Protected WithEvents Label8 As System.Web.UI.WebControls.Label
   Protected WithEvents cmdMemo As System.Web.UI.WebControls.ImageButton
   Protected WithEvents lnkMemo As System.Web.UI.WebControls.LinkButton
   Protected WithEvents cmdUpdateInvNo As System.Web.UI.WebControls.ImageButton
   Protected WithEvents lnkUpdateInvNo As System.Web.UI.WebControls.LinkButton
   Protected WithEvents ddRows As System.Web.UI.WebControls.DropDownList
   Protected WithEvents cmdMarkPrinted As System.Web.UI.WebControls.ImageButton
   Protected WithEvents lnkClose As System.Web.UI.WebControls.LinkButton
   Protected WithEvents cmdClose As System.Web.UI.WebControls.ImageButton
   Protected WithEvents lnkPrint As System.Web.UI.WebControls.LinkButton
   Protected WithEvents cmdPrint As System.Web.UI.WebControls.ImageButton
   Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkMarkPrinted As System.Web.UI.WebControls.LinkButton
   Protected WithEvents cmdReverse As System.Web.UI.WebControls.ImageButton
   Protected WithEvents lnkReverse As System.Web.UI.WebControls.LinkButton
   ''' <summary>
   ''' Each of these filter check boxes is a separate CheckBox rather than a member of a group, so
   ''' any combination of them can be checked at once. Nothing in these declarations links a box to
   ''' the text box or list box beside it.
   ''' </summary>
   Protected WithEvents chkFilters As System.Web.UI.WebControls.CheckBox
   Protected WithEvents cmdRefresh As System.Web.UI.WebControls.ImageButton
   Protected WithEvents lnkRefresh As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkColChooser As System.Web.UI.WebControls.LinkButton
   Protected WithEvents pnlTB As System.Web.UI.WebControls.Panel
   Protected WithEvents lblCompany As System.Web.UI.WebControls.Label
   Protected WithEvents chkDraftInv As System.Web.UI.WebControls.CheckBox
   Protected WithEvents chkUnprinted As System.Web.UI.WebControls.CheckBox
   Protected WithEvents chkPrinted As System.Web.UI.WebControls.CheckBox
   Protected WithEvents chkISC As System.Web.UI.WebControls.CheckBox
   Protected WithEvents chkISO As System.Web.UI.WebControls.CheckBox
   Protected WithEvents chkShowVoidInvoices As System.Web.UI.WebControls.CheckBox
   Protected WithEvents lnkCalLateFee As System.Web.UI.WebControls.LinkButton
   Protected WithEvents Label10 As System.Web.UI.WebControls.Label
   ''' <summary>
   ''' Day, month and year are chosen from three separate lists, so their selections can combine
   ''' into a day the month does not have, such as day 31 with April. Passing such a combination to
   ''' the DateTime constructor throws ArgumentOutOfRangeException.
   ''' </summary>
   Protected WithEvents ddLFDay As System.Web.UI.WebControls.DropDownList
   Protected WithEvents ddLFMonth As System.Web.UI.WebControls.DropDownList
   Protected WithEvents ddLFYear As System.Web.UI.WebControls.DropDownList
   Protected WithEvents chkLateFee As System.Web.UI.WebControls.CheckBox
   Protected WithEvents lnkLFToday As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkLFPrevDay As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkLFNextDay As System.Web.UI.WebControls.LinkButton
   Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
   Protected WithEvents lnkPMFilters As System.Web.UI.WebControls.LinkButton
   Protected WithEvents chkPM As System.Web.UI.WebControls.CheckBox
   Protected WithEvents Label3 As System.Web.UI.WebControls.Label
   Protected WithEvents txtPM As System.Web.UI.WebControls.TextBox
   ''' <summary>
   ''' A ListBox allows only one selected item by default. Several items can be selected only when
   ''' its SelectionMode is set to Multiple, either in markup or in code.
   ''' </summary>
   Protected WithEvents lbPM As System.Web.UI.WebControls.ListBox
   Protected WithEvents chkPG As System.Web.UI.WebControls.CheckBox
   Protected WithEvents Label4 As System.Web.UI.WebControls.Label
   Protected WithEvents txtPG As System.Web.UI.WebControls.TextBox
   Protected WithEvents lbPG As System.Web.UI.WebControls.ListBox
   Protected WithEvents chkCG As System.Web.UI.WebControls.CheckBox
   Protected WithEvents Label5 As System.Web.UI.WebControls.Label
   Protected WithEvents txtCG As System.Web.UI.WebControls.TextBox
   Protected WithEvents lbCG As System.Web.UI.WebControls.ListBox
   Protected WithEvents lnkProjFilter As System.Web.UI.WebControls.LinkButton
   Protected WithEvents chkProj As System.Web.UI.WebControls.CheckBox
   Protected WithEvents Label1 As System.Web.UI.WebControls.Label
   Protected WithEvents txtProj As System.Web.UI.WebControls.TextBox
   Protected WithEvents lstMatch As System.Web.UI.WebControls.ListBox
   Protected WithEvents lnkClientFilters As System.Web.UI.WebControls.LinkButton
   Protected WithEvents chkClient As System.Web.UI.WebControls.CheckBox
   Protected WithEvents Label2 As System.Web.UI.WebControls.Label
   Protected WithEvents txtClient As System.Web.UI.WebControls.TextBox
   Protected WithEvents lbClient As System.Web.UI.WebControls.ListBox
   Protected WithEvents chkDated As System.Web.UI.WebControls.CheckBox
   Protected WithEvents ddToDay As System.Web.UI.WebControls.DropDownList
   Protected WithEvents ddToMonth As System.Web.UI.WebControls.DropDownList
   Protected WithEvents Label7 As System.Web.UI.WebControls.Label
   Protected WithEvents ddToYear As System.Web.UI.WebControls.DropDownList
   Protected WithEvents lnkFromPrevDay As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkToToday As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkFromNextDay As System.Web.UI.WebControls.LinkButton
   Protected WithEvents ddFromDay As System.Web.UI.WebControls.DropDownList
   Protected WithEvents ddFromMonth As System.Web.UI.WebControls.DropDownList
   Protected WithEvents Label6 As System.Web.UI.WebControls.Label
   Protected WithEvents ddFromYear As System.Web.UI.WebControls.DropDownList
   Protected WithEvents lnkToPrevDay As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkFromToday As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lnkToNextDay As System.Web.UI.WebControls.LinkButton
   Protected WithEvents lblViewBy As System.Web.UI.WebControls.Label
   Protected WithEvents chkInv As System.Web.UI.WebControls.CheckBox
   Protected WithEvents txtInvNo As System.Web.UI.WebControls.TextBox
   Protected WithEvents lbInvNo As System.Web.UI.WebControls.ListBox
   Protected WithEvents lstproj As System.Web.UI.WebControls.Image
   Protected WithEvents lstclient As System.Web.UI.WebControls.Image
   Protected WithEvents lstemp As System.Web.UI.WebControls.Image
   Protected WithEvents pnlMain As System.Web.UI.WebControls.Panel
   ''' <summary>
   ''' DataGrid is the older grid control. When paging is on, CurrentPageIndex must stay below the
   ''' page count after the data changes, or DataBind throws an HttpException.
   ''' </summary>
   Protected WithEvents gridIR As System.Web.UI.WebControls.DataGrid
   Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

   ''' <summary>
   ''' The page object is created anew for every request, so these Integer fields start at 0 each
   ''' time. A value that must last between postbacks has to be stored in view state or session and
   ''' read back on the next request.
   ''' </summary>
   Private fi_Rows As Integer
   ''' <summary>
   ''' dtIR is Nothing at the start of every request, so it must be filled earlier in the same
   ''' request before any code reads its rows.
   ''' </summary>
   Private dtIR As System.Data.DataTable
   Private fi_LastRow As Integer
   Private fs_ProjectMIFile As String
   ''' <summary>
   ''' This field holds no instance until one is assigned, and any call through it before that
   ''' raises NullReferenceException.
   ''' </summary>
   Private obj_GetDataTable As WebSuite.AJAXEngine.GetDataTables
   ''' <summary>
   ''' These string arrays are Nothing rather than empty until they are assigned. Reading Length or
   ''' looping over one with For Each before that throws NullReferenceException.
   ''' </summary>
   Private getProjectIds As String()
   Private getEmplyeeIds As String()
   Private getClientIds As String()
   Private getInvNums As String()
   Private getPGIds As String()
   Private getCGIds As String()

   'NOTE: The following placeholder declaration is required by the Web Form Designer.
   'Do not delete or move it.
   Private designerPlaceholderDeclaration As System.Object

   ''' <summary>
   ''' The constructor runs before any control is created and before the page life cycle starts, so
   ''' the control fields are still Nothing here. They can be used only from the Init stage onward.
   ''' </summary>
   Public Sub New()
   End Sub

End Class
