Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TC2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' ASP.NET fills each of these protected fields from the markup control with the same ID. If a
    ''' field is renamed without its control ID, the field stays Nothing. WithEvents lets handlers
    ''' in this class attach to these controls through Handles clauses.
    ''' </summary>
    Protected WithEvents txtTETax2 As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtTETax3 and txtProjectName are TextBox fields, so code works with their Text as a string.
    ''' Any numeric use needs an explicit parse, because with Option Strict off VB converts the
    ''' string implicitly at run time and throws on text that is not a number.
    ''' </summary>
    Protected WithEvents txtTETax3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProjectName As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' This is an Image, not a list control, despite the prefix. Code here sees only Image members.
    ''' The field type must stay compatible with the tag declared for this ID in the markup.
    ''' </summary>
    Protected WithEvents lstActivity As System.Web.UI.WebControls.Image
    ''' <summary>
    ''' Each CheckBox reports its state through Checked. A browser posts nothing for an unchecked
    ''' box, and ASP.NET reads that absence on postback as False.
    ''' </summary>
    Protected WithEvents chkBillable As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkApproved As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkOT As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkXtra As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkComp As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkBillStatus As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtTEMemo As System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkEmpProj2Filters As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Label writes its Text into the page without HTML encoding. Any text placed in Label3,
    ''' lblCompany or the other labels that can hold markup characters must be encoded first.
    ''' </summary>
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents chkFlag1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkFlag2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkFlag3 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkMatchByName As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' This is also an Image, not a list. Keep its type in step with the markup tag for this ID, as
    ''' for lstActivity.
    ''' </summary>
    Protected WithEvents lstcmbEmp2 As System.Web.UI.WebControls.Image
    ''' <summary>
    ''' Setting a Panel's Visible to False stops it and all its child controls from rendering, while
    ''' those controls still exist on the server and keep their fields.
    ''' </summary>
    Protected WithEvents pnlMain As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCompany As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' LinkButton and ImageButton both post back and raise Click, but ImageButton passes
    ''' ImageClickEventArgs. One handler that lists both kinds in a Handles clause must take e As
    ''' EventArgs, which VB accepts through relaxed delegate conversion.
    ''' </summary>
    Protected WithEvents lnkPrintTE As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkSubmitted As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkSubmit As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSubmit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkLastTen As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancelAll As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkFind As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkUpdate As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkFilters As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cmdCancelAll As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlTB As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Setting SelectedValue on a DropDownList such as ddRows throws ArgumentOutOfRangeException
    ''' when no item has that value, so items must be bound before a value is selected.
    ''' </summary>
    Protected WithEvents ddRows As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtTEID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' After DataBind, the Items collection of this DataGrid holds only the rows rendered for the
    ''' current page when paging is on, not every row of the DataSource.
    ''' </summary>
    Protected WithEvents gridTE As System.Web.UI.WebControls.DataGrid
    Protected WithEvents cmdPrevious As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNext As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPreviousDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNextDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNext As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrevious As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LnkEmpProjFilters As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblViewBy As System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj As System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriod As System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriodIncl As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRefresh As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' cmbViewBy and cmbPeriod are DropDownList controls despite the cmb prefix, so they offer only
    ''' their fixed items and no free-text entry.
    ''' </summary>
    Protected WithEvents cmbViewBy As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtEmpProj As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmbPeriod As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' ddMonth, ddDay and ddYear are independent lists, each keeping its own selection, so any
    ''' value combined from them must be checked as a whole.
    ''' </summary>
    Protected WithEvents ddMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddYear As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Like every field in this region, lnkRefresh holds its control for one request only, because
    ''' each request builds a new page instance and fills its fields again.
    ''' </summary>
    Protected WithEvents lnkRefresh As System.Web.UI.WebControls.LinkButton
#End Region

End Class
