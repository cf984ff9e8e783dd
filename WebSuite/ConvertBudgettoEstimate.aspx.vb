' Turns an existing budget into a new estimate: it copies the budget header row and all of its
' activity and expense rows under a user-entered estimate ID. Page_Load reads the source budget ID
' from the query string, wires client-side script and applies permission checks. Both OK controls
' call fp_SaveEstimate, which validates the ID (including a duplicate check), writes the header,
' then copies the child rows through fp_Add_Budget_Services_Expenses. If that copy fails,
' fp_RemoveEstimate deletes whatever was written. Every database call uses the shared
' OleDbConnection held in Session("cnGlobal").
Imports System
Imports System.Data.OleDb
Public Partial Class ConvertBudgettoEstimate
    Inherits System.Web.UI.Page
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Shared with ff_DuplicatebudgetID, which creates and disposes it; fp_SaveEstimate's Finally
    ''' only disposes it if it is still set.
    ''' </summary>
    Dim cmd As OleDbCommand
    Dim sSql As String
    Dim dt As DataTable
    Dim BudgetName As String
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This call is required by the ASP.NET Web Form Designer.
        '
        InitializeComponent()
    End Sub

#Region " Page Events "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Read on every request, postbacks included, because page fields do not survive between
        ' requests and the save runs on a postback.
        BudgetName = Request.QueryString("Budgetid")
        If Not (Page.IsPostBack) Then
            fp_MacSettings()
            cmdEstimateHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/convert_budget_to_estimate.htm',false)")
            lnkEstimateHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/convert_budget_to_estimate.htm',false)")

            txtEstimateID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
            txtEstimateID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
            txtEstimateDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

            cmdEstimateCancel.Attributes.Add("onclick", "javascript:window.close()")
            lnkEstimateCancel.Attributes.Add("onclick", "javascript:window.close()")

            txtMarkupSer.Attributes.Add("onkeyup", "javascript:validate('txtMarkupSer')")
            txtMarkupExp.Attributes.Add("onkeyup", "javascript:validate('txtMarkupExp')")
            ' Runs only on the first load; the enabled state it sets on the OK controls then
            ' persists through view state.
            fp_EstimateSecurity(Session.Item("gs_UserID").ToString)
        End If
    End Sub
#End Region
#Region " Security Procedures "

    Private Sub fp_MacSettings()
        txtEstimateID.Style.Add("width", "240")
        txtEstimateDesc.Style.Add("width", "240")
        txtMarkupSer.Style.Add("width", "150")
        txtMarkupExp.Style.Add("width", "150")
    End Sub
    Private Sub cmdEstimateOk_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdEstimateOk.Click
        fp_SaveEstimate()
    End Sub

    Private Sub lnkEstimateOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkEstimateOk.Click
        fp_SaveEstimate()
    End Sub
    ''' <summary>
    ''' Works out the estimate permissions and stores them in Session, which fp_SaveEstimate checks
    ''' again before saving. Without security turned on, both flags stay True.
    ''' </summary>
    Public Sub fp_EstimateSecurity(ByVal UID As String)
        ' declare locals
        Dim lv_Security As String
        ' Ten permission flags, indices 0 to 9; a string "1" assigned to a Byte converts to 1.
        Dim laa_CurrentAllow() As Byte = New Byte(9) {}
        Dim li_counter As Short
        Dim li_seqno As Short
        ' set Session("Allow?.... _ flags True

        Session.Item("AllowToUse_Estimate") = True
        Session.Item("AllowAddNew_Estimate") = True

        For li_counter = 0 To 9

            laa_CurrentAllow(li_counter) = "1"

        Next

        If Session.Item("gb_SecurityOn") = True Then

            lv_Security = mdlGProc.gf_GetSecuritySettings(33, UID, Session.Item("cnGlobal"), True)

            ' Fills each empty field between pipes with 1. Replace does not catch overlapping
            ' matches, so one pass turns "|||" into "|1||"; the repeated passes turn it into
            ' "|1|1|".
            lv_Security = lv_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

            If Left$(lv_Security, 1) = "|" Then

                ' Drops the leading and the trailing character, so "|1|0|1|" becomes "1|0|1".
                lv_Security = Mid$(lv_Security, 2, lv_Security.Length - 2)

            End If
            ' first time through, li_seqno will be zero
            For li_counter = 0 To Len(Trim$(lv_Security)) - 1 Step 2

                ' Each flag defaults to 1 first. If the next character cannot convert to a Byte,
                ' the flag stays 1; positions past index 9 are ignored by the empty Catch blocks.
                Try
                    laa_CurrentAllow(li_seqno) = "1"
                Catch
                End Try

                Try
                    laa_CurrentAllow(li_seqno) = lv_Security.Substring(li_counter, 1)
                Catch
                End Try
                li_seqno = li_seqno + 1
            Next
            ' NOTE that if security is turned on, each
            ' permission will be set by the above
            If laa_CurrentAllow(0) = 0 Then

                Session.Item("AllowToUse_Estimate") = False

            End If
            
            ' Flag 0 is permission to use the page. Response.End stops the rest of the page, so
            ' the form is never shown.
            If Session.Item("AllowToUse_Estimate") = False Then
                
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            ' Flag 3 is permission to add; without it the OK controls are disabled.
            If laa_CurrentAllow(3) = 0 Then
                Session.Item("AllowAddNew_Estimate") = False
            End If

            cmdEstimateOk.Enabled = Session.Item("AllowAddNew_Estimate")
            lnkEstimateOk.Enabled = Session.Item("AllowAddNew_Estimate")

        End If
    End Sub
