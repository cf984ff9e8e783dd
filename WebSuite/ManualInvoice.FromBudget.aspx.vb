' Builds manual invoice lines from one budget. It reads the budget's activity rows, then its
' expense rows, through one OleDb command on the session connection. Each line is written twice at
' the same index: once into the session-held DataTable and once into the page's parallel per-line
' lists, with the counter irow keeping both in step. If a project ID is entered, a negative
' billed-to-date line from TransactionTable is appended. The grid is then bound, the table is
' stored back in session and the totals are recalculated. Because of On Error Resume Next, a
' failing statement does not stop the procedure; execution continues with the next statement.
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Fills the grid in a fixed order: a SERVICES: heading and the budget activities, then an
    ''' EXPENSES: heading and the budget expenses, then a Less Amount Billed row. Each grid row's
    ''' ArrayNum equals its index in the page's line lists.
    ''' </summary>
    Private Sub fp_CreateInvFromBudget(ByVal pstrBudgetID As String)
        '-----------------------------------------------------------------------------
        ' Procedure   : fp_CreateInvFromBudget
        ' DateTime    : 5/18/2006 10:40
        ' Purpose     : Populates the datagrid with the data from the chosen Budget ID
        '-----------------------------------------------------------------------------
        Dim iCmd As New OleDbCommand, strSQL As String, iReader As OleDbDataReader
        Dim drEx As DataRow
        Dim irow As Integer

        'Reset the frames
        On Error Resume Next
        ' An empty budget ID leaves before anything is cleared, so the grid and lists keep their
        ' current contents.
        If pstrBudgetID = "" Then Exit Sub

        ' Both dropdowns are set to the blank value, so neither a previous invoice nor an estimate
        ' stays selected while the lines come from a budget.
        ddPrevInvoice.SelectedValue = ""
        ddEstimate.SelectedValue = ""
        strSQL = "SELECT BADescription, BAHours, BARate , PercentComplete, ActivityID " & _
                 "FROM BudgetActivity WHERE BudgetID = ?;"
        With iCmd
            'Populate labor rows
            .Connection = Session("cnGlobal")
            .CommandType = CommandType.Text
            .CommandText = strSQL
            .Parameters.AddWithValue("@BudgetID", pstrBudgetID)
        End With
        ' This reader has to be closed before the same command can run the expense query on the
        ' same connection.
        iReader = iCmd.ExecuteReader()

        'Reset ManualInvoice arrays in case they were changed when a previous gross was selected
        fp_ResetGlobalVariables(False)
        'Clear datatable
        myTable = Session("MInvmyTable")
        ' DataTable.Clear removes the rows but keeps the columns, so the rows added below fit the
        ' existing schema.
        myTable.Clear()

        irow = 0
        Dim wrkAmt As Double
        Dim markwrkAmt As Double
        While iReader.Read
            ' The heading is added only when the first activity is read. A budget with no
            ' activities gets no SERVICES: row, and its expense lines start at index 0.
            If irow = 0 Then
                drEx = myTable.NewRow
                drEx("Description") = "SERVICES:"
                drEx("ArrayNum") = irow
                drEx("PercentComplete") = DBNull.Value
                drEx("ExpFlag") = False
                drEx("ManInvItemID") = ""
                drEx("ManInvItemType") = ""
                myTable.Rows.Add(drEx)
                fp_AddListEntry()
                fs_MIDescription.Item(irow) = "SERVICES:"
                fs_MIAmt.Item(irow) = ""
                fs_PercentComplete.Item(irow) = ""
                fd_MITax.Item(irow) = 0
                fd_MITaxAmt.Item(irow) = 0
                fd_MITot.Item(irow) = 0
                fd_MIPercentCompleteToTal.Item(irow) = 0
                fb_ExpFlag.Item(irow) = False
                fs_ItemID.Item(irow) = ""
                fs_ItemType.Item(irow) = ""
                irow = irow + 1
            End If
            wrkAmt = 0
            markwrkAmt = 0
            drEx = myTable.NewRow
            fp_AddListEntry()
            fs_MIDescription.Item(irow) = iReader("BADescription") & ""
            ' If rate or hours is null, wrkAmt stays 0. The row then gets no Amount or TotalAmt,
            ' and its amount and total list slots are not written.
            If Not IsDBNull(iReader("BARate")) And Not IsDBNull(iReader("BAHours")) Then
                If Not IsDBNull(iReader("PercentComplete")) Then
                    ' The amount is the full rate times hours, while markwrkAmt is the earned
                    ' share. Rate 100, hours 10 and 40 percent give 1000 and 400.
                    wrkAmt = CDbl(iReader("BARate")) * CDbl(iReader("BAHours"))
                    markwrkAmt = CDbl(iReader("BARate")) * CDbl(iReader("BAHours")) * (CDbl(iReader("PercentComplete")) / 100)
                    ' FormatNumber returns text. Assigning that text back to the Double rounds the
                    ' value to the regional default number of decimals.
                    wrkAmt = FormatNumber(wrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    fs_MIAmt.Item(irow) = CStr(wrkAmt)
                    fs_PercentComplete.Item(irow) = iReader("PercentComplete")
                    markwrkAmt = FormatNumber(markwrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    fd_MITot.Item(irow) = markwrkAmt
                    fd_MIPercentCompleteToTal.Item(irow) = markwrkAmt
                Else
                    ' With no percent complete, the total equals the full amount. Rate 100 and
                    ' hours 10 give 1000 for both.
                    wrkAmt = CDbl(iReader("BARate")) * CDbl(iReader("BAHours"))
                    markwrkAmt = wrkAmt
                    fs_PercentComplete.Item(irow) = ""
                    wrkAmt = FormatNumber(wrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    fs_MIAmt.Item(irow) = CStr(wrkAmt)
                    markwrkAmt = FormatNumber(markwrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    fd_MITot.Item(irow) = markwrkAmt
                    fd_MIPercentCompleteToTal.Item(irow) = markwrkAmt
                End If
            End If
            fd_MITax.Item(irow) = 0
            fd_MITaxAmt.Item(irow) = 0
            fb_ExpFlag.Item(irow) = False
            fb_Memo.Item(irow) = ""
            ' Item type "1" marks activity lines, and "0" marks expense lines below.
            fs_ItemID.Item(irow) = iReader("ActivityID") & ""
            fs_ItemType.Item(irow) = "1"
            'Add to Datatable
            drEx = myTable.NewRow
            drEx("Description") = iReader("BADescription") & ""
            ' A zero amount leaves Amount and TotalAmt null in the table rather than storing 0.
            If wrkAmt <> 0 Then
                drEx("Amount") = CStr(wrkAmt)
            End If
            ' Concatenating a null percent with "" gives an empty string, so the column stays null
            ' instead of failing in CDbl.
            If (iReader("PercentComplete") & "" <> "") Then
                drEx("PercentComplete") = CDbl(iReader("PercentComplete") & "")
            End If
            drEx("Taxpercent") = 0
            drEx("TaxAmt") = 0
            If wrkAmt <> 0 Then
                drEx("TotalAmt") = CStr(markwrkAmt)
            End If
            drEx("ArrayNum") = irow
            ' ExpFlag is 0 for activity lines and -1 (the value of True in VB) for expense lines
            ' and the billed line.
            drEx("ExpFlag") = 0
            drEx("ManInvItemID") = iReader("ActivityID") & ""
            drEx("ManInvItemType") = "1"
            ' After each line, both counters hold the number of lines written so far, which is
            ' also the next free index.
            fi_LastRowNum = irow + 1
            fi_RowNum = irow + 1
            irow = irow + 1

            myTable.Rows.Add(drEx)

        End While
        iReader.Close()
        iReader = Nothing

        'Populate expense rows
        strSQL = "SELECT BEDescription, BEUnits, BEMarkUp, BEAmt, BETax1_Rate, BETax2_Rate, BETax3_Rate, PercentComplete, ExpID "
        strSQL = strSQL & "FROM BudgetExpense WHERE BudgetID = ?;"

        ' The command keeps its @BudgetID parameter. OleDb binds parameters by position, so the
        ' single ? in this query gets the same budget ID.
        iCmd.CommandText = strSQL
        iReader = iCmd.ExecuteReader()
        Dim exprow As Integer
        exprow = 0
        While iReader.Read
            ' exprow is used only as a flag: it becomes 1 once the EXPENSES: heading has been
            ' added.
            If exprow = 0 Then
                drEx = myTable.NewRow
                drEx("Description") = "EXPENSES:"
                drEx("PercentComplete") = DBNull.Value
                drEx("ArrayNum") = irow
                drEx("ExpFlag") = False
                drEx("ManInvItemID") = ""
                drEx("ManInvItemType") = ""
                myTable.Rows.Add(drEx)
                fp_AddListEntry()
                fs_MIDescription.Item(irow) = "EXPENSES:"
                fs_MIAmt.Item(irow) = ""
                fs_PercentComplete.Item(irow) = ""
                fd_MITax.Item(irow) = 0
                fd_MITaxAmt.Item(irow) = 0
                fd_MITot.Item(irow) = 0
                fd_MIPercentCompleteToTal.Item(irow) = 0
                fb_ExpFlag.Item(irow) = False
                fs_ItemID.Item(irow) = ""
                fs_ItemType.Item(irow) = ""
                irow = irow + 1
                exprow = exprow + 1
            End If
            wrkAmt = 0
            Dim wrktax As Double
            wrktax = 0
            Dim wrktaxamt As Double
            wrktaxamt = 0
            Dim wrkTot As Double
            wrkTot = 0
            markwrkAmt = 0
            Dim drEx1 As DataRow
            drEx1 = myTable.NewRow
            fp_AddListEntry()

            fs_MIDescription.Item(irow) = iReader("BEDescription") & ""
            If Not IsDBNull(iReader("BEUnits")) And Not IsDBNull(iReader("BEAmt")) Then
                If Not IsDBNull(iReader("PercentComplete")) Then
                    wrkAmt = CDbl(iReader("BEUnits")) * CDbl(iReader("BEAmt"))
                    ' With a percent, markup is applied to the earned share. Units 2, BEAmt 50 and
                    ' 50 percent give markwrkAmt 50, and a markup of 10 gives wrkAmt 55.
                    markwrkAmt = (CDbl(iReader("BEUnits")) * CDbl(iReader("BEAmt"))) * (CDbl(iReader("PercentComplete")) / 100)
                    If Not IsDBNull(iReader("BEMarkUp")) Then
                        wrkAmt = markwrkAmt * (1 + (iReader("BEMarkUp") / 100))
                    End If
                    ' The three tax rates are added together, and a null rate counts as 0. For
                    ' example, 5 and 3 give 8.
                    If Not IsDBNull(iReader("BETax1_Rate")) Then
                        wrktax = iReader("BETax1_Rate")
                    End If
                    If Not IsDBNull(iReader("BETax2_Rate")) Then
                        wrktax = wrktax + iReader("BETax2_Rate")
                    End If
                    If Not IsDBNull(iReader("BETax3_Rate")) Then
                        wrktax = wrktax + iReader("BETax3_Rate")
                    End If
                    ' Tax is taken on the earned amount plus any markup. With an earned amount of
                    ' 50, no markup and 8 percent, the tax is 4 and the total is 54.
                    Dim baseAmt As Double = markwrkAmt
                    ' With a markup, tax is taken on the marked-up amount. Continuing 55 at 8
                    ' percent gives a tax of 4.4 and a total of 59.4.
                    If Not IsDBNull(iReader("BEMarkUp")) Then baseAmt = wrkAmt
                    wrkTot = baseAmt * (1 + (wrktax / 100))
                    wrktaxamt = baseAmt * (wrktax / 100)
                    fs_PercentComplete.Item(irow) = (iReader("PercentComplete") & "")

                    wrkAmt = FormatNumber(wrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    wrkTot = FormatNumber(wrkTot, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    wrktaxamt = FormatNumber(wrktaxamt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    wrktax = FormatNumber(wrktax, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    markwrkAmt = FormatNumber(markwrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    fs_MIAmt.Item(irow) = CStr(wrkAmt)
                    fd_MITot.Item(irow) = CStr(wrkTot)
                    fd_MITax.Item(irow) = wrktax
                    fd_MITaxAmt.Item(irow) = wrktaxamt
                    fd_MIPercentCompleteToTal.Item(irow) = markwrkAmt
                    fs_ItemID.Item(irow) = iReader("ExpID") & ""
                    fs_ItemType.Item(irow) = "0"

                Else
                    fs_PercentComplete.Item(irow) = ""
                    ' Without a percent, markup is applied to the full amount. Units 2 and BEAmt
                    ' 50 give 100, a markup of 10 gives 110, and 8 percent tax gives 8.8 and a
                    ' total of 118.8.
                    wrkAmt = CDbl(iReader("BEUnits")) * CDbl(iReader("BEAmt"))
                    If Not IsDBNull(iReader("BEMarkUp")) Then
                        wrkAmt = wrkAmt * (1 + (iReader("BEMarkUp") / 100))
                    End If
                    markwrkAmt = wrkAmt
                    If Not IsDBNull(iReader("BETax1_Rate")) Then
                        wrktax = iReader("BETax1_Rate")
                    End If
                    If Not IsDBNull(iReader("BETax2_Rate")) Then
                        wrktax = wrktax + iReader("BETax2_Rate")
                    End If
                    If Not IsDBNull(iReader("BETax3_Rate")) Then
                        wrktax = wrktax + iReader("BETax3_Rate")
                    End If
                    wrkTot = wrkAmt * (1 + (wrktax / 100))
                    wrktaxamt = wrkAmt * (wrktax / 100)

                    wrkAmt = FormatNumber(wrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    wrkTot = FormatNumber(wrkTot, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    wrktaxamt = FormatNumber(wrktaxamt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    wrktax = FormatNumber(wrktax, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    markwrkAmt = FormatNumber(markwrkAmt, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    fs_MIAmt.Item(irow) = CStr(wrkAmt)
                    fd_MITot.Item(irow) = CStr(wrkTot)
                    fd_MITax.Item(irow) = wrktax
                    fd_MITaxAmt.Item(irow) = wrktaxamt
                    fd_MIPercentCompleteToTal.Item(irow) = markwrkAmt
                    fs_ItemID.Item(irow) = iReader("ExpID") & ""
                    fs_ItemType.Item(irow) = "0"
                End If

            End If
            ' Every expense line is flagged as an expense, even when its units or amount were null
            ' and no amounts were written.
            fb_ExpFlag.Item(irow) = True
            fb_Memo.Item(irow) = ""
            drEx1("Description") = iReader("BEDescription") & ""
            If wrkAmt <> 0 Then
                drEx1("Amount") = CStr(wrkAmt)
            End If
            If (iReader("PercentComplete") & "" <> "") Then
                drEx1("PercentComplete") = CDbl(iReader("PercentComplete") & "")
            End If
            ' Tax percent and tax amount are always written, so lines with null inputs store 0
            ' rather than null.
            drEx1("Taxpercent") = wrktax
            drEx1("TaxAmt") = wrktaxamt
            If wrkAmt <> 0 Then
                drEx1("TotalAmt") = CStr(wrkTot)
            End If
            drEx1("ArrayNum") = irow
            drEx1("ExpFlag") = -1
            drEx1("ManInvItemID") = iReader("ExpID") & ""
            drEx1("ManInvItemType") = "0"
            fi_LastRowNum = irow + 1
            fi_RowNum = irow + 1
            irow = irow + 1
            myTable.Rows.Add(drEx1)
        End While
        iReader.Close()
        iReader = Nothing

        ' The billed-to-date line is added only when a project ID is entered. It counts only
        ' transactions that have an invoice number other than '0' and no PayID.
        If txtProjectID.Text.Trim <> "" Then
            strSQL = "SELECT SUM(TransactionInvBillAmt) FROM TransactionTable WHERE ProjectID = '" & Replace(txtProjectID.Text.Trim, "'", "''") & "' AND PayID IS NULL AND TransactionInvNum <> '0' ;"
            Dim dcost As Double = gf_ExecuteQueryScalar(strSQL, Session("cnGlobal"))
            strSQL = "SELECT SUM(InvRetainerAmtApplied) FROM TransactionTable WHERE ProjectID = '" & Replace(txtProjectID.Text.Trim, "'", "''") & "' AND PayID IS NULL AND TransactionInvNum <> '0' ;"
            Dim dret As Double = gf_ExecuteQueryScalar(strSQL, Session("cnGlobal"))
            ' Billed cost and applied retainer are added and negated. For example, 1200 and 300
            ' give -1500.
            Dim dAmt As Double = (dcost + dret) * -1

            drEx = myTable.NewRow
            drEx("Description") = "Less Amount Billed"
            fp_AddListEntry()
            fs_MIDescription.Item(irow) = "Less Amount Billed"
            If dAmt <> 0 Then
                drEx("Amount") = CStr(dAmt)
                ' The list holds a currency-formatted string, while the table Amount holds the
                ' plain number text.
                fs_MIAmt.Item(irow) = FormatCurrency(CStr(dAmt), -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                fd_MIPercentCompleteToTal.Item(irow) = fs_MIAmt.Item(irow)
            Else
                ' For zero, the table receives currency-formatted text and the list receives "0".
                ' This is the reverse of the nonzero case above.
                drEx("Amount") = FormatCurrency("0", -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                fs_MIAmt.Item(irow) = "0"
                fd_MIPercentCompleteToTal.Item(irow) = fs_MIAmt.Item(irow)
            End If
            drEx("Taxpercent") = ""
            drEx("TaxAmt") = ""
            If dAmt <> 0 Then
                drEx("TotalAmt") = CStr(dAmt)
                fd_MITot.Item(irow) = CStr(dAmt)
            Else
                drEx("TotalAmt") = FormatCurrency("0", -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                fd_MITot.Item(irow) = 0
            End If
            drEx("ArrayNum") = irow
            ' The billed line carries the expense flag value but gets no item ID or item type.
            drEx("ExpFlag") = -1
            fi_LastRowNum = irow + 1
            fi_RowNum = irow + 1
            irow = irow + 1
            myTable.Rows.Add(drEx)
        End If

        'Bind the datatable to the grid
        fp_PopulateManualInvoiceGrid(0, False)

        ' Clearing the selection keeps the newly bound grid from having a row selected.
        grdManualInv.SelectedIndex = -1
        ' Storing the table back in session lets later requests see these rows.
        Session("MInvmyTable") = myTable
        ' Totals are recalculated from the per-line lists after the grid has been bound.
        fp_CalcArrayTotsLoop()

    End Sub


End Class
