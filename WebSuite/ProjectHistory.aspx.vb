' Shows the billing history of the project whose ID is in session, combining invoices, payments,
' retainer entries, credits, debits and write-offs in one grid with a total. Page_Load checks the
' session, then on first load resets the session total and calls fp_FillHistoryGrid. That method
' counts the project's rows, builds a UNION query, loads the rows, adds their Amount values to
' Session("TotAmt") and binds a sorted DataView. Paging, the rows-per-page dropdown and header
' sorting all post back and call fp_FillHistoryGrid again, which reloads the rows but leaves the
' total unchanged.
Imports Microsoft

Public Class ProjectHistory
    Inherits System.Web.UI.Page
    Dim l_ds As New DataSet
    ''' <summary>
    ''' Each request starts with this empty, and only grdProjectHistory_SortCommand sets it, so a
    ''' column sort applies only to the request in which a header was clicked.
    ''' </summary>
    Dim sortField As String = String.Empty
    ''' <summary>
    ''' It is saved in ViewState between postbacks, so each page keeps its own value.
    ''' </summary>
    Dim toggle As Boolean

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing Session("ID") also differs from the session ID, so it gets the expired message
        ' too; Response.End stops the request before any grid work runs.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' The total is reset only on first load because fp_FillHistoryGrid adds to it only when
        ' the request is not a postback.
        If Not Page.IsPostBack Then
            Session("TotAmt") = 0
            fp_DisplayCustomLabels()
            fp_FillHistoryGrid()
        End If

        ' Runs on every request, so postbacks show the total stored on first load, formatted as
        ' currency for the current culture.
        lblTotAmt.Text = "Total: " & Format(Session("TotAmt"), "C")
    End Sub

    Private Sub fp_DisplayCustomLabels()
        Try
            ' Any exception here is swallowed, and the label keeps its markup text.
            lblProjHistory.Text = Session("gs_Project_CusLabels_0") & " History:"
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' PageNumber becomes the grid's CurrentPageIndex, and 0 (the default) means the first page.
    ''' </summary>
    Private Sub fp_FillHistoryGrid(Optional ByVal PageNumber As Integer = 0)
        grdProjectHistory.PageSize = ddRows.SelectedValue
        Try
            Dim strProjID As String = Session("ProjectID")
            ' With no project in session, nothing is bound and the grid keeps its previous state.
            If strProjID = "" Then Exit Sub

            If PageNumber = 0 Then
                grdProjectHistory.CurrentPageIndex = 0
            Else
                grdProjectHistory.CurrentPageIndex = PageNumber
            End If
            grdProjectHistory.PageSize = ddRows.SelectedValue

            'Checks number of rows in query and sets Count 
            Dim lrs_CountQuery As New OleDb.OleDbCommand("Select COUNT(*) FROM TransactionTable Where TransactionTable.ProjectID = ?;", Session("cnGlobal"))
            lrs_CountQuery.Parameters.AddWithValue("@ProjectID", strProjID)
            Dim lnRowCount As Integer
            ' The count query is run twice, once for the DBNull test and once for the value.
            If Not IsDBNull(lrs_CountQuery.ExecuteScalar) Then
                lnRowCount = lrs_CountQuery.ExecuteScalar
            Else
                ' A DBNull count is treated as one row, so the data query still runs.
                lnRowCount = 1
            End If
            lrs_CountQuery.Dispose()
            grdProjectHistory.VirtualItemCount = lnRowCount
            If lnRowCount > 0 Then
                grdProjectHistory.Visible = True
            Else
                ' With zero rows the method returns before binding, so no query runs and the total
                ' stays 0.
                Exit Sub
            End If

            ' The ID is put into the SQL text below, so single quotes are doubled: for example
            ' O'Neil becomes O''Neil.
            strProjID = strProjID.Replace("'", "''")

            'Creates the Data Set 
            Dim ls_SQL As String
            ' Seven SELECTs build one row set. Invoices are rows with no PayID. Rows with a PayID
            ' are split by Payment.PayMethod, and payments, credits, debits and write-offs are
            ' negated so they reduce the total. UNION drops rows that match in every column.
            ls_SQL = "SELECT ' Invoice' AS TranType, TransactionTable.InvoiceDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, "
            ls_SQL &= "TransactionTable.TransactionInvBillAmt AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.TransactionID AS TranID "
            ls_SQL &= "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ls_SQL &= "WHERE (TransactionTable.PayID IS NULL) AND (TransactionTable.ProjectID = '" & strProjID & "') "
            ls_SQL &= "UNION "
            ls_SQL &= "SELECT '.   Payment' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, "
            ls_SQL &= "-1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, "
            ls_SQL &= "TransactionTable.PayID AS TranID "
            ls_SQL &= "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ' Methods 3, 6 and 4 are left out here because the Credit, Debit and Writeoff branches
            ' below select them with their own labels.
            ls_SQL &= "WHERE (TransactionTable.PayID IS NOT NULL) AND (TransactionTable.ProjectID = '" & strProjID & "') AND (Payment.PayMethod<>'3') AND (Payment.PayMethod<>'6') AND (Payment.PayMethod<>'4')"
            ls_SQL &= "UNION "
            ls_SQL &= "SELECT '.   Retainer Applied' AS TranType, TransactionTable.InvoiceDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, "
            ls_SQL &= "TransactionTable.InvRetainerAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, TransactionTable.TransactionID AS TranID "
            ls_SQL &= "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ls_SQL &= "WHERE (TransactionTable.InvRetainerAmtApplied>0) AND (TransactionTable.PayID IS NULL) "
            ls_SQL &= "AND (TransactionTable.ProjectID = '" & strProjID & "') "
            ls_SQL &= "UNION "
            ls_SQL &= "SELECT '.   Retainer Used' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, "
            ls_SQL &= "TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, "
            ls_SQL &= "TransactionTable.PayID AS TranID "
            ls_SQL &= "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ls_SQL &= "WHERE (Payment.PayMethod = 'A') AND (TransactionTable.PayID IS NOT NULL) "
            ls_SQL &= "AND (TransactionTable.ProjectID = '" & strProjID & "') "
            ls_SQL &= "UNION "
            ls_SQL &= "SELECT '.   Credit' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, "
            ls_SQL &= "-1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, "
            ls_SQL &= "TransactionTable.PayID AS TranID "
            ls_SQL &= "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ls_SQL &= "WHERE (TransactionTable.PayID IS NOT NULL) "
            ls_SQL &= "AND (TransactionTable.ProjectID = '" & strProjID & "') AND (Payment.PayMethod='3') "
            ls_SQL &= "UNION "
            ls_SQL &= "SELECT '.   Debit' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, "
            ls_SQL &= "-1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, "
            ls_SQL &= "TransactionTable.PayID AS TranID "
            ls_SQL &= "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ls_SQL &= "WHERE (TransactionTable.PayID IS NOT NULL) "
            ls_SQL &= "AND (TransactionTable.ProjectID = '" & strProjID & "') AND (Payment.PayMethod='6') "
            ls_SQL &= "UNION "
            ls_SQL &= "SELECT '.   Writeoff' AS TranType, Payment.PayDate AS TranDate, TransactionTable.TransactionInvNum AS Invoice, "
            ls_SQL &= "-1*TransactionTable.TransactionPayAmtApplied AS Amount, TransactionTable.ProjectID AS ProjectID, "
            ls_SQL &= "TransactionTable.PayID AS TranID "
            ls_SQL &= "FROM TransactionTable LEFT JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ls_SQL &= "WHERE (TransactionTable.PayID IS NOT NULL) "
            ls_SQL &= "AND (TransactionTable.ProjectID = '" & strProjID & "') AND (Payment.PayMethod='4');"


            Dim l_intPageSize As Integer = 1000

            Dim l_cnGlobal As OleDb.OleDbConnection
            Dim tblHist As DataTable
            ' Only the first load passes PageNumber and sums Amount into the session total.
            ' Postbacks pass 0 and leave the total alone, so it is not added a second time.
            If Page.IsPostBack = False Then
                l_cnGlobal = Session("cnGlobal")
                tblHist = mdlGProc.gf_GetDataTable(l_cnGlobal, ls_SQL, PageNumber, l_intPageSize, 10, False)
                For intloop As Integer = 0 To tblHist.Rows.Count - 1
                    Session("TotAmt") += tblHist.Rows(intloop)("Amount")
                Next
            Else
                l_cnGlobal = Session("cnGlobal")
                tblHist = mdlGProc.gf_GetDataTable(l_cnGlobal, ls_SQL, 0, l_intPageSize, 10, False)
            End If
            If tblHist IsNot Nothing Then
                Dim objView As New DataView(tblHist)
                ' Default order groups each invoice's rows together, ordered by date within an
                ' invoice.
                objView.Sort = "Invoice, TranDate"
                If sortField <> "" Then
                    ' The direction comes from ViewState, not from the field, which is reset on
                    ' each request. The first sort click is ascending and stores True, the next is
                    ' descending and stores False, and so on, even when a different column is
                    ' clicked.
                    toggle = (ViewState("toggle") IsNot Nothing AndAlso CBool(ViewState("toggle")))
                    If toggle Then
                        objView.Sort = sortField & " DESC"
                    Else
                        objView.Sort = sortField
                    End If
                    toggle = Not toggle
                    ViewState("toggle") = toggle
                End If
                ' The grid pages the sorted rows itself, so every page comes from the same sorted list.
                grdProjectHistory.AllowCustomPaging = False
                grdProjectHistory.DataSource = objView
                grdProjectHistory.DataBind()
            End If
        Catch ex As Exception
            ' Any failure while counting, querying or binding shows one generic browser alert, and
            ' the grid keeps its earlier binding.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectHistory), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while loading data.' ); </script>")

        End Try
    End Sub

    ''' <summary>
    ''' The image button and the link do the same thing: they send script that closes the browser
    ''' window.
    ''' </summary>
    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        On Error Resume Next
        Me.MaintainScrollPositionOnPostBack = False
        ' The script is registered under the type Page and the key "Close Window", so it is
        ' written once per response.
        Page.ClientScript.RegisterClientScriptBlock(GetType(Page), "Close Window", "<script language=Javascript> window.close(); </script>")
    End Sub

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        On Error Resume Next
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Page), "Close Window", "<script language=Javascript> window.close(); </script>")
    End Sub

    Protected Sub grdProjectHistory_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdProjectHistory.ItemDataBound
        ' Rows whose first cell reads exactly "Invoice" get a light blue background.
        If e.Item.Cells(0).Text = "Invoice" Then
            e.Item.BackColor = System.Drawing.Color.AliceBlue
        End If
        ' When the third cell shows "0", the row's first cell is relabelled "Retainer".
        If e.Item.Cells(2).Text = "0" Then
            e.Item.Cells(0).Text = "Retainer"
        End If

    End Sub
    Protected Sub grdProjectHistory_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdProjectHistory.PageIndexChanged
        ' fp_FillHistoryGrid sets CurrentPageIndex again from the argument, so both assignments
        ' must give the same page.
        grdProjectHistory.CurrentPageIndex = e.NewPageIndex
        fp_FillHistoryGrid(grdProjectHistory.CurrentPageIndex)
    End Sub

    Protected Sub grdProjectHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdProjectHistory.SelectedIndexChanged
    End Sub

    Protected Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        ' A new page size can leave the old page index past the last page, so paging restarts at
        ' the first page before rebinding.
        grdProjectHistory.CurrentPageIndex = 0
        fp_FillHistoryGrid()
    End Sub

    Protected Sub grdProjectHistory_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdProjectHistory.SortCommand
        ' The refill keeps the current page, which the grid then takes from the newly sorted view.
        sortField = e.SortExpression
        fp_FillHistoryGrid(grdProjectHistory.CurrentPageIndex)
    End Sub

End Class
