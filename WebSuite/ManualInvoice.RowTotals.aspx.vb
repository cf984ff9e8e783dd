Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Restores the manual invoice page from values kept in session, issues a new invoice number,
    ''' and turns one grid line's edit or new-line fields into tax and total figures. Line figures
    ''' are kept in parallel per-line collections that share one index, and each line is mirrored in
    ''' the session DataTable "MInvmyTable" through its ArrayNum column. fp_Save drives a line save
    ''' in a fixed order: fp_CalcRowTot reads the grid's edit index and fills both stores,
    ''' fp_CalcArrayTotsLoop runs next, and only then is edit mode cleared and the grid refilled.
    ''' The outer Catch in fp_getLastSettings ends the restore at the first failing step and shows
    ''' nothing.
    ''' </summary>
    Private Sub fp_getLastSettings()
        Dim ldt_TEDtFrom As Date
        Dim ldt_TEDtTo As Date

        Try

            'clear Session
            Session("MInvdtBudget") = Nothing
            Session("MInvdtProject") = Nothing
            Session("MInvdtEstimate") = Nothing
            Session("MInvdtInvoice") = Nothing
            'Populate project, budget, estimate and invoice comboboxes
            fp_PopulateComboProject()
            fp_PopulateComboBudget()
            fp_PopulateComboEstimate()
            fp_FillInvCombo()
            'Populate items combo box
            fp_PopulateComboitems()
            'Set combo boxes 
            ddBudget.SelectedValue = ""
            ddEstimate.SelectedValue = ""
            ddPrevInvoice.SelectedValue = ""
            fp_ResetGlobalVariables(False)
            ' This is set after the reset call, so the flag always ends up True here, whatever the
            ' reset does to it.
            fb_IsTEELEdited = True
            txtProjectID.Text = Session("TEProjID")
            txtInv.Text = Session("TEInvNO")
            ' A DropDownList throws ArgumentOutOfRangeException when SelectedValue names a value
            ' that is not in its items. The outer Catch then stops the restore, and every field
            ' below keeps its old text.
            ddInvNum.SelectedValue = Session("TransID")
            txtInv.Attributes.Item("InvNoWithBraces") = Session("TEInvNoBraces")
            'Checkbox selection

            Try

                ' Each checkbox has its own Try, so a session value that CBool cannot convert
                ' leaves only that box unchanged and the restore goes on.
                If Not Session("chkNonBilllableItems") Is Nothing Then
                    chkNonBilllableItems.Checked = CBool(Session("chkNonBilllableItems"))
                End If
            Catch ex As Exception
            End Try
            Try
                If Not Session("chkShowDates") Is Nothing Then
                    chkShowDates.Checked = CBool(Session("chkShowDates"))
                End If
            Catch ex As Exception
            End Try
            ' A missing session value converts to Date's default, so the day, month and year
            ' selectors below are sent 1, 1 and 1.
            ldt_TEDtFrom = Session("TEdtFrom")
            ldt_TEDtTo = Session("TEdtTo")

            lblClient.Text = Session("Clientaddress") & ""
            txtClientRetainer.Text = Session("MIClientRet") & ""
            txtRetAva.Text = Session("MIProjRetAva") & ""

            ' The invoice date always restarts at today, while the time-and-expense range comes
            ' back from session.
            ddMonth.SelectedValue = Today.Month
            ddday.SelectedValue = Today.Day
            ddYear.SelectedValue = Today.Year
            ddTEDayFrom.SelectedValue = ldt_TEDtFrom.Day
            ddTEMonthFrom.SelectedValue = ldt_TEDtFrom.Month
            ddTEYearFrom.SelectedValue = ldt_TEDtFrom.Year

            ddTEDayTo.SelectedValue = ldt_TEDtTo.Day
            ddTEMonthTo.SelectedValue = ldt_TEDtTo.Month
            ddTEYearTo.SelectedValue = ldt_TEDtTo.Year

            ddPrevInvoice.SelectedValue = ""
            lblTotal.Text = FormatCurrency("0", , , , )

            lblsubtotal.Text = FormatCurrency("0", , , , )
            lblTaxTot.Text = FormatCurrency("0", , , , )

            mskMisc.Text = ""
            mskDisc.Text = ""
            mskPaidToday.Text = ""
            mskRetainer.Text = ""
            txtRetAva.Text = Session("MIProjRetAva") & ""
            txtClientRetainer.Text = Session("MIClientRet") & ""
            txtServiceAmt.Text = ""
            txtExpAmt.Text = ""
            ' The balance due is left blank on purpose. With a blank balance, mskMisc_Leave only
            ' reformats its box and mskPaidToday_Leave does nothing.
            lblBalDue.Text = ""
            fs_CurrTaxAmt = "0"
            fs_CurrTotal = "0"

        Catch ex As Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Gets the next number from LastInvNum. The braced form is kept in the InvNoWithBraces
    ''' attribute, which ff_process passes on when it advances the sequence, and the braces are
    ''' removed from the number shown in the box.
    ''' </summary>
    Private Sub GetNewInvNumberMI()
        Dim ls_Temp As String

        ' This has no handler, so a missing LastInvNum session value throws here and the error
        ' goes to the caller.
        ls_Temp = Session("LastInvNum").ToString
        ' Get new invoice number
        ls_Temp = mdlGProc.gf_AutoIncrement(Session, ls_Temp, "LastInvNum", False, "INV_NEXT")

        If ls_Temp <> "" Then
            ' The cut happens before the braces come out. A 100-character number keeps its first
            ' 95 characters, braces included.
            If ls_Temp.Length > 95 Then
                ls_Temp = ls_Temp.Substring(0, 95)
            End If
        End If

        txtInv.Attributes.Add("InvNoWithBraces", ls_Temp)
        ' Example: "A{12}" is shown as "A12", and the attribute keeps "A{12}".
        ls_Temp = Replace(Replace(ls_Temp, "{", ""), "}", "")
        txtInv.Text = ls_Temp
    End Sub
    Private Sub fp_Addnew()
        grdManualInv.SelectedIndex = -1
    End Sub
    Private Sub fp_CalcRowTot(Optional ByVal isRowUpdate As Boolean = False, Optional ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs = Nothing)
        Dim ls_RowTotAmtPerc As String
        Dim ls_Amount As String
        Dim ls_Taxpercent As String
        Dim ls_TaxAmt As String
        Dim ls_PrevRowTotAmtPerc As String
        Dim ls_RowTot As String
        Dim li_RowNum As Integer

        Try

            ls_PrevRowTotAmtPerc = "0"
            myTable = CType(Session("MInvmyTable"), DataTable)
            ' An edited line is located in the whole table, not just the current page. With a page
            ' size of 10, page index 2 and edit row 3, the index is 3 + 2*10 = 23. If no line is
            ' in edit mode, the index stays 0.
            If isRowUpdate Then
                If Me.grdManualInv.EditItemIndex <> -1 Then
                    li_RowNum = Me.grdManualInv.EditItemIndex + (Me.grdManualInv.CurrentPageIndex * Me.grdManualInv.PageSize)
                End If
            Else
                ' A new line takes the table's next index, so its slot in the collections matches
                ' the row about to be added.
                li_RowNum = myTable.Rows.Count
                fp_AddListEntry()
            End If
            ' Without event args there is nothing to read. In add mode fp_AddListEntry has already
            ' run by this point.
            If e Is Nothing Then
                Exit Sub
            End If
            ' The branch is chosen by the grid's edit index, not by isRowUpdate. fp_Save derives
            ' isRowUpdate from the same test, so the two agree on that path.
            If Me.grdManualInv.EditItemIndex <> -1 Then
                'THIS IS FOR EDITING
                ls_PrevRowTotAmtPerc = "0"
                ls_Amount = CType(CType(e.Item.FindControl("txtEditAmount"), System.Web.UI.WebControls.TextBox).Text & "", String)
                If ls_Amount = "" Then
                    ls_Amount = "0"
                End If
                ls_Taxpercent = CType(CType(e.Item.FindControl("txtEditTaxPerc"), System.Web.UI.WebControls.TextBox).Text & "", String)
                If ls_Taxpercent = "" Then
                    ls_Taxpercent = "0"
                End If
                ' A TextBox's Text is a String and never DBNull, so only the blank test decides
                ' whether percent complete applies.
                If Not (IsDBNull(CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text)) And _
                    CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text <> "" Then
                    ' Tax is charged only on the completed share of the amount. Example: amount
                    ' 200, 50 percent complete, tax 8, so the base is 100, tax is 8 and the line
                    ' total is 108. With percent complete blank, the tax is 16 and the total 216.
                    ls_TaxAmt = CStr(CDbl(ls_Taxpercent) * 0.01 * (CDbl(ls_Amount) * (CDbl(CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text) / 100)))
                Else
                    ls_TaxAmt = CStr(CDbl(ls_Taxpercent) * 0.01 * (CDbl(ls_Amount)))
                End If
                fd_MITaxAmt(li_RowNum) = CDbl(ls_TaxAmt)
                TaxAmt.Text = CStr(CDbl(ls_TaxAmt))
                If Not (IsDBNull(CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text)) And _
                    CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text <> "" Then
                    ls_RowTot = CStr(CDbl(ls_Amount) * (CDbl(CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text) / 100) + CDbl(ls_TaxAmt))
                    ' ls_RowTotAmtPerc holds the completed amount without tax, 100 in the example
                    ' above.
                    ls_RowTotAmtPerc = CStr(CDbl(ls_Amount) * (CDbl(CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text) / 100))
                Else
                    ls_RowTot = CStr(CDbl(ls_Amount) + CDbl(ls_TaxAmt))
                    ls_RowTotAmtPerc = CStr(CDbl(ls_Amount))
                End If

                fd_MITot(li_RowNum) = CDbl(ls_RowTot)
                fd_MIPercentCompleteToTal(li_RowNum) = CDbl(ls_RowTotAmtPerc)
                fs_MIDescription(li_RowNum) = CType(e.Item.FindControl("txtEditDescription"), System.Web.UI.WebControls.TextBox).Text
                fs_ItemID(li_RowNum) = CType(e.Item.FindControl("txtEditItemID"), System.Web.UI.WebControls.TextBox).Text & ""
                fs_MIAmt(li_RowNum) = CType(e.Item.FindControl("txtEditAmount"), System.Web.UI.WebControls.TextBox).Text
                fs_PercentComplete(li_RowNum) = CType(e.Item.FindControl("txtEditPercentComplete"), System.Web.UI.WebControls.TextBox).Text
                fd_MITax(li_RowNum) = CDbl(ls_Taxpercent)
                fd_MITaxAmt(li_RowNum) = CDbl(ls_TaxAmt)
                fd_MITot(li_RowNum) = ls_RowTot
                ' The checkbox becomes the line's expense flag, which later decides
                ' ManInvItemType.
                If CType(e.Item.FindControl("chkEditIsExpense"), System.Web.UI.WebControls.CheckBox).Checked = False Then
                    fb_ExpFlag(li_RowNum) = False
                Else
                    fb_ExpFlag(li_RowNum) = True
                End If
            Else
                'THIS IS FOR ADDING NEW
                ls_PrevRowTotAmtPerc = "0"
                ls_Amount = CType(CType(e.Item.FindControl("txtNewAmount"), System.Web.UI.WebControls.TextBox).Text & "", String)
                If ls_Amount = "" Then
                    ls_Amount = "0"
                End If
                ls_Taxpercent = CType(CType(e.Item.FindControl("txtNewTaxPerc"), System.Web.UI.WebControls.TextBox).Text & "", String)
                If ls_Taxpercent = "" Then
                    ls_Taxpercent = "0"
                End If
                If Not (IsDBNull(CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text)) And _
                    CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text <> "" Then
                    ls_TaxAmt = CStr(CDbl(ls_Taxpercent) * 0.01 * (CDbl(ls_Amount) * (CDbl(CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text) / 100)))
                Else
                    ls_TaxAmt = CStr(CDbl(ls_Taxpercent) * 0.01 * (CDbl(ls_Amount)))
                End If

                fd_MITaxAmt(li_RowNum) = CDbl(ls_TaxAmt)
                TaxAmt.Text = CStr(CDbl(ls_TaxAmt))
                If Not (IsDBNull(CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text)) And _
                CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text <> "" Then
                    ls_RowTot = CStr(CDbl(ls_Amount) * (CDbl(CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text) / 100) + CDbl(ls_TaxAmt))
                    ls_RowTotAmtPerc = CStr(CDbl(ls_Amount) * (CDbl(CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text) / 100))
                Else
                    ls_RowTot = CStr(CDbl(ls_Amount) + CDbl(ls_TaxAmt))
                    ls_RowTotAmtPerc = CStr(CDbl(ls_Amount))
                End If

                fd_MITot(li_RowNum) = CDbl(ls_RowTot)

                fd_MIPercentCompleteToTal(li_RowNum) = CDbl(ls_RowTotAmtPerc)
                fs_MIDescription(li_RowNum) = CType(e.Item.FindControl("txtNewDescription"), System.Web.UI.WebControls.TextBox).Text
                fs_ItemID(li_RowNum) = CType(e.Item.FindControl("txtNewItemID"), System.Web.UI.WebControls.TextBox).Text & ""
                fs_MIAmt(li_RowNum) = CType(e.Item.FindControl("txtNewAmount"), System.Web.UI.WebControls.TextBox).Text
                fs_PercentComplete(li_RowNum) = CType(e.Item.FindControl("txtNewPercentComplete"), System.Web.UI.WebControls.TextBox).Text
                fd_MITax(li_RowNum) = CDbl(ls_Taxpercent)
                fd_MITaxAmt(li_RowNum) = CDbl(ls_TaxAmt)
                fd_MITot(li_RowNum) = ls_RowTot
                If CType(e.Item.FindControl("chkNewIsExpense"), System.Web.UI.WebControls.CheckBox).Checked = False Then
                    fb_ExpFlag(li_RowNum) = False
                Else
                    fb_ExpFlag(li_RowNum) = True
                End If
            End If

            If isRowUpdate Then
                myTable.Rows(li_RowNum).Item("Description") = fs_MIDescription.Item(li_RowNum) & ""
                myTable.Rows(li_RowNum).Item("ManInvItemID") = fs_ItemID.Item(li_RowNum) & ""
                If fb_ExpFlag.Item(li_RowNum) = True Then
                    ' Expense lines are stored with type "0", and all other lines with "1".
                    fs_ItemType(li_RowNum) = "0"
                Else
                    fs_ItemType(li_RowNum) = "1"
                End If
                myTable.Rows(li_RowNum).Item("ManInvItemType") = fs_ItemType.Item(li_RowNum) & ""
                myTable.Rows(li_RowNum).Item("Amount") = fs_MIAmt.Item(li_RowNum)
                If (fs_PercentComplete.Item(li_RowNum) & "") <> "" Then
                    ' A blank percent complete leaves the column as it was instead of writing 0.
                    myTable.Rows(li_RowNum).Item("PercentComplete") = CDbl(fs_PercentComplete.Item(li_RowNum) & "")
                End If
                myTable.Rows(li_RowNum).Item("Taxpercent") = fd_MITax.Item(li_RowNum)
                myTable.Rows(li_RowNum).Item("TaxAmt") = fd_MITaxAmt.Item(li_RowNum)
                ' The update path always writes TotalAmt, 0 included.
                If CDbl(ls_RowTot) <> 0 Then
                    myTable.Rows(li_RowNum).Item("TotalAmt") = CDbl(ls_RowTot)
                Else
                    myTable.Rows(li_RowNum).Item("TotalAmt") = 0
                End If
                ' ArrayNum links the table row to its slot in the per-line collections.
                myTable.Rows(li_RowNum).Item("ArrayNum") = li_RowNum
                myTable.Rows(li_RowNum).Item("ExpFlag") = fb_ExpFlag.Item(li_RowNum)
                ' The changed table is saved back to session so the next postback reads these
                ' values.
                Session("MInvmyTable") = myTable
            Else
                Dim dr As DataRow
                dr = myTable.NewRow
                dr.Item("Description") = fs_MIDescription.Item(li_RowNum) & ""
                dr.Item("ManInvItemID") = fs_ItemID.Item(li_RowNum) & ""

                If fb_ExpFlag.Item(li_RowNum) = True Then
                    fs_ItemType(li_RowNum) = "0"
                Else
                    fs_ItemType(li_RowNum) = "1"
                End If
                dr.Item("ManInvItemType") = fs_ItemType.Item(li_RowNum) & ""

                dr.Item("Amount") = fs_MIAmt.Item(li_RowNum)
                If (fs_PercentComplete.Item(li_RowNum) & "") <> "" Then
                    dr.Item("PercentComplete") = CDbl(fs_PercentComplete.Item(li_RowNum) & "")
                End If
                dr.Item("Taxpercent") = fd_MITax.Item(li_RowNum)
                dr.Item("TaxAmt") = fd_MITaxAmt.Item(li_RowNum)
                ' In the add path a zero total leaves TotalAmt unassigned, so the new row keeps
                ' the column's default.
                If CDbl(ls_RowTot) <> 0 Then
                    dr.Item("TotalAmt") = CDbl(ls_RowTot)
                End If
                dr.Item("ArrayNum") = li_RowNum
                dr.Item("ExpFlag") = fb_ExpFlag.Item(li_RowNum)
                ' Both line counters point at the line just added.
                fi_LastRowNum = li_RowNum
                fi_RowNum = li_RowNum
                myTable.Rows.Add(dr)
                Session("MInvmyTable") = myTable
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "RowError", "<script language=Javascript> alert('The line could not be saved. Check its amount, tax and percent complete.'); </script>")
        End Try
    End Sub
    ''' <summary>
    ''' Saves the line being edited, or adds a new one, from the grid command's fields.
    ''' </summary>
    Private Sub fp_Save(Optional ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs = Nothing)

        myTable = CType(Session("MInvmyTable"), DataTable)
        ' The edit index must be read before it is reset below, because fp_CalcRowTot uses it to
        ' choose the branch and the row.
        If Me.grdManualInv.EditItemIndex <> -1 Then
            fp_CalcRowTot(True, e)
        Else
            fp_CalcRowTot(False, e)
        End If
        ' Totals are recalculated only after the line's values have been stored.
        fp_CalcArrayTotsLoop()
        grdManualInv.EditItemIndex = -1

        ' The grid is refilled out of edit mode, after the line and the totals are updated.
        fp_PopulateManualInvoiceGrid(0, False)
    End Sub

    Protected Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        ' Uses the same reset that cmdProcess_Click runs after a successful process.
        fp_NewMInvoice()
    End Sub

End Class
