Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.UI.WebControls.Style
Imports System.Web.UI.WebControls

Imports System.Web.UI.Page

Partial Public Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, System.Web.UI.ICallbackEventHandler

    ''' <summary>
    ''' Doubles every apostrophe so the value can sit inside a single-quoted SQL literal; appending
    ''' "" first turns a Nothing argument into an empty string. For example, O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function fp_SqlText(ByVal pValue As String) As String
        Return Replace(pValue & "", "'", "''")
    End Function

    ''' <summary>
    ''' Turns the entry form into one ExpenseLog row and returns True only when the final INSERT or
    ''' UPDATE runs without an exception. When pIsExisting is True it updates the row whose GUID is
    ''' in txtELID; when it is False it inserts a row under a new GUID. The steps run in order:
    ''' check the fields, check the date window, check unit and contract limits, then resolve
    ''' billable, description, units, taxes, markup and cost. The charge is computed last. Every
    ''' early exit returns False, most of them after registering a browser alert. cmdUpdate_Click
    ''' and lnkUpdate_Click call it with True and use the result to decide which buttons stay
    ''' enabled.
    ''' </summary>
    Private Function fp_updateEL(ByVal pIsExisting As Boolean) As Boolean
        Dim sSQL As String
        Dim sELID As String = String.Empty
        Dim sELDate As String = String.Empty
        Dim sEmpID As String = String.Empty
        Dim sProjectID As String = String.Empty
        Dim sExpID As String = String.Empty
        Dim sDesc As String = String.Empty
        Dim vCost As Decimal = 0
        Dim sETax1 As Decimal = 0
        Dim sETax2 As Decimal = 0
        Dim sETax3 As Decimal = 0
        Dim Tax1CalcType As Short = 0
        Dim Tax2CalcType As Short = 0
        Dim Tax3CalcType As Short = 0
        ' sBill goes to ELBillable, dbnul3 to ELPosted, dbnul4 to Reimbursable, dbnul5 to ELPaid
        ' and dbnul1 to ApprovalStatus. The first four use -1 for true and 0 for false; dbnul1 is
        ' 1 when submitted.
        Dim sBill As Short = 0
        Dim dbnul3 As Short = 0
        Dim sNotes As String = ""
        Dim dbnul1 As Short = 0
        Dim dbnul4 As Short = 0
        Dim dbnul5 As Short = 0
        Dim Tax1_Rate As String = String.Empty
        Dim sTaxFlag As String = String.Empty
        Dim wEmpId As String = String.Empty
        ' CalCost and dtax1 to dtax3 hold expense-table defaults. The fee schedule loop falls back
        ' to them when a schedule row has a null cost or tax rate.
        Dim CalCost As Decimal = 0
        Dim dtax1 As Decimal = 0
        Dim dtax2 As Decimal = 0
        Dim dtax3 As Decimal = 0
        Dim dMU As Decimal = 0
        Dim cidb As OleDbCommand = Nothing
        Dim radb As OleDbDataReader = Nothing
        ' packedMsgs gathers problems that do not stop the save. When wErr is True they are shown
        ' in txtMsg just before the SQL runs.
        Dim packedMsgs As String = ""
        Dim wErr As Boolean = False
        Dim IsDefaultTime As Boolean = False

        Dim vMarkup As Decimal
        Dim Raisewarning As Boolean
        Dim strStopatctrl As String
        Dim strLimitMsg As String
        Dim ExpUnits As String

        ' The expense, employee/project and second lookup boxes must all be filled. Otherwise the
        ' save buttons are disabled and the function returns False before touching the database.
        If txtExpense.Text = String.Empty Or txtEmpProj.Text = String.Empty Or txtEmpProj2.Text = String.Empty Then
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            fp_updateEL = False
            ' ClientScript registers a given type and key only once per page. Later alerts in this
            ' method reuse the key "Alert Message", so only the first of them reaches the browser.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(EL1), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Function
        End If

        'Check for Required fields
        'Validate the users date entry
        'Default values if applicable

        sELID = txtELID.Text
        Dim gELID As Guid
        ' Any text that is not a GUID clears sELID. An update then records the "Lost pointer"
        ' message, which goes into packedMsgs rather than causing an immediate exit.
        If Not Guid.TryParse(sELID.Trim, gELID) Then
            sELID = ""
        End If
        If sELID.Trim = "" And pIsExisting Then
            wErr = True
            packedMsgs += "Lost pointer to record. Select data again from grid." & vbCrLf
        End If
        Dim strLimit As String = ""

        ' The entry date comes from the second set of day/month/year dropdowns. iDays is today
        ' minus that date, so a past date is positive and a future date is negative. For example,
        ' an entry dated 10 days ago gives 10.
        sELDate = mdlGProc.gf_ConvertDateToString(ddDay2.SelectedValue, ddMonth2.SelectedValue, ddYear2.SelectedValue)
        Dim iDays As Integer = DateDiff(DateInterval.Day, CDate(sELDate), CDate(Now.ToShortDateString))
        ' The date window applies only when giTEAdjustDateBeyondSystemSettings is False. For
        ' example, with DATE_ENT_OLDER_EXP at 30, an entry 31 days old fails. With
        ' DATE_ENT_GREATER_EXP at 7, an entry 8 days ahead gives iDays -8, and 8 > 7 fails.
        If Session("giTEAdjustDateBeyondSystemSettings") = False Then
            Dim OlderDate As Integer = Session("DATE_ENT_OLDER_EXP")
            Dim greaterDate As Integer = Session("DATE_ENT_GREATER_EXP")
            Select Case iDays
                ' Today's date is always accepted.
                Case 0
                Case Is > 0
                    ' The empty Then branch lets dates within the allowed age fall through to the
                    ' rest of the save.
                    If iDays <= OlderDate Then
                    Else
                        Dim a3a As String
                        ' The "\n" stays literal in the VB string and becomes a line break once
                        ' the browser parses the JavaScript alert text.
                        a3a = "Your securtiy settings restrict you from recording a expense entry \n"
                        a3a = a3a & "that is more than " & OlderDate & " days old."
                        Me.Page.ClientScript.RegisterStartupScript(GetType(EL1), "Alert1Message", "<script language=Javascript>alert('" & a3a & "') </script>")
                        fp_updateEL = False
                        Exit Function
                    End If
                Case Is < 0
                    If -iDays > greaterDate Then
                        Dim a2a As String
                        a2a = "Your securtiy settings restrict you from recording a expense entry \n"
                        a2a = a2a & "that is more than " & greaterDate & " days in advance."
                        Me.Page.ClientScript.RegisterStartupScript(GetType(EL1), "Alert1Message", "<script language=Javascript>alert('" & a2a & "') </script>")
                        fp_updateEL = False
                        Exit Function
                    End If
            End Select
        End If
        sEmpID = ""
        sProjectID = ""

        ' Which box holds the employee depends on cmbViewBy. Views 0 and 2 put the employee or
        ' vendor in txtEmpProj and the project in txtEmpProj2; view 1 swaps them. This matches the
        ' labels set in cmbViewBy_SelectedIndexChanged.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            sEmpID = txtEmpProj.Text
            sProjectID = txtEmpProj2.Text
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            sEmpID = txtEmpProj2.Text
            sProjectID = txtEmpProj.Text
        End If


        sExpID = txtExpense.Text
        ' This exit shows no alert. It is reached, for example, when cmbViewBy has an index
        ' outside 0 to 2 and neither ID was assigned.
        If sEmpID = "" Or sProjectID = "" Or sExpID = "" Then
            fp_updateEL = False
            Exit Function
        End If
        Dim exErr As Exception
        ' Users without access to the billable column get the expense's ExpBillable value, which
        ' is also written back to the checkbox (-1 ticks it, 0 clears it). Any failure in that
        ' lookup or its conversion leaves the entry billable (-1). Otherwise a ticked box gives -1
        ' and an unticked one leaves 0.
        If Session("giELAccesBillCol") = False Then
            'Select ExpBillable
            Try
                sBill = mdlGProc.gf_ExecuteQueryScalar("SELECT ExpBillable FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';", Session("CnGlobal"))
            Catch exErr
                sBill = -1
            End Try

            chkBillable.Checked = sBill
        ElseIf chkBillable.Checked = True Then
            sBill = -1
        End If

        Dim strSql1 As String
        ' With description editing allowed, the typed text is trimmed, cut to 100 characters and
        ' passed through gf_CleanString. Otherwise the expense's default description is used with
        ' its apostrophes doubled. sDesc is placed into the SQL below without another fp_SqlText
        ' call.
        If Session("gi_ELAllowDescriptionEdit") = True Then
            sDesc = txtELDescription.Text.Trim
            If sDesc.Length > 100 Then
                sDesc = sDesc.Substring(0, 100)
            End If
            sDesc = mdlGProc.gf_CleanString(sDesc)
        Else
            strSql1 = "SELECT ExpDescription FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';"
            sDesc = fp_SqlText(mdlGProc.gf_ExecuteQueryScalar(strSql1, Session("CnGlobal")))
        End If

        ' Blank units count as one unit. The text is read as a US-formatted number and converted
        ' to the current culture's decimal.
        ExpUnits = txtUnits.Text.Trim

        If ExpUnits = "" Then
            ExpUnits = "1"
        End If
        Dim vActUnit As Decimal = mdlGProc.gf_ConvertUSNumToGlobalDecimal(ExpUnits)
        Dim vUnitRate As Double = 0
        Dim vConActUnit As Double = vActUnit
        Dim UnitsAssigned As Double = 0
        ' The check below reads vUnitRate, UnitsAssigned and Raisewarning as they stand after this
        ' call. Raisewarning starts False, so no unit limit is tested unless the call sets it.
        mdlGProc.gp_CheckControlHoursUnits(Session, sProjectID, sEmpID, sExpID, -1, vUnitRate, UnitsAssigned, Raisewarning, sELID)


        If Raisewarning = True Then
            If UnitsAssigned > 0 Then
                ' The limit is passed when the assigned units minus (vUnitRate plus this entry's
                ' units) drops below zero. For example, 10 assigned, vUnitRate 8 and 3 entered
                ' gives 10 - 11 = -1, and the message reports an excess of 1 unit. The save stops
                ' only when the project's StopatCtrlExp is "-1"; otherwise it continues silently.
                If UnitsAssigned - (vUnitRate + vConActUnit) < 0 Then
                    strStopatctrl = mdlGProc.gf_ExecuteQueryScalar("SELECT StopatCtrlExp FROM Project WHERE ProjectID = '" & fp_SqlText(sProjectID) & "';", Session("cnGlobal"))
                    If strStopatctrl = "-1" Then
                        strLimitMsg = "By recording this expense you have exceeded the assigned " & UnitsAssigned.ToString & " units "
                        strLimitMsg = strLimitMsg & "by " & (vUnitRate + vConActUnit - UnitsAssigned) & " units.\n"
                        strLimitMsg += "The settings for this " & Session("gs_Project_CusLabels_0") & " prevent you from recording expenses beyond the "
                        strLimitMsg += "assigned units. Please contact your supervisor.\n"
                        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(EL1), "Alert Message", "<script language=Javascript> alert('" & strLimitMsg & "'); </script>")
                        ' Units Assigned Exceeded
                        fp_updateEL = False
                        Exit Function
                    End If
                End If
            End If
        End If


        ' Ticking Submit stores ApprovalStatus 1; otherwise it stays 0.
        If chkSubmit.Checked = True Then
            dbnul1 = 1
        End If


        ' New entries take AutoApproveEL from the project. Any nonzero value forces ELPosted to -1
        ' whatever chkApproved says. Updates start from 0, so the Approved checkbox alone decides.
        If pIsExisting = False Then
            strSql1 = "SELECT AutoApproveEL FROM Project WHERE ProjectID = '" & fp_SqlText(sProjectID) & "';"
            dbnul3 = mdlGProc.gf_ExecuteQueryScalar(strSql1, Session("CnGlobal"))
        End If
        If dbnul3 = 0 Then
            If chkApproved.Checked Then
                dbnul3 = -1
            Else
                dbnul3 = 0
            End If
        Else
            dbnul3 = -1
        End If

        ' A disabled Reimbursable box means the value comes from the expense record, with an empty
        ' result giving 0. An enabled box converts directly: CShort(True) is -1 and CShort(False)
        ' is 0.
        If chkReimb.Enabled = False Then

            sSql = "SELECT Reimbursable FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';"
            strSql1 = mdlGProc.gf_ExecuteQueryScalar(sSql, Session("cnGlobal"))
            If strSql1 <> "" Then
                dbnul4 = CShort(strSql1)
            Else
                dbnul4 = 0
            End If
        Else
            dbnul4 = CShort(chkReimb.Checked)
        End If

        ' A paid entry is always stored as reimbursable as well.
        If chkPaid.Checked = True Then
            dbnul5 = -1
            dbnul4 = -1
        End If

        ' Posted entries record the current user, in upper case, as ApprovedBy. Otherwise the
        ' ApprovedBy column is left out of the statement entirely.
        If dbnul3 = -1 Then
            wEmpId = UCase(Session("gs_UserID"))
        End If

        sETax1 = 0
        sETax2 = 0
        sETax3 = 0

        ' NoTax of "-1" marks a project whose entries are not taxed. That value decides which
        ' branch each of the three tax blocks takes.
        Dim pStrCmd As String = "SELECT NoTax FROM Project WHERE ProjectID='" & fp_SqlText(sProjectID) & "'"
        Dim NotTaxed As String = mdlGProc.gf_ExecuteQueryScalar(pStrCmd, Session("cnGlobal"))

        Try
            ' On a taxed project, or for any update, tax 1 is resolved in one of three ways. If
            ' the field is shown, a typed non-zero value is kept, while blank or zero takes the
            ' expense's Tax1_Rate for new rows and 0 for updates. If the expense or employee
            ' differs from the one remembered in PreviousEID or PreviousEmpID, the expense rate
            ' replaces the typed value, or 0 on a NoTax project. For example, switching to an
            ' expense rated 5 replaces a typed 7 with 5. Hidden fields use the expense rate on
            ' insert and the stored ELTax1 on update.
            If NotTaxed <> "-1" OrElse pIsExisting = True Then
                If Session("ShowTax1FieldforEE") = True Then
                    If txtELTax1.Text.Trim <> "" Then
                        sETax1 = CType(txtELTax1.Text, Decimal)
                    End If
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar("SELECT Tax1_Rate FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';", Session("cnGlobal"))

                    If txtELTax1.Text.Trim = "" Or CDec(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax1.Text)) = 0 Then
                        If pIsExisting = False Then
                            sETax1 = CDec(Tax1_Rate)
                        Else
                            sETax1 = 0
                        End If
                    ElseIf Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax1 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax1.Text)
                    End If
                    If Session("PreviousEID") <> sExpID Then
                        sETax1 = IIf(NotTaxed = "-1", 0, Tax1_Rate)
                    End If
                    If Session("PreviousEmpID") <> sEmpID Then
                        sETax1 = IIf(NotTaxed = "-1", 0, Tax1_Rate)
                    End If
                ElseIf pIsExisting = False Then
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar("SELECT Tax1_Rate FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';", Session("cnGlobal"))
                    If Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax1 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(Tax1_Rate)
                    End If
                Else
                    pStrCmd = "SELECT ELTax1 FROM ExpenseLog WHERE "
                    ' The ELID literal depends on the provider: SQL takes a quoted '{guid}'
                    ' string, and any other provider gets the {guid {...}} form.
                    If Session("gs_DataProvider") = "SQL" Then
                        pStrCmd = pStrCmd & " ELID = '{" & sELID & "}';"
                    Else
                        pStrCmd = pStrCmd & " ELID = {guid {" & sELID & "}};"
                    End If
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar(pStrCmd, Session("cnGlobal"))
                    If Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax1 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(Tax1_Rate)
                    End If
                End If
                ' dtax1 keeps the rate just looked up as the fee schedule fallback. An empty rate
                ' makes CDec throw; the empty Catch then leaves dtax1 at 0 and keeps sETax1 as
                ' already set.
                dtax1 = CDec(Tax1_Rate)
            Else
                ' A new entry on a NoTax project keeps all three typed taxes, with blanks counted
                ' as zero. That is why the tax 2 and tax 3 blocks below have no Else branch.
                sETax1 = IIf(txtELTax1.Text.Trim = "", 0, CDec(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax1.Text)))

                sETax2 = IIf(txtELTax2.Text.Trim = "", 0, CDec(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax2.Text)))

                sETax3 = IIf(txtELTax3.Text.Trim = "", 0, CDec(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax3.Text)))

            End If
        Catch
        End Try
        Try
            If NotTaxed <> "-1" OrElse pIsExisting = True Then
                ' Tax 2 follows the same rules as tax 1, using Tax2_Rate and ELTax2. The Tax1_Rate
                ' variable is reused to hold the tax 2 rate.
                If Session("ShowTax2FieldforEE") = True Then

                    If txtELTax2.Text.Trim <> "" Then
                        sETax2 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax2.Text)
                    End If
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar("SELECT Tax2_Rate FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';", Session("cnGlobal"))
                    If txtELTax2.Text.Trim = "" Or CDec(mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax2.Text)) = 0 Then
                        If pIsExisting = False Then
                            sETax2 = CDec(Tax1_Rate)
                        Else
                            sETax2 = 0
                        End If
                    ElseIf Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax2 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(txtELTax2.Text)
                    End If
                    If Session("PreviousEID") <> sExpID Then
                        sETax2 = IIf(NotTaxed = "-1", 0, Tax1_Rate)
                    End If
                    If Session("PreviousEmpID") <> sEmpID Then
                        sETax2 = IIf(NotTaxed = "-1", 0, Tax1_Rate)
                    End If
                ElseIf pIsExisting = False Then
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar("SELECT Tax2_Rate FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';", Session("cnGlobal"))
                    If Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax2 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(Tax1_Rate)
                    End If
                Else
                    pStrCmd = "SELECT ELTax2 FROM ExpenseLog WHERE "
                    If Session("gs_DataProvider") = "SQL" Then
                        pStrCmd = pStrCmd & " ELID = '{" & sELID & "}';"
                    Else
                        pStrCmd = pStrCmd & " ELID = {guid {" & sELID & "}};"
                    End If
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar(pStrCmd, Session("cnGlobal"))
                    If Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax2 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(Tax1_Rate)
                    End If
                End If
                dtax2 = mdlGProc.gf_ConvertUSNumToGlobalDecimal(Tax1_Rate)
            End If
        Catch
        End Try

        Try
            If NotTaxed <> "-1" OrElse pIsExisting = True Then
                ' Tax 3 follows the same rules using Tax3_Rate and ELTax3. Any conversion error
                ' again ends only this block.
                If Session("ShowTax3FieldforEE") = True Then
                    If txtELTax3.Text.Trim <> "" Then
                        sETax3 = CDec(txtELTax3.Text)
                    End If
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar("SELECT Tax3_Rate FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';", Session("cnGlobal"))
                    If txtELTax3.Text.Trim = "" Or CDec(txtELTax3.Text) = 0 Then
                        If pIsExisting = False Then
                            sETax3 = CDec(Tax1_Rate)
                        Else
                            sETax3 = 0
                        End If
                    ElseIf Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax3 = txtELTax3.Text
                    End If
                    If Session("PreviousEID") <> sExpID Then
                        sETax3 = IIf(NotTaxed = "-1", 0, Tax1_Rate)
                    End If
                    If Session("PreviousEmpID") <> sEmpID Then
                        sETax3 = IIf(NotTaxed = "-1", 0, Tax1_Rate)
                    End If
                ElseIf pIsExisting = False Then
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar("SELECT Tax3_Rate FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';", Session("cnGlobal"))
                    If Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax3 = CDec(Tax1_Rate)
                    End If
                Else
                    pStrCmd = "SELECT ELTax3 FROM ExpenseLog WHERE "
                    If Session("gs_DataProvider") = "SQL" Then
                        pStrCmd = pStrCmd & " ELID = '{" & sELID & "}';"
                    Else
                        pStrCmd = pStrCmd & " ELID = {guid {" & sELID & "}};"
                    End If
                    Tax1_Rate = mdlGProc.gf_ExecuteQueryScalar(pStrCmd, Session("cnGlobal"))
                    If Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                        sETax3 = CDec(Tax1_Rate)
                    End If
                End If
                dtax3 = CDec(Tax1_Rate)
            End If
        Catch
        End Try
        ' ELTaxFlag is "-1" when any of the three taxes is non-zero and "0" when all are zero.
        If sETax1 = 0 And sETax2 = 0 And sETax3 = 0 Then
            sTaxFlag = "0"
        Else
            sTaxFlag = "-1"
        End If

        Dim strMU As String
        strMU = Me.txtMU.Text.Trim
        ' This first pass takes the typed markup when it converts. Any error here is ignored and
        ' leaves vMarkup and dMU at 0.
        Try
            vMarkup = CDec(strMU)
            dMU = vMarkup
        Catch ex As Exception
        End Try

        Try
            ' A blank markup is treated as "0" in both the variable and the box. A markup that
            ' differs from PreviousMarkUP is taken as typed. An unchanged zero markup falls back
            ' to the expense's ExpMarkup. For example, previous "0" and box "0" with ExpMarkup 15
            ' gives 15. Only an overflow is turned into a message here.
            If strMU = "" Then
                strMU = "0"
                Me.txtMU.Text = "0"
            End If
            If Session("PreviousMarkUP") <> strMU Then
                vMarkup = CDec(Me.txtMU.Text.Trim)
                dMU = vMarkup
            ElseIf Me.txtMU.Text.Trim = "" Or Me.txtMU.Text.Trim = "0" Then
                Dim sSqlMarkup As String = "SELECT ExpMarkup FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';"
                Dim strMarkup As String = mdlGProc.gf_ExecuteQueryScalar(sSqlMarkup, Session("cnGlobal"))
                If strMarkup = "" Then
                    strMarkup = "0"
                End If
                strMU = strMarkup
                vMarkup = CDec(strMU)
                dMU = vMarkup
            End If
        Catch exOverFlow As OverflowException
            wErr = True
            packedMsgs += "Value is too large for Mark Up field." & vbCrLf
        End Try
        '---------------------------------Cost Limits---------------------------------------------------

        Dim FSExpID As String = String.Empty
        strLimit = String.Empty
        ' When gp_CheckLockContractAmount returns True, strLimit carries the alert text. If
        ' ELStopAtLimit is set, the entry is marked billable, the flag is reset to False and the
        ' save goes on. Otherwise the alert is shown and the function returns False. FSExpID, as
        ' it stands after this call, selects the fee schedule path below.
        If mdlGProc.gp_CheckLockContractAmount(Session, sProjectID, CType(Session("CnGlobal"), OleDbConnection), sBill, strLimit, FSExpID) = True Then
            If Session("ELStopAtLimit") = True Then
                sBill = -1
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(EL1), "Alert Message", "<script language=Javascript> alert('" & strLimit & "'); </script>")
                Session("ELStopAtLimit") = False
            Else
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(EL1), "Alert Message", "<script language=Javascript> alert('" & strLimit & "'); </script>")
                fp_updateEL = False
                Exit Function
            End If
        End If


        Dim strCost As String
        strCost = Me.txtCost.Text.Trim

        Dim stridb As String

        ' The fee schedule path reads detail rows for FSExpID that match this expense, directly or
        ' through its expense group, and this employee, directly or through its employee group.
        ' Each row read overwrites cost, markup, taxes and reimbursable, so the last matching row
        ' decides.
        If FSExpID <> "" Then
            stridb = "SELECT fsd.FSExpID, fsd.ExpID, fsd.ExpCost, fsd.Amount, fsd.FSExpMarkup, fsd.Reimbursable, "
            stridb = stridb & "fsd.EmployeeID, fsd.Tax1_Rate, fsd.Tax2_Rate, fsd.Tax3_Rate, fsd.EGID, fsd.XGID, "
            stridb = stridb & "ExpenseGroupDetail.ExpID " & ", EmployeeGroupDetail.EmployeeID "
            stridb = stridb & " FROM Employee RIGHT JOIN (((FeeScheduleDetailExp AS fsd LEFT JOIN ExpenseGroupDetail "
            stridb = stridb & "ON fsd.XGID = ExpenseGroupDetail.XGID) LEFT JOIN EmployeeGroupDetail ON "
            stridb = stridb & "fsd.EGID = EmployeeGroupDetail.EGID) LEFT JOIN Employee AS Employee_1 ON "
            stridb = stridb & "fsd.EmployeeID = Employee_1.EmployeeID) ON "
            stridb = stridb & "Employee.EmployeeID = EmployeeGroupDetail.EmployeeID "
            stridb = stridb & " WHERE ((FSExpID = '" & fp_SqlText(FSExpID) & "') "
            stridb = stridb & " AND ((fsd.ExpID = '" & fp_SqlText(Trim(sExpID)) & "' OR "
            stridb = stridb & "ExpenseGroupDetail.ExpID = '" & fp_SqlText(Trim(sExpID)) & "') AND "
            stridb = stridb & "(fsd.EmployeeID = '" & fp_SqlText(Trim(sEmpID)) & "' OR "
            stridb = stridb & "EmployeeGroupDetail.EmployeeID = '" & fp_SqlText(Trim(sEmpID)) & "')));"
            cidb = New OleDbCommand(stridb, CType(Session("CnGlobal"), OleDbConnection))
            radb = cidb.ExecuteReader
            If radb.HasRows = True Then
                While radb.Read
                    If pIsExisting = True Then 'for an update 
                        ' Updates take the typed cost, with blank or "0" giving 0. New rows take
                        ' the schedule's ExpCost, or the expense-table rate when that is null, and
                        ' also keep the rate in CalCost. A changed expense or employee then resets
                        ' the cost to the schedule cost or CalCost. For example, a new row with
                        ' schedule cost 50 and a typed 60 ends at 60, because a positive typed
                        ' cost wins.
                        If txtCost.Text.Trim = "" Or txtCost.Text = "0" Then
                            vCost = 0
                            txtCost.Text = "0"
                        ElseIf strCost.Trim <> "" And strCost.Trim <> "0" Then
                            vCost = CDec(txtCost.Text.Trim)
                        End If
                    Else 'for an new record
                        If IsDBNull(radb("ExpCost")) = False Then
                            If radb("ExpCost") & "" <> "" Then
                                vCost = CDec(radb("ExpCost") & "")
                            End If
                        Else
                            vCost = ff_GetRatesFromExpenseTable(sExpID)
                            CalCost = vCost
                        End If
                    End If

                    If Session("PreviousEID") <> sExpID Then
                        vCost = IIf(IsDBNull(radb("ExpCost")) = True, CalCost, radb("ExpCost"))
                    End If
                    If Session("PreviousEmpID") <> sEmpID Then
                        vCost = IIf(IsDBNull(radb("ExpCost")) = True, CalCost, radb("ExpCost"))
                    End If
                    ' A blank cost box is set to 0 so the CDbl test on the next line cannot fail
                    ' on empty text.
                    If txtCost.Text.Trim = "" Then
                        txtCost.Text = 0
                    End If

                    If pIsExisting = False And CDbl(txtCost.Text) > 0 Then
                        vCost = txtCost.Text.Trim
                    End If

                    ' Markup follows the same order as cost. Typed for updates, schedule
                    ' FSExpMarkup for new rows, reset to the schedule value or dMU when the
                    ' expense or employee changed, and a positive typed markup wins on new rows.
                    If pIsExisting = True Then
                        If txtMU.Text.Trim = "" Or txtMU.Text = "0" Then
                            vMarkup = 0
                            txtMU.Text = "0"
                        ElseIf strMU <> "" And strMU <> "0" Then
                            vMarkup = CDec(txtMU.Text.Trim)
                        End If
                    Else
                        If Not IsDBNull(radb("FSExpMarkup")) Then
                            If radb("FSExpMarkup") & "" <> "" Then
                                vMarkup = CDec(radb("FSExpMarkup") & "")
                            End If
                        End If
                    End If

                    If Session("PreviousEID") <> sExpID Then
                        vMarkup = IIf(IsDBNull(radb("FSExpMarkup")) = True, dMU, radb("FSExpMarkup"))
                    End If
                    If Session("PreviousEmpID") <> sEmpID Then
                        vMarkup = IIf(IsDBNull(radb("FSExpMarkup")) = True, dMU, radb("FSExpMarkup"))
                    End If
                    If txtMU.Text.Trim = "" Then
                        txtMU.Text = 0
                    End If
                    'Trap ammount tax
                    If pIsExisting = False And CDbl(txtMU.Text) > 0 Then
                        vMarkup = txtMU.Text.Trim
                    End If

                    ' On taxed projects each schedule tax rate follows the same pattern as cost
                    ' and markup. The fallbacks are dtax1 to dtax3 from the earlier expense
                    ' lookups.
                    If NotTaxed <> "-1" Then
                        If pIsExisting = True Then
                            If txtELTax1.Text.Trim = "" Or txtELTax1.Text = "0" Then
                                sETax1 = 0
                            ElseIf Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                                sETax1 = txtELTax1.Text
                            End If
                        Else
                            If IsDBNull(radb("Tax1_Rate")) = False Then
                                If radb("Tax1_Rate") & "" <> "" Then
                                    sETax1 = CDec(radb("Tax1_Rate") & "")
                                End If
                            End If
                        End If
                        If Session("PreviousEID") <> sExpID Then
                            sETax1 = IIf(IsDBNull(radb("Tax1_Rate")) = True, dtax1, radb("Tax1_Rate"))
                        End If
                        If Session("PreviousEmpID") <> sEmpID Then
                            sETax1 = IIf(IsDBNull(radb("Tax1_Rate")) = True, dtax1, radb("Tax1_Rate"))
                        End If
                        If txtELTax1.Text.Trim = "" Then
                            txtELTax1.Text = 0
                        End If
                        'Trap ammount tax
                        If pIsExisting = False And CDbl(txtELTax1.Text) > 0 Then
                            sETax1 = txtELTax1.Text.Trim
                        End If

                        If pIsExisting = True Then
                            If txtELTax2.Text.Trim = "" Or txtELTax2.Text = "0" Then
                                sETax2 = 0
                            ElseIf Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                                sETax2 = txtELTax2.Text
                            End If
                        Else
                            If IsDBNull(radb("Tax2_Rate")) = False Then
                                If radb("Tax2_Rate") & "" <> "" Then
                                    sETax2 = CDec(radb("Tax2_Rate") & "")
                                End If
                            End If
                        End If
                        If Session("PreviousEID") <> sExpID Then
                            sETax2 = IIf(IsDBNull(radb("Tax2_Rate")) = True, dtax2, radb("Tax2_Rate"))
                        End If
                        If Session("PreviousEmpID") <> sEmpID Then
                            sETax2 = IIf(IsDBNull(radb("Tax2_Rate")) = True, dtax2, radb("Tax2_Rate"))
                        End If
                        If txtELTax2.Text.Trim = "" Then
                            txtELTax2.Text = 0
                        End If
                        'Trap ammount tax
                        If pIsExisting = False And CDbl(txtELTax2.Text) > 0 Then
                            sETax2 = txtELTax2.Text.Trim
                        End If

                        If pIsExisting = True Then
                            If txtELTax3.Text.Trim = "" Or txtELTax3.Text = "0" Then
                                sETax3 = 0
                            ElseIf Tax1_Rate <> "" And Tax1_Rate <> "0" Then
                                sETax3 = txtELTax3.Text
                            End If
                        Else
                            If IsDBNull(radb("Tax3_Rate")) = False Then
                                If radb("Tax3_Rate") & "" <> "" Then
                                    sETax3 = CDec(radb("Tax3_Rate") & "")
                                End If
                            End If
                        End If
                        If Session("PreviousEID") <> sExpID Then
                            sETax3 = IIf(IsDBNull(radb("Tax3_Rate")) = True, dtax3, radb("Tax3_Rate"))
                        End If
                        If Session("PreviousEmpID") <> sEmpID Then
                            sETax3 = IIf(IsDBNull(radb("Tax3_Rate")) = True, dtax3, radb("Tax3_Rate"))
                        End If
                        If txtELTax3.Text.Trim = "" Then
                            txtELTax3.Text = 0
                        End If
                        'Trap ammount tax
                        If pIsExisting = False And CDbl(txtELTax3.Text) > 0 Then
                            sETax3 = txtELTax3.Text.Trim
                        End If
                    End If
                    ' A non-null schedule Reimbursable value is used for new rows, while updates
                    ' use the checkbox. A reimbursable result ticks chkPaid; otherwise dbnul5 and
                    ' the Paid box are cleared.
                    If IsDBNull(radb("Reimbursable")) = False Then
                        If radb("Reimbursable") & "" <> "" Then
                            dbnul4 = CShort(radb("Reimbursable") & "")
                            If pIsExisting = True Then
                                If chkReimb.Checked = True Then
                                    dbnul4 = -1
                                Else
                                    dbnul4 = 0
                                End If
                            End If
                            If dbnul4 = -1 Then
                                chkPaid.Checked = True
                            Else
                                dbnul5 = 0
                                chkPaid.Checked = False
                            End If
                        End If
                    End If
                    ' On this path the Billable checkbox decides ELBillable, whatever sBill held
                    ' before the loop.
                    If chkBillable.Checked Then
                        sBill = -1
                    Else
                        sBill = 0
                    End If
                End While
                If Not radb Is Nothing Then
                    radb.Close()
                End If
            Else
                ' With no matching schedule row, a blank or zero cost is 0 for updates and the
                ' expense-table rate for new rows. On update, a cost different from PreviousELCost
                ' is taken as typed. Otherwise a changed expense or employee reloads the expense
                ' rate into the box.
                radb.Close()
                If strCost = "" Or strCost = "0" Then
                    strCost = "0"
                    If pIsExisting = True Then
                        vCost = 0
                        strCost = "0"
                    Else
                        vCost = ff_GetRatesFromExpenseTable(sExpID)
                    End If
                Else
                    vCost = CDec(strCost)
                End If
                If pIsExisting = True Then
                    If Session("PreviousELCost") <> vCost Then
                        Try
                            vCost = CDec(strCost)
                        Catch exOverFlow As OverflowException
                            wErr = True
                            packedMsgs += "Value is too large for Cost Rate field." & vbCrLf
                        End Try
                    ElseIf Session("PreviousEID") <> sExpID OrElse Session("PreviousEmpID") <> sEmpID Then
                        vCost = ff_GetRatesFromExpenseTable(sExpID)
                        txtCost.Text = vCost
                    End If
                End If
            End If
        Else
            ' Without a fee schedule, a zero or blank cost is replaced by the expense's ExpCost,
            ' which is also shown in the box. Any other value is taken as typed.
            If strCost = "" Then
                strCost = "0"
            End If
            If CDec(strCost.Trim) = 0 Or strCost = "" Then
                Dim sSqlCost As String = "SELECT ExpCost FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';"
                Dim strExpCost As String = mdlGProc.gf_ExecuteQueryScalar(sSqlCost, Session("cnGlobal"))
                If strExpCost = "" Then
                    strExpCost = "0"
                End If
                vCost = CDec(strExpCost)
                txtCost.Text = vCost
            Else
                Try
                    vCost = CDec(strCost)
                Catch exOverFlow As OverflowException
                    wErr = True
                    packedMsgs += "Value is too large for Cost Rate field." & vbCrLf
                End Try
            End If
        End If
        'Calculate Charge Amount = (ELUnits * ELCost * (1 + ELMarkup/100)) * (1+ (tax1+tax2+tax3)/100)
        Dim txtchgAmtval As String
        ' Worked example: cost 20, units 3, markup 10 and taxes 5, 2 and 0 give 20 * 3 * 1.10 *
        ' 1.07 = 70.62. The result is then rounded to the number of decimals in No_Decimals.
        txtchgAmtval = vCost * vActUnit * (1 + (vMarkup / 100)) * (1 + ((sETax1 + sETax2 + sETax3) / 100))
        Dim d As Decimal = CDec(txtchgAmtval)
        d = Math.Round(d, Session("No_Decimals"))
        txtchgAmt.Text = d
        ' Writing the resolved taxes back makes the form show the values that are about to be
        ' saved.
        txtELTax1.Text = sETax1
        txtELTax2.Text = sETax2
        txtELTax3.Text = sETax3

        ' Billable entries on projects whose ProjectConType is marketing or overhead, in any
        ' letter case, are stored as non-billable and the box is cleared.
        If sBill = -1 Then
            Dim sSqlConType As String = "SELECT ProjectConType FROM PROJECT WHERE ProjectID = '" & fp_SqlText(sProjectID) & "';"
            strSql1 = mdlGProc.gf_ExecuteQueryScalar(sSqlConType, Session("cnGlobal"))

            Select Case strSql1.ToLower
                Case "marketing", "overhead"
                    sBill = 0
                    chkBillable.Checked = False
            End Select
        End If
        strMU = ""
        IsDefaultTime = True
        sNotes = ""
        ' strMU is reused here to hold the memo text. IsDefaultTime True means no memo: ELMemoFlag
        ' 0, with ELMemo omitted on insert and set to NULL on update.
        strMU = Me.txtELMemo.Text.Trim

        ' A new entry uses the typed memo. If that is blank it uses the expense's Exp_Memo, and if
        ' that is also empty it stores no memo.
        If pIsExisting = False Then 'add new record
            If strMU <> "" Then
                IsDefaultTime = False
                sNotes = mdlGProc.gf_CleanString(strMU)
            Else
                Dim sSqlMemo As String = "SELECT Exp_Memo FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';"
                Dim strExpMemo As String = mdlGProc.gf_ExecuteQueryScalar(sSqlMemo, Session("cnGlobal"))
                If strExpMemo <> "" Then
                    IsDefaultTime = False
                    sNotes = mdlGProc.gf_CleanString(strExpMemo)
                Else
                    IsDefaultTime = True
                    sNotes = ""
                End If
            End If
        Else 'update
            ' On update, a posted Hidden1 value of "true" reloads the expense's default memo; if
            ' that memo is empty, the row's memo is cleared. Otherwise a typed memo is kept and a
            ' blank one clears the memo.
            Dim strHiddenMemo As String = Request.Form("Hidden1") & ""
            If strHiddenMemo = "true" Then 'update memo
                Dim sSqlMemo As String = "SELECT Exp_Memo FROM Expense WHERE ExpID = '" & fp_SqlText(sExpID) & "';"
                Dim strExpMemo As String = mdlGProc.gf_ExecuteQueryScalar(sSqlMemo, Session("cnGlobal"))
                If strExpMemo <> "" Then
                    IsDefaultTime = False
                    sNotes = mdlGProc.gf_CleanString(strExpMemo)
                End If
            ElseIf strMU <> "" Then
                IsDefaultTime = False
                sNotes = mdlGProc.gf_CleanString(strMU)
            Else
                IsDefaultTime = True
                sNotes = ""
            End If
        End If


        If wErr = True Then
            txtMsg.Text = packedMsgs
            txtMsg.Visible = True
        Else
            txtMsg.Visible = False
        End If

        Dim newID As Guid
        Dim strCmd2 As String
        If pIsExisting = True Then
            ' The UPDATE sets every column from the values resolved above. JET gets #date# and
            ' {guid {...}} literals; other providers get quoted strings. Here the test is for JET,
            ' while the tax lookups test for SQL. LastUpdated is written as UTC. Numbers pass
            ' through gf_ConvertNumToUSDecimal so the statement always uses US number format.
            sSQL = "UPDATE ExpenseLog SET "
            If UCase(Session("gs_DataProvider")) = "JET" Then
                sSQL = sSQL & "ELDate = " & "#" & mdlGProc.MakeUSDATE(CDate(sELDate), False) & "#, "
                sSQL = sSQL & "LastUpdated = " & "#" & mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#, "
            Else
                sSQL = sSQL & "ELDate = " & "'" & mdlGProc.MakeUSDATE(CDate(sELDate), False) & "', "
                sSQL = sSQL & "LastUpdated = " & "'" & mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "', "
            End If
            sSQL = sSQL & "EmployeeID = '" & fp_SqlText(sEmpID) & "', "
            sSQL = sSQL & "ProjectID = '" & fp_SqlText(sProjectID) & "', "
            sSQL = sSQL & "ExpID = '" & fp_SqlText(sExpID) & "', "
            sSQL = sSQL & "ELDescription = '" & sDesc & "', "
            If wEmpId <> "" Then
                sSQL = sSQL & "ApprovedBy = '" & fp_SqlText(wEmpId) & "', "
            End If
            If IsDefaultTime = False Then
                sSQL = sSQL & "ELMemo = '" & sNotes & "', "
                sSQL = sSQL & "ELMemoFlag = -1, "
            Else
                sSQL = sSQL & "ELMemo=NULL,"
                sSQL = sSQL & "ELMemoFlag = 0, "
            End If
            sSQL += "ELUnits = " & mdlGProc.gf_ConvertNumToUSDecimal(vActUnit) & ", "
            sSQL += "ELCost = " & mdlGProc.gf_ConvertNumToUSDecimal(vCost) & ", "
            sSQL += "ELMarkUP = " & mdlGProc.gf_ConvertNumToUSDecimal(vMarkup) & ", "
            sSQL += "ElchgAmt = " & mdlGProc.gf_ConvertNumToUSDecimal(d) & ", "
            sSQL += "ELTax1 = " & mdlGProc.gf_ConvertNumToUSDecimal(sETax1) & ", "
            sSQL += "ELTax2 = " & mdlGProc.gf_ConvertNumToUSDecimal(sETax2) & ", "
            sSQL += "ELTax3 = " & mdlGProc.gf_ConvertNumToUSDecimal(sETax3) & ", "
            sSQL = sSQL & "ELTaxFlag = " & sTaxFlag & ", "
            sSQL = sSQL & "ELBillable = " & sBill & ", "
            sSQL = sSQL & "ELPosted = " & dbnul3 & ", "
            sSQL = sSQL & "Reimbursable = " & dbnul4 & ", "
            sSQL = sSQL & "ELPaid = " & dbnul5 & ", "
            sSQL = sSQL & "ApprovalStatus = " & dbnul1 & " "
            If UCase(Session("gs_DataProvider")) = "JET" Then
                sSQL = sSQL & "WHERE ELID = {guid {" & sELID & "}};"
            Else
                sSQL = sSQL & "WHERE ELID = '{" & sELID & "}';"
            End If
        Else
            ' The INSERT builds the column list in sSQL and the value list in strCmd2 side by
            ' side, so each column added must have its value appended in the same position. New
            ' rows always start with ELBilled 'N'.
            newID = System.Guid.NewGuid()

            sSQL = "INSERT INTO ExpenseLog("
            If UCase(Session("gs_DataProvider")) = "JET" Then
                sSQL = sSQL & "ELID,"
                strCmd2 = "{guid {" & newID.ToString & "}},"
                sSQL = sSQL & "LastUpdated,"
                strCmd2 = strCmd2 & "#" & mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#,"
                sSQL = sSQL & "ELDate,"
                strCmd2 = strCmd2 & "#" & mdlGProc.MakeUSDATE(CDate(sELDate), False) & "#,"
            Else
                sSQL = sSQL & "ELID,"
                strCmd2 = "'{" & newID.ToString & "}',"
                sSQL = sSQL & "LastUpdated,"
                strCmd2 = strCmd2 & "'" & mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "',"
                sSQL = sSQL & "ELDate,"
                strCmd2 = strCmd2 & "'" & mdlGProc.MakeUSDATE(CDate(sELDate), False) & "',"
            End If
            sSQL = sSQL & "EmployeeID,"
            strCmd2 = strCmd2 & "'" & fp_SqlText(sEmpID) & "',"
            sSQL = sSQL & "ProjectID,"
            strCmd2 = strCmd2 & "'" & fp_SqlText(sProjectID) & "',"
            sSQL = sSQL & "ExpID,"
            strCmd2 = strCmd2 & "'" & fp_SqlText(sExpID) & "',"
            sSQL = sSQL & "ELDescription,"
            strCmd2 = strCmd2 & "'" & sDesc & "',"
            If wEmpId <> "" Then
                sSQL = sSQL & "ApprovedBy,"
                strCmd2 = strCmd2 & "'" & fp_SqlText(wEmpId) & "',"
            End If
            sSQL = sSQL & "ELBilled,"
            strCmd2 = strCmd2 & "'N',"
            If IsDefaultTime = False Then
                sSQL = sSQL & "ELMemo,"
                strCmd2 = strCmd2 & "'" & sNotes & "',"
                sSQL = sSQL & "ELMemoFlag,"
                strCmd2 = strCmd2 & "-1,"
            Else
                sSQL = sSQL & "ELMemoFlag,"
                strCmd2 = strCmd2 & "0,"
            End If
            sSQL = sSQL & "ELUnits,"
            strCmd2 += mdlGProc.gf_ConvertNumToUSDecimal(vActUnit) & ","
            sSQL = sSQL & "ELCost,"
            strCmd2 += mdlGProc.gf_ConvertNumToUSDecimal(vCost) & ","
            sSQL = sSQL & "ELMarkup,"
            strCmd2 += mdlGProc.gf_ConvertNumToUSDecimal(vMarkup) & ","
            sSQL = sSQL & "ELchgAmt,"
            strCmd2 += mdlGProc.gf_ConvertNumToUSDecimal(d) & ","
            sSQL = sSQL & "ELTax1,"
            strCmd2 += mdlGProc.gf_ConvertNumToUSDecimal(sETax1) & ","
            sSQL = sSQL & "ELTax2,"
            strCmd2 += mdlGProc.gf_ConvertNumToUSDecimal(sETax2) & ","
            sSQL = sSQL & "ELTax3,"
            strCmd2 += mdlGProc.gf_ConvertNumToUSDecimal(sETax3) & ","
            sSQL = sSQL & "ELTaxFlag,"
            strCmd2 = strCmd2 & sTaxFlag & ","
            sSQL = sSQL & "ELBillable,"
            strCmd2 = strCmd2 & sBill & ","
            sSQL = sSQL & "ApprovalStatus,"
            strCmd2 = strCmd2 & dbnul1 & ","
            sSQL = sSQL & "Reimbursable,"
            strCmd2 = strCmd2 & dbnul4 & ","
            sSQL = sSQL & "ELPaid,"
            strCmd2 = strCmd2 & dbnul5 & ","
            sSQL = sSQL & "ELPosted"
            strCmd2 = strCmd2 & dbnul3 & ""
            sSQL = sSQL & ") VALUES(" & strCmd2 & ");"
        End If

        ' The statement runs on the session's shared connection. Any exception makes the result
        ' False with no message, and the grid is refreshed either way.
        Dim cmd1 As New OleDbCommand(sSQL, CType(Session("cnGlobal"), OleDbConnection))
        Try
            cmd1.ExecuteNonQuery()
            fp_updateEL = True
        Catch exp As Exception
            fp_updateEL = False
        End Try

        fp_Refresh(gridEL.CurrentPageIndex)
        gridEL.SelectedIndex = -1
        If pIsExisting = False Then
            ' After an insert, the entry date is remembered in EL_LastELDate and the main date
            ' dropdowns move to it. The grid is then reloaded from page 0, so the view is filtered
            ' around the new row's date.
            Session("EL_LastELDate") = sELDate
            'Update the Stored Date Vars
            ddMonth.SelectedValue = Month(CDate(sELDate))
            ddDay.SelectedValue = Day(CDate(sELDate))
            ddYear.SelectedValue = Year(CDate(sELDate))
            fp_Refresh(0)
        Else
            fp_Refresh(gridEL.CurrentPageIndex)
        End If

    End Function


End Class
