' Declares part of a partial ASP.NET page class for employee data entry: server controls for sick,
' per-day, per-week, other, overtime, reminder and comp-time fields, plus per-request fields. It
' holds no logic of its own, only the members the rest of the class works with.
Imports System.Math
Imports System.Data
Imports System.Web.UI  
Imports System.Web.UI.WebControls  
Imports System.Data.SqlClient 
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared.CrCacheItemPriority
Imports CrystalDecisions.Shared
Imports JayRock.Json
Imports System.Web.Script


Partial Public Class Employee_Employee
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' WithEvents on each control lets methods bind to that control's events through Handles
    ''' clauses.
    ''' </summary>
    Protected WithEvents txtEmpSick As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label76 As System.Web.UI.WebControls.Label
    Protected WithEvents Label77 As System.Web.UI.WebControls.Label
    Protected WithEvents Label78 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpPerDay As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label79 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpPerWeek As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label80 As System.Web.UI.WebControls.Label
    Protected WithEvents Label81 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpOther5 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblEmpOther3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpOther4 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpOther4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEmpOther3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblEmpOther5 As System.Web.UI.WebControls.Label
    Protected WithEvents chkEmpDate As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkEmpAutoOvertime As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtEmpRemindMess As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCTHrs As System.Web.UI.WebControls.Label
    Protected WithEvents txtCTHrs As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCTFrequency As System.Web.UI.WebControls.Label
    Protected WithEvents ddCTFreq As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Panel5 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Despite its txt prefix this is a HiddenField, so its Value goes to the browser and back with
    ''' each postback rather than showing as an input box.
    ''' </summary>
    Protected WithEvents txtDecPlaces As System.Web.UI.WebControls.HiddenField
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' A class-level Dim makes these fields Private. A new page instance is built for each request,
    ''' so their values do not survive a postback and start at defaults (0, Date.MinValue, Nothing).
    ''' </summary>
    Dim fs_MaxRecords As Integer
    Dim todayDate As Date
    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until an array is assigned to it.
    ''' </summary>
    Dim TempDate() As String
    ''' <summary>
    ''' These dates are held as String, so any comparison or date arithmetic needs a parse first.
    ''' </summary>
    Dim ls_empHireDate As String
    Dim ls_empRaiseDate As String
    Dim ls_empReleaseDate As String
    Dim ls_empDate As String
    Dim ls_empImpDate As String
    Dim fsLastNSS As String

#Region " Code Added on 6-May-2010"

    ''' <summary>
    ''' A second HtmlForm field alongside form1, bound by its ID to a control in the markup.
    ''' </summary>
    Protected WithEvents Form2 As System.Web.UI.HtmlControls.HtmlForm

#End Region

End Class
