Imports System.Data.OleDb
Partial Public Class Client
    Inherits System.Web.UI.Page

    '------------------------------------------------------------------------------------------------------------------'
    ' Procedure:    fp_ControlAttributesClientGeneral                                                                  '
    ' Description:  Set the control attributes                                                                         '
    ' Parameters:   None                                                                                               '
    '------------------------------------------------------------------------------------------------------------------'
    Private Sub fp_ControlAttributesClientGeneral()
        Dim iProjectCnt As Integer

        ' Check to see if there are active Projects linked to this Client

        Dim cmd As New OleDbCommand("Select COUNT(ProjectID) FROM Project where ( ProjectStatus <> 'InActive') AND " & " ClientID=?;", Session("cnGlobal"))
        ' OLE DB matches "?" placeholders by position, so the parameter name is ignored. A missing
        ' session client ID is sent as an empty string rather than null.
        cmd.Parameters.AddWithValue("ClientID", If(Session("cClientID"), ""))

        ' If the count fails, iProjectCnt is set to 1 so the page still renders with the
        ' active-project warning wired up.
        Try
            ' The DBNull test and the assignment each execute the command, so the query runs
            ' twice. If the result is DBNull, iProjectCnt keeps its default of
            ' 0.
            If Not IsDBNull(cmd.ExecuteScalar) Then
                iProjectCnt = cmd.ExecuteScalar
            End If
        Catch
            iProjectCnt = 1
        Finally
            ' Only the command is disposed here. The connection comes from Session("cnGlobal") and
            ' is not closed by this procedure.
            cmd.Dispose()
        End Try

        ' The update button will give a warning message if the client is switched to inactive, since all projects will also be marked as inactive.

        If iProjectCnt > 0 Or chkAutoAdd.Checked = True Then
            ' Any earlier onclick is cleared first, so only the handler from the branch below is
            ' left on the Update buttons.
            cmdUpdate.Attributes.Remove("onclick")
            lnkUpdate.Attributes.Remove("onclick")
            If iProjectCnt > 0 Then
                ' The script treats selectedIndex 1 of cmbClientStatus as the inactive choice. The
                ' confirm result, true or false, goes into Hidden1 so the Update postback can read
                ' the user's answer. The prompt only fires when that status is chosen.
                cmdUpdate.Attributes.Add("onclick", "javascript:if (document.getElementById('cmbClientStatus').selectedIndex==1)document.getElementById('Hidden1').value=confirm('Click OK To Inactivate The " & Session("gs_Project_CusLabels_0") & "(s) Linked To This " & Session("Client_CustomLabel") & "');")
                lnkUpdate.Attributes.Add("onclick", "javascript:if (document.getElementById('cmbClientStatus').selectedIndex==1)document.getElementById('Hidden1').value=confirm('Click OK To Inactivate The " & Session("gs_Project_CusLabels_0") & "(s) Linked To This " & Session("Client_CustomLabel") & "');")

            Else
                ' With no active projects but Auto Add checked, the prompt fires only when
                ' txtProjCode holds a value. An empty project code with an inactive status saves
                ' without asking.
                cmdUpdate.Attributes.Add("onclick", "javascript:if ((document.getElementById('cmbClientStatus').selectedIndex==1) && (document.getElementById('txtProjCode').value!=''))document.getElementById('Hidden1').value=confirm('Click OK To Inactivate The " & Session("gs_Project_CusLabels_0") & "(s) Linked To This " & Session("Client_CustomLabel") & "');")
                lnkUpdate.Attributes.Add("onclick", "javascript:if ((document.getElementById('cmbClientStatus').selectedIndex==1) && (document.getElementById('txtProjCode').value!=''))document.getElementById('Hidden1').value=confirm('Click OK To Inactivate The " & Session("gs_Project_CusLabels_0") & "(s) Linked To This " & Session("Client_CustomLabel") & "');")

            End If
        Else
            ' With no active projects and Auto Add unchecked, Update posts back with no
            ' confirmation.
            cmdUpdate.Attributes.Remove("onclick")
            lnkUpdate.Attributes.Remove("onclick")
        End If

        ' If Auto Add is checked, then alert user on "Save and Add" if user tries to make the client "Closed"
        ' Threfore, they cannot add any projects to this client if they are going to make the client status
        ' another status (non active) on the save.
        If chkAutoAdd.Checked Then
            ' Save and Add writes its confirm answer to Hidden2, not Hidden1, so the server can
            ' tell the Save prompt from the Update prompt.
            cmdSave.Attributes.Add("onclick", "javascript:if ((document.getElementById('cmbClientStatus').selectedIndex==1) && (document.getElementById('txtProjCode').value!=''))document.getElementById('Hidden2').value=confirm('Click OK To Inactivate The " & Session("gs_Project_CusLabels_0") & "(s) Linked To This " & Session("Client_CustomLabel") & "');")
            lnkSave.Attributes.Add("onclick", "javascript:if ((document.getElementById('cmbClientStatus').selectedIndex==1) && (document.getElementById('txtProjCode').value!=''))document.getElementById('Hidden2').value=confirm('Click OK To Inactivate The " & Session("gs_Project_CusLabels_0") & "(s) Linked To This " & Session("Client_CustomLabel") & "');")
        Else
            ' Without Auto Add, Save carries no prompt at all, even when the status is set to
            ' inactive.
            cmdSave.Attributes.Remove("onclick")
            lnkSave.Attributes.Remove("onclick")
        End If

        ' If client day, client month, client year, has valid dates then display.  Give error message if invalid dates.

        cmbDay.Attributes.Add("onchange", "javascript:validateDates2('cmbDay', 'cmbMonth', 'cmbYear')")
        cmbMonth.Attributes.Add("onchange", "javascript:validateDates2('cmbDay', 'cmbMonth', 'cmbYear')")
        cmbYear.Attributes.Add("onchange", "javascript:validateDates2('cmbDay', 'cmbMonth', 'cmbYear')")

        ' Set the format for Client Phone depending on it's position
        Session("ClientDetPhonFrmt") = gf_chkMask("Client", "Phone")

        ' When gf_SetMaskAttributes returns False, the field falls back to the checkPhoneFax
        ' keypress filter. The Session format value is stored first, so it is set even in that
        ' case.
        If gf_SetMaskAttributes(txtCliPhone, Session("ClientDetPhonFrmt")) = False Then
            txtCliPhone.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        ' Set the format for Client Main Contact Fax depending on it's position
        Session("ClientMainFaxFrmt") = gf_chkMask("Client", "Main Contact Fax")

        If gf_SetMaskAttributes(txtCliFax, Session("ClientMainFaxFrmt")) = False Then
            txtCliFax.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        ' Set the format for Client Fed ID depending on it's position
        Session("ClientFedIdFrmt") = gf_chkMask("Client", "FedID")

        ' Fed ID uses the same phone/fax keypress filter as the fallback for an unmasked field.
        If gf_SetMaskAttributes(txtCliFedId, Session("ClientFedIdFrmt")) = False Then
            txtCliFedId.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        ' Set the format for Client Zip depending on it's position
        Session("ClientZipFrmt") = gf_chkMask("Client", "Zip")

        ' Zip also falls back to the phone/fax keypress filter.
        If gf_SetMaskAttributes(txtCliZip, Session("ClientZipFrmt")) = False Then
            txtCliZip.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        ' RemoveInvalidChrs runs on blur, so pasted text is cleaned as well as typed text.
        txtCliID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' The client ID and project code accept only alphanumeric keystrokes. Other text fields
        ' are only cleaned on blur.
        txtCliID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        txtCliCo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtCliSt.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtStreet2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtCliCity.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtCliState.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtCliCountry.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtOther1.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtOther2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtCliMemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtProjCode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtProjCode.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        txtProjPhase.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        'If URL field is double kliked then if starts with HTTP follow the link, else follow the link prefexed with HTTP.
        'if field contains and @ sign then send email else follow the link prefexed with HTTP

        txtCliWeb.Attributes.Add("ondblclick", "javascript:ValidateUrl(this,true)")
        txtCliEmail.Attributes.Add("ondblclick", "javascript:validateEmail(this,true)")

        txtCliWeb.Attributes.Add("onblur", "javascript:ValidateUrl(this,false)")
        txtCliEmail.Attributes.Add("onblur", "javascript:validateEmail(this,false)")

        ' Keypress on the email box is routed through OpenDefaultEmailClient, and on the web box
        ' through OpenURL. Their return value decides whether the key is accepted.
        txtCliEmail.Attributes.Add("onkeypress", "javascript:return OpenDefaultEmailClient(this,event)")
        txtCliWeb.Attributes.Add("onkeypress", "javascript:return OpenURL(this,event)")

        txtCliWeb.Attributes.Add("onmouseover", "this.style.cursor='hand'")
        txtCliEmail.Attributes.Add("onmouseover", "this.style.cursor='hand'")

        txtCliWeb.Attributes.Add("onmouseout", "this.style.cursor='default'")
        txtCliEmail.Attributes.Add("onmouseout", "this.style.cursor='default'")

        ' If the box already holds a value containing '[', any key clears it before GetItems runs
        ' the lookup.
        txtcProjectID.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        ' The browser's own autocomplete is off, so only the lstMatch list offers suggestions.
        txtcProjectID.Attributes.Add("autocomplete", "off")
        ' On blur, the lstMatch list is hidden for this textbox.
        txtcProjectID.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcProjectID')")

        txtcClientManager.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtcClientManager.Attributes.Add("autocomplete", "off")
        txtcClientManager.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcClientManager')")

        txtMsgOnInvoice.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        If chkFilters.Checked = True Then
            ' The flts value in the list URL follows chkFilters. Only the project list also passes
            ' giClient_SkipEmployeeControl. Both lists open in the named window 'List_Form', so a
            ' second click reuses the same window.
            ImgListCliProj.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtcProjectID&flts=True&SkipEmployeeControl=" & Session("giClient_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            imgListCli.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtcClientManager&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        Else
            ImgListCliProj.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtcProjectID&flts=false&SkipEmployeeControl=" & Session("giClient_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            imgListCli.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtcClientManager&flts=false','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        End If
        ImgListCliProj.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        ImgListCliProj.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        imgListCli.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListCli.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

    End Sub

    '------------------------------------------------------------------------------------------------------------------'
    ' Procedure:	fp_ClientAccountsLoad                                                                               '
    ' Description:	    On first load of the Clients Accounts tab, sets the control widths and hides the refresh       '
    '                   buttons.                                                                                        '
    ' Parameters:	None                                                                                                '
    '------------------------------------------------------------------------------------------------------------------'
    Private Sub fp_ClientAccountsLoad()

        ' The widths and hidden refresh buttons are set only on the first request. They are not
        ' reapplied on postbacks.
        If (Not Page.IsPostBack) Then
            fp_MacSettingsClientAccount()

            ' While these buttons are hidden, btnRefresh_Click and lnkRefresh_Click cannot be
            ' triggered from the page.
            btnRefresh.Visible = False 'Don't display refresh btn for now
            lnkRefresh.Visible = False
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------------'
    ' Procedure:	fp_MacSettingsClientAccount                                                                           '
    ' Description:	    Sets the correct widths of the controls on the client screen.                                   '
    ' Parameters:	None                                                                                                '
    '------------------------------------------------------------------------------------------------------------------'
    Private Sub fp_MacSettingsClientAccount()

        lblNetLaborCost.Style.Add("width", "100")
        lblExtraLaborCost.Style.Add("width", "100")
        lblTotLbrCostAmt.Style.Add("width", "100")
        lblNonReimbExpCost.Style.Add("width", "100")
        lblReimbExpCost.Style.Add("width", "100")
        lblTotExpCostAmt.Style.Add("width", "100")
        lblTotalCost.Style.Add("width", "100")
        lblaHours.Style.Add("width", "100")
        lblTEHours.Style.Add("width", "100")
        lblNetLaborBillAmt.Style.Add("width", "100")
        lblExtraLaborAmt.Style.Add("width", "100")
        lblTotLbrBillAmt.Style.Add("width", "100")
        lblTotExpBillAmt.Style.Add("width", "100")
        lblTotAmtBillable.Style.Add("width", "100")
        lblTotAmtBilled.Style.Add("width", "100")
        lblRetainerPaid.Style.Add("width", "100")
        lblTotAmtPaid.Style.Add("width", "100")
        lblTotalAmtOwed.Style.Add("width", "100")
        lblNetAmtBilled.Style.Add("width", "100")
        lblRetainerAvail.Style.Add("width", "100")

    End Sub

    '------------------------------------------------------------------------------------------------------------------'
    ' Procedure:	fp_CopySessionVariables                                                                             '
    ' Description:	When the client is updated the current values are reset into session variables to be passed to the  '
    '               report when the print button is clicked.  This stops a recalc being fired of if the data changes.   '
    ' Parameters:	None                                                                                                '
    '------------------------------------------------------------------------------------------------------------------'
    Private Sub fp_CopySessionVariables()

        ' The figures shown are snapshotted into Session so Print reports exactly what was on
        ' screen, without a recalculation. If one assignment throws, the ones before it keep their
        ' new values and the rest keep older ones. lblNetAmtBilled is not among the copied values.
        Try
            Session("lblNetLaborCost") = lblNetLaborCost.Text
            Session("lblExtraLaborCost") = lblExtraLaborCost.Text
            Session("lblTotLbrCostAmt") = lblTotLbrCostAmt.Text
            Session("lblNetLaborBillAmt") = lblNetLaborBillAmt.Text
            Session("lblExtraLaborAmt") = lblExtraLaborAmt.Text
            Session("lblTotLbrBillAmt") = lblTotLbrBillAmt.Text
            Session("lblNonReimbExpCost") = lblNonReimbExpCost.Text
            Session("lblReimbExpCost") = lblReimbExpCost.Text
            Session("lblTotExpCostAmt") = lblTotExpCostAmt.Text
            Session("lblTotalCost") = lblTotalCost.Text
            Session("lblTotExpBillAmt") = lblTotExpBillAmt.Text
            Session("lblTotAmtBillable") = lblTotAmtBillable.Text
            Session("lblTotAmtBilled") = lblTotAmtBilled.Text
            Session("lblaHours") = lblaHours.Text
            Session("lblTEHours") = lblTEHours.Text
            Session("lblTotAmtPaid") = lblTotAmtPaid.Text
            Session("lblRetainerPaid") = lblRetainerPaid.Text
            Session("lblTotalAmtOwed") = lblTotalAmtOwed.Text
            Session("lblRetainerAvail") = lblRetainerAvail.Text

        Catch ex As Exception
        End Try

    End Sub


    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRefresh.Click
        Try
            ' A failure in fp_CalcClientTotals is swallowed, and the totals on screen stay as they
            ' were.
            fp_CalcClientTotals()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lnkRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        Try
            ' This behaves the same as btnRefresh_Click; any error leaves the current totals
            ' unchanged.
            fp_CalcClientTotals()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPrint.Click
        ' Per the header of fp_CopySessionVariables, the report figures come from the session
        ' values that procedure stores. Totals recalculated after the last copy are not reflected.
        gp_OpenReport("Client Account Summary", Session, Page, True, False)
    End Sub

End Class
