Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class BReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Adds every active project flagged AlwaysInBR = -1 to f_dtBR as a new bill row. Each row gets
    ''' zeroed amounts, project details, billed and paid totals to date, retainer paid and
    ''' available, and a due amount with main service and expense tax added and capped. Projects
    ''' already among the first fiGridRowCount grid rows are skipped.
    ''' </summary>
    Private Sub fp_AddAlwaysBRProjects(ByVal strFilter As String)
        Dim cmdTemp As New OleDbCommand
        Dim daTemp As OleDbDataAdapter = Nothing
        Dim dsTemp As New DataSet
        Dim bMem As Boolean = False

        Try
            Dim sProj As String = String.Empty

            Dim iSelectionFlag As Integer = 0
            Dim strSQL As String = String.Empty
            With cmdTemp
                ' The session connection is shared by the adapter and this command. ExecuteReader
                ' below needs it to be open already.
                .Connection = Session("cnGlobal")
                .CommandType = CommandType.Text
                .CommandTimeout = 90
            End With

            strSQL = "SELECT Project.* FROM Project "
            ' The join and its parameter are added under the same test. OLE DB binds ? by
            ' position, so the two must stay in step.
            If Session("giBR_SkipEmployeeControl") = False Then
                strSQL += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE " & _
                            " ControlType = 1 AND EmployeeControl.EmployeeID = ?) EC "
                strSQL += "ON Project.ProjectID = EC.ControlID "
            End If ' Only want to show the projects this employee is allowed to see...
            strSQL += " WHERE (AlwaysInBR =-1) AND (ProjectStatus = 'Active') AND "
            ' strFilter follows a trailing AND, so it must be a complete, non-empty condition.
            strSQL += strFilter
            daTemp = New OleDbDataAdapter(strSQL, CType(Session("cnGlobal"), OleDbConnection))
            If Session("giBR_SkipEmployeeControl") = False Then
                ' Appending "" turns a missing user ID into an empty string, which matches no
                ' employee, so no projects are returned.
                daTemp.SelectCommand.Parameters.AddWithValue("@EmployeeID", CStr(Session("gs_UserID") & ""))
            End If
            daTemp.Fill(dsTemp, "Temp")

            ' Numbering continues after the rows already in f_dtBR. With 5 existing rows, the
            ' first project added here gets Row 6.
            Dim fCounter As Int16 = CShort(f_dtBR.Rows.Count)

            For iLoop As Int32 = 0 To dsTemp.Tables("Temp").Rows.Count - 1
                Dim drNewPB As DataRow = f_dtBR.NewRow()
                Dim drTemp As DataRow = dsTemp.Tables("Temp").Rows(iLoop)
                sProj = CStr(drTemp("ProjectID") & "")
                ' Only the first fiGridRowCount rows are compared, trimmed and ignoring case. A
                ' match jumps to Don without adding the row.
                For k As Int32 = 0 To fiGridRowCount - 1
                    If UCase(Trim(sProj)) = UCase(Trim(CStr(f_dtBR.Rows(k)("ProjectID")))) Then
                        GoTo Don
                    End If ' Project is already in BReview
                Next k

                ' Every amount starts as a number, because later steps run CDec on these columns.
                drNewPB("AmtBilled") = 0
                drNewPB("AmtPaid") = 0
                drNewPB("AmtOwed") = 0
                drNewPB("Discount") = 0
                drNewPB("Retainer") = 0
                drNewPB("BillSched") = 0
                drNewPB("RetPaid") = 0
                drNewPB("RetApply") = 0
                drNewPB("RetAvail") = 0
                drNewPB("ServiceAmt") = 0
                drNewPB("ExpAmt") = 0
                drNewPB("ServiceTaxAmt") = 0
                drNewPB("ExpTaxAmt") = 0
                drNewPB("ProjJointFlag") = False
                drNewPB("ServiceAmtBilledtoDate") = 0
                drNewPB("Bill") = 0
                drNewPB("BillSched") = False
                drNewPB("VenServiceAmt") = 0 ' For Summary Invoices
                drNewPB("VenServiceTaxAmt") = 0 ' For Summary Invoices
                drNewPB("VenExpAmt") = 0 ' For Summary Invoices
                drNewPB("VenExpTaxAmt") = 0 ' For Summary Invoices

                ' A null due date leaves DueDate unset on the new row.
                If Not IsDBNull(drTemp("DueDate")) Then
                    drNewPB("DueDate") = Format(drTemp("DueDate"), "Short Date")
                End If

                drNewPB("InvDate") = FormatDateTime(Now, DateFormat.ShortDate)

                ' A null SelectionFlag counts as 0.
                If Not IsDBNull(drTemp("SelectionFlag")) Then iSelectionFlag = CInt(drTemp("SelectionFlag")) Else iSelectionFlag = 0
                drNewPB("ProjectID") = sProj
                drNewPB("ProjJointFlag") = drTemp("Joint_Invoice")  'NEW FROM BILLED EXPENSES CHANGES
                drNewPB("Description") = CStr(drTemp("ProjectName") & "")
                drNewPB("ContractType") = CStr(drTemp("ProjectConType") & "")
                drNewPB("PO#") = CStr(drTemp("ProjectPONum") & "")
                If Not IsDBNull(drTemp("TermID")) Then
                    drNewPB("TermID") = drTemp("TermID").ToString()
                End If
                If Not IsDBNull(drTemp("CurrencyID")) Then
                    drNewPB("CurrencyID") = drTemp("CurrencyID").ToString()
                End If

                drNewPB("PercentComplete") = CStr(drTemp("PercentComplete") & "")
                ' A project with no percent complete shows 0 instead of an empty string.
                If drNewPB("PercentComplete") = "" Then drNewPB("PercentComplete") = 0
                If Not IsDBNull(drTemp("ProjectConAmt")) Then
                    drNewPB("ContractAmount") = CStr(CDbl(drTemp("ProjectConAmt") & ""))
                End If
                If CStr(drTemp("MainServiceTax") & "".Trim()) <> "" Then
                    drNewPB("MainServiceTax") = drTemp("MainServiceTax")
                Else
                    drNewPB("MainServiceTax") = 0
                End If
                If CStr(drTemp("MainExpenseTax") & "".Trim()) <> "" Then
                    drNewPB("MainExpenseTax") = drTemp("MainExpenseTax")
                Else
                    drNewPB("MainExpenseTax") = 0
                End If
                drNewPB("AmtBillable") = 0
                drNewPB("Hrs") = 0 ' For Summary Invoices
                drNewPB("Exp") = 0 ' For Summary Invoices
                drNewPB("ClientID") = CStr(drTemp("ClientID") & "")
                drNewPB("CliConID") = CStr(drTemp("CliConID") & "")
                drNewPB("ProjMgr") = CStr(drTemp("EmployeeID") & "")
                drNewPB("Row") = fCounter + 1
                fCounter = fCounter + 1

                ' Sums all invoiced transactions (invoice number not '0') for this project. GROUP
                ' BY with HAVING on one ID gives at most one row.
                strSQL = "SELECT TransactionTable.ProjectID, Sum(TransactionTable.TransactionInvBillAmt)"
                strSQL += " AS SumOfTransactionInvBillAmt, Sum("
                strSQL += "TransactionPayAmtApplied) AS AmtPaid,SUM(TransactionTable.ServiceAmt) AS ServiceAmtBilledtoDate,SUM(TransactionTable.ExpAmt) AS ExpAmtBilledtoDate,"
                strSQL += " SUM(TransactionTable.ServiceTaxAmt) AS ServiceTaxAmtBilledtoDate, "
                strSQL += " SUM(TransactionTable.MainServiceTaxAmt) AS MSTBilledToDate, "
                strSQL += " SUM(TransactionTable.MainExpenseTaxAmt) AS METBilledToDate, "
                strSQL += " SUM(TransactionTable.ExpTaxAmt) AS ExpTaxAmtBilledToDate, " ' Expense taxes billed to date
                strSQL += " Sum(TransactionTable.InvRetainerAmtApplied) AS SumOfInvRetainerAmtApplied"
                strSQL += " From TransactionTable "
                strSQL += " WHERE TransactionTable.TransactionInvNum <> '0' GROUP BY TransactionTable.ProjectID"
                strSQL += " HAVING (((TransactionTable.ProjectID)= ?));"

                cmdTemp.CommandText = strSQL
                ' The same command runs several queries per project. Its parameters are cleared so
                ' only this project's ID binds to the single ?.
                cmdTemp.Parameters.Clear()
                cmdTemp.Parameters.AddWithValue("@ProjectID", sProj)
                Dim drTransT As OleDbDataReader = cmdTemp.ExecuteReader()

                ' With no matching row these stay 0, so owed also stays 0.
                drNewPB("AmtBilled") = 0
                drNewPB("AmtPaid") = 0
                drNewPB("ServiceAmtBilledtoDate") = 0
                drNewPB("ExpAmtBilledtoDate") = 0

                While drTransT.Read
                    If Not IsDBNull(drTransT("sumoftransactionInvBillAmt")) Then _
                       drNewPB("AmtBilled") = CStr(drTransT("sumoftransactionInvBillAmt")) & ""
                    If Not IsDBNull(drTransT("AmtPaid")) Then _
                       drNewPB("AmtPaid") = CStr(drTransT("AmtPaid") & "")
                    If Not IsDBNull(drTransT("ServiceAmtBilledtoDate")) Then _
                        drNewPB("ServiceAmtBilledtoDate") = CDec(drTransT("ServiceAmtBilledtoDate")) & ""
                    If Not IsDBNull(drTransT("ExpAmtBilledtoDate")) Then _
                        drNewPB("ExpAmtBilledtoDate") = CDec(drTransT("ExpAmtBilledtoDate")) & ""
                    ' The four tax totals are set only when a row is read. A project with no
                    ' invoiced transactions leaves them unset in this method.
                    drNewPB("ServiceTaxAmtBilledtoDate") = 0
                    drNewPB("ExpTaxAmtBilledToDate") = 0
                    drNewPB("MSTBilledToDate") = 0
                    drNewPB("METBilledToDate") = 0
                    If Not IsDBNull(drTransT("ServiceTaxAmtBilledtoDate")) Then
                        drNewPB("ServiceTaxAmtBilledtoDate") = CDec(drTransT("ServiceTaxAmtBilledtoDate")) & ""
                    End If
                    If Not IsDBNull(drTransT("ExpTaxAmtBilledToDate")) Then
                        drNewPB("ExpTaxAmtBilledToDate") = CDec(drTransT("ExpTaxAmtBilledToDate")) & ""
                    End If
                    If Not IsDBNull(drTransT("MSTBilledToDate")) Then
                        drNewPB("MSTBilledToDate") = CDec(drTransT("MSTBilledToDate")) & ""
                    End If
                    If Not IsDBNull(drTransT("METBilledToDate")) Then
                        drNewPB("METBilledToDate") = CDec(drTransT("METBilledToDate")) & ""
                    End If

                    If Not IsDBNull(drTransT("sumofInvRetainerAmtApplied")) Then _
                          drNewPB("RetApply") = CStr(drTransT("sumofInvRetainerAmtApplied") & "")
                    ' Owed is billed minus paid, so 1200 billed with 800 paid gives 400.
                    drNewPB("AmtOwed") = CStr(CDec(drNewPB("AmtBilled")) - CDec(drNewPB("AmtPaid")))
                End While
                drTransT.Close()

                ' Transactions with invoice number '0' are retainer payments, which the billed
                ' query above leaves out.
                strSQL = "SELECT  Sum(TransactionPayAmtApplied) AS RetPaid "
                strSQL += " From TransactionTable "
                strSQL += " WHERE TransactionTable.TransactionInvNum = '0' GROUP BY TransactionTable.ProjectID"
                strSQL += " HAVING (((TransactionTable.ProjectID)= ?));"

                ' The @ProjectID bound for the previous query is still on the command and fills
                ' this query's ?.
                cmdTemp.CommandText = strSQL
                drTransT = cmdTemp.ExecuteReader()

                drNewPB("RetPaid") = 0

                If drTransT.Read Then
                    drNewPB("RetPaid") = CStr(drTransT("RetPaid") & "")
                End If
                drTransT.Close()

                ' Available retainer is paid minus applied, so 500 paid with 200 applied leaves
                ' 300.
                drNewPB("RetAvail") = CStr(CDec(drNewPB("RetPaid")) - CDec(drNewPB("RetApply")))

                strSQL = "SELECT Max(TransactionTable.InvoiceDate) AS TDate, TransactionTable.ProjectID"
                strSQL += " From TransactionTable Where (((TransactionTable.TransactionInvBillAmt) > 0))"
                strSQL += " GROUP BY TransactionTable.ProjectID HAVING (((TransactionTable.ProjectID)='" & sProj & "'));"

