' Holds the server-side state for an ASP.NET page class that implements IRequiresSessionState,
' which gives it read and write access to session state. The class keeps working fields (a
' DataTable, a record count, date holders and string date fields) alongside protected WithEvents
' references to web controls: a DataGrid, paired link and image buttons, labels, text boxes, check
' boxes, reminder drop-down lists, panels, hidden fields and forms. ASP.NET builds a new page
' instance for each request, so none of these fields carries a value from one request to the next
' unless it is stored in view state, session or the controls themselves.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports dbconnectionDLL
Imports BusLog.Base
Imports BusLog.Employee
Imports administration
Imports BusLog.Prospect
Imports BusLog.Activity
Imports BQMailConfig.Company
Imports BQMailConfig.Emailer
Imports System.Data.SqlClient
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Partial Class Vendor_Vendor
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
#Region "Private variable declaration"

    ''' <summary>
    ''' Created empty along with each page instance, so it starts with no columns or rows on every
    ''' request.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' An Integer field, so it reads zero until something assigns it.
    ''' </summary>
    Dim fs_MaxRecords As Integer
    Dim todayDate As Date
    ''' <summary>
    ''' A string array that stays Nothing until it is assigned, so indexing it before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Dim TempDate As String()
    ''' <summary>
    ''' A Date value type, so it is never Nothing and holds Date's default value until it is
    ''' assigned.
    ''' </summary>
    Dim ls_empHireDate As Date
    ''' <summary>
    ''' One statement declares four String fields, and each one starts as Nothing rather than an
    ''' empty string.
    ''' </summary>
    Dim ls_empRaiseDate, ls_empReleaseDate, ls_empDate, ls_empImpDate As String
#End Region

#Region "Declaration "

  ''' <summary>
  ''' WithEvents lets Handles clauses bind to this control's events, and assigning a new object to
  ''' the field moves those handlers to the new control.
  ''' </summary>
  Protected WithEvents gridEmp As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lnkClose As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancel As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNew As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCovertToEmp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpBR As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label37 As System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpCR As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label39 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpCROT As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label43 As System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As System.Web.UI.WebControls.Label
    Protected WithEvents lblOverHeadMult As System.Web.UI.WebControls.Label
    Protected WithEvents txtOverHeadMult As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label27 As System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents Label64 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These six drop-down lists are declared as two name-matched day, month and year triples, one
    ''' with the Nxt prefix and one without.
    ''' </summary>
    Protected WithEvents ddNxtRemindYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddNxtRemindDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddRemindMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddNxtRemindMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddRemindDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddRemindYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label65 As System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A CheckBox's Checked value is restored across postbacks from the submitted form.
    ''' </summary>
    Protected WithEvents chkEmpRemind As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label69 As System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpDetFName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label71 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpRelation As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label72 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpPh As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label80 As System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpOther5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblEmpOther3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpOther4 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpOther4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEmpOther3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblEmpOther5 As System.Web.UI.WebControls.Label
    Protected WithEvents chkEmpDate As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtEmpRemindMess As System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel5 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Despite their btn prefix, these three fields are typed as Panel, so they have no Click event
    ''' to handle and act only as containers.
    ''' </summary>
    Protected WithEvents btnEmpRate As System.Web.UI.WebControls.Panel
    Protected WithEvents btnEmpDetail As System.Web.UI.WebControls.Panel
    Protected WithEvents btnEmpGeneral As System.Web.UI.WebControls.Panel
  Protected WithEvents Panel4 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' HiddenField values go to the browser and come back on postback, so the client can read and
    ''' change them.
    ''' </summary>
    Protected WithEvents Hidden3 As System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Despite its txt prefix, this is a HiddenField, so its value is a string in the Value
    ''' property, not in a Text property.
    ''' </summary>
    Protected WithEvents txtDecPlaces As System.Web.UI.WebControls.HiddenField
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Form2 As System.Web.UI.HtmlControls.HtmlForm
    Private designerPlaceholderDeclaration As System.Object
#End Region

End Class
