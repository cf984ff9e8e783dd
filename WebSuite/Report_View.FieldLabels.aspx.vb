' The page class turns raw column names and stored codes into readable labels, and attaches a
' Crystal Reports viewer to a report document kept in session state. fp_MakeEasyFieldName maps a
' field name to a display label, and for a few fields the table name changes the label.
' fp_MakeEasyFieldValue turns stored flag and code values into words. The two mapping functions
' share no state with each other or with the viewer. The viewer's DataBinding event calls
' fp_ReLinkReport, which reads the report from session, so a ReportDocument has to be stored under
' "currentReport" or "crReportDocument" before the viewer binds.
Imports System
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports tempuri.org
Imports System.Security.Cryptography

Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Web

Partial Public Class Report_View
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Matches the field name without regard to case or surrounding spaces, but compares TableName
    ''' exactly, so the table name has to be uppercase, as in "TIMEENTRY". No return type is
    ''' declared, so the result is an Object holding a String. Neither ByRef argument is changed.
    ''' For example, " teDate " with TableName "TIMEEXPENSE" gives "Time &amp; ExpenseLog Date".
    ''' </summary>
    Public Function fp_MakeEasyFieldName(ByRef FilterName As String, ByRef TableName As String)

        Dim strFilterName, strFilterNewName As String

        Try

            ' The trimmed, uppercased copy is compared to uppercased literals, so "empdatehired"
            ' and "EmpDateHired" both match. FilterName itself keeps its original form for the
            ' fallback result.
            strFilterName = FilterName.Trim.ToUpper

            If strFilterName = "ClientSince".ToUpper Then
                strFilterNewName = "Client Since"
            ElseIf strFilterName = "EmpDateHired".ToUpper Then
                strFilterNewName = "Date Hired"
            ElseIf strFilterName = "Status".ToUpper Then
                strFilterNewName = "Client Status"
            ElseIf strFilterName = "EmpManager".ToUpper Then
                strFilterNewName = "Employee Manager"
            ElseIf strFilterName = "ELDate".ToUpper Then
                strFilterNewName = "Expense Date"
            ElseIf strFilterName = "PayDate".ToUpper Then
                strFilterNewName = "Payment Date"
            ElseIf strFilterName = "ProjectStartDate".ToUpper Then
                strFilterNewName = "Project Start Date"
            ElseIf strFilterName = "TEDate".ToUpper Then
                ' TEDate is labelled by its table: "TIMEEXPENSE" gives the combined log label, and
                ' any other value, including a lowercase "timeexpense", gives "Time Entry Date".
                If TableName = "TIMEEXPENSE" Then
                    strFilterNewName = "Time & ExpenseLog Date"
                Else
                    strFilterNewName = "Time Entry Date"
                End If
            ElseIf strFilterName = "TransactionDate".ToUpper Then
                strFilterNewName = "Transaction Date"
            ElseIf strFilterName = "InvoiceDate".ToUpper Then
                strFilterNewName = "Invoice Date"
            ElseIf strFilterName = "ActivityID".ToUpper Then
                strFilterNewName = "Activity ID"
            ElseIf strFilterName = "ActivityBillable".ToUpper Then
                strFilterNewName = "Activity Billable"
            ElseIf strFilterName = "AGID".ToUpper Then
                strFilterNewName = "Activity Group"
            ElseIf strFilterName = "BudgetID".ToUpper Then
                strFilterNewName = "Budget ID"
            ElseIf strFilterName = "ClientID".ToUpper Then
                strFilterNewName = "Client ID"
            ElseIf strFilterName = "ClientZip".ToUpper Then
                strFilterNewName = "Client Zip Code"
            ElseIf strFilterName = "CGID".ToUpper Then
                strFilterNewName = "Client Group"
            ElseIf strFilterName = "EmpDepartment".ToUpper Then
                strFilterNewName = "Employee Department"
            ElseIf strFilterName = "EmpTitle".ToUpper Then
                strFilterNewName = "Employee Title"
            ElseIf strFilterName = "EGID".ToUpper Then
                strFilterNewName = "Employee Group"
            ElseIf strFilterName = "ExpID".ToUpper Then
                strFilterNewName = "Expense ID"
            ElseIf strFilterName = "XGID".ToUpper Then
                strFilterNewName = "Expense Group"
            ElseIf strFilterName = "ELBillable".ToUpper Then
                strFilterNewName = "Expense Billable"
            ElseIf strFilterName = "ELBilled".ToUpper Then
                strFilterNewName = "Expense Billed Status"
            ElseIf strFilterName = "ELFlag1".ToUpper Then
                strFilterNewName = "Expense Log Flag 1"
            ElseIf strFilterName = "ELFlag2".ToUpper Then
                strFilterNewName = "Expense Log Flag 2"
            ElseIf strFilterName = "ELFlag3".ToUpper Then
                strFilterNewName = "Expense Log Flag 3"
            ElseIf strFilterName = "ELPosted".ToUpper Then
                strFilterNewName = "Expense Approved"
            ElseIf strFilterName = "ProjectID".ToUpper Then
                strFilterNewName = "Project ID"
            ElseIf strFilterName = "FSID".ToUpper Then
                strFilterNewName = "Fee Schedule ID"
            ElseIf strFilterName = "PayID".ToUpper Then
                strFilterNewName = "Payment ID"
            ElseIf strFilterName = "PayRetainer".ToUpper Then
                strFilterNewName = "Payment Retainer"
            ElseIf strFilterName = "ProjectConType".ToUpper Then
                strFilterNewName = "Contract Type"
            ElseIf strFilterName = "ProjectStatus".ToUpper Then
                strFilterNewName = "Project Status"
            ElseIf strFilterName = "PGID".ToUpper Then
                strFilterNewName = "Project Group"
            ElseIf strFilterName = "TEBill".ToUpper Then
                ' Here the test runs the other way from TEDate: only "TIMEENTRY" gives the
                ' time-entry label, and every other table name, including an empty one, gives the
                ' Time/Expense label. The same pattern repeats for TEBillStatus, TEPosted and the
                ' three TE flags below.
                If TableName = "TIMEENTRY" Then
                    strFilterNewName = "Time Entry Billable"
                Else
                    strFilterNewName = "Time/Expense Billable"
                End If
            ElseIf strFilterName = "TEBillStatus".ToUpper Then
                If TableName = "TIMEENTRY" Then
                    strFilterNewName = "Time Entry Bill Status"
                Else
                    strFilterNewName = "Time/Expense Bill Status"
                End If
            ElseIf strFilterName = "EmployeeID".ToUpper Then
                ' Within the PROJECT table, EmployeeID is labelled as the project manager; in any
                ' other table it is labelled as a plain employee ID.
                If TableName = "PROJECT" Then
                    strFilterNewName = "Project Manager"
                Else
                    strFilterNewName = "Employee ID"
                End If
            ElseIf strFilterName = "TEXtraWork".ToUpper Then
                strFilterNewName = "Extra Work"
            ElseIf strFilterName = "TEPosted".ToUpper Then
                If TableName = "TIMEENTRY" Then
                    strFilterNewName = "Time Entry Approved"
                Else
                    strFilterNewName = "Time/Expense Approved"
                End If
            ElseIf strFilterName = "TEFlag1".ToUpper Then
                If TableName = "TIMEENTRY" Then
                    strFilterNewName = "Time Entry Flag 1"
                Else
                    strFilterNewName = "Time/Expense Flag 1"
                End If
            ElseIf strFilterName = "TEFlag2".ToUpper Then
                If TableName = "TIMEENTRY" Then
                    strFilterNewName = "Time Entry Flag 2"
                Else
                    strFilterNewName = "Time/Expense Flag 2"
                End If
            ElseIf strFilterName = "TEFlag3".ToUpper Then
                If TableName = "TIMEENTRY" Then
                    strFilterNewName = "Time Entry Flag 3"
                Else
                    strFilterNewName = "Time/Expense Flag 3"
                End If
            ElseIf strFilterName = "TEOT".ToUpper Then
                strFilterNewName = "Overtime"
            ElseIf strFilterName = "TransactionInvNum".ToUpper Then
                strFilterNewName = "Invoice Number"
            ElseIf strFilterName = "ParentProjectID".ToUpper Then
                strFilterNewName = "Parent Project ID"
            ElseIf strFilterName = "EmpOther1".ToUpper Or strFilterName = "EmpOther2".ToUpper Or strFilterName = "EmpOther3".ToUpper Or strFilterName = "EmpOther4".ToUpper Or strFilterName = "EmpOther5".ToUpper Then
                ' The digit is the last character of the trimmed copy, so "EmpOther3" gives
                ' "Employee Other 3".
                strFilterNewName = "Employee Other " & strFilterName.Substring(strFilterName.Length - 1, 1)
            ElseIf strFilterName = "ClientOther1".ToUpper Or strFilterName = "ClientOther2".ToUpper Or strFilterName = "ClientOther3".ToUpper Or strFilterName = "ClientOther4".ToUpper Or strFilterName = "ClientOther5".ToUpper Then
                ' The trailing digit is carried over in the same way, so "ClientOther4" gives
                ' "Client Other 4".
                strFilterNewName = "Client Other " & strFilterName.Substring(strFilterName.Length - 1, 1)
            ElseIf strFilterName = "ProjectOther1".ToUpper Or strFilterName = "ProjectOther2".ToUpper Or strFilterName = "ProjectOther3".ToUpper Or strFilterName = "ProjectOther4".ToUpper Or strFilterName = "ProjectOther5".ToUpper Or strFilterName = "ProjectOther6".ToUpper Or strFilterName = "ProjectOther7".ToUpper Then
                ' Project fields run from 1 to 7, while the employee and client groups stop at 5.
                ' A name such as "ProjectOther8" falls through to the unchanged-name branch.
                strFilterNewName = "Project Other " & strFilterName.Substring(strFilterName.Length - 1, 1)
            ElseIf strFilterName = "PayMethod".ToUpper Then
                strFilterNewName = "Payment Method"
            Else
                ' Unrecognised names come back exactly as passed in, with the original case and
                ' any spaces, not the trimmed uppercase copy.
                strFilterNewName = FilterName
            End If

            'Return
            fp_MakeEasyFieldName = strFilterNewName

        Catch ex As Exception
            ' The catch is reached when FilterName is Nothing, because Trim throws. The same
            ' Nothing is returned, so callers can get Nothing back.
            fp_MakeEasyFieldName = FilterName
        End Try

    End Function

    ''' <summary>
    ''' The field name is matched without regard to case, but Value is compared exactly as given.
    ''' For yes/no fields a stored "-1" means true. Any other value, including "0", "1", an empty
    ''' string or Nothing, gives the negative label. Fields with no mapping return Value unchanged.
    ''' </summary>
    Public Function fp_MakeEasyFieldValue(ByRef FieldName As String, ByRef Value As String)

        Dim strFieldName, strValue, strReturn As String

        Try

            strFieldName = FieldName.Trim.ToUpper

            If strFieldName = "PAYMETHOD" Then

                ' Only the value is used here; it is not trimmed, so " 1" does not match "1" and
                ' comes back as is.
                strValue = Value

                ' Codes "1" to "9" and "A" are matched exactly. A lowercase "a" or an unlisted
                ' code falls to Case Else and is returned unchanged.
                Select Case strValue
                    Case "1"
                        strReturn = "Check"
                    Case "2"
                        strReturn = "Cash"
                    Case "3"
                        strReturn = "Credit"
                    Case "4"
                        strReturn = "Writeoff"
                    Case "5"
                        strReturn = "Other"
                    Case "6"
                        strReturn = "Debit"
                    Case "7"
                        strReturn = "Credit Card"
                    Case "8"
                        strReturn = "EFT"
                    Case "9"
                        strReturn = "Money Order"
                    Case "A"
                        strReturn = "Use Retainer"
                    Case Else
                        strReturn = Value
                End Select

            ElseIf strFieldName = "TEBILL" Then
                ' Only "-1" counts as billable, so a stored "1" is shown as "Non-Billable".
                If Value = "-1" Then
                    strReturn = "Billable"
                Else
                    strReturn = "Non-Billable"
                End If
            ElseIf strFieldName = "ActivityBillable".ToUpper Then
                If Value = "-1" Then
                    strReturn = "Billable"
                Else
                    strReturn = "Non-Billable"
                End If
            ElseIf strFieldName = "ELBillable".ToUpper Then
                If Value = "-1" Then
                    strReturn = "Billable"
                Else
                    strReturn = "Non-Billable"
                End If
            ElseIf strFieldName = "ELBilled".ToUpper Then
                ' Bill status uses a letter, not a number: only an uppercase "P" shows as
                ' "Billed", and every other value, including "p" or an empty string, shows as
                ' "Un-Billed".
                If Value = "P" Then
                    strReturn = "Billed"
                Else
                    strReturn = "Un-Billed"
                End If
            ElseIf strFieldName = "ELPosted".ToUpper Then
                If Value = "-1" Then
                    strReturn = "Yes"
                Else
                    strReturn = "No"
                End If
            ElseIf strFieldName = "PayRetainer".ToUpper Then
                If Value = "-1" Then
                    strReturn = "Yes"
                Else
                    strReturn = "No"
                End If
            ElseIf strFieldName = "TEBillStatus".ToUpper Then
                ' This follows the same "P" rule as ELBilled for the time-entry bill status.
                If Value = "P" Then
                    strReturn = "Billed"
                Else
                    strReturn = "Un-Billed"
                End If
            ElseIf strFieldName = "TEXtraWork".ToUpper Then
                If Value = "-1" Then
                    strReturn = "Yes"
                Else
                    strReturn = "No"
                End If
            ElseIf strFieldName = "TEPosted".ToUpper Then
                If Value = "-1" Then
                    strReturn = "Yes"
                Else
                    strReturn = "No"
                End If
            ElseIf strFieldName = "TEOT".ToUpper Then
                ' Overtime uses the "-1" yes/no rule, like the other flags in this branch chain.
                If Value = "-1" Then
                    strReturn = "Yes"
                Else
                    strReturn = "No"
                End If
            Else
                ' Field names with no mapping, including those that fp_MakeEasyFieldName does
                ' label, pass their value through unchanged.
                strReturn = Value
            End If

            fp_MakeEasyFieldValue = strReturn

        Catch ex As Exception
            ' This is reached when FieldName is Nothing. The raw Value is returned, which may
            ' itself be Nothing.
            fp_MakeEasyFieldValue = Value
        End Try

    End Function


    ''' <summary>
    ''' The report source is set again from session on each bind, so the viewer shows whichever
    ''' document is in session at that moment.
    ''' </summary>
    Protected Sub CrystalReportViewer1_DataBinding(sender As Object, e As EventArgs) Handles CrystalReportViewer1.DataBinding
        fp_ReLinkReport()
    End Sub

    ''' <summary>
    ''' This handler takes no action on drill-down. The remaining empty handlers below do the same
    ''' for their events.
    ''' </summary>
    Protected Sub CrystalReportViewer1_Drill(ByVal source As Object, ByVal e As CrystalDecisions.Web.DrillEventArgs) Handles CrystalReportViewer1.Drill

    End Sub

    Protected Sub CrystalReportViewer1_DrillDownSubreport(ByVal source As Object, ByVal e As CrystalDecisions.Web.DrillSubreportEventArgs) Handles CrystalReportViewer1.DrillDownSubreport


    End Sub

    Protected Sub CrystalReportViewer1_Load(sender As Object, e As EventArgs) Handles CrystalReportViewer1.Load
        ' The button that toggles the parameter panel is hidden each time the viewer loads, so
        ' users cannot open the parameter panel from the toolbar.
        CrystalReportViewer1.HasToggleParameterPanelButton = False
    End Sub

    Protected Sub CrystalReportViewer1_Navigate(ByVal source As Object, ByVal e As CrystalDecisions.Web.NavigateEventArgs) Handles CrystalReportViewer1.Navigate

    End Sub

    ''' <summary>
    ''' "currentReport" is preferred over "crReportDocument". DirectCast throws InvalidCastException
    ''' if the stored object is not a ReportDocument, while a missing key casts to Nothing without
    ''' error.
    ''' </summary>
    Protected Sub fp_ReLinkReport()

        If Session("currentReport") IsNot Nothing Then
            Me.CrystalReportViewer1.ReportSource = DirectCast(Session("currentReport"), CrystalDecisions.CrystalReports.Engine.ReportDocument)
        Else
            ' If "crReportDocument" is also absent, ReportSource is set to Nothing and the viewer
            ' has no report to show.
            Me.CrystalReportViewer1.ReportSource = DirectCast(Session("crReportDocument"), CrystalDecisions.CrystalReports.Engine.ReportDocument)
        End If

    End Sub

    ''' <summary>
    ''' Report-part bookmark navigation is wired to the viewer but adds no behaviour of its own.
    ''' </summary>
    Protected Sub CrystalReportViewer1_ReportPartBookmarkNavigation(source As Object, e As ReportPartBookmarkNavigationEventArgs) Handles CrystalReportViewer1.ReportPartBookmarkNavigation

    End Sub

    Protected Sub CrystalReportViewer1_ReportRefresh(ByVal source As Object, ByVal e As CrystalDecisions.Web.ViewerEventArgs) Handles CrystalReportViewer1.ReportRefresh

    End Sub

    ''' <summary>
    ''' Search, like refresh and zoom around it, is handled by the viewer alone; these handlers run
    ''' no code.
    ''' </summary>
    Protected Sub CrystalReportViewer1_Search(ByVal source As Object, ByVal e As CrystalDecisions.Web.SearchEventArgs) Handles CrystalReportViewer1.Search

    End Sub

    Protected Sub CrystalReportViewer1_ViewZoom(ByVal source As Object, ByVal e As CrystalDecisions.Web.ZoomEventArgs) Handles CrystalReportViewer1.ViewZoom

    End Sub

End Class
