' Turns an estimate's labor activities and expenses into manual invoice lines, then binds them to
' the invoice grid. Each line is stored twice at the same index: as a row of the DataTable held in
' session under "MInvmyTable", and in parallel arrays such as fs_MIDescription and fd_MITot, with
' fp_AddListEntry called before each array slot is written. Building an invoice follows a fixed
' order: clear the table, add rows, bind the grid through fp_PopulateManualInvoiceGrid, store the
' table back in session, then call fp_CalcArrayTotsLoop. The grid handlers add client script for
' item lookup, handle paging, pad the table to ten rows and alternate sort direction through
' ViewState.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Dimensions Section"
    ' Indexers for row values

#End Region
#Region "Non Page Load Routines"

    ''' <summary>
    ''' Builds a "SERVICES:" header and one row per labor activity, then an "EXPENSES:" header and
    ''' one row per expense, then, when a project is entered, a "Less Amount Billed" row. The
    ''' running index i is written to ArrayNum, so each table row stays matched to its array slot.
    ''' </summary>
    Private Sub fp_CreateInvFromEstimate(ByVal pstrEstimateID As String)
        ' With On Error Resume Next, a failing statement is skipped and execution continues with
        ' the next one instead of raising an exception.
        On Error Resume Next
        ' An empty estimate ID returns before anything is cleared, so the current table and arrays
        ' are kept.
        If pstrEstimateID = "" Then Exit Sub
        ' Reset Billing Cycle dropdown
        ddPrevInvoice.SelectedValue = ""
        ' Now reset Budget Codes dropdown
        ddBudget.SelectedValue = ""
        ' Add Labor Activities
        ' Labor Activities
        Dim cmd As New OleDbCommand
        Dim strSQL As String = "SELECT BADescription, BAHours, BARate, PercentComplete, ActivityID FROM BudgetActivity " &
            "WHERE BudgetID = ?;"
        With cmd
            .Connection = Session("cnGlobal")
            .CommandType = CommandType.Text
            .CommandText = strSQL
            ' OleDb binds ? placeholders by position, so only the order of parameters matters.
            ' This parameter stays on cmd and is reused by the expense query.
            .Parameters.AddWithValue("@BudgetID", pstrEstimateID)
        End With
        Dim reader As OleDbDataReader
        reader = cmd.ExecuteReader
        fp_ResetGlobalVariables(False)
        ' Get the number of rows from the datasource
        myTable = Session("MInvmyTable")

        ' Clearing the session table restarts row positions at 0, in step with i.
        myTable.Clear()
        Dim i As Int32 = 0
        Do While reader.Read
            ' The header is added only when the first record is read, so an estimate with no
            ' activities gets no "SERVICES:" row. The header takes index 0, and the first activity
            ' moves to index 1.
            If i = 0 Then
                Dim drp As DataRow = myTable.NewRow
                drp("Description") = "SERVICES:"
                drp("ArrayNum") = i
                drp("PercentComplete") = DBNull.Value
                drp("ExpFlag") = False
                drp("ManInvItemID") = ""
                drp("ManInvItemType") = ""
                myTable.Rows.Add(drp)
                fp_AddListEntry()
                fs_MIDescription(i) = "SERVICES:"
                fs_MIAmt(i) = ""
                fs_PercentComplete(i) = ""
                fd_MITax(i) = 0
                fd_MITaxAmt(i) = 0
                fd_MITot(i) = 0
                fd_MIPercentCompleteToTal(i) = 0
                fb_ExpFlag(i) = False
                fs_ItemID(i) = ""
                fs_ItemType(i) = ""
                i = i + 1
            End If
            Dim amt As Double = 0
            Dim tot As Double = 0
            Dim dr As DataRow = myTable.NewRow()
            fp_AddListEntry()
            fs_MIDescription(i) = reader("BADescription") & ""
            ' If rate or hours is null, amt and tot stay 0, and Amount and TotalAmt are left unset
            ' for that row.
            If Not IsDBNull(reader("BARate")) And Not IsDBNull(reader("BAHours")) Then
                If Not IsDBNull(reader("PercentComplete")) Then
                    amt = CDbl(reader("BARate")) * CDbl(reader("BAHours"))
                    ' Example: rate 50, hours 10 and 40 percent complete give amt 500 and tot 200.
                    ' Amount shows the full budget and the total shows only the earned part.
                    tot = (CDbl(reader("BARate")) * CDbl(reader("BAHours"))) * (CDbl(reader("PercentComplete")) / 100)
                    ' FormatNumber returns text rounded to the default number of decimals, and
                    ' assigning it back to the Double keeps the rounded value.
                    amt = FormatNumber(amt, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    fs_MIAmt(i) = CStr(amt)
                    fs_PercentComplete(i) = reader("PercentComplete")
                    tot = FormatNumber(tot, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    fd_MITot(i) = tot
                    fd_MIPercentCompleteToTal(i) = tot
                Else
                    amt = CDbl(reader("BARate")) * CDbl(reader("BAHours"))
                    tot = amt
                    fs_PercentComplete(i) = ""
                    amt = FormatNumber(amt, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    fs_MIAmt(i) = CStr(amt)
                    tot = FormatNumber(tot, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    fd_MITot(i) = tot
                    fd_MIPercentCompleteToTal(i) = tot
                End If
            End If
            fd_MITax(i) = 0
            fd_MITaxAmt(i) = 0
            fb_ExpFlag(i) = False
            fb_Memo(i) = ""
            ' ItemType "1" marks labor lines and "0" marks expense lines. The item ID links each
            ' line back to its source activity or expense.
            fs_ItemID(i) = reader("ActivityID") & ""
            fs_ItemType(i) = "1"
            dr = myTable.NewRow()
            dr("Description") = reader("BADescription") & ""
            ' A zero amount leaves Amount null in the table rather than writing "0".
            If amt <> 0 Then dr("Amount") = CStr(amt)
            ' Appending "" turns a DBNull into an empty string, so PercentComplete is set only
            ' when the column holds a value.
            If reader("PercentComplete") & "" <> "" Then dr("PercentComplete") = CDbl(reader("PercentComplete") & "")
            dr("Taxpercent") = 0
            dr("TaxAmt") = 0
            If tot <> 0 Then dr("TotalAmt") = CStr(tot)
            dr("ArrayNum") = i
            dr("ExpFlag") = 0
            dr("ManInvItemID") = reader("ActivityID") & ""
            dr("ManInvItemType") = "1"
            ' Both counters end one past the last filled index, and every added line updates them.
            fi_LastRowNum = i + 1
            fi_RowNum = i + 1
            i = i + 1
            myTable.Rows.Add(dr)
        Loop
        reader.Close()
        reader = Nothing
        ' Expense Table
        strSQL = "SELECT BEDescription, BEUnits, BEMarkUp, BEAmt, BETax1_Rate, BETax2_Rate, BETax3_Rate, PercentComplete, ExpID "
        strSQL = strSQL & "FROM BudgetExpense WHERE BudgetID = ?;"
        ' Only the command text changes; the connection and the BudgetID parameter from the labor
        ' query are reused.
        cmd.CommandText = strSQL
        reader = cmd.ExecuteReader
        Dim j As Int32 = 0
        Do While reader.Read
            ' j only guards the header. It becomes 1 after the first expense, so "EXPENSES:" is
            ' added once, at the index that follows the labor lines.
            If j = 0 Then
                Dim drp As DataRow = myTable.NewRow
                drp("Description") = "EXPENSES:"
                drp("PercentComplete") = DBNull.Value
                drp("ArrayNum") = i
                drp("ExpFlag") = False
                drp("ManInvItemID") = ""
                drp("ManInvItemType") = ""
                myTable.Rows.Add(drp)
                fp_AddListEntry()
                fs_MIDescription(i) = "EXPENSES:"
                fs_MIAmt(i) = ""
                fs_PercentComplete(i) = ""
                fd_MITax(i) = 0
                fd_MITaxAmt(i) = 0
                fd_MITot(i) = 0
                fd_MIPercentCompleteToTal(i) = 0
                fb_ExpFlag(i) = False
                fs_ItemID(i) = ""
                fs_ItemType(i) = ""
                i = i + 1
                j = j + 1
            End If
            Dim tax As Double = 0
            Dim taxamt As Double = 0
            Dim taxrate As Double = 0
            Dim tot As Double = 0
            Dim amt As Double = 0

            Dim dr As DataRow = myTable.NewRow()
            fp_AddListEntry()
            fs_MIDescription(i) = reader("BEDescription") & ""

            If Not IsDBNull(reader("BEUnits")) And Not IsDBNull(reader("BEAmt")) Then

                If Not IsDBNull(reader("PercentComplete")) Then ' Amount with percent complete
                    ' Example: 4 units at 25 and 50 percent complete give amt 100 and tot 50. A 10
                    ' percent markup then sets amt to 55, built from the earned part tot.
                    amt = CDbl(reader("BEUnits")) * CDbl(reader("BEAmt"))
                    tot = (CDbl(reader("BEUnits")) * CDbl(reader("BEAmt"))) * (CDbl(reader("PercentComplete")) / 100)
                    If Not IsDBNull(reader("BEMarkUp")) Then
                        amt = (tot * (1 + (reader("BEMarkUp") / 100)))
                    End If
                    ' The three tax rates are added into one percentage, and a null rate counts as
                    ' 0; for example, 5 and 3 give 8.
                    If Not IsDBNull(reader("BETax1_Rate")) Then
                        taxrate = reader("BETax1_Rate") 'CASE : TFS3874
                    End If
                    If Not IsDBNull(reader("BETax2_Rate")) Then
                        taxrate = taxrate + reader("BETax2_Rate")
                    End If
                    If Not IsDBNull(reader("BETax3_Rate")) Then
                        taxrate = taxrate + reader("BETax3_Rate")
                    End If
                    ' Tax here is on the earned part plus any markup. With tot 100, no markup and
                    ' rates 5 plus 3, tax is 108 and taxamt is 8.
                    Dim baseAmt As Double = tot
                    ' The base becomes the marked-up amount only when a markup exists. With tot
                    ' 50, markup 10 and rate 8, the base is 55, tax is 59.4 and taxamt is 4.4.
                    If Not IsDBNull(reader("BEMarkUp")) Then baseAmt = amt
                    tax = baseAmt * (1 + taxrate / 100)
                    taxamt = baseAmt * (taxrate / 100)
                    fs_PercentComplete(i) = reader("PercentComplete") & ""
                    amt = FormatNumber(amt, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    tax = FormatNumber(tax, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    taxamt = FormatNumber(taxamt, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    taxrate = FormatNumber(taxrate, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    tot = FormatNumber(tot, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    fs_MIAmt(i) = CStr(amt)
                    ' fd_MITot holds the gross total including tax, while
                    ' fd_MIPercentCompleteToTal holds tot, the earned amount before markup and
                    ' tax.
                    fd_MITot(i) = CStr(tax)
                    fd_MIPercentCompleteToTal(i) = tot
                    fd_MITax(i) = taxrate
                    fd_MITaxAmt(i) = taxamt
                    fs_ItemID(i) = reader("ExpID") & ""
                    fs_ItemType(i) = "0"
                Else
                    ' Amount without percent complete
                    amt = CDbl(reader("BEUnits")) * CDbl(reader("BEAmt"))
                    tot = amt
                    If Not IsDBNull(reader("BEMarkUp")) Then
                        ' Example: 2 units at 100 give 200, and a 15 percent markup makes amt 230.
                        ' At 8 percent, tax is 248.4 and taxamt is 18.4, while tot stays 200.
                        amt = amt * (1 + (reader("BEMarkUp") / 100))
                    End If
                    If Not IsDBNull(reader("BETax1_Rate")) Then
                        taxrate = reader("BETax1_Rate")
                    End If
                    If Not IsDBNull(reader("BETax2_Rate")) Then
                        taxrate = taxrate + reader("BETax2_Rate")
                    End If
                    If Not IsDBNull(reader("BETax3_Rate")) Then
                        taxrate = taxrate + reader("BETax3_Rate")
                    End If
                    tax = amt * (1 + taxrate / 100)
                    taxamt = amt * (taxrate / 100)
                    fs_PercentComplete(i) = ""
                    amt = FormatNumber(amt, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    tax = FormatNumber(tax, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    taxamt = FormatNumber(taxamt, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    taxrate = FormatNumber(taxrate, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    tot = FormatNumber(tot, , Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)
                    fs_MIAmt(i) = CStr(amt)
                    fd_MITot(i) = CStr(tax)
                    fd_MIPercentCompleteToTal(i) = tot
                    fd_MITax(i) = taxrate
                    fd_MITaxAmt(i) = taxamt
                    fs_ItemID(i) = reader("ExpID") & ""
                    fs_ItemType(i) = "0"
                End If
            End If
            ' Expense lines set the flag to True in the array and -1 in the table, the numeric
            ' form of True. Labor lines use False and 0.
            fb_ExpFlag(i) = True
            fb_Memo(i) = ""
            dr = myTable.NewRow()
            dr("Description") = reader("BEDescription") & ""
            If amt <> 0 Then dr("Amount") = CStr(amt)
            If reader("PercentComplete") & "" <> "" Then dr("PercentComplete") = CDbl(reader("PercentComplete") & "")
            dr("Taxpercent") = taxrate
            dr("TaxAmt") = taxamt
            ' TotalAmt receives the taxed total only when amt is nonzero.
            If amt <> 0 Then dr("TotalAmt") = CStr(tax)
            dr("ArrayNum") = i
            dr("ExpFlag") = -1
            dr("ManInvItemID") = reader("ExpID") & ""
            dr("ManInvItemType") = "0"
            fi_LastRowNum = i + 1
            fi_RowNum = i + 1
            i = i + 1
            myTable.Rows.Add(dr)
        Loop
        reader.Close()
        reader = Nothing
        ' Before billed amount
        If txtProjectID.Text.Trim <> "" Then
            ' Single quotes in the project ID are doubled before the value goes into the SQL text.
            strSQL = "SELECT SUM(TransactionInvBillAmt) FROM TransactionTable WHERE ProjectID = '" & txtProjectID.Text.Trim.Replace("'", "''") & "' AND PayID IS NULL AND TransactionInvNum <> '0' ;"
            Dim BillAmt As Double = gf_ExecuteQueryScalar(strSQL, Session("cnGlobal"))
            strSQL = "SELECT SUM(InvRetainerAmtApplied) FROM TransactionTable WHERE ProjectID = '" & txtProjectID.Text.Trim.Replace("'", "''") & "' AND PayID IS NULL AND TransactionInvNum <> '0' ;"
            Dim RetainAmt As Double = gf_ExecuteQueryScalar(strSQL, Session("cnGlobal"))
            ' The billed and retainer sums are added and negated so the row reduces the invoice:
            ' billed 1,000 plus retainer 200 gives -1,200.
            Dim BeforeBilled As Double = (BillAmt + RetainAmt) * -1
            Dim dr As DataRow = myTable.NewRow()
            dr("Description") = "Less Amount Billed"
            fp_AddListEntry()
            fs_MIDescription(i) = "Less Amount Billed"
            ' When the deduction is nonzero, the table gets the plain number and the array gets
            ' currency-formatted text. For zero, the table gets currency-formatted zero and the
            ' array gets "0".
            If BeforeBilled <> 0 Then
                dr("Amount") = CStr(BeforeBilled)
                fs_MIAmt(i) = FormatCurrency(CStr(BeforeBilled))
            Else
                dr("Amount") = FormatCurrency("0")
                fs_MIAmt(i) = "0"
            End If
            dr("Taxpercent") = ""
            dr("TaxAmt") = ""
            If BeforeBilled <> 0 Then
                dr("TotalAmt") = CStr(BeforeBilled)
                fd_MITot(i) = CStr(BeforeBilled)
            Else
                dr("TotalAmt") = FormatCurrency("0")
                fd_MITot(i) = 0
            End If
            dr("ArrayNum") = i
            dr("ExpFlag") = -1
            fi_LastRowNum = i + 1
            fi_RowNum = i + 1
            i = i + 1
            myTable.Rows.Add(dr)
        End If
        ' Update the collections and populate the grid
        fp_PopulateManualInvoiceGrid()
        ' After rebinding, no grid row stays selected.
        Me.grdManualInv.SelectedIndex = -1
        ' Stores the rebuilt table in session so later postbacks work on these lines.
        Session("MInvmyTable") = myTable
        ' Runs after every array slot has been written, so the totals include every line.
        fp_CalcArrayTotsLoop()
    End Sub

    ''' <summary>
    ''' An empty ID returns without loading anything. Otherwise the string must parse as a Guid
    ''' before the old invoice is loaded through fp_GetOldInv.
    ''' </summary>
    Private Sub fp_CreateInvFromExistingInv(ByVal pstrTransactionID As String)
        On Error Resume Next
        If pstrTransactionID = "" Then Exit Sub
        Dim GuidVariable As New Guid(pstrTransactionID)
        fp_GetOldInv(GuidVariable)
    End Sub


#End Region
#Region "Global Event Procedures"

    ''' <summary>
    ''' Choosing a budget rebuilds the invoice from that budget, using the trimmed selected value.
    ''' </summary>
    Protected Sub ddBudget_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddBudget.SelectedIndexChanged
        Me.fp_CreateInvFromBudget(ddBudget.SelectedValue.Trim)
    End Sub

    ''' <summary>
    ''' Only the edit row and the footer get script hooks. Typing in the item ID box calls GetItems
    ''' for matches, browser autocomplete is switched off, and leaving the box calls hideListbox
    ''' with the row's UniqueID.
    ''' </summary>
    Protected Sub grdManualInv_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdManualInv.ItemDataBound
        If e.Item.ItemType = ListItemType.EditItem Or e.Item.ItemType = ListItemType.Footer Then
            Dim strUserID As String = e.Item.UniqueID
            If e.Item.ItemType = ListItemType.EditItem Then
                CType(e.Item.FindControl("txtEditItemID"), TextBox).Attributes.Add("onkeyup", "javascript:GetItems(this,event,'MIItemsTableAJAX',false)")
                CType(e.Item.FindControl("txtEditItemID"), TextBox).Attributes.Add("autocomplete", "off")
                CType(e.Item.FindControl("txtEditItemID"), TextBox).Attributes.Add("onblur", "javascript:hideListbox('lstMatch','" & strUserID & "')")
            End If
            If e.Item.ItemType = ListItemType.Footer Then
                CType(e.Item.FindControl("txtNewItemID"), TextBox).Attributes.Add("onkeyup", "javascript:GetItems(this,event,'MIItemsTableAJAX',false)")
                CType(e.Item.FindControl("txtNewItemID"), TextBox).Attributes.Add("autocomplete", "off")
                CType(e.Item.FindControl("txtNewItemID"), TextBox).Attributes.Add("onblur", "javascript:hideListbox('lstMatch','" & strUserID & "')")
            End If
        End If
    End Sub

    ''' <summary>
    ''' A page change drops any open edit row and rebinds at the new page index. Any error is
    ''' swallowed by the empty Catch.
    ''' </summary>
    Private Sub grdManaulInv_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdManualInv.PageIndexChanged
        Try
            Me.grdManualInv.CurrentPageIndex = e.NewPageIndex
            Me.grdManualInv.EditItemIndex = -1
            fp_PopulateManualInvoiceGrid(Me.grdManualInv.CurrentPageIndex)
        Catch
        End Try
    End Sub

    Protected Sub grdManaulInv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdManualInv.SelectedIndexChanged
    End Sub

#End Region
#Region "Page Load"

    ''' <summary>
    ''' A PageNumber of 0, which is also the default, shows the first page.
    ''' </summary>
    Public Sub fp_PopulateManualInvoiceGrid(Optional PageNumber As Integer = 0, Optional NotAllRows As Boolean = False)
        Try
            If PageNumber = 0 Then
                grdManualInv.CurrentPageIndex = 0
            Else
                grdManualInv.CurrentPageIndex = PageNumber
            End If

            ' Get the number of rows from the datasource
            myTable = Session("MInvmyTable")

            ' Pads the table with blank rows, each with matching empty array slots, so the grid
            ' always has at least ten lines. For example, a table of 7 rows gets new rows at
            ' indexes 7, 8 and 9.
            If myTable.Rows.Count < 10 Then
                For i As Int32 = myTable.Rows.Count To 9 Step 1
                    Dim dr As DataRow = myTable.NewRow()
                    dr("ExpFlag") = False
                    dr("ArrayNum") = i
                    myTable.Rows.Add(dr)
                    fp_AddListEntry()
                    fs_MIDescription(i) = ""
                    fs_MIAmt(i) = ""
                    fs_PercentComplete(i) = ""
                    fd_MITax(i) = 0
                    fd_MITaxAmt(i) = 0
                    fd_MITot(i) = 0
                    fd_MIPercentCompleteToTal(i) = 0
                    fb_ExpFlag(i) = False
                    fs_ItemID(i) = ""
                    fs_ItemType(i) = ""
                Next i
            End If
            ' The page size is read from the rows dropdown on every bind.
            grdManualInv.PageSize = CInt(ddRows.SelectedValue)
            Dim dv As DataView = myTable.DefaultView
            ' When a sort field is set, each bind flips the direction stored in ViewState, so
            ' binds alternate between ascending and descending. The first sort is ascending
            ' because a missing ViewState value converts to False.
            If sortField <> "" Then
                bToggle = CBool(ViewState("bToggle"))
                If bToggle Then
                    dv.Sort = sortField & " DESC "
                Else
                    dv.Sort = sortField & " ASC "
                End If
                bToggle = Not bToggle
                ViewState("bToggle") = bToggle
            End If
            grdManualInv.DataSource = dv
            grdManualInv.DataBind()
        Catch ex As Exception
        End Try
    End Sub


#End Region


End Class
