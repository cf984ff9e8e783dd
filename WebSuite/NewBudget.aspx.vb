' Creates a new budget record from a pop-up form and can copy the activity and expense rows of an
' existing active budget into it. On first load the page fills the based-on drop-down from the
' Budget table and attaches browser script to the inputs and buttons. Both OK controls run one
' save routine, which checks the ID, inserts the Budget row, copies the chosen source's rows and
' then registers script that closes the window and refreshes the opener. The page-level sSql and
' cmd fields are shared scratch space that the save and the duplicate check overwrite in turn.
Option Strict Off
Imports System.Data.OleDb
Imports System.Web.Mail
Imports System.Xml.Serialization
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Color
Public Class NewBudget
    Inherits System.Web.UI.Page

    Protected WithEvents lblID2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblSchedDesc As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkBasedOn As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtNewID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNewDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ddBudgetBased As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlNewScheduleID As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents cmdNewHelp As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNewOk As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNewCancel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNewOk As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNewCancel As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNewHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Scratch fields that several methods overwrite, so a value here only means something within
    ''' the call that set it.
    ''' </summary>
    Dim sSql As String
    Dim cmd As OleDb.OleDbCommand
    Dim dt As DataTable
    Dim dr As DataRow

    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

#Region "Web Form Designer Generated Code"


    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Setup runs on the first request only, so the combo is not re-read on each postback and
        ' selections made before OK survive.
        If Not IsPostBack() Then

            fp_fillbudgetCombo()
            'Replace "budget" with the custom label
            If Not Session("Budget_CustomLabel") & "" = "" Then
                chkBasedOn.Text = "Base " & Session("Budget_CustomLabel") & " on"
                lblTitle.Text = "Create New " & Session("Budget_CustomLabel")
            End If
            fp_MacSettings()
            cmdNewHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/new_budget.htm',false)")
            lnkNewHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/new_budget.htm',false)")
            txtNewID.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")
            txtNewID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
            ' Cancel closes the pop-up in the browser through script rather than through a server
            ' handler.
            cmdNewCancel.Attributes.Add("onclick", "javascript:window.close()")
            lnkNewCancel.Attributes.Add("onclick", "javascript:window.close()")
            txtNewID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
            txtNewDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")


        End If

    End Sub
    ''' <summary>
    ''' Gives the three inputs the same fixed width of 266.
    ''' </summary>
    Private Sub fp_MacSettings()
        txtNewID.Style.Add("width", "266")
        txtNewDesc.Style.Add("width", "266")
        ddBudgetBased.Style.Add("width", "266")

    End Sub
    Private Sub fp_fillbudgetCombo()
        ' The SQL provider joins strings with +; any other provider gets the & operator, so the
        ' same display text is built either way.
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select BudgetID,  BudgetID + ' || ' + BudgetGroupDesc as myText  "
        Else
            sSql = "SELECT BudgetID, BudgetID & "" || "" & BudgetGroupDesc  as myText  "
        End If
        sSql = sSql & " from Budget " & _
        "WHERE Status ='Active' and IsEstimate = 0"

        ' Each item's value is the bare BudgetID, and its text is the ID and description joined by
        ' " || ".
        ddBudgetBased.DataValueField = "BudgetID"
        ddBudgetBased.DataTextField = "myText"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 1, 10, Session("MaximumRecords"), True)

        ' A blank first row gives the drop-down an empty default, which is the "" value the save
        ' routine treats as no source chosen.
        dr = dt.NewRow
        dr.Item(0) = ""
        dt.Rows.InsertAt(dr, 0)

        ddBudgetBased.DataSource = dt
        ddBudgetBased.DataBind()
    End Sub

    Private Sub cmdNewOk_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNewOk.Click
        fp_SaveBudget()
    End Sub

    Private Sub lnkNewOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNewOk.Click
        fp_SaveBudget()
    End Sub
    Private Sub fp_SaveBudget()
        ' An ID containing a period is refused with an alert before any database work.
        If InStr(txtNewID.Text, ".") > 0 Then

            Page.ClientScript.RegisterClientScriptBlock(GetType(NewBudget), "Alert Message", _
         "<script language=Javascript> alert('Status: Please enter a valid " & Session("Budget_CustomLabel") & " ID.') </script>")
            Exit Sub
        End If
        ' The duplicate check has already shown its own alert when it returns True, so the save
        ' just stops.
        If ff_DuplicatebudgetID(txtNewID.Text) = True Then Exit Sub

        ' OleDb binds ? placeholders by position, so the two AddWithValue calls must stay in the
        ' column order listed here.
        sSql = "insert into Budget(BudgetID,BudgetGroupDesc,Status) " & _
       " values(?,?,'Active')"
        'Execute the above Query and insert the record.
        Try
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", txtNewID.Text)
            cmd.Parameters.AddWithValue("@BudgetGroupDesc", txtNewDesc.Text)
            cmd.ExecuteNonQuery()
            'Insert an Event Log Entry
            Try
                ' A logging failure is swallowed so it cannot turn an insert that already
                ' succeeded into the save-failed alert.
                WriteToEventLogFile(Session("gs_UserID").ToString, "Budget", "New", txtNewID.Text.Trim & " ")
            Catch ex As Exception
            End Try

            'If the Budget Based is Checked then add all the Budget Based Services and Expenses to the New Budget
            If chkBasedOn.Checked = True And Not ddBudgetBased.SelectedValue = "" Then
                ' Activity rows are copied first, then expense rows, both from the selected
                ' source; single quotes in its ID are doubled to keep the SQL literal well-formed.
                sSql = "Select * from BudgetActivity where BudgetID ='" & Replace(ddBudgetBased.SelectedValue, "'", "''") & "'"
                fp_Add_Budget_Services_Expenses(sSql)
                sSql = "Select * from BudgetExpense where BudgetID ='" & Replace(ddBudgetBased.SelectedValue, "'", "''") & "'"
                fp_Add_Budget_Services_Expenses(sSql)
            End If

            'Goto the Activity Form
            Session("BudgetMode") = "New Activity"
            ' Rebinds the drop-down from the database now that the insert has run.
            fp_fillbudgetCombo()
            'Close the window so that refreshing the screen does not create the budget more than once.
            Page.ClientScript.RegisterClientScriptBlock(GetType(NewBudget), "MyWin", _
        "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            ' Keeps the trimmed new ID in session under NewBudgetID.
            Session("NewBudgetID") = txtNewID.Text.Trim
        Catch ex As Exception
            ' Any failure lands here, including one in the copy step after the Budget row was
            ' already inserted, so the alert says the save may be incomplete.
            Page.ClientScript.RegisterClientScriptBlock(GetType(NewBudget), "Alert Message", _
         "<script language=Javascript> alert('Status: The " & Session("Budget_CustomLabel") & " could not be saved completely. Please check it and try again.') </script>")

        Finally
            ' Runs on success and failure alike, clearing the inputs so a later post starts from
            ' an empty form.
            cmd.Dispose()
            cmd = Nothing
            txtNewID.Text = ""
            txtNewDesc.Text = ""
            chkBasedOn.Checked = False
            ddBudgetBased.SelectedValue = ""
        End Try
    End Sub
    ''' <summary>
    ''' Loads the rows matched by sSql, appends a copy of each under the new ID, and writes only the
    ''' copies back. For example, 3 source rows give intmax 3, the loop adds 3 rows so the table
    ''' holds 6, and Update inserts those 3.
    ''' </summary>
    Sub fp_Add_Budget_Services_Expenses(ByVal sSql As String)

        Dim daExpense As OleDb.OleDbDataAdapter
        Dim cbExpense As OleDb.OleDbCommandBuilder
        Dim dtExpense As DataTable
        daExpense = New OleDb.OleDbDataAdapter(sSql, CType(Session("cnGlobal"), OleDb.OleDbConnection))
        dtExpense = New DataTable
        ' The command builder derives the INSERT used by Update from the adapter's SELECT, so the
        ' query must read from a single table.
        cbExpense = New OleDb.OleDbCommandBuilder(daExpense)
        daExpense.Fill(dtExpense)
        Dim drExpense As DataRow
        ' The count is taken before the loop, so rows appended inside it are not copied again.
        Dim intmax As Integer = dtExpense.Rows.Count
        If intmax > 0 Then
            Dim intro As Integer
            For intro = 0 To intmax - 1
                drExpense = dtExpense.NewRow
                drExpense.ItemArray = dtExpense.Rows(intro).ItemArray
                ' Column 0 of each copy gets a fresh GUID so it does not repeat the source row's
                ' value there, and BudgetID is pointed at the new budget.
                drExpense.Item(0) = System.Guid.NewGuid
                drExpense.Item("BudgetID") = txtNewID.Text
                dtExpense.Rows.Add(drExpense)
            Next
            ' Filled rows are unchanged, so only the appended copies are sent as inserts.
            daExpense.Update(dtExpense)
        End If
        dtExpense = Nothing

    End Sub
    ''' <summary>
    ''' Returns True when the ID already exists or when the count cannot be read, and in both cases
    ''' it registers its own alert first.
    ''' </summary>
    Function ff_DuplicatebudgetID(ByVal lv_NewId As String) As Boolean
        sSql = "Select count(*) from Budget where BudgetID = ?"
        Try
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", lv_NewId)
            ' The count comes back as an object and is compared late-bound under Option Strict
            ' Off. If the query throws, the function shows an alert and returns True so the save stops.
            If cmd.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(NewBudget), "Alert Message", _
        "<script language=Javascript> alert('You have entered a duplicate  " & Session("Budget_CustomLabel") & " ID.  " & Session("Budget_CustomLabel") & " ID must be a unique value.'); </script>")
                ' True makes fp_SaveBudget exit before the insert.
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(NewBudget), "Alert Message", _
        "<script language=Javascript> alert('Status: The " & Session("Budget_CustomLabel") & " ID could not be checked. Please try again.'); </script>")
            Return True

        Finally
            cmd.Dispose()
            cmd = Nothing
        End Try

    End Function

End Class
