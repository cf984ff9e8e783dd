' Fills the bill-review detail panel from a row of gridBR, resets that panel, shows errors in
' txtMsg, and checks whether an invoice number is already in use. fp_FloodControls finds the row's
' data in the DataTable kept in Session("dtBR") and stores the project ID, name and client ID in
' session. It then copies the invoice fields into text boxes and date dropdowns, and builds the
' project-journal links for the grid. For a joint invoice in joint-invoice mode, non-zero or
' non-empty values from JI_ModifiedBill for that row replace the table values. ff_IsDuplicateInvNo
' queries TransactionTable through the connection held in Session("cnGlobal").
Imports System.Web.UI.WebControls
Partial Class BReview
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region

    ''' <summary>
    ''' The data row is found from the first cell of row rowIndex, but BR_SelectedBillNo is read
    ''' from the selected row. The two agree only when rowIndex equals gridBR.SelectedIndex.
    ''' </summary>
    Private Sub fp_FloodControls(ByVal rowIndex As Integer)
        ' With no selection, nothing in the panel or in session is changed.
        If gridBR.SelectedIndex < 0 Then Exit Sub

        'setting up web control values related to the selected project
        On Error Resume Next
        ' Under On Error Resume Next, a statement that fails is skipped and the next one runs.
        ' This covers a missing session table, an unconvertible column or an out-of-range dropdown
        ' index, so the panel can end up partly filled.
        Dim dt As DataTable = CType(Session("dtBR"), DataTable)
        ' Single quotes are doubled so the cell text stays a valid literal in the Select filter.
        ' For example, O'Neil becomes Row='O''Neil'.
        Dim dr() As DataRow = dt.Select("Row='" & Replace(gridBR.Items(rowIndex).Cells(0).Text, "'", "''") & "'")
        Session("BR_SelectedBillNo") = gridBR.Items(gridBR.SelectedIndex).Cells(0).Text.Trim()

        ' When no table row matches, the else branch at the end clears the three project session
        ' keys.
        If dr.Length > 0 Then
            Session("BR_TEDProjectID") = dr(0)("ProjectID")
            Session("BR_TEDProjectName") = dr(0)("Description")
            Session("BR_TEDClientID") = dr(0)("ClientID")
            ImgCover.Visible = False

            ' For a joint invoice the invoice number box is read-only.
            txtInvNo.ReadOnly = chkJointInvoice.Checked
            If Not chkJointInvoice.Checked Then
                ' The month and day dropdowns are set by zero-based position, and the year by
                ' value. For example, 15 March selects month index 2 and day index 14.
                ddInvMonth.SelectedIndex = CDate(dr(0)("InvDate")).Month - 1
                ddInvDay.SelectedIndex = CDate(dr(0)("InvDate")).Day - 1
                ddInvYear.SelectedValue = CDate(dr(0)("InvDate")).Year
            Else
                If (Session("isJI") = True) Then
                    ' Column 2 of JI_ModifiedBill holds an edited date. Year 1 is the default,
                    ' unset DateTime. The stored date is used only when it is set and differs from
                    ' the table's InvDate.
                    If (Not CDate(JI_ModifiedBill(rowIndex, 2)).Year = 1) And CDate(JI_ModifiedBill(rowIndex, 2)) <> CDate(dr(0)("InvDate")) Then
                        ddInvMonth.SelectedIndex = CDate(JI_ModifiedBill(rowIndex, 2)).Month - 1
                        ddInvDay.SelectedIndex = CDate(JI_ModifiedBill(rowIndex, 2)).Day - 1
                        ddInvYear.SelectedValue = CDate(JI_ModifiedBill(rowIndex, 2)).Year
                    Else
                        ddInvMonth.SelectedIndex = CDate(dr(0)("InvDate")).Month - 1
                        ddInvDay.SelectedIndex = CDate(dr(0)("InvDate")).Day - 1
                        ddInvYear.SelectedValue = CDate(dr(0)("InvDate")).Year
                    End If

                Else
                    ddInvMonth.SelectedIndex = CDate(dr(0)("InvDate")).Month - 1
                    ddInvDay.SelectedIndex = CDate(dr(0)("InvDate")).Day - 1
                    ddInvYear.SelectedValue = CDate(dr(0)("InvDate")).Year
                End If
            End If


            ' Braces are stripped from the next invoice number. For example, {1042} becomes 1042.
            txtInvNo.Text = Replace(Replace(f_funGetNextInvNo(), "{", ""), "}", "").Trim()
            txtPONo.Text = dr(0)("PO#") & ""
            If Not chkJointInvoice.Checked Then
                txtDiscount.Text = dr(0)("Discount")
                txtRetainer.Text = dr(0)("Retainer")
                txtMST.Text = dr(0)("MainServiceTaxAmt")
                txtMET.Text = dr(0)("MainExpenseTaxAmt")
                txtPerComplete.Text = dr(0)("PercentComplete")
            Else
                If (Session("isJI") = True) Then

                    ' Columns 3 to 7 of JI_ModifiedBill map to discount, retainer, service tax,
                    ' expense tax and percent complete. A stored 0 counts as unedited, so the
                    ' table value is shown in its place.
                    If ((JI_ModifiedBill(rowIndex, 3) <> 0) And JI_ModifiedBill(rowIndex, 3) <> dr(0)("Discount")) Then
                        txtDiscount.Text = JI_ModifiedBill(rowIndex, 3)
                    Else
                        txtDiscount.Text = dr(0)("Discount")
                    End If

                    If ((JI_ModifiedBill(rowIndex, 4) <> 0) And JI_ModifiedBill(rowIndex, 4) <> dr(0)("Retainer")) Then
                        txtRetainer.Text = JI_ModifiedBill(rowIndex, 4)
                    Else
                        txtRetainer.Text = dr(0)("Retainer")
                    End If

                    If ((JI_ModifiedBill(rowIndex, 5) <> 0) And JI_ModifiedBill(rowIndex, 5) <> dr(0)("MainServiceTaxAmt")) Then
                        txtMST.Text = JI_ModifiedBill(rowIndex, 5)
                    Else
                        txtMST.Text = dr(0)("MainServiceTaxAmt")
                    End If

                    If ((JI_ModifiedBill(rowIndex, 6) <> 0) And JI_ModifiedBill(rowIndex, 6) <> dr(0)("MainExpenseTaxAmt")) Then
                        txtMET.Text = JI_ModifiedBill(rowIndex, 6)
                    Else
                        txtMET.Text = dr(0)("MainExpenseTaxAmt")
                    End If

                    If ((JI_ModifiedBill(rowIndex, 7) <> 0) And JI_ModifiedBill(rowIndex, 7) <> dr(0)("PercentComplete")) Then
                        txtPerComplete.Text = JI_ModifiedBill(rowIndex, 7)
                    Else
                        txtPerComplete.Text = dr(0)("PercentComplete")
                    End If
                End If
            End If


            If Not chkJointInvoice.Checked Then
                txtNetBill.Text = dr(0)("AmtNextDue")
            Else
                If (Session("isJI") = True) Then
                    ' Column 1 holds the edited net bill and follows the same zero-means-unedited
                    ' rule.
                    If (JI_ModifiedBill(rowIndex, 1) <> 0 And JI_ModifiedBill(rowIndex, 1) <> dr(0)("AmtNextDue")) Then
                        txtNetBill.Text = JI_ModifiedBill(rowIndex, 1)
                    Else
                        txtNetBill.Text = dr(0)("AmtNextDue")
                    End If

                Else
                    txtNetBill.Text = dr(0)("AmtNextDue")
                End If
            End If
            If Not chkJointInvoice.Checked Then
                chkChangePerChangeProj.Checked = False
            Else
                If (Session("isJI") = True) Then
                    ' Column 9 is text. Empty leaves the box unchecked; any other value is
                    ' converted to Boolean.
                    If JI_ModifiedBill(rowIndex, 9) <> "" Then
                        chkChangePerChangeProj.Checked = JI_ModifiedBill(rowIndex, 9)
                    Else
                        chkChangePerChangeProj.Checked = False
                    End If
                Else
                    chkChangePerChangeProj.Checked = False
                End If
            End If

            txtExpAmt.Text = dr(0)("ExpAmt")
            txtExpTaxAmt.Text = dr(0)("ExpTaxAmt")
            txtServiceAmt.Text = dr(0)("ServiceAmt")
            txtServiceTaxAmt.Text = dr(0)("ServiceTaxAmt")
            txtContractAmount.Text = dr(0)("ContractAmount")
            ' Only this column is checked for DBNull, which is shown as 0.
            If Not IsDBNull(dr(0)("ServiceAmtBilledtoDate")) Then
                txtServiceAmtBilledtoDate.Text = dr(0)("ServiceAmtBilledtoDate")
            Else
                txtServiceAmtBilledtoDate.Text = "0"
            End If
            txtRetAvail.Text = dr(0)("RetAvail")
            txtClientRetAvail.Text = dr(0)("ClientRetAvail")
            txtClientRetApplied.Text = dr(0)("ClientRetApplied")
            txtWUD.Text = dr(0)("WUD")
            txtMainExpenseTax.Text = dr(0)("MainExpenseTax")
            txtMainServiceTax.Text = dr(0)("MainServiceTax")
            txtActualServiceAmt.Text = dr(0)("ActualServiceAmt")
            txtContractAmt.Text = dr(0)("ContractAmount")
            txtExtraAmountBilledtoDate.Text = dr(0)("ExtraAmountBilledToDate")
            txtExtraAmount.Text = dr(0)("ExtraAmount")
            txtServiceTaxAmtBilledtoDate.Text = dr(0)("ServiceTaxAmtBilledtoDate")

            ' The two session arrays are parallel: position cnt pairs a project ID with its
            ' bill-schedule note. The loop does not stop at a match, so the last matching entry
            ' wins.
            Dim strBSDNotes As String() = Session("BR_BSDNotes")
            Dim strProjList As String() = Session("BR_BillSchedProjects")
            Dim drNotes As String
            drNotes = ""
            Dim cnt As Integer
            For cnt = 0 To strProjList.Length - 1
                If strProjList(cnt) = dr(0)("ProjectID") Then
                    drNotes = strBSDNotes(cnt) & ""
                End If
            Next

            ' Memo order for an ordinary invoice is the schedule note, then GetProjectMemo. A
            ' joint invoice in joint-invoice mode uses column 8 of JI_ModifiedBill, then
            ' GetProjectMemo. Any other joint invoice uses only GetProjectMemo.
            If Not chkJointInvoice.Checked Then
                If drNotes.Length > 0 Then
                    txtMemo.Text = drNotes
                Else
                    txtMemo.Text = ""
                End If
                ' An empty schedule note leads to a lookup of the project memo, which replaces the
                ' empty text set just above.
                If (drNotes.Length = 0) Then
                    Dim projectID As String = Session("BR_TEDProjectID")
                    drNotes = GetProjectMemo(projectID)
                    If drNotes.Length > 0 Then
                        txtMemo.Text = drNotes
                    Else
                        txtMemo.Text = ""
                    End If
                End If
            Else
                If (Session("isJI") = True) Then
                    If JI_ModifiedBill(rowIndex, 8) <> "" Then
                        txtMemo.Text = JI_ModifiedBill(rowIndex, 8)
                    Else
                        Dim projectID As String = Session("BR_TEDProjectID")
                        drNotes = GetProjectMemo(projectID)
                        If drNotes.Length > 0 Then
                            txtMemo.Text = drNotes
                        Else
                            txtMemo.Text = ""
                        End If
                    End If
                Else
                    Dim projectID As String = Session("BR_TEDProjectID")
                    drNotes = GetProjectMemo(projectID)
                    If drNotes.Length > 0 Then
                        txtMemo.Text = drNotes
                    Else
                        txtMemo.Text = ""
                    End If
                End If
            End If
            strBSDNotes = Nothing
            strProjList = Nothing

            ' isJI is set only after all fields are filled. So the first joint-invoice fill in a
            ' session reads table values, and later fills can apply JI_ModifiedBill edits for the
            ' row saved in RowID.
            If chkJointInvoice.Checked Then

                Session("RowID") = rowIndex
                Session("isJI") = True
            End If

            ' Every row's journal link is rebuilt. The row being filled links with the new invoice
            ' number from txtInvNo; other rows use their grid bill number with {} appended. Cell 4
            ' supplies the project ID, and both query values are URL-encoded.
            If Session("AllowUpdate_BR") = True Then
                Dim BillNo As String
                Dim RowIDs As Integer
                For RowIDs = 0 To gridBR.Items.Count - 1
                    If RowIDs = rowIndex Then
                        BillNo = txtInvNo.Text
                    Else
                        BillNo = gridBR.Items(RowIDs).Cells(0).Text & "{}"
                    End If
                    CType(gridBR.Items(RowIDs).FindControl("lstProjJournal"), LinkButton).Attributes.Add("href", "javascript:var Nwnd= window.open('../Project/ProjectJournal.aspx?jProjectID=" & Server.UrlEncode(gridBR.Items(RowIDs).Cells(4).Text) & "&jLinkID=" & Server.UrlEncode(BillNo) & "&JType=1','ProjectJournal','status=0,top=200,left=50,toolbar=0,width=804,height=240,scrollbars=0,resizable=0');Nwnd.focus();")
                Next
            End If
        Else
            ' The project keys are cleared so later code does not keep using the previous project.
            Session("BR_TEDProjectID") = Nothing
            Session("BR_TEDProjectName") = Nothing
            Session("BR_TEDClientID") = Nothing
        End If



    End Sub

    ''' <summary>
    ''' Resets every field that fp_FloodControls fills, with the invoice date set to today. txtMsg
    ''' and ImgCover are left as they are.
    ''' </summary>
    Private Sub fp_ClearControls()
        txtInvNo.Text = ""
        ddInvMonth.SelectedIndex = Date.Now.Month - 1
        ddInvDay.SelectedIndex = Date.Now.Day - 1
        ddInvYear.SelectedValue = Date.Now.Year
        txtDiscount.Text = ""
        txtRetainer.Text = ""
        txtMET.Text = ""
        txtMST.Text = ""
        txtNetBill.Text = ""
        txtPerComplete.Text = ""
        txtPONo.Text = ""
        chkChangePerChangeProj.Checked = False
        txtExpAmt.Text = ""
        txtExpTaxAmt.Text = ""
        txtServiceAmt.Text = ""
        txtServiceTaxAmt.Text = ""
        txtContractAmount.Text = ""
        txtServiceAmtBilledtoDate.Text = ""
        txtRetAvail.Text = ""
        txtClientRetAvail.Text = ""
        txtClientRetApplied.Text = ""
        txtWUD.Text = ""
        txtMainExpenseTax.Text = ""
        txtMainServiceTax.Text = ""
        txtActualServiceAmt.Text = ""
        txtContractAmt.Text = ""
        txtExtraAmountBilledtoDate.Text = ""
        txtExtraAmount.Text = ""
        txtServiceTaxAmtBilledtoDate.Text = ""
        txtMemo.Text = ""
    End Sub

    ''' <summary>
    ''' The message and stack trace are shown together in txtMsg, which is made visible.
    ''' </summary>
    Private Sub fp_ExceptionHandler(ByVal ex As System.Exception)
        txtMsg.Visible = True
        txtMsg.Text = ex.Message & vbNewLine & ex.StackTrace
    End Sub


    ''' <summary>
    ''' Quotes in invNo are doubled before it goes into the SQL text. An empty scalar result is read
    ''' as "no such invoice number" and returns False; any other result returns True.
    ''' </summary>
    Private Function ff_IsDuplicateInvNo(ByVal invNo As String) As Boolean
        Dim cn As OleDb.OleDbConnection
        Dim strSQL As String

        strSQL = "SELECT TransactionInvNum FROM TransactionTable WHERE TransactionInvNum ='" & Replace(invNo, "'", "''") & "';"
        cn = Session("cnGlobal")
        Dim scalerValue As String = mdlGProc.gf_ExecuteQueryScalar(strSQL, cn)
        If scalerValue = "" Then
            Return False
        Else
            Return True
        End If

    End Function


End Class
