' Sets up the from/to range inputs on the BReview page for the entry chosen in cmbViewBy, and
' saves that index in session. Indexes 0, 1, 2 and 6 use free-text boxes with list links and
' empty, hidden dropdowns. Indexes 3, 4 and 5 bind both dropdowns to the table from
' ff_Build_ddTables. Index 7 binds them to a fixed list of nine names. ff_Build_ddTables receives
' the user, record limit, provider and connection from session.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Configuration.ConfigurationManager
Imports System.Data.OleDb
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalReports
Imports System.Data
Imports System.Object
Imports System.DBNull
Partial Class BReview
    Inherits System.Web.Ui.Page

#Region "Web Form Designer Generated Code"

#End Region
    ''' <summary>
    ''' Reruns the whole setup on each call, so the current view-by choice and control state always
    ''' decide the visible inputs.
    ''' </summary>
    Private Sub fp_FillFromToCombos()
        Dim ldt_Tmp As DataTable
        Dim ViewBy As Integer

        ViewBy = cmbViewBy.SelectedIndex

        ' Saved before the Select, so the index is stored even when it matches no case, such as -1
        ' with nothing selected.
        Session("ViewBy") = ViewBy

        ' Both dropdowns bind on the ID column by default; case 7 resets this because its string
        ' array has no ID field to bind to.
        cmbFrom.DataValueField = "ID"
        cmbFrom.DataTextField = "ID"

        cmbTo.DataValueField = "ID"
        cmbTo.DataTextField = "ID"

        ' Any earlier typed range is wiped whenever the view changes.
        txtTo.Text = ""
        txtFrom.Text = ""


        ' An unmatched index leaves ldt_Tmp as Nothing, but only indexes 3 to 5 bind it below.
        Select Case ViewBy
            Case 0
                ldt_Tmp = ff_Build_ddTables("Client", chkFilters.Checked, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), Session("cnGlobal"))
            Case 1
                ldt_Tmp = ff_Build_ddTables("Project", chkFilters.Checked, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), Session("cnGlobal"))
            Case 2, 6 'PM
                ldt_Tmp = ff_Build_ddTables("ProjectManager", chkFilters.Checked, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), Session("cnGlobal"))
            Case 3
                ' The group views pass False instead of the filter checkbox, so chkFilters has no
                ' effect on them.
                ldt_Tmp = ff_Build_ddTables("ClientGroup", False, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), Session("cnGlobal"))
            Case 4
                ldt_Tmp = ff_Build_ddTables("ProjectGroup", False, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), Session("cnGlobal"))
            Case 5
                ldt_Tmp = ff_Build_ddTables("ProjectManagerGroup", False, UCase(Session("gs_UserID")), Session("MaximumRecords"), UCase(Session("gs_DataProvider")), Session("cnGlobal"))
            Case 7
                cmbFrom.DataValueField = Nothing
                cmbFrom.DataTextField = Nothing

                cmbTo.DataValueField = Nothing
                cmbTo.DataTextField = Nothing


                'Cycle Status In this Populate Catregory same from Project from Companies
                Dim TMPArray(8) As String

                ' TMPArray(8) declares nine elements, indexes 0 through 8, all filled here.
                TMPArray(0) = "Fixed"
                TMPArray(1) = "Hourly"
                TMPArray(2) = "Hourly Not to Exceed"
                TMPArray(3) = "Marketing"
                TMPArray(4) = "Overhead"
                TMPArray(5) = "Percentage"
                TMPArray(6) = "Recurring"
                TMPArray(7) = "Recurring With Cap"
                TMPArray(8) = "Recurring + Expense"

                cmbFrom.DataSource = TMPArray
                cmbFrom.DataBind()

                cmbTo.DataSource = TMPArray
                cmbTo.DataBind()


        End Select

        ' Indexes 0, 1, 2 and 6 also fetch a table, but it is not bound because those views use
        ' the text boxes.
        If (cmbViewBy.SelectedIndex = 3) Or _
           (cmbViewBy.SelectedIndex = 4) Or _
           (cmbViewBy.SelectedIndex = 5) Then


            cmbFrom.DataSource = ldt_Tmp
            cmbFrom.DataBind()

            cmbTo.DataSource = ldt_Tmp
            cmbTo.DataBind()

        End If

        ' Index 7 falls to the Else branch, so its array-bound dropdowns stay visible.
        If (cmbViewBy.SelectedIndex = 0) Or _
            (cmbViewBy.SelectedIndex = 1) Or _
            (cmbViewBy.SelectedIndex = 2) Or _
            (cmbViewBy.SelectedIndex = 6) Then 'Range

            txtTo.Visible = True
            txtFrom.Visible = True
            cmbFrom.Visible = False
            cmbTo.Visible = False
            LnkListFROM.Visible = True
            LnkListTO.Visible = True

            cmbFrom.Items.Clear()
            cmbTo.Items.Clear()

            ' Setting -1 leaves no item selected in the emptied lists.
            cmbFrom.SelectedIndex = -1
            cmbTo.SelectedIndex = -1

        Else

            cmbFrom.Visible = True
            cmbTo.Visible = True
            txtTo.Visible = False
            txtFrom.Visible = False
            LnkListFROM.Visible = False
            LnkListTO.Visible = False

        End If


    End Sub

End Class
