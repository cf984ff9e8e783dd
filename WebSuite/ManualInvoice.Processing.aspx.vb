Imports System
Imports System.Web.UI
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page

    Private Shared fs_GotFocusAmt As String


    Protected Sub cmdProcess_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdProcess.Click
        '************************************************************************************************
        ' Process/Print the invoice.
        '************************************************************************************************
        ' Make sure we have a Project ID selected before proceeding.
        On Error Resume Next
        Dim li_Ret As Integer = 0

        If txtProjectID.Text.Trim = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "AlertMsg", "<script language=Javascript> alert('You must enter a " & Session("gs_Project_CusLabels_0") & " before processing/Printing an invoice.')</script>")
            Exit Sub
        End If

        ' From here on, any error jumps to the handler. The sub then ends with an alert,
        ' without the saved status message.
        On Error GoTo cmdProcess_Click_Error

        li_Ret = ff_process()

        'Refresh Project Data, if it's a New Manual Invoice
        If (li_Ret = True) Then
            fp_NewMInvoice()
        End If

        Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Alert Message1", "<script language=Javascript>window.status='Data Saved Successfully.'; </script>")

        Exit Sub

cmdProcess_Click_Error:
        Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "ProcessError", "<script language=Javascript> alert('The invoice could not be processed. " & HttpUtility.JavaScriptStringEncode(Err.Description) & "'); </script>")
    End Sub

    ''' <summary>
    ''' Returns True only when the save path ran. It returns False for a missing project, a
    ''' failed reversal or an unexpected Hidden1 value.
    ''' </summary>
    Private Function ff_process() As Object
        ' ---------------------------------------------------
        ' Save/Process the data.
        ' ---------------------------------------------------
        Dim li_Ret As Short

        ' Only the posted values "true" or "false" lead to a save. A missing value or any
        ' other value skips it, and False is returned.
        Dim Hidden1_SaveAsNew As String = Request.Form("Hidden1")
        ff_process = False

        'Duplicate Check
        li_Ret = ff_DupeInv()

        ' ff_DupeInv returns a Boolean as Object, so li_Ret is -1 when the number already
        ' exists and 0 when it does not.
        If li_Ret = True Then
            ' An existing invoice with this number is reversed before it is saved again. If
            ' the reversal returns False, nothing is saved and the result stays False.
            If Not fp_ReverseInvoice(txtInv.Text.Trim) Then
                Exit Function
            End If
        End If

        ' Make sure we have a Project ID selected before proceeding.
        If Trim(txtProjectID.Text) = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "AlertMsg", "<script>alert('You must enter a " & Session("gs_Project_CusLabels_0") & " before processing/Printing an invoice.')</script>")
            Exit Function
        ElseIf Hidden1_SaveAsNew = "true" Or Hidden1_SaveAsNew = "false" Then
            ' "false" marks time and expenses as already processed, so both ForL steps are
            ' skipped on this save.
            If Hidden1_SaveAsNew = "false" Then
                ' The field is an Integer, so True is stored as -1, and the "<> True" tests
                ' compare against -1.
                fi_CurrTEProcessed = True
                fi_CurrExpProcessed = True
            End If
            If fi_CurrTEProcessed <> True Then fp_CurrTEProcessedForL("", "")
            fi_CurrTEProcessed = True
            If fi_CurrExpProcessed <> True Then fp_CurrExpProcessedForL("", "")
            fi_CurrExpProcessed = True
            fp_AddNewInv()

            If fb_DeleteJournalEntries = True Then
                Dim lstr_djSQL As String
                Dim lint_djInserted As Integer
                ' Rows of this project parked under the placeholder LinkID 'ManInv{}' are moved
                ' to the entered invoice number. Quotes are doubled so the number stays inside
                ' the SQL literal.
                lstr_djSQL = "UPDATE ProjectJournal SET LinkID='" + Me.txtInv.Text.Replace("'", "''") + "' WHERE LinkID='" + "ManInv{}' AND ProjectID = ?"

                Dim lcmd_dj As New OleDbCommand(lstr_djSQL, CType(Session("cnGlobal"), OleDbConnection))
                lcmd_dj.Parameters.AddWithValue("?", txtProjectID.Text.Trim)
                lint_djInserted = lcmd_dj.ExecuteNonQuery()
            End If


            ' Turn Print Report OK flag on to show invoice after processing.
            ff_process = True


            ' The invoice number sequence advances only for a new number, not for one that was
            ' reversed and saved again.
            If li_Ret <> True Then
                mdlGProc.gp_UpdateInvoiceNum(Session, "INV", txtInv.Attributes("InvNoWithBraces"))
            End If
        End If

    End Function
    Private Function ff_DupeInv()

        Dim Cmd1 As New OleDbCommand
        Dim ls_sql As String
        Dim ls_InvoiceNum As String
        Try

            ' Starts as True, so a blank number is reported as a duplicate. An exception in
            ' the lookup is passed on to the caller.
            ff_DupeInv = True

            ' This must be an open connection. ExecuteScalar fails on a closed one, and the
            ' Catch passes the error on to the caller.
            Cmd1.Connection = Session("cnGlobal")
            Cmd1.CommandType = CommandType.Text

            ' Before process it, check for the existing invoice number

            ls_InvoiceNum = Trim(txtInv.Text) + ""
            If ls_InvoiceNum = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Message", "<script language=Javascript> alert('Invoice number cannot be blank.') </script>")
                Exit Function
            End If

            ' Check Invoice Number or Invoice Prefix
            ls_sql = "SELECT TransactionTable.TransactionInvNum FROM TransactionTable "

            ls_sql = ls_sql & "WHERE (TransactionTable.TransactionInvNum = ?);"

            Cmd1.CommandText = ls_sql
            ' OLE DB binds parameters by position to the "?" marker, so the name given here is
            ' not used for matching.
            Cmd1.Parameters.AddWithValue("@InvNum", Trim(txtInv.Text))

            ' ExecuteScalar returns Nothing when no row matches, and & "" turns that into "".
            Dim iLastInvoice As String = Cmd1.ExecuteScalar & ""

            If iLastInvoice <> "" Then

                If txtInv.Text.Trim = "" Then
                    Dim prompt = "You have entered a duplicate invoice number." & vbLf

                    prompt &= "Please select a different invoice number. You can" & vbLf
                    prompt &= "leave the invoice number blank and VelroVio will" & vbLf
                    prompt &= "pick one for you automatically." & vbLf & vbLf

                    MsgBox(prompt, MsgBoxStyle.Exclamation, "Duplicate Invoice")

                    ff_DupeInv = True

                Else
                    ff_DupeInv = True
                End If
            Else
                ff_DupeInv = False
            End If

            Cmd1.Dispose()

            Exit Function

        Catch ex As Exception
            Throw
        Finally

            Cmd1.Dispose()

        End Try
    End Function

    Protected Sub lnkProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkProcess.Click
        On Error Resume Next
        ' With a blank project this link does nothing and shows no alert.
        If txtProjectID.Text.Trim = "" Then
            'do nothing
        Else
            On Error GoTo lnkProcess_Click_Error
            Dim li_Ret As Integer = Me.ff_process
            'Fill Invoice List
            Select Case UCase(Session("gs_DataProvider"))
                ' Both providers refill the invoice list the same way, and only after a
                ' successful save.
                Case "SQL"
                    If li_Ret = True Then
                        fp_FillInvCombo()
                    End If
                Case Else
                    If li_Ret = True Then
                        fp_FillInvCombo()
                    End If
            End Select


            Exit Sub

