' Sets up the manual invoice page on its first load and handles the postback that recalculates
' totals. Page_Load checks the session, then calls fp_GetBRSecurity to read the permission flags
' into Session and fp_ImplementSecurity to apply them to controls. It then resets the line-item
' table and fills the invoice according to the referring page or the BudgetID/EstimateID query
' string. Line items and the cached budget, estimate and project lists live in Session so they
' survive postbacks; fp_CreateDataStructure clears the cached lists so the populate methods query
' the database again.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO
Imports System.Drawing.Color
Imports System.Math
Imports System.Configuration.ConfigurationSettings
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Drawing


Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A mismatch means this request's session was not the one stored at login (for example
        ' after a timeout), so the page writes a message and stops.
        If Session("ID") <> Session.SessionID Then
            '****************** WELLEZA Standard End Session Code ****************//
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Response.End stops the request here, so nothing below runs for an expired session.
            Response.End()
            '****************** End Session Code ****************************//
        End If

        gp_AddGlobalClientVar(Page)


        If Not Page.IsPostBack Then

            ' Leaving any of these four amount boxes posts back with the event target calTotalAmt.
            ' The postback branch further down checks for that target and recalculates the totals.
            mskMisc.Attributes.Add("onblur", "__doPostBack('calTotalAmt','');")
            mskDisc.Attributes.Add("onblur", "__doPostBack('calTotalAmt','');")
            mskRetainer.Attributes.Add("onblur", "__doPostBack('calTotalAmt','');")
            mskPaidToday.Attributes.Add("onblur", "__doPostBack('calTotalAmt','');")

            ' Security runs before anything else is built: fp_GetBRSecurity can end the response,
            ' and fp_ImplementSecurity reads the Session flags that fp_GetBRSecurity has just set.
            fp_GetBRSecurity(Session("gs_UserID").ToString)
            fp_ImplementSecurity()
            fp_MICustomLabels()

            ' The line-item table has to be reset before any of the fill routines below add rows
            ' to it.
            Call fp_CreateDataStructure()

            gp_SetDDmonthDDdayLocation(ddMonth, ddday)
            gp_SetDDmonthDDdayLocation(ddTEMonthFrom, ddTEDayFrom)
            gp_SetDDmonthDDdayLocation(ddTEMonthTo, ddTEDayTo)
            'Check if coming from Time Expense Page, Exp Details PageOr previously created manual invoice
            Session("Auto_Completed") = gf_GetSettings(Session("cnGlobal"), "FRMBILLREV_AUTO_COMPLETED", "0")

            If Not Request.UrlReferrer Is Nothing Then
                ' Takes the name of the folder just above the current one to build the site's
                ' virtual path. For example, "C:\inetpub\Suite" has its last backslash at index
                ' 10, so Mid (1-based) starts at position 12 and returns "Suite".
                Dim sVirDir As String = Mid(Server.MapPath(".."), Server.MapPath("..").LastIndexOf("\") + 2)
                ' Returning from the time/expense or expense detail pages restores the earlier
                ' settings instead of starting a blank invoice.
                If Request.UrlReferrer.AbsolutePath = ("/" & sVirDir & "/Billing/TEDetails.aspx") _
                    Or Request.UrlReferrer.AbsolutePath = ("/" & sVirDir & "/Billing/ExpDetails.aspx") Then
                    Call fp_getLastSettings()
                    ' PrevInvoice = 1 means the invoice being worked on was an existing one, so it
                    ' is rebuilt from the selected invoice. The flag is reset to 0 so that a later
                    ' return starts fresh.
                    If Session("PrevInvoice") = 1 Then
                        ' ddInvNum's value field is TransactionID, so the transaction ID is passed
                        ' here, not the invoice number.
                        fp_CreateInvFromExistingInv(ddInvNum.SelectedValue)
                        Session("PrevInvoice") = 0
                    Else
                        AutoFill()
                    End If

                Else
                    ' Any other referrer, or no referrer at all, starts a new invoice.
                    fp_NewMInvoice()
                End If
            Else
                fp_NewMInvoice()
            End If

            'Coming from Budget Screen
            If Not String.IsNullOrEmpty(Request.QueryString("BudgetID")) Then
                ' The query-string checks run after the referrer logic, so a budget or estimate
                ' passed in the URL fills the invoice last.
                ddBudget.SelectedValue = Request.QueryString("BudgetID").Trim
                Call fp_CreateInvFromBudget(ddBudget.SelectedValue.Trim)
            End If

            'Coming from Estimate Screen
            If Not String.IsNullOrEmpty(Request.QueryString("EstimateID")) Then
                ddEstimate.SelectedValue = Request.QueryString("EstimateID").Trim
                Call fp_CreateInvFromEstimate(ddEstimate.SelectedValue.Trim)
            End If

        Else
            ' On a postback, only the calTotalAmt event target does any work here. The four leave
            ' handlers run first so that each field's value is in place before
            ' fp_CalcArrayTotsLoop adds up the rows.
            If Request.Form(postEventSourceID).Equals("calTotalAmt") Then
                mskMisc_Leave(Nothing, Nothing)
                mskRetainer_Leave(Nothing, Nothing)
                mskDisc_Leave(Nothing, Nothing)
                mskPaidToday_Leave(Nothing, Nothing)
                fp_CalcArrayTotsLoop()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Keeps one DataTable in Session("MInvmyTable") for the invoice lines. It is created with its
    ''' columns the first time; on later calls only the rows are cleared, so the columns stay the
    ''' same.
    ''' </summary>
    Private Sub fp_CreateDataStructure()
        If Session("MInvmyTable") Is Nothing Then
            myTable = New DataTable()
            myTable.Columns.Add("Description", Type.GetType("System.String"))
            myTable.Columns.Add("Amount", Type.GetType("System.Decimal"))
            myTable.Columns.Add("PercentComplete", Type.GetType("System.Double"))
            myTable.Columns.Add("Taxpercent", Type.GetType("System.Double"))
            myTable.Columns.Add("TaxAmt", Type.GetType("System.Decimal"))
            myTable.Columns.Add("TotalAmt", Type.GetType("System.Decimal"))
            myTable.Columns.Add("ArrayNum", Type.GetType("System.String"))
            myTable.Columns.Add("ExpFlag", Type.GetType("System.Boolean"))
            myTable.Columns.Add("ManInvItemID", Type.GetType("System.String"))
            myTable.Columns.Add("ManInvItemType", Type.GetType("System.String"))
            Session("MInvmyTable") = myTable
        Else
            myTable = Session("MInvmyTable")
            myTable.Clear()
        End If

        ' Clearing these cached lists makes fp_PopulateComboProject, fp_PopulateComboBudget and
        ' fp_PopulateComboEstimate reload from the database the next time they are called.
        Session("MInvdtProject") = Nothing
        Session("MInvdtBudget") = Nothing
        Session("MInvdtEstimate") = Nothing

    End Sub
    ''' <summary>
    ''' Fills ddBudget with active budgets that are not estimates (isEstimate = 0). The list is
    ''' cached in Session("MInvdtBudget"), and later calls rebind from the cache without querying
    ''' again.
    ''' </summary>
    Private Sub fp_PopulateComboBudget()
        Dim dr As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand
        Dim item As System.Web.UI.WebControls.ListItem
        Dim row As DataRow

        If Session("MInvdtBudget") Is Nothing Then

            Try
                Dim strSQL As String
                ' A NULL status counts as active.
                strSQL = "SELECT BudgetID FROM Budget WHERE (status IS NULL OR status = 'Active') and isEstimate = 0 " _
                & "ORDER BY BudgetID;"

                With cmd
                    .Connection = Session("cnGlobal")
                    .CommandType = CommandType.Text
                    .CommandText = strSQL
                End With
                dr = cmd.ExecuteReader()

                dtBudget.Clear()
                dtBudget.Load(dr)

                ' A blank row is inserted at index 0 so that the first item in the dropdown is
                ' empty.
                row = dtBudget.NewRow
                row("BudgetID") = ""
                dtBudget.Rows.InsertAt(row, 0)

                With ddBudget
                    .DataSource = dtBudget
                    .DataTextField = "BudgetID"
                    .DataValueField = "BudgetID"
                    .DataBind()
                End With

                Dim MyData As Boolean = True

                Session("MInvdtBudget") = dtBudget

            Catch ex As Exception
            End Try
        Else
            With ddBudget
                .DataSource = CType(Session("MInvdtBudget"), DataTable)
                .DataTextField = "BudgetID"
                .DataValueField = "BudgetID"
                .DataBind()
            End With
        End If

    End Sub
    ''' <summary>
    ''' Loads the open projects into dtProject and caches them in Session("MInvdtProject"). This
    ''' method does not bind a control itself.
    ''' </summary>
    Private Sub fp_PopulateComboProject()

        Dim dr As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand

        If Session("MInvdtProject") Is Nothing Then
            Try
                Dim strSQL As String

                ' The SQL provider joins strings with + and needs COALESCE so that a NULL name
                ' does not make the whole ID NULL. The other branch uses the & operator, which
                ' follows Access syntax. In both cases ID is ProjectID||ProjectName.
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    strSQL = "SELECT   ProjectID + '||' + coalesce(ProjectName,'')  as ID, " _
                        & " ProjectID, ProjectCode, ProjectPhase, ProjectName, "
                Else
                    strSQL = "SELECT  ProjectID & ""||"" & ProjectName  as ID, ProjectID, ProjectCode, ProjectPhase, ProjectName, "
                End If

                strSQL = strSQL & "ClientID, EmployeeID, CliConID, TermID, CurrencyID " & _
                "FROM Project "

                ' Projects are limited to those linked to the user in EmployeeControl (ControlType
                ' 1) only when employee control is not skipped, security is on, and the user is
                ' not SUPERVISOR.
                If Session("giBR_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True _
                    And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    strSQL += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 1 AND EmployeeControl.EmployeeID = ?) EC "
                    ' OleDb parameters are positional, so this value fills the single ? in the
                    ' subquery, whatever name it is given.
                    cmd.Parameters.AddWithValue("@EmployeeID", CStr(Session("gs_UserID")))

                    strSQL = strSQL & " ON Project.ProjectID = EC.ControlID "
                End If

                strSQL = strSQL & "WHERE ((ProjectStatus <> 'Hold') And (ProjectStatus <> 'Inactive') " & _
                    "And (ProjectStatus <> 'Completed') And (ProjectStatus <> 'Canceled')) "

                Dim sProjFilter As String = gf_GetSettings(Session("cnGlobal"), "PROJ_FILTERS", "", True, UCase(Session("gs_UserID")))

                ' Drops a trailing comma so that the list fits inside IN(...). For example,
                ' "P1,P2," becomes "P1,P2".
                If sProjFilter.EndsWith(",") Then
                    sProjFilter = sProjFilter.Substring(0, sProjFilter.Length - 1)
                End If

                If chkFilters.Checked = True AndAlso sProjFilter <> "" Then
                    strSQL = strSQL & "AND ProjectID IN(" & sProjFilter & ") "
                End If
                strSQL = strSQL & "ORDER BY ProjectID;"

                With cmd
                    .Connection = Session("cnGlobal")
                    .CommandType = CommandType.Text
                    .CommandText = strSQL
                End With
                dr = cmd.ExecuteReader()

                dtProject.Clear()
                dtProject.Load(dr)

                ' When no projects are found, the page shows an alert and exits without caching
                ' the result, so the next call runs the query again.
                If dtProject.Rows.Count = 0 Then
                    Dim message As String
                    message = "BillQuick has detected that there are no existing "
                    message = message & "Projects in your data file. Please add at least\n"
                    message = message & "one Project prior to using Manual Invoice."

                    Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "Message", _
                        "<script language=Javascript> alert('" + message + "') </script>")

                    Exit Sub
                End If

                Dim MyData As Boolean = True

                Session("MInvdtProject") = dtProject
            Catch ex As Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(ManualInvoice), "ProjectLoadError", _
                    "<script language=Javascript> alert('BillQuick could not load the Projects list. Please try again.') </script>")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the items table through AJAXEngine.GetDataTables and refills the invoice-number
    ''' dropdown. Neither result is cached between calls.
    ''' </summary>
    Sub fp_PopulateComboitems()

        Dim dr As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand
        Dim row As DataRow
        Session("MIItemsTableAJAX") = Nothing

        ' A provider of JET is treated as an MS Access database; any other value is treated as
        ' SQL.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj_GetDataTable = New AJAXEngine.GetDataTables(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New AJAXEngine.GetDataTables(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID").ToString
        Session("MIItemsTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Items, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

        Dim strSQL As String
        strSQL = "SELECT TransactionID, TransactionInvNum, InvoiceDate, ProjectID, TransactionInvBillAmt "
        strSQL = strSQL & "FROM TransactionTable "

        'Include Voided Manual Invoices considering that user can decide to use that invoice number 
        'or create a new one if required
        strSQL = strSQL & "WHERE (TransactionManInv = -1 or TransactionManInv = 1)"

        strSQL = strSQL & " ORDER BY TransactionInvNum;"
        ddInvNum.DataSource = Nothing
        ddInvNum.DataSource = gf_GetDataTable2(Session("cnGlobal"), strSQL)
        ddInvNum.DataTextField = "TransactionInvNum"
        ' The list shows invoice numbers, but the selected value is the TransactionID.
        ddInvNum.DataValueField = "TransactionID"
        ddInvNum.DataBind()
        'a first, empty entry lets the first invoice be picked (a change event)
        ddInvNum.Items.Insert(0, "")

    End Sub
    ''' <summary>
    ''' Sets every permission flag to allowed, then, when security is on, overrides the flags from
    ''' the user's stored settings. If the main screen permission or the use flag is off, the
    ''' response ends with a message.
    ''' </summary>
    Private Sub fp_GetBRSecurity(ByVal UID As String)
        'Check first if they have security for this screen at all
        If Session("MainSecurity_BR") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' The array has 14 slots, indexes 0 to 13. Each slot holds a 0 or 1 flag, and every slot
        ' starts at 1 (allowed).
        Dim B_SettingArray(13) As Byte
        Session("AllowToUse_BR") = True
        Session("AllowUpdate_BR") = True
        Session("AllowToBill_BR") = True
        Session("ViewTD_BR") = True
        Session("AllowBillOtherMgrs_BR") = True
        Session("ViewExpDetails_BR") = True
        Session("UpdateMemo_BR") = True
        Session("AllowPrintProc_BR") = True
        Session("AllowPrint_BR") = True
        Session("ApplyRetainer_BR") = True
        Session("ApplyDiscount_BR") = True
        Session("AllowCreateDraftInv_BR") = True
        Session("giBR_SkipEmployeeControl") = True


        For intCounter As Int16 = 0 To 13
            B_SettingArray(intCounter) = "1"
        Next

        If Session("gb_SecurityOn") = True Then
            Dim S_String As String
            S_String = gf_GetSecuritySettings(4, UID, Session("cnGlobal"), True)
            ' Fills empty fields with 1. One Replace pass skips overlapping matches, so "a|||b"
            ' becomes "a|1||b" after the first pass and "a|1|1|b" after the second. The three
            ' passes cover runs of up to three empty fields.
            S_String = S_String.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            ' A leading pipe is taken to mean a trailing one as well, and both are removed. For
            ' example, "|1|0|1|" becomes "1|0|1".
            If Left(S_String, 1) = "|" Then S_String = Mid(S_String, 2, S_String.Length - 2)
            Dim LoopCount2 As Int16
            Dim LoopCounter3 As Int16
            ' Reads every second character, which assumes each flag is a single character. For
            ' example, "1|0|1" gives 1, 0 and 1 for slots 0, 1 and 2.
            For LoopCounter3 = 0 To Len(Trim(S_String)) - 1 Step 2
                Try
                    ' The slot is set to 1 before the character is read. If the character cannot
                    ' convert to a Byte, the slot stays 1. Once LoopCount2 goes past 13, both
                    ' assignments throw and are ignored.
                    B_SettingArray(LoopCount2) = "1"
                Catch
                End Try
                Try
                    B_SettingArray(LoopCount2) = S_String.Substring(LoopCounter3, 1)
                Catch
                End Try
                LoopCount2 = LoopCount2 + 1
            Next
            ' Slot 0 controls access to the whole page; a 0 there ends the response just below.
            If B_SettingArray(0) = 0 Then Session("AllowToUse_BR") = False

            If Session("AllowToUse_BR") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            If B_SettingArray(1) = 0 Then Session("AllowUpdate_BR") = False
            If B_SettingArray(2) = 0 Then Session("AllowToBill_BR") = False
            If B_SettingArray(3) = 0 Then Session("ViewTD_BR") = False
            If B_SettingArray(4) = 0 Then Session("AllowBillOtherMgrs_BR") = False
            If B_SettingArray(5) = 0 Then Session("ViewExpDetails_BR") = False
            If B_SettingArray(6) = 0 Then Session("UpdateMemo_BR") = False
            If B_SettingArray(7) = 0 Then Session("AllowPrintProc_BR") = False
            If B_SettingArray(8) = 0 Then Session("AllowPrint_BR") = False
            If B_SettingArray(9) = 0 Then Session("ApplyRetainer_BR") = False
            If B_SettingArray(10) = 0 Then Session("ApplyDiscount_BR") = False

            ' With fewer than 5 paid users, employee control is always skipped. Otherwise, slot 12
            ' decides whether it is skipped.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giBR_SkipEmployeeControl") = True
            Else
                Session("giBR_SkipEmployeeControl") = CBool(B_SettingArray(12))
            End If
        End If
    End Sub
    Private Sub fp_ImplementSecurity()

        ' When security is off, the controls keep the state set in the page markup.
        If Session("gb_SecurityOn") = False Then Exit Sub

        If Session("AllowUpdate_BR") = False Then

            txtInv.ReadOnly = True
            mskRetainer.ReadOnly = True
            mskDisc.ReadOnly = True
            grdManualInv.Enabled = False
            cmdProjJournal.Enabled = False
            lnkProjJournal.Enabled = False

        End If

        ' These flags are set to True in fp_GetBRSecurity before security is read, so with
        ' security on, they show either that default or the user's setting.
        cmdProcess.Enabled = Session("AllowToBill_BR")
        lnkProcess.Enabled = cmdProcess.Enabled
        cmdNew.Enabled = Session("AllowToBill_BR")
        lnkNew.Enabled = Session("AllowToBill_BR")
        cmdTD.Enabled = Session("ViewTD_BR")
        lnkTD.Enabled = Session("ViewTD_BR")
        cmdExpDetails.Enabled = Session("ViewExpDetails_BR")
        lnkExpDetails.Enabled = Session("ViewExpDetails_BR")
        cmdPrint.Enabled = Session("AllowPrint_BR")
        lnkPrint.Enabled = Session("AllowPrint_BR")
        ' These two assignments run last, so they decide the final ReadOnly state of the retainer
        ' and discount boxes, even when the update check above has made them read-only.
        mskRetainer.ReadOnly = Not Session("ApplyRetainer_BR")
        mskDisc.ReadOnly = Not Session("ApplyDiscount_BR")

    End Sub
    ''' <summary>
    ''' Works like fp_PopulateComboBudget, but for estimates, which are budget rows with isEstimate
    ''' = -1. The list is cached in Session("MInvdtEstimate").
    ''' </summary>
    Private Sub fp_PopulateComboEstimate()

        Dim dr As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand
        Dim item As System.Web.UI.WebControls.ListItem
        Dim row As DataRow

        If Session("MInvdtEstimate") Is Nothing Then
            Try
                Dim strSQL As String

                ' BudgetGroupDesc is loaded, but the dropdown shows and returns only BudgetID.
                strSQL = "SELECT BudgetID,BudgetGroupDesc FROM Budget WHERE (status IS NULL OR status = 'Active') " _
                    & "AND isEstimate = -1 ORDER BY BudgetID;"

                With cmd
                    .Connection = Session("cnGlobal")
                    .CommandType = CommandType.Text
                    .CommandText = strSQL
                End With
                dr = cmd.ExecuteReader()

                dtEstimate.Clear()
                dtEstimate.Load(dr)
                ' The blank first row gives the estimate dropdown an empty first item, as in the
                ' budget list.
                row = dtEstimate.NewRow
                row("BudgetID") = ""
                dtEstimate.Rows.InsertAt(row, 0)

                With ddEstimate
                    .DataSource = dtEstimate
                    .DataTextField = "BudgetID"
                    .DataValueField = "BudgetID"
                    .DataBind()
                End With

                Dim MyData As Boolean = True

                Session("MInvdtEstimate") = dtEstimate
            Catch ex As Exception
            End Try
        Else
            With ddEstimate
                .DataSource = CType(Session("MInvdtEstimate"), DataTable)
                .DataTextField = "BudgetID"
                .DataValueField = "BudgetID"
                .DataBind()
            End With
        End If

    End Sub

End Class