CheckSelected:
                bMem = False
                drNewPB("ServiceAmt") = drNewPB("AmtNextDue")
                ' get tax values here
                Dim decTemp1 As Decimal = (CDec(drNewPB("ServiceAmt")) + CDec(drNewPB("ServiceTaxAmt")))
                ' ExpAmt and ExpTaxAmt were set to 0 above, so the expense base is 0 and the
                ' expense tax comes out 0 here.
                Dim decTemp2 As Decimal = (CDec(drNewPB("ExpAmt")) + CDec(drNewPB("ExpTaxAmt")))
                Dim sMST, sMET As String
                ' MainServiceTax is a percentage of the service amount plus its tax, so 1000 at
                ' 8.25 gives 82.50.
                sMST = CDec(CDbl(drNewPB("MainServiceTax")) / 100 * decTemp1) ' Add taxes for main service/expense
                sMET = CDec(CDbl(drNewPB("MainExpenseTax")) / 100 * decTemp2)
                ' Tax below a cent either way is set to 0.
                If Math.Abs(CDbl(sMST)) < 0.01 Then
                    sMST = "0"
                End If
                If Math.Abs(CDbl(sMET)) < 0.01 Then
                    sMET = "0"
                End If

                ' Both main taxes are added to the amount due before rounding.
                drNewPB("AmtNextDue") = CStr(CDec(drNewPB("AmtNextDue")) + CDec(sMST) + CDec(sMET))

                ' Session("No_Decimals") gives the number of decimal places used for every rounded
                ' amount below.
                drNewPB("AmtNextDue") = Math.Round(CDbl(drNewPB("AmtNextDue")), Session("No_Decimals"))
                drNewPB("ExpAmt") = Math.Round(CDbl(drNewPB("ExpAmt")), Session("No_Decimals"))
                drNewPB("ServiceAmt") = Math.Round(CDbl(drNewPB("ServiceAmt")), Session("No_Decimals"))
                ' FormatCurrency rounds the tax to No_Decimals places, and CDbl turns the
                ' formatted text back into a number.
                drNewPB("MainServiceTaxAmt") = CDbl(FormatCurrency(sMST, Session("No_Decimals")))
                drNewPB("MainExpenseTaxAmt") = CDbl(FormatCurrency(sMET, Session("No_Decimals")))

                ' The ceiling checks below compare the tax amounts as they stand after this call.
                Call fp_GetOtherValues(drNewPB, sProj)

                'Check for per line cap
                If Me.txtMSTCeil.Text <> "" AndAlso CDec(Me.txtMSTCeil.Text) > 0 AndAlso _
                    Convert.ToDecimal(drNewPB("MainServiceTaxAmt")) > CDec(Me.txtMSTCeil.Text) Then
                    ' Tax over the ceiling also comes off the total. Tax of 82.50 with a ceiling
                    ' of 50 turns 1082.50 due into 1050. A ceiling that is blank, zero or negative
                    ' is skipped by the test above.
                    drNewPB("AmtNextDue") = ((Convert.ToDecimal(drNewPB("AmtNextDue")) - Convert.ToDecimal(drNewPB("MainServiceTaxAmt"))) + CDec(Me.txtMSTCeil.Text)).ToString()
                    drNewPB("MainServiceTaxAmt") = Me.txtMSTCeil.Text
                End If

                ' A non-numeric ceiling makes CDec throw, which ends the loop through the Catch
                ' below.
                If Me.txtMETCeil.Text <> "" AndAlso CDec(Me.txtMETCeil.Text) > 0 AndAlso _
                Convert.ToDecimal(drNewPB("MainExpenseTaxAmt")) > CDec(Me.txtMETCeil.Text) Then
                    drNewPB("AmtNextDue") = ((Convert.ToDecimal(drNewPB("AmtNextDue")) - Convert.ToDecimal(drNewPB("MainExpenseTaxAmt"))) + CDec(Me.txtMETCeil.Text)).ToString()
                    drNewPB("MainExpenseTaxAmt") = Me.txtMETCeil.Text
                End If
                ' The row is added only after all its values are set. A project that jumped to Don
                ' never gets here.
                f_dtBR.Rows.Add(drNewPB)
