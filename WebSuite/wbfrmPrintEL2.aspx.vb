Option Strict Off
Imports System.Data.OleDb
''' <summary>
''' Renders a printable expense-log report for one employee, vendor or project, using only values
''' that earlier pages left in session state. Page_Load fills a company header from session and
''' looks up the item's name. It then builds the ExpenseLog query from the stored WHERE clause plus
''' an optional per-user filter, and binds the rows with a totals row appended. The sort handler
''' rebuilds the same query with an ORDER BY that toggles between ascending and descending, keeping
''' the last field and direction in session. Each bound data row has its tenth cell passed through
''' CRTF2Text before display.
''' </summary>
Public Class wbfrmPrintEL2
        Inherits System.Web.UI.Page


        Protected WithEvents lblCoName As System.Web.UI.WebControls.Label
        Protected WithEvents Label2 As System.Web.UI.WebControls.Label
        Protected WithEvents Label1 As System.Web.UI.WebControls.Label
        Protected WithEvents lblProjName As System.Web.UI.WebControls.Label
        Protected WithEvents lblProjNameText As System.Web.UI.WebControls.Label
        Protected WithEvents lblID As System.Web.UI.WebControls.Label
        Protected WithEvents lblEmpProj As System.Web.UI.WebControls.Label
    Protected WithEvents lblPrintedOn As System.Web.UI.WebControls.Label
    Protected WithEvents lblReportTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblFax As System.Web.UI.WebControls.Label
    Protected WithEvents lblPhone As System.Web.UI.WebControls.Label
    Protected WithEvents lblCity As System.Web.UI.WebControls.Label
    Protected WithEvents lblAddress As System.Web.UI.WebControls.Label
    Protected WithEvents gridELPrint As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ViewBy is compared against the custom employee, project and vendor labels throughout;
        ' matching the employee or vendor label means the ID is an EmployeeID, and anything else
        ' treats it as a ProjectID.
        Dim ViewBy As String = Session("ViewBy")
        Dim Employee_CusLabels_0 As String = Session("gs_Employee_CusLabels_0")
        Dim Project_CusLabels_0 As String = Session("gs_Project_CusLabels_0")
        Dim VNDRCustonLabel As String = Session("VNDRCustonLabel")
        Dim WhereSub As String = ""

        ' Only the first request builds the report here; sort postbacks are handled by
        ' gridELPrint_SortCommand, which rebinds the grid on its own.
        If Not Page.IsPostBack Then

            Try

                'Fill in some fields at the top of the table 

                lblCoName.Text = Session("gs_CoName")
                lblAddress.Text = Session("gs_CoAddress")
                lblCity.Text = Session("gs_CoCity") & ", " & Session("gs_CoState") & " " & Session("gs_CoZip")
                ' A stored phone of 5551234567 formats as (555)-123-4567; a value that cannot
                ' convert to a Double raises and ends in the catch at the bottom, so the grid is
                ' never bound.
                If Trim(Session("gs_CoPhone") & "") <> "" Then lblPhone.Text = "Tel: " & Format(CDbl(Session("gs_CoPhone")), "(###)-###-####")
                If Trim(Session("gs_CoFax") & "") <> "" Then lblFax.Text = "Fax " & Format(CDbl(Session("gs_CoFax")), "(###)-###-####")
                lblPrintedOn.Text = "Printed on: " & DateTime.Today
                lblID.Text = Session("ItemID")
                Dim loSQL, loValue As String
                If ViewBy = Employee_CusLabels_0 Or ViewBy = VNDRCustonLabel Then
                    ' Single quotes in the ID are doubled so the value stays inside the string
                    ' literal; the returned full name is then appended after the ID.
                    loSQL = "SELECT EmpFName + ' ' + EmpLName as ID FROM Employee WHERE EmployeeID='" & Replace(lblID.Text, "'", "''") & "'"
                    loValue = gf_ExecuteQueryScalar(loSQL, Session("cnGlobal"))
                    lblID.Text = Session("ItemID") & " " & loValue
                    If ViewBy = VNDRCustonLabel Then
                        lblEmpProj.Text = VNDRCustonLabel
                        lblReportTitle.Text = VNDRCustonLabel & " Expense Records"
                    Else
                        lblEmpProj.Text = Employee_CusLabels_0
                        lblReportTitle.Text = Employee_CusLabels_0 & " Expense Records"
                    End If

                Else
                    lblProjName.Visible = True
                    lblProjName.Text = Project_CusLabels_0 & " Name"
                    lblProjNameText.Visible = True
                    lblEmpProj.Text = Project_CusLabels_0
                        lblReportTitle.Text = Project_CusLabels_0 & " Expense Records"

                    ' A failed project-name lookup is swallowed so the report still renders, just
                    ' with an empty name.
                    Try
                        loSQL = "SELECT ProjectName FROM Project WHERE ProjectID='" & Replace(lblID.Text, "'", "''") & "'"
                        lblProjNameText.Text = gf_ExecuteQueryScalar(loSQL, Session("cnGlobal"))
                    Catch
                    End Try
                End If

                ' remove sort links on column names if small database is used; the fields are memo and we need a text field to sort on
                Try
                    ' The Try keeps a grid with fewer than ten columns from aborting the whole
                    ' report.
                    If Session("gs_DataProvider") = "SQL" Then gridELPrint.Columns(9).SortExpression = ""
                Catch
                End Try


                ' EL_Where is expected to hold the WHERE clause, since the user filter appended
                ' below begins with AND.
                Dim LSQL As String = Session("EL_Where")
                If ViewBy = Employee_CusLabels_0 Or ViewBy = VNDRCustonLabel Then
                    ' The ELReimbAmt expression yields units times cost only for unpaid
                    ' reimbursable rows: with Reimbursable -1, ELPaid 0, 3 units at 12.5 it gives
                    ' -1*-1*3*12.5*ABS(1-0) = 37.5, while an ELPaid of 1 or -1 makes ABS(1-1)
                    ' zero.
                    LSQL = "SELECT ELDate, ProjectID as ID, ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt, ELMemo FROM ExpenseLog " & LSQL
                Else
                    LSQL = "SELECT ELDate, EmployeeID as ID,  ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt, ELMemo  FROM ExpenseLog " & LSQL
                End If

                ' Users without read-all rights see only rows for their own EmployeeID; the filter
                ' is stored in session so the sort handler and both totals queries apply the same
                ' restriction.
                If Session("giELReadAllEmpData") = False Then
                    Session("gs_EmpFilter") = "AND (EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') "
                Else
                    Session("gs_EmpFilter") = ""
                End If
                WhereSub = Session("gs_EmpFilter")
                ' fs_OrderByEL is appended as is after the filter, so it carries any ordering for
                ' the initial view.
                LSQL = LSQL + (Session("gs_EmpFilter") & Session("fs_OrderByEL") & ";")

                Dim ldt As New DataTable
                ldt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), LSQL, 0, 10, Session("MaximumRecords"), True)

                ' Totals are summed in the database over the WHERE clause and filter rather than
                ' from the DataTable, so they do not depend on how many rows gf_GetDataTable
                ' returned.
                LSQL = "SELECT SUM(ExpenseLog.ELchgAmt) FROM ExpenseLog " & Session("EL_Where") & WhereSub & ";"
                Dim Value As String = gf_ExecuteQueryScalar(LSQL, Session("cnGlobal"))
                ' The totals row takes the table's own schema and is added last, so it prints as
                ' the final grid line with only the description and two amount cells filled.
                Dim lrow As DataRow = ldt.NewRow
                ' An empty result, as when no rows match, leaves the amount cell blank instead of
                ' formatting it.
                If Value <> "" Then
                    Value = FormatNumber(Value, Session.Item("No_Decimals"))
                    lrow("ELchgAmt") = Value
                End If

                LSQL = "SELECT SUM(-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELSumReimbAmt FROM ExpenseLog " & Session("EL_Where") & WhereSub & ";"
                Value = gf_ExecuteQueryScalar(LSQL, Session("cnGlobal"))
                If Value <> "" Then
                    Value = FormatNumber(Value, Session.Item("No_Decimals"))
                    lrow("ELReimbAmt") = Value
                End If
                ' The label carries HTML markup to bold and right-align the text inside the
                ' description cell.
                lrow("ELDescription") = "<B><p align=""right"">Total(s) :</B>"
                ldt.Rows.Add(lrow)
                'update the datagrid
                gridELPrint.DataSource = ldt
                gridELPrint.DataBind()

            Catch lexcept As Exception
                ' Any failure above writes its message into the response and leaves the grid
                ' unbound.
                Response.Write("An error occured while intializing report. Error: " & lexcept.Message)
            End Try
          
        End If
    End Sub

    Private Sub gridELPrint_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridELPrint.ItemDataBound
        ' Header and footer items are skipped; the totals row is an ordinary item, so its empty
        ' memo cell also passes through CRTF2Text.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            e.Item.Cells(9).Text = CRTF2Text(e.Item.Cells(9).Text)
        End If

    End Sub

    Protected Sub gridELPrint_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridELPrint.SortCommand
        Dim ViewBy As String = Session("ViewBy")
        Dim Employee_CusLabels_0 As String = Session("gs_Employee_CusLabels_0")
        Dim Project_CusLabels_0 As String = Session("gs_Project_CusLabels_0")
        Dim VNDRCustonLabel As String = Session("VNDRCustonLabel")
        Dim NewSortField As String = e.SortExpression.ToString()
        Dim SortOrder As String

        ' remove sort links on column names if small database is used; the fields are memo and we need a text field to sort on
        Try
            If Session("gs_DataProvider") = "SQL" Then gridELPrint.Columns(9).SortExpression = ""
        Catch
        End Try

        ' The computed column has no stored field, so its alias is swapped for the full expression
        ' before it goes into ORDER BY.
        If NewSortField = "ELReimbAmt" Then 'sorting by this column
            NewSortField = "(-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid)))"
        End If

        ' The ID alias is likewise replaced by the real column behind it for the current view.
        If NewSortField = "ID" Then ' we want to sort By Project Or Emp ID value on ProjectID Or EmployeeID
            If ViewBy = Employee_CusLabels_0 Or ViewBy = VNDRCustonLabel Then
                NewSortField = "ProjectID"
            Else
                NewSortField = "EmployeeID"
            End If
        End If

        ' Repeated clicks on the same field toggle direction: ELCost first gives "ELCost ASC", the
        ' next click "ELCost DESC", then "ELCost ASC" again, while a different field always starts
        ' ascending. The comparison uses the mapped name, so the ID and reimbursed-amount columns
        ' toggle as well.
        If Session("fs_LastSortField") = NewSortField Then
            If Session("fs_LastSortOrder") = "ASC" Then
                SortOrder = NewSortField + " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                SortOrder = NewSortField + " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If
        Else
            SortOrder = NewSortField + " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If
        Session("fs_LastSortField") = NewSortField

        ' Recomputed here so the rows and both totals share one filter, built from the current
        ' session values.
        If Session("giELReadAllEmpData") = False Then
            Session("gs_EmpFilter") = "AND (EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') "
        Else
            Session("gs_EmpFilter") = ""
        End If

        Dim lstr As String
        If ViewBy = Employee_CusLabels_0 Or ViewBy = VNDRCustonLabel Then
            lstr = "SELECT ELDate, ProjectID as ID, ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt, ELMemo FROM ExpenseLog "
            ' The ORDER BY built here takes the place of the fs_OrderByEL clause used on first
            ' load.
            lstr = lstr + (Session("EL_Where") & " " & Session("gs_EmpFilter") & " ORDER BY " & SortOrder & ";")
            ' Column 1 now sorts on the real field name, so later clicks on it arrive already
            ' mapped.
            gridELPrint.Columns(1).SortExpression = "ProjectID"
        Else
            lstr = "SELECT ELDate, EmployeeID as ID,  ExpID, ELDescription, ELUnits, ELCost, (-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELReimbAmt, ELMarkUp, ELchgAmt, ELMemo  FROM ExpenseLog "
            lstr = lstr + (Session("EL_Where") & " " & Session("gs_EmpFilter") & " ORDER BY " & SortOrder & ";")
            gridELPrint.Columns(1).SortExpression = "EmployeeID"
        End If

        Dim ldt As New DataTable
        ldt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), lstr, 0, 10, Session("MaximumRecords"), True)
        ' The totals and appended totals row are rebuilt just as in Page_Load, because binding the
        ' new table discards the earlier one.
        lstr = "SELECT SUM(ExpenseLog.ELchgAmt) FROM ExpenseLog " & Session("EL_Where") & Session("gs_EmpFilter") & ";"
        Dim Value As String = gf_ExecuteQueryScalar(lstr, Session("cnGlobal"))
        Dim lrow As DataRow = ldt.NewRow
        If Value <> "" Then
            Value = FormatNumber(Value, Session.Item("No_Decimals"))
            lrow("ELchgAmt") = Value
        End If

        lstr = "SELECT SUM(-1*Reimbursable*Elunits*ELcost*ABS(1-ABS(ELPaid))) as ELSumReimbAmt FROM ExpenseLog " & Session("EL_Where") & Session("gs_EmpFilter") & ";"
        Value = gf_ExecuteQueryScalar(lstr, Session("cnGlobal"))
        If Value <> "" Then
            Value = FormatNumber(Value, Session.Item("No_Decimals"))
            lrow("ELReimbAmt") = Value
        End If
        lrow("ELDescription") = "<B><p align=""right"">Total(s) :</B>"
        ldt.Rows.Add(lrow)
        'update the datagrid
        gridELPrint.DataSource = ldt
        gridELPrint.DataBind()
    End Sub
  
End Class
