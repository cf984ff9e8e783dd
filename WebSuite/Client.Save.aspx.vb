' Saves a new client record from this page's form into the Client table and optionally starts an
' automatic project for it. fp_SaveRecord validates the form, checks the ID with
' ff_IsDuplicateClientID, resolves the client-since date, and looks up the term and currency IDs.
' It then builds one row in an empty DataTable and inserts it through an OleDbCommandBuilder, and
' finally calls ChkNewProjValues before any auto-add. Every query goes through the connection held
' in Session("cnGlobal"). ChkNewProjValues hands the project and client values on through the
' page's f_ fields.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data.OleDb


Partial Public Class Client
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Any exception inside the outer Try, from the lookups, the duplicate query or the insert,
    ''' ends with the generic error alert and no page state changes.
    ''' </summary>
    Private Sub fp_SaveRecord()
        'Function to Save Data to the Database.
        Dim lsServiceGroup As String = String.Empty
        Dim Sql As String = String.Empty
        Dim lsSC As String = String.Empty
        Dim lsGC As String = String.Empty
        Dim f_dateClientSince As Object

        Try
            'Validate for Required fields
            If Not ff_RequiredFieldsExists() Then
                ' Each validation step stops the save on its own. Any message comes from the
                ' validating routine, not from here.
                Exit Sub
            End If

            'validate for Duplicate ID 
            If ff_IsDuplicateClientID(txtCliID.Text) Then Exit Sub

            'Added to validate the Client Other Details fields based on settings of REF_TABLE Code
            Dim txtlocalother(4) As TextBox
            ' The text boxes and the session type codes pair by index, so txtOther1 is checked
            ' against Other1Type and so on.
            txtlocalother(0) = txtOther1
            txtlocalother(1) = txtOther2
            txtlocalother(2) = txtOther3
            txtlocalother(3) = txtOther4
            txtlocalother(4) = txtOther5
            Dim strOtherInfo(4) As String
            ' ToString on a missing session entry throws, and the outer Catch turns that into the
            ' error alert.
            strOtherInfo(0) = Session("Other1Type").ToString()
            strOtherInfo(1) = Session("Other2Type").ToString()
            strOtherInfo(2) = Session("Other3Type").ToString()
            strOtherInfo(3) = Session("Other4Type").ToString()
            strOtherInfo(4) = Session("Other5Type").ToString()

            If Not fp_ValidateClientOther(txtlocalother, strOtherInfo) Then
                Exit Sub
            End If

            ' A placeholder or blank in any one of the three lists falls back to today's whole
            ' date. For example, month "MM" with day 5 saves today, not day 5 of this month.
            If cmbMonth.SelectedItem.Text = "MM" Or cmbDay.SelectedItem.Text = "DD" Or cmbYear.SelectedItem.Text = "YYYY" Or cmbMonth.SelectedItem.Text = "" Or cmbDay.SelectedItem.Text = "" Or cmbYear.SelectedItem.Text = "" Then
                Session("ClientDay") = Today.Day
                Session("ClientMonth") = Today.Month
                Session("ClientYear") = Today.Year
            Else
                Session("ClientDay") = cmbDay.SelectedValue
                Session("ClientMonth") = cmbMonth.SelectedValue
                Session("ClientYear") = cmbYear.SelectedValue
            End If


            ' After the block above, this branch is taken only if a selected value, rather than
            ' its text, is itself a placeholder.
            If Session("ClientMonth").ToString = "MM" Or Session("ClientDay").ToString = "DD" Or Session("ClientYear").ToString = "YYYY" Then
                f_dateClientSince = gf_ConvertDateToString(System.DateTime.Today.Day, System.DateTime.Today.Month, System.DateTime.Today.Year)
            Else
                f_dateClientSince = gf_ConvertDateToString(Session("ClientDay"), Session("ClientMonth"), Session("ClientYear"))
            End If

            ' The condition 1 = 2 returns no rows but still gives the adapter the Client schema,
            ' so a new row can be built against it.
            Sql = "SELECT Client.* FROM Client WHERE 1 = 2 ;"
            Dim Adp As New OleDbDataAdapter(Sql, CType(Session("cnGlobal"), OleDbConnection))
            Dim oDs As New DataTable
            Dim oRow As DataRow

            ' The builder must exist before Adp.Update, because it derives the INSERT statement
            ' from the SELECT above.
            Dim objcb As OleDbCommandBuilder = New OleDbCommandBuilder(Adp)


            ' Accept the database default values.
            Adp.Fill(oDs)
            oRow = oDs.NewRow()

            ' Session("cClientID") is read again later when the group tables are updated.
            Session("cClientID") = txtCliID.Text

            oRow("ClientID") = txtCliID.Text
            oRow("ClientCompany") = txtCliCo.Text
            oRow("ClientStreet") = txtCliSt.Text
            oRow("ClientStreet2") = txtStreet2.Text
            oRow("ClientCity") = txtCliCity.Text
            oRow("ClientState") = txtCliState.Text
            oRow("ClientCountry") = txtCliCountry.Text
            oRow("ClientEmail") = txtCliEmail.Text
            oRow("ClientURL") = txtCliWeb.Text
            oRow("ClientOther1") = txtOther1.Text
            oRow("ClientOther2") = txtOther2.Text
            oRow("ClientZip") = gf_CleanPhoneNumber(txtCliZip.Text)
            oRow("ClientPhone") = gf_CleanPhoneNumber(txtCliPhone.Text)
            oRow("MobileNumber") = gf_CleanPhoneNumber(txtMobile.Text)
            oRow("ClientFax") = gf_CleanPhoneNumber(txtCliFax.Text)
            oRow("ClientFedID") = gf_CleanPhoneNumber(txtCliFedId.Text)
            oRow("ClientMemo") = txtCliMemo.Text
            oRow("Status") = cmbClientStatus.SelectedValue
            oRow("ClientMainSalt") = ddClientSalute.SelectedValue
            oRow("ClientFName") = txtFName.Text
            oRow("ClientMI") = txtMI.Text
            oRow("ClientLName") = txtLastName.Text
            oRow("ClientMainExt") = txtExt.Text
            oRow("ClientMainPhone") = gf_CleanPhoneNumber(txtPhone.Text)
            oRow("ClientMainFax") = gf_CleanPhoneNumber(txtFax.Text)

            oRow("MainExpenseTax") = MainExpenseTax.Text
            oRow("MainServiceTax") = MainServiceTax.Text

            ' In VB, CShort(True) is -1 and CShort(False) is 0, so a checked box is stored as -1.
            oRow("NoTax") = CShort(chkTaxExempted.Checked)

            oRow("ClientOther3") = txtOther3.Text
            oRow("ClientOther4") = txtOther4.Text
            oRow("ClientOther5") = txtOther5.Text
            oRow("Joint_Invoice") = CShort(chkJointInvoice.Checked)
            oRow("EmployeeID") = txtcClientManager.Text
            oRow("Email_Invoice") = CShort(chkEmailInvoice.Checked)
            ' A 300-character message is stored as its first 255 characters. A message of exactly
            ' 255 is kept whole. The text box is cut too, so the page shows what was saved.
            If txtMsgOnInvoice.Text.Length > 255 Then
                txtMsgOnInvoice.Text = txtMsgOnInvoice.Text.Substring(0, 255)
            End If
            oRow("MessageOnInvoice") = gf_CleanString(txtMsgOnInvoice.Text)
            oRow("ClientSince") = f_dateClientSince
            ' LastUpdated is stored as universal time, not server local time.
            oRow("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
            Session("Clie_TermName") = ddClientTerm.SelectedValue.ToString

            Session("Clie_CurrencyCountry") = ddClientCurrency.SelectedValue.ToString

            Dim cmd As OleDbCommand = Nothing
            ' A failed term lookup is passed on, so nothing is saved. A name with no row leaves
            ' Session("Clie_TermID") as it was before this save.
            If Session("Clie_TermName") <> "" Then
                Try
                    Sql = "Select TermID from TermsTable where Name = ?"
                    ' ExecuteScalar needs the session connection to be open already. The adapter's
                    ' Fill does not need that.
                    cmd = New OleDbCommand(Sql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("?", Session("Clie_TermName").ToString())
                    Dim temp As Object = cmd.ExecuteScalar()
                    ' The TermID value is cast to Guid, and its ToString form has no braces. The
                    ' braces are added when the row is filled.
                    If temp IsNot Nothing AndAlso Not IsDBNull(temp) Then Session("Clie_TermID") = CType(temp, Guid).ToString()
                Catch
                    Throw
                Finally
                    cmd.Dispose()
                    cmd = Nothing
                End Try
            End If

            ' The currency lookup follows the same rule: a failure is passed on, and a country with
            ' no row leaves Session("Clie_CurrencyID") unchanged.
            If Session("Clie_CurrencyCountry") <> "" Then
                Try
                    Sql = "Select CurrencyID from CurrencyMultiplier where Country = ?"
                    cmd = New OleDbCommand(Sql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("?", Session("Clie_CurrencyCountry").ToString())
                    Dim CurrTemp As Object = cmd.ExecuteScalar()
                    If CurrTemp IsNot Nothing AndAlso Not IsDBNull(CurrTemp) Then Session("Clie_CurrencyID") = CType(CurrTemp, Guid).ToString()
                Catch
                    Throw
                Finally
                    cmd.Dispose()
                    cmd = Nothing
                End Try
            End If

            ' Only a DBNull session value leaves the column unset. Otherwise the stored ID is
            ' written in braces, for example "{" & id & "}".
            If Not IsDBNull(Session("Clie_TermID")) Then
                oRow("TermID") = "{" & Session("Clie_TermID").ToString() & "}"
            End If

            If Not IsDBNull(Session("Clie_CurrencyID")) Then
                oRow("CurrencyID") = "{" & Session("Clie_CurrencyID").ToString() & "}"
            End If

            ' Adding the row marks it as Added, which is what makes Update issue an INSERT for it.
            oDs.Rows.Add(oRow)


            ' If the insert fails, the outer Catch shows the alert and the save and update buttons
            ' keep their old state.
            Adp.Update(oDs)
            Adp.Dispose()
            Adp = Nothing

            oDs.Dispose()
            oDs = Nothing
            objcb.Dispose()
            objcb = Nothing
            ' A logging failure is ignored, so a saved record is still treated as saved.
            Try
                ' Write to the Event Log file.
                WriteToEventLogFile(Session("gs_UserID").ToString(), "Client", "New", txtCliID.Text)
            Catch ex As Exception
                '-----Continue Processing.
            End Try

            ' This runs only after a successful insert, keyed by the ID stored in the session
            ' earlier.
            gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDbConnection), Session("cClientID").ToString(), "Client", Session("gs_DataProvider"), "")


            Session("NewCCloneID") = txtCliID.Text
            ' The update controls follow the session permission value rather than being enabled
            ' outright.
            cmdUpdate.Enabled = Session("AllowUpdate_Client")
            lnkUpdate.Enabled = Session("AllowUpdate_Client")


            ' Disabling save stops a second insert of the same record. A repeat would be caught by
            ' the duplicate check in any case.
            cmdSave.Enabled = False
            lnkSave.Enabled = False

            btnGeneral.Enabled = True
            btnOther.Enabled = True

            Session("ClientMode") = ""


            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), _
            "Alert Message1", "<script language=Javascript>window.status='Data Saved Successfully.'; </script>")

            'Added the code for the Auto Add Project if its Checked
            If chkAutoAdd.Checked = True Then
                ' When the project check fails, the client is already saved, but the form is not
                ' reset, so the project fields can be corrected.
                If ChkNewProjValues() = True Then
                    fp_AutoAddNewProject()
                    ' The value of the posted form field Hidden2 is passed straight through.
                    fp_UpdateInactiveClientProjects(Request.Form("Hidden2"))
                    chkAutoAdd.Checked = False
                    ' The project fields are cleared before fp_ClickNew so a later save does not
                    ' reuse them.
                    txtProjCode.Text = ""
                    txtProjPhase.Text = ""
                    txtcProjectID.Text = ""
                    fp_ClickNew()
                Else : Exit Sub
                End If
            Else : fp_ClickNew()
            End If

            Exit Sub


        Catch ex As Exception

            ' A single generic alert covers every failure, so the cause is not shown to the user.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", _
                "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
            Exit Sub
        Finally
            'Clearing Variables.
            lsServiceGroup = Nothing
            ' These assignments only release the local strings. Nothing else reads them.
            Sql = Nothing
            lsSC = Nothing
            f_dateClientSince = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns True on a duplicate and clears the ID box. The count compares the trimmed ID. If the
    ''' query throws, the error is passed on to the caller, so the save does not go ahead.
    ''' </summary>
    Private Function ff_IsDuplicateClientID(ByVal NewClientID As String) As Boolean
        'Function to Check for duplicate ID value.
        Dim cmdDuplicate As OleDbCommand

        'validate for Duplicate ID 
        cmdDuplicate = New OleDbCommand("SELECT Count(*) FROM Client WHERE ClientID=?", Session("cnGlobal"))
        ' The ID is trimmed for the count only. The caller saves the untrimmed text.
        cmdDuplicate.Parameters.AddWithValue("?", Trim(NewClientID))
        Try

            ' Any count of 1 or more counts as a duplicate. With 0, the function returns False.
            If cmdDuplicate.ExecuteScalar > 0 Then 'Duplicate record!
                txtCliID.Text = ""

                ' RegisterStartupScript is used here, so the alert runs after the page's controls
                ' load, and the custom client label is shown twice in the message.
                Page.ClientScript.RegisterStartupScript(GetType(Client), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate " & Session("Client_CustomLabel") & " ID." & Session("Client_CustomLabel") & " ID must be a unique value.'); </script>")
                ff_IsDuplicateClientID = True
                Exit Function
            End If
            ff_IsDuplicateClientID = False
        Catch ex As Exception
            Throw
        Finally
            cmdDuplicate.Dispose()
            cmdDuplicate = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when auto-add is checked and the values pass. An unchecked box, or an
    ''' exception, which is swallowed, leaves the default False. Passing False for displayMsg checks
    ''' silently.
    ''' </summary>
    Private Function ChkNewProjValues(Optional ByVal displayMsg As Boolean = True) As Boolean

        Dim strMsg As String

        Try

            ' The check fails if the project code is blank, or if both the copy-from project ID
            ' and the manager are blank.
            If Me.chkAutoAdd.Checked = True And (txtProjCode.Text.Trim = "" Or (txtcProjectID.Text = "" And txtcClientManager.Text = "")) Then
                If txtProjCode.Text.Trim = "" Then
                    ' The \n sequences go into the JavaScript string, so they become line breaks
                    ' in the alert.
                    strMsg = "You have chosen to create a new " & Session("gs_Project_CusLabels_0") & " for this " & Session("Client_CustomLabel") & " automatically. This \n"
                    strMsg = strMsg & "operation cannot be completed if the " & Session("gs_Project_CusLabels_0") & " Code / " & Session("gs_Project_CusLabels_0") & " ID are left blank. \n"
                    If displayMsg Then
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('" & strMsg & "'); </script>")
                    End If
                Else
                    strMsg = "You have chosen to create a new " & Session("gs_Project_CusLabels_0") & " for this " & Session("Client_CustomLabel") & " automatically. This "
                    strMsg = strMsg & "operation cannot be completed without specifying the " & Session("Client_CustomLabel") & " Manager. "
                    strMsg = strMsg & "Please select the " & Session("Client_CustomLabel") & " Manager, who will be assigned as the Manager "
                    strMsg = strMsg & "of this  " & Session("gs_Project_CusLabels_0") & ". Alternatively you can select the Copy From " & Session("gs_Project_CusLabels_0") & " where "
                    strMsg = strMsg & "from the details will be copied for this " & Session("gs_Project_CusLabels_0")
                    If displayMsg Then
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('" & strMsg & "'); </script>")
                    End If
                End If
                ChkNewProjValues = False
            ElseIf txtProjCode.Text.Trim.Length + txtProjPhase.Text.Trim.Length > 64 Then
                If displayMsg = True Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('The length of " & Session("gs_Project_CusLabels_0") & " code and phase cannot be more that 64 characters.'); </script>")
                End If
                ChkNewProjValues = False
            ElseIf chkAutoAdd.Checked Then
                ' The project ID and the manager are copied untrimmed, while the other values are
                ' trimmed.
                f_strcmbProj = txtcProjectID.Text
                f_strProjectManger = txtcClientManager.Text
                f_strProjCode = txtProjCode.Text.Trim
                f_strProjPhase = txtProjPhase.Text.Trim
                f_strCliID = txtCliID.Text.Trim
                f_strCliCo = txtCliCo.Text.Trim
                f_strCliSt = txtCliSt.Text.Trim
                f_strCliCity = txtCliCity.Text.Trim
                f_strCliState = txtCliState.Text.Trim
                f_strCliZip = txtCliZip.Text.Trim
                f_strCliMgr = txtcClientManager.Text
                ' The f_ fields hold this form's values only after a True result. Callers such as
                ' fp_SaveRecord rely on that order.
                ChkNewProjValues = True
            End If

        Catch ex As Exception

        Finally
        End Try
    End Function
End Class
