' Keeps the state of the manual invoice form. It totals the parallel line-item lists into the
' service, expense, tax, total and balance fields, shows retainer balances and the client address
' through the session's OleDb connection, and resets the form for a new invoice. Line items live
' in parallel lists read by a shared index, grown one slot at a time by fp_AddListEntry and
' emptied by fp_ResetGlobalVariables. Lookup tables are cached under session keys such as
' MInvdtInvoice, and fp_NewMInvoice clears those keys before repopulating the drop-downs so that
' they reload from the database. fp_NewMInvoice also returns time entries and expense logs in
' status L to N before the reset clears the flags that decide it.
Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Sums the line items that have an amount into a service bucket or an expense bucket by
    ''' fb_ExpFlag, then writes the formatted results to the form. Index i reads the same row from
    ''' every parallel list, so each list must be at least as long as fs_MIDescription.
    ''' </summary>
    Private Sub fp_CalcArrayTotsLoop()
        '********************************************************************
        'Purpose:   Calculate Totals from arrays
        'Inputs:    Global Arrays
        'Returns:   Nothing
        '********************************************************************
        Try
            Dim ls_Total As String
            Dim ls_SubTot As String
            Dim ls_TaxTot As Double
            Dim li_Tot As Double
            Dim ls_ServiceTaxTot As Double
            Dim ls_ExpTaxTot As Double
            Dim ls_SvcPctCmpTot As Double
            Dim ls_ExpPctCmpTot As Double
            Dim i As Int16
            ls_Total = "0"
            ls_SubTot = "0"
            ls_TaxTot = 0
            li_Tot = 0

            ls_ServiceTaxTot = 0
            ls_ExpTaxTot = 0
            ls_SvcPctCmpTot = 0
            ls_ExpPctCmpTot = 0

            For i = 0 To fs_MIDescription.Count - 1
                ' A row whose amount is still the empty string from fp_AddListEntry is left out of
                ' every total. A non-numeric amount makes CDbl throw, and the Catch then blanks
                ' the total labels.
                If CStr(fs_MIAmt(i)) <> "" Then

                    ls_Total = CStr(CDbl(ls_Total) + CDbl(fs_MIAmt(i)))
                    ' The subtotal and the service and expense amounts are built from
                    ' fd_MIPercentCompleteToTal, while fs_MIAmt only feeds ls_Total.
                    ls_SubTot = CDbl(ls_SubTot) + fd_MIPercentCompleteToTal(i)

                    ls_TaxTot = ls_TaxTot + fd_MITaxAmt(i)
                    li_Tot = li_Tot + fd_MITot(i)

                    If fb_ExpFlag(i) = True Then
                        ls_ExpPctCmpTot = ls_ExpPctCmpTot + fd_MIPercentCompleteToTal(i)
                        ls_ExpTaxTot = ls_ExpTaxTot + fd_MITaxAmt(i)
                    Else
                        ls_SvcPctCmpTot = ls_SvcPctCmpTot + fd_MIPercentCompleteToTal(i)
                        ls_ServiceTaxTot = ls_ServiceTaxTot + fd_MITaxAmt(i)
                    End If

                End If
            Next

            ' Tax is taken out of the running line total and the bucket tax sums are added back,
            ' so li_Tot ends equal to the sum of fd_MITot. For rows with totals 110 and 55 and
            ' taxes 10 and 5, 165 - 15 + 15 gives 165.
            li_Tot = li_Tot - ls_ServiceTaxTot
            li_Tot = li_Tot - ls_ExpTaxTot

            ls_TaxTot = ls_ServiceTaxTot + ls_ExpTaxTot
            li_Tot = li_Tot + ls_TaxTot

            ' Each Double goes through Decimal and text into FormatCurrency, which renders it in
            ' the current culture's currency format.
            txtServiceAmt.Text = FormatCurrency(CStr(CDec(ls_SvcPctCmpTot)), , , , )
            txtServiceTaxAmt.Text = FormatCurrency(CStr(CDec(ls_ServiceTaxTot)), , , , )
            txtExpAmt.Text = FormatCurrency(CStr(CDec(ls_ExpPctCmpTot)), , , , )
            txtExpTaxAmt.Text = FormatCurrency(CStr(CDec(ls_ExpTaxTot)), , , , )

            lblsubtotal.Text = FormatCurrency(CDbl(ls_SubTot), , , , )
            lblTaxTot.Text = FormatCurrency(ls_TaxTot, , , , )

            ' A blank adjustment field becomes 0 before formatting, so the CDbl calls below get a
            ' number. The fields are rewritten in currency form, which CDbl reads back under the
            ' same culture.
            If mskMisc.Text.Trim = "" Then mskMisc.Text = 0
            mskMisc.Text = FormatCurrency(mskMisc.Text, , , , )

            If mskDisc.Text.Trim = "" Then mskDisc.Text = 0
            mskDisc.Text = FormatCurrency(mskDisc.Text, , , , )

            If mskRetainer.Text.Trim = "" Then mskRetainer.Text = 0
            mskRetainer.Text = FormatCurrency(mskRetainer.Text, , , , )

            If mskPaidToday.Text.Trim = "" Then mskPaidToday.Text = 0
            mskPaidToday.Text = FormatCurrency(mskPaidToday.Text, , , , )

            lblTotal.Text = FormatCurrency(li_Tot + CDbl(mskMisc.Text) - CDbl(mskDisc.Text) - CDbl(mskRetainer.Text), , , , )
            lblBalDue.Text = FormatCurrency(CDbl(lblTotal.Text) - CDbl(mskPaidToday.Text), , , , )
        Catch ex As Exception
            ' Any failure in the loop or in parsing blanks only these two labels. Fields already
            ' written above keep their new values.
            lblTotal.Text = ""
            lblBalDue.Text = ""

        End Try
    End Sub

    ''' <summary>
    ''' Shows the project retainer still available and the client retainer balance. Each is the
    ''' payments recorded with invoice number '0' minus the amounts applied: PRA for the project,
    ''' CRA for the client. The client ID comes from the session's cached project table, so that
    ''' table must already be loaded.
    ''' </summary>
    Private Sub fp_ShowAvailableRetainer()
        '********************************************************************
        'Purpose:   Calculate Retainer amount available
        '           Considers both client and project retainers
        'Inputs:
        'Returns:   Nothing
        '********************************************************************
        Dim cmd As New OleDb.OleDbCommand

        Try

            ' Without a project there is nothing to look up, and both retainer fields keep their
            ' current text.
            If txtProjectID.Text.Trim = "" Then Exit Sub

            Dim ls_ProjId As String
            Dim ls_ClientId As String
            ls_ProjId = txtProjectID.Text.Trim

            Dim RowArray() As Data.DataRow
            ' Single quotes are doubled because the ID is placed inside a DataTable.Select filter
            ' literal. When no row matches, RowArray(0) throws and the empty Catch leaves both
            ' fields unchanged.
            RowArray = CType(Session("MInvdtProject"), DataTable).Select("ProjectID='" & ls_ProjId.Replace("'", "''") & "'")
            ls_ClientId = RowArray(0).Item("ClientID")

            Dim li_RetainerPaidForProject As Double
            Dim li_RetAppProject As Double
            Dim li_RetainerPaidForClient As Double
            Dim li_RetAppClient As Double

            With cmd
                .Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)
                .CommandType = CommandType.Text

                Dim lsSQL As String
                '01. Amount spent on project
                lsSQL = "SELECT  Sum(TransactionPayAmtApplied) AS RetPaid "
                lsSQL = lsSQL & " From TransactionTable "
                lsSQL = lsSQL & " WHERE TransactionTable.TransactionInvNum = '0' GROUP BY TransactionTable.ProjectID"
                lsSQL = lsSQL & " HAVING (((TransactionTable.ProjectID)= ?));"

                .CommandText = lsSQL
                ' The one command is reused for all four queries, so its parameters are cleared
                ' each time. OleDb binds the ? markers by position, not by name.
                .Parameters.Clear()
                .Parameters.AddWithValue("?", ls_ProjId)

                ' A project with no matching rows gets no group back, so ExecuteScalar gives
                ' Nothing rather than DBNull. IsDBNull is False for Nothing and CDbl turns Nothing
                ' into 0, so both paths end at 0. Each ExecuteScalar call runs the query again.
                If Not IsDBNull(.ExecuteScalar) Then
                    li_RetainerPaidForProject = CDbl(.ExecuteScalar)
                Else
                    li_RetainerPaidForProject = 0
                End If

                '02. Amount Applied
                lsSQL = "SELECT Sum(TransactionTable.PRA) "
                lsSQL = lsSQL & "AS RetAmtApplied From TransactionTable "
                lsSQL = lsSQL & "WHERE "
                lsSQL = lsSQL & " (((TransactionTable.ProjectID)= ?));"
                .CommandText = lsSQL
                .Parameters.Clear()
                .Parameters.AddWithValue("?", ls_ProjId)

                If Not IsDBNull(.ExecuteScalar) Then
                    li_RetAppProject = CDbl(.ExecuteScalar)
                Else
                    li_RetAppProject = 0
                End If

                '03. Amount spent on client retainer
                lsSQL = "SELECT  Sum(TransactionPayAmtApplied) AS RetPaid "
                lsSQL = lsSQL & "FROM TransactionTable "
                lsSQL = lsSQL & "WHERE (TransactionTable.TransactionInvNum = '0') "
                ' Client retainer payments are the rows for this client stored against the literal
                ' project ID {CLIENT RETAINER}.
                lsSQL = lsSQL & "AND (TransactionTable.ClientID = ?) "
                lsSQL = lsSQL & "AND (ProjectID = '{CLIENT RETAINER}');"
                .CommandText = lsSQL
                .Parameters.Clear()
                .Parameters.AddWithValue("?", ls_ClientId)

                If Not IsDBNull(.ExecuteScalar) Then
                    li_RetainerPaidForClient = CDbl(.ExecuteScalar)
                Else
                    li_RetainerPaidForClient = 0
                End If

                '04. Amount applied from client retainer
                lsSQL = "SELECT Sum(TransactionTable.CRA) "
                lsSQL = lsSQL & "AS RetAmtApplied From TransactionTable "
                lsSQL = lsSQL & "WHERE "
                lsSQL = lsSQL & " (((TransactionTable.ClientID)= ?));"
                .CommandText = lsSQL
                .Parameters.Clear()
                .Parameters.AddWithValue("?", ls_ClientId)

                If Not IsDBNull(.ExecuteScalar) Then
                    li_RetAppClient = CDbl(.ExecuteScalar)
                Else
                    li_RetAppClient = 0
                End If
            End With

            ' For example, 1000 paid toward the project with 400 applied through PRA shows 600
            ' available.
            Dim li_RetAppCom As Double = li_RetainerPaidForProject - li_RetAppProject
            txtRetAva.Text = FormatCurrency(li_RetAppCom, , , , )

            '***** Client Retainer
            txtClientRetainer.Text = FormatCurrency(CStr(li_RetainerPaidForClient - li_RetAppClient), , , , )
        Catch ex As Exception

        Finally
            ' Dispose runs on every path, including the early Exit Sub, and leaves the shared
            ' session connection open for other methods.
            cmd.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Choosing an estimate rebuilds the invoice from it, passing the trimmed selected value.
    ''' </summary>
    Protected Sub ddEstimate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddEstimate.SelectedIndexChanged
        Call fp_CreateInvFromEstimate(ddEstimate.SelectedValue.Trim)
    End Sub

    ''' <summary>
    ''' Session keys supply these labels. There is no Try here, so a missing key hit by ToString
    ''' throws a NullReferenceException to the caller.
    ''' </summary>
    Private Sub fp_MICustomLabels()
        '********************************************************************
        'Purpose:   Replace standard labels with custom labels
        'Inputs:    null
        'Returns:   Nothing
        '********************************************************************

        lblProjectID.Text = Session("gs_Project_CusLabels_0").ToString & " ID:"
        lblBudget.Text = Session("Budget_CustomLabel")
        lblEstimate.Text = Session("Estimate_CustomLabel")

        Label4.Text = Session("gs_Project_CusLabels_0").ToString & " Retainer"
        Label15.Text = Session("Client_CustomLabel").ToString & " Retainer"


    End Sub

    ''' <summary>
    ''' Empties every line-item list and per-invoice field. With TEEditFlag True, the time-entry and
    ''' expense-log flags and counters are kept, so a later fp_ProcessTEELforN still knows whether
    ''' rows in status L must go back to N.
    ''' </summary>
    Private Sub fp_ResetGlobalVariables(Optional ByVal TEEditFlag As Boolean = False)

        fg_TermID = System.Guid.Empty
        fg_CurID = System.Guid.Empty
        fi_RowNum = 0
        fi_LastRowNum = 0

        fs_MIDescription.Clear()
        fs_MIAmt.Clear()
        fs_MITotalAmt.Clear()
        fd_MITax.Clear()
        fs_PercentComplete.Clear()
        fd_MITaxAmt.Clear()
        fd_MITot.Clear()
        fd_MIPercentCompleteToTal.Clear()
        fb_ExpFlag.Clear()
        fb_Memo.Clear()
        fs_ItemID.Clear()
        fs_ItemType.Clear()

        ' These fields return to Nothing, and fp_NewMInvoice sets the tax and total strings to "0"
        ' after calling this method.
        fs_CurrTaxAmt = Nothing
        fs_CurrTotal = Nothing
        fi_CurrentPRA = Nothing
        fi_CurrentCRA = Nothing
        fs_CurrClientID = Nothing
        fg_CurrTransID = Nothing
        fs_CurrCliConID = Nothing

        fb_IsInvByEstimate = False
        fb_IsInvByBudget = False

        If Not TEEditFlag Then
            fb_IsTEELEdited = False
            fi_CurrTEProcessed = 0
            fi_CurrExpProcessed = 0

            fb_TEDetailsClicked = False
            fb_ELDetailsClicked = False
        End If
        li_RetAvail = Nothing

    End Sub


    ''' <summary>
    ''' Appends one default slot to each parallel list, so a new row has the same index in all of
    ''' them. The empty fs_MIAmt keeps the row out of fp_CalcArrayTotsLoop until an amount is
    ''' entered.
    ''' </summary>
    Private Sub fp_AddListEntry()
        '********************************************************************
        'Purpose:   Add a list entry
        'Inputs:    null
        'Returns:   Nothing
        '********************************************************************
        fs_MIDescription.Add("")
        fs_MIAmt.Add("")
        fs_PercentComplete.Add("")
        fd_MITax.Add(0)
        fd_MITaxAmt.Add(0)
        fd_MITot.Add(0)
        fd_MIPercentCompleteToTal.Add(0)
        fb_ExpFlag.Add(False)
        fb_Memo.Add("")
        fs_ItemID.Add("")
        fs_ItemType.Add("")

    End Sub


    ''' <procedure>fp_GetClientInfo</procedure>
    '''<summary>
    ''' Look up client info and display it
    ''' </summary>
    '''<purpose>
    '''Inputs: Client ID
    '''Returns:
    '''</purpose>
    Private Sub fp_GetClientInfo(ByRef ClientID As String, ByRef CliConID As String)

        Dim MyReader As OleDb.OleDbDataReader = Nothing
        Dim myCmd As New OleDb.OleDbCommand
        Dim lsSQL As String

        Dim lsCName, lsCAdr, lsTemp, lsCompany As String

        Try
            myCmd.CommandType = CommandType.Text
            myCmd.Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)

            ' A blank contact ID reads the client's own address. Otherwise the matching contact
            ' row is read, with its columns aliased to the client names so the reading loop below
            ' serves both. Strings.Trim returns an empty string for Nothing, so a missing contact
            ' ID takes the client path.
            If Strings.Trim(CliConID) = "" Then
                lsSQL = "SELECT Client.ClientMainSalt as cSalt, Client.ClientFName as cFName, "
                lsSQL = lsSQL & "Client.ClientMI as cMI, Client.ClientLName as cLName, "
                lsSQL = lsSQL & "Client.ClientCompany, Client.ClientStreet, Client.ClientStreet2, "
                lsSQL = lsSQL & "Client.ClientCity, Client.ClientState, Client.ClientZip "
                lsSQL = lsSQL & "FROM Client "
                lsSQL = lsSQL & "WHERE ((Client.ClientID)=?);"
                ' If(ClientID, "") passes an empty string instead of Nothing, so the parameter
                ' always has a value.
                myCmd.Parameters.AddWithValue("?", If(ClientID, ""))
            Else
                lsSQL = "SELECT ClientContact.CliConSalt as cSalt, ClientContact.CliConFName as cFName, "
                lsSQL = lsSQL & "ClientContact.CliConMI as cMI, ClientContact.CliConLName as cLName, "
                lsSQL = lsSQL & "ClientContact.CliConCompany AS ClientCompany, ClientContact.CliConStreet AS ClientStreet, ClientContact.CliConStreet2 AS ClientStreet2, "
                lsSQL = lsSQL & "ClientContact.CliConCity AS ClientCity, ClientContact.CliConState AS ClientState, ClientContact.CliConZip AS ClientZip "
                lsSQL = lsSQL & "FROM ClientContact "
                lsSQL = lsSQL & "WHERE (((ClientContact.ClientID)=?) AND "
                lsSQL = lsSQL & "((ClientContact.CliConID)=?));"
                myCmd.Parameters.AddWithValue("?", If(ClientID, ""))
                myCmd.Parameters.AddWithValue("?", CliConID)
            End If
            myCmd.CommandText = lsSQL
            MyReader = myCmd.ExecuteReader
            ' Each row rewrites lblClient, so the last row read is shown. With no rows, the label
            ' keeps its previous text.
            While MyReader.Read
                'Customer Name
                lsTemp = MyReader.Item("CSalt") & ""
                ' Name parts are added only when non-blank, in this order: salutation, first name,
                ' middle initial followed by ". ", then last name, each separated by a space.
                If lsTemp.Trim <> "" Then lsCName = lsTemp & " "

                lsTemp = MyReader.Item("cFName") & ""
                If lsTemp.Trim <> "" Then lsCName &= lsTemp & " "

                lsTemp = MyReader.Item("cMI") & ""
                If lsTemp.Trim <> "" Then lsCName &= lsTemp & ". "

                lsTemp = MyReader.Item("cLName") & ""
                If lsTemp.Trim <> "" Then lsCName &= lsTemp

                ' Concatenating "" makes lsCName a string even when every part was blank, so the
                ' Trim below never meets Nothing. A non-blank name is trimmed and ends with a line
                ' feed.
                lsCName += ""
                If lsCName.Trim <> "" Then lsCName = Strings.Trim(lsCName) & vbLf

                'Company, Direct to client's street or contact's street
                lsCompany = MyReader.Item("ClientCompany") & ""
                If lsCompany.Trim <> "" Then lsCAdr = lsCompany & vbLf

                'Get address
                lsTemp = MyReader.Item("ClientStreet") & ""
                If lsTemp <> "" Then lsCAdr = lsCAdr & MyReader.Item("ClientStreet") & "" & vbLf

                'Get address 2
                lsTemp = MyReader.Item("ClientStreet2") & ""
                If lsTemp.Trim <> "" Then lsCAdr = lsCAdr & lsTemp & vbLf

                'Get City
                lsCAdr = lsCAdr & MyReader.Item("ClientCity") & ", "

                'Get State
                lsCAdr = lsCAdr & MyReader.Item("ClientState") & " "

                'Get Zip
                lsCAdr = lsCAdr & MyReader.Item("ClientZip") & ""

                'Join client/contact name and address
                lsCAdr = lsCName & lsCAdr

                'Display Address
                lblClient.Text = lsCAdr
            End While

        Catch ex As Exception

        Finally
            ' The reader is closed so the shared session connection can run another command. The
            ' Catch above discards errors, so a failure leaves lblClient as it was.
            If MyReader IsNot Nothing Then MyReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the form to a blank new invoice. Clearing the cached session tables first makes each
    ''' Populate call below reload its list from the database instead of rebinding the old table.
    ''' </summary>
    Private Sub fp_NewMInvoice()
        '********************************************************************
        'Purpose:   Clear form
        'Inputs:    Null
        'Returns:   Nothing
        '********************************************************************
        Try
            Session("MInvdtBudget") = Nothing
            Session("MInvdtProject") = Nothing
            Session("MInvdtEstimate") = Nothing
            Session("MInvdtInvoice") = Nothing
            Session("MInvdtItems") = Nothing

            fp_PopulateComboProject()
            fp_PopulateComboBudget()
            fp_PopulateComboEstimate()
            fp_FillInvCombo()
            fp_PopulateComboitems()

            ' The project ID is saved before the textbox is cleared because the journal cleanup at
            ' the end deletes rows for that project.
            Dim ls_NewInvProjectID As String = txtProjectID.Text.Trim
            txtProjectID.Text = ""
            ' Selecting "" works on ddPrevInvoice because fp_FillInvCombo inserts a blank first
            ' row.
            ddBudget.SelectedValue = ""
            ddEstimate.SelectedValue = ""
            ddPrevInvoice.SelectedValue = ""

            fb_IsInvByBudget = False
            fb_IsInvByEstimate = False

            txtInv.Text = ""
            fp_SetDateToToday(ddMonth, ddday, ddYear)
            fp_SetDateToToday(ddTEMonthFrom, ddTEDayFrom, ddTEYearFrom)
            fp_SetDateToToday(ddTEMonthTo, ddTEDayTo, ddTEYearTo)

            txtProjectID.Text = ""
            lblClient.Text = ""
            ddPrevInvoice.SelectedValue = ""

            lblTotal.Text = FormatCurrency("0", , , , )
            lblsubtotal.Text = FormatCurrency("0", , , , )
            lblTaxTot.Text = FormatCurrency("0", , , , )
            mskMisc.Text = ""
            mskDisc.Text = ""
            mskPaidToday.Text = ""
            mskRetainer.Text = ""
            txtRetAva.Text = ""
            txtClientRetainer.Text = ""
            txtServiceAmt.Text = ""
            txtExpAmt.Text = ""
            lblBalDue.Text = ""

            txtMemo.Text = ""

            ' myTable is taken from session, cleared and stored back. If the key is missing, Clear
            ' throws and the empty Catch ends the reset at this point.
            myTable = CType(Session("MInvmyTable"), DataTable)
            myTable.Clear()

            ' fp_ProcessTEELforN must run before fp_ResetGlobalVariables, because the reset clears
            ' the clicked flags and counters that it tests.
            fp_ProcessTEELforN()
            fp_ResetGlobalVariables()
            fp_PopulateManualInvoiceGrid(0, False)
            grdManualInv.SelectedIndex = -1

            Session("MInvmyTable") = myTable
            ' The current tax and total go back to "0" after the reset set them to Nothing.
            fs_CurrTaxAmt = "0"
            fs_CurrTotal = "0"
            fi_CurrTEProcessed = 0
            fi_CurrExpProcessed = 0

            GetNewInvNumberMI()

            ' Editing, billing and detail controls follow the user's rights held as session flags,
            ' and CBool reads a missing key as False.
            txtInv.Enabled = CBool(Session("AllowUpdate_BR"))
            cmdProcess.Enabled = CBool(Session("AllowToBill_BR"))
            lnkProcess.Enabled = CBool(Session("AllowToBill_BR"))
            grdManualInv.Enabled = CBool(Session("AllowUpdate_BR"))

            cmdTD.Enabled = CBool(Session("ViewTD_BR"))
            lnkTD.Enabled = CBool(Session("ViewTD_BR"))
            cmdExpDetails.Enabled = CBool(Session("ViewExpDetails_BR"))
            lnkExpDetails.Enabled = CBool(Session("ViewExpDetails_BR"))

            cmdRefreshTE.Enabled = True
            lnkRefreshTE.Enabled = True

            If fb_DeleteJournalEntries Then
                Dim strSQL As String
                ' Like has no wildcard here, so this deletes only journal rows whose LinkID is
                ' exactly 'ManInv{}', and only those of the project the form held.
                strSQL = "DELETE FROM ProjectJournal WHERE LinkID Like 'ManInv{}' AND ProjectID = ?"
                Dim lcmd_ClearJournal As New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                lcmd_ClearJournal.Parameters.AddWithValue("?", ls_NewInvProjectID)
                lcmd_ClearJournal.ExecuteNonQuery()
                ' Clearing the flag makes later resets skip the delete until the flag is set
                ' again.
                fb_DeleteJournalEntries = False
            End If
        Catch ex As Exception
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' If Time entries, Expense logs in "L" mode, i.e. the items were previously read
    ''' but not cleared when for some reason Manual Invoice was not completed,
    ''' turn them back to "N" so that they will be available for Manual invoice
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fp_ProcessTEELforN()
        ' Runs when time details were opened or the processed counter is -1. The UPDATE matches on
        ' status alone, so every time entry in status L returns to N, not only those of this form.
        If fb_TEDetailsClicked Or fi_CurrTEProcessed = -1 Then
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), _
                                  "UPDATE TimeEntry SET TEBillStatus= 'N' WHERE TEBillStatus = 'L';")
        End If

        ' Same rule for expense logs: opening expense details or a counter of -1 sends every log
        ' in status L back to N.
        If fb_ELDetailsClicked Or fi_CurrExpProcessed = -1 Then
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), _
                                  "UPDATE ExpenseLog SET ELBilled= 'N' WHERE ELBilled = 'L';")
        End If
    End Sub

    Private Sub fp_SetDateToToday(ByVal ddMM As System.Web.UI.WebControls.DropDownList, ByVal ddDD As System.Web.UI.WebControls.DropDownList, ByVal ddYY As System.Web.UI.WebControls.DropDownList)
        ' Today's numbers are converted to plain strings, so March becomes "3" and day 5 becomes
        ' "5". Each list needs an item with exactly that value for the selection to be set.
        ddMM.SelectedValue = Today.Month
        ddDD.SelectedValue = Today.Day
        ddYY.SelectedValue = Today.Year
    End Sub

    Private Sub fp_FillInvCombo()
        Dim mrrRead As OleDb.OleDbDataReader = Nothing
        Dim cmd As New OleDb.OleDbCommand

        ' The invoice list is read from the database once and cached in Session("MInvdtInvoice").
        ' fp_NewMInvoice clears that key to force a reload.
        If Session("MInvdtInvoice") Is Nothing Then
            Try

                Dim lsSQL As String
                lsSQL = "SELECT TransactionID,TransactionInvNum, InvoiceDate, ProjectID, TransactionInvBillAmt "
                ' Only transactions flagged as manual invoices, -1 or 1, are listed, ordered from
                ' the highest invoice number down.
                lsSQL = lsSQL & "FROM TransactionTable WHERE (TransactionManInv = -1 or TransactionManInv = 1) "
                lsSQL = lsSQL & "ORDER BY TransactionInvNum DESC;"

                With cmd
                    .Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)
                    .CommandType = CommandType.Text
                    .CommandText = lsSQL
                End With

                mrrRead = cmd.ExecuteReader

                ' dtInvoice is cleared first so rows from an earlier load are not kept alongside
                ' the new ones.
                dtInvoice.Clear()
                dtInvoice.Load(mrrRead)

                'Insert a blank row as first row
                Dim invRow As DataRow = dtInvoice.NewRow()
                invRow("TransactionInvNum") = ""
                dtInvoice.Rows.InsertAt(invRow, 0)


                With ddPrevInvoice
                    .DataSource = dtInvoice
                    .DataTextField = "TransactionInvNum"
                    .DataValueField = "TransactionInvNum"
                    .DataBind()
                End With

                ' The session holds the same DataTable object as dtInvoice, blank row included, so
                ' later binds reuse it without another query.
                Session("MInvdtInvoice") = dtInvoice
            Catch ex As Exception

            End Try
        Else
            With ddPrevInvoice
                .DataSource = CType(Session("MInvdtInvoice"), DataTable)
                .DataTextField = "TransactionInvNum"
                .DataValueField = "TransactionInvNum"
                .DataBind()
            End With
        End If

    End Sub

End Class
