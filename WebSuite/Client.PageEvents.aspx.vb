Imports System.Data.OleDb
Partial Class Client
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region " Page event procedures "

    Protected Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_Update()
        fp_PopulateClientGrid(gridClient.CurrentPageIndex, True)
        Try

            ' Cell 1 of the selected row holds the client ID. If no row is selected, or the
            ' session has no cClientID, the exception is caught and the grid stays as it was just
            ' repopulated.
            If gridClient.SelectedItem.Cells(1).Text <> Session.Item("cClientID").ToString Then
                ' The updated client is no longer on the selected row, so the grid goes back to
                ' page 0 with nothing selected and updating is turned off.
                fp_PopulateClientGrid(0, False)
                gridClient.SelectedIndex = -1
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
            End If
        Catch
        End Try

    End Sub

    Protected Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        '******************************************************************************
        'Purpose:  Save the client and default project informaion to the database
        '******************************************************************************
        fp_SaveRecord()
        fp_PopulateClientGrid(0, False)

        ' Once a client is saved, its code is locked so the key cannot be edited. The field is
        ' editable only while it is blank.
        If txtCliID.Text = "" Then
            txtCliID.Enabled = True
        Else
            txtCliID.Enabled = False

        End If

    End Sub

    Private Sub SetGridEditMode()
        '********************************************************************************
        ' Purpose : Changes the widgit status to reflect the Edit mode of the grid
        '********************************************************************************
        Try
            ' This takes the client ID from the first grid row. If the grid is empty, Items(0)
            ' throws and none of the buttons below are changed.
            fp_ProcessSessionVariables(True, True, gridClient.Items(0).Cells(1).Text)

            ' Put the main project grid into EDIT mode.
            gridClient.SelectedIndex = 0

            txtCliID.Enabled = False
            txtCliCo.Focus()
            Session.Item("MainImageCover") = False
            ' A session flag that is not set converts to False, so a missing permission disables
            ' the button.
            cmdDelete.Enabled = CBool(Session.Item("AllowDelete_Client"))
            lnkDelete.Enabled = CBool(Session.Item("AllowDelete_Client"))
            cmdClone.Enabled = CBool(Session.Item("AllowAddNew_Client"))
            lnkClone.Enabled = CBool(Session.Item("AllowAddNew_Client"))
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdNew.Enabled = False
            lnkNew.Enabled = False
            cmdGroup.Enabled = CBool(Session.Item("AllowGroupToUse_Client"))
            lnkGroup.Enabled = CBool(Session.Item("AllowGroupToUse_Client"))
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdContact.Enabled = True
            LnkContact.Enabled = True

            cmdUpdate.Enabled = CBool(Session.Item("AllowUpdate_Client"))
            lnkUpdate.Enabled = CBool(Session.Item("AllowUpdate_Client"))

        Catch ex As Exception

        End Try
    End Sub

    Protected Sub cmdClone_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClone.Click

    End Sub

    Protected Sub txtFind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged

    End Sub

    Protected Sub cmdGroup_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdGroup.Click

    End Sub


    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

        fp_ControlAttributes()
        fp_ControlAttributesClientGeneral()
        fp_ControlAttributesClientDetails()
        ' The link is built here so it uses the client ID as it stands after every postback event
        ' has run. The ID is escaped so it cannot break the query string. Returning false stops
        ' the postback when script runs.
        cmdContact.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Client/ClientContact.aspx?" & "cliID=" & Uri.EscapeDataString(txtCliID.Text) & "','ClientContact','status=0,top=70,left=70,toolbar=0,height=560,scrollbars=1,resizable=1,width=830');Nwnd.focus();return false;")
        LnkContact.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Client/ClientContact.aspx?" & "cliID=" & Uri.EscapeDataString(txtCliID.Text) & "','ClientContact','status=0,top=70,left=70,toolbar=0,height=560,scrollbars=1,resizable=1,width=830');Nwnd.focus();return false;")
    End Sub

    Protected Sub chkAutoAdd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoAdd.CheckedChanged
        '******************************************************************************
        'Purpose:  When unchecked delete the Automatically Added project code if it matches the
        '   client name. Preserving the a manually entered project code if it exists.
        '   The project code is populated with the client code if the project code is empty.
        '******************************************************************************
        Try

            ' The project code is only derived when the client code is present. Otherwise both
            ' project fields are cleared and focus goes back to the client code.
            If chkAutoAdd.Checked = True Then

                If txtCliID.Text.Trim.Length > 0 Then
                    'If the Auto Add box has just been checked and
                    '  The client code is populated.
                    If txtProjCode.Text.Trim.Length = 0 Then
                        'populate the projectCode with the client code
                        Dim sCliID As String = txtCliID.Text.Trim
                        txtProjCode.Text = ""
                        ' sCliID is passed ByRef, so after this call it holds the code with any
                        ' suffix that was needed. That suffixed code is what the next line shows.
                        fp_CheckDuplicateProject(sCliID, txtProjPhase.Text.Trim)
                        txtProjCode.Text = sCliID
                    End If
                    txtProjCode.Focus()
                Else
                    'If the Auto Add box has just been checked but the
                    '   client code is blank a job code cannot be derived and a run time error will occur.
                    'This has been observed to be caused by the auto add check box had been bypassed in the Firefox browser.
                    txtProjCode.Text = ""
                    txtProjPhase.Text = ""
                    txtCliID.Focus()
                End If

            Else
                'When AutoAdd is unchecked the Auto Add project is deleted.
                If txtProjCode.Text.Trim = txtCliID.Text.Trim Then
                    txtProjCode.Text = ""
                    ' Unchecking clears the phase as well as the code, so no part of an auto-added
                    ' project is left behind.
                    txtProjPhase.Text = ""
                End If
                If txtCliID.Text = "" Then
                    'If the Auto Add box has been unchecked and the client has no entry;
                    'set focus to the client code.
                    txtCliID.Focus()
                Else
                    'If the Auto Add box has been unchecked; set focus on the checkbox
                    chkAutoAdd.Focus()
                End If
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Finds a project code whose "code:phase" ID is not yet in the Project table and writes it
    ''' back through the ByRef argument. For example, with code ACME and phase 01, if ACME:01 and
    ''' ACME1:01 both exist, the result is ACME2.
    ''' </summary>
    Private Sub fp_CheckDuplicateProject(ByRef strProjectCode As String, ByVal strProjPhase As String)
        '******************************************************************************
        'Purpose:  Appends a number to the project code until the project code and phase
        '   do not match an existing project.
        '******************************************************************************
        Dim sCode As String
        Dim sProjectID As String
        Dim cmd As OleDbCommand
        Dim iCount As Short
        Dim iSuffix As Integer = 0
        Try
            sCode = strProjectCode
            Do
                ' The project ID is the code and the phase joined by a colon. An empty phase still
                ' gives a trailing colon, such as "ACME:".
                sProjectID = sCode & ":" & strProjPhase
                cmd = New OleDbCommand("SELECT Count(ProjectID) FROM Project WHERE projectID=?", CType(Session("cnGlobal"), OleDbConnection))
                cmd.Parameters.AddWithValue("?", Trim(sProjectID))
                iCount = CShort(cmd.ExecuteScalar())
                cmd = Nothing
                If iCount <= 0 Then
                    Exit Do
                End If
                iSuffix += 1
                ' The suffix always goes on the original code, so the candidates run ACME1, ACME2
                ' and so on, never ACME12.
                sCode = strProjectCode & iSuffix.ToString
            Loop
            ' This line is only reached when no match is found. If the query throws, the catch
            ' skips it and the caller keeps the code it passed in.
            strProjectCode = sCode
        Catch ex As Exception

        End Try
    End Sub

    Protected Sub Linkbutton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton1.Click
        mdlGProc.gp_OpenReport("Client Account Summary", Session, Me.Page, True, False)
    End Sub

    ''' <summary>
    ''' These are the same steps as cmdUpdate_Click. Keep the two handlers in step.
    ''' </summary>
    Protected Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_Update()
        fp_PopulateClientGrid(gridClient.CurrentPageIndex, True)
        Try

            If gridClient.SelectedItem.Cells(1).Text <> Session.Item("cClientID").ToString Then
                fp_PopulateClientGrid(0, False)
                gridClient.SelectedIndex = -1
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
            End If
        Catch
        End Try

    End Sub

    Protected Sub LnkContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkContact.Click
        Response.Redirect("ClientContact.aspx")
    End Sub

    Protected Sub chk_Status_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Status.CheckedChanged
        fp_CancelCP()
    End Sub

#End Region

    End Class
