Imports Microsoft.VisualBasic
Partial Public Class Client
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " General Client Information Display "

    ''' <summary>
    ''' Fills only the three extra fields and the two tax labels, from the captions that
    ''' fp_GetClientCustomLabel stores in session, so that method must run first. Appending "" turns
    ''' a missing session value into an empty string. A blank caption leaves the label's design-time
    ''' text in place. Any other caption gets a colon added, e.g. "Region" shows as "Region:".
    ''' Errors are swallowed.
    ''' </summary>
    Private Sub fp_DisplayCustomLabelsClientDetails()
        Try
            If Trim(CStr(Session("Client_CustomLabel_3") & "")) <> "" Then lblClientOther3.Text = CStr(Session("Client_CustomLabel_3") & ":")
            If Trim(CStr(Session("Client_CustomLabel_4") & "")) <> "" Then lblClientOther4.Text = CStr(Session("Client_CustomLabel_4") & ":")
            If Trim(CStr(Session("Client_CustomLabel_5") & "")) <> "" Then lblClientOther5.Text = CStr(Session("Client_CustomLabel_5") & ":")

            ' Captions 8 and 9 hold the main service tax and main expense tax names.
            If Trim(CStr(Session("Client_CustomLabel_8") & "")) <> "" Then lblClientMST.Text = CStr(Session("Client_CustomLabel_8") & ":")
            If Trim(CStr(Session("Client_CustomLabel_9") & "")) <> "" Then lblClientMET.Text = CStr(Session("Client_CustomLabel_9") & ":")
        Catch
        End Try
    End Sub
#End Region

#Region " Security Related - Get/Implement Security "

    ''' <summary>
    ''' Sets every client permission flag in session to True, then clears a flag only where the
    ''' user's stored settings hold a 0 for it. Later calls such as fp_ImplementClientSecurity,
    ''' fp_HideShowControls and fp_ControlAttributes read these session flags rather than this
    ''' array.
    ''' </summary>
    Private Sub fp_GetClientSecurity(ByVal UID As String)

        ' Holds one byte per permission, at slots 0 to 16, and all slots start at 1 (allowed).
        Dim arPermissions(16) As Byte
        Dim siCtr As Short
        Dim lscboRight As String
        Dim siSeqNo As Short
        Dim siLen As Short

        Try
            ' These defaults are the final values whenever security is off or the user is
            ' SUPERVISOR.
            Session("AllowToUse_Client") = True
            Session("AllowUpdate_Client") = True
            Session("AllowDelete_Client") = True
            Session("AllowAddNew_Client") = True
            Session("AllowGroupToUse_Client") = True
            Session("AllowGroupUpdate_Client") = True
            Session("AllowGroupDelete_Client") = True
            Session("AllowAccessToAccTab_Client") = True
            Session("AllowAutoAddProject") = True
            Session("AllowClientHistory") = True
            Session("giClient_SkipEmployeeControl") = True
            Session("AllowToUse_ClientCon") = True
            Session("AllowUpdate_ClientCon") = True
            Session("AllowDelete_ClientCon") = True
            Session("AllowAddNew_ClientCon") = True

            For siCtr = 0 To 16
                arPermissions(siCtr) = CByte("1")
            Next

            ' The user ID check ignores case, so "supervisor" also skips all restrictions.
            If Session("gb_SecurityOn") = True And Not (Session("gs_UserID").ToString.ToUpper = "SUPERVISOR") Then
                ' The settings come back as pipe-delimited one-character flags, which is the form
                ' the parsing below expects.
                lscboRight = mdlGProc.gf_GetSecuritySettings(6, UID, CType(Session("cnGlobal"), OleDb.OleDbConnection), True)

                'Fix Disinct Security option settings for New Clients
                lscboRight = lscboRight.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

                ' With a leading pipe, both the first and the last character are dropped. Example:
                ' "|1|0|1|1|" becomes "1|0|1|1".
                If Left(lscboRight, 1) = "|" Then
                    lscboRight = Mid(lscboRight, 2, lscboRight.Length - 2)
                End If

                ' siLen is the index of the last character. Stepping by 2 reads only the flag
                ' characters and skips the pipes. For "1|0|1|1", siLen is 6 and indexes 0, 2, 4
                ' and 6 give slots 0 to 3 the values 1, 0, 1, 1. siSeqNo starts at 0.
                siLen = CType(Len(Trim(lscboRight)) - 1, Short)
                For siCtr = 0 To siLen Step 2
                    Try
                        ' The slot is set to 1 before it is overwritten, so a character that won't
                        ' convert to a byte leaves the permission allowed. An entry beyond slot 16
                        ' raises an error that the empty Catch swallows.
                        arPermissions(siSeqNo) = CByte("1")
                    Catch
                    End Try
                    Try
                        arPermissions(siSeqNo) = CByte(lscboRight.Substring(siCtr, 1))
                    Catch
                    End Try
                    siSeqNo = CType(siSeqNo + 1, Short)

                Next

                ' Slot 0 is page access. Without it the request gets a plain message and
                ' Response.End stops the request, so no later flag is evaluated.
                If arPermissions(0) = 0 Then Session("AllowToUse_Client") = False
                If Session("AllowToUse_Client") = False Then
                    MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                    Response.End()
                End If
                ' Slots 1 to 6 map to update, delete, add, and group use, update and delete for
                ' clients.
                If arPermissions(1) = 0 Then Session("AllowUpdate_Client") = False
                If arPermissions(2) = 0 Then Session("AllowDelete_Client") = False
                If arPermissions(3) = 0 Then Session("AllowAddNew_Client") = False
                If arPermissions(4) = 0 Then Session("AllowGroupToUse_Client") = False
                If arPermissions(5) = 0 Then Session("AllowGroupUpdate_Client") = False
                If arPermissions(6) = 0 Then Session("AllowGroupDelete_Client") = False

                ' Slots 12 to 14 control the accounts tab, auto-adding a project and the client
                ' history link.
                If arPermissions(12) = 0 Then Session("AllowAccessToAccTab_Client") = False
                If arPermissions(13) = 0 Then Session("AllowAutoAddProject") = False
                If arPermissions(14) = 0 Then Session("AllowClientHistory") = False

                'Paid Users Check
                If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                    ' Below five paid users the employee-control flag is always True, whatever
                    ' slot 15 says.
                    Session("giClient_SkipEmployeeControl") = True
                Else
                    Session("giClient_SkipEmployeeControl") = (arPermissions(15) <> 0)
                End If


                ' Slots 8 to 11 map to use, update, delete and add for client contacts.
                If arPermissions(8) = 0 Then Session("AllowToUse_ClientCon") = False
                If arPermissions(9) = 0 Then Session("AllowUpdate_ClientCon") = False
                If arPermissions(10) = 0 Then Session("AllowDelete_ClientCon") = False

                If arPermissions(11) = 0 Then Session("AllowAddNew_ClientCon") = False

            End If

        Catch ex As Exception
            ' The error is rethrown unchanged, so the caller sees any failure in reading or
            ' parsing the settings.
            Throw
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Applies the session permission flags to the toolbar buttons and links. Save and Clone follow
    ''' the add-new flag, not the update flag. Contact is always enabled. CBool of a missing session
    ''' value gives False, which disables the control.
    ''' </summary>
    Private Sub fp_ImplementClientSecurity()

        Try

            cmdNew.Enabled = CBool(Session("AllowAddNew_Client"))
            lnkNew.Enabled = CBool(Session("AllowAddNew_Client"))
            cmdSave.Enabled = CBool(Session("AllowAddNew_Client"))
            lnkSave.Enabled = CBool(Session("AllowAddNew_Client"))
            cmdGroup.Enabled = CBool(Session("AllowGroupToUse_Client"))
            lnkGroup.Enabled = CBool(Session("AllowGroupToUse_Client"))
            cmdDelete.Enabled = CBool(Session("AllowDelete_Client"))
            lnkDelete.Enabled = CBool(Session("AllowDelete_Client"))
            cmdClone.Enabled = CBool(Session("AllowAddNew_Client"))
            lnkClone.Enabled = CBool(Session("AllowAddNew_Client"))
            cmdContact.Enabled = True
            LnkContact.Enabled = True
        Catch
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Loads default captions into session, then overrides them from the CustomLabel rows for the
    ''' Client table. Captions 1 to 5 also record a field type in OtherNType.
    ''' </summary>
    Private Sub fp_GetClientCustomLabel()
        Dim lrsData As OleDb.OleDbDataReader = Nothing
        Dim lrsCommand As OleDb.OleDbCommand = Nothing
        Dim lsSQL As String = String.Empty
        Session("Client_CustomLabel_1") = "Custom1"
        Session("Client_CustomLabel_2") = "Custom2"
        Session("Client_CustomLabel_3") = "Custom3"
        Session("Client_CustomLabel_4") = "Custom4"
        Session("Client_CustomLabel_5") = "Custom5"
        Session("Client_CustomLabel_6") = "State"
        Session("Client_CustomLabel_7") = "Zip"
        ' CMainServiceTax and CMainExpenseTax must already be in session, because ToString is
        ' called on them outside the Try.
        Session("Client_CustomLabel_8") = Session("CMainServiceTax").ToString
        Session("Client_CustomLabel_9") = Session("CMainExpenseTax").ToString

        ' The types start empty, so a field with no CustomLabel row has an empty type.
        Session("Other1Type") = ""
        Session("Other2Type") = ""
        Session("Other3Type") = ""
        Session("Other4Type") = ""
        Session("Other5Type") = ""

        lsSQL = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType FROM CustomLabel WHERE cTableName = 'Client'"

        lrsCommand = New OleDb.OleDbCommand(lsSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))

        Try
            ' The connection is taken from session and must already be open; this method never
            ' opens it.
            lrsData = lrsCommand.ExecuteReader()
            While lrsData.Read()
                ' Field names are matched without regard to case, and names not listed are
                ' ignored. A null field name makes CStr fail, and the Catch then ends the loop
                ' with the captions read so far. A repeated name overwrites the earlier row.
                Select Case CStr(lrsData.Item("cFieldName")).ToUpper
                    Case "OTHER1"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_1") = lrsData.Item("cFieldCaption")
                        End If
                        ' The type is stored even when the caption is null. Appending "" turns a
                        ' null type into an empty string.
                        Session("Other1Type") = lrsData.Item("cFieldType") & ""
                    Case "OTHER2"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_2") = lrsData.Item("cFieldCaption")
                        End If
                        Session("Other2Type") = lrsData.Item("cFieldType") & ""
                    Case "OTHER3"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_3") = lrsData.Item("cFieldCaption")
                        End If
                        Session("Other3Type") = lrsData.Item("cFieldType") & ""
                    Case "OTHER4"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_4") = lrsData.Item("cFieldCaption")
                        End If
                        Session("Other4Type") = lrsData.Item("cFieldType") & ""
                    Case "OTHER5"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_5") = lrsData.Item("cFieldCaption")
                        End If
                        Session("Other5Type") = lrsData.Item("cFieldType") & ""

                    ' State, zip and the two tax captions have no type entry.
                    Case "STATE LABEL"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_6") = lrsData.Item("cFieldCaption")
                        End If

                    Case "ZIP LABEL"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_7") = lrsData.Item("cFieldCaption")
                        End If
                    Case "MAIN SERVICE TAX (MST)"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_8") = lrsData.Item("cFieldCaption")
                        End If
                    Case "MAIN EXPENSE TAX (MET)"
                        If Not IsDBNull(lrsData.Item("cFieldCaption")) Then
                            Session("Client_CustomLabel_9") = lrsData.Item("cFieldCaption")
                        End If
                End Select
            End While
        Catch ex As Exception
        Finally
            ' The reader and command are released whether or not the query failed. Errors are
            ' swallowed, so the defaults and any captions already read are kept.
            If lrsData IsNot Nothing Then lrsData.Close()
            lrsData = Nothing
            lrsCommand.Dispose()
            lrsCommand = Nothing
            lsSQL = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Puts the toolbar and panels into the state where nothing can be saved or updated. The
    ''' accounts and details panels are hidden with CSS display:none, and Group and Clone still
    ''' follow their permission flags. New and Delete are not changed here.
    ''' </summary>
    Private Sub fp_HideShowControls()
        Try
            cmdGroup.Enabled = CBool(Session("AllowGroupToUse_Client"))
            lnkGroup.Enabled = CBool(Session("AllowGroupToUse_Client"))
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdClone.Enabled = CBool(Session("AllowAddNew_Client"))
            lnkClone.Enabled = CBool(Session("AllowAddNew_Client"))
            ClientAccounts.Style("display") = "none"
            ClientDetails.Style("display") = "none"
            cmdContact.Enabled = False
            LnkContact.Enabled = False
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether any TransactionTable row exists for the client in session, but only in Edit
    ''' mode. In any other mode the function falls through and returns False.
    ''' </summary>
    Private Function ff_CheckClientHistoryExist() As Boolean
        Dim lrsCommand As OleDb.OleDbCommand = Nothing
        Dim lsSQL As String
        Try
            If Session("ClientMode") & "" = "Edit" Then
                ' The ? is bound by position to the client ID added below.
                lsSQL = "SELECT Count(ClientID) FROM TransactionTable WHERE ClientID=?"
                lrsCommand = New OleDb.OleDbCommand(lsSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                lrsCommand.Parameters.AddWithValue("@ClientID", Session("cClientID") & "")
                ' The count is greater than 0 exactly when at least one transaction exists, e.g. 3
                ' gives True and 0 gives False.
                If lrsCommand.ExecuteScalar() > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' A query error is rethrown, and the Finally still disposes the command.
            Throw
        Finally
            If lrsCommand IsNot Nothing Then lrsCommand.Dispose()
            lrsCommand = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Attaches client-side handlers to the page controls, and enables the history link only when
    ''' both the history permission and Edit mode apply.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        If Session("AllowClientHistory") = True Then
            If Session("ClientMode") & "" = "Edit" Then
                lnkClientHistory.Enabled = True
                ' The popup opens the history page, and return false keeps the link from posting
                ' back.
                lnkClientHistory.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../Client/ClientHistory.aspx','ClientHistory','status=0,top=70,left=20,toolbar=0,scrollbars=1,resizable=1, width=804'); Nwnd.focus();return false;")
            Else
                lnkClientHistory.Enabled = False
            End If
        Else
            lnkClientHistory.Enabled = False
        End If

        ' Without accounts-tab permission the click handler is removed, so the accounts panel
        ' button no longer switches panels on the client side.
        If Session("AllowAccessToAccTab_Client") = True Then
            btnAccount.Attributes.Add("onclick", "javascript:return showAccountPanel('ClientGeneral','ClientAccounts','ClientDetails')")
        Else
            btnAccount.Attributes.Remove("onclick")
        End If

        ' The three panel scripts take the same three element IDs and differ only in which panel
        ' they show.
        btnGeneral.Attributes.Add("onclick", "javascript:return showGeneralPanel('ClientGeneral','ClientAccounts','ClientDetails')")
        btnOther.Attributes.Add("onclick", "javascript:return showOtherPanel('ClientGeneral','ClientAccounts','ClientDetails')")


        ' Group and Clone open popup pages. The link versions use href, and the button versions
        ' return false from onclick to stop the postback.
        cmdGroup.Attributes.Add("onclick", "JavaScript:return popitup('../Client/ClientGroup.aspx');")
        lnkGroup.Attributes.Add("onclick", "JavaScript:return popitup('../Client/ClientGroup.aspx');")
        lnkClone.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Client/ClientClone.aspx','ClientClone','status=0,top=300,left=250,toolbar=0,height=280,scrollbars=0,resizable=0, width=405'); Nwnd.focus();")
        cmdClone.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Client/ClientClone.aspx','ClientClone','status=0,top=300,left=250,toolbar=0,height=280,scrollbars=0,resizable=0, width=405'); Nwnd.focus();return false;")

        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/master_information/client.htm',false);return false;")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/master_information/client.htm',false)")

        ' The find box accepts only letters and digits as keys, and has invalid characters
        ' stripped when it loses focus.
        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFind.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        ' Before the print click posts back, the hidden field Hidden3 is set to 1.
        cmdPrint.Attributes.Add("onclick", "javascript: document.getElementById('Hidden3').value=1;")
        ' Each button swaps between a glow image on hover and its normal image, using pairs from
        ' the same image folder.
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

        ' The contact button reuses the New button's images.
        cmdContact.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdContact.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

    End Sub

End Class