Don:
                If iSelectionFlag = -1 And bMem = True Then
                    bMem = False
                    GoTo CheckSelected
                End If
            Next iLoop

        Catch ex As Exception
            ' Rows added before a failure stay in f_dtBR.
            fp_ExceptionHandler(ex)

        Finally
            ' The adapter, data set and command are disposed whether or not the loop finished.
            dsTemp.Dispose()
            daTemp.Dispose()
            cmdTemp.Dispose()

        End Try
    End Sub


    ''' <summary>
    ''' Returns the project's memo only when UseProjectMemoOnInv is -1 for that project. Otherwise
    ''' no row matches.
    ''' </summary>
    Private Function GetProjectMemo(ByVal pProjectID As String) As String
        Dim cnTemp As New OleDb.OleDbConnection

        cnTemp = Session("cnGlobal")

        ' Single quotes in the ID are doubled, so AB'1 becomes AB''1 and stays inside the SQL
        ' literal.
        Dim sSQL As String = "SELECT ProjectMemo FROM Project WHERE Project.ProjectID='" & Replace(pProjectID, "'", "''") & "' AND Project.UseProjectMemoOnInv=-1"

        Dim table As DataTable = gf_GetDataTable(cnTemp, sSQL, 0, 10, 5000, False)

        Dim sProjectMemo As String
        If table IsNot Nothing Then
            ' The memo is the first column of the first returned row.
            sProjectMemo = CStr(table.Rows(0)(0))
        Else
            ' When gf_GetDataTable returns Nothing, an empty memo is returned.
            sProjectMemo = ""
        End If

        Return sProjectMemo
    End Function

End Class
