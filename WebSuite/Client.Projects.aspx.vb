' The partial page class Client adds one project automatically and can mark all of a client's
' projects inactive. It works through the OleDb connection kept in Session("cnGlobal").
' fp_AutoAddNewProject may load a source project to copy from. It then loads the Project table's
' empty schema and finds a free "code:phase" ID by appending a counter to the phase. It fills a
' new row from the source project or from the client fields, inserts it through a command-built
' adapter and calls gp_UpdateGroupTables. The class fields f_strProjCode, f_strProjPhase and the
' f_strCli values must be set before the call.
Imports WebSuite.mdlGProc
Imports WebSuite.mdlGlobalConst
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Jayrock.Json.Conversion
Imports Jayrock.JSON

Partial Public Class Client

    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Inserts one Project row for the current client, with the ID built as f_strProjCode &amp; ":"
    ''' &amp; f_strProjPhase. If that ID is taken, digits are appended to the phase until it is
    ''' free. For example, code "P1" and phase "A" tries "P1:A", then "P1:A1", then "P1:A2".
    ''' Exceptions from the insert are rethrown to the caller.
    ''' </summary>
    Private Sub fp_AutoAddNewProject()

        ' This counter does two jobs: first it is the suffix for duplicate phases, and later it is
        ' the column index in the copy loop.
        Dim i_intCounter As Short = 0
        Dim d_dstSRCProj As New DataSet
        Dim b_blnSRCProjExist As Boolean = False
        Dim cmdSQL As OleDb.OleDbCommand
        Dim sqlSelQuery As String
        Dim apdGeneric As OleDb.OleDbDataAdapter
        Dim comBuilder As OleDb.OleDbCommandBuilder       'command builder for Update method of Data Adapter
        Dim drwProject As String
        'Code added for Session EZ-68-43120 A
        Dim l_shtProjectIRate As Short = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_INTEREST_RATE", "0", False, "")
        ' A nonzero setting is stored in the session as a Short and zero as the string "0". In the
        ' no-source branch, whichever is stored is written to ProjectIRate.
        If l_shtProjectIRate <> 0 Then
            Session("ProjectIRate") = l_shtProjectIRate
        Else
            Session("ProjectIRate") = "0"
        End If
        Dim l_shtProjectIRateDays As Short = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_INTEREST_DAYS", "0", False, "")
        ' Same pattern for the interest-days setting, which the row takes later as
        ' ProjectIRateDays.
        If l_shtProjectIRateDays <> 0 Then
            Session("ProjectIRateDays") = l_shtProjectIRateDays
        Else
            Session("ProjectIRateDays") = "0"
        End If

        'Code added for Session EZ-68-43120 A

        'Build query to select a Source Project
        If f_strcmbProj.Trim <> "" Then
            ' A source row is used only if this lookup returns at least one row. Otherwise
            ' b_blnSRCProjExist stays False and the row is filled from client fields and defaults.
            sqlSelQuery = "SELECT * FROM Project WHERE ProjectID=?;"
            Dim cmdSRCProj As New OleDb.OleDbCommand(sqlSelQuery, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            cmdSRCProj.Parameters.AddWithValue("?", Trim(f_strcmbProj))
            apdGeneric = New OleDb.OleDbDataAdapter(cmdSRCProj)
            ' The source and destination tables both live in d_dstSRCProj, as SRCProject and
            ' DESTProject, so one Dispose in Finally releases both.
            apdGeneric.Fill(d_dstSRCProj, "SRCProject")
            If d_dstSRCProj.Tables("SRCProject").Rows.Count > 0 Then
                b_blnSRCProjExist = True
            End If
        End If

        sqlSelQuery = "SELECT * FROM Project WHERE ProjectID = '';"        'Create a Destination Project to insert (default)
        apdGeneric = New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand(sqlSelQuery, CType(Session("cnGlobal"), OleDb.OleDbConnection)))
        ' The command builder derives the INSERT from this SELECT, which lets apdGeneric.Update
        ' write the new row. FillSchema loads only column definitions into DESTProject, with no
        ' rows.
        comBuilder = New OleDb.OleDbCommandBuilder(apdGeneric)
        apdGeneric.FillSchema(d_dstSRCProj, SchemaType.Source, "DESTProject")
        ' Later fills through this adapter add any columns the DataSet lacks instead of failing.
        apdGeneric.MissingSchemaAction = MissingSchemaAction.Add
        Dim l_strProjectID, l_strMsg As String
        Dim l_shtDuplicateID As Short = 0
        Dim i_intCount As Short

        'Check for Duplicate ProjectID
        Session("ProjPhase") = f_strProjPhase
        ' Each pass counts rows with the candidate ID. The phase entered by the user is saved in
        ' Session("ProjPhase") first, so every retry appends the counter to that original phase,
        ' not to the previous attempt.
        Do
            l_strProjectID = f_strProjCode & ":" & f_strProjPhase
            cmdSQL = New OleDb.OleDbCommand("SELECT Count(ProjectID) FROM Project WHERE projectID=?", CType(Session("cnGlobal"), OleDb.OleDbConnection))
            cmdSQL.Parameters.AddWithValue("?", Trim(l_strProjectID))
            ' The count comes back from ExecuteScalar and is narrowed to Short for the comparison
            ' below.
            i_intCount = CType(cmdSQL.ExecuteScalar, Short)
            cmdSQL.Dispose()
            cmdSQL = Nothing
            'when new Project exists in  Project Table with same ID
            If i_intCount > 0 Then
                l_strMsg = "Project ID Already Exists. Web Suite will Automatically create a new ID for You."
                Dim l_scriptstringAlert1 As String = l_strMsg
                Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('" & l_scriptstringAlert1 & "'); </script>")
                ' The value -1 records that a replacement ID was generated. After a successful
                ' insert, this triggers the longer alert naming the new ID.
                l_shtDuplicateID = -1
                i_intCounter = i_intCounter + 1     'increment counter
                ' The counter grows by one each pass. For example, with phase "A", the first clash
                ' gives "A1" and the second gives "A2".
                f_strProjPhase = Session("ProjPhase") & i_intCounter
                'truncation is required if the Project phase exceeds 10 characters
                If Len(f_strProjPhase) > 10 Then
                    ' Keeps the rightmost 10 characters. For example, phase "ABCDEFGHIJ" with
                    ' suffix 1 gives "ABCDEFGHIJ1", which becomes "BCDEFGHIJ1". The loop then
                    ' checks the truncated value again.
                    f_strProjPhase = Right(f_strProjPhase, 10)
                End If
            Else
                Exit Do
            End If
        Loop
        ' The ID is rebuilt from the phase that the loop last found free, so it matches the value
        ' written to ProjectPhase.
        l_strProjectID = f_strProjCode & ":" & f_strProjPhase
        Try     'Insert Destination Project
            ' The new row takes its columns from DESTProject. The copy loop below indexes it with
            ' SRCProject's column positions. This relies on both tables coming from SELECT * on
            ' Project and so sharing one column order.
            Dim nrwProject As DataRow = d_dstSRCProj.Tables("DESTProject").NewRow()
            nrwProject("ProjectCode") = f_strProjCode
            ' When the phase is empty, ProjectPhase is left unassigned and keeps the column's
            ' default.
            If f_strProjPhase <> "" Then
                nrwProject("ProjectPhase") = f_strProjPhase
            End If
            nrwProject("ProjectID") = l_strProjectID
            nrwProject("ProjectIsPhase") = 0
            If b_blnSRCProjExist Then        'If a source project is selected then get data from that project
                Dim dtbSRCTABLE As DataTable = d_dstSRCProj.Tables("SRCProject")
                ' Copies the source project column by column. Identity columns are already set
                ' above. Columns named here and any whose name starts with "calc" are skipped, so
                ' the new project starts without the source's totals, cost, memo or phase details.
                For i_intCounter = 0 To dtbSRCTABLE.Columns.Count - 1
                    'check unwanted columns of destination table
                    If UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PROJECTCODE" And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PARENTPROJECTID" And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PROJECTPHASE" _
                         And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PROJECTID" And UCase(Left(dtbSRCTABLE.Columns(i_intCounter).ColumnName, 4)) <> "CALC" _
                         And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "CLICONID" And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PHASEDESCRIPTION" _
                         And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PHASEPERCENT" And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PROJECTCOST" _
                         And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PROJECTISPHASE" And UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName) <> "PROJECTMEMO" Then
                        ' For the address, a non-empty value from the add-client screen wins;
                        ' otherwise the source project's value is kept. Name, percent and start
                        ' date are always replaced.
                        Select Case UCase(dtbSRCTABLE.Columns(i_intCounter).ColumnName)     'according to column name set the destination columns
                            Case "CLIENTID"
                                ' Client ID is taken from the txtCliID textbox here, while the
                                ' no-source branch uses f_strCliID.
                                nrwProject.Item(i_intCounter) = txtCliID.Text
                            Case "PROJECTNAME"
                                If f_strCliCo <> "" Then        'if a client has been selected in add client screen
                                    nrwProject.Item(i_intCounter) = f_strCliCo
                                Else
                                    ' Fallback name example: a project label of "Job" gives "Job
                                    ' by Auto Add".
                                    nrwProject.Item(i_intCounter) = Session("gs_Project_CusLabels_0") & " by Auto Add"
                                End If
                            Case "PROJECTSTREET"
                                If f_strCliSt <> "" Then        'if a client has been selected in add client screen
                                    nrwProject.Item(i_intCounter) = f_strCliSt
                                Else
                                    nrwProject.Item(i_intCounter) = dtbSRCTABLE.Rows(0).Item(i_intCounter)
                                End If
                            Case "PROJECTCITY"
                                If f_strCliCity <> "" Then        'if a client has been selected in add client screen
                                    nrwProject.Item(i_intCounter) = f_strCliCity
                                Else
                                    nrwProject.Item(i_intCounter) = dtbSRCTABLE.Rows(0).Item(i_intCounter)
                                End If
                            Case "PROJECTSTATE"
                                If f_strCliState <> "" Then        'if a client has been selected in add client screen
                                    nrwProject.Item(i_intCounter) = f_strCliState
                                Else
                                    nrwProject.Item(i_intCounter) = dtbSRCTABLE.Rows(0).Item(i_intCounter)
                                End If
                            Case "PROJECTZIP"
                                If f_strCliZip <> "" Then        'if a client has been selected in add client screen
                                    nrwProject.Item(i_intCounter) = f_strCliZip
                                Else
                                    nrwProject.Item(i_intCounter) = dtbSRCTABLE.Rows(0).Item(i_intCounter)
                                End If
                            Case "PERCENTCOMPLETE"
                                nrwProject.Item(i_intCounter) = 0
                            Case "PROJECTSTARTDATE"
                                ' The start date is today's date formatted as a short date string
                                ' in the server's culture.
                                nrwProject.Item(i_intCounter) = FormatDateTime(Now, vbShortDate)
                            Case Else
                                ' Null source values are skipped, so those columns keep their
                                ' schema defaults.
                                If Not (IsDBNull(dtbSRCTABLE.Rows(0).Item(i_intCounter))) Then      'other values from source table
                                    nrwProject.Item(i_intCounter) = dtbSRCTABLE.Rows(0).Item(i_intCounter)
                                End If
                        End Select
                    End If
                Next i_intCounter
                dtbSRCTABLE = Nothing
            Else    'If a source project isn't selected then set the values to column
                ' No source project: every value comes from the client fields, page controls,
                ' session values or application settings.
                nrwProject("ClientID") = f_strCliID
                nrwProject("EmployeeID") = f_strCliMgr
                If f_strCliCo <> "" Then
                    nrwProject("ProjectName") = f_strCliCo
                Else
                    nrwProject("ProjectName") = Session("gs_Project_CusLabels_0") & " by Auto Add"
                End If
                nrwProject("ProjectStatus") = "Active"
                nrwProject("ProjectConType") = "Hourly"
                nrwProject("ProjectStreet") = f_strCliSt
                nrwProject("ProjectCity") = f_strCliCity
                nrwProject("ProjectState") = f_strCliState
                nrwProject("ProjectZip") = f_strCliZip
                nrwProject("PercentComplete") = 0
                nrwProject("ProjectInvoiceType") = ""
                nrwProject("ProjectInvoiceFile") = ""
                nrwProject("ProjectStatementType") = ""
                nrwProject("ProjectStatementFile") = ""
                nrwProject("ProjectMIType") = ""
                nrwProject("ProjectMIFile") = ""
                nrwProject("ProjectCost") = 0
                nrwProject("ProjectMemo") = ""
                nrwProject("BudgetID") = ""
                'added For Project Contract Type EZ-25-45046
                nrwProject("ProjectConType") = "Hourly"
                nrwProject("ProjectConAmt") = 0
                nrwProject("ProjectConRetainer") = 0
                'Code added for Session EZ-68-43120 A
                nrwProject("ProjectIRate") = 0
                nrwProject("ProjectIRateDays") = 0
                'Code added for Session EZ-68-43120 A
                nrwProject("BillSchedID") = ""
                'added For Project Contract Type EZ-25-45046
                nrwProject("ProjectStartDate") = Date.Today
                ' Status, contract type and start date are assigned more than once in this branch;
                ' the last assignment is the value that is stored.
                nrwProject("ProjectStatus") = "Active"
                nrwProject("FSID") = ""
                nrwProject("ProjectStartDate") = FormatDateTime(Now, vbShortDate)
                nrwProject("MainExpenseTax") = MainExpenseTax.Text
                nrwProject("MainServiceTax") = MainServiceTax.Text
                'Code added for Session EZ-68-43120 B
                nrwProject("ProjectIRate") = Session("ProjectIRate")
                nrwProject("ProjectIRateDays") = Session("ProjectIRateDays")
                'Code added for Session EZ-68-43120 B
                nrwProject("Joint_Invoice") = CType(chkJointInvoice.Checked, Short)
                nrwProject("Email_Invoice") = CType(chkEmailInvoice.Checked, Short)
                nrwProject("ACRateSwitch") = 0
                nrwProject("Use_ACfromBudgetOnly") = 0
                nrwProject("Use_EmpfromBudgetOnly") = 0
                nrwProject("Use_ECfromBudgetOnly") = 0
                ' The setting is converted to Boolean and then to Short: zero gives 0 and any
                ' nonzero value gives -1. That one value goes into both SkipTEEval and SkipELEval.
                Dim shtSkipTEEvalLocal As Short = CType(CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "FRMTIMECARD_SKIP_EVAL", "0", False, "")), Short)
                nrwProject("SkipTEEval") = CType(shtSkipTEEvalLocal, Short)
                nrwProject("SkipELEval") = CType(shtSkipTEEvalLocal, Short)
                nrwProject("UseProjectMemoOnInv") = 0
                nrwProject("AlwaysInBR") = 0
                nrwProject("NoTax") = CType(chkTaxExempted.Checked, Short)
                nrwProject("ProjectConSettlementPercent") = 0
                nrwProject("calc_TotLaborCostWOExtra") = 0
                nrwProject("calc_TotLaborCostExtra") = 0
                nrwProject("calc_TotalLaborCostAmt") = 0
                nrwProject("calc_TotalLaborBillAmtWOExtra") = 0
                nrwProject("calc_TotalExtraLaborBillAmt") = 0
                nrwProject("calc_TotalLaborBillAmt") = 0
                nrwProject("calc_TotNonReimbExpCost") = 0
                nrwProject("calc_TotReimbExpCost") = 0
                nrwProject("calc_TotalExpCostAmt") = 0
                nrwProject("ProjectCost") = 0
                nrwProject("calc_TotalExpBillAmt") = 0
                nrwProject("calc_TotalAmtBillable") = 0
                nrwProject("calc_TotalAmtBilled") = 0
                nrwProject("calc_TotalAmtPaid") = 0
                nrwProject("calc_TotalAmtOwed") = 0
                nrwProject("calc_RetainerPaid") = 0
                nrwProject("calc_Total_bHours") = 0
                nrwProject("calc_Total_aHours") = 0
                nrwProject("SendInvToContact") = 0

                ' The auto-post settings are copied as read into AutoApproveTE and AutoApproveEL.
                ' HttpContext.Current.Session is the same session used elsewhere in this method.
                Dim l_shtAutoApproveTE As Short = gf_GetSettings(CType(HttpContext.Current.Session("cnGlobal"), OleDb.OleDbConnection), "FRMTIMECARD_AUTOPOST", "0", False, "")
                Dim l_shtAutoApproveEL As Short = gf_GetSettings(CType(HttpContext.Current.Session("cnGlobal"), OleDb.OleDbConnection), "FRMEXPLOG_AUTOPOST", "0", False, "")
                nrwProject("AutoApproveTE") = l_shtAutoApproveTE
                nrwProject("AutoApproveEL") = l_shtAutoApproveEL
                nrwProject("StopatLimit") = 0
                nrwProject("SeparatePhaseInvoice") = 0
                nrwProject("ProjectBillSchedFreq") = 0
                nrwProject("ProjectBillSchedRecurrAmt") = 0
                nrwProject("PreventTEEL") = 0
                nrwProject("ContractLaborAmount") = 0
                nrwProject("ContractExpAmount") = 0
                'PRJ-137 - Start
                nrwProject("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now())
                'PRJ-137 - End
                nrwProject("TermID") = Session("Clie_TermID")
                ' Term and currency come from session values for the client, not from the
                ' add-client controls.
                nrwProject("CurrencyID") = Session("Clie_CurrencyID")

                ' MessageOnInvoice is set only when the textbox holds non-blank text; otherwise it
                ' keeps the schema default.
                If txtMsgOnInvoice.Text.Trim <> "" Then         'set the messge on invoice property from add client screen
                    nrwProject("MessageOnInvoice") = txtMsgOnInvoice.Text.Trim
                End If
            End If
            ' The row must be added to the table so that its state is Added. Update then runs the
            ' builder's INSERT for it.
            d_dstSRCProj.Tables("DESTProject").Rows.Add(nrwProject)         'add a row
            ' Any exception here or above is passed on to the caller by the Catch. A failed insert
            ' therefore leaves no project and is not treated as a success.
            apdGeneric.Update(d_dstSRCProj.Tables("DESTProject"))           'update dataadapter
            ' Only after the insert succeeds is the new ID registered in the group tables, passing
            ' the session's data provider value.
            gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDb.OleDbConnection), l_strProjectID, "Project", Session("gs_DataProvider"), "")

            'if duplicate Project ID then alert message

            If l_shtDuplicateID = -1 Then
                ' The labels and the ID are passed through JavaScriptStringEncode so that quotes
                ' in them cannot end the alert's string literal. The \n sequences become line
                ' breaks inside the alert.
                l_strMsg = "While automatically adding a new  " & HttpUtility.JavaScriptStringEncode(Convert.ToString(Session("gs_Project_CusLabels_0"))) & " for the " & HttpUtility.JavaScriptStringEncode(Convert.ToString(Session("Client_CustomLabel"))) & ", BillQuick detected\n"
                l_strMsg += " that the Project ID you provided already exists. BillQuick has assigned a new\n"
                l_strMsg += " " & HttpUtility.JavaScriptStringEncode(Convert.ToString(Session("gs_Project_CusLabels_0"))) & " ID " & HttpUtility.JavaScriptStringEncode(l_strProjectID) & " to avoid duplicate IDs."
                Dim l_scriptstringAlert As String = l_strMsg
                Page.ClientScript.RegisterClientScriptBlock(GetType(Client), "Alert Message", "<script language=Javascript> alert('" & l_scriptstringAlert & "'); </script>")
            End If

        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace. The Finally block still runs
            ' before the exception leaves the method.
            Throw
        Finally
            'clean-up memory
            d_dstSRCProj.Dispose()
            d_dstSRCProj = Nothing
            l_strMsg = Nothing
            sqlSelQuery = Nothing
            i_intCounter = 0
            l_strProjectID = Nothing
            drwProject = Nothing
            l_shtDuplicateID = Nothing
            i_intCount = Nothing
            ' comBuilder is created before the Try begins, so it is always set when Finally
            ' disposes it.
            comBuilder.Dispose()
            comBuilder = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the status combo reads "InActive". If the client in Session("cClientID") has
    ''' projects and hdnField is exactly "true" (case-sensitive), every project of that client is
    ''' set to InActive. Any exception is caught and dropped, so the caller is not told of a
    ''' failure.
    ''' </summary>
    Private Sub fp_UpdateInactiveClientProjects(ByVal hdnField As String)
        Dim l_intCnt As Short
        Dim l_strSQL As String = String.Empty
        Dim l_cmd As OleDb.OleDbCommand = Nothing
        Try
            If cmbClientStatus.SelectedValue = "InActive" Then
                l_strSQL = "SELECT Count(ProjectID) FROM Project WHERE  ( ClientID = ?);"
                l_cmd = New OleDb.OleDbCommand(l_strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                l_cmd.Parameters.AddWithValue("?", Convert.ToString(Session("cClientID")))
                ' The project count only decides whether the UPDATE is needed; a client with no
                ' projects gets no write.
                l_intCnt = CType(l_cmd.ExecuteScalar, Short)

                If l_intCnt > 0 AndAlso hdnField = "true" Then
                    l_strSQL = "UPDATE Project SET ProjectStatus ='InActive' WHERE ( ClientID = ?);"
                    ' A fresh command replaces the count command, with its own parameter bound to
                    ' the same client ID.
                    l_cmd = New OleDb.OleDbCommand(l_strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                    l_cmd.Parameters.AddWithValue("?", Convert.ToString(Session("cClientID")))
                    l_cmd.ExecuteNonQuery()
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
