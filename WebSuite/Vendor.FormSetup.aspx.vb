' Sets up the vendor maintenance page: it loads vendor field captions into session keys and onto
' labels, sets the toolbar buttons' enabled state from session permission flags, and attaches
' browser-side handlers and input masks to the form controls. It also fills a custom-paged grid of
' Employee rows with IsSub = -1, greys out inactive rows, and switches the form into edit mode
' when a row is selected. All the methods share state through Session: the open connection in
' "cnGlobal", the permission flags, the caption keys and the SQL text of the current list.
' Selecting a row loads that vendor through fp_ProcessSessionVariables before its ID and first
' name are copied into session.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Partial Public Class Vendor_Vendor
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Page Functions"

    ''' <summary>
    ''' Builds twelve caption keys in two passes. It first writes fixed defaults, then overwrites
    ''' them from CustomLabel rows for table 'Vendor'. Finally it copies keys 1–5, 10 and 11 onto
    ''' labels; keys 6–9 and 12 are only left in session for other code to read.
    ''' </summary>
    Private Sub fp_GetVendorCustomLabel()
        Dim dtrCustomLabel As OleDbDataReader = Nothing
        ' The defaults are written before the query runs, so a failed query, a missing row or a
        ' NULL caption still leaves a usable caption for every key.
        Session("gs_Vendor_CusLabels_1") = "Custom 1"
        Session("gs_Vendor_CusLabels_2") = "Custom 2"
        Session("gs_Vendor_CusLabels_3") = "Custom 3"
        Session("gs_Vendor_CusLabels_4") = "Custom 4"
        Session("gs_Vendor_CusLabels_5") = "Custom 5"
        Session("gs_Vendor_CusLabels_6") = "Ded Amt 1"
        Session("gs_Vendor_CusLabels_7") = "Ded Amt 2"
        Session("gs_Vendor_CusLabels_8") = "Other Hours 1"
        Session("gs_Vendor_CusLabels_9") = "Other Hours 2"
        Session("gs_Vendor_CusLabels_10") = "State"
        Session("gs_Vendor_CusLabels_11") = "Zip"
        Session("gs_Vendor_CusLabels_12") = "Pension"
        Dim sSQL As String = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType FROM CustomLabel WHERE cTableName = 'Vendor'"
        ' The command runs on the shared session connection without opening it, so that connection
        ' must already be open when this method runs. Any exception is caught by the empty Catch,
        ' which ends the loop and keeps whatever captions were already read.
        Dim dtCmd As New OleDbCommand(sSQL, Session("cnGlobal"))
        Try
            dtrCustomLabel = dtCmd.ExecuteReader()
            Do While dtrCustomLabel.Read()
                ' Matching ignores case because the name is upper-cased. For example, a row with
                ' cFieldName "other3" and caption "Region" sets key 3 to "Region". Names with no
                ' matching Case are skipped, and a NULL cFieldName makes CStr throw, which ends
                ' the loop through the Catch.
                Select Case CStr(dtrCustomLabel("cFieldName")).ToUpper()
                    Case "OTHER1"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_1") = dtrCustomLabel("cFieldCaption")
                    Case "OTHER2"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_2") = dtrCustomLabel("cFieldCaption")
                    Case "OTHER3"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_3") = dtrCustomLabel("cFieldCaption")
                    Case "OTHER4"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_4") = dtrCustomLabel("cFieldCaption")
                    Case "OTHER5"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_5") = dtrCustomLabel("cFieldCaption")
                    Case "DEDUCT1AMT"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_6") = dtrCustomLabel("cFieldCaption")
                    Case "DEDUCT2AMT"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_7") = dtrCustomLabel("cFieldCaption")
                    Case "OTHERHRS1"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_8") = dtrCustomLabel("cFieldCaption")
                    Case "OTHERHRS2"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_9") = dtrCustomLabel("cFieldCaption")
                    ' These two names contain a space and must match the stored cFieldName exactly
                    ' apart from case.
                    Case "STATE LABEL"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_10") = dtrCustomLabel("cFieldCaption")
                    Case "ZIP LABEL"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_11") = dtrCustomLabel("cFieldCaption")
                    Case "PENSIONPERC"
                        If Not IsDBNull(dtrCustomLabel("cFieldCaption")) Then Session("gs_Vendor_CusLabels_12") = dtrCustomLabel("cFieldCaption")

                End Select
            Loop
        Catch exp As Exception
        Finally
            ' The Finally block runs on success and on failure. It closes the reader before
            ' disposing the command, which frees the OleDb connection for the next command, since
            ' the connection stays busy while a reader is open.
            If dtrCustomLabel IsNot Nothing Then dtrCustomLabel.Close()
            dtrCustomLabel = Nothing
            dtCmd.Dispose()
            dtCmd = Nothing
            sSQL = Nothing
        End Try
        ' An unset key compares equal to "" in VB, so the label keeps its markup text. A value
        ' such as "Supplier" produces "Supplier ID".
        If Session("VNDRCustonLabel") <> "" Then
            lblEmpID.Text = Session("VNDRCustonLabel") & " ID"
        End If
        ' A caption stored as an empty string in CustomLabel also fails this test, so the label
        ' keeps its markup text rather than the "Custom 1" default.
        If Session("gs_Vendor_CusLabels_1") <> "" Then
            lblEmpOther1.Text = Session("gs_Vendor_CusLabels_1")
        End If

        If Session("gs_Vendor_CusLabels_2") <> "" Then
            lblEmpOther2.Text = Session("gs_Vendor_CusLabels_2")
        End If

        If Session("gs_Vendor_CusLabels_3") <> "" Then
            lblEmpOther3.Text = Session("gs_Vendor_CusLabels_3")
        End If

        If Session("gs_Vendor_CusLabels_4") <> "" Then
            lblEmpOther4.Text = Session("gs_Vendor_CusLabels_4")
        End If

        If Session("gs_Vendor_CusLabels_5") <> "" Then
            lblEmpOther5.Text = Session("gs_Vendor_CusLabels_5")
        End If
        If Session("gs_Vendor_CusLabels_10") <> "" Then
            lblEmpState.Text = Session("gs_Vendor_CusLabels_10")
        End If
        If Session("gs_Vendor_CusLabels_11") <> "" Then
            lblEmpZip.Text = Session("gs_Vendor_CusLabels_11")
        End If
    End Sub

    ''' <summary>
    ''' Sets the toolbar for the state where no row is selected: delete, save and cancel are off,
    ''' and clone and group follow the session flags. gridEmp_SelectedIndexChanged later turns these
    ''' buttons on for edit mode.
    ''' </summary>
    Private Sub fp_HideShowControls()

        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False

        ' Each session flag is converted implicitly to Boolean when assigned to Enabled. Clone
        ' reads the vendor add-new flag, while group reads the employee group flag.
        cmdClone.Enabled = Session("AllowAddNew_Vendor")
        lnkClone.Enabled = Session("AllowAddNew_Vendor")

        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")

        ' Only a user ID equal to "SUPERVISOR", ignoring case, enables chkWebUser. This method
        ' never disables the checkbox, so otherwise it keeps its existing state.
        If UCase(Session("gs_UserID")) = "SUPERVISOR" Then
            chkWebUser.Enabled = True
        End If

        ' The convert-to-employee link stays off until a grid row is selected.
        lnkCovertToEmp.Enabled = False
    End Sub

    ''' <summary>
    ''' Adds client-side event attributes to the controls. The named script functions must exist in
    ''' the page's browser script. Handlers that end in "return false" stop the postback, so tab
    ''' switching, help and popups happen entirely in the browser.
    ''' </summary>
    Private Sub fp_ControlAttributes()


        btnEmpGeneral.Attributes.Add("onclick", "javascript: showGeneralPanel();return false;")
        btnEmpRate.Attributes.Add("onclick", "javascript: showRateAllowancePanel();return false;")
        btnEmpDetail.Attributes.Add("onclick", "javascript: showDetailPanel();return false;")

        ' The named window 'VendorGroup' is reused if it is already open, and focus() brings it to
        ' the front instead of opening a second copy.
        cmdGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('VendorGroup.aspx','VendorGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('VendorGroup.aspx','VendorGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")

        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/master_information/Vendor.htm',false);return false;")
        ' The help link uses href instead of onclick, so clicking it runs the script as its
        ' navigation target.
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/master_information/Vendor.htm',false);")

        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFind.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")

        lnkClone.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Vendor/VendorClone.aspx','VendorClone','status=0,top=300,left=250,toolbar=0,height=170,scrollbars=0,resizable=0, width=358');Nwnd.focus();return false;")
        cmdClone.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Vendor/VendorClone.aspx','VendorClone','status=0,top=300,left=250,toolbar=0,height=170,scrollbars=0,resizable=0, width=358');Nwnd.focus();return false;")


        ' The mask for each field is looked up and kept in session. When gf_SetMaskAttributes
        ' returns False, the field falls back to the checkPhoneFax key filter instead.
        Session("Ven_Zip") = gf_chkMask("Vendor", "Zip")
        If gf_SetMaskAttributes(txtEmpZip, Session("Ven_Zip")) = False Then
            txtEmpZip.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If


        ' Social Security
        txtEmpSS.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")

        Session("VenMobile") = gf_chkMask("Vendor", "Mobile")
        If gf_SetMaskAttributes(txtMobNo, Session("VenMobile")) = False Then
            txtMobNo.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        txtEmpPhone.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")

        Session("VenPhone") = gf_chkMask("Vendor", "Phone")
        If gf_SetMaskAttributes(txtEmpPhone, Session("VenPhone")) = False Then
            txtEmpPhone.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        Session("VenFax") = gf_chkMask("Vendor", "Fax")
        If gf_SetMaskAttributes(txtEmpFax, Session("VenFax")) = False Then
            txtEmpFax.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        txtEmpEmail.Attributes.Add("ondblclick", "javascript:validateEmail(this,true)")
        txtEmpEmail.Attributes.Add("onblur", "javascript:validateEmail(this,false)")
        txtEmpEmail.Attributes.Add("onkeypress", "javascript:return OpenDefaultEmailClient(this,event)")
        txtEmpEmail.Attributes.Add("onmouseover", "this.style.cursor='hand'")
        txtEmpEmail.Attributes.Add("onmouseout", "this.style.cursor='default'")

        'Contact
        txtEmpExt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpExt.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpExt')")

        'General
        txtEmpID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        txtEmpFName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpLName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCompany.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpTitle.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpStreet.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpstreet2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpCity.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpState.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpCountry.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' This onblur for the email box runs character cleanup first and then the email check
        ' without a prompt.
        txtEmpEmail.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this);validateEmail(this,false)")
        txtEmpOther1.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpOther2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        ' All three date parts pass the same three control IDs, so changing the day, month or year
        ' revalidates the whole hire date.
        ddHireDay.Attributes.Add("onchange", "javascript:validateDates2('ddHireDay','ddHireMonth','ddHireYear')")
        ddHireMonth.Attributes.Add("onchange", "javascript:validateDates2('ddHireDay','ddHireMonth','ddHireYear')")
        ddHireYear.Attributes.Add("onchange", "javascript:validateDates2('ddHireDay','ddHireMonth','ddHireYear')")

        'Charge Rates
        txtEmpBR.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpBR.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpBR')")
        ' Rate boxes are validated on each key release and passed to RatesEdited on blur. The IDs
        ' are passed as literal strings, so the script depends on the rendered element ids
        ' matching these server IDs.
        txtEmpBR.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpBR')")

        txtOverHeadMult.Attributes.Add("onfocus", "javascript:Focused(this)")
        ' The overhead multiplier is checked by chkOverHeadMult on blur instead of going through
        ' RatesEdited like the other rate boxes.
        txtOverHeadMult.Attributes.Add("onblur", "javascript:chkOverHeadMult('txtOverHeadMult')")
        txtOverHeadMult.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtOverHeadMult')")

        txtEmpBROT.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpBROT.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpBROT')")
        txtEmpBROT.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpBROT')")

        'Pay Rates
        txtEmpCR.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpCR.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpCR')")
        txtEmpCR.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpCR')")

        txtEmpCROT.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtEmpCROT.Attributes.Add("onblur", "javascript:RatesEdited('txtEmpCROT')")
        txtEmpCROT.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtEmpCROT')")

        'Details
        txtEmpPh.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")

        txtEmpDetFName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpRelation.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpRemindMess.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        'Custom Property Tab
        txtEmpOther3.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpOther4.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtEmpOther5.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        'Buttons Attributes
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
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
        cmdGroup.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/groupsglow.gif')")
        cmdGroup.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/groups.gif')")
        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")
        cmdClone.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cloneglow.gif')")
        cmdClone.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/clone.gif')")
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")
        ' Print does not return false, so the form still posts back, with the hidden field Hidden3
        ' set to 1.
        cmdPrint.Attributes.Add("onclick", "javascript: document.getElementById('Hidden3').value=1;")
    End Sub

    ''' <summary>
    ''' Fills gridEmp using custom paging. An omitted or zero PageNumber shows the first page; any
    ''' other value is used directly as the zero-based page index. The page size comes from ddRows,
    ''' and the total row count comes from a separate COUNT query.
    ''' </summary>
    Private Sub fp_PopulateEmpGrid(Optional ByVal PageNumber As Integer = 0)
        If PageNumber = 0 Then
            gridEmp.CurrentPageIndex = 0
        Else
            gridEmp.CurrentPageIndex = PageNumber
        End If
        gridEmp.PageSize = ddRows.SelectedValue
        Dim sSQL As String = "SELECT COUNT(*) FROM Employee WHERE IsSub =-1;"
        Dim dtCmd As OleDbCommand = New OleDbCommand(sSQL, Session("cnGlobal"))
        Dim lCount As Integer
        Dim sOrderBy As String
        Try
            ' ExecuteScalar runs once for the NULL test and again to read the value. A NULL result
            ' is treated as a count of 1, so the grid stays visible.
            If IsDBNull(dtCmd.ExecuteScalar()) = False Then
                lCount = dtCmd.ExecuteScalar()
            Else
                lCount = 1
            End If
            dtCmd.Dispose()
            dtCmd = Nothing
            gridEmp.VirtualItemCount = lCount
            ' With a count of zero the grid is hidden and cloning is disabled, since there is no
            ' row to clone from.
            If lCount > 0 Then
                gridEmp.Visible = True
            Else
                gridEmp.Visible = False
                cmdClone.Enabled = False
                lnkClone.Enabled = False
            End If

            ' Without the read/update/delete permission, the list is limited to the row whose
            ' EmployeeID equals the login ID. Single quotes are doubled to keep the literal
            ' intact, so O'Neil becomes 'O''Neil'. With the permission, the list shows all IsSub =
            ' -1 rows, or only Active ones when chk_Status is ticked.
            If Session("AllowReadUpdateDel_For_Emp") = False Then
                sSQL = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpTitle,Employee.Status FROM Employee WHERE Employee.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "' AND IsSub = -1 "
            Else
                sSQL = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub =-1 "
                If chk_Status.Checked = True Then
                    sSQL = "SELECT Employee.EmployeeID,Employee.EmpFName,Employee.EmpLName,Employee.EmpTitle,Employee.Status FROM Employee WHERE IsSub=-1 AND Status = 'Active' "
                End If
            End If
            ' The select without ORDER BY is kept in "fs_EmpSelect", and "fs_EmpsSQL" holds the
            ' full statement used for loading.
            Session("fs_EmpSelect") = sSQL
            'order by
            If Session("fs_EmpOrderBy") <> "" Then
                ' The stored ordering is concatenated directly, so it must start with a space and
                ' "ORDER BY". The default produces, for example, "...WHERE IsSub =-1  ORDER BY
                ' LastUpdated DESC;".
                sOrderBy = Session("fs_EmpOrderBy")
            Else
                sOrderBy = " ORDER BY LastUpdated DESC"
            End If
            Session("fs_EmpsSQL") = sSQL + sOrderBy + ";"
            ' The page number and page size are converted with CShort, so both must fit in a
            ' 16-bit signed integer or CShort throws and the Catch shows the alert.
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("fs_EmpsSQL"), CShort(PageNumber), CShort(ddRows.SelectedValue), fs_MaxRecords, True)
            BindGrid(gridEmp, dt)
        Catch exp As Exception
            ' Any failure in the count, the query or the binding ends with the same browser alert.
            ' The grid keeps whatever state it already had.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Grid Error", "<script language=Javascript> alert('The vendor list could not be loaded.'); </script>")
        Finally
            sSQL = Nothing
            sOrderBy = Nothing
            lCount = Nothing
        End Try
    End Sub

