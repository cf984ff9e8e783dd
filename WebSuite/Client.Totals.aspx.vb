' Computes the money and hour totals for one client and prepares that client's detail controls.
' The totals routine runs five queries, one after another, through a single OleDbCommand on the
' session connection. Each query is limited to the client ID in txtCliID through one positional
' parameter. The routine adds up labor, expense, invoice and retainer figures in local variables
' and then writes them to currency labels. The Session value gs_DataProvider decides the
' date-literal syntax of every query, and the remaining routines size inputs, bind two dropdowns
' and attach client-side handlers.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class Client
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Zeroes every total label first, so any label the queries never reach still shows a currency
    ''' zero. It then reads time entries, expenses, invoices, retainer payments and applied
    ''' retainers in that order, and finally computes the derived totals. Errors are handled by
    ''' PROC_ERR until the retainer step near the end, where On Error Resume Next takes over.
    ''' </summary>
    Private Sub fp_CalcClientTotals()
        On Error GoTo PROC_ERR

        ' These bounds are used by every date filter below, so the BETWEEN clauses take in all
        ' dated rows from 1900 through 2099 rather than a chosen period.
        Dim vFrmtDtStartDate As String = "1/1/1900"
        Dim vFrmtDtEndDate As String = "1/1/2099"


        Dim vClientRetainerBalance As Double      'RETAINER AVAIL
        Dim vCTAmtBilled As Double
        'Init
        vClientRetainerBalance = 0
        'INITIALIZE TOTAL LABEL VALUES
        lblRetainerAvail.Text = VB.Format("0", "Currency")
        lblNetAmtBilled.Text = VB.Format("0", "Currency")
        lblNetLaborCost.Text = VB.Format("0", "Currency")
        lblExtraLaborCost.Text = VB.Format("0", "Currency")
        lblTotLbrCostAmt.Text = VB.Format("0", "Currency")
        lblNonReimbExpCost.Text = VB.Format("0", "Currency")
        lblReimbExpCost.Text = VB.Format("0", "Currency")
        lblTotExpCostAmt.Text = VB.Format("0", "Currency")
        lblTotalCost.Text = VB.Format("0", "Currency")
        lblNetLaborBillAmt.Text = VB.Format("0", "Currency")
        lblExtraLaborAmt.Text = VB.Format("0", "Currency")
        lblTotLbrBillAmt.Text = VB.Format("0", "Currency")
        lblTotExpBillAmt.Text = VB.Format("0", "Currency")
        lblTotAmtBillable.Text = VB.Format("0", "Currency")
        lblTotAmtBilled.Text = VB.Format("0", "Currency")
        lblRetainerPaid.Text = VB.Format("0", "Currency")
        lblTotAmtPaid.Text = VB.Format("0", "Currency")
        lblTotalAmtOwed.Text = VB.Format("0", "Currency")
        lblaHours.Text = "0.00"
        lblTEHours.Text = "0.00"

        'LOAD LABOR FIGURES FOR THIS CLIENT's PROJECTS
        Dim qryTimeEntryTotals As String
        qryTimeEntryTotals = "SELECT TimeEntry.TEXtraWork,TimeEntry.TEBillRate,"
        qryTimeEntryTotals = qryTimeEntryTotals & "TimeEntry.TETax1,TimeEntry.TETax2,TimeEntry.TETax3,"
        qryTimeEntryTotals = qryTimeEntryTotals & "TimeEntry.TEBillRate,TEHours,aHours, TECostRate FROM TimeEntry"
        qryTimeEntryTotals = qryTimeEntryTotals & " WHERE (TimeEntry.ProjectID IN("
        qryTimeEntryTotals = qryTimeEntryTotals & "(SELECT Project.ProjectID FROM Project WHERE"
        qryTimeEntryTotals = qryTimeEntryTotals & " Project.ClientID = ?))) "

        ' The SQL provider gets quoted string dates. Any other provider value, including an empty
        ' session value, gets #-delimited date literals.
        Select Case UCase(Session("gs_DataProvider"))
            Case "SQL"
                qryTimeEntryTotals = qryTimeEntryTotals & "AND TimeEntry.TEDate BETWEEN '" & vFrmtDtStartDate & "' AND "
                qryTimeEntryTotals = qryTimeEntryTotals & "'" & vFrmtDtEndDate & "';"
            Case Else
                qryTimeEntryTotals = qryTimeEntryTotals & "AND TimeEntry.TEDate BETWEEN #" & vFrmtDtStartDate & "# AND "
                qryTimeEntryTotals = qryTimeEntryTotals & "#" & vFrmtDtEndDate & "#;"
        End Select

        ' OLE DB placeholders are positional, so the name @ClientID is ignored. Every later query
        ' reuses this command and has exactly one ? for this same value.
        Dim cmdTimeEntryTotals As New OleDbCommand(qryTimeEntryTotals, Session("cnGlobal"))
        cmdTimeEntryTotals.Parameters.AddWithValue("@ClientID", Trim(txtCliID.Text))
        Dim picklistTimeEntryTotals As OleDbDataReader

        picklistTimeEntryTotals = cmdTimeEntryTotals.ExecuteReader

        Dim NetLaborCostAmt As Double = 0
        Dim ExtraLaborCostAmt As Double = 0
        Dim NetLaborBillAmt As Double = 0
        Dim ExtraLaborBillAmt As Double = 0
        Dim NonReimbExpCostAmt As Double = 0
        Dim ReimbExpCostAmt As Double = 0
        Dim TotExpCostAmt As Double = 0
        Dim TotalCost As Double = 0
        Dim TotExpBillAmt As Double = 0
        Dim TotBillable As Double = 0
        Dim vClientTEHours As Double = 0
        Dim vClientTEaHours As Double = 0

        ' The TEXtraWork flag splits each row into regular work (0) or extra work (-1). A row with
        ' any other value adds to neither the cost nor the bill totals, but its hours still count.
        While (picklistTimeEntryTotals.Read())
            'COMPUTE CLIENT TOTAL AMTS
            If (picklistTimeEntryTotals.Item("TEXtraWork") = 0) Then
                ' Cost is the cost rate times hours with no tax. For example, a cost rate of 40
                ' over 2.5 hours adds 100.
                NetLaborCostAmt = (NetLaborCostAmt + (CType(picklistTimeEntryTotals.Item("TECostRate"), Double) * (CType(picklistTimeEntryTotals.Item("TEHours"), Double))))
            End If
            If (picklistTimeEntryTotals.Item("TEXtraWork") = -1) Then
                ExtraLaborCostAmt = ExtraLaborCostAmt + (CType(picklistTimeEntryTotals.Item("TECostRate"), Double) * (CType(picklistTimeEntryTotals.Item("TEHours"), Double)))
            End If
            'COMPUTE CLIENT BILLABLE LABOR
            If (picklistTimeEntryTotals.Item("TEXtraWork") = 0) Then
                ' Bill is the rate times hours, raised by the three tax percentages added
                ' together. For example, rate 100, 2 hours and taxes 5, 3 and 0 give 200 × 1.08 =
                ' 216.
                NetLaborBillAmt = NetLaborBillAmt + ((CType(picklistTimeEntryTotals.Item("TEBillRate"), Double) * (CType(picklistTimeEntryTotals.Item("TEHours"), Double))) * (1 + ((picklistTimeEntryTotals.Item("TETax1") + picklistTimeEntryTotals.Item("TETax2") + picklistTimeEntryTotals.Item("TETax3")) / 100)))
            End If
            If (picklistTimeEntryTotals.Item("TEXtraWork") = -1) Then
                ExtraLaborBillAmt = ExtraLaborBillAmt + ((CType(picklistTimeEntryTotals.Item("TEBillRate"), Double) * (CType(picklistTimeEntryTotals.Item("TEHours"), Double))) * (1 + ((picklistTimeEntryTotals.Item("TETax1") + picklistTimeEntryTotals.Item("TETax2") + picklistTimeEntryTotals.Item("TETax3")) / 100)))
            End If
            ' The hour sums skip DBNull values. A DBNull reaching one of the casts above raises
            ' error 13, and PROC_ERR resumes at the next statement, so only that single addition
            ' is lost.
            If IsDBNull(picklistTimeEntryTotals.Item("TEHours")) = False Then
                vClientTEHours = vClientTEHours + CType(picklistTimeEntryTotals.Item("TEHours"), Double)
            End If
            If IsDBNull(picklistTimeEntryTotals.Item("aHours")) = False Then
                vClientTEaHours = vClientTEaHours + CType(picklistTimeEntryTotals.Item("aHours"), Double)
            End If

        End While

        picklistTimeEntryTotals.Close()

        'LOAD EXPENSE FIGURES FOR THIS CLIENT's PROJECTS
        Dim qryExpenseTotals As String
        qryExpenseTotals = "SELECT ExpenseLog.ELBillable,ExpenseLog.ELUnits,"
        qryExpenseTotals = qryExpenseTotals & " ExpenseLog.ELCost,ExpenseLog.ELChgAmt"
        qryExpenseTotals = qryExpenseTotals & " FROM ExpenseLog"
        qryExpenseTotals = qryExpenseTotals & " WHERE ExpenseLog.ProjectID IN("
        qryExpenseTotals = qryExpenseTotals & " SELECT Project.ProjectID FROM Project WHERE"
        qryExpenseTotals = qryExpenseTotals & " Project.ClientID = ?) "

        Select Case UCase(Session("gs_DataProvider"))
            Case "SQL"
                qryExpenseTotals = qryExpenseTotals & "AND ExpenseLog.ELDate BETWEEN '" & vFrmtDtStartDate & "' AND "
                qryExpenseTotals = qryExpenseTotals & "'" & vFrmtDtEndDate & "';"
            Case Else
                qryExpenseTotals = qryExpenseTotals & "AND ExpenseLog.ELDate BETWEEN #" & vFrmtDtStartDate & "# AND "
                qryExpenseTotals = qryExpenseTotals & "#" & vFrmtDtEndDate & "#;"
        End Select

        ' The command is reused with the client parameter still bound. The earlier reader is
        ' closed first because a connection can hold only one open reader.
        cmdTimeEntryTotals.CommandText = qryExpenseTotals
        picklistTimeEntryTotals = cmdTimeEntryTotals.ExecuteReader

        NonReimbExpCostAmt = 0
        ReimbExpCostAmt = 0
        TotExpBillAmt = 0
        Dim vStrELUnits As String
        Dim vELUnits As Double

        While (picklistTimeEntryTotals.Read())
            vStrELUnits = ""
            vELUnits = 0
            ' ELBillable 0 marks a cost that is not reimbursed. A blank ELUnits counts as one
            ' unit, so an ELCost of 12.50 adds 12.50, while 4 units would add 50.
            If (picklistTimeEntryTotals.Item("ELBillable") = 0) Then
                vStrELUnits = (picklistTimeEntryTotals.Item("ELUnits") & "")
                If vStrELUnits = "" Then
                    vELUnits = 1
                Else
                    vELUnits = CType(picklistTimeEntryTotals.Item("ELUnits"), Double)
                End If
                NonReimbExpCostAmt = NonReimbExpCostAmt + (CType(picklistTimeEntryTotals.Item("ELCost"), Double) * vELUnits)
            End If

            vStrELUnits = ""
            vELUnits = 0
            ' ELBillable -1 marks a reimbursable expense. Its cost uses the same units rule, and
            ' rows whose ELCost is DBNull are skipped.
            If picklistTimeEntryTotals.Item("ELBillable") = -1 Then
                vStrELUnits = (picklistTimeEntryTotals.Item("ELUnits") & "")
                If vStrELUnits = "" Then
                    vELUnits = 1
                Else
                    vELUnits = CType(picklistTimeEntryTotals.Item("ELUnits"), Double)
                End If
                If IsDBNull(picklistTimeEntryTotals.Item("ELCost")) = False Then
                    ReimbExpCostAmt = ReimbExpCostAmt + (CType(picklistTimeEntryTotals.Item("ELCost"), Double) * vELUnits)
                End If
            End If
            ' The billable expense amount is ELChgAmt as stored and is not multiplied by the
            ' units.
            If (picklistTimeEntryTotals.Item("ELBillable") = -1) Then
                TotExpBillAmt = TotExpBillAmt + CType(picklistTimeEntryTotals.Item("ELChgAmt"), Double)
            End If

        End While

        picklistTimeEntryTotals.Close()

        Dim vClientTAmtBilled As Double
        'Init
        vClientTAmtBilled = 0
        'GET THE CURR CLIENT AMT BILLED, PAID, AND TAX AMTS
        Dim qryTransTable As String
        ' Draft invoices are excluded by the isDraft test. The TransactionTable name is bracketed
        ' only for providers other than SQL.
        qryTransTable = "SELECT TransactionInvNum, TransactionInvBillAmt, TransactionInvBillAmt, MainServiceTaxAmt, MainExpenseTaxAmt,"
        qryTransTable = qryTransTable & " PayID, TransactionPayAmtApplied"
        Select Case UCase(Session("gs_DataProvider"))
            Case "SQL"
                qryTransTable = qryTransTable & " FROM TransactionTable"
            Case Else
                qryTransTable = qryTransTable & " FROM [TransactionTable]"
        End Select
        qryTransTable = qryTransTable & " WHERE ProjectID IN("
        qryTransTable = qryTransTable & " SELECT Project.ProjectID FROM Project WHERE"
        qryTransTable = qryTransTable & " Project.ClientID = ?) AND (TransactionTable.isDraft IS NULL Or TransactionTable.isDraft = 0) "

        Select Case UCase(Session("gs_DataProvider"))
            Case "SQL"
                qryTransTable = qryTransTable & "AND TransactionTable.InvoiceDate BETWEEN '" & vFrmtDtStartDate & "' AND "
                qryTransTable = qryTransTable & "'" & vFrmtDtEndDate & "';"
            Case Else
                qryTransTable = qryTransTable & "AND TransactionTable.InvoiceDate BETWEEN #" & vFrmtDtStartDate & "# AND "
                qryTransTable = qryTransTable & "#" & vFrmtDtEndDate & "#;"
        End Select

        cmdTimeEntryTotals.CommandText = qryTransTable
        picklistTimeEntryTotals = cmdTimeEntryTotals.ExecuteReader

        Dim vInvLogNum As String = ""
        Dim TotAmtPaid As Double = 0
        vCTAmtBilled = 0
        While (picklistTimeEntryTotals.Read())
            vInvLogNum = ("" & picklistTimeEntryTotals.Item("TransactionInvNum"))
            ' A row with a blank or "0" invoice number adds nothing to either the billed or the
            ' paid totals.
            If Not (vInvLogNum.Trim() = "") And Not (vInvLogNum = "0") Then
                'Add  LINEITEM The total GROSS invoice Billed Amount
                vClientTAmtBilled = vClientTAmtBilled + System.Convert.ToDouble(IIf(IsDBNull(picklistTimeEntryTotals.Item("TransactionInvBillAmt")), 0, picklistTimeEntryTotals.Item("TransactionInvBillAmt")))
                'TOTAL AMT USED to DETERMINE WHAT is the CURRENT Retainer BALANCE
                If IsDBNull(picklistTimeEntryTotals.Item("TransactionInvBillAmt")) Then
                    vCTAmtBilled = vCTAmtBilled + 0
                Else
                    Dim vSubServiceTaxAmt As Double
                    Dim vSubExpenseTaxAmt As Double
                    If IsDBNull(picklistTimeEntryTotals.Item("MainServiceTaxAmt")) Then
                        vSubServiceTaxAmt = 0
                    Else
                        vSubServiceTaxAmt = (picklistTimeEntryTotals.Item("MainServiceTaxAmt"))
                    End If
                    If IsDBNull(picklistTimeEntryTotals.Item("MainExpenseTaxAmt")) Then
                        vSubExpenseTaxAmt = 0
                    Else
                        vSubExpenseTaxAmt = (picklistTimeEntryTotals.Item("MainExpenseTaxAmt"))
                    End If
                    ' The net billed figure removes both tax amounts. For example, a bill of 1100
                    ' with 60 service tax and 40 expense tax adds 1000.
                    vCTAmtBilled = vCTAmtBilled + System.Convert.ToDouble(picklistTimeEntryTotals.Item("TransactionInvBillAmt") - (vSubServiceTaxAmt + vSubExpenseTaxAmt))
                End If
            End If

            If Not (vInvLogNum.Trim() = "") And Not (vInvLogNum = "0") Then
                'TOTAL AMOUNTS PAID
                If (Not IsDBNull(picklistTimeEntryTotals.Item("TransactionPayAmtApplied"))) Then
                    TotAmtPaid = TotAmtPaid + CType(picklistTimeEntryTotals.Item("TransactionPayAmtApplied"), Double)
                End If
            End If
        End While

        picklistTimeEntryTotals.Close()

        'LOAD RETAINER AVAILABLE
        Dim vClientTotalPayAmt As Double = 0

        Dim qryPayment As String
        ' Retainer payments are matched to transactions through PayID and filtered on the client
        ' ID stored on the transaction row itself. The project list is not used here, and only
        ' payments flagged PayRetainer = -1 count.
        qryPayment = "SELECT Payment.PayAmt,  TransactionTable.ProjectID "
        qryPayment = qryPayment & "FROM TransactionTable INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID "
        qryPayment = qryPayment & "WHERE (TransactionTable.ClientID = ?) "
        qryPayment = qryPayment & "AND (Payment.PayRetainer=-1) "

        Select Case UCase(Session("gs_DataProvider"))
            Case "SQL"
                qryPayment = qryPayment & "AND Payment.PayDate BETWEEN '" & vFrmtDtStartDate & "' AND "
                qryPayment = qryPayment & "'" & vFrmtDtEndDate & "';"
            Case Else
                qryPayment = qryPayment & "AND Payment.PayDate BETWEEN #" & vFrmtDtStartDate & "# AND "
                qryPayment = qryPayment & "#" & vFrmtDtEndDate & "#;"
        End Select
        Dim vProjectPaid As Double
        cmdTimeEntryTotals.CommandText = qryPayment
        ' This reassigns the same trimmed client ID to the single positional parameter that the
        ' query below expects.
        cmdTimeEntryTotals.Parameters(0).Value = txtCliID.Text.Trim
        picklistTimeEntryTotals = cmdTimeEntryTotals.ExecuteReader

        vProjectPaid = 0
        While (picklistTimeEntryTotals.Read())
            If Not (IsDBNull(picklistTimeEntryTotals.Item("PayAmt"))) Then
                vClientTotalPayAmt = vClientTotalPayAmt + CType(picklistTimeEntryTotals.Item("PayAmt"), Double)

                If Not IsDBNull(picklistTimeEntryTotals.Item("ProjectID")) Then
                    If (picklistTimeEntryTotals.Item("ProjectID") = "{CLIENT RETAINER}") Then
                        vProjectPaid = vProjectPaid + CType(picklistTimeEntryTotals.Item("PayAmt"), Double)
                    End If
                End If


            End If
        End While
        picklistTimeEntryTotals.Close()

        'SUBTRACT all retainer paid amounts
        qryTransTable = "SELECT TransactionTable.InvRetainerAmtApplied "
        qryTransTable = qryTransTable & "From TransactionTable "
        qryTransTable = qryTransTable & "WHERE (TransactionTable.ClientID = ?) "
        qryTransTable = qryTransTable & "AND (TransactionTable.InvRetainerAmtApplied <> 0) "

        Select Case UCase(Session("gs_DataProvider"))
            Case "SQL"
                qryTransTable = qryTransTable & "AND TransactionTable.InvoiceDate BETWEEN '" & vFrmtDtStartDate & "' AND "
                qryTransTable = qryTransTable & "'" & vFrmtDtEndDate & "';"
            Case Else
                qryTransTable = qryTransTable & "AND TransactionTable.InvoiceDate BETWEEN #" & vFrmtDtStartDate & "# AND "
                qryTransTable = qryTransTable & "#" & vFrmtDtEndDate & "#;"
        End Select

        cmdTimeEntryTotals.CommandText = qryTransTable
        picklistTimeEntryTotals = cmdTimeEntryTotals.ExecuteReader

        Dim vTClientRetainerBalance As Double = 0

        While (picklistTimeEntryTotals.Read())
            If Not IsDBNull(picklistTimeEntryTotals.Item("InvRetainerAmtApplied")) Then 'LINEITEM
                vTClientRetainerBalance = vTClientRetainerBalance + CType(picklistTimeEntryTotals.Item("InvRetainerAmtApplied"), Double)
            End If
        End While

        ' The available retainer is payments minus applied amounts. For example, 5000 paid minus
        ' 1200 applied leaves 3800.
        vClientRetainerBalance = vClientTotalPayAmt - vTClientRetainerBalance
        picklistTimeEntryTotals.Close()


        cmdTimeEntryTotals = Nothing

        ' Cost totals combine regular and extra labor with both expense kinds. The billable total
        ' adds labor bills, which include tax, to the ELChgAmt sum.
        Dim vTLaborCost As Double = NetLaborCostAmt + ExtraLaborCostAmt
        TotExpCostAmt = NonReimbExpCostAmt + ReimbExpCostAmt
        TotalCost = vTLaborCost + TotExpCostAmt
        Dim vTLaborBill As Double = ExtraLaborBillAmt + NetLaborBillAmt
        TotBillable = vTLaborBill + TotExpBillAmt

        lblNetLaborCost.Text = VB.Format(NetLaborCostAmt, "Currency") 'lblNetLaborCost
        lblExtraLaborCost.Text = VB.Format(ExtraLaborCostAmt, "Currency") 'lblExtraLaborCost
        lblTotLbrCostAmt.Text = VB.Format(vTLaborCost, "Currency") 'lblTotLbrCostAmt.Text
        lblNetLaborBillAmt.Text = VB.Format(NetLaborBillAmt, "Currency") 'lblNetLaborBillAmt.Text
        lblExtraLaborAmt.Text = VB.Format(ExtraLaborBillAmt, "Currency") 'lblExtraLaborAmt.Text
        lblTotLbrBillAmt.Text = VB.Format(vTLaborBill, "Currency") 'lblTotLbrBillAmt.Text

        lblNonReimbExpCost.Text = VB.Format(NonReimbExpCostAmt, "Currency") 'lblNonReimbExpCost
        lblReimbExpCost.Text = VB.Format(ReimbExpCostAmt, "Currency") 'lblReimbExpCost
        lblTotExpCostAmt.Text = VB.Format(TotExpCostAmt, "Currency") 'lblTotExpCostAmt
        lblTotalCost.Text = VB.Format(TotalCost, "Currency") 'lblTotalCost
        lblTotExpBillAmt.Text = VB.Format(TotExpBillAmt, "Currency") 'lblTotExpBillAmt
        lblTotAmtBillable.Text = VB.Format(TotBillable, "Currency") 'lblTotAmtBillable

        'REFINE RETAINER AVAIL, AMT BILLED FIGS BY SUBTRACTING ANY RETAINER MONIES APPLIED
        On Error Resume Next 'THIS NEGLECTS RETAINER DEPENDENCY ERROR
        ' The expression vClientTotalPayAmt minus vClientRetainerBalance equals the applied
        ' retainer total. With the figures above, 1200 is added to gross billed, and the same
        ' amount is added to net billed on the next statement.
        vClientTAmtBilled = vClientTAmtBilled + (vClientTotalPayAmt - vClientRetainerBalance)

        'ADD LINEITEM  NET BILLED AMOUNT
        vCTAmtBilled = vCTAmtBilled + (vClientTotalPayAmt - vClientRetainerBalance)

        lblTotAmtBilled.Text = VB.Format(vClientTAmtBilled, "Currency") 'lblTotAmtBilled
        lblTotAmtPaid.Text = VB.Format(TotAmtPaid, "Currency") 'lblTotAmtPaid
        lblRetainerPaid.Text = VB.Format(vClientTotalPayAmt, "Currency") 'lblRetainerPaid
        lblRetainerAvail.Text = VB.Format(vClientRetainerBalance, "Currency") 'lblRetainerAvail
        lblNetAmtBilled.Text = VB.Format(vCTAmtBilled, "Currency") 'lblNetAmtBilled
        ' Amount owed is gross billed minus payments applied minus applied retainer. For example,
        ' 10000 minus 6000 minus 1200 gives 2800.
        lblTotalAmtOwed.Text = VB.Format(vClientTAmtBilled - TotAmtPaid - (vClientTotalPayAmt - vClientRetainerBalance), "Currency") 'lblTotalAmtOwed
        ' Hour labels change only when the sum is positive and otherwise keep "0.00". The format
        ' gives two decimals, so 12.5 shows as "12.50".
        If vClientTEaHours > 0 Then
            lblaHours.Text = VB.Format(vClientTEaHours, "########.00") 'lblaHours
        End If
        If vClientTEHours > 0 Then
            lblTEHours.Text = VB.Format(vClientTEHours, "########.00") 'lblTEHours
        End If

        ' Runs after the totals unless an error other than type mismatch reached PROC_ERR earlier.
        fp_CopySessionVariables()
        Exit Sub

