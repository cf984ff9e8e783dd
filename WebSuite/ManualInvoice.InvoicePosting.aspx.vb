Imports System.Data.OleDb
Imports System.Globalization


Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page


    '************************************************************************************
    '*** Add supplied entry to active manual invoice ************************************
    '************************************************************************************
    Private Sub fp_AddNewInv()
        ' Each adapter backs one table in dstPosting (TransactionTable, Pay and ManInv). Each is
        ' filled by a full-table select so that its command builder has the schema it needs to
        ' generate the INSERT that Update runs for rows added here.
        Dim dadInvData As New OleDbDataAdapter
        Dim dadPayData As New OleDbDataAdapter
        Dim dadTransData As New OleDbDataAdapter
        Dim dstPosting As New DataSet
        Dim cmbInvData As OleDbCommandBuilder = Nothing
        Dim cmbPayData As OleDbCommandBuilder = Nothing
        Dim cmbTransData As OleDbCommandBuilder = Nothing
        Dim cmdInit As New OleDbCommand
        Dim Today As DateTime = Now()
        Dim dtmInvDate As Date = Today.ToShortDateString
        Dim dtrNew As DataRow

        ' The invoice date comes from the day, month and year dropdowns. A conversion failure is
        ' rethrown before the posting Try block starts, so no adapter is built and nothing is
        ' written.
        Try
            dtmInvDate = gf_ConvertDateToString(ddday.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)
        Catch ex As Exception
            Throw


        End Try

        Try
            cmbInvData = New OleDbCommandBuilder(dadInvData)
            cmbPayData = New OleDbCommandBuilder(dadPayData)
            cmbTransData = New OleDbCommandBuilder(dadTransData)
            Dim lng_CurrentPosition As Int16 = -1
            Dim CurrentCopy As Int16 = -1

            ' Each blank amount box is replaced with the formatted currency zero, so the later
            ' CDec calls on these boxes never see an empty string. The same formatted zero is the
            ' value that mskPaidToday is compared against to decide whether a payment was taken
            ' today.
            If CStr(mskPaidToday.Text) = "" Then
                mskPaidToday.Text = FormatCurrency("0")
            End If

            If CStr(mskMisc.Text) = "" Then
                mskMisc.Text = FormatCurrency("0")
            End If

            If CStr(mskDisc.Text) = "" Then
                mskDisc.Text = FormatCurrency("0")
            End If

            If CStr(mskRetainer.Text) = "" Then
                mskRetainer.Text = FormatCurrency("0")
            End If

            If CStr(txtServiceAmt.Text) = "" Then
                txtServiceAmt.Text = FormatCurrency("0")
            End If
            If CStr(txtServiceTaxAmt.Text) = "" Then
                txtServiceTaxAmt.Text = FormatCurrency("0")
            End If
            If CStr(txtExpAmt.Text) = "" Then
                txtExpAmt.Text = FormatCurrency("0")
            End If
            If CStr(txtExpTaxAmt.Text) = "" Then
                txtExpTaxAmt.Text = FormatCurrency("0")
            End If

            If CStr(lblTotal.Text) = "" Then
                lblTotal.Text = FormatCurrency("0")
            End If

            '*********************************************
            '*** Post to TransactionTable and Pay table
            '*********************************************
            'if you pay and get paid at the same time you have to pay first
            '   procedure also deals with inventory items


            'get last transaction entered
            Dim strSQLString As String = "SELECT  TransactionTable.* FROM TransactionTable"
            ' One command object serves every select in this procedure. Only CommandText changes
            ' between uses, and it always runs on the connection held in Session("cnGlobal").
            With cmdInit
                .Connection = Session("cnGlobal")
                .CommandType = CommandType.Text
            End With
            cmdInit.CommandText = strSQLString
            dadTransData.SelectCommand = cmdInit

            ' dstPosting is created fresh on each call, so the table does not exist until Fill
            ' creates it. The Clear guard only prevents duplicate rows if this block runs against
            ' an already filled set.
            If Not dstPosting.Tables("TransactionTable") Is Nothing Then dstPosting.Tables("TransactionTable").Clear()
            dadTransData.Fill(dstPosting, "TransactionTable")
            ' The builder is created again after the SelectCommand is assigned and filled, so
            ' Update can derive an INSERT from the loaded TransactionTable schema.
            cmbTransData = New OleDbCommandBuilder(dadTransData)

            ' The key is generated here rather than by the database. That lets the same Guid be
            ' read back and stamped on every ManInvDetail line and on the billing schedule entry.
            dtrNew = dstPosting.Tables("TransactionTable").NewRow
            dtrNew.Item("TransactionID") = System.Guid.NewGuid
            dtrNew.Item("TransactionDate") = Now()
            dtrNew.Item("InvoiceDate") = dtmInvDate
            dtrNew.Item("ProjectID") = Trim(txtProjectID.Text.Trim()) & ""

            'bug 2191
            dtrNew.Item("TransactionInvBillAmt") = CDec(lblTotal.Text)

            ''28454, 28454, 'BUG FIX # 28455, 28455, 'Message on Manual Invoice is not getting inserted.
            Dim sqlMsg As String = "SELECT MessageOnInvoice FROM Project Where ProjectID='" & Replace(Trim(txtProjectID.Text), "'", "''") & "'"
            ' MessageOnInvoice is copied from the project record. Single quotes in the project ID
            ' are doubled so they stay inside the SQL literal.
            dtrNew.Item("MessageOnInvoice") = gf_ExecuteQueryScalar(sqlMsg, CType(Session("cnGlobal"), OleDbConnection))
            ' A payment taken today gives send-bill flag "B"; otherwise the flag is "Y". Example:
            ' a PaidToday of 50 gives "B", while a blank box was turned into the formatted zero
            ' above and gives "Y".
            If mskPaidToday.Text <> FormatCurrency("0") Then
                dtrNew.Item("TransactionInvSendBillFlag") = "B"
            Else
                dtrNew.Item("TransactionInvSendBillFlag") = "Y"
            End If
            dtrNew.Item("InvSendStatementFlag") = "Y"
            dtrNew.Item("TransactionInvNum") = Trim(txtInv.Text) & ""
            ' -1 is the Visual Basic True value and marks this as the manual invoice row. The
            ' payment-applied row posted below gets 0 in this column.
            dtrNew.Item("TransactionManInv") = -1

            dtrNew.Item("TransactionManInvMiscAmt") = CDec(CStr(mskMisc.Text))
            dtrNew.Item("TransactionManInvPaidToday") = CDec(CStr(mskPaidToday.Text))
            dtrNew.Item("TransactionInvDiscount") = CDec(CStr(mskDisc.Text))
            dtrNew.Item("InvRetainerAmtApplied") = CDec(CStr(mskRetainer.Text))
            ' The current CRA and PRA values are copied onto this invoice and then reset to zero,
            ' so the same amounts are not carried into a later posting.
            dtrNew.Item("CRA") = fi_CurrentCRA
            dtrNew.Item("PRA") = fi_CurrentPRA
            fi_CurrentCRA = 0
            fi_CurrentPRA = 0
            ' Client and client contact are written only when non-blank; otherwise those columns
            ' keep their default.
            If Trim(fs_CurrClientID) <> "" Then
                dtrNew.Item("ClientID") = fs_CurrClientID
            End If

            If Trim(fs_CurrCliConID) <> "" Then
                dtrNew.Item("CliConID") = fs_CurrCliConID
            End If

            dtrNew.Item("ServiceAmt") = CDec(CStr(txtServiceAmt.Text))
            dtrNew.Item("ServiceTaxAmt") = CDec(CStr(txtServiceTaxAmt.Text))
            dtrNew.Item("ExpAmt") = CDec(CStr(txtExpAmt.Text))
            dtrNew.Item("ExpTaxAmt") = CDec(CStr(txtExpTaxAmt.Text))
            dtrNew.Item("IsDraft") = 0
            dtrNew.Item("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)

            'BUG # 2131
            Dim dRowLaRate() As DataRow = CType(Session("MInvdtProject"), DataTable).Select("ProjectID = '" & Replace(CStr(txtProjectID.Text.Trim), "'", "''") & "'")

            If CStr(txtProjectID.Text.Trim) <> "" Then
                If Not IsDBNull(dRowLaRate(0).Item("TermID")) Then
                    fg_TermID = dRowLaRate(0).Item("TermID")
                Else
                    fg_TermID = System.Guid.Empty
                End If

                If Not IsDBNull(dRowLaRate(0)("CurrencyID")) Then
                    fg_CurID = dRowLaRate(0)("CurrencyID")
                Else
                    fg_CurID = System.Guid.Empty
                End If
            Else
                fg_TermID = System.Guid.Empty
                fg_CurID = System.Guid.Empty
            End If

            ' Guid.Empty, set above when the project has no term, is compared here in string form,
            ' so a project without a term leaves TermID unset rather than storing the empty Guid.
            If fg_TermID.ToString() <> "00000000-0000-0000-0000-000000000000" Then
                dtrNew.Item("TermID") = fg_TermID
            End If

            Dim CurrentMultiplier As Single
            Dim CurrencyDataFormat As String


            ' The two locals are handed to fp_subGetCurMF together with the currency ID (the empty
            ' Guid string when the project has none). Whatever values it leaves in them are stored
            ' on the invoice row.
            fp_subGetCurMF(fg_CurID.ToString(), CurrentMultiplier, CurrencyDataFormat)

            dtrNew.Item("CurrentMultiplier") = CurrentMultiplier
            dtrNew.Item("CurrencyDataFormat") = CurrencyDataFormat

            'END ADD for #2131

            If Me.txtMemo.Text.Trim = "" Then
                dtrNew.Item("TransactionMemo") = DBNull.Value
            Else
                dtrNew.Item("TransactionMemo") = txtMemo.Text
            End If

            dtrNew.Item("TransactionJointInv") = 0
            dtrNew.Item("EmployeeID") = Session("gs_UserID").ToString()
            dstPosting.Tables("TransactionTable").Rows.Add(dtrNew)
            ' This Update inserts the invoice row at once. Fill loaded the existing rows first and
            ' the new row was appended last, so the final row is the one just added; its ID is
            ' also kept in fg_CurrTransID for the rest of the page.
            dadTransData.Update(dstPosting.Tables("TransactionTable"))
            Dim guid_TransactionID As Guid = CType(dstPosting.Tables("TransactionTable").Rows(dstPosting.Tables("TransactionTable").Rows.Count - 1)("TransactionID"), Guid)
            fg_CurrTransID = guid_TransactionID

            '------------------------------------------------------------------------
            If mskPaidToday.Text <> FormatCurrency("0") Then
                '*** add to Payment table
                strSQLString = "SELECT Payment.* FROM Payment;"
                ' The payment row reuses the shared command. It takes its date and last-modified
                ' date from the invoice date, a fixed memo and a PayMethod of "5".
                cmdInit.CommandText = strSQLString
                dadPayData.SelectCommand = cmdInit
                If Not dstPosting.Tables("Pay") Is Nothing Then dstPosting.Tables("Pay").Clear()
                dadPayData.Fill(dstPosting, "Pay")
                cmbPayData = New OleDbCommandBuilder(dadPayData)

                dtrNew = dstPosting.Tables("Pay").NewRow
                dtrNew.Item("PayID") = System.Guid.NewGuid
                dtrNew.Item("PayDate") = dtmInvDate
                dtrNew.Item("PayAmt") = CDec(CStr(mskPaidToday.Text))
                dtrNew.Item("PayMemo") = "MANUAL INVOICE"
                dtrNew.Item("ClientID") = fs_CurrClientID
                dtrNew.Item("PayLastModifiedOn") = dtmInvDate
                dtrNew.Item("PayRetainer") = 0
                dtrNew.Item("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                dtrNew.Item("PayMethod") = "5"

                dstPosting.Tables("Pay").Rows.Add(dtrNew)
                dadPayData.Update(dstPosting.Tables("Pay"))
                ' Read back the same way as the invoice ID: the newly added payment is the last
                ' row in Pay.
                Dim guid_PayID As Guid = CType(dstPosting.Tables("Pay").Rows(dstPosting.Tables("Pay").Rows.Count - 1)("PayID"), Guid)

                '*** add to Transaction Table for payment on account
                dtrNew = dstPosting.Tables("TransactionTable").NewRow
                ' A second transaction row records the payment applied to the account. It carries
                ' the new PayID, the same project and invoice number, and TransactionPayAmtApplied
                ' equal to the amount paid today.
                dtrNew.Item("TransactionID") = System.Guid.NewGuid
                dtrNew.Item("TransactionDate") = dtmInvDate
                dtrNew.Item("InvoiceDate") = Now()
                dtrNew.Item("ProjectID") = Trim(txtProjectID.Text) & ""
                dtrNew.Item("TransactionInvSendBillFlag") = "B"
                dtrNew.Item("PayID") = guid_PayID
                dtrNew.Item("TransactionPayAmtApplied") = CDec(CStr(mskPaidToday.Text))
                dtrNew.Item("TransactionInvNum") = Trim(txtInv.Text) & ""
                dtrNew.Item("TransactionPayLateFeeRecd") = 0
                dtrNew.Item("ClientID") = fs_CurrClientID & ""
                dtrNew.Item("TransactionJointInv") = 0
                dtrNew.Item("TransactionManInv") = 0
                dtrNew.Item("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                If Me.txtMemo.Text.Trim = "" Then
                    dtrNew.Item("TransactionMemo") = DBNull.Value
                Else
                    dtrNew.Item("TransactionMemo") = txtMemo.Text
                End If
                dstPosting.Tables("TransactionTable").Rows.Add(dtrNew)
                ' The invoice row was accepted by the first Update and is now unchanged, so this
                ' call inserts only the payment-applied row.
                dadTransData.Update(dstPosting.Tables("TransactionTable"))

            End If

            '*********************************************
            '*** Post to ManInvDetail
            '*********************************************
            strSQLString = "SELECT * FROM ManInvDetail;"
            ' ManInvDetail is loaded for the same reason as the other tables: to give its command
            ' builder the schema for inserting the invoice lines.
            cmdInit.CommandText = strSQLString
            dadInvData.SelectCommand = cmdInit
            If Not dstPosting.Tables("ManInv") Is Nothing Then dstPosting.Tables("ManInv").Clear()
            dadInvData.Fill(dstPosting, "ManInv")

            cmbInvData = New OleDbCommandBuilder(dadInvData)

            ' fp_AddListEntry runs before the loop reads the line lists. fs_MIDescription,
            ' fs_ItemID, fs_ItemType, fs_MIAmt, fs_PercentComplete, fd_MITax, fd_MITaxAmt,
            ' fd_MITot and fb_ExpFlag are all read at the same index, so each must hold at least
            ' as many entries as fs_MIDescription.
            fp_AddListEntry()

            Dim j As Integer = 0
            For CurrentCopy = 0 To fs_MIDescription.Count - 1
                ' Lines with a blank description are skipped, and j counts only the lines that are
                ' posted, so line numbers stay consecutive from 0. Example: descriptions "A", "",
                ' "B" are stored with line numbers 0 and 1.
                If fs_MIDescription.Item(CInt(CurrentCopy)) & "" <> "" Then
                    dtrNew = dstPosting.Tables("ManInv").NewRow
                    dtrNew.Item("ManInvDetailID") = System.Guid.NewGuid
                    dtrNew.Item("TransactionID") = guid_TransactionID
                    dtrNew.Item("ManInvDetailDesc") = fs_MIDescription.Item(CInt(CurrentCopy)) & ""

                    If fs_ItemID.Item(CInt(CurrentCopy)) = "" Then
                        dtrNew.Item("ManInvItemID") = DBNull.Value
                    Else
                        dtrNew.Item("ManInvItemID") = fs_ItemID.Item(CInt(CurrentCopy)) & ""
                    End If
                    ' An explicit item type is stored as given. Without one, a line with no item
                    ' ID gets "0" if it is an expense and "1" otherwise, and a line with an item
                    ' ID gets "1". Example: no type, no ID and ExpFlag True gives "0".
                    If fs_ItemType.Item(CInt(CurrentCopy)) & "" = "" Then
                        If fs_ItemID.Item(CInt(CurrentCopy)) = "" Then
                            If fb_ExpFlag.Item(CInt(CurrentCopy)) = True Then
                                dtrNew.Item("ManInvItemType") = "0"
                            Else
                                dtrNew.Item("ManInvItemType") = "1"
                            End If
                        Else
                            dtrNew.Item("ManInvItemType") = "1"
                        End If
                    Else
                        dtrNew.Item("ManInvItemType") = fs_ItemType.Item(CInt(CurrentCopy)) & ""
                    End If
                    ' The amount and the percent complete are set only when the list holds text;
                    ' otherwise those columns keep their default.
                    If CStr(fs_MIAmt.Item(CInt(CurrentCopy))) <> "" Then
                        dtrNew.Item("ManInvDetailAmt") = CDec(fs_MIAmt.Item(CInt(CurrentCopy)))
                    End If
                    'BUG # 30287
                    'BUG FIX # 28844, 28844, 'Percent Complete is not updating for Manual Invoice Items. Creating problems for fixed contract projects.
                    If CStr(fs_PercentComplete.Item(CInt(CurrentCopy))) <> "" Then
                        dtrNew.Item("PercentComplete") = CDec(fs_PercentComplete.Item(CInt(CurrentCopy)))
                    End If
                    dtrNew.Item("ManInvDetailTaxPerc") = fd_MITax.Item(CInt(CurrentCopy))
                    dtrNew.Item("ManInvDetailTaxAmt") = fd_MITaxAmt.Item(CInt(CurrentCopy))
                    dtrNew.Item("ManInvDetailTot") = fd_MITot.Item(CInt(CurrentCopy))
                    dtrNew.Item("ExpFlag") = fb_ExpFlag.Item(CInt(CurrentCopy))
                    'BUG FIX # 28450, 28450, 'Manual Invoice Line Numbers are not assigned according to the line numbers entered into System.
                    dtrNew.Item("ManInvLineNum") = j
                    'modified as per manual invoice line number to maintain sorting order 
                    j = j + 1
                    dtrNew.Item("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                    dstPosting.Tables("ManInv").Rows.Add(dtrNew)
                    ' Updating inside the loop inserts just the line added in this pass, because
                    ' earlier lines were accepted by the previous Update.
                    dadInvData.Update(dstPosting.Tables("ManInv"))

                End If
            Next
            ' These three calls run only after the invoice row and all of its lines are in the
            ' database. The billing schedule step receives the new transaction ID to link.
            fp_TEProcessedForB()
            fp_ExpProcessedForB()
            fp_AssocBillSched(guid_TransactionID)

            Dim strProj As String = Trim(txtProjectID.Text.Trim)

            ' With auto-completion on, the project is marked Completed once the summed ServiceAmt
            ' of all its transactions, including the invoice just posted, reaches a positive
            ' contract amount. Example: a contract of 1000 with posted services of 600 and 400 is
            ' completed; a contract of 0 never is.
            If Session("Auto_Completed") = True Then
                Dim sAct As String = gf_ExecuteQueryScalar("SELECT SUM(TransactionTable.ServiceAmt) FROM TransactionTable where ProjectID ='" & Replace(strProj, "'", "''") & "'", CType(Session("cnGlobal"), OleDbConnection))

                Dim sConAmt As String = gf_ExecuteQueryScalar("SELECT ProjectConAmt FROM Project where ProjectID ='" & Replace(strProj, "'", "''") & "'", CType(Session("cnGlobal"), OleDbConnection))


                If sAct <> "" And sConAmt <> "" Then
                    ' Both scalar results come back as strings and are parsed with currency number
                    ' styles under the current culture.
                    If Decimal.Parse(sConAmt, NumberStyles.Currency) > 0 Then
                        If Decimal.Parse(sAct, NumberStyles.Currency) >= Decimal.Parse(sConAmt, NumberStyles.Currency) Then
                            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), "UPDATE Project SET ProjectStatus ='Completed' WHERE ProjectID ='" & Replace(strProj, "'", "''") & "'")
                        End If
                    End If

                End If
            End If

            ' fp_CalcInvTotals receives the live TransactionTable from dstPosting. Any changes it
            ' makes to that table reach the database only through the Update below, which runs
            ' when fb_flag is True.
            fp_CalcInvTotals( _
                guid_TransactionID, _
                strProj, _
                dstPosting.Tables("TransactionTable"))

            If fb_flag = True Then
                'Lets update the remaining stuff.
                dadTransData.Update(dstPosting.Tables("TransactionTable"))
            End If
            '***********************************************

        Catch ex As Exception
            Throw
        Finally
            '*** Clean up
            cmdInit.Dispose()
            ' All three builders and both remaining adapters are created at the top of the Try
            ' block, so they exist by the time this cleanup runs.
            cmbInvData.Dispose()
            dadInvData.Dispose()
            cmbPayData.Dispose()
            dadPayData.Dispose()
            dtrNew = Nothing
        End Try
    End Sub

    '-----------------------------------------------------------------------
    'PROCEDURE:     fp_AssocBillSched
    'PURPOSE:       Looks for any associated billing schedule entries and
    '               confirms the user wants to update the Billing Schedule
    '-----------------------------------------------------------------------
    Private Sub fp_AssocBillSched(ByRef transaction As Guid)
        Dim dadProjTerms As OleDbDataAdapter
        Dim cmbProjTerms As OleDbCommandBuilder = New OleDbCommandBuilder(dadProjTerms)
        Dim sSQLPJ As String
        Dim sBSDCounter As String
        Dim sAssoc As String
        Dim iAssoc As Short

        Try
            '******************************************************************
            '*** First, look for any unprocessed billing schedule records
            '*** that are associated with the project
            '******************************************************************
            sSQLPJ = "SELECT TOP 1 BSDCounter FROM BillingScheduleDetail "
            ' Picks the earliest unprocessed schedule entry for the project, meaning the lowest
            ' BSDBillNum whose TransactionID is still null.
            sSQLPJ = sSQLPJ & "WHERE ProjectID = '" & Replace(Trim(txtProjectID.Text.Trim), "'", "''") & "' AND (TransactionID IS NULL ) "
            sSQLPJ = sSQLPJ & "ORDER BY BSDBillNum;"

            ' An empty result means the project has no unprocessed entry, and the billing schedule
            ' is left untouched.
            sBSDCounter = gf_ExecuteQueryScalar(sSQLPJ, CType(Session("cnGlobal"), OleDbConnection))

            If sBSDCounter <> "" Then
                '*** Ask user if they want to update the billing schedule
                '*** amount with this amount
                sAssoc = "There are unprocessed billing schedule entries associated with this " & vbLf
                sAssoc = sAssoc & "project. Would you like to associate this manual invoice with your " & vbLf
                sAssoc = sAssoc & "billing schedule?  WARNING: The amount specified in the manual invoice " & vbLf
                sAssoc = sAssoc & "takes precedent over the amount entered in the Billing Schedule. " & vbLf
                sAssoc = sAssoc & "This could effect fixed contract projects which are associated with " & vbLf
                sAssoc = sAssoc & "a billing schedule." & vbLf & vbLf

                If iAssoc = MsgBoxResult.Yes Then
                    ' The chosen entry receives the invoice's transaction ID in braced GUID form
                    ' and status 'P'. Because the select above only looks at entries with a null
                    ' TransactionID, a later invoice on the same project will move on to the next
                    ' entry.
                    sSQLPJ = "UPDATE BillingScheduleDetail SET TransactionID = '{" & transaction.ToString() & "}', "
                    sSQLPJ = sSQLPJ & "BSDStatus = 'P' WHERE BSDCounter = '{" & sBSDCounter & "}';"
                    gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), sSQLPJ)
                End If
            End If

        Catch ex As Exception
        Finally
        End Try
    End Sub


End Class
