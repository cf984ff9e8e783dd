' Handles the manual invoice page's grid of line items, its list of existing invoices, printing,
' and the reversal of a saved invoice. Grid commands go to fp_Save or fp_DeleteRecord. Deletion
' keeps the session table MInvmyTable and a set of per-line lists aligned by row index, then
' recalculates totals and rebinds the grid. Printing runs ff_process, picks a report file, flags
' the invoice with send/bill flag 'B' and opens the report; that flag removes the invoice from the
' list fp_PopulateComboitems loads. ff_Reverse refuses invoices with payments, then deletes and
' resets the invoice's linked rows in one database transaction on the shared session connection
' cnGlobal.
Imports System.Web.UI.WebControls

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Turns off scroll restoration and emits a client script that calls LogoutNavigator, which the
    ''' page's client code must define.
    ''' </summary>
    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkClose.Click
        Dim Str As String

        Me.MaintainScrollPositionOnPostBack = False
        Str = "<script language=Javascript> LogoutNavigator(); </script>"
        ' ClientScript registers a given type and key only once per request, so another block
        ' keyed "Alert Message" in the same request, as ff_Reverse uses, would be dropped.
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Alert Message", Str)
    End Sub

    ''' <summary>
    ''' Removes the deleted line from the session table and from each parallel per-line list,
    ''' renumbers ArrayNum, recalculates totals and rebinds the grid on its first page. Called
    ''' without event args it does nothing.
    ''' </summary>
    Private Sub fp_DeleteRecord(Optional ByVal e As DataGridCommandEventArgs = Nothing)
        Dim i As Integer
        Dim lastRow As Integer

        If IsNothing(e) Then Exit Sub

        myTable = Session("MInvmyTable")
        If myTable.Rows.Count = 0 Then Exit Sub

        ' ItemIndex counts from the top of the shown page, so the page offset is added to get the
        ' row in the whole table: item 3 on page index 2 with a page size of 10 gives 3 + 2*10 =
        ' 23.
        i = e.Item.ItemIndex + (grdManualInv.CurrentPageIndex * grdManualInv.PageSize)

        myTable.Rows.RemoveAt(i)
        ' These lists hold one entry per table row in the same order, so each must lose the same
        ' index; skipping one would shift its later entries onto the wrong lines.
        fs_MIDescription.RemoveAt(i)
        fs_ItemID.RemoveAt(i)
        fs_ItemType.RemoveAt(i)
        fs_MIAmt.RemoveAt(i)
        fs_PercentComplete.RemoveAt(i)
        fd_MITax.RemoveAt(i)
        fd_MITaxAmt.RemoveAt(i)
        fd_MITot.RemoveAt(i)
        fd_MIPercentCompleteToTal.RemoveAt(i)
        fb_ExpFlag.RemoveAt(i)
        fb_Memo.RemoveAt(i)
        ' Renum ArrayNum:
        lastRow = myTable.Rows.Count - 1
        ' Sets ArrayNum to each row's new position so it matches the list indexes again. When the
        ' loop ends, i is lastRow + 1, which the counters below rely on: with 5 rows left i ends
        ' at 5 and both counters become 4; with none left the loop is skipped, i is 0 and they
        ' become -1.
        For i = 0 To lastRow
            'Edit ArrayNum:
            myTable.Rows(i)("ArrayNum") = i
        Next

        ' Need to recalc myTable:
        fi_LastRowNum = i - 1
        fi_RowNum = i - 1
        ' The totals are recalculated before the table is written back to the session, so the
        ' stored table follows the recalculation.
        fp_CalcArrayTotsLoop()

        Session("MInvmyTable") = myTable
        ' Clears edit mode for the rebind, and the grid returns to page 0 whatever page the
        ' deleted row was on.
        grdManualInv.EditItemIndex = -1

        ' rebind grid here:
        fp_PopulateManualInvoiceGrid(0, False)

    End Sub

    ''' <summary>
    ''' Fills the invoice list with manual invoices (TransactionManInv of -1 or 1) not flagged 'B',
    ''' ordered by invoice number; fp_MarkInvPrinted sets that flag, so printed invoices drop out.
    ''' Any exception is caught and discarded.
    ''' </summary>
    Sub fp_PopulateComboitems(ByVal InvoiceOnly As Boolean)
        Try
            Dim SQLString As String
            SQLString = "SELECT TransactionID,TransactionInvNum, InvoiceDate, ProjectID, TransactionInvBillAmt "
            SQLString += "FROM TransactionTable WHERE (TransactionManInv = -1 or TransactionManInv = 1) AND TransactionInvSendBillFlag<>'B'"
            SQLString += " ORDER BY TransactionInvNum;"

            ddInvNum.DataSource = Nothing
            ddInvNum.DataSource = gf_GetDataTable(Session("cnGlobal"), SQLString, 0, 0, 0, True)
            ddInvNum.DataTextField = "TransactionInvNum"
            ' Each entry shows the invoice number but carries its TransactionID as value, which
            ' ddInvNum_SelectedIndexChanged passes on.
            ddInvNum.DataValueField = "TransactionID"
            ddInvNum.DataBind()
            'a first, empty entry lets the first invoice be picked (a change event)
            ddInvNum.Items.Insert(0, "")
        Catch ex As Exception

        Finally
        End Try
    End Sub

    Protected Sub ddInvNum_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddInvNum.SelectedIndexChanged
        ' The TransactionID from the value field is used, not the displayed number; picking the
        ' blank first entry passes an empty value.
        fp_CreateInvFromExistingInv(ddInvNum.SelectedValue)
        Session("PrevInvoice") = 1
    End Sub

    ''' <summary>
    ''' The grid raises ItemCommand for every command, including Edit, Update and Delete, which have
    ''' their own handlers; only "Insert" from the footer is acted on here, so those are not handled
    ''' twice.
    ''' </summary>
    Public Sub do_Insert(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles grdManualInv.ItemCommand

        Select Case e.CommandName
            Case "Insert" : fp_Save(e)
            Case Else
        End Select
    End Sub

    Public Sub do_Edit(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles grdManualInv.EditCommand
        ' The footer insert row is hidden while a line is being edited; do_Cancel, do_Update and
        ' do_Delete show it again.
        grdManualInv.ShowFooter = False
        ' EditItemIndex is relative to the shown page, so the rebind keeps the current page index.
        grdManualInv.EditItemIndex = e.Item.ItemIndex
        fp_PopulateManualInvoiceGrid(grdManualInv.CurrentPageIndex, False)
    End Sub

    Public Sub do_Cancel(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles grdManualInv.CancelCommand
        grdManualInv.ShowFooter = True
        grdManualInv.EditItemIndex = -1
        fp_PopulateManualInvoiceGrid(grdManualInv.CurrentPageIndex, False)
    End Sub

    Protected Sub do_Update(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles grdManualInv.UpdateCommand
        Select Case e.CommandName
            ' Edits are saved through the same fp_Save used for footer inserts.
            Case "Update" : fp_Save(e)
                grdManualInv.ShowFooter = True
            Case Else
        End Select
    End Sub

    Protected Sub do_Delete(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles grdManualInv.DeleteCommand
        Select Case e.CommandName
            Case "Delete" : fp_DeleteRecord(e)
                grdManualInv.ShowFooter = True
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Sets the send/bill flag to 'B' on every transaction row whose invoice number equals the
    ''' trimmed txtInv text, using a positional OleDb parameter. Errors are discarded, and the
    ''' command is disposed either way.
    ''' </summary>
    Private Sub fp_MarkInvPrinted()
        Dim Command As New OleDb.OleDbCommand
        Dim sqlstring As String

        Try
            With Command
                .CommandType = CommandType.Text
                .Connection = Session("cnGlobal")
                sqlstring = "UPDATE TransactionTable "
                sqlstring += "SET TransactionTable.TransactionInvSendBillFlag = 'B' "
                sqlstring += " WHERE (TransactionTable.TransactionInvNum = ?);"
                .CommandText = sqlstring
                .Parameters.AddWithValue("@InvNum", Trim(txtInv.Text))
                .ExecuteNonQuery()
            End With

        Catch ex As Exception

        Finally
            Command.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when a project is entered and ff_process returns nonzero, then stores the report
    ''' file and invoice number in the session for gp_OpenReport, flags the invoice, calls
    ''' fp_NewMInvoice and opens the report. Any exception becomes an escaped alert.
    ''' </summary>
    Private Sub fp_PrintManualInv()
        Dim lb_IsNew As Integer
        Dim ls_InvoiceFile As String = ""
        Dim SQLString As String
        Dim str As String

        Try
            If txtProjectID.Text.Trim = "" Then
                Str = "<script language=Javascript> alert('You must enter a " & Session("gs_Project_CusLabels_0") & " before processing/Printing an invoice.')</script>"
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "AlertMsg", Str)

                Exit Sub
            End If

            lb_IsNew = ff_process()

            ' lb_IsNew is an Integer, so the comparison with False stops printing only when
            ' ff_process returns 0.
            If lb_IsNew = False Then Exit Sub

            'get rpt name:
            SQLString = "SELECT ProjectMIFile FROM Project WHERE ProjectID = '" & txtProjectID.Text.Trim.Replace("'", "''") & "' AND ProjectMIType = 'Custom';"
            ' A project's own report file is used only when its ProjectMIType is 'Custom'.
            ls_InvoiceFile = gf_ExecuteQueryScalar(SQLString, Session("cnGlobal"))

            If ls_InvoiceFile <> "" Then
                ' LastIndexOf is zero-based and Mid one-based, so adding 2 starts just after the
                ' last backslash: for "C:\Reports\Inv.rpc" the index is 10 and Mid from 12 gives
                ' "Inv.rpc". With no backslash the index is -1 and Mid from 1 keeps the whole
                ' name.
                ls_InvoiceFile = Mid(ls_InvoiceFile, ls_InvoiceFile.LastIndexOf("\") + 2)
            End If

            If ls_InvoiceFile = "" Then
                ' Falls back to the MODULE_REPORTS_MANUALINV setting, then to "Manual
                ' Invoice.rpc"; the & "" turns a Nothing result into an empty string before the
                ' test.
                ls_InvoiceFile = gf_GetSettings(Session("cnGlobal"), "MODULE_REPORTS_MANUALINV", "", False, "") & ""
                If ls_InvoiceFile = "" Then
                    ls_InvoiceFile = "Manual Invoice.rpc"
                Else
                    ls_InvoiceFile = Mid(ls_InvoiceFile, ls_InvoiceFile.LastIndexOf("\") + 2)
                End If
            End If

            Session("MI_ProjectInvoiceFile") = ls_InvoiceFile

            Session("MI_InvNum") = txtInv.Text.Trim

            ' fp_MarkInvPrinted reads txtInv itself, so it runs before fp_NewMInvoice; the number
            ' the report needs is already copied to MI_InvNum.
            fp_MarkInvPrinted()
            fp_NewMInvoice()

            gp_OpenReport("Manual Invoice", Session, Me.Page, True, False)
        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "ProcessError", "<script language=Javascript> alert('The invoice could not be processed. " & ff_JsEncode(ex.Message) & "'); </script>")
        End Try
    End Sub
    Private Shared Function ff_JsEncode(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    Protected Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        fp_PrintManualInv()
    End Sub

    Protected Sub lnkPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkPrint.Click
        fp_PrintManualInv()
    End Sub


    ''' <summary>
    ''' Looks up the unpaid manual-invoice transaction for the number in txtInv and reverses that
    ''' row alone. When none is found, Exit Function leaves the default result, False.
    ''' </summary>
    Private Function fp_ReverseInvoice(ByVal pInvNum As String) As Boolean
        Dim success As Integer = 0
        Dim dt As DataTable = Session("dtIR")
        Dim ls_SQL As String
        Dim TransactionID As String

        ls_SQL = "SELECT TransactionID FROM TransactionTable WHERE (TransactionInvNum = '" & txtInv.Text.Trim.Replace("'", "''") & "') "
        ls_SQL += "AND (PAYID IS NULL) AND (TransactionManInv = -1);"
        TransactionID = gf_ExecuteQueryScalar(ls_SQL, Session("cnGlobal"))
        If TransactionID = "" Then Exit Function

        success = 0

        ' The string arguments convert to Boolean as numbers, "0" to False for Joint and "-1" to
        ' True for IsManualInv; the Boolean result stored in an Integer is -1 for True and 0 for
        ' False.
        success = ff_Reverse(0, txtInv.Text.Trim, TransactionID, "0", "-1")

        If success = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' When a payment exists, Exit Function returns the default False without changing data; any
    ''' error jumps to ReverseError.
    ''' </summary>
    Private Function ff_Reverse(ByVal CheckPayment As Integer, ByVal InvNum As String, ByVal TransactionID As String, ByVal Joint As Boolean, ByVal IsManualInv As Boolean) As Boolean
        ' This function reverses an entire invoice. It deletes the transaction
        ' entry. It resets the billing schedule entries and it resets
        ' the billed values for all expenses and time records.
        ' If Joint=True reverse all invoices with the same invnum.
        ' IsManualInv: true if also delete corresponding Manual Invoice Detail records

        Dim Str1 As String
        Dim InvWhereStr As String
        Dim SQLString As String
        Dim tempDB As String
        Dim r As OleDb.OleDbDataReader
        Dim RevCmd As OleDb.OleDbCommand
        Dim Success As Boolean = False
        Dim tx As OleDb.OleDbTransaction = Nothing

        On Error GoTo ReverseError
        ' CHECK and make sure there are no payments associated with this invoice
        InvWhereStr = ""
        SQLString = "SELECT TransactionTable.PayID FROM TRansactionTable "
        ' On the SQL provider PayID is converted to text before the comparison with an empty
        ' string; other providers compare it directly.
        If Session("gs_DataProvider").ToString.ToUpper = "SQL" Then
            SQLString += " WHERE ((CONVERT(VARCHAR(40),TransactionTable.PayID) <> '') AND (TransactionTable.PayID Is Not Null) "
        Else
            SQLString += " WHERE ((TransactionTable.PayID <> '') AND (TransactionTable.PayID Is Not Null) "
        End If
        SQLString += " AND (TransactionTable.TransactionInvNum = '" & InvNum.Trim.Replace("'", "''") & "'));"
        RevCmd = New OleDb.OleDbCommand(SQLString, Session("cnGlobal"))
        r = RevCmd.ExecuteReader()
        ' Any paid row with this invoice number blocks the reversal, even when the TransactionID
        ' passed in is another row.
        If r.Read() Then
            Str1 = "Invoice #:" & ff_JsEncode(InvNum.Trim) & " can not be edited because there are payments "
            Str1 += "associated with this invoice."
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Alert Message", "<script language=Javascript> alert('" & Str1 & "'); </script>")
            r.Close()
            r = Nothing
            RevCmd = Nothing
            Exit Function
        End If
        r.Close()
        r = Nothing

        ' Without Joint only the given TransactionID is targeted; JET needs its {guid {...}}
        ' literal, other providers a braced quoted string.
        If Joint = False Then
            ' Set up Where statement
            If Session("gs_DataProvider") = "JET" Then
                InvWhereStr = " (TransactionID = {guid {" & TransactionID.Trim & "}})"
                Str1 = " WHERE (TransactionTable.TransactionID = {guid {" & TransactionID.Trim & "}}) "
            Else
                InvWhereStr = " (TransactionID = '{" & TransactionID.Trim & "}')"
                Str1 = " WHERE (TransactionTable.TransactionID = '{" & TransactionID.Trim & "}') "
            End If
        ElseIf Joint = True Then
            ' Builds an OR list of every transaction with this number, such as (TransactionID =
            ' '{a}') OR (TransactionID = '{b}'), reusing RevCmd after its first reader closed.
            SQLString = "SELECT TransactionTable.TransactionID FROM TransactionTable WHERE TransactionInvNum = '" & InvNum.Trim.Replace("'", "''") & "';"
            RevCmd.CommandText = SQLString
            r = RevCmd.ExecuteReader()
            While r.Read
                If InvWhereStr <> "" Then InvWhereStr += " OR "
                InvWhereStr += "(TransactionID = '{" & r("TransactionID").ToString & "}')"
            End While
            r.Close()
            r = Nothing

            Str1 = " WHERE (TransactionTable.TransactionInvNum = '" & Trim(InvNum) & "' "
            Str1 += " AND (TransactionTable.PayID is Null))"
        End If
        ' The deletes and updates below run in one transaction, so a failure midway leaves the
        ' invoice as it was.
        tx = CType(Session("cnGlobal"), OleDb.OleDbConnection).BeginTransaction()
        ' OleDb requires each command on a connection with a pending transaction to carry it, so
        ' RevCmd is enlisted before any statement below.
        RevCmd.Transaction = tx
        ' Detail rows go first, matched by the same TransactionIDs as the TransactionTable rows
        ' deleted next.
        If IsManualInv = True Then
            SQLString = "DELETE FROM ManInvDetail " & " WHERE " & InvWhereStr & ";"
            RevCmd.CommandText = SQLString
            RevCmd.ExecuteNonQuery()
        End If

        ' DELETE Transaction records
        SQLString = "DELETE FROM TransactionTable " & " WHERE " & InvWhereStr & ";"
        RevCmd.CommandText = SQLString
        RevCmd.ExecuteNonQuery()

        ' Update BillingScheduleDetail
        SQLString = "UPDATE BillingScheduleDetail "
        ' Billing schedule lines, expenses and time entries are unlinked from the invoice, and
        ' expenses and time are set back to 'N' so they can be billed again.
        SQLString += " SET TransactionID = Null, BSDStatus = Null "
        SQLString += " WHERE (" & InvWhereStr & ");"
        RevCmd.CommandText = SQLString
        RevCmd.ExecuteNonQuery()

        SQLString = "UPDATE ExpenseLog "
        SQLString += " SET ELBilled = 'N', TransactionID = Null "
        SQLString += " WHERE (" & InvWhereStr & ");"
        RevCmd.CommandText = SQLString
        RevCmd.ExecuteNonQuery()

        SQLString = "UPDATE TimeEntry "
        SQLString += " SET TEBillStatus = 'N', TransactionID = Null "
        SQLString += " WHERE (" & InvWhereStr & ");"
        RevCmd.CommandText = SQLString
        RevCmd.ExecuteNonQuery()

        ' Journal entries are kept but relinked to REV- plus the number, so 1001 becomes REV-1001
        ' and no longer matches the invoice.
        SQLString = "UPDATE ProjectJournal Set LinkID='REV-" & InvNum.Trim.Replace("'", "''") & "' WHERE LinkID='" & Replace(InvNum, "'", "''") & "'"
        RevCmd.CommandText = SQLString
        RevCmd.ExecuteNonQuery()
        tx.Commit()


        ' Braces are stripped from the stored last number before a case-insensitive comparison, so
        ' "{1001}" matches 1001; gf_AutoIncrement runs only when the reversed invoice is that last
        ' number.
        tempDB = Replace(Replace(Session("LastInvNum").ToString, "{", ""), "}", "")
        If tempDB.ToUpper = InvNum.ToUpper Then
            gf_AutoIncrement(Session, Session("LastInvNum"), "LastInvNum", True, "INV")
        End If

        Success = True
        RevCmd = Nothing
        Return Success

ReverseError:
        On Error Resume Next
        ' r may already be Nothing here. An error raised inside this handler is not resumed but
        ' passed to the caller, so r is tested first.
        If Not r Is Nothing AndAlso r.IsClosed = False Then
            r.Close()
        End If
        ' tx is set only once BeginTransaction has run, so errors in the payment check or the
        ' joint lookup have nothing to roll back.
        If Not tx Is Nothing Then tx.Rollback()
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Alert Message", "<script language=Javascript> alert('Invoice #:" & ff_JsEncode(InvNum.Trim) & " could not be reversed to be saved again.'); </script>")
        Success = False
        Return Success

    End Function

End Class
