' Builds the manual invoice grid for the project in txtProjectID from posted time entries and
' expense log records with status 'L' in the chosen date range, and opens the time or expense
' detail pages. AutoFill resets the page state, optionally runs the processing helpers, then calls
' fp_PopupateGridTE before fp_PopupateGridEL; the expense pass starts numbering at the fi_RowNum
' the time pass leaves, so that order is required. Each grid line is written twice, as a row in
' the session-held myTable and into the parallel fs_/fd_/fb_ arrays at the same index, with
' fp_AddListEntry called between the two writes. The two click handlers copy filters and page
' values into Session and redirect, leaving fb_IsTEELEdited set for the next AutoFill.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Reads the project's MainServiceTax rate, then loads posted time entries with TEBillStatus
    ''' 'L' in the date range, ordered by date. It writes a "SERVICES:" header row and one row per
    ''' entry into myTable and the arrays, and leaves fi_RowNum and fi_LastRowNum at the next free
    ''' index. On any error it shows a browser alert; rows added before the failure stay in the
    ''' table.
    ''' </summary>
    Private Sub fp_PopupateGridTE()
        Dim dtrData As OleDbDataReader = Nothing
        Dim cmd As New OleDb.OleDbCommand
        Dim strSQL As String
        Dim comSalesTaxObj As OleDbCommand
        Dim strSalestaxVal As String
        Dim cur_salestax As Double

        ' A blank project ID returns before the table is cleared, so the rows from an earlier fill
        ' stay as they are.
        If (txtProjectID.Text.Trim = "") Then
            Exit Sub
        End If

        Dim dr As DataRow = Nothing

        Try
            strSQL = "SELECT MainServiceTax FROM Project WHERE ProjectID=?"
            comSalesTaxObj = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
            comSalesTaxObj.Parameters.AddWithValue("@ProjectID", txtProjectID.Text.Trim)
            ' Appending "" turns a Nothing or DBNull scalar into an empty string. A project with
            ' no tax value therefore leaves cur_salestax at 0 instead of failing in CDbl.
            strSalestaxVal = comSalesTaxObj.ExecuteScalar & ""
            If strSalestaxVal <> "" Then cur_salestax = CDbl(strSalestaxVal)

            ' The day, month and year drop-downs become one date string, and MakeUSDATE then
            ' reshapes it into the form that is inserted into the query text below.
            Dim dtFrom As String = mdlGProc.gf_ConvertDateToString(ddTEDayFrom.SelectedValue, ddTEMonthFrom.SelectedValue, ddTEYearFrom.SelectedValue)
            Dim dtTo As String = mdlGProc.gf_ConvertDateToString(ddTEDayTo.SelectedValue, ddTEMonthTo.SelectedValue, ddTEYearTo.SelectedValue)

            dtFrom = mdlGProc.MakeUSDATE(dtFrom, False)
            dtTo = mdlGProc.MakeUSDATE(dtTo, False)

            'Approved Records
            Dim strSQLTE As String = "SELECT TEID, TEDate, TEBill, TEHours, TEDescription, ActivityID, " & _
                             "ProjectName, TECostRate, TEBillRate, TEOT, TEXtraWork, TEBill,TEBillStatus, " & _
                             "TETax1, TETax2, TETax3, WUD " & _
                             "FROM TimeEntry " & _
                             "WHERE TEBillStatus='L' AND " & _
                             "ProjectID=?"

            strSQLTE = strSQLTE & " AND TEPosted=-1"

            ' The dates are placed in the SQL text, not passed as parameters. The "SQL" provider
            ' gets quoted string literals, and every other provider gets #-delimited date
            ' literals. BETWEEN includes both end dates.
            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    strSQLTE = strSQLTE & " AND (TEDate BETWEEN '" & dtFrom & "' AND '" & dtTo & "')"
                Case Else
                    strSQLTE = strSQLTE & " AND (TEDate BETWEEN #" & dtFrom & "# AND #" & dtTo & "#)"

            End Select

            ' With non-billable items shown, the TEBill filter is left off, so rows with TEBill 0
            ' reach the "(No Charge)" branch below. Otherwise both -1 and 1 count as billable, and
            ' that branch is never reached.
            If chkNonBilllableItems.Checked = True Then
                strSQLTE = strSQLTE & " ORDER BY TEDate;"
            Else
                strSQLTE = strSQLTE & " AND (TEBill=-1 or TEBill = 1) ORDER BY TEDate;"
            End If

            cmd = New OleDb.OleDbCommand(strSQLTE, CType(Session("cnGlobal"), OleDbConnection))
            cmd.Parameters.AddWithValue("@ProjectID", txtProjectID.Text.Trim)
            dtrData = cmd.ExecuteReader

            ' Removing the old rows lets the first row added below get index 0, which matches
            ' RecCount and the array slots.
            If Not myTable Is Nothing Then
                myTable.Clear()
            End If

            Dim RecCount As Integer
            Dim strData As String
            Dim decAmountPerHour As Double
            Dim decIncreaseAmt As Double
            Dim decMarkupPer As Double

            ' RecCount is both the row's ArrayNum and the index into every parallel array, so the
            ' table and the arrays stay aligned.
            RecCount = 0

            While dtrData.Read = True
                'Print the header 
                If RecCount = 0 Then
                    ' The header is written only once a record has been read, so an empty result
                    ' adds no "SERVICES:" line. The header takes index 0 and the first entry gets
                    ' index 1.
                    dr = myTable.NewRow()
                    dr("Description") = "SERVICES:"
                    dr("ArrayNum") = RecCount
                    dr("PercentComplete") = DBNull.Value
                    dr("ExpFlag") = False
                    myTable.Rows.Add(dr)
                    fp_AddListEntry()
                    fs_MIDescription(RecCount) = "SERVICES:"
                    fs_MIAmt(RecCount) = ""
                    fs_PercentComplete(RecCount) = ""
                    fd_MITax(RecCount) = 0
                    fd_MITaxAmt(RecCount) = 0
                    fd_MITot(RecCount) = 0
                    fd_MIPercentCompleteToTal(RecCount) = 0
                    fb_ExpFlag(RecCount) = False
                    fs_ItemID(RecCount) = ""
                    fs_ItemType(RecCount) = ""
                    RecCount = RecCount + 1
                End If

                ' The date prefix is padded on the left to 19 characters. For example, an
                ' 11-character prefix gets 8 leading spaces, so descriptions start in the same
                ' column.
                If chkShowDates.Checked = True Then
                    strData = DateValue(dtrData("TEDate")) & " - "
                    strData = strData.PadLeft(19, " ")
                Else
                    strData = ""
                End If

                strData = strData & dtrData("TEDescription")

                ' TEBill 0 marks a non-billable entry. It still gets a zero-amount row. The array
                ' copy of the description has no " (No Charge)" suffix.
                If dtrData("TEBill") = 0 Then
                    'Time Charge no charge
                    dr = myTable.NewRow()
                    dr("Description") = strData & " (No Charge)"
                    dr("Amount") = 0
                    dr("PercentComplete") = DBNull.Value
                    dr("Taxpercent") = 0
                    dr("TaxAmt") = 0
                    dr("ArrayNum") = RecCount
                    dr("ExpFlag") = False
                    dr("ManInvItemID") = dtrData("ActivityID") & ""
                    dr("ManInvItemType") = "1"
                    myTable.Rows.Add(dr)
                    fp_AddListEntry()
                    fs_MIDescription(RecCount) = strData
                    fs_MIAmt(RecCount) = 0
                    fs_PercentComplete(RecCount) = ""
                    fd_MITax(RecCount) = 0
                    fd_MITaxAmt(RecCount) = 0
                    fd_MITot(RecCount) = 0
                    fd_MIPercentCompleteToTal(RecCount) = 0
                    fb_ExpFlag(RecCount) = False
                    fs_ItemID(RecCount) = dtrData("ActivityID") & ""
                    fs_ItemType(RecCount) = "1"
                Else
                    'Time Charge
                    decAmountPerHour = dtrData("Tehours") * dtrData("TeBillRate")
                    decAmountPerHour = decAmountPerHour * dtrData("WUD")

                    decMarkupPer = dtrData("TETax1") + dtrData("TETax2") + dtrData("TETax3")

                    decIncreaseAmt = decMarkupPer * 0.01 * decAmountPerHour

                    Dim cur_markup As Double
                    cur_markup = cur_salestax
                    Dim cur_salestaxAmt = (decAmountPerHour + decIncreaseAmt) * cur_markup / 100
                    decIncreaseAmt = decIncreaseAmt + cur_salestaxAmt

                    ' A zero base amount (for example zero hours or a zero rate) would divide by
                    ' zero, so the percent is set to 0 instead.
                    If decAmountPerHour = 0 Then
                        decMarkupPer = 0
                    Else
                        decMarkupPer = (decIncreaseAmt / decAmountPerHour) * 100
                    End If

                    ' FormatNumber returns text in the locale's default number format. Assigning
                    ' that text back to the Double rounds the stored amounts to that many decimals
                    ' (two in many locales), so 10.8333 becomes 10.83.
                    decAmountPerHour = FormatNumber(decAmountPerHour, , , , )
                    decIncreaseAmt = FormatNumber(decIncreaseAmt, , , , )

                    dr = myTable.NewRow()
                    dr("Description") = strData
                    dr("Amount") = decAmountPerHour
                    dr("PercentComplete") = System.DBNull.Value
                    dr("Taxpercent") = decMarkupPer
                    dr("TaxAmt") = decIncreaseAmt
                    ' The total adds the rounded base and the rounded increase, so it agrees with
                    ' the Amount and TaxAmt shown on the row.
                    dr("TotalAmt") = decAmountPerHour + decIncreaseAmt
                    dr("ArrayNum") = RecCount
                    dr("ExpFlag") = False
                    dr("ManInvItemID") = dtrData("ActivityID") & ""
                    dr("ManInvItemType") = "1"
                    myTable.Rows.Add(dr)
                    fp_AddListEntry()
                    fs_MIDescription(RecCount) = strData
                    fs_MIAmt(RecCount) = decAmountPerHour
                    fs_PercentComplete(RecCount) = ""
                    fd_MITax(RecCount) = decMarkupPer
                    fd_MITaxAmt(RecCount) = decIncreaseAmt
                    fd_MITot(RecCount) = decAmountPerHour + decIncreaseAmt
                    ' The percent-complete total slot receives the base amount, not the taxed
                    ' total.
                    fd_MIPercentCompleteToTal(RecCount) = decAmountPerHour
                    fb_ExpFlag(RecCount) = False
                    fs_ItemID(RecCount) = dtrData("ActivityID") & ""
                    fs_ItemType(RecCount) = "1"
                End If

                RecCount = RecCount + 1
            End While

            ' The next free index is recorded here. It is 0 if no entries were read, because no
            ' header was written. fp_PopupateGridEL continues numbering from this value.
            fi_RowNum = RecCount
            fi_LastRowNum = fi_RowNum

        Catch ex As Exception
            ' On this path fi_RowNum and fi_LastRowNum are left unchanged.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "TELoadError", "<script language=Javascript> alert('The time entries could not be loaded. The invoice may be incomplete.'); </script>")
        Finally
            ' Only the reader and the query command are released. The connection is owned by the
            ' session and stays open for later queries.
            If Not dtrData Is Nothing Then dtrData.Close()
            If Not cmd Is Nothing Then cmd.Dispose()

            If Not dr Is Nothing Then
                dr = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' This is the expense counterpart of the time pass. It uses the project's MainExpenseTax rate
    ''' and loads posted expense log rows with ELBilled 'L' in the same date range. Rows are
    ''' appended after the time rows, starting at fi_RowNum with an "EXPENSES:" header. Expense rows
    ''' are flagged ExpFlag True and item type "0", where time rows use "1".
    ''' </summary>
    Private Sub fp_PopupateGridEL()
        Dim dtrData As OleDbDataReader = Nothing
        Dim cmd As New OleDb.OleDbCommand
        Dim strSQL As String
        Dim comSalesTaxObj As OleDbCommand
        Dim strSalestaxVal As String
        Dim cur_salestax As Double

        If (txtProjectID.Text.Trim = "") Then
            Exit Sub
        End If

        Dim dr As DataRow = Nothing

        Try
            strSQL = "SELECT MainExpenseTax FROM Project WHERE ProjectID=?"
            comSalesTaxObj = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
            comSalesTaxObj.Parameters.AddWithValue("@ProjectID", txtProjectID.Text.Trim)
            strSalestaxVal = comSalesTaxObj.ExecuteScalar & ""
            If strSalestaxVal <> "" Then cur_salestax = CDbl(strSalestaxVal)

            ' It reads the same date drop-downs as the time pass, so both sections of the invoice
            ' cover the same period.
            Dim dtFrom As String = mdlGProc.gf_ConvertDateToString(ddTEDayFrom.SelectedValue, ddTEMonthFrom.SelectedValue, ddTEYearFrom.SelectedValue)
            Dim dtTo As String = mdlGProc.gf_ConvertDateToString(ddTEDayTo.SelectedValue, ddTEMonthTo.SelectedValue, ddTEYearTo.SelectedValue)

            dtFrom = mdlGProc.MakeUSDATE(dtFrom, False)
            dtTo = mdlGProc.MakeUSDATE(dtTo, False)

            'Approved Records
            Dim strSQLEL As String = "SELECT ELID, ELDate,ELDescription, ELUnits, ExpID, " & _
                       "ELCost, ELMarkup, ELTaxFlag, ELChgAmt, ElPosted, ELBillable, " & _
                       "ELBilled, ELTax1, ELTax2, ELTax3, WUD FROM ExpenseLog " & _
                       "WHERE (((ELBilled)='L') AND " & _
                       "((ProjectID)= ?) " & _
                       "AND ((ELPosted)=-1)) "

            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    strSQLEL = strSQLEL & " AND (ELDate BETWEEN '" & dtFrom & "' AND '" & dtTo & "')"
                Case Else
                    strSQLEL = strSQLEL & " AND (ELDate BETWEEN #" & dtFrom & "# AND #" & dtTo & "#)"
            End Select

            If chkNonBilllableItems.Checked = True Then
                strSQLEL = strSQLEL & " ORDER BY ELDate;"
            Else
                ' As in the time pass, both -1 and 1 count as billable when non-billable items are
                ' hidden.
                strSQLEL = strSQLEL & " AND (Elbillable=-1 or ElBillable = 1) ORDER BY ELDate;"
            End If

            cmd = New OleDb.OleDbCommand(strSQLEL, CType(Session("cnGlobal"), OleDbConnection))
            cmd.Parameters.AddWithValue("@ProjectID", txtProjectID.Text.Trim)
            dtrData = cmd.ExecuteReader

            Dim RecCount As Integer
            Dim strData As String
            Dim decAmountPerHour As Double
            Dim decIncreaseAmt As Double
            Dim decMarkupPer As Double

            RecCount = 0
            ' Numbering continues from the time pass. For example, a header plus 3 time entries
            ' leave fi_RowNum at 4, so "EXPENSES:" takes index 4 and the first expense takes index
            ' 5.
            RecCount = fi_RowNum
            While dtrData.Read = True
                'Print the header  
                If RecCount = fi_RowNum Then
                    dr = myTable.NewRow()
                    dr("Description") = "EXPENSES:"
                    dr("PercentComplete") = DBNull.Value
                    dr("ArrayNum") = RecCount
                    dr("ExpFlag") = False
                    myTable.Rows.Add(dr)
                    fp_AddListEntry()
                    fs_MIDescription(RecCount) = "EXPENSES:"
                    fs_MIAmt(RecCount) = ""
                    fs_PercentComplete(RecCount) = ""
                    fd_MITax(RecCount) = 0
                    fd_MITaxAmt(RecCount) = 0
                    fd_MITot(RecCount) = 0
                    fd_MIPercentCompleteToTal(RecCount) = 0
                    fb_ExpFlag(RecCount) = False
                    fs_ItemID(RecCount) = ""
                    fs_ItemType(RecCount) = ""
                    RecCount = RecCount + 1
                End If

                If chkShowDates.Checked = True Then
                    strData = DateValue(dtrData("ELDate")) & " - "
                    strData = strData.PadLeft(19, " ")
                Else
                    strData = ""
                End If

                strData = strData & dtrData("ElDescription")

                ' ELBillable 0 gives a no-charge row. Unlike the time version, it also sets
                ' TotalAmt to 0 on the grid row.
                If dtrData("ElBillable") = 0 Then
                    'Expense (No Charge)
                    dr = myTable.NewRow()
                    dr("Description") = strData & " (No Charge)"
                    dr("Amount") = 0
                    dr("PercentComplete") = DBNull.Value
                    dr("Taxpercent") = 0
                    dr("TaxAmt") = 0
                    dr("TotalAmt") = 0
                    dr("ArrayNum") = RecCount
                    dr("ExpFlag") = True
                    dr("ManInvItemID") = dtrData("ExpID") & ""
                    dr("ManInvItemType") = "0"

                    myTable.Rows.Add(dr)
                    fp_AddListEntry()
                    fs_MIDescription(RecCount) = strData
                    fs_MIAmt(RecCount) = 0
                    fs_PercentComplete(RecCount) = ""
                    fd_MITax(RecCount) = 0
                    fd_MITaxAmt(RecCount) = 0
                    fd_MITot(RecCount) = 0
                    fd_MIPercentCompleteToTal(RecCount) = 0
                    fb_ExpFlag(RecCount) = True
                    fs_ItemID(RecCount) = dtrData("ExpID") & ""
                    fs_ItemType(RecCount) = "0"
                Else
                    'Expense 
                    decAmountPerHour = dtrData("Elcost") * dtrData("ELUnits")
                    decAmountPerHour = decAmountPerHour * dtrData("WUD")

                    If Not IsDBNull(dtrData("ELMarkup")) Then
                        decAmountPerHour = decAmountPerHour * (1 + (dtrData("ELMarkup") / 100))
                    End If

                    decMarkupPer = dtrData("ElTax1") + dtrData("ELTax2") + dtrData("ELTax3")

                    decIncreaseAmt = decMarkupPer * 0.01 * decAmountPerHour

                    Dim cur_markup As Double
                    cur_markup = cur_salestax
                    Dim cur_salestaxAmt = (decAmountPerHour + decIncreaseAmt) * cur_markup / 100
                    decIncreaseAmt = decIncreaseAmt + cur_salestaxAmt

                    If decAmountPerHour = 0 Then
                        decMarkupPer = 0
                    Else
                        decMarkupPer = (decIncreaseAmt / decAmountPerHour) * 100
                    End If

                    dr = myTable.NewRow()

                    ' These are the same locale-based rounding round trips as in the time pass,
                    ' done after the percent has been worked out from the unrounded values.
                    decAmountPerHour = FormatNumber(decAmountPerHour, , , , )
                    decIncreaseAmt = FormatNumber(decIncreaseAmt, , , , )

                    dr("Description") = strData
                    dr("Amount") = decAmountPerHour
                    dr("PercentComplete") = DBNull.Value
                    dr("Taxpercent") = decMarkupPer
                    dr("TaxAmt") = decIncreaseAmt
                    ' The grid total is the record's stored ELChgAmt plus the computed increase.
                    ' The array total uses the computed base instead.
                    dr("TotalAmt") = dtrData("ElchgAmt") + decIncreaseAmt
                    dr("ArrayNum") = RecCount
                    dr("ExpFlag") = True
                    dr("ManInvItemID") = dtrData("ExpID") & ""
                    dr("ManInvItemType") = "0"

                    myTable.Rows.Add(dr)
                    fp_AddListEntry()
                    fs_MIDescription(RecCount) = strData
                    fs_MIAmt(RecCount) = decAmountPerHour
                    fs_PercentComplete(RecCount) = ""
                    fd_MITax(RecCount) = decMarkupPer
                    fd_MITaxAmt(RecCount) = decIncreaseAmt
                    fd_MITot(RecCount) = decAmountPerHour + decIncreaseAmt
                    fd_MIPercentCompleteToTal(RecCount) = decAmountPerHour
                    fb_ExpFlag(RecCount) = True
                    fs_ItemID(RecCount) = dtrData("ExpID") & ""
                    fs_ItemType(RecCount) = "0"
                End If

                RecCount = RecCount + 1
            End While

            ' After both passes this is the number of slots used by the headers and all entries
            ' together.
            fi_RowNum = RecCount
            fi_LastRowNum = fi_RowNum

        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "ELLoadError", "<script language=Javascript> alert('The expenses could not be loaded. The invoice may be incomplete.'); </script>")
        Finally
            If Not dtrData Is Nothing Then dtrData.Close()
            If Not cmd Is Nothing Then cmd.Dispose()

            If Not dr Is Nothing Then
                dr = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' This rebuilds the whole invoice grid for the current project. It resets the page state while
    ''' keeping the selected client, and runs the TE/EL processing helpers unless the page has just
    ''' returned from a detail page. It then fills the time rows and the expense rows, rebinds the
    ''' grid and works out the totals. If there is nothing to invoice it shows a message. It can
    ''' also delete the project's manual-invoice journal rows once.
    ''' </summary>
    Private Sub AutoFill()
        Dim intRow As Integer

        If (txtProjectID.Text.Trim = "") Then
            Exit Sub
        End If

        ddEstimate.SelectedValue = ""
        ddBudget.SelectedValue = ""

        ' The table comes from Session and the same object is stored back after filling. The Clear
        ' here empties the session copy at once.
        myTable = Session("MInvmyTable")
        myTable.Clear()

        Dim tmpClientID, tmpClientConID As String

        ' The client IDs are saved around the reset and retainer calls and written back
        ' afterwards, so the current client selection survives the reset.
        tmpClientID = fs_CurrClientID
        tmpClientConID = fs_CurrCliConID
        fp_ResetGlobalVariables(True)
        fp_ShowAvailableRetainer()
        fs_CurrClientID = tmpClientID
        fs_CurrCliConID = tmpClientConID

        Try

            ' The refresh controls are disabled while filling. The Finally block enables them
            ' again even after the Exit Sub below, because Finally runs when a Try is left early.
            cmdRefresh.Enabled = False : lnkRefresh.Enabled = False
            Session("BR_TEDProjectID") = Trim(txtProjectID.Text)

            If Session("BR_TEDProjectID") = "" Then
                Exit Sub
            End If

            Dim dtFrom As String = mdlGProc.gf_ConvertDateToString(ddTEDayFrom.SelectedValue, ddTEMonthFrom.SelectedValue, ddTEYearFrom.SelectedValue)
            Dim dtTo As String = mdlGProc.gf_ConvertDateToString(ddTEDayTo.SelectedValue, ddTEMonthTo.SelectedValue, ddTEYearTo.SelectedValue)

            dtFrom = mdlGProc.MakeUSDATE(dtFrom, False)
            dtTo = mdlGProc.MakeUSDATE(dtTo, False)

            ' The processing helpers run only when no detail page has been visited since the last
            ' fill. Each ForL call is preceded by setting its counter to -1. The flag is then
            ' cleared, so the skip applies to one fill only.
            If fb_IsTEELEdited = False Then
                Call fp_ProcessTEELforN()
                'Approved Records
                fi_CurrTEProcessed = -1
                Call fp_CurrTEProcessedForL(dtFrom, dtTo)
                fi_CurrExpProcessed = -1
                Call fp_CurrExpProcessedForL(dtFrom, dtTo)
            End If
            fb_IsTEELEdited = False

            ' The time rows must be added before the expense rows, because the expense pass reads
            ' fi_RowNum from the time pass.
            Call fp_PopupateGridTE()

            Call fp_PopupateGridEL()

            ' The row count is taken before rebinding. intRow > 0 means a header plus at least one
            ' entry, since an empty fill leaves 0 rows and gives -1.
            intRow = myTable.Rows.Count - 1

            Call fp_PopulateManualInvoiceGrid(0, False)
            grdManualInv.SelectedIndex = -1
            Session("MInvmyTable") = myTable
            If intRow > 0 Then
                Call fp_CalcArrayTotsLoop()
            Else
                Dim lsMessage As String
                lsMessage = "There are no approved billable time or expense records for this " & Session("gs_Project_CusLabels_0")
                lsMessage = lsMessage & " for the selected date range."
                ' This message is shown when neither pass added any row.
                Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Message", "<script language=Javascript> alert('" & lsMessage & "') </script>")
            End If

            ' The flag acts as a one-shot request. Rows in ProjectJournal for this project whose
            ' LinkID matches the pattern in the query are deleted, and the flag is cleared so the
            ' delete does not repeat on the next fill.
            If fb_DeleteJournalEntries = True Then
                Dim strQuery As String
                strQuery = "DELETE FROM ProjectJournal WHERE LinkID Like 'ManInv{}' AND ProjectID = ?"
                Dim lcmd_ClearJournal As New OleDbCommand(strQuery, CType(Session("cnGlobal"), OleDbConnection))
                ' OleDb binds parameters by position, so the name "?" only serves as a label for
                ' the single placeholder.
                lcmd_ClearJournal.Parameters.AddWithValue("?", txtProjectID.Text.Trim)
                lcmd_ClearJournal.ExecuteNonQuery()
                fb_DeleteJournalEntries = False
            End If

            cmdRefresh.Enabled = True : lnkRefresh.Enabled = True
            mskMisc.Focus()
        Catch ex As Exception
            ' Errors from any step, including the grid passes that were not caught inside them,
            ' end up here. The rows already built stay in the session table.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "AutoFillError", "<script language=Javascript> alert('The invoice could not be filled. The invoice may be incomplete.'); </script>")
        Finally
            cmdRefresh.Enabled = True : lnkRefresh.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Opens TEDetails.aspx for the current project. It first resets the time-entry processing if
    ''' fi_CurrTEProcessed is not already -1, then copies the invoice number, date range, client,
    ''' retainer and checkbox values into Session with ReturnURL set back to this page.
    ''' fb_TEDetailsClicked is set before anything else, even if validation fails. Errors jump to
    ''' SaveErr.
    ''' </summary>
    Private Sub fp_TD_Click()
        fb_TEDetailsClicked = True
        ' Any error ends the handler at SaveErr, which tells the user.
        On Error GoTo SaveErr

        If txtProjectID.Text.Trim = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Alert Message", "<script language=Javascript> alert('Please Select a " & Session("gs_Project_CusLabels_0") & "  to view its Details'); </script>")
            Exit Sub
        End If

        Session("BR_TEDProjectID") = Trim(txtProjectID.Text)


        ' Only a value other than -1 triggers the reset. The counter is set to -1 before
        ' fp_CurrTEProcessedForL runs, and empty strings are passed in place of the date range.
        If fi_CurrTEProcessed = -1 Then

        Else
            fi_CurrTEProcessed = -1
            Call fp_CurrTEProcessedForL("", "")
        End If

        If Not Session("BR_TEDProjectID") Is Nothing Then
            Session("ReturnURL") = "ManualInvoice.aspx"
            ' This flag makes the next AutoFill skip the processing helpers once.
            fb_IsTEELEdited = True

            Session("TEProjID") = txtProjectID.Text.Trim
            Session("TEInvNO") = txtInv.Text.Trim
            Session("TEInvNoBraces") = Me.txtInv.Attributes("InvNoWithBraces")

            ' The dates are stored as gf_ConvertDateToString gives them, without the MakeUSDATE
            ' step used for the queries.
            Dim dtFrom As String = mdlGProc.gf_ConvertDateToString(ddTEDayFrom.SelectedValue, ddTEMonthFrom.SelectedValue, ddTEYearFrom.SelectedValue)
            Dim dtTo As String = mdlGProc.gf_ConvertDateToString(ddTEDayTo.SelectedValue, ddTEMonthTo.SelectedValue, ddTEYearTo.SelectedValue)

            Session("TEdtFrom") = dtFrom
            Session("TEdtTo") = dtTo
            Session("Clientaddress") = lblClient.Text.Trim & ""
            Session("MIClientRet") = txtClientRetainer.Text.Trim
            Session("MIProjRetAva") = txtRetAva.Text.Trim
            Session("chkNonBilllableItems") = chkNonBilllableItems.Checked
            Session("chkShowDates") = chkShowDates.Checked
            Session("TransID") = ddInvNum.SelectedValue

            Response.Redirect("TEDetails.aspx")
        End If

        Exit Sub
SaveErr:
        ' JavaScriptStringEncode escapes Err.Description, so quotes or line breaks in the message
        ' cannot end the alert string early.
        Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "DetailsError", "<script language=Javascript> alert('The time details could not be opened. " & HttpUtility.JavaScriptStringEncode(Err.Description) & "'); </script>")
    End Sub
    ''' <summary>
    ''' This is the expense counterpart. It sets fb_ELDetailsClicked, resets expense processing when
    ''' needed, copies the same Session values and redirects to ExpDetails.aspx.
    ''' </summary>
    Private Sub fp_ED_Click()
        fb_ELDetailsClicked = True
        On Error GoTo SaveErr


        If txtProjectID.Text.Trim = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Alert Message", "<script language=Javascript> alert('Please Select a " & Session("gs_Project_CusLabels_0") & "  to view its Details'); </script>")
            Exit Sub
        End If

        Session("BR_TEDProjectID") = Trim(txtProjectID.Text)

        ' Unlike the time handler, fp_CurrExpProcessedForL runs before the counter is set to -1,
        ' so during that call it still holds its previous value.
        If fi_CurrExpProcessed = -1 Then

        Else
            Call fp_CurrExpProcessedForL("", "")

            fi_CurrExpProcessed = -1
        End If

        If Not Session("BR_TEDProjectID") Is Nothing Then
            Session("ReturnURL") = "ManualInvoice.aspx"
            fb_IsTEELEdited = True

            Session("TEProjID") = txtProjectID.Text.Trim
            Session("TEInvNO") = txtInv.Text.Trim
            Session("TEInvNoBraces") = Me.txtInv.Attributes("InvNoWithBraces")

            Dim dtFrom As String = mdlGProc.gf_ConvertDateToString(ddTEDayFrom.SelectedValue, ddTEMonthFrom.SelectedValue, ddTEYearFrom.SelectedValue)
            Dim dtTo As String = mdlGProc.gf_ConvertDateToString(ddTEDayTo.SelectedValue, ddTEMonthTo.SelectedValue, ddTEYearTo.SelectedValue)

            Session("TEdtFrom") = dtFrom
            Session("TEdtTo") = dtTo

            Session("Clientaddress") = lblClient.Text.Trim & ""
            Session("MIClientRet") = txtClientRetainer.Text.Trim
            Session("MIProjRetAva") = txtRetAva.Text.Trim
            Session("TransID") = ddInvNum.SelectedValue


            Session("chkNonBilllableItems") = chkNonBilllableItems.Checked
            Session("chkShowDates") = chkShowDates.Checked

            Response.Redirect("ExpDetails.aspx")

        End If

        Exit Sub
SaveErr:
        Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "DetailsError", "<script language=Javascript> alert('The expense details could not be opened. " & HttpUtility.JavaScriptStringEncode(Err.Description) & "'); </script>")
    End Sub
End Class