lnkProcess_Click_Error:
            Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "ProcessError", "<script language=Javascript> alert('The invoice could not be processed. " & HttpUtility.JavaScriptStringEncode(Err.Description) & "'); </script>")
        End If


    End Sub

    Private Sub mskMisc_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ls_NewTot As String
        Dim ls_TotBal As String
        Dim ls_Misc As String

        On Error GoTo mskMisc_Leave_Error


        ' A "$" is stripped so a formatted value converts again. Anything still not numeric
        ' becomes 0.
        If Not mskMisc.Text = "" Then
            mskMisc.Text = mskMisc.Text.Replace("$", "")
            If Not IsNumeric(mskMisc.Text) Then
                mskMisc.Text = "0"
            End If
        End If

        ' Make sure there is a total and a balance due.
        If lblTotal.Text = "" Or lblBalDue.Text = "" Then
            If mskMisc.Text = "" Then
                mskMisc.Text = 0
            End If
            mskMisc.Text = Format(CDbl(mskMisc.Text), "currency")
            Exit Sub
        End If

        ' Get the total and balance due.
        fs_GotFocusAmt = fs_GotFocusAmt + ""
        If fs_GotFocusAmt = "" Then
            fs_GotFocusAmt = "0"
        End If
        ' If the total is blank, set it to 0.
        If lblTotal.Text = "" Then
            lblTotal.Text = FormatCurrency("0")
        End If

        ' The box's value before editing is taken out and the new value added. Example: total
        ' $100, misc was 10, now 25, so 100 - 10 + 25 = $115.
        ls_NewTot = lblTotal.Text - fs_GotFocusAmt
        If lblBalDue.Text = "" Then
            lblBalDue.Text = "0"
        End If
        ls_TotBal = lblBalDue.Text - fs_GotFocusAmt

        ' Apply the misc. discount to the total and balance due.
        ls_Misc = Trim(mskMisc.Text) + ""
        If ls_Misc = "" Then
            ls_Misc = "0"
        End If

        ls_NewTot = CDbl(ls_NewTot) + CDbl(ls_Misc)
        ls_TotBal = CDbl(ls_TotBal) + CDbl(ls_Misc)

        ' Update the total and balance due boxes.
        lblTotal.Text = Format(CDbl(ls_NewTot), "currency")
        lblBalDue.Text = Format(CDbl(ls_TotBal), "currency")

        If mskMisc.Text = vbNullString Then
            mskMisc.Text = 0
        End If
        mskMisc.Text = Format(CDbl(mskMisc.Text), "currency")


        Exit Sub

