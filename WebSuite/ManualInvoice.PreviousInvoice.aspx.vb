Imports System
Imports System.Math
Imports System.data
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
#Region "Sub for Add Control Attributes"
    ''' <summary>
    ''' Attaches the client-side script this page relies on: hover image swaps, date-dropdown
    ''' navigation, keypress filters, confirm prompts and popup windows. The result depends on the
    ''' current state: lblTotal, fb_WarningDisplayed, fi_CurrTEProcessed, fi_CurrExpProcessed,
    ''' chkFilters, Session("giBR_SkipEmployeeControl"), txtProjectID and txtInv. Each prompt or
    ''' popup URL reflects the values held when the method runs.
    ''' </summary>
    Private Sub fp_AddControlAttributes()
        'Make sure that we persist data between postbacks on controls
        'that are not enabled or disabled with code.
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')") 'new
        ' Each image button gets a pair of handlers. The glow image is shown on mouseover and the
        ' plain image is restored on mouseout. The image paths are relative to the parent folder
        ' of this page.
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')") 'new
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')") 'print
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')") 'print
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')") 'Close
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')") 'Close
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/refreshglow.gif')") 'refresh
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/refresh.gif')") 'refresh
        cmdProcess.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ProcessGlow.gif')") 'process
        cmdProcess.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/Process.gif')") 'process
        cmdTD.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/TimeDetailsGlow.gif')") 'Time Detail
        cmdTD.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/TimeDetails.gif')") 'Time Detail
        cmdExpDetails.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ExpenseDetailsGlow.gif')") 'Exp. Detail
        cmdExpDetails.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/ExpenseDetails.gif')") 'Exp. Detail

        ' ChangeDate2 receives the client IDs of a day, month and year dropdown trio plus a mode
        ' of today, next or previous. The IDs passed here must match the dropdowns that
        ' fp_GetOldInv fills from the invoice date.
        lnkdtToday.Attributes.Add("href", "javascript:ChangeDate2('ddday','ddMonth','ddYear','today')")
        lnkdtNext.Attributes.Add("href", "javascript:ChangeDate2('ddday','ddMonth','ddYear','next')")
        lnkdtPrev.Attributes.Add("href", "javascript:ChangeDate2('ddday','ddMonth','ddYear','previous')")

        ' Same navigation, wired to the "from" trio that bounds the time and expense date range.
        lnkTEFromToday.Attributes.Add("href", "javascript:ChangeDate2('ddTEDayFrom','ddTEMonthFrom','ddTEYearFrom','today')")
        lnkTEFromNext.Attributes.Add("href", "javascript:ChangeDate2('ddTEDayFrom','ddTEMonthFrom','ddTEYearFrom','next')")
        lnkTEFromPrev.Attributes.Add("href", "javascript:ChangeDate2('ddTEDayFrom','ddTEMonthFrom','ddTEYearFrom','previous')")

        ' Same navigation for the "to" trio of that range.
        lnkTEToToday.Attributes.Add("href", "javascript:ChangeDate2('ddTEDayTo','ddTEMonthTo','ddTEYearTo','today')")
        lnkTEToNext.Attributes.Add("href", "javascript:ChangeDate2('ddTEDayTo','ddTEMonthTo','ddTEYearTo','next')")
        lnkTEToPrev.Attributes.Add("href", "javascript:ChangeDate2('ddTEDayTo','ddTEMonthTo','ddTEYearTo','previous')")

        ' The handler's return value is passed back to the browser, so the filter function can
        ' cancel a keystroke. Amount boxes take the numeric filter, while the client and invoice
        ' number fields take the alphanumeric one.
        lblClient.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        mskDisc.Attributes.Add("onkeypress", "javascript:return NumericOnly(event)")
        mskMisc.Attributes.Add("onkeypress", "javascript:return NumericOnly(event)")
        mskPaidToday.Attributes.Add("onkeypress", "javascript:return NumericOnly(event)")
        mskRetainer.Attributes.Add("onkeypress", "javascript:return NumericOnly(event)")
        txtInv.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        ' Each key release calls GetItems against 'MInvdtProject', the same session key that
        ' fp_GetOldInv uses to find the project's client. Browser autocomplete is turned off so
        ' its own suggestions do not cover the match list. On blur, the lstMatch list is hidden.
        txtProjectID.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'MInvdtProject',true)")
        txtProjectID.Attributes.Add("autocomplete", "off")
        txtProjectID.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtProjectID')")
        imgListProjectID.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListProjectID.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        ' This one string variable holds each prompt text in turn: first the refresh warning, then
        ' the process question.
        Dim lsUpdateJournalEntries As String = ""
        'fb_WarningDisplayed is to handle when the Refresh Button is asking to
        'create the Manual Invoice based on Time and Expesne Details
        'it will not display after a post back (clicking update button).
        Try
            ' AndAlso short-circuits, so an empty total never reaches CDbl. A non-numeric total
            ' makes CDbl throw, and the empty Catch then leaves both onclick attributes as they
            ' were. Example: total "150.00" with the flag False attaches the prompt and sets the
            ' flag. A later run takes the Else branch and strips the prompt.
            If lblTotal.Text <> "" AndAlso CDbl(lblTotal.Text) > 0 AndAlso fb_WarningDisplayed = False Then
                ' "\n" is a literal backslash-n in VB. Inside the single-quoted script string it
                ' becomes a newline in the confirm box. The text must stay free of single quotes,
                ' since it is embedded in that quoted literal.
                lsUpdateJournalEntries = "Creating a Manual Invoice from Time and Expense data will\n"
                lsUpdateJournalEntries &= "delete the contents of this invoice and fill it with matching "
                lsUpdateJournalEntries &= "time and expense data.\n"
                lsUpdateJournalEntries &= "Are you sure you want to do that?"
                fb_WarningDisplayed = True
                ' Returning confirm's result means Cancel yields false, which stops the click from
                ' posting back.
                cmdRefreshTE.Attributes.Add("onclick", "return confirm('" & lsUpdateJournalEntries & "')")
                lnkRefreshTE.Attributes.Add("onclick", "return confirm('" & lsUpdateJournalEntries & "')")
            Else
                ' Removing the handler lets the refresh button and link post back without asking.
                cmdRefreshTE.Attributes.Remove("onclick")
                lnkRefreshTE.Attributes.Remove("onclick")
            End If
        Catch ex As Exception

        End Try
        'Run this Janitorial Function when a processed flag is set to 0
        If fi_CurrTEProcessed = 0 Or fi_CurrExpProcessed = 0 Then
            ' Because Or is used, the prompt is attached when either the time flag or the expense
            ' flag is 0, not only when both are.
            lsUpdateJournalEntries = "All un-billed Time and Expense Entries for this Project\n"
            lsUpdateJournalEntries &= "will be marked as  Billed  and will automatically be\n"
            lsUpdateJournalEntries &= "associated with this invoice.\n\n"
            lsUpdateJournalEntries &= "If you like to associate Time and Expense entries\n"
            lsUpdateJournalEntries &= "manually, please click on the Cancel button and then review\n"
            lsUpdateJournalEntries &= "your un-billed Time and Expense entries by clicking on\n"
            lsUpdateJournalEntries &= "the Time Details and the Expense Details buttons.\n\n"
            lsUpdateJournalEntries &= "Would you like to mark all un-billed Time and Expense\n"
            lsUpdateJournalEntries &= "entries as Billed, for this Project?\n"

            ' Unlike the refresh prompt, this handler does not return confirm's result, so the
            ' click always proceeds. The user's true or false answer is written into Hidden1 for
            ' the server to read after the postback. Both the button and the link carry the same
            ' script.
            cmdProcess.Attributes.Add("onclick", "javascript:document.getElementById('Hidden1').value=confirm(' " & lsUpdateJournalEntries & "');")
            lnkProcess.Attributes.Add("onclick", "javascript:document.getElementById('Hidden1').value=confirm(' " & lsUpdateJournalEntries & "');")
        End If


        'Lines related to Project Selection event
        txtProjectID.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtProjectID','');")
        ' The two branches differ only in flts=True or flts=False. The popup is told to fill
        ' txtProjectID, and then Hidden2 is set to 1. The onfocus handler above posts back when
        ' Hidden2 is 1, so returning focus to the project box after a pick triggers a server round
        ' trip.
        If chkFilters.Checked = True Then
            imgListProjectID.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&flts=True&SkipEmployeeControl=" & Session("giBR_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        Else
            imgListProjectID.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&flts=False&SkipEmployeeControl=" & Session("giBR_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        End If
        ' The journal popups are wired only when a project is entered. A blank invoice number
        ' falls back to the literal link ID "ManInv{}". That is the same value
        ' ddPrevInvoice_SelectedIndexChanged later deletes from ProjectJournal.
        If txtProjectID.Text <> "" Then
            Dim lsInvNum As String
            If txtInv.Text.Trim = "" Then
                lsInvNum = "ManInv{}"
            Else
                lsInvNum = txtInv.Text.Trim
            End If
            ' Each value is first URL-encoded for the query string and then
            ' JavaScript-string-encoded for the single-quoted window.open argument. Example:
            ' project "A&B" becomes "A%26B", so the ampersand cannot split the query.
            Dim lsJsProjectID As String = System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(txtProjectID.Text))
            Dim lsJsInvNum As String = System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(lsInvNum))
            'Add Project Journal Attributes for Project Journal
            cmdProjJournal.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../Project/ProjectJournal.aspx?jProjectID=" & lsJsProjectID & "&jLinkID=" & lsJsInvNum & "&JType=5','ProjectJournal','status=0,top=200,left=50,toolbar=0,width=804,height=240,scrollbars=0,resizable=0');Nwnd.focus();return false;")
            ' The link uses href and so needs no return value. The button's onclick above ends
            ' with return false, which keeps it from posting back. Both open the journal with
            ' JType=5.
            lnkProjJournal.Attributes.Add("href", "javascript:var Nwnd= window.open('../Project/ProjectJournal.aspx?jProjectID=" & lsJsProjectID & "&jLinkID=" & lsJsInvNum & "&JType=5','ProjectJournal','status=0,top=200,left=50,toolbar=0,width=804,height=240,scrollbars=0,resizable=0');Nwnd.focus();")

        End If

    End Sub
#End Region
#Region "New Button Pressed (lnkNew_click)- fp_NewMInvoice()"
    ''' <summary>
    ''' The link does the same work as a new-invoice request by delegating to fp_NewMInvoice.
    ''' </summary>
    Protected Sub lnkNew_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_NewMInvoice()
    End Sub
