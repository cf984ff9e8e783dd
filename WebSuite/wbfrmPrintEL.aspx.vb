#Region "Namespaces"

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.web.UI.HtmlControls
Imports System.Web
Imports System.math

#End Region

''' <summary>
''' Builds a printable expense-log report for one employee, vendor or project picked in session
''' state, with a company header, a data grid and a totals row. Page_Load fills the header and grid
''' on the first request, and gridELPrint_SortCommand rebuilds the same query with a new ORDER BY
''' when a column header is clicked. Both read the WHERE filter, view mode, custom labels,
''' connection and permission flag from Session, and both add a totals row built from separate SUM
''' queries. The sort handler keeps the last sort field and direction in Session so that repeated
''' clicks toggle the order.
''' </summary>
Public Class wbfrmPrintEL
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The view mode is found by comparing ViewBy with the custom label texts themselves, so
        ' they must hold identical strings; any other value falls through to the project branch.
        Dim sViewBy As String = Session("ViewBy")
        Dim sEmployeeLabel As String = Session("gs_Employee_CusLabels_0")
        Dim sProjectLabel As String = Session("gs_Project_CusLabels_0")
        Dim sVendorLabel As String = Session("VNDRCustonLabel")

        Dim sEmpFilter As String = ""

        If Not Page.IsPostBack Then
            Try
                lnkShowMemos.Attributes.Add("href", "javascript:PrintELReport('EL2')")
                lblCoName.Text = Session("gs_CoName")
                lblAddress.Text = Session("gs_CoAddress")
                lblCity.Text = Session("gs_CoCity") & ", " & Session("gs_CoState") & " " & Session("gs_CoZip")

                ' Appending "" turns a missing session value into an empty string before Trim, so
                ' an absent phone leaves the label blank. CDbl throws on text that is not a
                ' number, and the outer Catch reports it; 5551234567 formats as (555)-123-4567.
                If Trim(Session("gs_CoPhone") & "") <> "" Then
                    lblPhone.Text = "Tel: " + Format(CDbl(Session("gs_CoPhone")), "(###)-###-####")
                End If
                If Trim(Session("gs_CoFax") & "") <> "" Then
                    lblFax.Text = "Fax " + Format(CDbl(Session("gs_CoFax")), "(###)-###-####")
                End If
                lblPrintedOn.Text = "Printed on: " + Today

                lblID.Text = Session("ItemID")
                ' In employee and vendor views ItemID is looked up in the Employee table, and the
                ' ID label becomes the ID followed by the first and last name.
                If sViewBy = sEmployeeLabel Or sViewBy = sVendorLabel Then

                    Dim strEmpLName As String
                    ' Doubling single quotes keeps an apostrophe in the ID inside the SQL string
                    ' literal.
                    strEmpLName = "SELECT EmpFName + ' ' + EmpLName as ID FROM Employee WHERE EmployeeID='" & Replace(lblID.Text, "'", "''") & "'"
                    strEmpLName = gf_ExecuteQueryScalar(strEmpLName, Session("cnGlobal"))
                    lblID.Text = Session("ItemID") & " " & strEmpLName
                    If sViewBy = sVendorLabel Then
                        lblEmpProj.Text = sVendorLabel
                        lblReportTitle.Text = sVendorLabel & " Expense Records"
                    Else
                        lblEmpProj.Text = sEmployeeLabel
                        lblReportTitle.Text = sEmployeeLabel & " Expense Records"
                    End If
                Else
                    lblProjName.Visible = True
                    lblProjName.Text = sProjectLabel & " Name"
                    lblProjNameText.Visible = True

                    lblEmpProj.Text = sProjectLabel
                    lblReportTitle.Text = sProjectLabel & " Expense Records"
                    ' This lookup has its own empty Catch, so if the name query fails the name
                    ' stays blank and the rest of the report still renders.
                    Try 'Getting the Project Name
                        Dim strProjName As String
                        strProjName = "SELECT ProjectName FROM Project WHERE ProjectID='" & Replace(lblID.Text, "'", "''") & "'"
                        lblProjNameText.Text = gf_ExecuteQueryScalar(strProjName, Session("cnGlobal"))
                    Catch
                    End Try

                End If

                ' EL_Where is appended directly after FROM ExpenseLog, so it supplies the whole
                ' WHERE clause. The ID column shows projects in employee and vendor views and
                ' employees in project view.
                Dim sSQL As String = Session("EL_Where")
                If sViewBy = sEmployeeLabel Or sViewBy = sVendorLabel Then
                    ' ELReimbAmt is zero for paid rows because ABS(1-ABS(ELPaid)) is 0 when ELPaid
                    ' is 1 or -1. With Reimbursable -1, 2 units at 15 and ELPaid 0, it gives
                    ' -1*-1*2*15*1 = 30.
                    sSQL = "SELECT ELDate, ProjectID as ID, ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt FROM ExpenseLog " & sSQL
                Else
                    sSQL = "SELECT ELDate, EmployeeID as ID,  ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt  FROM ExpenseLog " & sSQL
                End If

                ' When giELReadAllEmpData is False, the rows and the totals below are limited to
                ' the signed-in user's EmployeeID. The filter starts with AND, so EL_Where must
                ' already hold a WHERE condition.
                If Session("giELReadAllEmpData") = False Then Session("gs_EmpFilter") = "AND (EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') " Else Session("gs_EmpFilter") = ""
                sEmpFilter = Session("gs_EmpFilter")
                ' fs_OrderByEL sets only the first ordering, and the sort handler builds its own
                ' ORDER BY instead.
                sSQL += Session("gs_EmpFilter") & Session("fs_OrderByEL") & ";" 'Limits it by security even when is from DII or Invoicin module.

                Dim dt As New DataTable
                Dim cnGlobal As OleDbConnection = Session("cnGlobal")
                dt = gf_GetDataTable(cnGlobal, sSQL, 0, 10, Session("MaximumRecords"), True)
                'DataGrid Total
                Dim strSelected As String
                ' The totals come from SUM queries over the same WHERE clause and employee filter,
                ' not from the rows in dt, so they do not depend on how gf_GetDataTable fills the
                ' table.
                sSQL = "SELECT SUM(ExpenseLog.ELchgAmt) FROM ExpenseLog " & Session("EL_Where") & sEmpFilter & ";"
                strSelected = gf_ExecuteQueryScalar(sSQL, Session("cnGlobal"))
                Dim dtRow As DataRow
                ' The totals row is a new row of dt, and any column not set here stays DBNull, so
                ' only the description, charge and reimbursable cells show values.
                dtRow = dt.NewRow

                ' If the scalar result is empty the cell stays blank; otherwise the sum is
                ' formatted to the session's No_Decimals places.
                If strSelected <> "" Then
                    strSelected = FormatNumber(strSelected, Session("No_Decimals"))
                    dtRow("ELchgAmt") = strSelected
                End If
                sSQL = "SELECT SUM(-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELSumReimbAmt FROM ExpenseLog " & Session("EL_Where") & sEmpFilter & ";"

                strSelected = gf_ExecuteQueryScalar(sSQL, Session("cnGlobal"))

                If strSelected <> "" Then
                    strSelected = FormatNumber(strSelected, Session("No_Decimals"))
                    dtRow("ELReimbAmt") = strSelected
                End If

                ' The description cell carries HTML markup so that the totals row shows a bold,
                ' right-aligned label.
                dtRow("ELDescription") = ("<B><p align=""right"">Total(s) :</B>")
                dt.Rows.Add(dtRow)

                'End of Total DataGrid

                gridELPrint.DataSource = dt
                gridELPrint.DataBind()
            Catch ex As Exception
                ' Any failure during header or grid setup is written into the response instead of
                ' being raised, and the grid is left unbound.
                Response.Write("An error occured while intializing report. Error: " & ex.Message)
            End Try
        End If
    End Sub

    ' Populate the grid with the data matching the sort criteria.
    '------------------------------------------------------------
    Protected Sub gridELPrint_SortCommand( _
        ByVal source As Object, _
        ByVal e As DataGridSortCommandEventArgs) _
        Handles gridELPrint.SortCommand
        Dim sSQL As String
        Dim sSortExpression As String
        Dim sOrderBy As String
        Dim dt As DataTable
        Dim strSelected As String
        Dim sViewBy As String = Session("ViewBy")
        Dim sEmployeeLabel As String = Session("gs_Employee_CusLabels_0")
        Dim sProjectLabel As String = Session("gs_Project_CusLabels_0")
        Dim sVendorLabel As String = Session("VNDRCustonLabel")

        sSortExpression = e.SortExpression.ToString()
        ' Grid sort keys name the SELECT aliases, so ELReimbAmt is swapped for its underlying
        ' expression, and ID for ProjectID or EmployeeID by view mode, before it goes into ORDER
        ' BY.
        If sSortExpression = "ELReimbAmt" Then
            sSortExpression = "(-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid)))"
        End If
        If sSortExpression = "ID" Then
            If sViewBy = sEmployeeLabel Or sViewBy = sVendorLabel Then
                sSortExpression = "ProjectID"
            Else
                sSortExpression = "EmployeeID"
            End If
        End If

        ''''' to alternate between Asc and Desc
        If Session("fs_LastSortField") = sSortExpression Then
            ' Clicking the same field again flips the direction stored in Session, and a new field
            ' starts ascending. For example, ELDate gives ASC, ELDate again gives DESC, then
            ' ELUnits gives ASC.
            If Session("fs_LastSortOrder") = "ASC" Then
                sOrderBy = sSortExpression & " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                sOrderBy = sSortExpression & " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If
        Else
            sOrderBy = sSortExpression & " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If
        ' The translated expression is stored, so the next comparison matches on it and not on the
        ' grid's alias.
        Session("fs_LastSortField") = sSortExpression

        ' The employee filter is recomputed here with the same rule as Page_Load, so both the rows
        ' and the totals follow the current permission flag.
        If Session("giELReadAllEmpData") = False Then Session("gs_EmpFilter") = "AND (EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') " Else Session("gs_EmpFilter") = ""

        If sViewBy = sEmployeeLabel Or sViewBy = sVendorLabel Then
            sSQL = "SELECT ELDate, ProjectID as ID, ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt FROM ExpenseLog "
            sSQL += Session("EL_Where") & " " & Session("gs_EmpFilter") & " ORDER BY " & sOrderBy & ";"
            ' Column 1's sort key is set to the real column name, so later clicks on it arrive
            ' already translated.
            gridELPrint.Columns.Item(1).SortExpression = "ProjectID"
        Else
            sSQL = "SELECT ELDate, EmployeeID as ID,  ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt  FROM ExpenseLog "
            sSQL += Session("EL_Where") & " " & Session("gs_EmpFilter") & " ORDER BY " & sOrderBy & ";"
            gridELPrint.Columns.Item(1).SortExpression = "EmployeeID"
        End If


        dt = New DataTable
        Dim cnGlobal As OleDbConnection = Session("cnGlobal")
        dt = gf_GetDataTable(cnGlobal, sSQL, 0, 10, Session("MaximumRecords"), True)

        'DataGrid Total
        sSQL = "SELECT SUM(ExpenseLog.ELchgAmt) FROM ExpenseLog " & Session("EL_Where") & " " & Session("gs_EmpFilter") & ";"

        ' The totals row is rebuilt exactly as in Page_Load, from SUM queries that use the
        ' recomputed employee filter.
        strSelected = gf_ExecuteQueryScalar(sSQL, Session("cnGlobal"))
        Dim dtRow As DataRow
        dtRow = dt.NewRow
        If strSelected <> "" Then
            strSelected = FormatNumber(strSelected, Session("No_Decimals"))
            dtRow("ELchgAmt") = strSelected
        End If
        sSQL = "SELECT SUM(-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELSumReimbAmt FROM ExpenseLog " & Session("EL_Where") & " " & Session("gs_EmpFilter") & ";"

        strSelected = gf_ExecuteQueryScalar(sSQL, Session("cnGlobal"))

        If strSelected <> "" Then
            strSelected = FormatNumber(strSelected, Session("No_Decimals"))
            dtRow("ELReimbAmt") = strSelected
        End If


        dtRow("ELDescription") = ("<B><p align=""right"">Total(s) :</B>")
        dt.Rows.Add(dtRow)
        'End of Total DataGrid


        gridELPrint.DataSource = dt
        gridELPrint.DataBind()
    End Sub

End Class
