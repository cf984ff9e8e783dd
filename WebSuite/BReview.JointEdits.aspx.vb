Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CRS = CrystalDecisions.CrystalReports.Engine
Imports Jayrock.Json.Conversion
Partial Public Class BReview : Inherits System.Web.UI.Page

    'JI_ModifiedBill(Row,9) Schema
    '0=ProjId
    '1=Amount
    '2=Date
    '3=Discount
    '4=Retainer
    '5=Tax1
    '6=Tax2
    '7=Perc Complete
    '8=Memo
    '9=ChangePerChangeProj

    Private Sub fp_handleJointInvChange()
        'This function is called when Joint Invoice is selected and bills are generated
        If chkJointInvoice.Checked = True Then
            ' The session row number is used twice: as a position in gridBR.Items to find the
            ' bill, and as the JI_ModifiedBill row that receives the edits.
            Dim iNumber As String = CStr(Session("RowID"))
            Dim oDtBR As DataTable = CType(Session("dtBR"), DataTable)
            Dim drep() As DataRow
            ' With an empty grid, Items(CInt(iNumber)) below would be out of range, so the method
            ' stops before any buffer slot is written.
            If gridBR.Items.Count = 0 Then
                Exit Sub
            End If
            ' The grid item's first cell text is matched against the table's Row column, and only
            ' the first match, drep(0), is used below.
            drep = oDtBR.Select("Row='" & gridBR.Items(CInt(iNumber)).Cells(0).Text & "'")

            ' Column 1 gets the typed net bill only when it differs from the stored amount next
            ' due; otherwise it keeps the stored value. Columns 3 to 7 below follow the same
            ' pattern.
            If drep(0).Item("AmtNextDue") <> txtNetBill.Text Then
                JI_ModifiedBill(CInt(iNumber), 1) = Convert.ToDouble(txtNetBill.Text)
            Else
                JI_ModifiedBill(CInt(iNumber), 1) = drep(0).Item("AmtNextDue")
            End If

            ' The dropdown indexes are zero-based, so a stored day of 15 matches ddInvDay index 14
            ' and a stored month of 3 matches ddInvMonth index 2. The year is compared by value.
            If CDate(drep(0).Item("InvDate")).Month - 1 <> ddInvMonth.SelectedIndex Or CDate(drep(0).Item("InvDate")).Day - 1 <> ddInvDay.SelectedIndex Or CDate(drep(0).Item("InvDate")).Year <> CDbl(ddInvYear.SelectedValue) Then
                Dim i As Integer
                ' Every buffer row gets the date, not only the current one, so all bills in the
                ' joint invoice carry one invoice date.
                For i = 0 To JI_ModifiedBill.GetUpperBound(0)
                    JI_ModifiedBill(i, 2) = mdlGProc.gf_ConvertDateToString(ddInvDay.SelectedValue, ddInvMonth.SelectedValue, ddInvYear.SelectedValue)
                Next
            Else
                JI_ModifiedBill(CInt(iNumber), 2) = CDate(drep(0).Item("InvDate"))
                Dim i As Integer
                For i = 0 To JI_ModifiedBill.GetUpperBound(0)
                    JI_ModifiedBill(i, 2) = CDate(drep(0).Item("InvDate"))
                Next
            End If
            If txtDiscount.Text = "" Then txtDiscount.Text = CStr(0)
            If txtRetainer.Text = "" Then txtRetainer.Text = CStr(0)
            If txtMST.Text = "" Then txtMST.Text = CStr(0)
            If txtMET.Text = "" Then txtMET.Text = CStr(0)
            If txtPerComplete.Text = "" Then txtPerComplete.Text = CStr(0)

            If drep(0).Item("Discount") <> txtDiscount.Text Then
                JI_ModifiedBill(CInt(iNumber), 3) = Convert.ToDouble(txtDiscount.Text)
            Else
                JI_ModifiedBill(CInt(iNumber), 3) = drep(0).Item("Discount")
            End If
            If drep(0).Item("Retainer") <> txtRetainer.Text Then
                JI_ModifiedBill(CInt(iNumber), 4) = Convert.ToDouble(txtRetainer.Text)
            Else
                JI_ModifiedBill(CInt(iNumber), 4) = drep(0).Item("Retainer")
            End If
            If drep(0).Item("MainServiceTaxAmt") <> txtMST.Text Then
                JI_ModifiedBill(CInt(iNumber), 5) = Convert.ToDouble(txtMST.Text)
            Else
                JI_ModifiedBill(CInt(iNumber), 5) = drep(0).Item("MainServiceTaxAmt")
            End If
            If drep(0).Item("MainExpenseTaxAmt") <> txtMET.Text Then
                JI_ModifiedBill(CInt(iNumber), 6) = Convert.ToDouble(txtMET.Text)
            Else
                JI_ModifiedBill(CInt(iNumber), 6) = drep(0).Item("MainExpenseTaxAmt")
            End If
            If drep(0).Item("PercentComplete") <> txtPerComplete.Text Then
                JI_ModifiedBill(CInt(iNumber), 7) = Convert.ToDouble(txtPerComplete.Text)
            Else
                JI_ModifiedBill(CInt(iNumber), 7) = drep(0).Item("PercentComplete")
            End If
            ' Memo and the change flag are copied without comparing them to the stored row.
            JI_ModifiedBill(CInt(iNumber), 8) = txtMemo.Text
            JI_ModifiedBill(CInt(iNumber), 9) = CBool(chkChangePerChangeProj.Checked)
        End If
    End Sub

    ''' <summary>
    ''' The toolbar and grid move up 192px into the space of the hidden panel. fp_ShowDetails moves
    ''' them back by the same amount.
    ''' </summary>
    Private Sub fp_HideDetails()
        pnlMain.Style("visibility") = "hidden"
        pnlTB.Style("top") = "54px"
        gridBR.Style("top") = "106px"
    End Sub

    Private Sub fp_ShowDetails()
        pnlMain.Style("visibility") = "visible"
        pnlTB.Style("top") = "246px"
        gridBR.Style("top") = "298px"
    End Sub

    Protected Sub LnkColChooser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkColChooser.Click
        ' The key "BR" matches the one gp_SetColumnChooserSettings uses in Page_Load. The first
        ' two column headers are passed joined by "|".
        mdlGProc.gp_OpenColumnChooser(gridBR, Session, Me.Page, "BR", gridBR.Columns(0).HeaderText & "|" & gridBR.Columns(1).HeaderText)
    End Sub

    Protected Sub chkAutoApplyRetainer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoApplyRetainer.CheckedChanged
        ' Changing the checkbox runs the same steps as cmdRefresh_Click. It first empties the
        ' 101-row by 10-column edit buffer.
        ReDim JI_ModifiedBill(100, 9)
        If Not chkJointInvoice.Checked Then
            ' The alert shows only when the combos are incomplete and the text boxes are
            ' incomplete too. Either a full pair of combos or a full pair of text boxes is enough.
            If (cmbFrom.SelectedIndex < 0 Or cmbTo.SelectedIndex < 0) And (txtFrom.Text = "" Or txtTo.Text = "") Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> alert('You must enter FROM & TO before generating bills.'); </script>")
                Exit Sub
            End If
        Else
            ' In joint mode only the FROM client matters, so the TO controls are disabled.
            If (Not txtFrom.Text = "") Then
                txtTo.Enabled = False
                LnkListTO.Enabled = False
                lblTo.Enabled = False
            Else
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> alert('Please choose a ClientID.'); </script>")
                Exit Sub
            End If
        End If
        ' The entry-update record is cleared before the bills are rebuilt.
        Session("BR_ENTRIES_UPDATED") = ""
        fp_GenerateBills()
        fp_HideDetails()
        ' Session("LastInvNum") must be set by now, or ToString fails.
        lblInvNum.Text = Session("LastInvNum").ToString()
    End Sub

End Class
