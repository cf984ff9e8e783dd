' Declares the code-behind class of an ASP.NET page whose fields reference its server controls:
' text boxes, month, day and year drop-down lists, link and image buttons, labels, a check box, a
' panel, a hidden field and the form. Implementing IRequiresSessionState marks the page as needing
' read-write access to session state. Besides the controls, the class keeps private fields for a
' data table, two counts, a flag and two strings, and the ones with initializers receive their
' values when the constructor runs.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls

Partial Public Class BReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses, and each field
    ''' name must match a control ID in the markup for the page to bind it.
    ''' </summary>
    Protected WithEvents txt_INCLUDE_TAX_ON_INVOICE As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMSTCeil As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtActualServiceAmt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMainServiceTax As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMainExpenseTax As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExpTaxAmt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtServiceTaxAmt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtContractAmount As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtServiceAmtBilledtoDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClientRetApplied As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExtraAmountBilledtoDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExtraAmount As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtServiceTaxAmtBilledtoDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtWUD As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblInvNum As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each date is split across three lists for month, day and year, so reading a date means
    ''' combining all three selections.
    ''' </summary>
    Protected WithEvents ddToMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddToDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddToYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddFromMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddFromDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddFromYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkFilters As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkRefresh As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdRefresh As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblToday As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTo As System.Web.UI.WebControls.Label
    Protected WithEvents cmbTo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblFrom As System.Web.UI.WebControls.Label
    Protected WithEvents lblViewBy As System.Web.UI.WebControls.Label
    Protected WithEvents lnkToNextDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkFromToday As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToPrevDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkFromPrevDay As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtminBillAmt As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkFilters As System.Web.UI.WebControls.CheckBox
    Protected WithEvents LnkColChooser As System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlTB As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' A hidden field sends its value to the client and posts it back, which a label does not do.
    ''' </summary>
    Protected WithEvents txtDecPlaces As System.Web.UI.WebControls.HiddenField

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm



    ''' <summary>
    ''' Int16 holds at most 32767, and assigning a larger count raises an overflow error.
    ''' </summary>
    Private fi_BillSchedCount As Int16
    Private fiGridRowCount As Integer
    ''' <summary>
    ''' Remains Nothing until it is assigned, so any reader must check it first.
    ''' </summary>
    Private f_dtBR As DataTable
    ''' <summary>
    ''' Starting at String.Empty rather than Nothing lets string methods be called on it without a
    ''' null check.
    ''' </summary>
    Private fs_JointInvNo As String = String.Empty
    Private fbIsDraftInv As Boolean = False
    Private fs_OtherFilter As String = String.Empty

    ''' <summary>
    ''' The field initializers above run inside this constructor, after the base Page constructor
    ''' and before any page event.
    ''' </summary>
    Public Sub New()
    End Sub

#Region " Web Form Designer Generated Code "

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

End Class
