' Creates a new Budget record flagged as an estimate, optionally copying the activity and expense
' rows of an existing active estimate. On first load the page fills the "based on" dropdown,
' applies the session's custom label and wires client-side scripts. Either OK control calls
' fp_SaveEstimate, which validates the ID, checks it with ff_DuplicatebudgetID, inserts the row,
' copies rows through fp_Add_Estimate_Services_Expenses and then emits script that closes the
' window and refreshes the opener. The page-level sSql and cmd fields are overwritten by each
' method, and all database work uses the OleDbConnection held in Session("cnGlobal").
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Partial Class NewEstimate
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private designerPlaceholderDeclaration As System.Object
    Dim sSql As String
    Dim dt As DataTable
    Dim dr As DataRow
    Dim cmd As OleDbCommand

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsPostBack = False Then
            fp_fillCombo()
            ' Appending "" turns a missing session value into an empty string, so the default
            ' caption and title stay when no custom label is set.
            If Session("Estimate_CustomLabel") & "" <> "" Then
                chkBasedOn.Text = " Base " & Session("Estimate_CustomLabel") & " On"
                lblTitle.Text = "Create New " & Session("Estimate_CustomLabel")
            End If
            fp_MacSettings()
            cmdNewHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/new_estimate.htm',false)")
            lnkNewHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/new_estimate.htm',false)")
            txtID.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")
            txtID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

            cmdNewCancel.Attributes.Add("onclick", "javascript:window.close()")
            lnkNewCancel.Attributes.Add("onclick", "javascript:window.close()")
            txtID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
            txtDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        End If
    End Sub
    Private Sub fp_MacSettings()
        txtID.Style.Add("width", "266")
        txtDesc.Style.Add("width", "266")
        ddBasedOn.Style.Add("width", "266")
    End Sub
    Private Sub fp_fillCombo()
        ' SQL Server joins strings with +, while the other provider's syntax uses &; the doubled
        ' quotes in the VB literal put a single " into the query. Budget B1 described as Road is
        ' shown as "B1 || Road".
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select BudgetID,  BudgetID + ' || ' + BudgetGroupDesc as myText  "
        Else
            sSql = "SELECT BudgetID, BudgetID & "" || "" & BudgetGroupDesc  as myText  "
        End If
        sSql = sSql & " from Budget WHERE Status ='Active' and IsEstimate = -1"
        ddBasedOn.DataValueField = "BudgetID"
        ddBasedOn.DataTextField = "myText"
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSql, 1, 10, 1000, True)
        ' A blank row inserted at index 0 makes the first dropdown item empty with value "".
        ' fp_SaveEstimate treats that value as no source chosen, and the form reset selects it
        ' again.
        dr = dt.NewRow()
        dr.Item(0) = ""
        dt.Rows.InsertAt(dr, 0)
        ddBasedOn.DataSource = dt
        ddBasedOn.DataBind()
    End Sub

    Private Sub cmdNewOk_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNewOk.Click
        fp_SaveEstimate()
    End Sub

    Private Sub lnkNewOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNewOk.Click
        fp_SaveEstimate()
    End Sub
    Private Sub fp_SaveEstimate()
        '-- check the Estimate ID
        If InStr(txtID.Text, ".") > 0 Or txtID.Text.Trim = "" Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(NewEstimate), "Alert Message", _
            "<script language=Javascript> alert('Status: Please enter valid " & Session("Estimate_CustomLabel") & " ID." & "') </script>")
            Exit Sub
        End If

        ' On a duplicate or a failed check, the function has already registered its own alert.
        If ff_DuplicatebudgetID(txtID.Text) Then Exit Sub

        '-- Add Status when new Estimate is created
        sSql = "insert into Budget(BudgetID,BudgetGroupDesc,Status,IsEstimate) values(?,?,'Active',-1)"
        Try
            cmd = New OleDbCommand(sSql, CType(Session("cnGlobal"), OleDbConnection))
            cmd.Parameters.AddWithValue("@BudgetID", txtID.Text.Trim)
            cmd.Parameters.AddWithValue("@BudgetGroupDesc", txtDesc.Text)
            cmd.ExecuteNonQuery()
            If chkBasedOn.Checked And ddBasedOn.SelectedValue <> "" Then
                '---- Add  Estimate BudgetActivity
                sSql = "Select * from BudgetActivity where BudgetID ='" & Replace(ddBasedOn.SelectedValue, "'", "''") & "'"
                fp_Add_Estimate_Services_Expenses(sSql)
                '---- Add Estimate Expense
                sSql = "Select * from BudgetExpense where BudgetID ='" & Replace(ddBasedOn.SelectedValue, "'", "''") & "'"
                fp_Add_Estimate_Services_Expenses(sSql)
            End If
            ' Refilling after the insert adds the new estimate to the list.
            fp_fillCombo()
            Session("EstimateMode") = "New Activity"
            ' The script closes the popup and calls RefreshOpener on the opener. If that call
            ' throws, the catch still closes the window.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(NewEstimate), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            Session("NewEstimateID") = txtID.Text.Trim

        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(NewEstimate), "Alert Message", _
            "<script language=Javascript> alert('Status: Unable to save the " & Session("Estimate_CustomLabel") & "." & "') </script>")
        Finally
            cmd.Dispose()
            cmd = Nothing
            ' The Finally block clears the form after both success and failure.
            txtID.Text = ""
            txtDesc.Text = ""
            chkBasedOn.Checked = False
            ddBasedOn.SelectedValue = ""
        End Try
    End Sub
    ''' <summary>
    ''' Duplicates every row returned by the query under the new ID in txtID. The command builder
    ''' derives an INSERT from the SELECT, so Update writes only the added rows, because fetched
    ''' rows stay Unchanged. Each copy gets a new Guid in its first column.
    ''' </summary>
    Public Sub fp_Add_Estimate_Services_Expenses(ByVal sSql As String)
        Dim lvadapter As New OleDbDataAdapter(sSql, CType(Session("cnGlobal"), OleDbConnection))
        Dim lvTable As New DataTable
        Dim cmddummy As New OleDbCommandBuilder(lvadapter)
        lvadapter.Fill(lvTable)
        ' Count is taken before the loop, so added copies are not copied again. With 3 source rows
        ' the table ends with 6, and Update inserts 3.
        Dim count As Integer = lvTable.Rows.Count
        If count > 0 Then
            For i As Integer = 0 To count - 1
                Dim dr As DataRow
                dr = lvTable.NewRow()
                dr.ItemArray = lvTable.Rows(i).ItemArray
                dr.Item(0) = System.Guid.NewGuid
                dr.Item("BudgetID") = txtID.Text.Trim
                lvTable.Rows.Add(dr)
            Next
            lvadapter.Update(lvTable)
        End If
        lvTable = Nothing

    End Sub
    Public Function ff_DuplicatebudgetID(ByVal lv_NewId As String) As Boolean
        sSql = "Select count(*) from Budget where BudgetID = ?"
        Try
            cmd = New OleDbCommand(sSql, CType(Session("cnGlobal"), OleDbConnection))
            cmd.Parameters.AddWithValue("@BudgetID", lv_NewId)
            ' A count of 1 or more means the ID already exists, so the alert is registered and
            ' True stops the save.
            If cmd.ExecuteScalar > 0 Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(NewEstimate), "Alert Message", _
                           "<script language=Javascript> alert('You have entered a duplicate " & Session("Estimate_CustomLabel") & " ID. " & _
                           Session("Estimate_CustomLabel") & "  ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(NewEstimate), "Alert Message", _
                       "<script language=Javascript> alert('Status: Unable to check the " & Session("Estimate_CustomLabel") & " ID." & "') </script>")
            ' A failed check also returns True, so nothing is inserted when uniqueness can't be
            ' confirmed.
            Return True
        Finally
            cmd.Dispose()
            cmd = Nothing
        End Try
    End Function

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        ' Turning autocomplete off here runs on every render, including postbacks, unlike the
        ' attributes set only on first load.
        txtID.Attributes.Add("autocomplete", "off")
    End Sub
End Class
