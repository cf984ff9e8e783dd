' Handles the server events of the page that reviews and invoices bills shown in gridBR. Page_Load
' checks the session on every request. On the first request it also attaches client-side script to
' the inputs and buttons, reads settings, resets the stored sort state and generates the bills.
' Later postbacks send image-button and matching link clicks to fp_ routines that generate, show,
' process or draft invoices, or redirect elsewhere. State shared between requests lives in
' Session: the bill table "dtBR" feeds paging and sorting, and each grid's last sort field and
' order are kept there. JI_ModifiedBill is redimensioned before bills are regenerated or the
' write-up page is opened.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Partial Public Class BReview
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Redirects to WriteUpPage.aspx only when a grid row is selected and
    ''' Session("BR_TEDProjectID") is set. Otherwise it registers a 'Nothing Selected.' alert and
    ''' the page renders normally. Before leaving it saves display settings and clears
    ''' Session("isJI"), which stops Page_Load from calling fp_handleJointInvChange on later
    ''' postbacks. It also stores both date ranges as strings and sets ReturnURL.
    ''' </summary>
    Private Sub fp_NavigateToWUDPage()
        ' SelectedIndex is -1 when no row is selected, so any selected row passes the first test.
        If gridBR.SelectedIndex >= 0 And Session("BR_TEDProjectID") IsNot Nothing Then
            fp_SaveDisplaySettings()
            Session("isJI") = False
            ' ReDim without Preserve throws away earlier contents and gives an empty array with
            ' bounds 0 to 100 and 0 to 9, that is 101 by 10 slots.
            ReDim JI_ModifiedBill(100, 9)
            ' Each date is built from its own day, month and year dropdowns, the same triplets
            ' that validateDates2 checks on the client.
            Session("BR_WUDDateFrom") = gf_ConvertDateToString(ddFromDay.SelectedValue, ddFromMonth.SelectedValue, ddFromYear.SelectedValue)
            Session("BR_WUDDateTo") = gf_ConvertDateToString(ddToDay.SelectedValue, ddToMonth.SelectedValue, ddToYear.SelectedValue)
            Session("ReturnURL") = "BReview.aspx"
            Me.MaintainScrollPositionOnPostBack = False
            ' Response.Redirect with a single argument ends the current response, so nothing after
            ' it runs on this path.
            Response.Redirect("WriteUpPage.aspx")
        Else
            ' The same type and key pair is registered only once per request, so a repeated call
            ' in one request adds no second alert.
            Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> alert('Nothing Selected.'); </script>")
        End If
    End Sub

#Region "user defined functions"
    ''' <summary>
    ''' Runs on every request. The session check comes first, then first-load setup, then wiring
    ''' that must be redone on each postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A mismatch between the stored ID and the current SessionID writes the expiry text, and
        ' Response.End stops the request before any control is touched.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Set on every request, postbacks included, so the page always carries the current session
        ' value.
        txtDecPlaces.Value = Session("No_Decimals")
        gp_AddGlobalClientVar(Page)

        Dim cnOleDB As OleDbConnection
        Dim oProcName As String, vCrystalLogin As String

        ' For web server controls, Attributes is kept in view state, so the client handlers added
        ' in this block need to be set only once. The handlers added after the block are added
        ' again on every request.
        If Not Page.IsPostBack Then
            fp_HideDetails()

            'get Security and set this as property 
            fp_GetBRSecurity(Session("gs_UserID").ToString())

            Session("ReturnURL") = "Billing\BReview.aspx"
            txtMemo.Attributes.Add("onblur", "javascript:MemoOnChange(this)")
            ' IsNumeric2 runs when the minimum-amount box loses focus.
            txtminBillAmt.Attributes.Add("onblur", "javascript:IsNumeric2(this)")

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/billing_review.htm',false)")

            ' Each editable amount field reports its own id to BillEdited on change, and Focused
            ' receives the element itself on focus.
            txtDiscount.Attributes.Add("onchange", "javascript:BillEdited('txtDiscount')")
            txtDiscount.Attributes.Add("onfocus", "javascript:Focused(this)")

            txtMET.Attributes.Add("onchange", "javascript:BillEdited('txtMET')")
            txtMET.Attributes.Add("onfocus", "javascript:Focused(this)")

            txtMST.Attributes.Add("onchange", "javascript:BillEdited('txtMST')")
            txtMST.Attributes.Add("onfocus", "javascript:Focused(this)")

            txtRetainer.Attributes.Add("onchange", "javascript:BillEdited('txtRetainer')")
            txtRetainer.Attributes.Add("onfocus", "javascript:Focused(this)")

            txtNetBill.Attributes.Add("onchange", "javascript:BillEdited('txtNetBill')")
            txtNetBill.Attributes.Add("onfocus", "javascript:Focused(this)")

            txtPerComplete.Attributes.Add("onchange", "javascript:BillEdited('txtPerComplete')")
            txtPerComplete.Attributes.Add("onfocus", "javascript:Focused(this)")

            txtInvNo.Attributes.Add("onchange", "javascript:txtIsValidInvNo(this)")
            txtInvNo.Attributes.Add("onfocus", "javascript:Focused(this)")

            ' Returning false from onkeypress blocks typed characters in these six fields. The
            ' onchange handlers added below still call BillEdited when their values change.
            txtServiceAmt.Attributes.Add("onkeypress", "javascript:return false;")
            txtExpAmt.Attributes.Add("onkeypress", "javascript:return false;")
            txtContractAmt.Attributes.Add("onkeypress", "javascript:return false;")
            txtRetAvail.Attributes.Add("onkeypress", "javascript:return false;")
            txtClientRetAvail.Attributes.Add("onkeypress", "javascript:return false;")
            txtPONo.Attributes.Add("onkeypress", "javascript:return false;")
            txtServiceAmt.Attributes.Add("onchange", "javascript:BillEdited('txtServiceAmt')")
            txtServiceAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
            txtExpAmt.Attributes.Add("onchange", "javascript:BillEdited('txtExpAmt')")
            txtExpAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
            txtContractAmt.Attributes.Add("onchange", "javascript:BillEdited('txtContractAmt')")
            txtContractAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
            txtRetAvail.Attributes.Add("onchange", "javascript:BillEdited('txtRetAvail')")
            txtRetAvail.Attributes.Add("onfocus", "javascript:Focused(this)")
            txtClientRetAvail.Attributes.Add("onchange", "javascript:BillEdited('txtClientRetAvail')")
            txtClientRetAvail.Attributes.Add("onfocus", "javascript:Focused(this)")
            txtPONo.Attributes.Add("onchange", "javascript:BillEdited('txtPONo')")
            txtPONo.Attributes.Add("onfocus", "javascript:Focused(this)")

            ' Every dropdown of a date triplet passes the ids of all three, so a change to any
            ' part of a date validates the whole date.
            ddFromDay.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
            ddFromMonth.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
            ddFromYear.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")

            ddToDay.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
            ddToMonth.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
            ddToYear.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")

            ddInvDay.Attributes.Add("onchange", "javascript:validateDates2('ddInvDay','ddInvMonth','ddInvYear')")
            ddInvMonth.Attributes.Add("onchange", "javascript:validateDates2('ddInvDay','ddInvMonth','ddInvYear')")
            ddInvYear.Attributes.Add("onchange", "javascript:validateDates2('ddInvDay','ddInvMonth','ddInvYear')")

            ' The 'today', 'next' and 'previous' arguments let ChangeDate2 set or step the named
            ' date triplet from a link.
            lnkFromToday.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','today')")
            lnkFromNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','next')")
            lnkFromPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','previous')")

            lnkToToday.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','today')")
            lnkToNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','next')")
            lnkToPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','previous')")

            lnkInvToday.Attributes.Add("href", "javascript:ChangeDate2('ddInvDay','ddInvMonth','ddInvYear','today')")
            lnkInvNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddInvDay','ddInvMonth','ddInvYear','next')")
            lnkInvPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddInvDay','ddInvMonth','ddInvYear','previous')")

            'Two versions of glow images
            cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
            cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

            cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
            cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

            cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/refreshglow.gif')")
            cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/refresh.gif')")

            cmdWriteUp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/WriteUpGlow.gif')")
            cmdWriteUp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/WriteUp.gif')")

            cmdTD.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/TimeDetailsGlow.gif')")
            cmdTD.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/TimeDetails.gif')")

            cmdProcess.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ProcessGlow.gif')")
            cmdProcess.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/Process.gif')")
            ' When validateProcess returns false, the onclick returns false and the click does not
            ' post back, so cmdProcess_Click never runs.
            cmdProcess.Attributes.Add("onclick", "javascript:return validateProcess()")

            cmdDraft.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/DraftGlow.gif')")
            cmdDraft.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/Draft.gif')")

            cmdExpDetails.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ExpenseDetailsGlow.gif')")
            cmdExpDetails.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/ExpenseDetails.gif')")

            LnkListFROM.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            LnkListFROM.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
            LnkListTO.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            LnkListTO.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

            LnkFinalPayment.Attributes.Add("href", "javascript: GetFinalBill()")

            ' Each grid's last sort field starts empty with order DESC. Because the field is
            ' empty, the first click on any column in gridBR_SortCommand takes the new-column
            ' branch.
            Session.Item("BRLastSortField") = ""
            Session.Item("BRLastSortOrder") = "DESC"
            Session.Item("TDLastSortField") = ""
            Session.Item("TDLastSortOrder") = "DESC"
            Session.Item("EDLastSortField") = ""
            Session.Item("EDLastSortOrder") = "DESC"
            Session.Item("WUDLastSortField") = ""
            Session.Item("WUDLastSortOrder") = "DESC"

            'Obtain all the setting values
            cnOleDB = Session("cnGlobal")

            ' The setting text is converted twice. For "1", CBool gives True for the session flag
            ' and CInt gives 1 for the text box, and "0" gives False and 0.
            oProcName = "MODULE_FRMBILLREV_CONTRACT_AMOUNT_TAX"
            vCrystalLogin = gf_GetSettings(cnOleDB, oProcName, "1", False, "")
            Session.Item("BR_INCLUDE_TAX_ON_INVOICE") = CBool(vCrystalLogin)
            txt_INCLUDE_TAX_ON_INVOICE.Text = CInt(vCrystalLogin)

            Session.Item("AutoCompleted") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_AUTO_COMPLETED", "0", False, "")
            ' MST MET ceilings
            txtMSTCeil.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_TAXES_MSTCEILING", "0", False, "")
            txtMETCeil.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_TAXES_METCEILING", "0", False, "")
            ' Val reads the leading number of the setting text, and Decimal.Parse turns it back
            ' into text. For example " 250.5" becomes 250.5, and text with no leading digits
            ' becomes 0.
            txtMSTCeil.Text = Decimal.Parse(Val(txtMSTCeil.Text), Globalization.NumberStyles.Currency)
            txtMETCeil.Text = Decimal.Parse(Val(txtMETCeil.Text), Globalization.NumberStyles.Currency)
            fp_FillViewByCombo()
            fp_GetLastUserInfo()
            txtminBillAmt.Text = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMBILLREV_MINAMT", "0", False, "")

            lblInvNum.Text = Session("LastInvNum").ToString()

            fp_HideFields()
            fp_ImplementSecurity()

            fp_GenerateBills()
            gridBR.DataBind()

            fp_ImplementCustomLabels()
            fp_ToggleLabels()
            ' The same placement routine is applied to each of the three month and day pairs:
            ' from, to and invoice date.
            Call gp_SetDDmonthDDdayLocation(ddFromMonth, ddFromDay)
            Call gp_SetDDmonthDDdayLocation(ddToMonth, ddToDay)
            Call gp_SetDDmonthDDdayLocation(ddInvMonth, ddInvDay)
        End If

        ' Column chooser settings for gridBR are applied on every request under the "BR" prefix.
        gp_SetColumnChooserSettings(gridBR, Session, "BR")

        ' Both range text boxes pass their own element to GetItems on keyup and hide the
        ' 'lstMatch' list on blur. Browser autocomplete is turned off so it does not cover that
        ' list.
        txtFrom.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtFrom.Attributes.Add("autocomplete", "off")
        txtFrom.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtFrom')")
        txtTo.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtTo.Attributes.Add("autocomplete", "off")
        txtTo.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtTo')")

        ' The current value of Session("giBR_SkipEmployeeControl") is written into the script as a
        ' quoted argument each request, so a changed value reaches the client on the next render.
        LnkListTO.Attributes.Add("onclick", "javascript:SetList('txtTo','cmbViewBy','" & Session("giBR_SkipEmployeeControl") & "')")
        LnkListFROM.Attributes.Add("onclick", "javascript:SetList('txtFrom','cmbViewBy','" & Session("giBR_SkipEmployeeControl") & "')")

        ' Tax label text and tooltips are reset from the session on every request.
        Label9.Text = Session("CMainServiceTax")
        Label10.Text = Session("CMainExpenseTax")
        Label9.ToolTip = Session("CMainServiceTax")
        Label10.ToolTip = Session("CMainExpenseTax")

        If Page.IsPostBack Then
            ' Runs only on a postback where the box is checked and the session flag is True. A
            ' request that has no isJI value does not call fp_handleJointInvChange.
            If chkJointInvoice.Checked = True And Session("isJI") = True Then
                fp_handleJointInvChange()
            End If
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Changing the view-by choice refills the from and to combos, then updates the labels to
    ''' match.
    ''' </summary>
    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        fp_FillFromToCombos()
        fp_ToggleLabels()
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub
    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub
    ''' <summary>
    ''' The refresh is blocked only when both ways of giving a range are incomplete. For example,
    ''' cmbFrom at -1 with txtFrom "A" and txtTo "B" still passes, because the text pair is filled.
    ''' With chkJointInvoice checked, only txtFrom is required, and the to-side controls are
    ''' disabled.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        ReDim JI_ModifiedBill(100, 9)

        If chkJointInvoice.Checked <> True Then
            If (cmbFrom.SelectedIndex < 0 Or cmbTo.SelectedIndex < 0) And (txtFrom.Text = "" Or txtTo.Text = "") Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> alert('You must enter FROM & TO before generating bills.'); </script>")
                Return
            End If
        Else
            If txtFrom.Text <> "" Then
                txtTo.Enabled = False
                LnkListTO.Enabled = False
                lblTo.Enabled = False
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> alert('Please choose a ClientID.'); </script>")
                Return
            End If
        End If
        ' The updated-entries marker is cleared before the bills are regenerated.
        Session("BR_ENTRIES_UPDATED") = ""

        fp_GenerateBills()

        'Set this to false
        fp_HideDetails()

        ' The invoice number label is read again after generation so it shows the current
        ' Session("LastInvNum").
        lblInvNum.Text = Session("LastInvNum").ToString()

    End Sub
    ''' <summary>
    ''' Changing the page rebinds the cached Session("dtBR") table without regenerating it. The
    ''' selection is cleared so that no row stays highlighted on the new page.
    ''' </summary>
    Private Sub gridBR_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridBR.PageIndexChanged
        '   Set CurrentPageIndex to the page the user clicked.
        gridBR.CurrentPageIndex = e.NewPageIndex
        gridBR.SelectedIndex = -1
        BindGrid(gridBR, CType(Session("dtBR"), DataTable))
        gridBR.SelectedIndex = -1

    End Sub
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        ' Paging restarts at page 0 because the old index may not exist at the new size. For
        ' example, page 3 of 10-row pages no longer exists when 25 rows fit on one 50-row page,
        ' and a DataGrid rejects an out-of-range page index on binding.
        gridBR.CurrentPageIndex = 0
        gridBR.PageSize = ddRows.SelectedValue
        gridBR.SelectedIndex = -1
        BindGrid(gridBR, CType(Session("dtBR"), DataTable))
    End Sub
    ''' <summary>
    ''' DataGrid's SelectedIndex counts rows within the current page, so fp_FloodControls receives a
    ''' position on the page, not a row number in the whole table.
    ''' </summary>
    Private Sub gridBR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridBR.SelectedIndexChanged
        fp_FloodControls(gridBR.SelectedIndex)
        fp_ShowDetails()

    End Sub

    ''' <summary>
    ''' The joint-invoice box chooses between joint and single processing, the same choice
    ''' cmdProcess_Click makes.
    ''' </summary>
    Private Sub lnkProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkProcess.Click
        If chkJointInvoice.Checked Then
            fp_ProcessJointInv()
        Else
            fp_ProcessInvoice()
        End If
    End Sub
    Private Sub cmdProcess_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdProcess.Click
        If chkJointInvoice.Checked Then
            fp_ProcessJointInv()
        Else
            fp_ProcessInvoice()
        End If
    End Sub
    ''' <summary>
    ''' fbIsDraftInv is True only during the process call and is set back afterward, so a later
    ''' Process click runs as non-draft.
    ''' </summary>
    Private Sub cmdDraft_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDraft.Click
        fbIsDraftInv = True
        If chkJointInvoice.Checked Then
            fp_ProcessJointInv()
        Else
            fp_ProcessInvoice()
        End If
        fbIsDraftInv = False
    End Sub
    Private Sub lnkDraft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDraft.Click
        fbIsDraftInv = True
        If chkJointInvoice.Checked Then
            fp_ProcessJointInv()
        Else
            fp_ProcessInvoice()
        End If
        fbIsDraftInv = False
    End Sub
    ''' <summary>
    ''' The new checked state is passed on so fp_ToggleJointNormalInv can switch the page between
    ''' the two modes.
    ''' </summary>
    Private Sub chkJointInvoice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJointInvoice.CheckedChanged
        fp_ToggleJointNormalInv(chkJointInvoice.Checked)
    End Sub
    ''' <summary>
    ''' Only item, alternating and edit rows get script. Header, footer and pager rows match no
    ''' case. On Error Resume Next makes a failing statement in a row move on to the next statement
    ''' instead of stopping the binding.
    ''' </summary>
    Private Sub gridBR_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridBR.ItemDataBound
        On Error Resume Next
        Dim oProjNumber As String
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                ' The rendered ClientIDs of the row's controls are built into the calls, so the
                ' client functions can find the exact elements of that row.
                If e.Item.FindControl("chkJoint") IsNot Nothing Then
                    CType(e.Item.FindControl("txtJInvNo"), System.Web.UI.WebControls.TextBox).Attributes.Add("onblur", "javascript: setSameJointInvNos('" & CType(e.Item.FindControl("txtJInvNo"), System.Web.UI.WebControls.TextBox).ClientID & "');")
                    CType(e.Item.FindControl("txtJInvNo"), System.Web.UI.WebControls.TextBox).Style.Add("width", "72px")
                    CType(e.Item.FindControl("chkJoint"), System.Web.UI.WebControls.CheckBox).Attributes.Add("onclick", "javascript: fillJointInvNos('" & CType(e.Item.FindControl("chkJoint"), System.Web.UI.WebControls.CheckBox).ClientID & "');")
                End If

                ' With update permission, the journal link's href is replaced by script that opens
                ' ProjectJournal.aspx in the named window 'ProjectJournal'. A later click reuses
                ' that same window. Cell 4 is sent as jProjectID, and cell 0's text plus "{}" as
                ' jLinkID, both URL-encoded, so "P1" is sent as "P1%7b%7d".
                If Session("AllowUpdate_BR") = True Then    'Global security
                    oProjNumber = e.Item.Cells(0).Text & "{}"
                    'Open project journal link
                    CType(e.Item.FindControl("lstProjJournal"), LinkButton).Attributes.Remove("href")
                    CType(e.Item.FindControl("lstProjJournal"), LinkButton).Attributes.Add("href", "javascript:var Nwnd= window.open('../Project/ProjectJournal.aspx?jProjectID=" & Server.UrlEncode(e.Item.Cells(4).Text) & "&jLinkID=" & Server.UrlEncode(oProjNumber) & "&JType=1','ProjectJournal','status=0,top=200,left=50,toolbar=0,width=804,height=240,scrollbars=0,resizable=0');Nwnd.focus();")
                End If
        End Select

    End Sub
    Private Sub cmdTD_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdTD.Click
        fp_ShowTimeDetails()
    End Sub
    Private Sub lnkTD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkTD.Click
        fp_ShowTimeDetails()
    End Sub
    Private Sub cmdExpDetails_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdExpDetails.Click
        fp_ShowExpDetails()
    End Sub
    Private Sub lnkExpDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkExpDetails.Click
        fp_ShowExpDetails()
    End Sub
    Private Sub cmdWriteUp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdWriteUp.Click
        fp_NavigateToWUDPage()
    End Sub
    ''' <summary>
    ''' Switching the filter box refills the from and to combos only. It does not regenerate the
    ''' bills.
    ''' </summary>
    Private Sub chkFilters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        fp_FillFromToCombos()
    End Sub
    ''' <summary>
    ''' Display settings are saved before leaving. Only view-by indexes 0, 1, 2 and 6 redirect, with
    ''' 2 and 6 going to the same employee filter page. Any other index just ends the postback.
    ''' </summary>
    Private Sub lnkFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkFilters.Click
        'Opening Filter Page
        Session("ReturnURL") = "Billing/Breview.aspx"
        fp_SaveDisplaySettings()

        If cmbViewBy.SelectedIndex = 0 Then
            Response.Redirect("../FilterPageClient.aspx")
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            Response.Redirect("../FilterPageProjectBI.aspx")
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            Response.Redirect("../FilterPageEmployee.aspx")
        ElseIf cmbViewBy.SelectedIndex = 6 Then
            Response.Redirect("../FilterPageEmployee.aspx")
        End If
    End Sub
    Private Sub gridBR_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridBR.SortCommand
        Dim dvFiltered As DataView = Nothing
        Dim strsortexpression As String

        ' Sorting does nothing while chkJointInvoice is checked.
        If chkJointInvoice.Checked Then
            Exit Sub
        End If
        Try
            ' Clicking the same column again flips the stored order. A new column always starts
            ' ascending, and the stored order is set to ascending with it.
            If Session("BRLastSortField") = e.SortExpression.ToString Then
                If Session("BRLastSortOrder") = "ASC" Then
                    strsortexpression = e.SortExpression.ToString & " DESC"
                    Session("BRLastSortOrder") = "DESC"
                Else
                    strsortexpression = e.SortExpression.ToString & " ASC"
                    Session("BRLastSortOrder") = "ASC"
                End If
            Else
                strsortexpression = e.SortExpression.ToString & " ASC"
                Session("BRLastSortOrder") = "ASC"
            End If

            ' A DataView over Session("dtBR") sorts the rows without changing the stored table.
            ' For example, clicking "Amount" twice gives "Amount ASC" and then "Amount DESC", and
            ' clicking "Client" next gives "Client ASC".
            dvFiltered = New DataView(Session("dtBR"))

            dvFiltered.Sort = strsortexpression

            gridBR.DataSource = dvFiltered
            gridBR.DataBind()
            ' The field is stored only after a successful bind. If binding throws, the next click
            ' on that column is treated as a new column.
            Session("BRLastSortField") = e.SortExpression.ToString
            ' Controls are refilled from the selected position, which after sorting may refer to a
            ' different row.
            fp_FloodControls(gridBR.SelectedIndex)

        Catch ex As Exception

        Finally
            dvFiltered.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' CalledFrom is set before gp_OpenReport is called with the "BR" report key. lnkPrint_Click
    ''' does the same.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        Session("CalledFrom") = "Billing\BReview.aspx"
        gp_OpenReport("BR", Session, Page, True, False)
    End Sub
    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        Session("CalledFrom") = "Billing\BReview.aspx"
        gp_OpenReport("BR", Session, Page, True, False)
    End Sub
    ''' <summary>
    ''' Does the same checks and regeneration as cmdRefresh_Click, including resetting
    ''' JI_ModifiedBill and disabling the to-side controls in joint mode.
    ''' </summary>
    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        ReDim JI_ModifiedBill(100, 9)
        If chkJointInvoice.Checked <> True Then
            If (cmbFrom.SelectedIndex < 0 Or cmbTo.SelectedIndex < 0) And (txtFrom.Text = "" Or txtTo.Text = "") Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> alert('You must enter FROM & TO before generating bills.'); </script>")
                Return
            End If
        Else
            If txtFrom.Text <> "" Then
                txtTo.Enabled = False
                LnkListTO.Enabled = False
                lblTo.Enabled = False
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> alert('Please choose a ClientID.'); </script>")
                Return
            End If
        End If
        Session("BR_ENTRIES_UPDATED") = ""

        fp_GenerateBills()

        'Set this to false
        fp_HideDetails()

        lblInvNum.Text = Session("LastInvNum").ToString()

    End Sub
    ''' <summary>
    ''' Takes the same path as cmdWriteUp_Click, so it has the same selection check.
    ''' </summary>
    Private Sub lnkWriteUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkWriteUp.Click
        fp_NavigateToWUDPage()
    End Sub

End Class
