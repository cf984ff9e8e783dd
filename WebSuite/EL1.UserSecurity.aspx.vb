' Sets up the browser side of the expense log page, loads the user's expense log permissions into
' session flags, and resets the edit toolbar when editing is cancelled. fp_ControlAttributes
' attaches client-side JavaScript handlers to text boxes, buttons, links and date dropdowns, so
' that rollover images, autocomplete lists, amount recalculation, date checks and printing run in
' the browser. fp_GetExpenseLogUserSecurity first sets permissive defaults in Session, then reads
' a delimited settings string into a byte array and turns off each permission whose byte is 0, but
' only when Session("gb_SecurityOn") is True. Other code reads those session flags. The two cancel
' handlers put the toolbar back into its not-editing state, and the grid's header checkbox is
' wired to a client-side select-all function.
Imports System.Data.OleDb
Imports System.Math
Imports System.String
Imports System.Web.UI.WebControls
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.UI.ICallbackEventHandler

    Private Sub fp_ControlAttributes()
        ' Each autocomplete text box runs GetItems on every key release against cmbViewBy, and the
        ' browser's own autocomplete is turned off so it does not cover the page's lstMatch list.
        txtExpense.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtExpense.Attributes.Add("autocomplete", "off")
        ' Only txtExpense also calls CallServer on blur, which sends the typed value through the
        ' page's ICallbackEventHandler callback. The two employee or project boxes only hide the
        ' list.
        txtExpense.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtExpense');CallServer(this.value,'');")

        txtEmpProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj.Attributes.Add("autocomplete", "off")
        txtEmpProj.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj')")

        txtEmpProj2.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj2.Attributes.Add("autocomplete", "off")
        txtEmpProj2.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj2')")
        ' Each image button gets a matching pair of handlers, a glow image on mouseover and the
        ' plain image on mouseout. A new button needs both, or it keeps the glow image after the
        ' pointer leaves.
        lnkTE.Attributes.Add("onclick", "javascript:OpenPage('TC1_AJAX.aspx','TC1_AJAX')")
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")

        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/new.gif')")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/update.gif')")

        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/delete.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")

        chkPaid.Attributes.Add("onclick", "javascript:isPaid()")
        chkReimb.Attributes.Add("onclick", "javascript:isReimb()")
        cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
        cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")
        lstcmbEmp1.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstcmbEmp1.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        lstcmbEmp2.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstcmbEmp2.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        lstExpense.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstExpense.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        lnkFind.Attributes.Add("href", "javascript:FindScreen()")
        ' Units and cost are checked for overflow before calcAmount runs, so the amount is
        ' recalculated from values that passed the check.
        txtUnits.Attributes.Add("onblur", "javascript:CheckOverFlow(this);javascript:calcAmount();")
        txtCost.Attributes.Add("onblur", "javascript:CheckOverFlow(this);javascript:calcAmount();")

        txtMU.Attributes.Add("onblur", "javascript:calcAmount('txtMU');")
        ' txtMU passes its own id to calcAmount, and catchTab handles its key-down events.
        txtMU.Attributes.Add("onkeydown", "javascript:catchTab(event)")


        txtELTax1.Attributes.Add("onblur", "javascript:calcAmount()")
        txtELTax2.Attributes.Add("onblur", "javascript:calcAmount()")
        txtELTax3.Attributes.Add("onblur", "javascript:calcAmount()")

        ' The first date group (ddDay, ddMonth, ddYear) and the second (ddDay2, ddMonth2, ddYear2)
        ' are checked and moved separately. Each handler names all three dropdowns of its own
        ' group, so renaming one dropdown means editing every handler in that group.
        ddDay.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddMonth.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddYear.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")

        ddDay2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddMonth2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddYear2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")

        lnkToday.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','today')")
        lnkNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','next')")
        lnkPreviousDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','previous')")
        lnkToday2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','today')")
        lnkNextDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','next')")
        lnkPreviousDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','previous')")

        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/time_and_expense/expense_log.htm','false')")
        ' The print handlers return PrintELReport's result, so when that function returns false
        ' the click's default action is cancelled. cmdPrint's onclick is set here, apart from its
        ' rollover handlers.
        lnkPrint.Attributes.Add("onclick", "javascript:return PrintELReport()")
        cmdPrint.Attributes.Add("onclick", "javascript:return PrintELReport()")
        lnkPrintEL.Attributes.Add("onclick", "javascript:return  PrintELReport()")
        lnkLastTen.Attributes.Add("onclick", "javascript:OpenPage('LastFifty.aspx','Last_Fifty')")
        ' The description is checked on blur against a length of 100.
        txtELDescription.Attributes.Add("onblur", "javascript:checklength(this, '100')")

        ' Hidden1 only changes when it already holds 'true'. In that case it is overwritten with
        ' the result of the confirm dialog, so the server sees whether the user agreed to replace
        ' the current memo with the Standard Memo.
        cmdUpdate.Attributes.Add("onclick", "javascript:if (document.getElementById('Hidden1').value=='true')document.getElementById('Hidden1').value=confirm('The Expense Code you selected has Standard Memo attached to it.\nDo you want to replace the current memo with the Standard Memo?')")

    End Sub
    Private Sub fp_ControlStyleforMAC()
    End Sub
    '********************************************************************************
    '*  Procedure: (fp_GetExpenseLogUserSecurity)
    '*     Inputs:  ByVal UID As String
    '*              
    '*    Outputs: 
    '*    Returns: 
    '*       Calls: mdlGProc.gf_GetSecuritySettings
    '*  Called By: EL1.Page_Load
    '* Parameters: UID is the User ID for EL
    '*    Summary: Gets the Bill Quick Expense Log Security settings by the ID
    '*             password that is given.
    '*
    '********************************************************************************
    Private Function fp_GetExpenseLogUserSecurity(ByVal UID As String) As Boolean
        ' Returns no value explicitly and works only through Session. Every permission is first
        ' set to its default, so a supervisor, or a run with security turned off, keeps those
        ' defaults. giELAllowAdjustDate and giELPostWhenEmpIsMgr default to False, and all other
        ' flags default to True.
        Dim strSetting As String
        Dim X As Short
        Dim Y As Short
        ' Holds 24 entries, indices 0 to 23. Only some indices are mapped to flags below: 8, 11,
        ' 20 and 21 are never read.
        Dim bytSecurity(23) As Byte

        'Default the security so everything is allowed if the security is turned off.
        Session("giAllowToUseEL") = True
        Session("giELAllowUpdate") = True
        Session("giELAllowDelete") = True
        Session("giELReadAllEmpData") = True
        Session("giELAccesTopEval") = True
        Session("giELAllowPrint") = True
        Session("giELAccesBillCol") = True
        Session("giELAllowRemb") = True
        Session("giELAllowMarkPaid") = True
        Session("giELAllowPost") = True
        Session("giELAllowMemo") = True
        Session("gi_ELAllowBilledEdit") = True
        Session("gi_ELAllowPostedEdit") = True
        Session("giELAllowAddNew") = True
        Session("giELAllowAdjustDate") = False
        Session("giELPostWhenEmpIsMgr") = False
        Session("gi_ELAllowDescriptionEdit") = True
        Session("gi_ELAllow_RUD_EmpMNGR") = True
        Session("giEL_SkipEmployeeControl") = True
        ' The user ID is upper-cased first, so "supervisor" in any case skips the settings lookup
        ' and keeps every default.
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            'Supervisor can do everything and is not subject to Security settings.
            Exit Function
        End If
        'Default the security settings to not allowed so, if something went wrong reading the 
        'security settings, they won`t be able to do anything.
        For X = 0 To bytSecurity.Length - 1
            ' Each entry starts at 1, which means allowed. Any position the settings string does
            ' not fill stays allowed.
            bytSecurity(X) = CByte("1")
        Next X
        'Get the Security setting for the user.
        strSetting = gf_GetSecuritySettings(10, UID, Session("cnGlobal"), True)

        ' A single Replace does not handle runs of delimiters. "|||" becomes "|1||" after one pass
        ' and "|1|1|" after two, so each empty entry between delimiters is filled with 1. Three
        ' passes fill a run of up to three empty entries in a row.
        strSetting = strSetting.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        'Parse the returned string into the security byte array.
        For X = 0 To Len(Strings.Trim(strSetting)) - 1 Step 2 'Every other character because a delimitter is being placed between each entry.

            ' Y counts entries while X steps over characters. For "1|0|1|1", X is 0, 2, 4 and 6,
            ' and bytSecurity(0) to (3) become 1, 0, 1, 1. Only the first character of each entry
            ' is read.
            Try
                bytSecurity(Y) = CByte("1")
            Catch EX As Exception
            End Try
            Try
                ' A character that is not a digit makes CByte throw, and the entry keeps the 1 set
                ' just above. An entry past index 23 throws inside both Try blocks, so it is
                ' ignored.
                bytSecurity(Y) = CByte(strSetting.Substring(X, 1))
            Catch exSV As Exception
                'WARNING: VB is "implicitly" typing the exception to be a Variant???!!!.
                ' Advise changing the Catch statement to be typed specifically.
            End Try
            Y = Y + 1
        Next X
        ' The parsed bytes are only applied when security is on. Otherwise the defaults set above
        ' stay in place whatever the string held.
        If Session("gb_SecurityOn") = True Then
            'Place the settings into the session vars
            If bytSecurity(0) = 0 Then Session("giAllowToUseEL") = False
            If bytSecurity(1) = 0 Then Session("giELAllowUpdate") = False
            If bytSecurity(2) = 0 Then Session("giELAllowDelete") = False
            If bytSecurity(3) = 0 Then Session("giELAllowAddNew") = False
            If bytSecurity(4) = 0 Then Session("giELReadAllEmpData") = False
            ' Unlike most flags, which can only be switched off, this flag and giELAllowAdjustDate
            ' are set in both directions, because their defaults are False.
            If bytSecurity(5) = 0 Then Session("giELPostWhenEmpIsMgr") = False Else Session("giELPostWhenEmpIsMgr") = True
            If bytSecurity(6) = 0 Then Session("giELAllowPost") = False
            If bytSecurity(7) = 0 Then Session("giELAccesBillCol") = False
            '********************************************************************
            'Item 7 will correspond to the Invoice Column in Bill Quick Expense Log
            '********************************************************************
            If bytSecurity(9) = 0 Then Session("giELAllowRemb") = False
            If bytSecurity(10) = 0 Then Session("giELAllowMarkPaid") = False
            If bytSecurity(12) = 0 Then Session("giELAccesTopEval") = False
            If bytSecurity(13) = 0 Then
                Session("giELAllowAdjustDate") = False
            Else
                Session("giELAllowAdjustDate") = True
            End If
            If bytSecurity(14) = 0 Then Session("gi_ELAllowBilledEdit") = False
            If bytSecurity(15) = 0 Then Session("gi_ELAllowPostedEdit") = False
            If bytSecurity(16) = 0 Then Session("giELAllowMemo") = False
            If bytSecurity(17) = 0 Then Session("giELAllowPrint") = False
            If bytSecurity(18) = 0 Then Session("gi_ELAllowDescriptionEdit") = False
            If bytSecurity(19) = 0 Then Session("gi_ELAllow_RUD_EmpMNGR") = False
            ' When gvi_NumOfPaidUsers is below 5, employee control is always skipped. Otherwise
            ' entry 22 decides it: CByte 0 gives False, and any other value gives True.
            If gvi_NumOfPaidUsers < 5 Then
                Session("giEL_SkipEmployeeControl") = True
            Else
                Session("giEL_SkipEmployeeControl") = CBool(bytSecurity(22))
            End If
            '
            'Display a message if the user decided to select and expense report they don`t
            'have the rights to access.
            If Session("giAllowToUseEL") = False Then
                ' Response.End stops the request here, so the rest of the page is not processed
                ' for a user without expense log access.
                Response.Write("<center><font face=Arial><b>You don't have BillQuick Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
        End If

    End Function

    ''******************************************************************************
    ''To add header checkbox that calls the select all check box function
    ''It is added in both HTML and in MVC project
    ''Notes when a change has to be made in both pages
    ''******************************************************************************
    Private Sub gridEL_ItemDataBound(sender As Object, e As DataGridItemEventArgs) Handles gridEL.ItemDataBound
        ' Only the header row is handled. Other item types pass through without changes.
        Select Case e.Item.ItemType
            Case ListItemType.Header
                If e.Item.FindControl("chkSelectHeader") IsNot Nothing Then
                    ' The header checkbox's rendered ClientID is passed to selectAllChk together
                    ' with the row checkbox id chkSelected and the grid id gridEL. Renaming either
                    ' control means changing these strings as well.
                    CType(e.Item.FindControl("chkSelectHeader"), CheckBox).Attributes.Add("onclick", "javascript:selectAllChk('" + CType(e.Item.FindControl("chkSelectHeader"), CheckBox).ClientID + "','chkSelected','gridEL',3)")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Leaves the page in its not-editing state. The edit panel is hidden, Update, Delete, Save and
    ''' Cancel are disabled in both their image-button and link forms, and only New stays enabled.
    ''' </summary>
    Private Sub cmdCancelAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancelAll.Click
        ShowHideEditPanel(False)
        cmdUpdate.Enabled = False
        cmdDelete.Enabled = False
        cmdSave.Enabled = False
        lnkUpdate.Enabled = False
        lnkDelete.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = True
        lnkNew.Enabled = True
        cmdCancelAll.Enabled = False
        lnkCancelAll.Enabled = False
        ' ImgCover is shown again when editing ends.
        ImgCover.Visible = True
    End Sub

    'Do not Exclude the code.
    Private Sub lnkCancelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancelAll.Click
        ' Does the same steps as cmdCancelAll_Click for the link form of Cancel. A change to one
        ' handler must be copied to the other, or the image button and the link will leave the
        ' page in different states.
        ShowHideEditPanel(False)
        cmdUpdate.Enabled = False
        cmdDelete.Enabled = False
        cmdSave.Enabled = False
        lnkUpdate.Enabled = False
        lnkDelete.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = True
        lnkNew.Enabled = True
        cmdCancelAll.Enabled = False
        lnkCancelAll.Enabled = False
        ImgCover.Visible = True
    End Sub

End Class
