Imports System.Data.OleDb
Imports WebSuite.mdlGProc

Partial Class Estimate_ConvertEstimateToBudget
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Everything in this block runs only on the first request. The client-side handlers, the
    ''' widths and the Ok button state are not set again on postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then

            fp_MacSettings()

            cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/convert_estimate_to_budget.htm',false)")
            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/convert_estimate_to_budget.htm',false)")

            txtBudgetID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
            txtBudgetID.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")
            cmdCancel.Attributes.Add("onclick", "javascript:window.close()")
            lnkCancel.Attributes.Add("onclick", "javascript:window.close()")

            txtBudgetID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
            txtBudgetDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

            ' Throws if the session has no user ID. Security is checked here, and it can end the
            ' response before the form renders.
            fp_BudgetSecurity(Session("gs_UserID").ToString)

        End If


    End Sub
    Private Sub fp_MacSettings()
        txtBudgetID.Style.Add("width", "240")
        txtBudgetDesc.Style.Add("width", "240")

    End Sub

    Protected Sub cmdNewOk_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNewOk.Click

        fp_saveBudget()

    End Sub
    ''' <summary>
    ''' Fills a ten-slot flag array from the stored security string, then sets the session flags
    ''' that control page access and the Ok buttons. With security off, every slot stays 1, so both
    ''' flags stay True.
    ''' </summary>
    Private Sub fp_BudgetSecurity(ByVal UID As String)
        Dim arrsecurityarr(9) As Byte
        Dim sSecLevel As String
        Dim x, y As Short
        Dim ar As Short

        Session("AllowToUse_Budget") = True
        Session("AllowAddNew_Budget") = True

        For x = 0 To 9
            arrsecurityarr(x) = "1"
        Next

        ' If security is off, this whole block is skipped and both permissions stay granted.
        If Session("gb_SecurityOn") = True Then

            sSecLevel = gf_GetSecuritySettings(5, UID, Session("cnGlobal"), True)

            'Some security settings have leading and trailing |'s
            If Left(sSecLevel, 1) = "|" Then sSecLevel = Mid(sSecLevel, 2, sSecLevel.Length - 2)

            ' Only the characters at even positions are read, so values are taken to sit between
            ' separators. For example, "|1|0|1|" is trimmed to "1|0|1", y becomes 4, and x runs 0,
            ' 2, 4, giving slots 0, 1 and 2 the values 1, 0 and 1.
            y = Len(Trim(sSecLevel)) - 1
            For x = 0 To y Step 2
                ' The slot is reset to 1 before parsing. If the next character will not convert to
                ' a byte, the slot is left granted. Once ar passes 9, both assignments fail and
                ' the errors are swallowed, so extra characters are ignored.
                Try
                    arrsecurityarr(ar) = "1"
                Catch ex As Exception

                End Try
                Try
                    arrsecurityarr(ar) = sSecLevel.Substring(x, 1)
                Catch ex As Exception

                End Try

                ar = ar + 1

            Next

            ' Slot 0 controls access to the page itself.
            If arrsecurityarr(0) = CByte("0") Then Session("AllowToUse_Budget") = False

            If Session("AllowToUse_Budget") = False Then

                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page" & "<br>" & "Please contact your System Administrator." & "<br>" & "Thank You!")
                ' Ends the response, so nothing after this runs and the page never renders.
                Response.End()

            End If

            'BUDGET
            If arrsecurityarr(3) = CByte("0") Then Session("AllowAddNew_Budget") = False

        End If


        'View Mode - disable Ok button
        cmdNewOk.Enabled = CBool(Session("AllowAddNew_Budget"))
        lnkNewOk.Enabled = CBool(Session("AllowAddNew_Budget"))

    End Sub
    ''' <summary>
    ''' Copies the estimate named by the Estimateid query value into a new budget under the typed
    ''' ID. The header goes first, then the ALL group check, then activities and expenses, and
    ''' finally the MISC activity check.
    ''' </summary>
    Private Sub fp_saveBudget()
        Dim lb_HeaderAdded As Boolean = False
        Try
            If txtBudgetID.Text.Trim = "" Then

                Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate_ConvertEstimateToBudget), "Alert Message", "<script language=Javascript> alert('" & Session("Budget_CustomLabel") & " ID is missing'); </script>")
                Exit Sub

            ElseIf ff_checkDupBudgetID() Then

                Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate_ConvertEstimateToBudget), "Alert Message", "<script language=Javascript> alert('" & Session("Budget_CustomLabel") & " ID  already exists'); </script>")
                Exit Sub

            End If

            fp_addBudget()
            ' This is set only after the header insert succeeds. If fp_addBudget itself throws, no
            ' cleanup is attempted.
            lb_HeaderAdded = True
            ' The copied activity and expense rows are stamped with EGID ALL, so this group row is
            ' ensured before they are written.
            fp_checkforGroup_ALL()
            fp_addBudetServices()
            fp_addExpenses()

            fp_addMiscActExp()
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate_ConvertEstimateToBudget), "Alert Message", "<script language=Javascript> alert('Data saved succesfully');window.close() </script>")


        Catch ex As Exception
            If lb_HeaderAdded Then
                ' Deletes whatever part of the new budget was already written, so a failed copy
                ' does not leave the ID taken.
                fp_RemoveBudget(txtBudgetID.Text.Trim)
            End If
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate_ConvertEstimateToBudget), "Alert Message", "<script language=Javascript> alert('Error Saving Data!');window.close() </script>")

        End Try
    End Sub
    ' Removes the rows written for a new budget ID when its copy did not complete
    Private Sub fp_RemoveBudget(ByVal lv_NewId As String)
        ' Child tables are cleared before the Budget header. Each delete has its own Try, so one
        ' failing table does not stop the others.
        For Each lv_Table As String In New String() {"BudgetActivity", "BudgetExpense", "Budget"}
            Try
                Dim cmdDelete As New OleDbCommand("Delete from " & lv_Table & " where BudgetID=?", Session("cnGlobal"))
                cmdDelete.Parameters.AddWithValue("@BudgetID", lv_NewId)
                cmdDelete.ExecuteNonQuery()
                cmdDelete.Dispose()
            Catch ex As Exception
            End Try
        Next
    End Sub
    Private Sub fp_addMiscActExp()
        Try
            'Check to see whether MISC already exists
            Dim cmd As New OleDbCommand("Select count(*)from Activity where ActivityID='GEN:MISC'", Session("cnGlobal"))
            Dim dt As New DataTable
            If cmd.ExecuteScalar > 0 Then
                'dont do anything
            Else
                ' The 1=2 filter returns no rows but still loads the Activity schema. The command
                ' builder can then generate the insert for the single new row.
                Dim da As New OleDbDataAdapter("Select * from Activity where 1=2", CType(Session("cnGlobal"), OleDbConnection))
                Dim cb As New OleDbCommandBuilder(da)
                da.Fill(dt)
                Dim Dr As DataRow
                Dr = dt.NewRow
                Dr("ActivityID") = "GEN:MISC"
                Dr("ActivityCode") = "GEN"
                Dr("ActivitySub") = "MISC"
                Dr("ActivityDescription") = "MISCELLANEOUS"
                dt.Rows.Add(Dr)
                da.Update(dt)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub fp_checkforGroup_ALL()
        Try
            Dim cmdEGroup As New OleDb.OleDbCommand("Select Count(*) from EmployeeGroup where EGID='ALL'", Session("cnGlobal"))

            ' Inserts the ALL group only when no row with that ID exists, so repeated conversions
            ' do not add duplicates.
            If cmdEGroup.ExecuteScalar < 1 Then
                cmdEGroup.CommandText = "Insert into EmployeeGroup (EGID,EGName,IsVendorGroup,IncludesAll) values ('ALL','All Employees',0,-1);"
                cmdEGroup.ExecuteNonQuery()
            End If
            cmdEGroup.Dispose()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub fp_addBudetServices()
        Dim dt As New DataTable

        Try
            ' Loads the estimate's activity rows. New copies are added to this same table, and
            ' Update inserts only the added rows because the loaded ones are unchanged.
            Dim cmdSelect As New OleDb.OleDbCommand("Select * from BudgetActivity where BudgetID=?", Session("cnGlobal"))
            cmdSelect.Parameters.AddWithValue("@BudgetID", Request.QueryString("Estimateid") & "")
            Dim da As New OleDb.OleDbDataAdapter(cmdSelect)
            Dim cb As New OleDb.OleDbCommandBuilder(da)

            da.Fill(dt)

            ' The loop end is evaluated once, before any rows are added, so only the original rows
            ' are copied and the copies are not copied again.
            For x As Integer = 0 To dt.Rows.Count - 1


                Dim Dr As DataRow
                Dr = dt.NewRow

                ' The copy starts as a full clone of the source row. Its key, budget and group are
                ' then replaced, so every other column keeps the estimate's values.
                Dr.ItemArray = dt.Rows(x).ItemArray
                Dr("BAID") = Guid.NewGuid
                Dr("BudgetID") = txtBudgetID.Text.Trim
                Dr("EGID") = "ALL"

                dt.Rows.Add(Dr)

            Next
            da.Update(dt)
            da.Dispose()
            cb.Dispose()
            dt.Dispose()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    Private Sub fp_addExpenses()
        Dim dt As New DataTable

        Try
            ' Works like the activity copy, but for expense rows, each getting a new BEID.
            Dim cmdSelect As New OleDb.OleDbCommand("Select * from BudgetExpense where BudgetID=?", Session("cnGlobal"))
            cmdSelect.Parameters.AddWithValue("@BudgetID", Request.QueryString("Estimateid") & "")
            Dim da As New OleDb.OleDbDataAdapter(cmdSelect)
            Dim cb As New OleDb.OleDbCommandBuilder(da)

            da.Fill(dt)

            For x As Integer = 0 To dt.Rows.Count - 1


                Dim Dr As DataRow
                Dr = dt.NewRow

                Dr.ItemArray = dt.Rows(x).ItemArray
                Dr("BEID") = Guid.NewGuid
                Dr("BudgetID") = txtBudgetID.Text.Trim
                ' LastUpdated is stored as the current server time converted to UTC.
                Dr("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                Dr("EGID") = "ALL"

                dt.Rows.Add(Dr)

            Next
            da.Update(dt)
            da.Dispose()
            cb.Dispose()
            dt.Dispose()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Builds the new Budget header from the estimate's header row. If no estimate row matches,
    ''' dt.Rows(0) throws, and fp_saveBudget reports an error with no cleanup.
    ''' </summary>
    Private Sub fp_addBudget()
        Dim dt As New DataTable
        Try
            Dim cmdSelect As New OleDb.OleDbCommand("Select * from Budget where BudgetID=?", Session("cnGlobal"))
            cmdSelect.Parameters.AddWithValue("@BudgetID", Request.QueryString("Estimateid") & "")
            Dim da As New OleDb.OleDbDataAdapter(cmdSelect)
            Dim cb As New OleDb.OleDbCommandBuilder(da)

            da.Fill(dt)

            Dim Dr As DataRow
            Dr = dt.NewRow
            ' Columns not assigned here are left unset on the new row rather than copied from the
            ' estimate.
            Dr("BudgetID") = txtBudgetID.Text.Trim
            Dr("BudgetGroupDesc") = txtBudgetDesc.Text.Trim
            Dr("BudgetMiscAmt") = dt.Rows(0).Item("BudgetMiscAmt")
            Dr("Status") = "Active"
            Dr("IsLocked") = 0
            Dr("IsEstimate") = 0

            Dr("EmployeeID") = dt.Rows(0).Item("EmployeeID")
            ' Status ends up as the estimate's value, because this assignment follows the "Active"
            ' one.
            Dr("Status") = dt.Rows(0).Item("Status")


            dt.Rows.Add(Dr)
            da.Update(dt)
            da.Dispose()
            dt.Dispose()
            cb.Dispose()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Function ff_checkDupBudgetID() As Boolean
        Dim cmd As New OleDbCommand("Select count(*) from Budget where BudgetID=?", Session("cnGlobal"))
        cmd.Parameters.AddWithValue("@BudgetID", txtBudgetID.Text.Trim)
        Try
            ' Any existing Budget row with the trimmed ID counts as a duplicate. Because estimates
            ' are also looked up in the Budget table by the same column, an estimate's own ID is
            ' rejected too.
            If cmd.ExecuteScalar > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The link and the image button share one save path, so both behave identically.
    ''' </summary>
    Protected Sub lnkNewOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNewOk.Click
        fp_saveBudget()
    End Sub
End Class