#End Region ''Page Functions

#Region "Page Events"


    ''' <summary>
    ''' Relies on the fifth cell holding the Status column. The match is exact and case-sensitive,
    ''' so a value such as "inactive" is not greyed, and reordering the columns would break the
    ''' check.
    ''' </summary>
    Protected Sub gridEmp_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles gridEmp.ItemDataBound
        '/* This part is to make grid row ,, when datareader Inactive employee satisfy,,, then make in Gray color in grid */
        If e.Item.Cells(4).Text = "Inactive" Then
            e.Item.ToolTip = "Inactive"
            e.Item.ForeColor = System.Drawing.Color.FromArgb(0, 128, 128, 128)
        End If
    End Sub

    ''' <summary>
    ''' Switches the page into edit mode for the selected row. Delete, clone, update and new follow
    ''' their vendor permission flags. Cancel and group are always enabled, even if
    ''' AllowGroupToUse_Emp disabled group earlier, and save stays off.
    ''' </summary>
    Private Sub gridEmp_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridEmp.SelectedIndexChanged
        cmdDelete.Enabled = Session("AllowDelete_Vendor")
        lnkDelete.Enabled = Session("AllowDelete_Vendor")
        cmdClone.Enabled = Session("AllowAddNew_Vendor")
        lnkClone.Enabled = Session("AllowAddNew_Vendor")

        cmdCancel.Enabled = True
        lnkCancel.Enabled = True

        cmdGroup.Enabled = True
        lnkGroup.Enabled = True

        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = True
        lnkUpdate.Enabled = True

        ' This overrides the True set just above, so only the permission flag decides whether
        ' update is enabled.
        cmdUpdate.Enabled = Session("AllowUpdate_Vendor")
        lnkUpdate.Enabled = Session("AllowUpdate_Vendor")

        cmdNew.Enabled = Session("AllowAddNew_Vendor")
        lnkNew.Enabled = Session("AllowAddNew_Vendor")

        ' The second cell holds the vendor ID. It is read before fp_ProcessSessionVariables runs
        ' so that call can load that vendor.
        Dim sValue As String = gridEmp.SelectedItem.Cells(1).Text

        fp_ProcessSessionVariables(True, True, sValue)

        Session("txtVenID") = gridEmp.SelectedItem.Cells(1).Text   'Get Global Variable value
        ' The first name is read after fp_ProcessSessionVariables, so it holds whatever that call
        ' put into txtEmpFName.
        Session("txtVenFName") = txtEmpFName.Text   'Get Global Variable first name
        Session("EmpMode") = "Edit"
        ' The ID box is locked and greyed in edit mode, so an existing vendor's key cannot be
        ' changed from this form.
        txtEmpID.Enabled = False
        txtEmpID.BackColor = System.Drawing.Color.LightGray
        lnkCovertToEmp.Enabled = True

    End Sub

#End Region


End Class
