' Shows one client's billing history (invoices, payments, retainer entries, credits, debits and
' write-offs) in a paged, sortable grid, with a running total. Page_Load checks the session, sets
' labels and loads the record limit on every request, and builds the grid only on the first visit.
' Grid paging, row-count and sort events call fp_FillHistoryGrid again with a page index. That
' method runs a UNION query for the client in Session("cClientID") and binds a DataView whose sort
' order is kept in ViewState. The total is summed into Session("TotAmt") only on the first fill
' and is reused on later postbacks.
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Data.OleDb
Imports System.Drawing
Partial Class ClientHistory
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim l_ds As New DataSet
    ''' <summary>
    ''' Set in Page_Load on every request and passed on to gf_GetDataTable each time the grid is
    ''' filled.
    ''' </summary>
    Dim fs_MaxRecords As Integer
    ''' <summary>
    ''' Only the sort handler sets this, just before refilling. Every other request starts with it
    ''' empty, so fp_FillHistoryGrid reuses the saved sort instead of flipping it.
    ''' </summary>
    Dim sortField As String = String.Empty  ' Identify what it sort by (Clicked header).
    ''' <summary>
    ''' Per page instance; its value is carried between requests in ViewState, so each sort
    ''' click flips it only for the current user's page.
    ''' </summary>
    Dim toggle As Boolean    ' Keep toggle between Asc and Desc order.
    '*******************************************************************
    '
    ' NAME:        Page_Load
    '
    ' PURPOSE:     This procedure is the entry point for the object
    '
    ' PARAMETERS:  Automatically populated
    '
    ' RETURNS:     Nothing
    '
    ' MODIFICATIONS:
    ' 060706 Added right parm to gf_GetSettings calls
    '
    '
    '*******************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ''' **********************************************************************
        ''' Purpose:  Move page loading functions here that need to be done once 
        '''           when the page loads so that they don't interfere with the
        '''           actions that happen in PAGE_PRERENDER
        ''' Inputs:   None
        ''' Returns:  None
        ''' Modification history:
        '''
        ''' Date      Reason
        ''' 03/13/07  Stop event processing if session was lost 
        ''' **********************************************************************

        If Session("ID") <> Session.SessionID Then
            ' An ID stored in Session that differs from the current session's ID, including one
            ' that was never stored, gets only the expiry text. Response.End stops the request, so
            ' no label, grid or handler code runs.
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>" & _
                      "Please login again.")
            Response.End()
        End If

        Me.Page.Title = Session("Client_CustomLabel") & " History"
        lblClientHistory.Text = Session("Client_CustomLabel") & " History"
        ' Appending "" turns a missing label into an empty string, so one test covers both cases.
        ' When a label is set, the fourth grid column's header becomes that label followed by "
        ' ID".
        If Session("gs_Project_CusLabels_0") & "" <> "" Then
            grdClientHistory.Columns(3).HeaderText = Session("gs_Project_CusLabels_0") & " " & "ID"
        End If
        grdClientHistory.ShowFooter = True
        ' Read on every request, as each postback starts a new page instance.
        fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "") 'max records to display
        If Not IsPostBack Then

            ' The total is reset only on the first visit, so the first fill accumulates from zero
            ' and postback refills leave it alone.
            Session("TotAmt") = 0
            fp_FillHistoryGrid()
        Else

        End If
        ' Runs on every request, so the total from Session still shows after sorting or paging,
        ' formatted as currency for the server's culture.
        lblTotAmt.Text = "Total: " & Format(Session("TotAmt"), "C")
    End Sub
    '*******************************************************************
    '
    ' NAME:        fp_FillHistoryGrid
    '
    ' PURPOSE:     This is used for 1) Sort the grid control by selected 
    '                column, 2) set page size and page index.(Paging)
    '
    ' PARAMETERS:  pageNumber - Identified the current page.
    '
    ' RETURNS:     Nothing
    '
    '*******************************************************************
    Private Sub fp_FillHistoryGrid(Optional ByVal PageNumber As Integer = 0)
        Try
            Dim lds_Sort As DataTable = Nothing
            Dim l_dt_Paging As DataSet = New DataSet
            If PageNumber = 0 Then
                grdClientHistory.CurrentPageIndex = 0
            Else
                grdClientHistory.CurrentPageIndex = PageNumber
            End If
            ' The dropdown's selected text value is converted implicitly to the page size, so
            ' every value in ddRows must be numeric.
            grdClientHistory.PageSize = ddRows.SelectedValue

            ' Single quotes in the client ID are doubled before the ID goes into the SQL text,
            ' e.g. A'B becomes A''B. Every branch below appends this same filter.
            Dim ls_where As String = " AND (TransactionTable.ClientID='" & Replace(Session("cClientID") & "", "'", "''") & "') "
            Dim dssql As String = ""

            ' Seven SELECTs with the same seven columns are joined by UNION, which also drops rows
            ' that are identical across all columns. Invoice rows are the unpaid transaction rows
            ' (PayID null) with the billed amount as a positive Amount.
            dssql = "SELECT ' Invoice' AS TranType, TransactionTable.InvoiceDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, TransactionTable.TransactionInvBillAmt AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.TransactionID AS TranID, TransactionTable.ClientID "
            dssql += "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID=Payment.PayID "
            dssql += " WHERE (((TransactionTable.PayID) Is Null) " & ls_where & " ) "


            dssql += " UNION "

            ' Payment amounts are negated, so an invoice of 100 paid in full shows +100 and -100.
            ' Pay methods '3', '6' and '4' are left out here and get their own branches below. A
            ' method 'A' payment of 50 appears both here as -50 and under Retainer Used as +50.
            dssql += "SELECT '.   Payment' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, -1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.PayID AS TranID, TransactionTable.ClientID "
            dssql += " FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            dssql += " WHERE (((TransactionTable.PayID) Is Not Null) " & ls_where & " ) AND (Payment.PayMethod<>'3') AND (Payment.PayMethod<>'6') AND (Payment.PayMethod<>'4')"


            dssql += "UNION "

            ' An unpaid row with a retainer amount above zero appears twice: once as Invoice with
            ' its billed amount and once here with the retainer amount. Both amounts are positive.
            dssql += "SELECT '.   Retainer Applied' AS TranType, TransactionTable.InvoiceDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, TransactionTable.InvRetainerAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.TransactionID AS TranID, TransactionTable.ClientID "
            dssql += "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID=Payment.PayID "
            dssql += " WHERE (((TransactionTable.PayID) Is Null) AND (TransactionTable.InvRetainerAmtApplied>0) " & ls_where & " ) "


            dssql += " UNION "

            dssql += "SELECT '.   Retainer Used' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.PayID AS TranID, TransactionTable.ClientID "
            dssql += " FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            dssql += " WHERE ((Payment.PayMethod = 'A') AND ((TransactionTable.PayID) Is Not Null) " & ls_where & " ) "


            dssql += " UNION "

            dssql += "SELECT '.   Credit' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, -1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.PayID AS TranID, TransactionTable.ClientID "
            dssql += " FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            dssql += " WHERE (((TransactionTable.PayID) Is Not Null) " & ls_where & " ) AND (Payment.PayMethod='3')"

            dssql += " UNION "

            dssql += "SELECT '.   Debit' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, -1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.PayID AS TranID, TransactionTable.ClientID "
            dssql += " FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            dssql += " WHERE (((TransactionTable.PayID) Is Not Null) " & ls_where & " ) AND  (Payment.PayMethod='6')"


            dssql += " UNION "

            dssql += "SELECT '.   Writeoff' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, -1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.PayID AS TranID, TransactionTable.ClientID "
            dssql += " FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            dssql += " WHERE (((TransactionTable.PayID) Is Not Null) " & ls_where & " ) AND  (Payment.PayMethod='4')"


            ' The whole union runs once just to count its rows. The page of data is fetched
            ' separately below.
            Dim li_cnt As Integer = gf_GetDataTable2(CType(Session("cnGlobal"), OleDbConnection), dssql).Rows.Count
            Dim li_cntfix As Integer
            If Not IsNothing(li_cnt) Or li_cnt < 1 Then
                li_cntfix = li_cnt
            Else
                li_cntfix = 1
            End If

            ' The grid gets the full count, so with custom paging 45 rows at 10 per page give a
            ' pager of 5 pages.
            grdClientHistory.VirtualItemCount = li_cntfix
            ' With no rows the method returns before binding, and the grid keeps whatever it held
            ' before.
            If li_cntfix > 0 Then
                grdClientHistory.Visible = True
            Else
                Exit Sub
            End If

            ' Only the first fill adds each fetched row's Amount to Session("TotAmt"). It passes
            ' True as the last argument, where postbacks pass False.
            If Not IsPostBack Then
                lds_Sort = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), dssql, PageNumber, ddRows.SelectedValue, fs_MaxRecords, True)
                For i As Integer = 0 To lds_Sort.Rows.Count - 1
                    Session("TotAmt") += lds_Sort.Rows(i)("Amount")
                Next
            Else

                lds_Sort = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), dssql, PageNumber, ddRows.SelectedValue, fs_MaxRecords, False)
            End If

            Dim view As DataView = lds_Sort.DefaultView
            ' The default order groups each invoice number's rows together, earliest date first.
            view.Sort = "Invoice, TranDate"

            ' A new sort reads the saved flag, where a missing value gives False. The first click
            ' sorts ascending and stores True, and the next click sorts descending. The flag is
            ' shared by all columns, so clicking a second column may start descending. The final
            ' expression is saved so later refills can reuse it.
            If sortField <> "" Then
                toggle = CBool(ViewState("toggle"))
                If toggle = True Then
                    view.Sort = sortField & " DESC "
                    toggle = False
                Else
                    view.Sort = sortField & " ASC "
                    toggle = True
                End If
                ViewState("toggle") = toggle
                ViewState("sortExpr") = view.Sort
            ElseIf ViewState("sortExpr") IsNot Nothing Then
                view.Sort = CStr(ViewState("sortExpr"))
            End If

            grdClientHistory.DataSource = view
            grdClientHistory.DataBind()
        Catch ex As Exception
            ' Any failure while querying or binding only shows a browser alert, and the grid is
            ' left as it was.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ClientHistory), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while loading data.' ); </script>")
        End Try
    End Sub


    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles _
    cmdClose.Click
        ' Both close controls register the same script under the same key, so the returned page
        ' closes its browser window.
        On Error Resume Next
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(ClientHistory), _
                "Close Window", "<script language=Javascript> window.close(); </script>")
    End Sub

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        On Error Resume Next
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(ClientHistory), _
                "Close Window", "<script language=Javascript> window.close(); </script>")
    End Sub
    Protected Sub grdClientHistory_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdClientHistory.ItemDataBound


        ' Trim is needed because the query gives invoice rows the label " Invoice" with a leading
        ' space. Every item, header and footer included, passes through this handler.
        If e.Item.Cells(0).Text.Trim() = "Invoice" Then
            e.Item.BackColor = Color.AliceBlue

        End If

        ' A cell whose text is exactly "0" blanks that cell and relabels the row's first cell
        ' "Retainer". The "{CLIENT RETAINER}" marker in the fourth cell becomes "Retainer (C)".
        If e.Item.Cells(2).Text = "0" Then
            If e.Item.Cells(3).Text = "{CLIENT RETAINER}" Then
                e.Item.Cells(3).Text = "Retainer (C)"
            End If
            e.Item.Cells(2).Text = ""
            e.Item.Cells(0).Text = "Retainer"
        End If
    End Sub

    ''' <summary>
    ''' sortField must be set before the refill, because fp_FillHistoryGrid reads it to flip the
    ''' direction. Passing the current index keeps the grid on the same page.
    ''' </summary>
    Protected Sub grdClientHistory_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)

        sortField = e.SortExpression
        fp_FillHistoryGrid(grdClientHistory.CurrentPageIndex)
    End Sub

    Protected Sub grdClientHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Protected Sub grdClientHistory_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' The refill sets CurrentPageIndex again from this same value and keeps the saved sort.
        grdClientHistory.CurrentPageIndex = e.NewPageIndex
        Call fp_FillHistoryGrid(grdClientHistory.CurrentPageIndex)
    End Sub


    Protected Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A new page size starts again at the first page, so the old index can't point past the
        ' new page count.
        grdClientHistory.CurrentPageIndex = 0
        grdClientHistory.PageSize = ddRows.SelectedValue
        Call fp_FillHistoryGrid(grdClientHistory.CurrentPageIndex)
    End Sub

    ''' <summary>
    ''' It has no statements, so this stage adds nothing to the response.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        ''' ************************************************************************
        '       Purpose:  IF you run something that causes output to be generated on
        '                 this page, then you should do it in this sub instead of in
        '                 PAGE_LOAD so that the scroll position gets maintained.
        '       Inputs:   sender object, event arguments
        '       Returns:  nothing
        ''' *************************************************************************
    End Sub

End Class
