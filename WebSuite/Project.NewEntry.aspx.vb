' Puts the Project page into add-new mode, wires its client-side scripts, and checks and prefills
' a project before it is stored. fp_ClickNew resets the form into "New" mode, and the save and
' update handlers pass straight on to fp_SaveRecord and fp_Update. ff_IsPartialEntry,
' ff_IsDuplicateProjectID and fp_UseClientAddress validate or complete the entered fields.
' Page_PreRender runs on every request and re-attaches the popup, autocomplete and history
' scripts, so they follow the current session flags and the filter checkbox. All database work
' uses the OleDbConnection held in Session("cnGlobal"), and the permission flags, the custom
' project label and Session("ProjectMode") are also kept in the session.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Security.Cryptography
Imports System.Web.HttpUtility

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Puts the form into add-new mode. It first cancels any record being edited, then resets the
    ''' required-field colours and the visible labels. Save is enabled only when the add-new
    ''' permission allows it, update is disabled, and "New" is recorded in Session("ProjectMode").
    ''' </summary>
    Private Sub fp_ClickNew()

        ' Cancel edit if any record
        fp_CancelCP()

        ' Restore original colors
        txtCode.BackColor = System.Drawing.Color.LightYellow
        ' These five boxes are reset to LightYellow. Of them, code, name, client and manager are
        ' the fields that ff_IsPartialEntry requires.
        txtPhase.BackColor = System.Drawing.Color.LightYellow
        txtClientAjax.BackColor = System.Drawing.Color.LightYellow
        txtMangr.BackColor = System.Drawing.Color.LightYellow
        txtName.BackColor = System.Drawing.Color.LightYellow

        ' Hide ID labels
        lblID.Visible = False
        lblProject.Visible = False
        lblProjCode.Visible = True
        txtPhase.Visible = True
        lblProjPhase.Visible = True
        txtCode.Visible = True

        ' Enable save button and disable update
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        ' Save follows the add-new permission directly. A user without it still gets the blank
        ' form but cannot submit it.
        cmdSave.Enabled = Session("AllowAddNew_Proj")
        lnkSave.Enabled = Session("AllowAddNew_Proj")
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        ' Clears any client handler left on the update controls by an earlier state. The controls
        ' are disabled in this mode anyway.
        cmdUpdate.Attributes.Remove("onclick")
        lnkUpdate.Attributes.Remove("onclick")
        ' The browser's cmdGroup state is set by a startup script under the key "Group State",
        ' which runs after the page loads. The lines below also set it on the server. Only one
        ' script with that type and key is registered per request.
        If Session("AllowGroupToUse_Proj") = True Then
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group State", "<script language=Javascript> document.getElementById('cmdGroup').disabled = false; </script>")
        Else
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group State", "<script language=Javascript> document.getElementById('cmdGroup').disabled = true; </script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")
        fp_ProcessControlData(True, False, "")

        ' Set Add New flag in session
        Session("ProjectMode") = "New"
        txtCode.Focus()
        lnkProjHistory.Enabled = Session("Show_Proj_History")
        ' The on-the-fly client link is enabled only when the screen-level flag equals True. Any
        ' other value, including a missing one, leaves it disabled.
        If Session("AllowAddNew_ClientProjScreen") = True Then
            lnk_onflyClient.Enabled = Session("AllowAddNew_ClientProjScreen")
        Else
            lnk_onflyClient.Enabled = False
        End If
        ' Runs last, after the form and Session("ProjectMode") are already in their new-entry
        ' state.
        Chk_Auto_Inc()
    End Sub


    ''' <summary>
    ''' Clears Session("ProjectMode"), then opens the details report through gp_OpenReport with the
    ''' current Session and Page.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        Session("ProjectMode") = ""
        gp_OpenReport("Project Master File (Details)", Session, Page, True, False)
    End Sub

    ''' <summary>
    ''' Mirrors cmdPrint_Click, so the image button and the text link must be changed together.
    ''' </summary>
    Private Sub lnkPrint_Click(sender As Object, e As EventArgs) Handles lnkPrint.Click
        Session("ProjectMode") = ""
        gp_OpenReport("Project Master File (Details)", Session, Page, True, False)
    End Sub


    ''' <summary>
    ''' Help only clears Session("ProjectMode"). The image button and lnkHelp behave the same way.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click

        Session("ProjectMode") = ""

    End Sub


    Private Sub lnkHelp_Click(sender As Object, e As EventArgs) Handles lnkHelp.Click
        Session("ProjectMode") = ""
    End Sub

    ''' <summary>
    ''' Thin handler: all update work happens in fp_Update.
    ''' </summary>
    Protected Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click

        fp_Update()

    End Sub
    ''' <summary>
    ''' Runs on every request just before rendering. The client attributes below are therefore
    ''' rebuilt each time from the current session values and control state, not carried over from
    ''' an earlier request.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' Each browse button opens the shared folder picker in the 'List_Form' window. The txtBox
        ' parameter names the textbox that receives the chosen file, and all four buttons browse
        ' the Invoices root for rpc files.
        cmdBrowseInv.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../folderlist.aspx?frm=frmproject&txtBox=txtInvFile&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseJoint.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../folderlist.aspx?frm=frmproject&txtBox=txtJointFile&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseStat.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../folderlist.aspx?frm=frmproject&txtBox=txtStatFile&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseMI.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../folderlist.aspx?frm=frmproject&txtBox=txtMIFile&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        ' AttributeCollection.Add overwrites an existing key, so the chkFilters branch below
        ' replaces these imgList and imgLstClient handlers. Only the branch's flts value reaches
        ' the browser.
        imgList.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        ' Concatenating a missing Session("giProject_SkipEmployeeControl") with & gives an empty
        ' string, so the URL then carries an empty SkipEmployeeControl parameter.
        imgLstClient.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtClientAjax&flts=True&SkipEmployeeControl=" & Session("giProject_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        ' The filter checkbox chooses flts=True or flts=False for the client and manager list
        ' popups. txtBx=2 is paired with txtMangr and txtBx=5 with txtClientAjax, and
        ' reqtextbxName names the box that receives the pick.
        If chkFilters.Checked Then
            lnklistClient.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtClientAjax&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            imgLstClient.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtClientAjax&flts=True&SkipEmployeeControl=" & Session("giProject_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            listlinkMgr.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            imgList.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        Else
            lnklistClient.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtClientAjax&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            imgLstClient.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtClientAjax&flts=False&SkipEmployeeControl=" & Session("giProject_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            listlinkMgr.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtMangr&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            imgList.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtMangr&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        End If
        ' On each key press the box is emptied if it contains '[', and then GetItems runs. Turning
        ' autocomplete off stops browser suggestions from covering the match list, and onblur
        ' hides lstMatch.
        txtMangr.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtMangr.Attributes.Add("autocomplete", "off")
        txtMangr.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Project.aspx','||')")

        ' The client box follows the same pattern as the manager box, with GetItemsClient
        ' producing its matches.
        txtClientAjax.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItemsClient(this,event)")
        txtClientAjax.Attributes.Add("autocomplete", "off")
        txtClientAjax.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Project.aspx','||');")

        lstProject.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=17&ReqObj=&reqtextbxName=txtProjPhase&flts=False&SkipEmployeeControl=" & Session("giProject_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        ' The phase box has no '[' guard, and its onblur passes ';. ' where the other boxes pass
        ' '||'.
        txtProjPhase.Attributes.Add("onkeyup", "javascript:GetProjectItems(this,event)")
        txtProjPhase.Attributes.Add("autocomplete", "off")
        txtProjPhase.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Project.aspx',';. ')")
        lnk_onflyClient.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Project/ProjectAddNewClient.aspx','ProjectAddNewClient','status=0,top=300,left=200,toolbar=0,height=240,scrollbars=0,resizable=0, width=310');Nwnd.focus();")
        ' The history popup is attached only when Session("Show_Proj_History") is True. Otherwise
        ' the onclick is removed, leaving the link without the popup script.
        If Session("Show_Proj_History") = True Then
            lnkProjHistory.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/ProjectHistory.aspx','ProjectHistory','status=0,top=70,left=20,toolbar=0,scrollbars=1,resizable=1, width=804'); Nwnd.focus();return false;")
        Else
            lnkProjHistory.Attributes.Remove("onclick")
        End If
        ' Returning showAccountPanel's result lets that script cancel the postback. The script is
        ' attached only for users with account-tab access.
        If Session("AccessToAccTab_Proj") = True Then
            btnAccount.Attributes.Add("onclick", "javascript:return showAccountPanel()")
        Else
            btnAccount.Attributes.Remove("onclick")
        End If
        ' Session("pClientID") must be set here, because ToString on a missing value throws. While
        ' the trimmed client box still equals it, any onclick on the update controls is removed,
        ' so they post back with no client-side step.
        If Session("pClientID").ToString() = txtClientAjax.Text.Trim() Then
            cmdUpdate.Attributes.Remove("onclick")
            lnkUpdate.Attributes.Remove("onclick")
        End If
        lnkProjJournal.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/ProjectJournal.aspx','ProjectJournal','status=0,top=70,left=20,toolbar=0,scrollbars=1,resizable=1, width=804'); Nwnd.focus();return false;")
        ' Hover handlers swap between the glowing and plain list images on both list buttons.
        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        imgLstClient.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgLstClient.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
    End Sub

    ''' <summary>
    ''' Thin handler: all save work happens in fp_SaveRecord.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click

        fp_SaveRecord()

    End Sub

    ''' <summary>
    ''' Returns True when the entry must not be saved, after registering an alert under the key
    ''' "Alert Message". Each path returns right after its alert, and if no check fires the function
    ''' ends without a Return and yields False. The checks run in this order: negative amount,
    ''' required fields, blank contract type, Fixed with no amount, Archived status, then the capped
    ''' contract types.
    ''' </summary>
    Private Function ff_IsPartialEntry() As Boolean

        ' Make sure amounts are not passed as empty strings
        If Trim(txtContractAmt.Text) = "" Then txtContractAmt.Text = "0"

        ' Force proper format to strings before passing to boolean tests
        Dim ContractAmt As String
        ' An empty amount has already become "0", so the conversion has a number to work on. The
        ' Decimal result is stored back as text in a String.
        ContractAmt = ""
        ContractAmt = CType(gf_ConvertUSNumToGlobalDecimal(txtContractAmt.Text), Decimal)  ' NOTE: SHOULD USE STRING NOT CURRENCY

        ' A non-numeric result resets both the textbox and the local copy to "0", so the CDec
        ' calls below can parse them.
        If IsNumeric(ContractAmt) Then
            txtContractAmt.Text = ContractAmt
        Else
            txtContractAmt.Text = "0"
            ContractAmt = "0"
        End If

        ' Only negative amounts are rejected here, and zero goes on to the per-type checks. For
        ' example, "-5" alerts and returns True, while "0" continues.
        If CDec(ContractAmt) < 0 Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
            Return True
        Else
            ' Blank settlement, labor and expense amounts are filled in before any further checks,
            ' so later code never sees them empty.
            If Trim(txtProjectSettelementAmt.Text) = "" Then txtProjectSettelementAmt.Text = Format("0", "Currency")
            If Trim(txtLaborAmt.Text) = "" Then txtLaborAmt.Text = Format("0", "Currency")
            If Trim(txtExpAmt.Text) = "" Then txtExpAmt.Text = Format("0", "Currency")
            ' At a minimum provide Code, Name, Client and Manager information
            If ((Trim(txtCode.Text) = "") Or (Trim(txtName.Text) = "") Or (Trim(txtClientAjax.Text) = "") Or (Trim(txtMangr.Text).ToString = "")) Then
                ' The message builds each field name from the custom label in
                ' Session("gs_Project_CusLabels_0").
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('The following fields are required when entering or modifying a" & Session("gs_Project_CusLabels_0") & ":  " & Session("gs_Project_CusLabels_0") & " Code, " & Session("gs_Project_CusLabels_0") & " Name, Client, Contract Type, " & Session("gs_Project_CusLabels_0") & " Manager, and " & Session("gs_Project_CusLabels_0") & " Status'); </script>")
                Return True

            ElseIf (Not Trim(cmbContractType.SelectedItem.Text) = "Recurring" And Not Trim(cmbContractType.SelectedItem.Text) = "Hourly" And Not Trim(cmbContractType.SelectedItem.Text) = "Marketing" And Not Trim(cmbContractType.SelectedItem.Text) = "Overhead") And ((Trim(cmbContractType.SelectedItem.Text) = "") Or (Trim(cmbContractType.SelectedItem.Text) = "0")) Then
                ' Reached only when no contract type is chosen, that is, when its text is blank or
                ' "0".
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
                Return True

            ElseIf (Trim(cmbContractType.SelectedItem.Text) = "Fixed" And CDec(txtContractAmt.Text) <= 0 And chkProjectIsPhase.Checked = False) Then
                ' A Fixed contract needs an amount above zero unless the project is a phase. An
                ' amount of "0" alerts with the phase box unchecked and passes with it checked.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
                Return True

            ElseIf (Trim(cmbStatus.SelectedItem.Text) = "Archived") Then
                ' Archived cannot be set from this page. The alert directs the user to Archive
                ' Restore instead.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You cannot assign the Archive status to a " & Session("gs_Project_CusLabels_0") & ". In order to archive project, run Archive Restore in BillQuick application.'); </script>")
                Return True

            ElseIf (Trim(cmbContractType.SelectedItem.Text) = "Percentage" Or Trim(cmbContractType.SelectedItem.Text) = "Recurring With Cap" Or Trim(cmbContractType.SelectedItem.Text) = "Hourly Not to Exceed") Then
                ' The amount is read as the decimal already normalised above, so any
                ' positive value passes.
                If CDec(txtContractAmt.Text) <= 0 Then
                    ' For example, a Percentage contract with "250" passes, while one with "0"
                    ' alerts and returns True.
                    Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
                    Return True
                End If

            End If

        End If

    End Function

    Private Sub fp_defaultValues()
        'defaults the null value of Is_Phase [when inserting a new Project and unchecking the ProjectPhase checkbox] into 0
        If chkProjectIsPhase.Checked = False Then
            chkProjectIsPhase.Checked = False
        End If
    End Sub
    Private Function ff_IsDuplicateProjectID(ByVal ProjID As String) As Boolean

        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("SELECT Count(*) FROM Project WHERE ProjectID=?", Session("cnGlobal"))
        cmd.Parameters.AddWithValue("@ProjectID", Trim(ProjID))

        Try
            If cmd.ExecuteScalar > 0 Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate " & Session("gs_Project_CusLabels_0") & " ID. Code and phase combination must be unique.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch excep As Exception
        Finally
            cmd.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Copies the chosen client's address, payment term and currency onto the project, but only
    ''' into fields that are still blank, so nothing the user typed is overwritten. For example,
    ''' with the city typed and the street empty, only the street is filled from the client.
    ''' </summary>
    Private Sub fp_UseClientAddress()
        Dim strSQL As String
        strSQL = "SELECT ClientStreet, ClientStreet2, ClientCity, ClientState, ClientZip, ClientCountry, TermID, CurrencyID "
        ' Single quotes in the client ID are doubled before it goes into the SQL literal, so AB'C
        ' becomes AB''C.
        strSQL = strSQL & "FROM Client WHERE ClientID = '" & Replace(Trim(txtClientAjax.Text), "'", "''") & "';"

        Dim dtblClient As New DataTable
        Dim cnGlobal As OleDbConnection = Session("cnGlobal")
        dtblClient = gf_GetDataTable(cnGlobal, strSQL, 1, 10, 10, True)

        ' When no client matches, every field stays unchanged. Only the first row is ever read.
        If dtblClient.Rows.Count > 0 Then
            ' Set fields only if blank 
            If Trim(txtStreet.Text) = "" And Not IsDBNull(dtblClient.Rows(0).Item("ClientStreet")) Then _
                txtStreet.Text = dtblClient.Rows(0).Item("ClientStreet")
            If Trim(txtStreet2.Text) = "" And Not IsDBNull(dtblClient.Rows(0).Item("ClientStreet2")) Then _
                txtStreet2.Text = dtblClient.Rows(0).Item("ClientStreet2")
            If Trim(txtCity.Text) = "" And Not IsDBNull(dtblClient.Rows(0).Item("ClientCity")) Then _
                txtCity.Text = dtblClient.Rows(0).Item("ClientCity")
            If Trim(txtState.Text) = "" And Not IsDBNull(dtblClient.Rows(0).Item("ClientState")) Then _
                txtState.Text = dtblClient.Rows(0).Item("ClientState")
            If Trim(txtZip.Text) = "" And Not IsDBNull(dtblClient.Rows(0).Item("ClientZip")) Then _
                txtZip.Text = dtblClient.Rows(0).Item("ClientZip")
            If Trim(txtCountry.Text) = "" And Not IsDBNull(dtblClient.Rows(0).Item("ClientCountry")) Then _
                txtCountry.Text = dtblClient.Rows(0).Item("ClientCountry")

            ' The term is looked up only when no term is selected and the client has a TermID.
            If ddProjectTerm.SelectedValue = "" Then
                If Not IsDBNull(dtblClient.Rows(0).Item("TermID")) Then
                    Dim strGetTermSQL As String = String.Empty
                    Dim cmdTerm As OleDbCommand = Nothing
                    Dim strGetTermName As String = String.Empty

                    ' Both forms wrap the TermID text in braces. The SQL Server form also puts it
                    ' in quotes, and the Access form leaves it bare.
                    If (UCase(Session("gs_DataProvider")) = "SQL") Then 'SQL Server
                        strGetTermSQL = "Select Name from TermsTable where TermID = '{" & dtblClient.Rows(0).Item("TermID").ToString & "}'"
                    Else 'Access
                        strGetTermSQL = "Select Name from TermsTable where TermID = {" & dtblClient.Rows(0).Item("TermID").ToString & "}"
                    End If


                    Try
                        cmdTerm = New OleDbCommand(strGetTermSQL, Session("cnGlobal"))
                        ' The term's Name becomes the dropdown's SelectedValue, so that dropdown's
                        ' values must be term names. If no row comes back, or the name is not in
                        ' the list, the exception is swallowed and the term stays unselected.
                        strGetTermName = cmdTerm.ExecuteScalar
                        Me.ddProjectTerm.SelectedValue = strGetTermName.ToString
                    Catch ex As Exception

                    Finally
                        ' Disposed in Finally whether or not the lookup succeeded.
                        cmdTerm.Dispose()
                        cmdTerm = Nothing
                    End Try
                End If
            End If

            ' The currency follows the same pattern as the term. The CurrencyMultiplier Country
            ' for the client's CurrencyID becomes ddProjectCurrency's SelectedValue, and it is
            ' looked up only when no currency is selected.
            If ddProjectCurrency.SelectedValue = "" Then
                If Not IsDBNull(dtblClient.Rows(0).Item("CurrencyID")) Then
                    Dim strGetCurSQL As String = String.Empty
                    Dim cmdCur As OleDbCommand = Nothing
                    Dim strGetCurrency As String = String.Empty

                    If (UCase(Session("gs_DataProvider")) = "SQL") Then 'SQL Server
                        strGetCurSQL = "SELECT Country  FROM CurrencyMultiplier  WHERE CurrencyID= '{" & dtblClient.Rows(0).Item("CurrencyID").ToString & "}'"
                    Else
                        strGetCurSQL = "SELECT Country  FROM CurrencyMultiplier  WHERE CurrencyID = {" & dtblClient.Rows(0).Item("CurrencyID").ToString & "}"
                    End If

                    Try
                        cmdCur = New OleDbCommand(strGetCurSQL, Session("cnGlobal"))
                        strGetCurrency = cmdCur.ExecuteScalar
                        ' If no row is found or the Country is not in the list, the exception is
                        ' swallowed and the currency stays unselected.
                        Me.ddProjectCurrency.SelectedValue = strGetCurrency.ToString
                    Catch ex As Exception

                    Finally
                        cmdCur.Dispose()
                        cmdCur = Nothing
                    End Try
                End If
            End If
        End If
    End Sub

End Class
