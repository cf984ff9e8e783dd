' Computes the cost, billing, payment, retainer and hour totals for the project whose ID is shown
' in lblID, and writes each figure both into calc_ columns of that project's row in f_dtProject
' and into the page's total labels. fp_RefreshProjectTotals first makes sure f_dtProject is loaded
' through fp_PopulateProjectDataTable. It then runs a series of aggregate queries over TimeEntry,
' ExpenseLog, TransactionTable and Payment on the OleDb connection kept in Session("cnGlobal").
' Every amount is formatted with the decimal count the refresh stores in Session("Decimal_Places")
' before any query runs. Option Strict Off lets reader fields and DataRow items be assigned to
' Double variables and compared with numbers without explicit casts.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Web.UI.WebControls
Imports System
Imports System.Web.SessionState
Imports System.Resources
Imports System.Text.RegularExpressions
Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Data Processing "

    ''' <summary>
    ''' Works in a fixed order. Raw sums are read first, then the derived totals (labor cost,
    ''' expense cost, project cost, billable amount) are built from them. Most labels are written
    ''' only at the end, and fp_CopySessionVariables is called after a full pass with no error.
    ''' </summary>
    Private Sub fp_RefreshProjectTotals()
        '**********************************************************************
        '   Purpose:    This section will build the totals need for the
        '               project screen totals section.
        '**********************************************************************

        '----- Ensure a projectID has been selected before
        '      trying to calculate any totals
        System.Diagnostics.Debug.Assert(True, "fp_RefreshProjectTotals - " & System.DateTime.Now.ToString)
        ' The label text is the only project key used by the queries and by the DataTable filter.
        ' An empty label ends the refresh once the decimal setting has been stored.
        Dim sProjectID As String = Me.lblID.Text
        ' The returned setting is narrowed implicitly to Int16, and this step runs outside the Try
        ' block.
        Dim sPlaces As Int16 = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_MISC_DECIMAL_PLACES", "2", False, "")

        ' A stored setting of 0 is kept, so amounts are then shown without decimals.
        ' This runs before the empty-ID exit, so the session value is refreshed even when no
        ' project is selected.
        Session("Decimal_Places") = sPlaces

        If sProjectID = "" Then
            Exit Sub
        End If

        Dim strSQL As String = ""
        Dim myReader As OleDb.OleDbDataReader = Nothing

        Dim dLbrBillWOExtra As Double = 0
        Dim dTotalLaborHours As Double = 0
        Dim dTotalAdjHours As Double = 0

        Dim dExtraLbrCost As Double = 0

        Dim dCLBCWOExtra As Double = 0
        Dim dCLBC As Double = 0

        ' Locals declared without an initializer still start at 0 in VB, so any sum whose query
        ' yields NULL or no row leaves its total at 0.
        Dim dNonReimbExpCost As Double
        Dim dReimbExpCost As Double
        Dim dRExpChgAmt As Double

        Dim strPayList As String
        Dim amtPayTotal As Double
        Dim amtBilledTotal As Double
        Dim amtPaidTotal As Double

        Dim dNetBillAmt As Double
        Dim dServiceAmtBilledtoDate As Double
        Dim dExpAmtBilledtoDate As Double

        Dim dRetainerPaid As Double
        Dim dRetUsed As Double
        Dim dExtraARExp As Double

        Dim dTotalLaborCost As Double
        Dim dTotExpCost As Double
        Dim dblTotalProjectCost As Double
        Dim dblTotLbrBillAmt As Double
        Dim dblTotAmtBillable As Double

        ' The Catch passes every error on to the caller. Labels set before a failure keep their new values,
        ' and later ones keep the old ones.
        Try

            ' "Currency" is a placeholder. It stays on screen when the refresh exits because no
            ' project row is found, or when it fails before the real value is written near the
            ' end.
            Me.lblNetLaborCost.Text = String.Format("Currency")

            ' With False, the project table is loaded only while it is still empty, so repeated
            ' refreshes reuse the rows already in memory.
            fp_PopulateProjectDataTable(False)
            ' Single quotes in the ID are doubled so the filter expression stays well-formed; for
            ' example, an ID of O'Neil becomes ProjectID = 'O''Neil'.
            Dim rowProjectArray As DataRow() = f_dtProject.Select("ProjectID = '" & sProjectID.Replace("'", "''") & "'")
            ' Without a matching row there is nowhere to store the calc_ values, so the refresh
            ' stops before any query runs. The labels keep their previous text, except
            ' lblNetLaborCost.
            If rowProjectArray.Length < 1 Then
                Exit Sub
            End If

            '----- find net labor cost

            '****************** Labor ********************
            strSQL = "SELECT Sum(TimeEntry.TECostRate*TimeEntry.aHours) AS qResult, "
            strSQL &= "Sum(TimeEntry.TEHours) as qTEHours, Sum(TimeEntry.aHours) as qaHours "
            strSQL &= "FROM timeentry "
            strSQL &= "WHERE (((TimeEntry.ProjectID)=?) "
            strSQL &= "AND ((TimeEntry.TEXtraWork)=0));"

            ' Cost is cost rate times adjusted hours (aHours), while both billed and adjusted hour
            ' totals are also read. TEXtraWork = 0 selects regular work and -1 selects extra work,
            ' following the Access convention of True as -1.
            Dim myCommand As New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            myReader = myCommand.ExecuteReader()
            ' An aggregate without GROUP BY returns one row even for a project with no time
            ' entries. Its sums are then NULL, and the IsDBNull checks turn them into 0.
            myReader.Read()

            If Not IsDBNull(myReader("qResult")) Then
                dLbrBillWOExtra = myReader("qResult")
            End If
            If Not IsDBNull(myReader("qTEHours")) Then
                dTotalLaborHours = myReader("qTEHours")
            End If
            If Not IsDBNull(myReader("qaHours")) Then
                dTotalAdjHours = myReader("qaHours")
            End If

            myReader.Close()
            rowProjectArray(0)("calc_TotLaborCostWOExtra") = CDec(dLbrBillWOExtra)

            strSQL = "SELECT Sum(TimeEntry.TECostRate*TimeEntry.aHours) AS qResult, "
            strSQL &= "Sum(TimeEntry.TEHours) as qTEHours, Sum(TimeEntry.aHours) as qaHours "
            strSQL &= "From timeentry "
            strSQL &= "WHERE (((TimeEntry.ProjectID)=?) "
            strSQL &= "AND ((TimeEntry.TEXtraWork)=-1));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            myReader = myCommand.ExecuteReader()
            myReader.Read()

            If Not IsDBNull(myReader("qResult")) Then
                dExtraLbrCost = myReader("qResult")
            End If
            If Not IsDBNull(myReader("qTEHours")) Then
                ' Hours are accumulated across both queries, so the hour totals cover regular and
                ' extra work; for example, 30 regular and 5 extra billed hours give
                ' Calc_Total_BHours = 35.
                dTotalLaborHours = dTotalLaborHours + CDbl(myReader("qTEHours"))
            End If
            If Not IsDBNull(myReader("qaHours")) Then
                dTotalAdjHours = dTotalAdjHours + CDbl(myReader("qaHours"))
            End If

            myReader.Close()
            rowProjectArray(0)("calc_TotLaborCostExtra") = CDec(dExtraLbrCost)
            rowProjectArray(0)("Calc_Total_BHours") = CDec(dTotalLaborHours)
            rowProjectArray(0)("Calc_Total_AHours") = CDec(dTotalAdjHours)

            ' The bill amount adds the three tax percentages to the rate and then multiplies by
            ' billed hours (TEHours). Rate 100 with taxes 5, 3 and 0 gives 100 × 1.08 = 108 per
            ' hour, so 2 hours bill 216.
            strSQL = "SELECT Sum(([TEBillRate]*(1+((TETax1+TETax2+TETax3)/100)))*[TEHours]) AS qResult "
            strSQL &= "From timeentry "
            strSQL &= "WHERE (((TimeEntry.ProjectID)=?) "
            strSQL &= "AND ((TimeEntry.TEXtraWork)=0));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            myReader = myCommand.ExecuteReader()
            myReader.Read()

            If Not IsDBNull(myReader("qResult")) Then
                dCLBCWOExtra = myReader("qResult")
            End If
            myReader.Close()
            rowProjectArray(0)("calc_TotalLaborBillAmtWOExtra") = CDec(dCLBCWOExtra)

            strSQL = "SELECT Sum(([TEBillRate]*(1+((TETax1+TETax2+TETax3)/100)))*[TEHours]) AS qResult "
            strSQL &= "From timeentry "
            strSQL &= "WHERE (((TimeEntry.ProjectID)=?) "
            strSQL &= "AND ((TimeEntry.TEXtraWork)=-1));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)

            ' ExecuteScalar runs the query once for the NULL test and again to read the value; a
            ' NULL sum leaves dCLBC at 0.
            If Not IsDBNull(myCommand.ExecuteScalar()) Then
                dCLBC = myCommand.ExecuteScalar()
            End If
            rowProjectArray(0)("calc_TotalExtraLaborBillAmt") = CDec(dCLBC)

            dNonReimbExpCost = 0
            dReimbExpCost = 0
            dRExpChgAmt = 0

            ' Expense cost is unit cost times units. ELBillable = 0 rows count as non-reimbursable
            ' cost and -1 rows as reimbursable cost.
            strSQL = "SELECT Sum(ELCost*ELUnits) AS qResult "
            strSQL &= "From ExpenseLog "
            strSQL &= "WHERE (((ExpenseLog.ProjectID)=?) "
            strSQL &= "AND ((ExpenseLog.ELBillable)=0));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            If Not IsDBNull(myCommand.ExecuteScalar()) Then
                dNonReimbExpCost = myCommand.ExecuteScalar()
            End If
            rowProjectArray(0)("calc_TotNonReimbExpCost") = CDec(dNonReimbExpCost)

            strSQL = "SELECT Sum(ELCost*ELUnits) AS qResult "
            strSQL &= "From ExpenseLog "
            strSQL &= "WHERE (((ExpenseLog.ProjectID)=?) "
            strSQL &= "AND ((ExpenseLog.ELBillable)=-1));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            If Not IsDBNull(myCommand.ExecuteScalar()) Then
                dReimbExpCost = myCommand.ExecuteScalar()
            End If
            rowProjectArray(0)("calc_TotReimbExpCost") = CDec(dReimbExpCost)

            '****************** Expenses ******************
            strSQL = "SELECT Sum(ExpenseLog.ELChgAmt) AS qResult "
            strSQL &= "From ExpenseLog "

            '----- Build filter string
            strSQL &= "WHERE (((ExpenseLog.ProjectID)=?) "
            ' Billable expenses are billed at their stored charge amount ELChgAmt, not at cost
            ' times units, so the billed expense figure can differ from calc_TotReimbExpCost for
            ' the same rows.
            strSQL &= "AND ((ExpenseLog.ELBillable)=-1));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            If Not IsDBNull(myCommand.ExecuteScalar()) Then
                dRExpChgAmt = myCommand.ExecuteScalar()
            End If

            rowProjectArray(0)("calc_TotalExpBillAmt") = CDec(dRExpChgAmt)

            '****************** Amounts ******************

            strPayList = ""
            amtPayTotal = 0
            amtBilledTotal = 0
            amtPaidTotal = 0

            ' Only transactions with an invoice number other than '0' or empty are summed.
            ' NetBillAmt is the billed amount less the service and expense tax sums. If any of
            ' those three sums is NULL, the whole expression is NULL and dNetBillAmt stays 0.
            strSQL = "SELECT Sum(TransactionTable.TransactionPayAmtApplied) AS amtPaid, "
            strSQL &= "Sum(TransactionTable.TransactionInvBillAmt) AS amtBilled, Sum(TransactionInvBillAmt) -(Sum(MainServiceTaxAmt) + Sum(MainExpenseTaxAmt)) AS NetBillAmt, "
            strSQL &= "Sum(TransactionTable.ServiceAmt) AS ServiceAmtBilledtoDate, Sum(TransactionTable.ExpAmt) AS ExpAmtBilledtoDate "
            strSQL &= "From TransactionTable "
            strSQL &= "WHERE (((TransactionTable.ProjectID) = ?) "
            strSQL &= "AND ((TransactionTable.TransactionInvNum)<>'0' "
            strSQL &= "And (TransactionTable.TransactionInvNum)<>''));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            myReader = myCommand.ExecuteReader()
            myReader.Read()
            If Not IsDBNull(myReader("amtBilled")) Then
                amtBilledTotal = myReader("amtBilled")
            End If
            If Not IsDBNull(myReader("amtPaid")) Then
                amtPaidTotal = myReader("amtPaid")
            End If
            If Not IsDBNull(myReader("NetBillAmt")) Then
                dNetBillAmt = Convert.ToDouble(myReader("NetBillAmt"))
            End If
            If Not IsDBNull(myReader("ServiceAmtBilledtoDate")) Then
                dServiceAmtBilledtoDate = Convert.ToDouble(myReader("ServiceAmtBilledtoDate"))
            End If
            If Not IsDBNull(myReader("ExpAmtBilledtoDate")) Then
                dExpAmtBilledtoDate = Convert.ToDouble(myReader("ExpAmtBilledtoDate"))
            End If
            myReader.Close()
            ' These three labels are written as soon as the transaction query returns, so they
            ' already show new values if a later step throws.
            Me.lblExpenseAmtBilledToDt.Text = FormatCurrency(CDec(dExpAmtBilledtoDate), CInt(Session("Decimal_Places")))
            Me.lblServiceAmtBilledToDt.Text = FormatCurrency(CDec(dServiceAmtBilledtoDate), CInt(Session("Decimal_Places")))
            Me.lblBillAmt.Text = FormatCurrency(CDec(dNetBillAmt), CInt(Session("Decimal_Places")))


            rowProjectArray(0)("calc_TotalAmtBilled") = CDec(amtBilledTotal)
            rowProjectArray(0)("calc_TotalAmtPaid") = CDec(amtPaidTotal)

            '----- Now find the total retainer paid for the client
            strSQL = "SELECT Sum(Payment.PayAmt) AS SumOfPayAmt "
            ' Retainer paid counts only payments flagged PayRetainer = -1 that are linked to this
            ' project's transactions through PayID.
            strSQL &= "FROM [TransactionTable] INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            strSQL &= "WHERE (((TransactionTable.ProjectID)=?) "
            strSQL &= "AND ((Payment.PayRetainer)=-1));"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            If Not IsDBNull(myCommand.ExecuteScalar()) Then
                dRetainerPaid = myCommand.ExecuteScalar()
            End If

            rowProjectArray(0)("calc_RetainerPaid") = CDec(dRetainerPaid)

            '* Now find out how much of the paid retainer was actually used for    *
            '*   expense and/or service deductions on invoices on this project.    *

            strSQL = "SELECT Sum(TransactionTable.InvRetainerAmtApplied) AS RetAmtApplied "
            strSQL &= "From TransactionTable "
            strSQL &= "Where (TransactionTable.InvRetainerAmtApplied <> 0) "
            strSQL &= "AND (TransactionTable.ProjectID = ?) "
            strSQL &= "GROUP BY TransactionTable.ProjectID;"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            myCommand.Parameters.AddWithValue("?", sProjectID)
            ' This GROUP BY query returns no row when nothing matches, so ExecuteScalar yields
            ' Nothing rather than DBNull. IsDBNull is False for Nothing, and assigning Nothing to
            ' a Double gives 0, so dRetUsed ends up 0. Available project retainer is paid minus
            ' used: 1,000 paid and 400 used shows 600.
            If Not IsDBNull(myCommand.ExecuteScalar()) Then
                dRetUsed = myCommand.ExecuteScalar()
            End If

            '* Show this retainer amount used on the screen *
            Me.lblRetUsed.Text = FormatCurrency(CDec(dRetUsed), CInt(Session("Decimal_Places")))

            '* Show the amount of "unused" retainer still available for use *
            Me.lblProjRetainerAvl.Text = FormatCurrency(CDec(dRetainerPaid) - CDec(dRetUsed), CInt(Session("Decimal_Places")))

            '* Now we have to adjust the retainer used by the amount of the extra expense again from A/R
            '* That way, the amount of the extra expense from A/R will not be increased by the amount
            '* of the payment from the client.

            dExtraARExp = 0

            ' Sums the retainer applied on transactions whose linked payment has PayMethod 'A'.
            ' Gross billed is then billed + retainer used − this amount; for example, 8,000 + 600
            ' − 100 = 8,500. Like the previous grouped query, no match gives Nothing and so 0.
            strSQL = "SELECT Sum(TransactionTable.InvRetainerAmtApplied) AS RetAmtApplied "
            strSQL &= "FROM Payment INNER JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID "
            strSQL &= "WHERE (((TransactionTable.ProjectID)= ?) "
            strSQL &= "AND ((Payment.PayMethod)='A') "
            strSQL &= "AND ((TransactionTable.InvRetainerAmtApplied)<>0)) "
            strSQL &= "GROUP BY TransactionTable.ProjectID;"

            '----- Execute the command
            myCommand.CommandText = strSQL
            ' The command is reused with new text. Clearing first keeps exactly one value bound to
            ' the single positional ? marker.
            myCommand.Parameters.Clear()
            myCommand.Parameters.AddWithValue("?", sProjectID)
            If Not IsDBNull(myCommand.ExecuteScalar()) Then
                dExtraARExp = myCommand.ExecuteScalar()
            End If

            '*****************  This section gets the amount of Retainer available at the client level
            '* Now find the total retainer paid for the client by the client
            '* Net Paid for A/R invoices are NOT included 
            strSQL = "SELECT SUM(Payment.PayAmt) as qResult "
            strSQL &= "FROM TransactionTable INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID "
            ' Client-level retainer payments are those stored for the client against the literal
            ' project ID '{CLIENT RETAINER}', not against this project.
            strSQL &= "WHERE (TransactionTable.ClientID = ? AND TransactionTable.ProjectID = '{CLIENT RETAINER}') "
            strSQL &= "AND (Payment.PayRetainer=-1);"

            myCommand = New OleDb.OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            ' The client comes from the trimmed txtClientAjax text, not from the project row, so
            ' these client figures follow whatever client the text box holds.
            myCommand.Parameters.AddWithValue("?", txtClientAjax.Text.Trim())
            myReader = myCommand.ExecuteReader()
            Dim dblRetainerPaid As Double = 0
            ' The ungrouped aggregate returns one row, so this loop body runs once.
            While myReader.Read()
                If Not IsDBNull(myReader("qResult")) Then
                    dblRetainerPaid = myReader("qResult")      ' Amount of retainer paid by the client
                End If
            End While

            myReader.Close()

            '* Now get the total retainer used at the client level for the invoice
            '* This total INCLUDES the retainer used for the A/R project.             
            strSQL = "SELECT SUM(TransactionTable.CRA) as qResult "
            ' Client-level retainer used sums the CRA column over every transaction of the client
            ' that applied retainer, across all of its projects.
            strSQL &= "From TransactionTable "
            strSQL &= "WHERE (TransactionTable.ClientID = ?) "
            strSQL &= "AND (TransactionTable.InvRetainerAmtApplied <> 0);"

            myCommand.CommandText = strSQL
            myCommand.Parameters.Clear()
            myCommand.Parameters.AddWithValue("?", txtClientAjax.Text.Trim())
            ' This reader is not closed inside the Try. The Finally closes it, because myReader
            ' refers to it from here on.
            myReader = myCommand.ExecuteReader()
            Dim dblRetainerUsed As Double = 0
            While myReader.Read()
                If Not IsDBNull(myReader("qResult")) Then
                    dblRetainerUsed = myReader("qResult")
                End If
            End While

            myCommand.Dispose()
            myCommand = Nothing

            ' This can be negative when recorded use exceeds recorded payments; for example, 500
            ' paid and 650 used shows -150.
            Dim dblTotalRetainerAvl As Double = dblRetainerPaid - dblRetainerUsed

            lblCliRetainerAvl.Text = FormatCurrency(CDec(dblTotalRetainerAvl), CInt(Session("Decimal_Places")))

            ' Labor cost is regular plus extra labor cost, expense cost is non-reimbursable plus
            ' reimbursable cost, and project cost is their sum. For example, 4,000 + 500 labor and
            ' 300 + 200 expense give a ProjectCost of 5,000.
            dTotalLaborCost = dLbrBillWOExtra + dExtraLbrCost
            rowProjectArray(0)("calc_TotalLaborCostAmt") = CDec(dTotalLaborCost)

            dTotExpCost = dNonReimbExpCost + dReimbExpCost
            rowProjectArray(0)("calc_TotalExpCostAmt") = CDec(dTotExpCost)

            dblTotalProjectCost = dTotalLaborCost + dTotExpCost

            rowProjectArray(0)("ProjectCost") = CDec(dblTotalProjectCost)

            ' The billable amount is taxed labor billing for regular and extra work plus the
            ' expense charge amounts, and it is also shown as earned value.
            dblTotLbrBillAmt = dCLBC + dCLBCWOExtra

            rowProjectArray(0)("calc_TotalLaborBillAmt") = CDec(dblTotLbrBillAmt)

            dblTotAmtBillable = dblTotLbrBillAmt + dRExpChgAmt

            rowProjectArray(0)("calc_TotalAmtBillable") = CDec(dblTotAmtBillable)
            Me.lblEarnedValue.Text = FormatCurrency(CDec(dblTotAmtBillable), CInt(Session("Decimal_Places")))

            ' A NULL contract amount leaves the percent label unchanged. A zero or negative
            ' contract amount shows 0%, which also avoids dividing by zero.
            If Not IsDBNull(rowProjectArray(0)("ProjectConAmt")) Then
                If rowProjectArray(0)("ProjectConAmt") > 0 Then

                    ' Shows the percent of contract earned: billable 2,500 against a contract of
                    ' 10,000 gives 2,500 × 100 / 10,000 = 25, shown as 25.00% with two decimal
                    ' places.
                    Me.lblEarnedValuePercent.Text = FormatNumber(CDec(dblTotAmtBillable * 100) / rowProjectArray(0)("ProjectConAmt"), CInt(Session("Decimal_Places"))) & "%"

                Else

                    Me.lblEarnedValuePercent.Text = FormatNumber(CDec(0), CInt(Session("Decimal_Places"))) & "%"

                End If
            End If

            '* This add the amounts for regular billing plus the amount of retainer from the client used for A/R *
            '  It also subtracts the net for A/R invoices.
            Me.lblGrossBilled.Text = FormatCurrency(CDec(amtBilledTotal + dRetUsed - dExtraARExp), CInt(Session("Decimal_Places")))

            '------------- Write values to screen -------------

            Me.lblNetLaborCost.Text = FormatCurrency(CDec(dLbrBillWOExtra), CInt(Session("Decimal_Places")))
            ' The cost labels show the cost sums and the bill labels show the taxed bill sums.
            ' FormatCurrency rounds only the displayed text; the calc_ columns hold the unrounded
            ' values.
            Me.lblExtraLaborCost.Text = FormatCurrency(CDec(dExtraLbrCost), CInt(Session("Decimal_Places")))
            Me.lblTotLbrCostAmt.Text = FormatCurrency(CDec(dTotalLaborCost), CInt(Session("Decimal_Places")))
            Me.lblNetLaborBillAmt.Text = FormatCurrency(CDec(dCLBCWOExtra), CInt(Session("Decimal_Places")))
            Me.lblExtraLaborAmt.Text = FormatCurrency(CDec(dCLBC), CInt(Session("Decimal_Places")))
            Me.lblTotLbrBillAmt.Text = FormatCurrency(CDec(dblTotLbrBillAmt), CInt(Session("Decimal_Places")))

            Me.lblNonReimbExpCost.Text = FormatCurrency(CDec(dNonReimbExpCost), CInt(Session("Decimal_Places")))
            Me.lblReimbExpCost.Text = FormatCurrency(CDec(dReimbExpCost), CInt(Session("Decimal_Places")))
            Me.lblTotExpCostAmt.Text = FormatCurrency(CDec(dTotExpCost), CInt(Session("Decimal_Places")))

            Me.lblTotalCost.Text = FormatCurrency(CDec(dblTotalProjectCost), CInt(Session("Decimal_Places")))

            Me.lblTotExpBillAmt.Text = FormatCurrency(CDec(dRExpChgAmt), CInt(Session("Decimal_Places")))
            Me.lblTotAmtBillable.Text = FormatCurrency(CDec(dblTotAmtBillable), CInt(Session("Decimal_Places")))
            Me.lblTotAmtBilled.Text = FormatCurrency(CDec(amtBilledTotal), CInt(Session("Decimal_Places")))

            ' Hour totals use FormatNumber with the same decimal setting as money amounts, so 35.5
            ' hours show as 35.50 when Decimal_Places is 2.
            Me.LblTotalAHours.Text = FormatNumber(CDec(dTotalAdjHours), CInt(Session("Decimal_Places")))
            Me.LblTotalBHours.Text = FormatNumber(CDec(dTotalLaborHours), CInt(Session("Decimal_Places")))

            Me.lblTotAmtPaid.Text = FormatCurrency(CDec(amtPaidTotal), CInt(Session("Decimal_Places")))
            Me.lblRetainerPaid.Text = FormatCurrency(CDec(dRetainerPaid), CInt(Session("Decimal_Places")))
            ' Amount owed is the invoiced amount minus the paid amount on invoiced transactions;
            ' for example, 8,000 billed and 6,500 paid shows 1,500. Retainer figures play no part
            ' in it.
            Me.lblTotalAmtOwed.Text = FormatCurrency(CDec(amtBilledTotal) - CDec(amtPaidTotal), CInt(Session("Decimal_Places")))
            ' Reached only when every step above has completed; an early exit or an error skips
            ' it.
            fp_CopySessionVariables()

        Catch ex As System.Exception
            Throw
        Finally
            ' Setting these locals to Nothing only returns them to their default values. The step
            ' with an effect is closing the reader below.
            sProjectID = Nothing
            strSQL = Nothing
            amtPayTotal = Nothing
            strPayList = Nothing

            dLbrBillWOExtra = Nothing
            dExtraLbrCost = Nothing
            dTotalLaborCost = Nothing
            dCLBCWOExtra = Nothing
            dCLBC = Nothing
            dblTotLbrBillAmt = Nothing

            dNonReimbExpCost = Nothing
            dReimbExpCost = Nothing
            dTotExpCost = Nothing
            dblTotalProjectCost = Nothing

            dRExpChgAmt = Nothing
            dblTotAmtBillable = Nothing
            amtPaidTotal = Nothing
            dRetainerPaid = Nothing
            amtBilledTotal = Nothing

            dTotalLaborHours = Nothing
            dTotalAdjHours = Nothing

            dRetUsed = Nothing
            dNetBillAmt = Nothing
            dServiceAmtBilledtoDate = Nothing
            dExpAmtBilledtoDate = Nothing
            dExtraARExp = Nothing

            ' Releases the last reader opened if it is still held, for example when a query failed
            ' while that reader was open.
            If Not myReader Is Nothing Then
                myReader.Close()
                myReader = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected project's row into f_dtProject, the table that the refresh filters to
    ''' find the row it updates.
    ''' </summary>
    Private Sub fp_PopulateProjectDataTable(Optional ByVal FillTable As Boolean = False)

        If f_dtProject.Rows.Count < 1 Or FillTable = True Then

            ' Only the project named in Session("ProjectID") is selected. The refresh finds its
            ' row only when this ID matches the text in lblID.
            Dim strSelectProject As String = "SELECT Project.* FROM Project" & " WHERE ProjectID=?"
            ' The adapter builds its own connection from Session("gs_ConnectString") rather than
            ' using Session("cnGlobal"), and Fill opens and closes that connection itself.
            dAdapterDest = New OleDb.OleDbDataAdapter(strSelectProject, CStr(Session("gs_ConnectString")))
            ' An empty string is bound in place of a session value that converts to Nothing.
            dAdapterDest.SelectCommand.Parameters.AddWithValue("?", If(CStr(Session("ProjectID")), ""))
            dAdapterDest.Fill(f_dtProject)

        End If

    End Sub

#End Region

End Class