#End Region
#Region "Estimate"
    ''' <summary>
    ''' Validates the input, copies the budget header, then copies its services and expenses.
    ''' lb_HeaderAdded records whether anything needs to be removed if a later step throws.
    ''' </summary>
    Private Sub fp_SaveEstimate()
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim cb As OleDbCommandBuilder
        Dim dtCurrentdate As Date = System.DateTime.Now
        Dim lb_HeaderAdded As Boolean = False
        ' Checked again on the server because a disabled control alone does not stop a postback.
        If Not CBool(Session.Item("AllowAddNew_Estimate")) Then
            Exit Sub
        End If
        If BudgetName = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ConvertBudgettoEstimate), "Alert Message", "<script language=Javascript> alert('There is no " & Session.Item("Budget_CustomLabel") & " to convert')</script>")
            Exit Sub
        ElseIf txtEstimateID.Text = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ConvertBudgettoEstimate), "Alert Message", "<script language=Javascript> alert('you must enter an " & Session.Item("Estimate_CustomLabel") & " ID')</script>")
            Exit Sub
        ElseIf InStr(txtEstimateID.Text, "'") > 0 Or InStr(txtEstimateID.Text, ".") > 0 Or txtEstimateID.Text.Trim = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ConvertBudgettoEstimate), "Alert Message", "<script language=Javascript> alert('Status: Please enter a valid " & Session.Item("Estimate_CustomLabel") & "ID.') </script>")
            Exit Sub
        ElseIf ff_DuplicatebudgetID(txtEstimateID.Text) = True Then
            Exit Sub
        End If
        Try

            sSql = "SELECT Budget.* FROM Budget WHERE BudgetID=?;"
            da = New OleDbDataAdapter(sSql, CType(Session.Item("cnGlobal"), OleDbConnection))
            da.SelectCommand.Parameters.AddWithValue("BudgetID", BudgetName)
            dt = New DataTable
            cb = New OleDbCommandBuilder(da)
            ' The command builder generates the INSERT from this SELECT. If the budget ID matches
            ' no row, dt.Rows(0) throws, and the Catch shows the error alert before anything is
            ' written.
            da.Fill(dt)
            dr = dt.NewRow
            ' The new row starts as a full copy of the source row; the lines below then override
            ' the key, the description and the estimate and lock flags.
            dr.ItemArray = dt.Rows(0).ItemArray
            dr("BudgetID") = txtEstimateID.Text
            dr("BudgetGroupDesc") = txtEstimateDesc.Text
            ' -1 is how a True value is stored in these flag columns; IsLocked 0 leaves the copy
            ' editable.
            dr("IsEstimate") = -1
            dr("IsLocked") = 0
            dr("Status") = dt.Rows(0).Item("Status")
            dr("EmployeeID") = dt.Rows(0).Item("EmployeeID")
            dt.Rows.Add(dr)
            ' Only the added row is in the Added state, so Update issues a single INSERT.
            da.Update(dt)
            lb_HeaderAdded = True
            
            sSql = "Select * from BudgetActivity where BudgetID =?"
            ' Services are copied before expenses; either call can throw, which sends control to
            ' the cleanup in Catch.
            fp_Add_Budget_Services_Expenses(sSql, "AddService")
            sSql = "Select * from BudgetExpense where BudgetID =?"
            fp_Add_Budget_Services_Expenses(sSql, "AddExpense")
            Page.ClientScript.RegisterClientScriptBlock(GetType(ConvertBudgettoEstimate), "Alert Message", "<script language =javascript>alert('Record Added Successfully');window.close()</script>")
        Catch ex As Exception
            If lb_HeaderAdded Then
                ' Runs only once the header insert has succeeded, so an estimate ID that already
                ' existed before this save is never deleted.
                fp_RemoveEstimate(txtEstimateID.Text)
            End If
            Page.ClientScript.RegisterClientScriptBlock(GetType(ConvertBudgettoEstimate), "Alert Message", "<script language =javascript>alert('Error! While Saving Record')</script>")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
            ' Cleared in both success and failure, so a retry needs the ID typed again.
            txtEstimateID.Text = ""
            txtEstimateDesc.Text = ""
        End Try
    End Sub

    ' Removes the rows written for a new estimate ID when its copy did not complete
    Private Sub fp_RemoveEstimate(ByVal lv_NewId As String)
        Dim lv_Table As String
        ' Deletes the child tables before Budget. Each delete has its own Try, so one failure does
        ' not stop the others.
        For Each lv_Table In New String() {"BudgetActivity", "BudgetExpense", "Budget"}
            Try
                Using lcmd As New OleDbCommand("Delete from " & lv_Table & " where BudgetID =?", CType(Session.Item("cnGlobal"), OleDbConnection))
                    lcmd.Parameters.AddWithValue("BudgetID", lv_NewId)
                    lcmd.ExecuteNonQuery()
                End Using
            Catch
            End Try
        Next
    End Sub

    ' Copies Budget Activities and Expense to Estimate Tables
    Private Sub fp_Add_Budget_Services_Expenses(ByVal sSql As String, ByVal Ser_Exp As String)
        'Variable Declaration
        Dim adp As OleDbDataAdapter
        Dim dt As DataTable
        Dim num As OleDbCommandBuilder
        Dim i As Integer
        Dim count As Integer

        
        adp = New OleDbDataAdapter(sSql, CType(Session.Item("cnGlobal"), OleDbConnection))
        adp.SelectCommand.Parameters.AddWithValue("BudgetID", BudgetName)
        dt = New DataTable
        num = New OleDbCommandBuilder(adp)
        adp.Fill(dt)
        ' The count is fixed before rows are added, so the copies made in this loop are never
        ' copied again.
        count = dt.Rows.Count
        If count > 0 Then
            For i = 0 To count - 1
                Dim dr As DataRow
                dr = dt.NewRow
                dr.ItemArray = dt.Rows(i).ItemArray
                ' Assumes the first column is a GUID key; each copy gets a new one so it does not
                ' clash with its source row.
                dr.Item(0) = Guid.NewGuid
                dr("BudgetID") = txtEstimateID.Text
                ' The copied rows carry no employee or EGID assignment.
                dr("EmployeeID") = ""
                dr("EGID") = ""
                If Ser_Exp = "AddService" Then
                    ' Appending "" turns DBNull into an empty string, so a null ID and an empty ID
                    ' both become GEN:MISC.
                    If dr("ActivityID") & "" = "" Then
                        dr("ActivityID") = "GEN:MISC"
                        fp_addMiscAct()
                    End If
                    
                    Dim BAHours As String = dr("BAHours") & ""
                    If BAHours = "" Then
                        BAHours = 0
                    End If
                    If Not (txtMarkupSer.Text.Trim = "") Then
                        ' Service markup is a percentage of the hours: 10 hours with 15 entered
                        ' gives 10 + 10 × 0.15 = 11.5. Val reads only a leading number, so text
                        ' that is not a number counts as 0.
                        BAHours = CDbl(BAHours) + CDbl(BAHours) * (Val(txtMarkupSer.Text.Trim) / 100)
                    End If
                    dr("BAHours") = BAHours
                
                    
                End If
                If Ser_Exp = "AddExpense" Then
                        If dr("ExpID") & "" = "" Then
                            dr("ExpID") = "GEN:MISC"
                            fp_addMiscExp()
                        End If
                        Dim BEMarkup As String = dr("BEMarkup") & ""
                        If BEMarkup = "" Then
                            BEMarkup = 0
                        End If
                        If Not (txtMarkupExp.Text.Trim = "") Then
                            ' Expense markup is added directly, not as a percentage: an existing 5
                            ' plus 10 entered gives 15.
                            BEMarkup = CDbl(BEMarkup) + Val(txtMarkupExp.Text.Trim)
                        End If
                        dr("BEMarkup") = BEMarkup
                    End If
                dt.Rows.Add(dr)
            Next
            ' Inserts only the new rows; the source rows loaded by Fill are unchanged, so they are
            ' not written back.
            adp.Update(dt)
        End If
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Makes sure the GEN:MISC expense exists before a copied row refers to it. After the first
    ''' insert the count is above zero, so later calls return early. Errors are swallowed, so a
    ''' failed insert does not stop the copy.
    ''' </summary>
    Private Sub fp_addMiscExp()

        Dim cmd As OleDbCommand
        Dim cmb As OleDbCommandBuilder
        Dim adp As OleDbDataAdapter
        Dim dr As DataRow
        Dim lvCount As Long
        Dim dt As DataTable
        dt = New DataTable
        cmd = New OleDbCommand("Select count(*)from Expense where ExpID='GEN:MISC'", Session.Item("cnGlobal"))
        Try
            lvCount = cmd.ExecuteScalar
            'Check for gen:misc record in expense table
            If lvCount > 0 Then
                Exit Sub
            Else
                'if not insert it in the expense table
                adp = New OleDbDataAdapter("Select * from Expense where 1=2", CType(Session.Item("cnGlobal"), OleDbConnection))
                cmb = New OleDbCommandBuilder(adp)
                adp.Fill(dt)
                dr = dt.NewRow
                dr("ExpID") = "GEN:MISC"
                dr("ExpCode") = "GEN"
                dr("ExpSub") = "MISC"
                dr("ExpBillable") = -1
                dr("ExpDescription") = "MISCELLANEOUS"
                dr("Tax1_Rate") = 0
                dr("Tax2_Rate") = 0
                dr("Tax3_Rate") = 0
                dr("ExpCost") = 0
                dr("Reimbursable") = 0
                dr("ExpMarkup") = 0
                dr("IsInActive") = 0
                dt.Rows.Add(dr)
                adp.Update(dt)
                Exit Sub
            End If
        Catch E As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as fp_addMiscExp, but for the GEN:MISC activity that service rows with no ActivityID
    ''' are pointed to.
    ''' </summary>
    Private Sub fp_addMiscAct()

        Dim cmd As OleDbCommand
        Dim cmb As OleDbCommandBuilder
        Dim adp As OleDbDataAdapter
        Dim dr As DataRow
        Dim lvCount As Long
        Dim dt As DataTable
        dt = New DataTable
        cmd = New OleDbCommand("Select count(*)from Activity where ActivityID='GEN:MISC'", Session.Item("cnGlobal"))
        Try
            lvCount = cmd.ExecuteScalar
            'Check for gen:misc record in activity table
            If lvCount > 0 Then
                Exit Sub
            Else
                'if not insert it in the Activity table

                adp = New OleDbDataAdapter("Select * from Activity where 1=2", CType(Session.Item("cnGlobal"), OleDbConnection))
                cmb = New OleDbCommandBuilder(adp)
                adp.Fill(dt)
                dr = dt.NewRow
                dr("ActivityID") = "GEN:MISC"
                dr("ActivityCode") = "GEN"
                dr("ActivitySub") = "MISC"
                dr("ActivityBillable") = -1
                dr("ActivityDescription") = "MISCELLANEOUS"
                dr("Tax1_Rate") = 0
                dr("Tax2_Rate") = 0
                dr("Tax3_Rate") = 0
                dr("AC_CostRate") = 0
                dr("AC_BillRate") = 0
                dr("AC_MinHours") = 0
                dr("IsInActive") = 0
                dr("AC_MinHours") = 0
                dr("OTBR") = 0
                dt.Rows.Add(dr)
                adp.Update(dt)
                Exit Sub
            End If
        Catch E As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the ID is already in Budget or when the check itself fails. Either way it
    ''' shows an alert, and the caller stops on True.
    ''' </summary>
    Function ff_DuplicatebudgetID(ByVal lv_NewId As String) As Boolean
        sSql = "Select count(*) from Budget where BudgetID =?"
        Try
            cmd = New OleDbCommand(sSql, Session.Item("cnGlobal"))
            cmd.Parameters.AddWithValue("BudgetID", lv_NewId)

            If cmd.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ConvertBudgettoEstimate), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate " & Session.Item("Estimate_CustomLabel") & "ID. " & Session.Item("Estimate_CustomLabel") & "ID must be a unique value.'); </script>")
                Return True
            End If
            Return False
        Catch
            Page.ClientScript.RegisterClientScriptBlock(GetType(ConvertBudgettoEstimate), "Alert Message", "<script language=Javascript> alert('Status: The " & Session.Item("Estimate_CustomLabel") & " ID could not be checked. Please try again.'); </script>")
            Return True
        Finally
            ' Disposes and clears the shared field, so fp_SaveEstimate's Finally then finds it
            ' empty.
            cmd.Dispose()
            cmd = Nothing
        End Try
    End Function
#End Region
End Class
