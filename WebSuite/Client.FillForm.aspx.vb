' Clears the client entry form, fills it from one Client row, or does both in that order, so a
' load after a reset overwrites the defaults. A reset blanks the controls, sets the since-date to
' today and status to Active, and loads default taxes and the company invoice message. A load
' reads the row by ClientID, copies each column into its control, and formats phone and zip values
' with patterns held in Session. The term and currency IDs are kept in Session until the reader
' closes, then looked up to get the names the dropdowns select. Every query uses
' Session("cnGlobal") as an already-open connection; the code never opens or closes it.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Math
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportAppServer.ClientDoc
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.Security
Imports System.Security.Cryptography

Partial Public Class Client
    Inherits System.Web.UI.Page

#Region " FP Code for Web Form Designer "

    ''' <summary>
    ''' pDoReset and pDoFlood are independent, and pID is only used when pDoFlood is True; an empty
    ''' pID makes the load step do nothing.
    ''' </summary>
    Private Sub fp_ProcessSessionVariables(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")
        If pDoReset Then
            'Company
            txtCliID.Text = ""
            txtCliCo.Text = ""
            txtCliSt.Text = ""
            txtStreet2.Text = ""
            txtCliCity.Text = ""
            txtCliState.Text = ""
            txtCliZip.Text = ""
            txtCliCountry.Text = ""

            txtCliPhone.Text = ""
            txtCliFax.Text = ""
            txtCliEmail.Text = ""
            txtCliWeb.Text = ""
            txtCliFedId.Text = ""
            txtOther1.Text = ""
            txtOther2.Text = ""

            ' Under Option Strict Off the integers convert to text, so on the 7th of a month the
            ' day combo selects the item whose value is "7".
            cmbDay.SelectedValue = Today.Day
            cmbMonth.SelectedValue = Today.Month
            cmbYear.SelectedValue = Today.Year

            cmbClientStatus.SelectedValue = "Active"
            txtCliMemo.Text = ""

            txtcClientManager.Text = ""
            ddClientSalute.SelectedValue = ""

            txtFName.Text = ""
            txtMI.Text = ""
            txtLastName.Text = ""
            txtPhone.Text = ""
            txtMobile.Text = ""
            txtFax.Text = ""
            txtExt.Text = ""

            ' This call comes before the two Session reads below; if either key were Nothing,
            ' ToString would throw.
            fpgetMET_MST()
            MainServiceTax.Text = Session("ClieMainServiceTax").ToString
            MainExpenseTax.Text = Session("ClieMainExpenseTax").ToString
            chkTaxExempted.Checked = False

            txtOther3.Text = ""
            txtOther4.Text = ""
            txtOther5.Text = ""
            chkJointInvoice.Checked = False
            chkEmailInvoice.Checked = False

            ' If the company message query throws, the message is left blank and the reset still
            ' finishes.
            Try
                txtMsgOnInvoice.Text = gf_ExecuteQueryScalar("Select MessageOnInvoice from Company", CType(Session("cnGlobal"), OleDbConnection))
            Catch ex As Exception
                txtMsgOnInvoice.Text = ""
            End Try
            ' DBNull.Value means "no term or currency" here, and the load step tests for it with
            ' IsDBNull. These values are cleared before the combos are rebuilt and their
            ' selections blanked.
            Session("Clie_TermID") = DBNull.Value
            Session("Clie_CurrencyID") = DBNull.Value
            fp_TermCurrencyCombo()
            ddClientTerm.SelectedValue = ""
            ddClientCurrency.SelectedValue = ""

        End If

        If pDoFlood Then
            Dim myReader As OleDbDataReader = Nothing
            Dim myCommand As OleDb.OleDbCommand = Nothing
            Dim mySQL As String = String.Empty
            Dim termDesc As String = String.Empty
            Dim currDesc As String = String.Empty
            Dim tblMemo As String = String.Empty
            Try
                If pID <> "" Then
                    ' OleDb binds ? placeholders by position, so the single AddWithValue call
                    ' below supplies the ClientID.
                    mySQL = "SELECT * FROM Client WHERE ClientID = ?;"
                    myCommand = New OleDb.OleDbCommand(mySQL, CType(Session("cnGlobal"), OleDbConnection))
                    myCommand.Parameters.AddWithValue("?", pID)
                    myReader = myCommand.ExecuteReader()
                    ' If no row matches, ClientMode is not set to "Edit" and the controls keep
                    ' their current values. If several rows match, the last one read wins.
                    While myReader.Read
                        'Company
                        Session("ClientMode") = "Edit"
                        ' Appending "" turns a DBNull column into an empty string, so it can be
                        ' assigned to Text without a cast.
                        Session("cClientID") = myReader("ClientID") & ""
                        txtCliID.Text = myReader("ClientID") & ""
                        txtCliCo.Text = myReader("ClientCompany") & ""
                        txtCliSt.Text = myReader("ClientStreet") & ""
                        txtStreet2.Text = myReader("ClientStreet2") & ""
                        txtCliCity.Text = myReader("ClientCity") & ""
                        txtCliState.Text = myReader("ClientState") & ""
                        ' The zip is formatted by the phone-number routine using its own Session
                        ' pattern.
                        txtCliZip.Text = gf_FormatPhoneNumber2(CStr(myReader("ClientZip") & ""), Session("ClientZipFrmt"))
                        txtCliCountry.Text = myReader("ClientCountry") & ""

                        txtCliPhone.Text = gf_FormatPhoneNumber2(CStr(myReader("ClientPhone") & ""), Session("ClientDetPhonFrmt"))
                        txtCliFax.Text = gf_FormatPhoneNumber2(CStr(myReader("ClientFax") & ""), Session("ClientMainFaxFrmt"))
                        txtCliEmail.Text = myReader("ClientEmail") & ""
                        txtCliWeb.Text = myReader("ClientURL") & ""
                        ' A null Fed ID leaves the box unchanged, so it is blank only if a reset
                        ' ran first.
                        If Not IsDBNull(myReader("ClientFedID")) Then
                            txtCliFedId.Text = gf_FormatPhoneNumber(myReader("ClientFedID")) & ""
                        End If

                        txtOther1.Text = myReader("ClientOther1") & ""
                        txtOther2.Text = myReader("ClientOther2") & ""
                        If Not IsDBNull(myReader("ClientSince")) Then
                            Dim tmpDate As Date
                            tmpDate = myReader("ClientSince")
                            cmbDay.SelectedValue = tmpDate.Day
                            cmbMonth.SelectedValue = tmpDate.Month
                            ' Only the year goes through gf_HandleMissingComboItem, which runs
                            ' before the year is selected so the assignment below finds a matching
                            ' item. Day and month are selected directly.
                            gf_HandleMissingComboItem(cmbYear, tmpDate.Year.ToString)
                            cmbYear.SelectedValue = tmpDate.Year
                        Else
                            ' A null since-date selects the DD/MM/YYYY placeholder items instead
                            ' of a date.
                            cmbDay.SelectedValue = "DD"
                            cmbMonth.SelectedValue = "MM"
                            cmbYear.SelectedValue = "YYYY"
                        End If

                        cmbClientStatus.SelectedValue = myReader("Status") & ""
                        tblMemo = myReader("ClientMemo") & ""
                        ' The memo is stored as RTF and converted to plain text. An empty memo
                        ' leaves the previous text in place.
                        If tblMemo.Length > 0 Then txtCliMemo.Text = CRTF2Text(tblMemo)

                        txtcClientManager.Text = myReader("EmployeeID") & ""
                        ' A non-empty salutation is passed through gf_HandleMissingComboItem
                        ' first, so the SelectedValue assignment on the next line can match it.
                        If ((myReader("ClientMainSalt") & "") <> "") Then gf_HandleMissingComboItem(ddClientSalute, gf_CleanString(myReader("ClientMainSalt").ToString))
                        ddClientSalute.SelectedValue = gf_CleanString(myReader("ClientMainSalt").ToString) & ""
                        txtFName.Text = myReader("ClientFName") & ""
                        txtMI.Text = myReader("ClientMI") & ""
                        txtLastName.Text = myReader("ClientLName") & ""
                        txtPhone.Text = gf_FormatPhoneNumber2(myReader("ClientMainPhone") & "", Session("ClientMainPhoneFrmt"))
                        txtMobile.Text = gf_FormatPhoneNumber2(myReader("MobileNumber") & "", Session("ClientDetMobileFrmt"))
                        txtFax.Text = gf_FormatPhoneNumber2(myReader("ClientMainFax") & "", Session("ClientDetFaxFrmt"))
                        txtExt.Text = myReader("ClientMainExt") & ""
                        If Not IsDBNull(myReader("MainServiceTax")) Then
                            ' Null tax columns show "0" rather than the company defaults loaded by
                            ' a reset.
                            MainServiceTax.Text = myReader("MainServiceTax")
                        Else : MainServiceTax.Text = "0"
                        End If
                        If Not IsDBNull(myReader("MainExpenseTax")) Then
                            MainExpenseTax.Text = myReader("MainExpenseTax")
                        Else : MainExpenseTax.Text = "0"
                        End If
                        If Not IsDBNull(myReader("NoTax")) Then
                            chkTaxExempted.Checked = myReader("NoTax")
                        Else : chkTaxExempted.Checked = "0"
                        End If

                        txtOther3.Text = myReader("ClientOther3") & ""
                        txtOther4.Text = myReader("ClientOther4") & ""
                        txtOther5.Text = myReader("ClientOther5") & ""
                        ' These two flags are read without a DBNull check. A null raises a
                        ' conversion exception, and the Catch below then exits with the form only
                        ' partly filled.
                        chkJointInvoice.Checked = myReader("Joint_Invoice")
                        chkEmailInvoice.Checked = myReader("Email_Invoice")
                        ' Cleared first so an empty column does not leave the company default
                        ' message from a reset.
                        txtMsgOnInvoice.Text = ""
                        tblMemo = myReader("MessageOnInvoice") & ""
                        If tblMemo.Length > 0 Then txtMsgOnInvoice.Text = CRTF2Text(tblMemo)

                        ' Only the IDs are stored here. The name lookups need a new command on the
                        ' same connection, so they run after the reader is closed.
                        If Not IsDBNull(myReader("TermID")) Then Session("Clie_TermID") = myReader("TermID")

                        If Not IsDBNull(myReader("CurrencyID")) Then Session("Clie_CurrencyID") = myReader("CurrencyID")

                    End While : myReader.Close() : myReader = Nothing
                    ' The GUID goes into the SQL text in provider-specific form: the SQL provider
                    ' compares it with a quoted '{...}' string, and any other provider uses a
                    ' {guid {...}} literal.
                    If Not IsDBNull(Session("Clie_TermID")) Then
                        If UCase(Session("gs_DataProvider")) = "SQL" Then
                            mySQL = "Select Name from TermsTable where TermID = '{" & Session("Clie_TermID").ToString & "}'"
                        Else
                            mySQL = "Select Name from TermsTable where TermID = {guid {" & Session("Clie_TermID").ToString & "}}"
                        End If
                        myCommand = New OleDb.OleDbCommand(mySQL, CType(Session("cnGlobal"), OleDbConnection))
                        ' ExecuteScalar returns the Name from the first matching row. The dropdown
                        ' is then selected by that name, not by the ID.
                        termDesc = myCommand.ExecuteScalar
                        ddClientTerm.SelectedValue = termDesc & ""
                    End If
                    If Not IsDBNull(Session("Clie_CurrencyID")) Then
                        If UCase(Session("gs_DataProvider")) = "SQL" Then
                            mySQL = "Select Country from CurrencyMultiplier where CurrencyID = '{" & Session("Clie_CurrencyID").ToString & "}'"
                        Else
                            mySQL = "Select Country from CurrencyMultiplier where CurrencyID = {guid {" & Session("Clie_CurrencyID").ToString & "}}"
                        End If
                        myCommand = New OleDb.OleDbCommand(mySQL, CType(Session("cnGlobal"), OleDbConnection))
                        currDesc = myCommand.ExecuteScalar
                        ddClientCurrency.SelectedValue = currDesc & ""
                    End If
                End If
            Catch ex As Exception
                ' Any exception ends the method silently; the Finally block still runs.
                Exit Sub
            Finally
                ' The reader is closed here only when an exception interrupted the read loop,
                ' because the normal path has already closed it and set it to Nothing.
                If Not myReader Is Nothing Then myReader.Close() : myReader = Nothing
                myCommand = Nothing
                mySQL = Nothing
                termDesc = Nothing
                currDesc = Nothing
                tblMemo = Nothing
            End Try
        End If
    End Sub
#End Region


End Class
