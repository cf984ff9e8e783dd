' Runs the invoice review page's events. On first load it checks the session and attaches client
' scripts to links, dropdowns and buttons. It then reads settings and user state and retrieves
' invoices into the grid. On later postbacks it rebuilds the hidden multi-select filter lists from
' the form before any button handler runs. Paging, sorting and row-count changes rebind from the
' DataTable cached in Session("dtIR") rather than querying again, and each of them then calls
' fp_FillInvNoGridColumn and fp_ApplyColorCode. Paired buttons and links share one routine, and
' sort state lives in the IR_LastSortField and IR_LastSortOrder session keys.
Imports System.Data.OleDb
Imports Crystaldecisions.crystalreports.engine
Imports Crystaldecisions.shared
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource

Partial Public Class InvReview
    Inherits System.Web.UI.Page
#Region " Code Cust Generated Code "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The stored Session("ID") must equal the current SessionID. If it does not, the expiry
        ' message is written and Response.End stops the request, so none of the setup below runs
        ' for that request.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        gp_AddGlobalClientVar(Page)
        ' Everything in this branch runs only on the first GET. Postbacks skip it and only refresh
        ' the filter lists, so anything added here must survive through view state or be re-added
        ' in the Else part or after the If.
        If Not (Page.IsPostBack) Then
            ' Security is read first, before fp_ImplementSecurity further down runs. Labels,
            ' ReturnURL and the draft flag are set before any retrieval happens.
            fp_GetIRSecurity(Session("gs_UserID").ToString)
            lblCompany.Text = Session("gs_CoName")
            Session("ReturnURL") = "Billing\InvReview.aspx"
            ' False means posted invoices. chkDraftInv_CheckedChanged later overwrites this flag
            ' with the checkbox state.
            Session("IsDraft") = False 'default to show posted invoices
            'Show/Hide DateChange
            lnkFromToday.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','today')")
            lnkFromNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','next')")
            lnkFromPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','previous')")
            lnkToToday.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','today')")
            lnkToNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','next')")
            lnkToPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','previous')")
            lnkLFToday.Attributes.Add("href", "javascript:ChangeDate2('ddLFDay','ddLFMonth','ddLFYear','today')")
            lnkLFNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddLFDay','ddLFMonth','ddLFYear','next')")
            lnkLFPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddLFDay','ddLFMonth','ddLFYear','previous')")

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/invoice_review.htm',false)")

            ' Changing any one of the day, month or year dropdowns revalidates its whole triple on
            ' the client, so the triple IDs must match the ones used by the date links above.
            ddFromDay.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
            ddFromMonth.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
            ddFromYear.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")

            ddToDay.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
            ddToMonth.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
            ddToYear.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")

            ddLFDay.Attributes.Add("onchange", "javascript:validateDates2('ddLFDay','ddLFMonth','ddLFYear')")
            ddLFMonth.Attributes.Add("onchange", "javascript:validateDates2('ddLFDay','ddLFMonth','ddLFYear')")
            ddLFYear.Attributes.Add("onchange", "javascript:validateDates2('ddLFDay','ddLFMonth','ddLFYear')")

            ' Each image button swaps to its glow image on hover and back on mouse-out. The paths
            ' are relative to this page's folder.
            cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')") 'onmouse hover script
            cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')") 'onmouse hover script

            cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')") 'onmouse hover script
            cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')") 'onmouse hover script

            cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')") 'onmouse hover script
            cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')") 'onmouse hover script

            cmdReverse.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/ReverseGlow.gif')") 'onmouse hover script
            cmdReverse.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Reverse.gif')") 'onmouse hover script

            cmdMarkPrinted.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/PostGlow.gif')") 'onmouse hover script
            cmdMarkPrinted.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Post.gif')") 'onmouse hover script

            cmdUpdateInvNo.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/UpdateInvoiceGlow.gif')") 'onmouse hover script
            cmdUpdateInvNo.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/UpdateInvoice.gif')") 'onmouse hover script

            cmdMemo.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/MemoGlow.gif')") 'onmouse hover script
            cmdMemo.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Memo.gif')") 'onmouse hover script

            lstproj.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            lstproj.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

            lstemp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            lstemp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

            lstclient.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            lstclient.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

            ' When the FRMINVREV_VOIDINVOICES setting is on (its default is "0"), only the wording
            ' changes to Void. Both reverse controls still call fp_ReverseInvoice.
            If gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "FRMINVREV_VOIDINVOICES", "0", False, "") Then
                lnkReverse.Text = "Void"
                lnkReverse.ToolTip = "Void Selected Invoice"
                cmdReverse.ToolTip = "Void Selected Invoice"
            End If

            ' An empty last field means the first header click on any column sorts ascending (see
            ' gridIR_SortCommand). The stored "DESC" only matters once a field has been recorded.
            Session("IR_LastSortField") = ""
            Session("IR_LastSortOrder") = "DESC"

            ' The order is important. Grid table, settings, last user info and the draft toggle
            ' come first. Then the page size is taken from ddRows, so the first bind in
            ' fp_RetrieveInvoices pages correctly. The invoice-number column and colour coding
            ' follow, as they do after every bind in this file.
            fp_SetControlSizes()
            fp_CreateGridTable()
            fp_GetOtherSettings()
            fp_GetLastUserInfo()
            fp_ToggleDraftInv()
            ' The conversion needs ddRows values to be integer text. For example, "25" gives 25
            ' rows per page.
            gridIR.PageSize = CType(ddRows.SelectedValue, Integer)
            fp_ImplementSecurity()
            fp_RetrieveInvoices(False)
            fp_ImplementCustomLabels()
            fp_FillInvNoGridColumn()

            fp_ApplyColorCode()


            ' Typing in each filter textbox calls the client-side GetItems with the ID of its
            ' hidden list. lstMatch, lbPM, lbClient and lbInvNo are the lists that
            ' fp_keepListsAlive rebuilds on postback.
            txtProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch')")
            txtPM.Attributes.Add("onkeyup", "javascript:GetItems(this,'lbPM')")
            txtClient.Attributes.Add("onkeyup", "javascript:GetItems(this,'lbClient')")
            txtInvNo.Attributes.Add("onkeyup", "javascript:GetItems(this,'lbInvNo')")

            ' Integers are assigned to SelectedValue and become strings. For example, March gives
            ' "3", so the LF dropdown values must be unpadded numbers or the assignment throws.
            ddLFMonth.SelectedValue = Today.Month
            ddLFDay.SelectedValue = Today.Day
            ddLFYear.SelectedValue = Today.Year

            ' The lists are hidden with CSS visibility rather than Visible=False. They still
            ' render and post their selected values, and fp_keepListsAlive reads those values from
            ' Request.Form.
            lbPM.Style("visibility") = "hidden"
            lbCG.Style("visibility") = "hidden"
            lbPG.Style("visibility") = "hidden"
            lbInvNo.Style("visibility") = "hidden"
            lstMatch.Style("visibility") = "hidden"
            lbClient.Style("visibility") = "hidden"

            ' Columns 11 to 16 are hidden by position, so adding or removing grid columns before
            ' index 11 changes which columns these lines hide.
            gridIR.Columns(11).Visible = False
            gridIR.Columns(12).Visible = False
            gridIR.Columns(13).Visible = False
            gridIR.Columns(14).Visible = False
            gridIR.Columns(15).Visible = False
            gridIR.Columns(16).Visible = False

            gp_SetDDmonthDDdayLocation(ddFromMonth, ddFromDay)
            gp_SetDDmonthDDdayLocation(ddToMonth, ddToDay)
            gp_SetDDmonthDDdayLocation(ddLFMonth, ddLFDay)

        Else
            ' On postback, four filter lists are rebuilt from the typed text or the posted
            ' selections. Page_Load does not request the lbPG or lbCG cases.
            fp_keepListsAlive("lstMatch")
            fp_keepListsAlive("lbPM")
            fp_keepListsAlive("lbClient")
            fp_keepListsAlive("lbInvNo")

        End If
        ' These popup links are rebuilt on every request, not just the first, because the query
        ' string carries the current chkFilters state as "True" or "False". The project and client
        ' links also carry Session("giIR_SkipEmployeeControl").
        lstemp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&CRul=True&reqtextbxName=txtPM&flts=" & chkFilters.Checked & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        lstproj.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&CRul=True&reqtextbxName=txtProj&flts=" & chkFilters.Checked & "&SkipEmployeeControl=" & Session.Item("giIR_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        lstclient.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&CRul=True&reqtextbxName=txtClient&flts=" & chkFilters.Checked & "&SkipEmployeeControl=" & Session.Item("giIR_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")

        'Setting the visibility of grid columns
        gp_SetColumnChooserSettings(gridIR, Session, "IR")

    End Sub



    ''' <summary>
    ''' Repopulates one hidden list by name and selects every item in it. For project, PM and
    ''' client, the typed text is used when its checkbox is ticked, the text is non-empty and it
    ''' lacks "Items Selected". Otherwise the comma-joined posted selection in Request.Form is used.
    ''' If nothing was posted, the list keeps its current items.
    ''' </summary>
    Private Sub fp_keepListsAlive(ByVal lstName As String)

        Select Case lstName
            Case "lstMatch"

                If chkProj.Checked = True And txtProj.Text.Trim <> "" And InStr(txtProj.Text.Trim, "Items Selected") < 1 Then
                    ' ";." is appended once to the whole text before splitting, so only pieces
                    ' that contain ";." are kept. For example, "A;.,B" becomes "A;." and "B;.", so
                    ' both are kept. "A,B" becomes "A" and "B;.", so only "B;." is added.
                    getProjectIds = Split(txtProj.Text.Trim & ";.", ",")
                    lstMatch.Items.Clear()
                    If getProjectIds.Length > 0 Then
                        For iItm As Integer = 0 To getProjectIds.Length - 1
                            ' Only entries carrying the ";." marker go into the list. The loop
                            ' that follows selects all of them, so the next postback posts them
                            ' again.
                            If InStr(getProjectIds(iItm), ";.") > 0 Then
                                lstMatch.Items.Add(getProjectIds(iItm))
                            End If
                        Next iItm
                        For iItm As Integer = 0 To lstMatch.Items.Count - 1
                            lstMatch.Items(iItm).Selected = True
                        Next iItm
                    End If
                Else
                    If Not Request.Form(lstName) Is Nothing Then
                        ' A multi-select list posts its selected values joined by commas, so
                        ' splitting on "," gives one value per selected item. The same ";." filter
                        ' applies here.
                        getProjectIds = Split(Request.Form(lstName), ",")
                        lstMatch.Items.Clear()
                        If getProjectIds.Length > 0 Then
                            For iItm As Integer = 0 To getProjectIds.Length - 1
                                If InStr(getProjectIds(iItm), ";.") > 0 Then
                                    lstMatch.Items.Add(getProjectIds(iItm))
                                End If
                            Next iItm
                            For iItm As Integer = 0 To lstMatch.Items.Count - 1
                                lstMatch.Items(iItm).Selected = True
                            Next iItm
                        End If
                    End If
                End If
            Case "lbPM"
                If chkPM.Checked = True And txtPM.Text.Trim <> "" And InStr(txtPM.Text.Trim, "Items Selected") < 1 Then
                    getEmplyeeIds = Split(txtPM.Text.Trim & ";.", ",")
                    lbPM.Items.Clear()
                    If getEmplyeeIds.Length > 0 Then
                        For iItm As Integer = 0 To getEmplyeeIds.Length - 1
                            If InStr(getEmplyeeIds(iItm), ";.") > 0 Then
                                lbPM.Items.Add(getEmplyeeIds(iItm))
                            End If
                        Next iItm
                        For iItm As Integer = 0 To lbPM.Items.Count - 1
                            lbPM.Items(iItm).Selected = True
                        Next iItm
                    End If
                Else
                    If Not Request.Form(lstName) Is Nothing Then
                        getEmplyeeIds = Split(Request.Form(lstName), ",")
                        lbPM.Items.Clear()
                        If getEmplyeeIds.Length > 0 Then
                            For iItm As Integer = 0 To getEmplyeeIds.Length - 1
                                If InStr(getEmplyeeIds(iItm), ";.") > 0 Then
                                    lbPM.Items.Add(getEmplyeeIds(iItm))
                                End If
                            Next iItm
                            For iItm As Integer = 0 To lbPM.Items.Count - 1
                                lbPM.Items(iItm).Selected = True
                            Next iItm
                        End If
                    End If

                End If
            Case "lbClient"
                If chkClient.Checked = True And txtClient.Text.Trim <> "" And InStr(txtClient.Text.Trim, "Items Selected") < 1 Then
                    getClientIds = Split(txtClient.Text.Trim & ";.", ",")
                    lbClient.Items.Clear()
                    If getClientIds.Length > 0 Then
                        For iItm As Integer = 0 To getClientIds.Length - 1
                            If InStr(getClientIds(iItm), ";.") > 0 Then
                                lbClient.Items.Add(getClientIds(iItm))
                            End If
                        Next iItm
                        For iItm As Integer = 0 To lbClient.Items.Count - 1
                            lbClient.Items(iItm).Selected = True
                        Next iItm
                    End If
                Else
                    If Not Request.Form(lstName) Is Nothing Then
                        getClientIds = Split(Request.Form(lstName), ",")
                        lbClient.Items.Clear()
                        If getClientIds.Length > 0 Then
                            For iItm As Integer = 0 To getClientIds.Length - 1
                                If InStr(getClientIds(iItm), ";.") > 0 Then
                                    lbClient.Items.Add(getClientIds(iItm))
                                End If
                            Next iItm
                            For iItm As Integer = 0 To lbClient.Items.Count - 1
                                lbClient.Items(iItm).Selected = True
                            Next iItm
                        End If
                    End If
                End If
            ' Unlike the other lists, invoice numbers are not filtered on ";.". Every posted value
            ' is added back and selected.
            Case "lbInvNo"
                If Not Request.Form(lstName) Is Nothing Then
                    getInvNums = Split(Request.Form(lstName), ",")
                    lbInvNo.Items.Clear()
                    If getInvNums.Length > 0 Then
                        For iItm As Integer = 0 To getInvNums.Length - 1
                            lbInvNo.Items.Add(getInvNums(iItm))
                        Next iItm
                        For iItm As Integer = 0 To lbInvNo.Items.Count - 1
                            lbInvNo.Items(iItm).Selected = True
                        Next iItm
                    End If
                End If
            ' The PG and CG lists are rebuilt only from posted form values. There is no typed-text
            ' branch for them.
            Case "lbPG"
                If Not Request.Form(lstName) Is Nothing Then
                    getPGIds = Split(Request.Form(lstName), ",")
                    lbPG.Items.Clear()
                    If getPGIds.Length > 0 Then
                        For iItm As Integer = 0 To getPGIds.Length - 1
                            If InStr(getPGIds(iItm), ";.") > 0 Then
                                lbPG.Items.Add(getPGIds(iItm))
                            End If
                        Next iItm
                        For iItm As Integer = 0 To lbPG.Items.Count - 1
                            lbPG.Items(iItm).Selected = True
                        Next iItm
                    End If
                End If
            Case "lbCG"
                If Not Request.Form(lstName) Is Nothing Then
                    getCGIds = Split(Request.Form(lstName), ",")
                    lbCG.Items.Clear()
                    If getCGIds.Length > 0 Then
                        For iItm As Integer = 0 To getCGIds.Length - 1
                            If InStr(getCGIds(iItm), ";.") > 0 Then
                                lbCG.Items.Add(getCGIds(iItm))
                            End If
                        Next iItm
                        For iItm As Integer = 0 To lbCG.Items.Count - 1
                            lbCG.Items(iItm).Selected = True
                        Next iItm
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The close button and the close link share fp_NavigateToHome.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    ''' <summary>
    ''' Refresh queries the data again through fp_RetrieveInvoices, unlike paging and sorting, which
    ''' reuse Session("dtIR").
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        fp_RetrieveInvoices(False)
    End Sub

    ''' <summary>
    ''' The page index is reset to 0 because the old index can exceed the new page count. For
    ''' example, 45 rows on page index 4 at 10 per page leaves only one page at 50 per page, and the
    ''' DataGrid rejects an out-of-range CurrentPageIndex.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        gridIR.CurrentPageIndex = 0
        gridIR.PageSize = CType(ddRows.SelectedValue, Integer)
        gridIR.SelectedIndex = -1
        ' The cached DataTable is bound in its stored order, not through the DataView built by the
        ' last sort, and the selection is cleared first.
        BindGrid(gridIR, CType(Session("dtIR"), DataTable))
        fp_FillInvNoGridColumn()

        fp_ApplyColorCode()
    End Sub

    Private Sub gridIR_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridIR.PageIndexChanged
        ' With On Error Resume Next, a failure in any step is skipped and the following steps
        ' still run.
        On Error Resume Next
        gridIR.CurrentPageIndex = e.NewPageIndex
        gridIR.SelectedIndex = -1
        BindGrid(gridIR, CType(Session("dtIR"), DataTable))

        fp_FillInvNoGridColumn()
        gridIR.SelectedIndex = -1
        fp_ApplyColorCode()
    End Sub



    ''' <summary>
    ''' Wires client-side checks into each data or edit row's txtInvoiceNo template textbox. Header,
    ''' footer and pager rows are skipped, as are rows without that control. The textbox's ClientID
    ''' is passed because the rendered ID carries the grid's naming-container prefix.
    ''' </summary>
    Private Sub gridIR_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridIR.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item, _
                 ListItemType.AlternatingItem, _
                 ListItemType.EditItem

                If Not e.Item.FindControl("txtInvoiceNo") Is Nothing Then
                    CType(e.Item.FindControl("txtInvoiceNo"), System.Web.UI.WebControls.TextBox).Attributes.Add("onchange", "javascript: txtIsValidInvNo('" & CType(e.Item.FindControl("txtInvoiceNo"), System.Web.UI.WebControls.TextBox).ClientID & "');")
                    CType(e.Item.FindControl("txtInvoiceNo"), System.Web.UI.WebControls.TextBox).Attributes.Add("onfocus", "javascript: txtBoxFocused('" & CType(e.Item.FindControl("txtInvoiceNo"), System.Web.UI.WebControls.TextBox).ClientID & "');")
                    ' The fixed 72px width is applied per row because the textbox sits inside a
                    ' template.
                    CType(e.Item.FindControl("txtInvoiceNo"), System.Web.UI.WebControls.TextBox).Style.Add("width", "72px")
                End If
        End Select

    End Sub

    ''' <summary>
    ''' The image button and lnkReverse share fp_ReverseInvoice, whether they are labelled Reverse
    ''' or Void.
    ''' </summary>
    Private Sub cmdReverse_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReverse.Click
        fp_ReverseInvoice()
    End Sub

    Private Sub lnkReverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkReverse.Click
        fp_ReverseInvoice()
    End Sub

    ''' <summary>
    ''' The same routine serves posting and, in draft mode, processing. Only the labels change in
    ''' chkDraftInv_CheckedChanged.
    ''' </summary>
    Private Sub cmdMarkPrinted_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdMarkPrinted.Click
        fp_MarkPrinted()
    End Sub

    ''' <summary>
    ''' Selecting a grid row hands off to fp_FloodSessionVariables.
    ''' </summary>
    Private Sub gridIR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridIR.SelectedIndexChanged
        fp_FloodSessionVariables()
    End Sub

    ''' <summary>
    ''' Switches between draft and posted invoices. It clears the invoice-number filter and stores
    ''' the mode in Session("IsDraft"). On Error Resume Next lets the remaining steps run if one
    ''' step fails.
    ''' </summary>
    Private Sub chkDraftInv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDraftInv.CheckedChanged
        On Error Resume Next
        txtInvNo.Text = ""
        chkInv.Checked = False
        Session("IsDraft") = chkDraftInv.Checked
        ' In draft mode, the printed, unprinted, ISC and ISO filters are unchecked and disabled
        ' before retrieval, so they cannot narrow the draft query. Invoice combos are filled
        ' before retrieval in draft mode, and after it in posted mode.
        If chkDraftInv.Checked Then
            chkPrinted.Checked = False
            chkPrinted.Enabled = False
            chkUnprinted.Checked = False
            chkUnprinted.Enabled = False
            chkISC.Checked = False
            chkISC.Enabled = False
            chkISO.Checked = False
            chkISO.Enabled = False
            ' The post controls are relabelled to "Process Inv" here and back to "Post" in the
            ' Else branch. Both labels still run fp_MarkPrinted.
            cmdMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
            lnkMarkPrinted.Text = "Process Inv"
            lnkMarkPrinted.ToolTip = "Click to Process Selected Draft Invoice(s)"
            fp_FillInvoiceCombos(True)
            fp_RetrieveInvoices(False)
        Else
            chkPrinted.Enabled = True
            chkUnprinted.Enabled = True
            chkISC.Enabled = True
            chkISO.Enabled = True
            fp_RetrieveInvoices(False)
            cmdMarkPrinted.ToolTip = "Post Selected Invoices"
            lnkMarkPrinted.Text = "Post"
            lnkMarkPrinted.ToolTip = "Post Selected Invoices"
            fp_FillInvoiceCombos(False)
        End If
        fp_ApplyColorCode()
    End Sub


    ''' <summary>
    ''' The button and the link both update invoice numbers through fp_UpdateInvNo.
    ''' </summary>
    Private Sub cmdUpdateInvNo_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdateInvNo.Click
        fp_UpdateInvNo()
    End Sub

    Private Sub lnkUpdateInvNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdateInvNo.Click
        fp_UpdateInvNo()
    End Sub

    Private Sub lnkMarkPrinted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkMarkPrinted.Click
        fp_MarkPrinted()
    End Sub

    ''' <summary>
    ''' Toggles direction when the same column is clicked again and starts ascending on a new
    ''' column. For example, clicking Amount gives "Amount ASC", clicking it again gives "Amount
    ''' DESC", and clicking Date then gives "Date ASC".
    ''' </summary>
    Private Sub gridIR_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridIR.SortCommand
        Dim sSortString As String = String.Empty
        Dim dv As DataView = Nothing
        Try
            If Session("IR_LastSortField") = e.SortExpression.ToString() Then
                If Session("IR_LastSortOrder") = "ASC" Then
                    sSortString = e.SortExpression.ToString() & " DESC"
                    Session("IR_LastSortOrder") = "DESC"
                Else
                    sSortString = e.SortExpression.ToString() & " ASC"
                    Session("IR_LastSortOrder") = "ASC"
                End If
            Else
                sSortString = e.SortExpression.ToString() & " ASC"
                Session("IR_LastSortOrder") = "ASC"
            End If

            ' The sorted DataView feeds only this bind. Session("dtIR") keeps its order, so later
            ' paging or row-count changes rebind unsorted rows.
            dv = New DataView(CType(Session("dtIR"), DataTable))
            dv.Sort = sSortString

            gridIR.SelectedIndex = -1
            gridIR.DataSource = dv
            gridIR.DataBind()

            ' The field is recorded only after the bind succeeds. If the bind throws, the next
            ' click on the same column is treated as a new column. The exception is caught and not
            ' reported.
            Session("IR_LastSortField") = e.SortExpression.ToString()
            fp_FillInvNoGridColumn()

            fp_ApplyColorCode()

        Catch exp As Exception

        Finally
            dv.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each filter link sets ReturnURL and saves display settings before leaving. Response.Redirect
    ''' ends this request, so nothing after it would run.
    ''' </summary>
    Private Sub lnkProjFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkProjFilter.Click
        Session("ReturnURL") = "Billing/InvReview.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageProjectBI.aspx")
    End Sub

    Private Sub lnkClientFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClientFilters.Click
        Session("ReturnURL") = "Billing/InvReview.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageClient.aspx")
    End Sub


    Private Sub lnkPMFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPMFilters.Click
        Session("ReturnURL") = "Billing/InvReview.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageEmployee.aspx")
    End Sub

    ''' <summary>
    ''' Toggling the filter checkbox refills the dropdown combos. Its new state also reaches the
    ''' list popups through the onclick query strings rebuilt in Page_Load.
    ''' </summary>
    Private Sub chkFilters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        fp_FloodDropDownCombos()
    End Sub

    ''' <summary>
    ''' The print button and link both set CalledFrom to this page before calling gp_OpenReport with
    ''' the "IR" key.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        Session("CalledFrom") = "Billing\InvReview.aspx"
        gp_OpenReport("IR", Session, Page, True, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        Session("CalledFrom") = "Billing\InvReview.aspx"
        gp_OpenReport("IR", Session, Page, True, False)
    End Sub

    ''' <summary>
    ''' The link refreshes through fp_RetrieveInvoices, the same path as cmdRefresh.
    ''' </summary>
    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        fp_RetrieveInvoices(False)
    End Sub


#End Region

End Class