mskMisc_Leave_Error:

    End Sub

    Private Sub mskRetainer_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        '------------------------------------------------------------
        ' Set the proper totals for print retainer
        '------------------------------------------------------------


        Dim ls_NewTot As String
        Dim ls_TotBal As String
        Dim ls_Retainer As String
        Dim ls_ProjectID As String
        Dim ls_ErrorString As String
        Dim ld_RetAvailable As Double

        ' With no project, the retainer and the totals stay as they are.
        If txtProjectID.Text.Trim = "" Then
            Exit Sub
        End If


        Try

            If Not mskRetainer.Text = "" Then
                mskRetainer.Text = mskRetainer.Text.Replace("$", "")
                If Not IsNumeric(mskRetainer.Text) Then
                    mskRetainer.Text = "0"
                End If
            End If

            ls_ProjectID = txtProjectID.Text.Trim


            If mskRetainer.Text = "" Then
                mskRetainer.Text = Format(0, "Currency")
            End If
            ls_Retainer = Trim(mskRetainer.Text) + ""
            If Not ls_Retainer = 0 Then
                'Check Retainer Amount
                ld_RetAvailable = CDbl(txtClientRetainer.Text) + CDbl(txtRetAva.Text)

                If (mskRetainer.Text > ld_RetAvailable) Then
                    ' "\n" is not an escape in VB. It reaches the script as backslash-n, which
                    ' JavaScript turns into line breaks in the alert.
                    ls_ErrorString = "The retainer amount available for this project is:\n"
                    ls_ErrorString = ls_ErrorString + FormatCurrency(ld_RetAvailable) + "\n"
                    ls_ErrorString = ls_ErrorString + "You are trying to apply a retainer amount of:\n"
                    ls_ErrorString = ls_ErrorString + FormatCurrency(CDbl(mskRetainer.Text)) + "\n"
                    ls_ErrorString = ls_ErrorString + "This amount is greater than the available retainer\n"
                    ls_ErrorString = ls_ErrorString + "amount. VelroVio will adjust your entry to match\n"
                    ls_ErrorString = ls_ErrorString + "the available retainer amount.\n"
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Message", "<script language=Javascript> alert('" & ls_ErrorString & "') </script>")

                    mskRetainer.Text = ld_RetAvailable
                    mskRetainer.Text = Format(mskRetainer.Text, "Currency")
                End If

                ' The project retainer is used first and the rest comes from the client.
                ' Example: 30 available on the project, apply 50, so PRA = 30 and CRA = 20.
                If CDbl(mskRetainer.Text) > CDbl(txtRetAva.Text) Then
                    fi_CurrentPRA = txtRetAva.Text
                    fi_CurrentCRA = mskRetainer.Text - fi_CurrentPRA
                Else
                    fi_CurrentPRA = mskRetainer.Text
                    fi_CurrentCRA = 0
                End If

            End If

            ' Get the total and balance due.
            fs_GotFocusAmt = fs_GotFocusAmt + ""
            If fs_GotFocusAmt = "" Then
                fs_GotFocusAmt = "0"
            End If
            ' If the total is blank, set it to 0.
            If lblTotal.Text = "" Then
                lblTotal.Text = FormatCurrency("0")
            End If

            ' The old retainer is added back before the new one is subtracted. Example: total
            ' $100, old retainer 20, new 50, so 100 + 20 - 50 = $70.
            ls_NewTot = CDbl(lblTotal.Text) + CDbl(fs_GotFocusAmt)
            If lblBalDue.Text = "" Then
                lblBalDue.Text = "0"
            End If
            ls_TotBal = CDbl(lblBalDue.Text) + CDbl(fs_GotFocusAmt)


            ' Apply the retainer to the total and balance due.
            ls_Retainer = Trim(mskRetainer.Text) + ""
            If ls_Retainer = "" Then
                ls_Retainer = "0"
            End If

            ls_NewTot = ls_NewTot - ls_Retainer
            ls_TotBal = ls_TotBal - ls_Retainer


            ' Update the total and balance due boxes.
            lblTotal.Text = Format(ls_NewTot, "currency")
            lblBalDue.Text = Format(ls_TotBal, "currency")
            mskRetainer.Text = Format(mskRetainer.Text, "currency")
            Exit Sub

        Catch ex As Exception
            ' Any conversion error ends the update. Boxes already changed before the error
            ' keep their new text.
            Exit Sub
        End Try

    End Sub

    Private Sub mskDisc_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ls_NewTot As String
        Dim ls_TotBal As String
        Dim ls_Disc As String

        If Not mskDisc.Text = "" Then
            mskDisc.Text = mskDisc.Text.Replace("$", "")
            If Not IsNumeric(mskDisc.Text) Then
                mskDisc.Text = "0"
            End If
        End If


        fs_GotFocusAmt = fs_GotFocusAmt + ""
        If fs_GotFocusAmt = "" Then
            fs_GotFocusAmt = "0"
        End If
        ' If the total is blank, set it to 0.
        If lblTotal.Text = "" Then
            lblTotal.Text = FormatCurrency("0")
        End If

        ' The old discount is added back, then the new one is subtracted. Example: total $100,
        ' old discount 10, new 15, so 100 + 10 - 15 = $95.
        ls_NewTot = CDbl(lblTotal.Text) + CDbl(fs_GotFocusAmt)
        If lblBalDue.Text = "" Then
            lblBalDue.Text = "0"
        End If
        ls_TotBal = CDbl(lblBalDue.Text) + CDbl(fs_GotFocusAmt)

        ' Apply the discount to the total and balance due.
        ls_Disc = Trim(mskDisc.Text) + ""
        If ls_Disc = "" Then
            ls_Disc = "0"
        End If

        ls_NewTot = ls_NewTot - ls_Disc
        ls_TotBal = ls_TotBal - ls_Disc

        ' Update the total and balance due boxes.
        lblTotal.Text = Format(ls_NewTot, "currency")
        lblBalDue.Text = Format(ls_TotBal, "currency")
        If mskDisc.Text = vbNullString Then
            mskDisc.Text = 0
        End If
        mskDisc.Text = Format(mskDisc.Text, "currency")

    End Sub

    Private Sub mskPaidToday_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        '************************************************************************************************
        ' Change the balance due amount after the amount paid today changes.
        '************************************************************************************************
        On Error GoTo mskPaidToday_Leave_Error

        If Not mskPaidToday.Text = "" Then
            mskPaidToday.Text = mskPaidToday.Text.Replace("$", "")
            If Not IsNumeric(mskPaidToday.Text) Then
                mskPaidToday.Text = "0"
            End If
        End If

        ' Without a total or balance, the paid amount is not applied or reformatted.
        If lblTotal.Text = "" Or lblBalDue.Text = "" Then
            Exit Sub
        End If

        ' Get the update balance due value.
        fs_GotFocusAmt = fs_GotFocusAmt + ""
        If fs_GotFocusAmt = "" Then
            fs_GotFocusAmt = "0"
        End If

        ' Get the total and amount paid today.
        If mskPaidToday.Text = "" Then
            mskPaidToday.Text = 0
        End If


        ' The balance is recomputed from the total alone. Example: total $115, paid today 40,
        ' so balance due is $75.
        Dim ts_NewTot As String = CDbl(lblTotal.Text) & ""
        If ts_NewTot = "" Then
            ts_NewTot = "0"
        End If


        Dim ts_TotBal As String = CDbl(lblBalDue.Text) + CDbl(fs_GotFocusAmt) & ""
        If ts_TotBal = "" Then
            ts_TotBal = "0"
        End If

        Dim ls_PaidToday As String = CDbl(mskPaidToday.Text)
        If ls_PaidToday = "" Then
            ls_PaidToday = "0"
        End If

        ' Apply the paid today amount to the total and balance due.
        ts_TotBal = ts_NewTot - ls_PaidToday

        ' Update the balance due box.
        lblBalDue.Text = Format(ts_TotBal, "currency")


        ' Make sure the paid today box has decimal places in it.
        mskPaidToday.Text = Format(mskPaidToday.Text, "currency")
        Exit Sub

mskPaidToday_Leave_Error:

    End Sub

End Class
