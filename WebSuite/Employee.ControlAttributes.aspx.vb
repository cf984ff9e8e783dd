' The page wires browser-side script onto the employee form's controls and fills a paged employee
' list whose rows are restricted by user ID, an active-only checkbox and permission flags held in
' Session. fp_ControlAttributes writes onclick, onblur, onfocus, onkeypress and onkeyup attribute
' strings that call script functions served with the page, and stores input masks for zip, mobile,
' phone and fax in Session. fp_PopulateEmpGrid builds one SELECT, saves it and its ordered form in
' Session, counts its rows for the virtual pager and loads just the requested page through
' gf_GetDataTable and BindGrid. gridEmp_ItemDataBound then runs for each bound item and greys out
' inactive and terminated employees. Both database calls use Session("cnGlobal") directly with
' ExecuteScalar, so that OleDb connection must already be open.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions
Imports LMS
Imports System.Web.Mail
Imports System.Web.UI

Partial Class Employee_Employee
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Only renders attribute text. Every function named in these strings (showGeneralPanel,
    ''' RatesEdited, validateDates2 and the rest) must exist in the page's client script, or the
    ''' handler fails in the browser.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        ' Ending each handler with return false cancels the button's postback, so the four panel
        ' switches happen entirely in the browser.
        btnEmpGeneral.Attributes.Add("onclick", "javascript: showGeneralPanel();return false;")
        btnEmpRate.Attributes.Add("onclick", "javascript: showRateAllowancePanel();return false;")
        btnEmpTax.Attributes.Add("onclick", "javascript: showTaxPanel();return false;")
        btnEmpDetail.Attributes.Add("onclick", "javascript: showDetailPanel();return false;")
        ' The window name 'EmployeeGroup' makes repeated clicks reload the same popup instead of
        ' opening new ones, and focus() brings it to the front. cmdGroup and lnkGroup carry
        ' identical script, so change them together.
        cmdGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('EmployeeGroup.aspx','EmployeeGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('EmployeeGroup.aspx','EmployeeGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")

        'HELP
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/master_information/employee.htm',false);return false;")
        ' This link uses href instead of onclick. The javascript: URL runs in place of navigation,
        ' so no return false is needed here, while cmdHelp above needs it to stop its postback.
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/master_information/employee.htm',false);")
        ' The keypress filter below blocks characters as they are typed. This blur pass also
        ' strips any that arrive by paste.
        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFind.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")

        ''''''''''''''''''''''''''''''
        '   Clone Options            '
        ''''''''''''''''''''''''''''''

        lnkClone.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Employee/EmployeeClone.aspx','EmployeeClone','status=0,top=300,left=250,toolbar=0,height=280,scrollbars=0,resizable=0, width=405');Nwnd.focus();")
        ' Same popup as lnkClone, reused through the 'EmployeeClone' window name. Only the button
        ' version ends with return false, because a button click would otherwise post back.
        cmdClone.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Employee/EmployeeClone.aspx','EmployeeClone','status=0,top=300,left=250,toolbar=0,height=280,scrollbars=0,resizable=0, width=405');Nwnd.focus();return false;")

        ''''''''''''''''''''''''''''''
        '   TextBox Attributes       '
        ''''''''''''''''''''''''''''''
        txtEmpZip.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        ' The mask from gf_chkMask is both kept in Session and applied to the box. The
        ' checkPhoneFax keypress filter is written again only when gf_SetMaskAttributes returns
        ' False.
        Session("Emp_Zip") = gf_chkMask("Employee", "Zip")
        If gf_SetMaskAttributes(txtEmpZip, Session("Emp_Zip")) = False Then
            txtEmpZip.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        ' The social security box gets the keypress filter only. No mask is looked up for it.
        txtEmpSS.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")

        ' Unlike zip and phone, the mobile box has no filter set beforehand, so it gets
        ' checkPhoneFax only when the mask cannot be applied.
        Session("EmpMobile") = gf_chkMask("Employee", "Mobile")
        If Not gf_SetMaskAttributes(txtMobNo, Session("EmpMobile")) Then
            txtMobNo.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If
        ' Phone follows the zip pattern: filter first, then mask lookup, then the filter again if
        ' masking reports False.
        txtEmpPhone.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        Session("EmpPhone") = gf_chkMask("Employee", "Phone")
        If Not gf_SetMaskAttributes(txtEmpPhone, Session("EmpPhone")) Then
            txtEmpPhone.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")

        End If

        ' Fax follows the mobile pattern, with no filter unless masking returns False.
        Session("EmpFax") = gf_chkMask("Employee", "Fax")
        If Not gf_SetMaskAttributes(txtEmpFax, Session("EmpFax")) Then
            txtEmpFax.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")

        End If

        ' validateEmail gets true on double-click and false on blur. What the flag changes lives
        ' in the client script.
        txtEmpEmail.Attributes.Add("ondblclick", "javascript:validateEmail(this,true)")
        txtEmpEmail.Attributes.Add("onblur", "javascript:validateEmail(this,false)")

        ' The keypress handler's return value decides whether the key is accepted, so
        ' OpenDefaultEmailClient both reacts to keys and filters them.
        txtEmpEmail.Attributes.Add("onkeypress", "javascript:return OpenDefaultEmailClient(this,event)")
        ' 'hand' is the legacy cursor keyword. onmouseout restores the default cursor.
        txtEmpEmail.Attributes.Add("onmouseover", "this.style.cursor='hand'")
        txtEmpEmail.Attributes.Add("onmouseout", "this.style.cursor='default'")
        ' RatesEdited receives the control ID as a literal string, so it must equal the element id
        ' rendered in the browser. Renaming the control or moving it into a naming container,
        ' which prefixes ClientID, would break the lookup. The same holds for every RatesEdited,
        ' ValidateForNumerical and validateDates2 call below.
        txtEmpExt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpExt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpExt')")
        ' The employee ID is limited to letters and digits as typed. The blur cleanup catches
        ' pasted text.
        txtEmpID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        ' Free-text name and address fields get only the blur cleanup, with no keypress filter.
        txtEmpFName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpLName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpDept.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpTitle.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpStreet.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpstreet2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpCity.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpState.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpCountry.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' Add overwrites the existing key, so this handler runs both RemoveInvalidChrs and the
        ' validateEmail check set above on blur.
        txtEmpEmail.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this);validateEmail(this,false)")
        ' Free-text user fields get the same blur cleanup as the address fields.
        txtEmpOther1.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpOther2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpMemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        ' Federal, state and local allowance and extra fields pair Focused on focus with
        ' RatesEdited on blur, each passing its own ID.
        txtEmpFedAllow.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpFedAllow.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpFedAllow')")


        txtEmpFedExtra.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpFedExtra.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpFedExtra')")

        txtEmpStateAllow.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpStateAllow.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpStateAllow')")

        txtEmpStateExtra.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpStateExtra.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpStateExtra')")

        txtEmpLocalAllow.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpLocalAllow.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpLocalAllow')")

        txtEmpStateDis.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpStateDis.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpStateDis')")

        txtEmpStateUnemp.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpStateUnemp.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpStateUnemp')")

        txtEmpStateWith.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpStateWith.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpStateWith')")

        txtEmpStateMisc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpStateMisc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpStateMisc')")

        ' Tax status and W2 fields are treated as text, so they get only character cleanup and
        ' none of the rate handlers.
        txtEmpFedStatus.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpStateStatus.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpStateDI.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtStateUnemp.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpStateW2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtStateWith.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpLocalStatus.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpLocalW2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        'Hire Date
        ddHireDay.Attributes.Add("onchange", "javascript:validateDates2('ddHireDay','ddHireMonth','ddHireYear')")
        ' All three hire-date dropdowns pass the same three IDs, so changing any part rechecks the
        ' whole day, month and year combination.
        ddHireMonth.Attributes.Add("onchange", "javascript:validateDates2('ddHireDay','ddHireMonth','ddHireYear')")
        ddHireYear.Attributes.Add("onchange", "javascript:validateDates2('ddHireDay','ddHireMonth','ddHireYear')")

        ' The pay rate fields add an onkeyup ValidateForNumerical check as typed, on top of the
        ' focus and blur pair.
        txtEmpBR.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpBR.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpBR')")
        txtEmpBR.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpBR')")

        txtOverHeadMult.Attributes.Add("onfocus", "javascript:Focused(this)")
        ' The overhead multiplier is the one rate field whose blur calls chkOverHeadMult instead
        ' of RatesEdited.
        txtOverHeadMult.Attributes.Add("onblur", "javascript:chkOverHeadMult('txtOverHeadMult')")
        txtOverHeadMult.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtOverHeadMult')")

        txtEmpBROT.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpBROT.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpBROT')")
        txtEmpBROT.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpBROT')")

        txtEmpCR.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpCR.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpCR')")
        txtEmpCR.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpCR')")

        txtEmpCROT.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpCROT.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpCROT')")
        txtEmpCROT.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpCROT')")

        txtEmpPayAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpPayAmt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpPayAmt')")
        txtEmpPayAmt.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpPayAmt')")

        txtEmpPensPerc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpPensPerc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpPensPerc')")
        txtEmpPensPerc.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpPensPerc')")

        txtEmpPensAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpPensAmt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpPensAmt')")
        txtEmpPensAmt.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpPensAmt')")

        txtEmpMedPerc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpMedPerc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpMedPerc')")
        txtEmpMedPerc.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpMedPerc')")

        ' From the medical amount down to the second deduction amount, fields get only the focus
        ' and blur pair, with no per-keystroke numeric check.
        txtEmpMedAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpMedAmt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpMedAmt')")

        txtEmpDentalPerc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDentalPerc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDentalPerc')")

        txtEmpDentalAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDentalAmt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDentalAmt')")

        txtEmpVisionPerc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpVisionPerc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpVisionPerc')")

        txtEmpVisionAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpVisionAmt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpVisionAmt')")

        txtEmpDeferPerc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDeferPerc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDeferPerc')")

        txtEmpDeferAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDeferAmt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDeferAmt')")

        txtEmpCafPerc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpCafPerc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpCafPerc')")

        txtEmpCafAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpCafAmt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpCafAmt')")

        txtEmpDedAmt1Perc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDedAmt1Perc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDedAmt1Perc')")

        txtEmpDedAmt1Amt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDedAmt1Amt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDedAmt1Amt')")

        txtEmpDedAmt2Perc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDedAmt2Perc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDedAmt2Perc')")

        txtEmpDedAmt2Amt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpDedAmt2Amt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpDedAmt2Amt')")

        ' Pay period and banking fields are cleaned as text on blur.
        txtEmpPayPeriod.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpAccNo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpBankRoute.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' The detail-panel phone box gets only the keypress filter. No mask lookup is done for it.
        txtEmpPh.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        ' Leave and hours fields use the Focused and RatesEdited pair, each passing its own ID.
        txtEmpVacc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpVacc.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpVacc')")
        txtCTHrs.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtCTHrs.Attributes.Add("onblur", "javascript:RatesEdited('txtCTHrs')")
        txtEmpHol.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpHol.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpHol')")
        txtEmpSick.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpSick.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpSick')")
        txtEmpOthHour1.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpOthHour1.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpOthHour1')")
        txtEmpOthHour2.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpOthHour2.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpOthHour2')")
        txtEmpPerDay.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpPerDay.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpPerDay')")
        txtEmpPerWeek.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpPerWeek.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpPerWeek')")

        ' Detail-panel free-text fields get only the blur cleanup.
        txtEmpDetFName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpRelation.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpRemindMess.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpOther3.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpOther4.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpOther5.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        '***************************
        'Button Attributes
        '**************************

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        ' Each image button gets a matching mouseover and mouseout pair: the glow image on hover
        ' and the normal image restored on leave. The paths are relative to the page's folder.
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
        ' cmdGroup already has an onclick. These mouse keys are separate attribute names, so they
        ' add to it rather than replace it.
        cmdGroup.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/groupsglow.gif')")
        cmdGroup.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/groups.gif')")
        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")
        cmdClone.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cloneglow.gif')")
        cmdClone.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/clone.gif')")
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")
        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        ' This handler sets the hidden field Hidden3 to 1 and has no return false, so the print
        ' button still posts back and the server can read the flag. It depends on an element whose
        ' id is exactly 'Hidden3'.
        cmdPrint.Attributes.Add("onclick", "javascript: document.getElementById('Hidden3').value=1;")


    End Sub

    ''' <summary>
    ''' PageNumber is a zero-based page index. The same value is used both as the grid's current
    ''' page and as the page gf_GetDataTable fetches.
    ''' </summary>
    Private Sub fp_PopulateEmpGrid(Optional ByVal PageNumber As Integer = 0)
        Dim fs_SQLstring As String
        Dim fn_Rows As Integer
        Dim fs_orderBy As String


        '--get page
        If PageNumber = 0 Then
            gridEmp.CurrentPageIndex = 0
        Else
            gridEmp.CurrentPageIndex = PageNumber
        End If
        ' Page size comes from the ddRows dropdown, whose values must be integers. This conversion
        ' runs before the Try, so a failure here is not caught below.
        gridEmp.PageSize = CInt(ddRows.SelectedValue)

        '--get total rows
        fs_SQLstring = "SELECT COUNT(*) FROM Employee WHERE IsSub <> -1;"
        ' This counts all non-sub employees with no status or permission filter. ExecuteScalar
        ' runs twice, once for the DBNull test and once to read the value.
        Dim fo_DBcmd1 As New OleDb.OleDbCommand(fs_SQLstring, Session("cnGlobal"))
        Try
            If Not IsDBNull(fo_DBcmd1.ExecuteScalar) Then
                fn_Rows = fo_DBcmd1.ExecuteScalar
            Else
                fn_Rows = 1
            End If

            fo_DBcmd1.Dispose()
            fo_DBcmd1 = Nothing

            ' The grid pages on a virtual count. It gets only one page of rows but shows pager
            ' links for this total. It is recounted below once the status and permission filters
            ' are applied.
            gridEmp.VirtualItemCount = fn_Rows
            ' With no employees at all, the grid is hidden and both clone controls are disabled.
            If fn_Rows > 0 Then

                gridEmp.Visible = True

            Else
                gridEmp.Visible = False
                'Start of GP-650
                cmdClone.Enabled = False
                lnkClone.Enabled = False
                'End of GP-650

            End If
            ' UCase makes the SUPERVISOR match case-insensitive. That user sees every non-sub
            ' employee, or only Active ones when chk_Status is checked.
            If UCase(Session("gs_UserID")) = "SUPERVISOR" Then
                If chk_Status.Checked Then
                    fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub <> -1 AND Status = 'Active' "
                Else
                    fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub <> -1  "
                End If

            Else
                ' For every other user a base query is picked from the Active checkbox, then the
                ' permission blocks below may replace it in order. For example, with whomIManage
                ' True, DeleteAll False and chk_Status checked, the final query is the manager
                ' query, which has no Status = 'Active' condition.
                If (Session("AllowToUse_Emp") = True) And (UCase(Session("gs_UserID")) <> "SUPERVISOR") Then
                    fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub <>  -1   "
                    If chk_Status.Checked Then
                        fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub <>  -1 AND Status = 'Active'   "
                    End If
                Else
                    If chk_Status.Checked Then
                        fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub <> -1 AND Status = 'Active' "
                    Else
                        fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub <> -1  "

                    End If

                End If

                If Session("AllowReadUpdate_Emp_whomIManage") = True And Session("AllowReadUpdateDeleteAll_Emp") = False Then
                    ' Doubling single quotes keeps the user ID a single SQL literal; for example,
                    ' O'Neil becomes O''Neil. The row matches when the user is the employee's
                    ' manager or is the employee.
                    fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub <> -1 AND (EmpManager='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "' OR Employee.EmployeeID ='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "')"
                End If

                ' Read-all rights reset the query to every non-sub employee, overriding the
                ' manager query above and the Active filter.
                If Session("AllowReadUpdateDeleteAll_Emp") = True Then
                    fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE  IsSub <> -1  "
                End If

                ' With neither permission, the list is cut to the user's own employee row.
                If Session("AllowReadUpdateDeleteAll_Emp") = False And Session("AllowReadUpdate_Emp_whomIManage") = False Then
                    fs_SQLstring = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpDepartment,Employee.EmpTitle,Employee.Status FROM Employee WHERE Employee.EmployeeID ='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "' AND IsSub <> -1  "
                End If

            End If

            ' The unordered filter query is saved so other code can reuse the same row set.
            Session("fs_EmpSelect") = fs_SQLstring

            ' Wrapping the final query as the derived table EmpList counts exactly the rows the
            ' pager can reach, and this replaces the earlier unfiltered total.
            fo_DBcmd1 = New OleDb.OleDbCommand("SELECT COUNT(*) FROM (" & fs_SQLstring & ") AS EmpList;", Session("cnGlobal"))
            gridEmp.VirtualItemCount = fo_DBcmd1.ExecuteScalar
            fo_DBcmd1.Dispose()
            fo_DBcmd1 = Nothing

            ' A saved sort string is appended directly to the query, so it must start with a space
            ' and ORDER BY. Without one, the most recently updated rows come first.
            If Session("fs_EmpOrderBy") <> "" Then
                fs_orderBy = Session("fs_EmpOrderBy")
            Else
                fs_orderBy = " ORDER BY LastUpdated DESC"
            End If

            'Start of GP-650
            Session("fs_EmpsSQL") = fs_SQLstring & fs_orderBy & ";"
            ' The full ordered statement is kept in Session. gf_GetDataTable receives the page
            ' index, the page size from ddRows and fs_MaxRecords, so only that page's rows are
            ' bound while VirtualItemCount drives the pager links.
            dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_EmpsSQL"), PageNumber, ddRows.SelectedValue, fs_MaxRecords, True)
            BindGrid(gridEmp, dt)
            'End of GP-650

        Catch ex As Exception
            ClientScript.RegisterStartupScript(Me.GetType(), "EmpGridError", "alert('The employee list could not be loaded.');", True)

        Finally
            '--clean up
            fs_SQLstring = Nothing
            fs_orderBy = Nothing
            ' The Catch reports any failure in the count, query or binding to the user in an
            ' alert. The grid then keeps whatever it showed before.
            fn_Rows = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Column 6 is read as the status text, so this depends on the grid's column order. Rows whose
    ''' status is Inactive or Terminated get a matching tooltip and grey text (RGB 128,128,128); all
    ''' other rows keep their default style.
    ''' </summary>
    Protected Sub gridEmp_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridEmp.ItemDataBound

        If e.Item.Cells(6).Text = "Inactive" Then
            e.Item.ToolTip = "Inactive"
            e.Item.ForeColor = System.Drawing.Color.FromArgb(0, 128, 128, 128)
        End If
        If e.Item.Cells(6).Text = "Terminated" Then
            e.Item.ToolTip = "Terminated"
            e.Item.ForeColor = System.Drawing.Color.FromArgb(0, 128, 128, 128)
        End If

    End Sub

End Class