PROC_ERR:
        ' Error 13 is a type mismatch, such as a cast of DBNull or of non-numeric data. Resuming
        ' skips only the failing statement and continues the totals.
        If Err.Number = 13 Then
            Resume Next
        End If

        ' For any other error, the routine closes whichever reader is open and drops the command,
        ' then exits without rethrowing. Labels keep the zeros or partial values already written.
        On Error Resume Next
        If picklistTimeEntryTotals IsNot Nothing Then picklistTimeEntryTotals.Close()
        cmdTimeEntryTotals = Nothing

    End Sub

    ''' <summary>
    ''' Setup runs only on the first request, not on postbacks. The update button and link take
    ''' their enabled state from the AllowUpdate_Client session value, which is converted late-bound
    ''' to Boolean, and any exception is rethrown to the caller.
    ''' </summary>
    Private Sub fp_ClientDetailsLoad()
        Try
            If Page.IsPostBack = False Then
                Me.cmdUpdate.Enabled = Session("AllowUpdate_Client")
                Me.lnkUpdate.Enabled = Session("AllowUpdate_Client")
                fp_MacSettingsClientDetails()
                fp_TermCurrencyCombo()
                fp_DisplayCustomLabelsClientDetails()
                Me.chkJointInvoice.Text = "Default to Joint Invoice"
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fixes the pixel widths of the name, extension, tax, salutation, terms and currency inputs
    ''' through inline styles.
    ''' </summary>
    Private Sub fp_MacSettingsClientDetails()
        txtFName.Style.Add("width", "230")
        txtMI.Style.Add("width", "35")
        txtLastName.Style.Add("width", "230")
        txtExt.Style.Add("width", "50")
        MainServiceTax.Style.Add("width", "60")
        MainExpenseTax.Style.Add("width", "60")
        ddClientSalute.Style.Add("width", "50")
        ddClientTerm.Style.Add("width", "204")
        ddClientCurrency.Style.Add("width", "207")
    End Sub
    ''' <summary>
    ''' Binds the terms and currency dropdowns, each from a one-column table returned by
    ''' mdlGProc.gf_GetDataTable on the session connection.
    ''' </summary>
    Private Sub fp_TermCurrencyCombo()
        Dim mstrCommand As String = String.Empty
        Dim mtblSelected As DataTable = Nothing
        Dim mrowSelected As DataRow = Nothing

        Try
            mstrCommand = "SELECT Name FROM TermsTable;"

            ddClientTerm.DataValueField = "Name"
            ddClientTerm.DataTextField = "Name"

            mtblSelected = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), mstrCommand, 1, 10, Session("MaximumRecords"), True)

            ' A blank row inserted at index 0 makes the first dropdown entry empty, so the form
            ' can show no term chosen.
            mrowSelected = mtblSelected.NewRow
            mrowSelected.Item(0) = ""
            mtblSelected.Rows.InsertAt(mrowSelected, 0)
            ddClientTerm.DataSource = mtblSelected
            ddClientTerm.DataBind()

            mstrCommand = "SELECT Country FROM CurrencyMultiplier;"

            ddClientCurrency.DataValueField = "Country"
            ddClientCurrency.DataTextField = "Country"

            mtblSelected = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), mstrCommand, 1, 10, Session("MaximumRecords"), True)

            ' The same blank first entry is added for currency.
            mrowSelected = mtblSelected.NewRow
            mrowSelected.Item(0) = ""
            mtblSelected.Rows.InsertAt(mrowSelected, 0)
            ddClientCurrency.DataSource = mtblSelected
            ddClientCurrency.DataBind()

            ' DataBind has already copied the rows into dropdown items, so disposing the table
            ' here does not empty the list.
            mtblSelected.Dispose()
            mtblSelected = Nothing
            mrowSelected = Nothing


        Catch ex As Exception
            ' Exceptions are swallowed here. A dropdown whose binding had not finished keeps its
            ' earlier items, and the page continues.
            If mtblSelected IsNot Nothing Then
                mtblSelected.Dispose()
            End If
            mtblSelected = Nothing
            mrowSelected = Nothing

        Finally
            mstrCommand = Nothing

        End Try
    End Sub
    Private Sub fp_ControlAttributesClientDetails()
        ' Each phone-type field's mask is looked up and kept in Session under its own key. When
        ' mdlGProc.gf_SetMaskAttributes returns False, the field instead gets the checkPhoneFax
        ' keypress handler.
        Session("ClientMainPhoneFrmt") = mdlGProc.gf_chkMask("Client", "Main Contact Phone")
        If Not mdlGProc.gf_SetMaskAttributes(txtPhone, Session("ClientMainPhoneFrmt")) Then
            txtPhone.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If
        Session("ClientDetMobileFrmt") = mdlGProc.gf_chkMask("Client", "Mobile")
        If Not mdlGProc.gf_SetMaskAttributes(txtMobile, Session("ClientDetMobileFrmt")) Then
            txtMobile.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        Session("ClientDetFaxFrmt") = mdlGProc.gf_chkMask("Client", "Fax")
        If Not mdlGProc.gf_SetMaskAttributes(txtFax, Session("ClientDetFaxFrmt")) Then
            txtFax.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        ' Both tax fields get the same three client handlers, and the onblur handler receives the
        ' field's own ID as its argument.
        MainServiceTax.Attributes.Add("onfocus", "javascript:Focused(this)")
        MainServiceTax.Attributes.Add("onblur", "javascript:RatesEdited('MainServiceTax');")
        MainServiceTax.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        MainExpenseTax.Attributes.Add("onfocus", "javascript:Focused(this)")
        MainExpenseTax.Attributes.Add("onblur", "javascript:RatesEdited('MainExpenseTax');")
        MainExpenseTax.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtExt.Attributes.Add("onfocus", "javascript:Focused(this)")

        ' The name and Other fields call RemoveInvalidChrs when they lose focus.
        txtFName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtLastName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther3.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther4.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther5.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
    End Sub

End Class