#End Region
#Region "Fill Grid from MIPreviousInv populates Manual Invoice controls when loading an Old Invoice"
    ''' <summary>
    ''' Rebuilds the page from a saved manual invoice. One joined query reads the header and detail
    ''' rows of every manual invoice. In memory, the rows are then narrowed to TransactionID and
    ''' ordered by line number. Each row fills the per-line arrays at index lCounter and adds a row
    ''' to the session table "MInvmyTable". Afterwards, header controls come from the first row,
    ''' then the grid is rebound, the totals are recalculated and the project's client is looked up.
    ''' </summary>
    Private Sub fp_GetOldInv(ByVal TransactionID As Guid)
        'this subroutine populates the Manage invoice information when loading an old invoice
        Dim ldt_OldInvForm As New DataTable("Trans")
        Dim ldtr_dataReader As OleDbDataReader = Nothing
        Dim ldrw_CurrentRows() As DataRow
        Dim ldrw_CurTRow As DataRow
        Dim lcmd_SqlCmd As New OleDbCommand
        Try
            'Set Transaction  ID that will be used to search for the info
            Dim ls_TransID As Guid = TransactionID
            Dim ls_SQLTrans As String
            ' The SQL has no TransactionID filter, so filtering happens later in DataTable.Select.
            ' Because of the INNER JOIN, an invoice without detail lines yields no rows, and the
            ' header controls are then left untouched.
            ls_SQLTrans = "SELECT TransactionTable.TransactionID, TransactionTable.TransactionInvNum, "
            ls_SQLTrans &= "TransactionTable.InvoiceDate, TransactionTable.ProjectID,TransactionTable.TransactionManInv, "
            ls_SQLTrans &= "TransactionTable.TransactionManInvMiscAmt, "
            ls_SQLTrans &= "TransactionTable.TransactionManInvPaidToday, "
            ls_SQLTrans &= "TransactionTable.TransactionInvBillAmt, "
            ls_SQLTrans &= "TransactionTable.TransactionInvDiscount, ManInvDetail.ManInvDetailDesc, "
            ls_SQLTrans &= "ManInvDetail.ManInvDetailAmt, ManInvDetail.PercentComplete, ManInvDetail.ManInvDetailTaxPerc, "
            ls_SQLTrans &= "ManInvDetail.ManInvDetailTaxAmt, ManInvDetail.ManInvDetailTot, ManInvDetail.ManInvItemID, ManInvDetail.ManInvItemType,"
            ls_SQLTrans &= "TransactionTable.ServiceAmt, TransactionTable.ServiceTaxAmt, "
            ls_SQLTrans &= "TransactionTable.ExpAmt, TransactionTable.ExpTaxAmt, "
            ls_SQLTrans &= "ManInvDetail.ExpFlag, ManInvDetail.ManInvLineNum, TransactionTable.TransactionMemo "
            ls_SQLTrans &= "FROM TransactionTable INNER JOIN ManInvDetail ON "
            ls_SQLTrans &= "TransactionTable.TransactionID = ManInvDetail.TransactionID "
            ls_SQLTrans &= "WHERE (TransactionTable.TransactionManInv= -1) ;"

            With lcmd_SqlCmd
                ' The command uses the connection shared through Session("cnGlobal"), the same one
                ' the update and delete commands below use.
                .Connection = Session("cnGlobal")
                .CommandType = CommandType.Text
                .CommandText = ls_SQLTrans
            End With
            'Set the DataReader to read the data returned by the command object
            ldtr_dataReader = lcmd_SqlCmd.ExecuteReader()
            ldt_OldInvForm.Clear()
            ' Load pulls every row from the reader into the table before the in-memory Select
            ' runs.
            ldt_OldInvForm.Load(ldtr_dataReader)
            'Specify which rows are the ones that need to be processed because they belong to the current Invoice
            ldrw_CurrentRows = ldt_OldInvForm.Select("TransactionID = '" & ls_TransID.ToString & "'", "ManInvLineNum ASC")

            Dim lCounter As Integer
            ' Global state is reset and the session table is emptied, so lines from a previously
            ' shown invoice do not mix with the loaded ones.
            fp_ResetGlobalVariables(False)
            myTable = Session("MInvmyTable")
            myTable.Clear()
            ' lCounter serves as both the array index and the ArrayNum stored in each table row,
            ' which links a grid row back to its array slot. fp_AddListEntry is called before any
            ' slot at that index is written.
            For lCounter = 0 To ldrw_CurrentRows.Length - 1
                ldrw_CurTRow = ldrw_CurrentRows(lCounter)

                fp_AddListEntry()

                ' Appending "" turns DBNull into an empty string, so missing text columns load as
                ' blanks.
                fs_MIDescription(lCounter) = ldrw_CurTRow("ManInvDetailDesc") & ""
                fs_ItemID(lCounter) = ldrw_CurTRow("ManInvItemID") & ""
                fs_ItemType(lCounter) = ldrw_CurTRow("ManInvItemType") & ""

                fs_MIAmt(lCounter) = ldrw_CurTRow("ManInvDetailAmt") & ""

                ' CDbl of "" throws. A null tax percent, tax amount or line total therefore aborts
                ' the whole load through the rethrow below.
                fd_MITax(lCounter) = CDbl(ldrw_CurTRow("ManInvDetailTaxPerc") & "")
                fd_MITaxAmt(lCounter) = CDbl(ldrw_CurTRow("ManInvDetailTaxAmt") & "")
                fd_MITot(lCounter) = CDbl(ldrw_CurTRow("ManInvDetailTot") & "")
                ' With a percent present, the completed total is amount × percent / 100. For
                ' example, 2000 at 25 gives 500. Without one, the completed total is the full
                ' amount, or 0 when the amount is empty.
                If (ldrw_CurTRow("PercentComplete") & "") <> "" Then
                    fs_PercentComplete(lCounter) = CDbl(ldrw_CurTRow("PercentComplete") & "")
                    fd_MIPercentCompleteToTal(lCounter) = CDbl(fs_MIAmt(lCounter)) * (CDbl(fs_PercentComplete(lCounter)) / 100)
                Else
                    fs_PercentComplete(lCounter) = ""
                    If CStr(fs_MIAmt(lCounter)) & "" <> "" Then
                        fd_MIPercentCompleteToTal(lCounter) = CDbl(fs_MIAmt(lCounter))
                    Else
                        fd_MIPercentCompleteToTal(lCounter) = 0
                    End If
                End If
                'get ExpFlag information that determines what detail items can
                'be modified
                fb_ExpFlag(lCounter) = CBool(ldrw_CurTRow("ExpFlag") & "")
                ' The memo comes from the header columns, so every line of one invoice gets the
                ' same value.
                fb_Memo(lCounter) = ldrw_CurTRow("TransactionMemo") & ""
                Dim NewRow As DataRow
                ' Unlike the arrays, the table row keeps the raw database values, so nulls stay
                ' DBNull here.
                NewRow = myTable.NewRow
                NewRow.Item("Description") = ldrw_CurTRow("ManInvDetailDesc")
                NewRow.Item("Amount") = ldrw_CurTRow("ManInvDetailAmt")
                NewRow.Item("PercentComplete") = (ldrw_CurTRow("PercentComplete"))
                NewRow.Item("Taxpercent") = (ldrw_CurTRow("ManInvDetailTaxPerc"))
                NewRow.Item("TaxAmt") = (ldrw_CurTRow("ManInvDetailTaxAmt"))
                NewRow.Item("TotalAmt") = (ldrw_CurTRow("ManInvDetailTot"))
                NewRow.Item("ArrayNum") = lCounter

                NewRow.Item("ExpFlag") = ldrw_CurTRow("ExpFlag")
                ' A null item type is derived from ExpFlag: True gives 0 and False gives 1. A
                ' stored type is copied unchanged.
                If IsDBNull(ldrw_CurTRow("ManInvItemType")) Then
                    If ldrw_CurTRow("ExpFlag") = True Then
                        NewRow.Item("ManInvItemType") = 0
                    Else
                        NewRow.Item("ManInvItemType") = 1
                    End If
                Else
                    NewRow.Item("ManInvItemType") = ldrw_CurTRow("ManInvItemType")

                End If
                NewRow.Item("ManInvItemID") = ldrw_CurTRow("ManInvItemID") & ""
                ' The stored memo is converted with CRTF2Text. A conversion failure is ignored,
                ' leaving txtMemo as it was. The value is the same on every pass.
                Try
                    txtMemo.Text = mdlGProc.CRTF2Text(ldrw_CurTRow("TransactionMemo") & "")
                Catch ex As Exception
                End Try



                ' After the loop, both counters equal the line count; for example, three lines
                ' leave both at 3.
                fi_LastRowNum = lCounter + 1
                fi_RowNum = lCounter + 1
                myTable.Rows.Add(NewRow)


            Next

            ' Header columns repeat on every joined row, so the first row is enough to fill them.
            If ldrw_CurrentRows.Length > 0 Then

                txtProjectID.Text = CStr(ldrw_CurrentRows(0).Item("ProjectID"))

                txtInv.Text = ldrw_CurrentRows(0).Item("TransactionInvNum") & ""

                ' The date goes through a string to reach DateTime, so a null date throws. The
                ' dropdowns receive unpadded numbers such as "5", so their item values must use
                ' the same form for SelectedValue to match.
                Dim ldt_InvDate As DateTime = ldrw_CurrentRows(0).Item("InvoiceDate") & ""

                ddday.SelectedValue = ldt_InvDate.Day
                ddMonth.SelectedValue = ldt_InvDate.Month
                ddYear.SelectedValue = ldt_InvDate.Year
                mskMisc.Text = Format(ldrw_CurrentRows(0).Item("TransactionManInvMiscAmt") & "", "currency")
                mskDisc.Text = Format(ldrw_CurrentRows(0).Item("TransactionInvDiscount") & "", "currency")
                '10/10/06 Subtracting the amount paid today from the show balance
                mskPaidToday.Text = Format(ldrw_CurrentRows(0).Item("TransactionManInvPaidToday") & "", "currency")
            End If
            ' Clearing the sort field means the grid shows lines in the loaded ManInvLineNum
            ' order.
            sortField = ""

            ' After the grid is bound, its selection is cleared and the filled table is stored
            ' back in session. The totals are then recomputed from the arrays just loaded.
            fp_PopulateManualInvoiceGrid(0, False)
            grdManualInv.SelectedIndex = -1
            Session("MInvmyTable") = myTable
            fp_CalcArrayTotsLoop()

            ' Single quotes are doubled for the DataTable.Select expression; for example, O'Neil
            ' becomes O''Neil. When no project matches, the client label shows a missing-info
            ' message instead.
            Dim ldrw_ProjectFound() As DataRow = CType(Session("MInvdtProject"), DataTable).Select("ProjectID = '" & Replace(Trim(txtProjectID.Text), "'", "''") & "'")
            If ldrw_ProjectFound.Length > 0 Then
                fp_GetClientInfo(ldrw_ProjectFound(0)("ClientID") & "", ldrw_ProjectFound(0)("CliConID") & "")
                fs_CurrClientID = ldrw_ProjectFound(0)("ClientID") & ""
                fs_CurrCliConID = ldrw_ProjectFound(0)("CliConID") & ""
            Else
                lblClient.Text = " Missing Client Info"
            End If
        Catch ex As Exception
            ' The exception is rethrown with its stack intact. Finally only releases the row
            ' references.
            Throw
        Finally
            ldrw_CurTRow = Nothing
            ldrw_CurrentRows = Nothing
        End Try
    End Sub
#End Region
#Region "LoadOldInv_IndexChanged Procedure(FP_LoadPrevInvoice to populate form)"
    ''' <summary>
    ''' A blank selection does nothing. Otherwise the budget and estimate choices and flags are
    ''' cleared first, so the loaded invoice is not treated as budget- or estimate-based. The
    ''' selected number must exist in Session("MInvdtInvoice"), because ary(0) is read without a
    ''' length check.
    ''' </summary>
    Protected Sub ddPrevInvoice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddPrevInvoice.SelectedIndexChanged
        If Trim(ddPrevInvoice.SelectedValue) = "" Then
            Exit Sub
        End If
        ddBudget.SelectedValue = ""
        ddEstimate.SelectedValue = ""
        fb_IsInvByBudget = False
        fb_IsInvByEstimate = False

        Dim ary As DataRow()
        ary = CType(Session("MInvdtInvoice"), DataTable).Select("TransactionInvNum = '" & Trim(ddPrevInvoice.SelectedValue) & "'")
        ' The project ID is captured before fp_GetOldInv replaces txtProjectID with the loaded
        ' invoice's project. The journal cleanup below uses this earlier value.
        Dim ls_NewInvProjectID As String = txtProjectID.Text.Trim
        fp_GetOldInv(ary(0).Item("TransactionID"))
        'FREEZE THE Regular Mode BUTTONS CONTROLS
        cmdProcess.Enabled = False
        lnkProcess.Enabled = False
        cmdRefreshTE.Enabled = False
        lnkRefreshTE.Enabled = False
        grdManualInv.Enabled = False
        cmdTD.Enabled = False
        lnkTD.Enabled = False
        cmdExpDetails.Enabled = False
        lnkExpDetails.Enabled = False
        'When loading an existing Invoice, we need to delete existing Journal entries
        'if we mark the TimeEntries and Expense Entries as billed using the update button
        'this line to clean up the ProjectJournal table
        If fb_DeleteJournalEntries Then
            ' This removes the journal rows written with the placeholder link ID for the earlier
            ' project. OleDb binds the single "?" by position. The flag is cleared afterwards, so
            ' the cleanup runs once per time it is set.
            Dim ls_ClearJournalEntries As String = "DELETE FROM ProjectJournal WHERE LinkID Like 'ManInv{}' AND ProjectID = ?"
            Dim lcmd_ClearJournal As New OleDbCommand(ls_ClearJournalEntries, CType(Session("cnGlobal"), OleDbConnection))
            lcmd_ClearJournal.Parameters.AddWithValue("?", ls_NewInvProjectID)
            lcmd_ClearJournal.ExecuteNonQuery()
            fb_DeleteJournalEntries = False
        End If

    End Sub
#End Region
#Region " FP_Update Current TimeEntry and Expense Entry records whose"
#Region "ManInv = -1- processed status to l for LINKED- fp_CurrTEProcessedForL()"
    ''' <summary>
    ''' Marks the current project's unbilled time entries with 'L'. Unbilled means a null, empty or
    ''' 'N' status, and the entry must also be posted. An optional date range can narrow the update.
    ''' Session("gs_DataProvider") picks the dialect: "SQL" uses plain names and numeric posted
    ''' values, while any other provider uses an alias and also accepts True.
    ''' </summary>
    Private Sub fp_CurrTEProcessedForL(Optional ByVal startDate As String = "", Optional ByVal endDate As String = "")
        Dim lcmd_CurrTE As New OleDbCommand
        Try
            lcmd_CurrTE.Connection = Session("cnGlobal")
            lcmd_CurrTE.CommandType = CommandType.Text
            Dim ls_SQLCurrTE As String 'Declaring a variable to hold query
            'string
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ls_SQLCurrTE = "UPDATE TimeEntry SET TEBillStatus = 'L' "
                ls_SQLCurrTE &= "WHERE (((TEBillStatus) IS NULL Or (TEBillStatus)='' "
                ls_SQLCurrTE &= "Or (TEBillStatus)='N') AND "
                ' The date clause sits before the project clause. Because OleDb parameters bind by
                ' position, not by their "@" names, the date values must be added before
                ' ProjectID. A start date without an end date fails on the non-SQL path when
                ' Date.Parse reads "".
                If startDate <> "" Then
                    ls_SQLCurrTE &= "((TEDate >= ?) AND (TEDate <= ?)) AND "
                End If

                ls_SQLCurrTE &= "((ProjectID)= ?) AND "
                ls_SQLCurrTE &= "(TEPosted = -1 or TEPosted = 1));"
            Else

                ls_SQLCurrTE = "UPDATE TimeEntry AS TE SET TE.TEBillStatus = 'L' "
                ls_SQLCurrTE &= "WHERE (((TE.TEBillStatus) Is Null Or (TE.TEBillStatus)='' "
                ls_SQLCurrTE &= "Or (TE.TEBillStatus)='N') AND "
                If startDate <> "" Then
                    ls_SQLCurrTE &= "((TEDate >= ?) AND (TEDate <= ?)) AND "
                End If

                ls_SQLCurrTE &= "((TE.ProjectID)= ?) AND "
                ls_SQLCurrTE &= "((TE.TEPosted)=True or TE.TEPosted = 1));"
            End If

            lcmd_CurrTE.CommandText = ls_SQLCurrTE 'assigning 
            'Query String to Command Object String
            fp_AddDateRangeParameters(lcmd_CurrTE, startDate, endDate)
            ' Added last, this value binds to the final "?", the ProjectID condition.
            lcmd_CurrTE.Parameters.AddWithValue("@ProjectID", txtProjectID.Text.Trim)
            lcmd_CurrTE.ExecuteNonQuery() 'Executing the Update
            'statement. Marking the time entries
            'associated with the Matter ID with
            'Value of 'L'
        Catch ex As Exception
            Throw
        Finally
            ' Dispose in Finally releases the command even when the update throws.
            lcmd_CurrTE.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds nothing when startDate is empty, which matches the omitted date clause in the callers.
    ''' The SQL provider receives the strings as given. Other providers receive parsed dates using
    ''' the invariant culture, so a month/day/year string is read month first whatever the server's
    ''' culture is.
    ''' </summary>
    Private Sub fp_AddDateRangeParameters(ByVal cmd As OleDbCommand, ByVal startDate As String, ByVal endDate As String)
        If startDate = "" Then
            Exit Sub
        End If
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            cmd.Parameters.AddWithValue("@StartDate", startDate)
            cmd.Parameters.AddWithValue("@EndDate", endDate)
        Else
            cmd.Parameters.AddWithValue("@StartDate", Date.Parse(startDate, CultureInfo.InvariantCulture))
            cmd.Parameters.AddWithValue("@EndDate", Date.Parse(endDate, CultureInfo.InvariantCulture))
        End If
    End Sub
#End Region
#Region "ManInv = -1-  processed status to l for LINKED - fp_CurrExpProcessedForL()"
    ''' <summary>
    ''' This is the expense counterpart of fp_CurrTEProcessedForL. It sets ELBilled to 'L' on
    ''' unbilled, posted ExpenseLog rows for the project, optionally within a date range. It follows
    ''' the same provider switch and the same parameter order.
    ''' </summary>
    Private Sub fp_CurrExpProcessedForL(Optional ByVal startDate As String = "", Optional ByVal endDate As String = "")
        Dim lcmd_CurrEL As New OleDbCommand
        Try
            Dim ls_SQLCurrEL As String 'Declaring a variable to hold query
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ls_SQLCurrEL = "UPDATE ExpenseLog SET ELBilled = 'L' "
                ls_SQLCurrEL &= "WHERE (((ELBilled) Is Null Or (ELBilled)='' "
                ls_SQLCurrEL &= "Or (ELBilled)='N') AND "
                If startDate <> "" Then
                    ls_SQLCurrEL &= "((ELDate >= ?) AND (ElDate <= ?)) AND "
                End If

                ls_SQLCurrEL &= "((ProjectID)= ?) AND "
                ls_SQLCurrEL &= "((ELPosted)= -1 Or (ELPosted)=1 ));"
            Else
                ls_SQLCurrEL = "UPDATE ExpenseLog AS EL SET EL.ELBilled = 'L' "
                ls_SQLCurrEL &= "WHERE (((EL.ELBilled) Is Null Or (EL.ELBilled)='' "
                ls_SQLCurrEL &= "Or (EL.ELBilled)='N') AND "
                If startDate <> "" Then
                    ls_SQLCurrEL &= "((ELDate >= ?) AND (ElDate <= ?)) AND "
                End If

                ls_SQLCurrEL &= "((EL.ProjectID)= ?) AND "
                ls_SQLCurrEL &= "((EL.ELPosted)=True Or (EL.ELPosted)=1 ));"
            End If
            With lcmd_CurrEL
                .Connection = Session("cnGlobal")
                .CommandType = CommandType.Text
                .CommandText = ls_SQLCurrEL
                ' The parameters are added in SQL order: the optional start and end dates first,
                ' then ProjectID for the last "?".
                fp_AddDateRangeParameters(lcmd_CurrEL, startDate, endDate)
                .Parameters.AddWithValue("@ProjectID", txtProjectID.Text.Trim)
                .ExecuteNonQuery()  'Executing the Update Statement.
            End With

        Catch ex As Exception
            Throw
        Finally
            lcmd_CurrEL.Dispose()
        End Try
    End Sub
#End Region
#End Region

End Class
