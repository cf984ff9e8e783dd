#Region "Imports"
Imports System.Data.OleDb
Imports System.Globalization
Imports WebSuite.ClientFunc
Imports WebSuite.Names
Imports System.Web.UI.WebControls

#End Region


Partial Public Class Client
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '*************************************************************************************************
    '*
    '* DESC     : Updates new Client Details into db. 
    '* RETURNS  :	
    '* CALLED BY: btnUpdate_Click()
    '* CREATED  : 
    '* MODIFIED : 3/11/2002 Modified for implementing the Tax table.
    '**************************************************************************************

    Private Sub fp_Update()
        Dim lsSQL As String = String.Empty
        Dim lsDate As String = String.Empty
        Dim lCommand As OleDbCommand = Nothing
        Dim TermID, CurrencyID As Guid
        Try
            ' The five Other text boxes and the five type names in lsType are paired by index, so
            ' entry 0 of each array describes txtOther1. Both arrays must keep the same length and
            ' order for fp_ValidateClientOther to check each box against its own type.
            Dim lotxt As TextBox() = New TextBox(4) {txtOther1, txtOther2, txtOther3, txtOther4, txtOther5}
            Dim lsType(4) As String
            ' Each OtherNType key must already be in Session; a missing key makes ToString throw,
            ' and the Catch below turns that into the generic error alert and stops the update.
            lsType(0) = Session("Other1Type").ToString()
            lsType(1) = Session("Other2Type").ToString()
            lsType(2) = Session("Other3Type").ToString()
            lsType(3) = Session("Other4Type").ToString()
            lsType(4) = Session("Other5Type").ToString()
            ' On a failed check, fp_ValidateClientOther has already registered its own alert and
            ' cleared the bad box, so this method only returns and never reaches the database.
            If Not fp_ValidateClientOther(lotxt, lsType) Then
                Exit Sub
            End If
            ' If any one date dropdown is left on its placeholder (MM, DD, YYYY) or is empty, the
            ' whole date falls back to today. For example, month 03, day DD and year 2010 stores
            ' today's day, month and year, not a partial date.
            If cmbMonth.SelectedItem.Text = "MM" Or cmbDay.SelectedItem.Text = "DD" Or cmbYear.SelectedItem.Text = "YYYY" Or cmbMonth.SelectedItem.Text = "" Or cmbDay.SelectedItem.Text = "" Or cmbYear.SelectedItem.Text = "" Then
                Session("ClientDay") = Today.Day
                Session("ClientMonth") = Today.Month
                Session("ClientYear") = Today.Year
            Else
                Session("ClientDay") = cmbDay.SelectedValue
                Session("ClientMonth") = cmbMonth.SelectedValue
                Session("ClientYear") = cmbYear.SelectedValue
            End If
            ' This second test works on the values stored in Session and formats the date through
            ' gf_ConvertDateToString, using today's parts if any placeholder text reached Session.
            ' lsDate is then carried into the second Try block.
            If Session("ClientMonth").ToString = "MM" Or Session("ClientDay").ToString = "DD" Or Session("ClientYear").ToString = "YYYY" Then
                lsDate = gf_ConvertDateToString(System.DateTime.Today.Day, System.DateTime.Today.Month, System.DateTime.Today.Year)
            Else
                lsDate = gf_ConvertDateToString(Session("ClientDay"), Session("ClientMonth"), Session("ClientYear"))
            End If
        Catch ex As Exception
            ' Any failure in validation or date preparation shows this alert and returns before
            ' the second block, so no SQL is built or run.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while Updating data.' ); </script>")
            Exit Sub
        End Try
        ' The UPDATE is built one column at a time. Text fields are written inline after
        ' gf_CleanString, gf_CleanPhoneNumber or quote doubling. Status, ClientMainSalt,
        ' MainExpenseTax, MainServiceTax and ClientID are positional ? parameters.
        Try
            lsSQL = "UPDATE Client SET "
            ' Jet delimits date literals with #, and every other provider gets single quotes. The
            ' Jet branch ends each piece with ", " and the other branch with ",". Both are valid
            ' separators.
            If UCase(Session("gs_DataProvider")) = "JET" Then
                ' CDate parses lsDate back into a Date before MakeUSDATE formats it. LastUpdated
                ' is the current local time converted to UTC, passed with True as MakeUSDATE's
                ' second argument.
                lsSQL = lsSQL & "ClientSince = #" & MakeUSDATE(CDate(lsDate)) & "#, "
                lsSQL = lsSQL & "LastUpdated = #" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#, "
            Else
                lsSQL = lsSQL & "ClientSince = '" & MakeUSDATE(CDate(lsDate)) & "',"
                lsSQL = lsSQL & "LastUpdated = '" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "',"
            End If
            lsSQL = lsSQL & "ClientCompany = '" & gf_CleanString(txtCliCo.Text) & "', "
            lsSQL = lsSQL & "ClientStreet = '" & gf_CleanString(txtCliSt.Text) & "', "
            lsSQL = lsSQL & "ClientStreet2 = '" & gf_CleanString(txtStreet2.Text) & "', "
            lsSQL = lsSQL & "ClientCity = '" & gf_CleanString(txtCliCity.Text) & "', "
            lsSQL = lsSQL & "ClientState = '" & gf_CleanString(txtCliState.Text) & "', "
            lsSQL = lsSQL & "ClientCountry = '" & gf_CleanString(txtCliCountry.Text) & "', "
            lsSQL = lsSQL & "ClientEmail = '" & gf_CleanString(txtCliEmail.Text) & "', "
            lsSQL = lsSQL & "ClientURL = '" & gf_CleanString(txtCliWeb.Text) & "', "
            lsSQL = lsSQL & "ClientOther1 = '" & gf_CleanString(txtOther1.Text) & "', "
            lsSQL = lsSQL & "ClientOther2 = '" & gf_CleanString(txtOther2.Text) & "', "
            lsSQL = lsSQL & "ClientZip = '" & gf_CleanPhoneNumber(txtCliZip.Text) & "', "
            lsSQL = lsSQL & "ClientPhone = '" & gf_CleanPhoneNumber(txtCliPhone.Text) & "', "
            lsSQL = lsSQL & "ClientFax = '" & gf_CleanPhoneNumber(txtCliFax.Text) & "', "
            lsSQL = lsSQL & "ClientFedID = '" & gf_CleanPhoneNumber(txtCliFedId.Text) & "', "
            ' ClientMemo and EmployeeID do not go through gf_CleanString. They only have single
            ' quotes doubled, so O'Brien becomes O''Brien inside the literal.
            lsSQL = lsSQL & "ClientMemo = '" & txtCliMemo.Text.Replace("'", "''") & "', "
            ' This is the first positional placeholder. OleDb binds by order, not by name, so it
            ' takes the first AddWithValue below, cmbClientStatus.
            lsSQL = lsSQL & "Status = ?, "
            lsSQL = lsSQL & "EmployeeID = '" & txtcClientManager.Text.Replace("'", "''") & "', "
            ' This is the second placeholder, bound to ddClientSalute.SelectedValue.
            lsSQL = lsSQL & "ClientMainSalt = ?, " 'Textbox changed to combo box.
            lsSQL = lsSQL & "ClientFName = '" & gf_CleanString(txtFName.Text) & "', "
            lsSQL = lsSQL & "ClientMI = '" & gf_CleanString(txtMI.Text) & "', "
            lsSQL = lsSQL & "ClientLName = '" & gf_CleanString(txtLastName.Text) & "', "
            lsSQL = lsSQL & "ClientMainExt = '" & gf_CleanString(txtExt.Text) & "', "
            lsSQL = lsSQL & "ClientMainPhone = '" & gf_CleanPhoneNumber(txtPhone.Text) & "', "
            lsSQL = lsSQL & "MobileNumber = '" & gf_CleanPhoneNumber(txtMobile.Text) & "', "
            lsSQL = lsSQL & "ClientMainFax = '" & gf_CleanPhoneNumber(txtFax.Text) & "', "
            ' The selected term and currency names are kept in Session and then turned into IDs by
            ' the two lookups below.
            Session("Clie_TermName") = ddClientTerm.SelectedValue.ToString()
            Session("Clie_CurrencyCountry") = ddClientCurrency.SelectedValue.ToString()
            Dim lCom As OleDbCommand = Nothing
            Dim Name As String
            Dim loID As Object
            ' Both IDs start as DBNull. A blank selection, or a name with no matching row,
            ' therefore leaves that column out of the UPDATE, and the stored value stays as it
            ' was.
            Session("Clie_TermID") = DBNull.Value
            Session("Clie_CurrencyID") = DBNull.Value
            ' An empty term name skips the lookup entirely.
            If Session("Clie_TermName") <> "" Then
                Try
                    Name = "Select TermID from TermsTable where Name = ?"
                    ' ExecuteScalar returns the first column of the first row. No row gives
                    ' Nothing and a NULL gives DBNull, and both leave Clie_TermID as DBNull.
                    lCom = New OleDbCommand(Name, Session("cnGlobal"))
                    lCom.Parameters.AddWithValue("?", Session("Clie_TermName"))
                    loID = lCom.ExecuteScalar()
                    If loID IsNot Nothing AndAlso Not IsDBNull(loID) Then
                        ' The returned Object is converted to a Guid on assignment, then kept in
                        ' Session as its string form for the SQL text below.
                        TermID = loID
                        Session("Clie_TermID") = TermID.ToString()
                    End If
                Catch
                    ' Rethrowing sends a lookup failure to the outer Catch, which shows the
                    ' generic alert. The Finally still disposes the command.
                    Throw
                Finally
                    lCom.Dispose()
                    lCom = Nothing
                End Try
            End If
            ' The currency lookup mirrors the term lookup, matching CurrencyMultiplier rows on
            ' Country.
            If Session("Clie_CurrencyCountry") <> "" Then
                Try
                    Name = "Select CurrencyID from CurrencyMultiplier where Country = ?"
                    lCom = New OleDbCommand(Name, Session("cnGlobal"))
                    lCom.Parameters.AddWithValue("?", Session("Clie_CurrencyCountry"))
                    loID = lCom.ExecuteScalar()
                    If loID IsNot Nothing AndAlso Not IsDBNull(loID) Then
                        CurrencyID = loID
                        Session("Clie_CurrencyID") = CurrencyID.ToString()
                    End If
                Catch
                    Throw
                Finally
                    lCom.Dispose()
                    lCom = Nothing
                End Try
            End If
            ' The TermID column appears only when a Guid was found. SQL Server gets it as a quoted
            ' '{...}' string, and other providers get a bare {...} Guid literal.
            If Not IsDBNull(Session("Clie_TermID")) Then
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    lsSQL = lsSQL & "TermID = '{" & Session("Clie_TermID").ToString() & "}', "
                Else
                    lsSQL = lsSQL & "TermID = {" & Session("Clie_TermID").ToString() & "}, "
                End If
            End If
            ' CurrencyID follows the same rule: it is omitted when no ID was found and quoted only
            ' for the SQL provider.
            If Not IsDBNull(Session("Clie_CurrencyID")) Then
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    lsSQL = lsSQL & "CurrencyID = '{" & Session("Clie_CurrencyID").ToString() & "}', "
                Else
                    lsSQL = lsSQL & "CurrencyID = {" & Session("Clie_CurrencyID").ToString() & "}, "
                End If
            End If
            lsSQL = lsSQL & "ClientOther3 = '" & gf_CleanString(txtOther3.Text) & "', "
            lsSQL = lsSQL & "ClientOther4 = '" & gf_CleanString(txtOther4.Text) & "', "
            lsSQL = lsSQL & "ClientOther5 = '" & gf_CleanString(txtOther5.Text) & "', "
            ' These are the third and fourth placeholders, bound in this order to the
            ' MainExpenseTax and MainServiceTax text boxes.
            lsSQL = lsSQL & "MainExpenseTax = ?, "
            lsSQL = lsSQL & "MainServiceTax = ?, "
            ' Converting a Boolean to Short in VB gives -1 for True and 0 for False. A checked box
            ' is therefore written as -1 and an unchecked one as 0.
            lsSQL = lsSQL & "NoTax = " & CType(chkTaxExempted.Checked, Short) & ", "
            lsSQL = lsSQL & "Joint_Invoice = " & CType(chkJointInvoice.Checked, Short) & ", "
            lsSQL = lsSQL & "Email_Invoice = " & CType(chkEmailInvoice.Checked, Short) & ", "

            ' MessageOnInvoice is cut to 255 characters before cleaning. The text box itself is
            ' shortened too, so the page shows what was stored.
            If txtMsgOnInvoice.Text.Length > 255 Then txtMsgOnInvoice.Text = txtMsgOnInvoice.Text.Substring(0, 255)
            ' MessageOnInvoice is the last column and has no trailing comma, so it must stay last
            ' or the SET list breaks.
            lsSQL = lsSQL & "MessageOnInvoice = '" & gf_CleanString(txtMsgOnInvoice.Text) & "' "
            ' This final placeholder takes the ClientID from Session, which selects the one client
            ' row to change.
            lsSQL = lsSQL + " WHERE ClientID = ?;"

            lCommand = New OleDbCommand(lsSQL, Session("cnGlobal"))
            ' The five AddWithValue calls must match the order of the ? marks in lsSQL: status,
            ' salutation, expense tax, service tax, client ID. A new ? column needs its parameter
            ' inserted at the matching position.
            lCommand.Parameters.AddWithValue("?", cmbClientStatus.SelectedValue)
            lCommand.Parameters.AddWithValue("?", ddClientSalute.SelectedValue)
            lCommand.Parameters.AddWithValue("?", Me.MainExpenseTax.Text)
            lCommand.Parameters.AddWithValue("?", Me.MainServiceTax.Text)
            lCommand.Parameters.AddWithValue("?", Convert.ToString(Session("cClientID")))
            lCommand.ExecuteNonQuery()
            ' A failure while writing the event log is swallowed, so an update that has already
            ' run is not reported as an error.
            Try   ' for knowing the logon machine
                WriteToEventLogFile(Session("gs_UserID").ToString(), "Client", "Modify", CStr(Session("cClientID")))
            Catch Exc As Exception
            End Try


            ' A checked auto-add with a blank project code alerts and exits before the
            ' inactive-project update and the success message. The client row has already been
            ' saved by this point.
            If chkAutoAdd.Checked And txtProjCode.Text = "" Then
                ' Alert box
                Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('You have chosen to create a new Project for this client automatically. This operation can not be completed if the Project Code is blank.'); </script>")
                Exit Sub
            ElseIf chkAutoAdd.Checked = True AndAlso ChkNewProjValues(True) = True Then
                fp_AutoAddNewProject()
                chkAutoAdd.Checked = False
                txtProjCode.Text = ""
                txtProjPhase.Text = ""
            End If

            'Code to update inactive for all projects under this Client. 
            fp_UpdateInactiveClientProjects(Request.Form("Hidden1"))
            ' Success is shown only in the browser status bar, not as an alert. Every block here
            ' uses the key "Alert Message", and ClientScriptManager ignores a second block
            ' registered with the same type and key.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript>window.status='Data Updated Successfully';</script>")
        Catch e As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while Updating data.' ); </script>")
        Finally
            ' lCommand is disposed only if it was created, because a failure can happen while the
            ' SQL string is still being built.
            lsSQL = Nothing
            lsDate = Nothing
            If lCommand IsNot Nothing Then lCommand.Dispose()
            lCommand = Nothing
        End Try
    End Sub 'fp_Update


    '-----------------------------------------------------------------------------
    '*
    '*Description	: Retrieving the Main Service Tax and Main Expense Tax values from the company table
    '*                
    '*Created       : 2/27/2002  
    '*Called By	: fp_DisplayData()
    '*
    '-----------------------------------------------------------------------------

    Private Sub fpgetMET_MST()
        ' Both tax values are reset to 0 before the reads, so nothing left over from an earlier
        ' request remains if a query returns NULL.
        Session("ClieMainServiceTax") = 0
        Session("ClieMainExpenseTax") = 0

        Dim lCommand As OleDbCommand = Nothing
        Dim lsSQL As String = String.Empty

        Try
            ' ExecuteScalar takes the first row's MainServiceTax only. If company holds several
            ' rows, the others are ignored.
            lsSQL = "SELECT MainServiceTax FROM company;"

            lCommand = New OleDbCommand(lsSQL, Session("cnGlobal"))
            Session("ClieMainServiceTax") = lCommand.ExecuteScalar
        Catch e As Exception
            Throw e

        Finally
            lCommand.Dispose()
            lCommand = Nothing


        End Try

        ' A NULL column value becomes 0. An empty company table instead leaves Nothing, which
        ' IsDBNull does not match.
        If IsDBNull(Session("ClieMainServiceTax")) Then
            Session("ClieMainServiceTax") = 0
        End If

        Try
            ' MainExpenseTax is read in its own query after the service tax and is defaulted to 0
            ' in the same way.
            lsSQL = "SELECT MainExpenseTax FROM company;"
            lCommand = New OleDbCommand(lsSQL, Session("cnGlobal"))
            Session("ClieMainExpenseTax") = lCommand.ExecuteScalar
        Catch e As Exception
            Throw e
        Finally
            lCommand.Dispose()
            lCommand = Nothing
        End Try

        If IsDBNull(Session("ClieMainExpenseTax")) Then
            Session("ClieMainExpenseTax") = 0
        End If

    End Sub

    '*************************************************************************************************
    '*
    '* DESC     : Function Check required fields filled. 
    '* RETURNS  : Returns true if all the required fields specified are present. 
    '*            Else returns false.
    '* CALLED BY: fp_Add()
    '* CREATED  : 10/27/01
    '* MODIFIED : 09/06/03
    '* 	           Shifted code for checking date within range to mdlGProc.gf_ValidDate
    '*************************************************************************************************
    Private Function ff_RequiredFieldsExists() As Boolean
        ' Trim makes an ID of only spaces count as blank. RegisterStartupScript places the alert
        ' at the end of the form, so it runs once the page has loaded.
        If Trim(txtCliID.Text) = "" Then
            Page.ClientScript.RegisterStartupScript(GetType(Client), "Alert Message", "<script language=Javascript> alert('Client ID is a required field and cannot be left blank.'); </script>")
            Return False
        Else : Return True
        End If
    End Function '--Function CheckMandatoryFields


    '*************************************************************************************************
    '*
    '* DESC     : Following function validates "Textbox" objects named txtOther1 to txtOther at client's related information.   
    '*            Client's other information is validated based on type(i.e.,text object) entered in chart field maintenance. 
    '*            The type can be text,numeric, date or Currency. All these are validated at client as well as server-side.
    '* RETURNS  : Returns true if all the other information is valid. 
    '*            Else returns false.
    '* CALLED BY: fp_Add() and fp_Update
    '* CREATED  : 10/27/01
    '* MODIFIED : 09/09/03
    '*				Modified function.
    '* MODIFIED : 10/4/2001
    '*           Modified  the  server  side vaidation for other Information.
    '*  			Replaced the code.
    '*************************************************************************************************

    Private Function fp_ValidateClientOther(ByVal txtOther() As TextBox, ByVal othertype() As String) As Boolean
        Try
            Dim liCount As Int16
            Dim lstroct As String
            ' The boxes are walked in order and the loop stops at the first invalid one, so a
            ' single submit shows only one alert even when several boxes are wrong.
            For liCount = 0 To txtOther.Length - 1
                ' Empty boxes are skipped whatever their type, so no Other field is required. The
                ' type match ignores case because of ToUpper, and any type other than NUMERIC,
                ' DATE or CURRENCY accepts any text.
                If txtOther(liCount).Text <> "" Then
                    lstroct = othertype(liCount).ToUpper
                    If lstroct = "NUMERIC" Then
                        ' Alert box
                        If Not IsNumeric(txtOther(liCount).Text.Trim) Then
                            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Please enter a valid Numeric Value.'); </script>")
                            ' Return false in case of error
                            txtOther(liCount).Text = ""
                            ' The bad box has already been cleared, so the user re-enters it and
                            ' the invalid text is never saved by fp_Update.
                            Return False
                        End If
                    ElseIf lstroct = "DATE" Then
                        ' Alert box
                        If Not IsDate(txtOther(liCount).Text.Trim) Then
                            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Please enter a valid Date.'); </script>")
                            ' Return false in case of error
                            txtOther(liCount).Text = ""
                            Return False
                        End If
                    ElseIf lstroct = "CURRENCY" Then
                        ' Alert box
                        Try
                            ' Currency input is parsed with NumberStyles.Currency under the
                            ' current culture and then reformatted with Format "Currency". Under
                            ' en-US, "$1,234.5" becomes 1234.5 and is written back as "$1,234.50",
                            ' which is the text fp_Update saves.
                            txtOther(liCount).Text = Convert.ToString(Double.Parse(txtOther(liCount).Text.Trim(), NumberStyles.Currency))
                            txtOther(liCount).Text = Format(txtOther(liCount).Text.Trim(), "Currency")
                        Catch ex As Exception
                            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Please enter a valid Currency Value. '); </script>")
                            txtOther(liCount).Text = ""
                            Return False
                        End Try
                    End If
                End If
            Next liCount

            Return True
        Catch e As Exception
            ' Unexpected errors go back to the caller. In fp_Update, that caller's Catch shows the
            ' generic alert.
            Throw e
        End Try
    End Function '--Function CheckClientOther

    Private Sub FindID()
        Try
            ' A blank sort field defaults to Client.ClientID. The sort field is also the column
            ' searched, so Find matches against whatever column the grid is sorted by.
            If Session("ClieSortField") = "" Then
                Session("ClieSortField") = "Client.ClientID"
            End If

            ' Quotes in the search text are doubled. The text sits inside LIKE '%...%', so it
            ' matches anywhere in the column.
            Dim lsFind As String = txtFind.Text.Replace("'", "''")
            If txtFind.Text <> "" Then
                ' The stored fragment starts with AND when chk_Status is checked and with WHERE
                ' otherwise. It is placed between fs_ClieSelect and fs_ClieOrderBy below, so it
                ' must suit whether that select already has a condition.
                If chk_Status.Checked Then
                    'Checking Active and Inactive Clients (bug #774).
                    Session("fs_ClieWhere") = " AND (" & Session("ClieSortField") & " Like '%" & lsFind & "%') "
                Else
                    Session("fs_ClieWhere") = " WHERE (" & Session("ClieSortField") & " Like '%" & lsFind & "%') "
                End If
            Else
                Session("fs_ClieWhere") = ""
            End If

            ' The count query always uses its own WHERE on Client, whatever chk_Status says. A
            ' blank search gives LIKE '%%', which counts every row with a non-null value in the
            ' column.
            Dim lCommand As OleDbCommand = New OleDbCommand("SELECT COUNT(*) FROM Client " & " WHERE (" & Session("ClieSortField") & " Like '%" & lsFind & "%') ", Session("cnGlobal"))
            Dim liRecords As Integer
            ' ExecuteScalar runs twice: once for the DBNull test and once to read the count.
            If Not IsDBNull(lCommand.ExecuteScalar()) Then
                liRecords = lCommand.ExecuteScalar()

                ' When nothing matches, the alert is shown and the grid is reloaded from the
                ' unfiltered select on page 0. Save and Update are disabled because no row is
                ' selected.
                If liRecords = 0 Then
                    lCommand.Dispose()

                    Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")

                    Session("fs_CliesSQL") = Session("fs_ClieSelect") & Session("fs_ClieOrderBy") & ";"

                    gridClient.CurrentPageIndex = 0
                    ' gf_GetDataTable loads from row 0, using the ddRows page size and the
                    ' MaximumRecords limit. dt is the class-level table handed to BindGrid.
                    dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_CliesSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)
                    BindGrid(gridClient, dt)
                    gridClient.SelectedIndex = -1

                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                    Exit Sub
                Else
                    ' VirtualItemCount is set from the match count so the grid's pager reflects
                    ' the filtered total rather than the rows loaded.
                    gridClient.VirtualItemCount = liRecords
                    Session("fs_CliesSQL") = Session("fs_ClieSelect") & Session("fs_ClieWhere") & Session("fs_ClieOrderBy") & ";"

                    gridClient.CurrentPageIndex = 0
                    dt = gf_GetDataTable(Session("cnGlobal"), Session("fs_CliesSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)
                    BindGrid(gridClient, dt)
                    gridClient.SelectedIndex = -1

                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                    cmdCancel.Enabled = True
                    lnkCancel.Enabled = True
                End If
            Else
                ' A DBNull count is treated as one record for the pager, and the same no-data
                ' alert is shown. The grid is not reloaded in this case.
                liRecords = 1
                gridClient.VirtualItemCount = liRecords
                gridClient.SelectedIndex = -1

                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
            End If
            ' The success path disposes the command here. The zero-count branch disposes earlier
            ' and exits.
            lCommand.Dispose()
        Catch e As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while searching data.' ); </script>")
        End Try
    End Sub

    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        ' The search box is cleared after FindID runs, so the next Find starts blank. Any error
        ' from SetGridEditMode is ignored.
        FindID()
        txtFind.Text = ""
        ' For single record editing
        Try
            SetGridEditMode()
        Catch
        End Try

    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        ' The image button and the link both open the same report through gp_OpenReport with
        ' identical arguments.
        gp_OpenReport("Client Master File(Details)", Session, Page, True, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Client Master File(Details)", Session, Page, True, False)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click
        ' Both help controls only reset ClientMode to blank.
        Session("ClientMode") = ""
    End Sub

    Private Sub lnkHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkHelp.Click
        Session("ClientMode") = ""
    End Sub

    Protected Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click

        ' After saving, the grid is repopulated from page 0. The client ID box stays locked once
        ' it holds a value, so a saved key cannot be edited here, and stays open while it is
        ' blank.
        fp_SaveRecord()
        fp_PopulateClientGrid(0, False)
        If txtCliID.Text = "" Then
            txtCliID.Enabled = True
        Else
            txtCliID.Enabled = False
        End If

    End Sub
End Class
