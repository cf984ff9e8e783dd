Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data.oledb
''' <summary>
''' Serves a web page for editing estimates together with their activity lines in BudgetActivity and
''' their expense lines in BudgetExpense; an estimate is a Budget row with IsEstimate set to -1.
''' Page_Load checks the session and the user's permissions. On first load it stores permission
''' flags in session, fills the lists, loads the selected estimate and its two paged grids, and
''' computes the labor, expense, misc and grand totals. Session("EstimateMode") drives the editor:
''' New Activity or New Expense makes Save insert a row, and Edit Activity or Edit Expense (set by
''' selecting a grid row) makes Update rewrite that row. The fields sSql, dt, cmd and dreader are
''' scratch state shared by many methods, and Page_PreRender attaches the client handlers that
''' depend on the state the request ended with.
''' </summary>
Public Class Estimate
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Scratch SQL text that each query method overwrites; only the statement being built at that
    ''' moment means anything.
    ''' </summary>
    Dim sSql As String
    ''' <summary>
    ''' Last table fetched by a query method; grid fills and sort handlers bind from it right after
    ''' setting it, so its value between calls has no meaning.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' Used only by fp_FillEmployeeCombo to insert a blank first row before binding.
    ''' </summary>
    Dim dr As DataRow
    ''' <summary>
    ''' Command object shared across methods; most users dispose it in Finally and set it to
    ''' Nothing, so a later Finally that tests for Nothing does not dispose the same object twice.
    ''' </summary>
    Dim cmd As OleDbCommand
    ''' <summary>
    ''' Reader shared across methods on the same connection; each user closes it and sets it to
    ''' Nothing before another method opens a new one, which is why the Finally blocks test it for
    ''' Nothing.
    ''' </summary>
    Dim dreader As OleDbDataReader
    ''' <summary>
    ''' Set by fp_FillServiceGrid to the sum of hours times rate over all activity rows of the
    ''' estimate; it is added to totalLab and the misc amount for the grand total, so the order of
    ''' the two fields does not matter there.
    ''' </summary>
    Dim totalExp As Double
    ''' <summary>
    ''' Set by fp_FillExpenseGrid to the sum of every expense line including markup and taxes; like
    ''' totalExp it lives only for one request, starting at 0 on each new page instance.
    ''' </summary>
    Dim totalLab As Double
    Dim totalMisc As Double
    Dim ls_ExpSql As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Protected WithEvents lnkCancel As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCreatebudget As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkInvoice As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkAssign As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkUpdate As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkAddNewAct As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkAddNewExp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkClose As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNew As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDeleteEstimate As System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgaddAct As System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgaddExp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdConbudget As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdInvoice As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdAssign As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdHelp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDeletEstimate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlBottom As System.Web.UI.WebControls.Panel
    Protected WithEvents gridService As System.Web.UI.WebControls.DataGrid
    Protected WithEvents GridExpense As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblEstimateID As System.Web.UI.WebControls.Label
    Protected WithEvents ddEstimateId As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txEstimateDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtcreatedby As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents lnkbtnshowbudget As System.Web.UI.WebControls.LinkButton
    Protected WithEvents chkApprove As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lstEmp As System.Web.UI.WebControls.Image
    Protected WithEvents pnlMain As System.Web.UI.WebControls.Panel
    Protected WithEvents CVMiscAmt As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents lnkservices As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents lnkExpenses As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel4 As System.Web.UI.WebControls.Panel
    Protected WithEvents txtTotal As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtMiscAmt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLabTotal As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtExpTotal As System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents lblHrs As System.Web.UI.WebControls.Label
    Protected WithEvents txtUnit As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCost As System.Web.UI.WebControls.Label
    Protected WithEvents txtRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMU As System.Web.UI.WebControls.Label
    Protected WithEvents txtMU As System.Web.UI.WebControls.TextBox
    Protected WithEvents CVDone As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVMu As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVTax3 As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVTax2 As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVTax1 As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVCost As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVRate As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVUnit As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents CVHrs As System.Web.UI.WebControls.CustomValidator
    Protected WithEvents lblTax3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTax2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtTax3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTax2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblEC As System.Web.UI.WebControls.Label
    Protected WithEvents txtDone As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTax1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCost As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHrs As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label24 As System.Web.UI.WebControls.Label
    Protected WithEvents lblRate As System.Web.UI.WebControls.Label
    Protected WithEvents lblUnit As System.Web.UI.WebControls.Label
    Protected WithEvents lblTax1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents lblAC As System.Web.UI.WebControls.Label
    Protected WithEvents txtact As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExp As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents lstexp As System.Web.UI.WebControls.Image
    Protected WithEvents lstact As System.Web.UI.WebControls.Image
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Carries Session("No_Decimals") to the browser as a hidden form value, refreshed on every
    ''' load.
    ''' </summary>
    Protected WithEvents txtDecPlaces As System.Web.UI.WebControls.HiddenField
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs on every request: two guards that can end the response, then either the first-load
    ''' setup or the one-time refresh for a newly created estimate, and finally a return to the
    ''' current add mode so button states and the visible grid are rebuilt on each postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A missing session ID compares as an empty string and so also counts as expired;
        ' Response.End stops the request at once, so nothing below runs and no event handler
        ' fires.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' In this late-bound comparison a missing entry compares equal to False, so only a stored
        ' True lets the page continue.
        If Session("MainSecurity_ESTIMATE") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        txtDecPlaces.Value = Session("No_Decimals")
        gp_AddGlobalClientVar(Me.Page)
        ' Order matters on first load: the saved sort clauses must be in session before the grid
        ' fills, and fp_EstimateSecurity must run before fp_SetEstimateSecurity and fp_FillCombos
        ' because both read the flags it writes.
        If Not IsPostBack Then
            GridExpense.Visible = False
            gridService.Visible = True
            cmdCancel.Enabled = False
            lnkCancel.Enabled = False
            ' The user's saved sort setting, with ExpID as the default, becomes a clause such as
            ' "ORDER BY ExpID" that fp_FillExpenseGrid appends to its query; the next line does
            ' the same for the service grid with ActivityID.
            Session("fs_EstExpOrderBy") = "ORDER BY " + gf_GetSettings(Session("cnGlobal"), "ESTEXP_GRID_SORTFLD", "ExpID", True, Session("gs_UserID").ToUpper())
            Session("fs_EstServOrderBy") = "ORDER BY " + gf_GetSettings(Session("cnGlobal"), "ESTSERV_GRID_SORTFLD", "ActivityID", True, Session("gs_UserID").ToUpper())
            fp_EstimateSecurity(Session("gs_UserID").ToString)
            fp_SetEstimateSecurity()
            fp_FillCombos()
            ' With nothing chosen yet, a bound DropDownList reports its first item as selected, so
            ' the first estimate in the list is the one loaded.
            fp_SelectEstimateDetails()
            fp_EstimateCustomLabel()
            fp_MacSettings()
            fp_JavascriptValadation()
            ' The mode check below then calls fp_AddActivity in this same request; because the
            ' mode is not empty, that call does not clear the fields, which are empty on first
            ' load anyway.
            Session("EstimateMode") = "New Activity"
        Else
            ' A new estimate ID left in session is applied once. The list is rebound so the ID
            ' exists, then it is selected and loaded, and the key is emptied so later postbacks do
            ' not repeat the step. A missing key compares equal to the empty string and is
            ' skipped.
            If Session("NewEstimateID") <> "" Then
                fp_FillCombos()
                Me.ddEstimateId.SelectedValue = Session("NewEstimateID")
                fp_SelectEstimateDetails()
                Session("NewEstimateID") = ""
            End If
        End If
        ' Repeats the add-mode setup on each request so Save, Cancel, the visible grid and the
        ' editor fields stay consistent across postbacks. In an edit mode neither call runs, and
        ' the editor keeps the loaded row until a handler acts.
        If Session("EstimateMode") = "New Activity" Then
            fp_AddActivity()
        ElseIf Session("EstimateMode") = "New Expense" Then
            fp_AddExpense()
        End If
    End Sub
#Region "Common Functions"
    Private Sub fp_MacSettings()
    End Sub
    ''' <summary>
    ''' Attaches client-side keystroke filters and recalculation calls to the numeric boxes,
    ''' letter-and-digit filters to the two description boxes, and the help and new-estimate popups;
    ''' Page_Load calls it only on first load.
    ''' </summary>
    Private Sub fp_JavascriptValadation()

        txtHrs.Attributes.Add("onblur", "javascript:amount(this)")
        txtHrs.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtRate.Attributes.Add("onblur", "javascript:amount()")
        txtRate.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtUnit.Attributes.Add("onblur", "javascript:totalcost()")
        txtUnit.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtCost.Attributes.Add("onblur", "javascript:totalcost()")
        txtCost.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtMU.Attributes.Add("onblur", "javascript:totalcost()")
        txtMU.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtTax1.Attributes.Add("onblur", "javascript:totalcost()")
        txtTax1.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtTax2.Attributes.Add("onblur", "javascript:totalcost()")
        txtTax2.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtTax3.Attributes.Add("onblur", "javascript:totalcost()")
        txtTax3.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtMiscAmt.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txEstimateDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtDone.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        ' The help image uses onclick while the help link uses href, so each control opens the
        ' same help page in the way that fits it.
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/management/estimate.htm',false)")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/management/estimate.htm',false)")
        lnkNew.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Estimate/NewEstimate.aspx','AddNewEstimate','status=0,top=300,left=250,toolbar=0,height=208,scrollbars=0,resizable=0, width=456');Nwnd.focus();")
        ' The image button's handler ends with return false so opening the popup does not also
        ' post the page back; the link's href form needs no such return.
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Estimate/NewEstimate.aspx','AddNewEstimate','status=0,top=300,left=250,toolbar=0,height=208,scrollbars=0,resizable=0, width=456');Nwnd.focus();return false;")

    End Sub
    ''' <summary>
    ''' Computes the estimate permission flags for a user and stores them in session. Each flag
    ''' starts True and each of the ten SecurityArr slots starts at 1, so every permission is
    ''' granted when security is off, and any slot the settings string leaves out stays granted.
    ''' </summary>
    Public Sub fp_EstimateSecurity(ByVal UID As String)
        Dim sValue As String
        Dim iCount As Short
        Dim tempcnt As Short
        Dim SecurityArr(9) As Byte

        Session("AllowToUse_Estimate") = True
        Session("AllowUpdate_Estimate") = True
        Session("AllowDelete_Estimate") = True
        Session("AllowAddNew_Estimate") = True
        Session("DeleteRow_Estimate") = True
        Session("AllowReadUpdateDelete_Estimate") = True
        Session("AllowPrint_Estimate") = True
        Session("AllowUpdateApproved_Estimate") = True
        Session("giEstimate_SkipEmployeeControl") = True

        'By default give permission to all
        For iCount = 0 To 9
            ' The string "1" converts to the Byte 1 in this assignment.
            SecurityArr(iCount) = "1"
        Next

        If Session("gb_SecurityOn") = True Then
            sValue = gf_GetSecuritySettings(33, UID, Session("cnGlobal"), True)
            ' Empty values between pipes become 1. String.Replace does not rescan its own output,
            ' so one pass over "|||" yields "|1||" and a second yields "|1|1|"; three passes fill
            ' longer runs of empty values.
            sValue = sValue.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            ' When the string starts with a pipe, Mid drops the first and the last character on
            ' the assumption of a trailing pipe, e.g. "|1|1|0|" becomes "1|1|0".
            If Microsoft.VisualBasic.Left(sValue, 1) = "|" Then
                sValue = Mid(sValue, 2, sValue.Length - 2)
            End If
            ' Reads every other character, so each value must be a single character: "1|1|0" gives
            ' slots 0, 1 and 2 the values 1, 1 and 0. tempcnt starts at 0, and a value past the
            ' tenth slot raises an index error that the Try blocks absorb.
            For iCount = 0 To Len(Trim(sValue)) - 1 Step 2
                Try
                    SecurityArr(tempcnt) = "1"
                Catch
                End Try
                Try
                    SecurityArr(tempcnt) = sValue.Substring(iCount, 1)
                Catch
                End Try
                tempcnt = tempcnt + 1
            Next
            'View Estimate
            If SecurityArr(0) = 0 Then
                Session("AllowToUse_Estimate") = False
            End If
            ' A denied view ends the request here with the denial text, before any later flag is
            ' read.
            If Session("AllowToUse_Estimate") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
            'Update
            If SecurityArr(1) = 0 Then
                Session("AllowUpdate_Estimate") = False
            End If
            'Delete
            If SecurityArr(2) = 0 Then
                Session("AllowDelete_Estimate") = False
            End If
            'Add new
            If SecurityArr(3) = 0 Then
                Session("AllowAddNew_Estimate") = False
            End If
            'Delete row
            If SecurityArr(4) = 0 Then
                Session("DeleteRow_Estimate") = False
            End If
            'Update read only
            If SecurityArr(5) = 0 Then
                Session("AllowReadUpdateDelete_Estimate") = False
            End If
            'Allow to print
            If SecurityArr(6) = 0 Then
                Session("AllowPrint_Estimate") = False
            End If

            ' Slot 7 controls editing an approved estimate; fp_SelectEstimateDetails compares it
            ' with chkApprove after loading the estimate.
            If SecurityArr(7) = 0 Then
                Session("AllowUpdateApproved_Estimate") = False
            End If

            ' With fewer than five paid users, employee control is always skipped. Otherwise slot
            ' 8 decides, and any nonzero value means skip, which removes the EmployeeControl join
            ' in fp_FillCombos.
            If gvi_NumOfPaidUsers < 5 Then
                Session("giEstimate_SkipEmployeeControl") = True
            Else
                Session("giEstimate_SkipEmployeeControl") = CBool(SecurityArr(8))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies the session flags onto the toolbar, each flag driving both an image button and its
    ''' matching link. Save and the two add-row controls follow the update flag.
    ''' fp_SelectEstimateDetails may disable some of these again for a locked estimate.
    ''' </summary>
    Private Sub fp_SetEstimateSecurity()


        cmdUpdate.Enabled = CBool(Session("AllowUpdate_Estimate"))
        lnkUpdate.Enabled = CBool(Session("AllowUpdate_Estimate"))
        cmdDeletEstimate.Enabled = CBool(Session("AllowDelete_Estimate"))
        lnkDeleteEstimate.Enabled = CBool(Session("AllowDelete_Estimate"))
        cmdNew.Enabled = CBool(Session("AllowAddNew_Estimate"))
        lnkNew.Enabled = CBool(Session("AllowAddNew_Estimate"))
        cmdDelete.Enabled = CBool(Session("DeleteRow_Estimate"))
        lnkDelete.Enabled = CBool(Session("DeleteRow_Estimate"))
        cmdSave.Enabled = CBool(Session("AllowUpdate_Estimate"))
        lnkSave.Enabled = CBool(Session("AllowUpdate_Estimate"))
        imgaddAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
        lnkAddNewAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
        imgaddExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
        lnkAddNewExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
        cmdPrint.Enabled = CBool(Session("AllowPrint_Estimate"))
        lnkPrint.Enabled = CBool(Session("AllowPrint_Estimate"))


    End Sub
    Private Sub fp_EstimateCustomLabel()
        ' Appending "" turns a missing session value into an empty string, so a missing custom
        ' label leaves the designer captions in place.
        If Session("Estimate_CustomLabel") & "" <> "" Then
            ' Captions pass through Left(..., 12) so a long label cannot widen the control: "Del "
            ' plus "Proposal" is exactly 12 characters, and a longer label is cut at the twelfth.
            lblEstimateID.Text = Left(Session("Estimate_CustomLabel"), 12) & " ID:"
        End If
        If Session("Budget_CustomLabel") & "" <> "" Then
            lnkbtnshowbudget.Text = "Show " & Session("Budget_CustomLabel") & "....."
        End If
        If Session("Estimate_CustomLabel") & "" <> "" Then
            lnkDeleteEstimate.Text = Left("Del " & Session("Estimate_CustomLabel"), 12)
        End If
        If Session("Estimate_CustomLabel") & "" <> "" Then
            lnkNew.Text = Left("New " & Session("Estimate_CustomLabel"), 12)
        End If
        If Session("Estimate_CustomLabel") & "" <> "" Then
            cmdNew.ToolTip = "Create new " & Session("Estimate_CustomLabel")
            lnkNew.ToolTip = "Create new " & Session("Estimate_CustomLabel")
            cmdDelete.ToolTip = "Delete " & Session("Estimate_CustomLabel") & " Service or Expense"
            lnkDelete.ToolTip = "Delete " & Session("Estimate_CustomLabel") & " Service or Expense"
            cmdDeletEstimate.ToolTip = "Delete " & Session("Estimate_CustomLabel")
            lnkDeleteEstimate.ToolTip = "Delete " & Session("Estimate_CustomLabel")
            cmdUpdate.ToolTip = "Update " & Session("Estimate_CustomLabel")
            lnkUpdate.ToolTip = "Update " & Session("Estimate_CustomLabel")
            cmdConbudget.ToolTip = "Convert current " & Session("Estimate_CustomLabel") & " to budget"
            lnkCreatebudget.ToolTip = "Convert current " & Session("Estimate_CustomLabel") & " to budget"
            ' When a custom budget label also exists, it replaces the word budget in the two
            ' conversion tooltips set just above.
            If Session("Budget_CustomLabel") & "" <> "" Then
                cmdConbudget.ToolTip = "Convert current " & Session("Estimate_CustomLabel") & " to " & Session("Budget_CustomLabel")
                lnkCreatebudget.ToolTip = "Convert current " & Session("Estimate_CustomLabel") & " to " & Session("Budget_CustomLabel")
            End If
            cmdPrint.ToolTip = "Print " & Session("Estimate_CustomLabel") & " reports"
            lnkPrint.ToolTip = "Print " & Session("Estimate_CustomLabel") & " reports"
        End If
        ' The activity label also renames the header of gridService's third column, so index 2
        ' must stay in step with that grid's column order; the expense block below does the same
        ' for GridExpense.
        If Session("Activity_CustomLabel") & "" <> "" Then
            lblAC.Text = Session("Activity_CustomLabel")
            gridService.Columns(2).HeaderText = Session("Activity_CustomLabel")
            imgaddAct.ToolTip = "Add new " & Session("Activity_CustomLabel")
            lnkAddNewAct.ToolTip = "Add new " & Session("Activity_CustomLabel")
        End If
        If Session("EC_CustomLabel") & "" <> "" Then
            lblEC.Text = Session("EC_CustomLabel")
            GridExpense.Columns(2).HeaderText = Session("EC_CustomLabel")
            imgaddExp.ToolTip = "Add new " & Session("EC_CustomLabel")
            lnkAddNewExp.ToolTip = "Add new " & Session("EC_CustomLabel")
        End If
        ' Save's tooltip changes only when both labels exist, because it names both kinds of row.
        If Session("Activity_CustomLabel") & "" <> "" And Session("EC_CustomLabel") & "" <> "" Then
            cmdSave.ToolTip = "Save new " & Session("Activity_CustomLabel") & "/" & Session("EC_CustomLabel")
            lnkSave.ToolTip = "Save new " & Session("Activity_CustomLabel") & "/" & Session("EC_CustomLabel")
        End If
    End Sub
    ''' <summary>
    ''' Builds a table of active employees whose ID column joins EmployeeID, last name, first name
    ''' and title with "||" and stores it in session rather than binding it to a control. In the SQL
    ''' branch coalesce keeps a single null part from making the whole joined string null; the other
    ''' branch joins with &amp; and double-quoted literals.
    ''' </summary>
    Private Sub fp_FillEmpCombo()

        '' Draw table selecting employees
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select EmployeeID,  EmployeeID + '||' + coalesce(EmpLName,'') + '||' + coalesce(EmpFName,'') + ' || ' +  coalesce(EmpTitle,'') as ID  "

        Else
            sSql = "SELECT EmployeeID, EmployeeID & ""||"" & EmpLName & ""||"" & EmpFName & ""||"" & EmpTitle as ID  "

        End If
        sSql = sSql & " from Employee WHERE Status ='Active'"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 1, 10, 1000,True)
        Session("EstEmployeeTableAJAX") = dt

    End Sub
    ''' <summary>
    ''' Binds the estimate list, then builds the employee, activity and expense tables and stores
    ''' them in session. The activity and expense queries keep only rows with IsInActive = 0, and
    ''' when employee control applies they are narrowed by an inner join to the user's
    ''' EmployeeControl rows.
    ''' </summary>
    Private Sub fp_FillCombos()

        fp_FillEstimateCombo(ddEstimateId)

        fp_FillEmpCombo()

        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select ActivityID,  ActivityID + '||' + coalesce(ActivityDescription,'') as ID  "

        Else
            sSql = "SELECT ActivityID, ActivityID & ""||"" & ActivityDescription as ID  "

        End If
        sSql = sSql & " FROM Activity "

        ' The join applies only when employee control is not skipped, security is on, and the
        ' upper-cased user is not SUPERVISOR. A user with no matching ControlType 2 rows then gets
        ' an empty activity list. The user ID has its quotes doubled before it goes into the
        ' literal.
        If Session("giEstimate_SkipEmployeeControl") = False And _
           Session("gb_SecurityOn") = True And _
           Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
            sSql = sSql & " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') EC "
            sSql = sSql & " ON Activity.ActivityID = EC.ControlID "
        End If

        ' The WHERE clause is added after the optional join so the query is valid whether or not
        ' the join was added.
        sSql = sSql & " WHERE IsInActive = 0 "
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 1, 10, 1000,True)
        Session("EstActTableAJAX") = dt

        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select ExpID,  ExpID + '||' + coalesce(ExpDescription,'') as ID  "
        Else
            sSql = "SELECT ExpID, ExpID & ""||"" & ExpDescription as ID  "
        End If
        sSql = sSql & " FROM Expense "

        If Session("giEstimate_SkipEmployeeControl") = False And _
           Session("gb_SecurityOn") = True And _
           Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
            sSql = sSql & " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 3 AND EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID") & "", "'", "''") & "') EC "
            sSql = sSql & " ON Expense.ExpID = EC.ControlID "

        End If

        sSql = sSql & " WHERE IsInActive = 0 "
        ' Session keys are not case-sensitive, so "CnGlobal" reads the same connection as
        ' "cnGlobal".
        dt = gf_GetDataTable(Session("CnGlobal"), sSql, 1, 10, 1000, True)
        Session("EstExpTableAJAX") = dt

    End Sub
    ''' <summary>
    ''' Binds the given list to the Budget rows whose IsEstimate is -1, with BudgetID as the value
    ''' and "ID || description" as the text. fp_FillCombos calls it again after an estimate is
    ''' created or deleted so the list matches the table.
    ''' </summary>
    Private Sub fp_FillEstimateCombo(ByVal budgetCombo As DropDownList)
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select BudgetID,  BudgetID + ' || ' + coalesce(BudgetGroupDesc,'') as myText  "
        Else
            sSql = "SELECT BudgetID, BudgetID & "" || "" & BudgetGroupDesc  as myText  "
        End If
        sSql = sSql & " from Budget WHERE IsEstimate = -1"
        budgetCombo.DataValueField = "BudgetID"
        budgetCombo.DataTextField = "myText"
        budgetCombo.DataSource = gf_GetDataTable(Session("cnGlobal"), sSql, 1, 10, 1000, True)
        budgetCombo.DataBind()
    End Sub
    ''' <summary>
    ''' Binds a list of active employees with EmployeeID as the value and "ID || last || first ||
    ''' title" as the text.
    ''' </summary>
    Private Sub fp_FillEmployeeCombo(ByVal dg As DropDownList)
        ' Draw table selecting Employee
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSql = "Select EmployeeID,  EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || ' + coalesce(EmpFName,'') + ' || ' +  coalesce(EmpTitle,'') as myText  "
        Else
            sSql = "SELECT EmployeeID, EmployeeID & "" || "" & EmpLName & "" || "" & EmpFName & "" || "" & EmpTitle as myText  "
        End If
        sSql = sSql & " from Employee WHERE Status ='Active'"
        dg.DataValueField = "EmployeeID"
        dg.DataTextField = "myText"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 1, 10, 1000, True)
        ' A row whose first column is empty is inserted at index 0, so the list starts with a
        ' blank choice and no employee is picked by default.
        dr = dt.NewRow()
        dr(0) = ""
        dt.Rows.InsertAt(dr, 0)
        dg.DataSource = dt
        dg.DataBind()
    End Sub
    ''' <summary>
    ''' Shows the editor fields for whichever grid is visible: activity, hours and rate for
    ''' gridService; expense, units, cost, markup and three taxes for GridExpense. Callers must set
    ''' grid visibility first, as fp_AddActivity and fp_AddExpense do. The shared description and
    ''' percent-complete boxes are not touched here.
    ''' </summary>
    Private Sub fp_ShowHideControls()
        If gridService.Visible = False Then
            lblAC.Visible = False
            txtact.Visible = False
            lstact.Visible = False
            lblHrs.Visible = False
            txtHrs.Visible = False
            lblRate.Visible = False
            txtRate.Visible = False
            lblEC.Visible = True
            txtExp.Visible = True
            lstexp.Visible = True
            lblUnit.Visible = True
            txtUnit.Visible = True
            lblCost.Visible = True
            txtCost.Visible = True
            lblMU.Visible = True
            txtMU.Visible = True
            lblTax1.Visible = True
            txtTax1.Visible = True
            lblTax2.Visible = True
            txtTax2.Visible = True
            lblTax3.Visible = True
            txtTax3.Visible = True
        Else
            lblAC.Visible = True
            txtact.Visible = True
            lstact.Visible = True
            lblHrs.Visible = True
            txtHrs.Visible = True
            lblRate.Visible = True
            txtRate.Visible = True
            lblEC.Visible = False
            txtExp.Visible = False
            lstexp.Visible = False
            lblUnit.Visible = False
            txtUnit.Visible = False
            lblCost.Visible = False
            txtCost.Visible = False
            lblMU.Visible = False
            txtMU.Visible = False
            lblTax1.Visible = False
            txtTax1.Visible = False
            lblTax2.Visible = False
            txtTax2.Visible = False
            lblTax3.Visible = False
            txtTax3.Visible = False
        End If
    End Sub
#End Region

#Region "Estimate Details"
    ''' <summary>
    ''' Loading the estimate first, then fp_CancelEst, drops any row selection and mode, so
    ''' fp_AddActivity clears the editor and shows the activity grid for the new estimate.
    ''' </summary>
    Private Sub ddEstimateId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddEstimateId.SelectedIndexChanged
        fp_SelectEstimateDetails()
        fp_CancelEst()
        fp_AddActivity()
    End Sub
    ''' <summary>
    ''' Loads the selected estimate's header into the form, sets editing rights from its lock state,
    ''' refills both grids and computes the grand total. Any exception is swallowed, leaving
    ''' whatever fields were already set.
    ''' </summary>
    Private Sub fp_SelectEstimateDetails()
        lnkservices.Enabled = False
        lnkExpenses.Enabled = True
        ' get the information from the Budget which is Used to display the data for the edit Mode
        sSql = "Select * from Budget where BudgetID ='" & ddEstimateId.SelectedValue.ToString.Replace("'", "''") & "'"
        ' With no estimate selected the ID is empty, no row matches, the loop below never runs,
        ' and the header fields keep their previous values.
        cmd = New OleDbCommand(sSql, Session("cnGlobal"))
        Try
            dreader = cmd.ExecuteReader()
            While dreader.Read
                txEstimateDesc.Text = dreader("BudgetGroupDesc") & ""
                If (IsDBNull(dreader("EmployeeID")) = False) Then
                    txtcreatedby.Text = dreader("EmployeeID").Trim()
                Else
                    txtcreatedby.Text = ""
                End If
                ddStatus.SelectedValue = dreader("Status") & ""
                ' fp_UpdateEstimate writes IsLocked as -1 or 0. The string form of -1 converts to
                ' True and the string form of 0 converts to False.
                chkApprove.Checked = dreader("IsLocked") & ""
                txtMiscAmt.Text = dreader("BudgetMiscAmt") & ""
            End While
            ' The reader is closed and cleared before the grid fills, which reuse the same field
            ' for their own readers on the same connection.
            dreader.Close()
            dreader = Nothing
            ' An approved estimate is read-only for users without the update-approved permission:
            ' the edit controls, both grids and the approval box itself are disabled. Otherwise
            ' the permission flags are applied again, undoing a lock left by an estimate loaded
            ' earlier.
            If chkApprove.Checked = True And CBool(Session("AllowUpdateApproved_Estimate")) = False Then
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmdDeletEstimate.Enabled = False
                lnkDeleteEstimate.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
                lnkAddNewAct.Enabled = False
                lnkAddNewExp.Enabled = False
                txtMiscAmt.Enabled = False
                chkApprove.Enabled = False
                gridService.Enabled = False
                GridExpense.Enabled = False
            Else
                cmdUpdate.Enabled = CBool(Session("AllowUpdate_Estimate"))
                lnkUpdate.Enabled = CBool(Session("AllowUpdate_Estimate"))
                cmdDeletEstimate.Enabled = CBool(Session("AllowDelete_Estimate"))
                lnkDeleteEstimate.Enabled = CBool(Session("AllowDelete_Estimate"))
                cmdDelete.Enabled = CBool(Session("DeleteRow_Estimate"))
                lnkDelete.Enabled = CBool(Session("DeleteRow_Estimate"))
                lnkAddNewAct.Enabled = True
                lnkAddNewExp.Enabled = True
                txtMiscAmt.Enabled = True
                chkApprove.Enabled = True
                gridService.Enabled = True
                GridExpense.Enabled = True
            End If
            ' Each load starts on the activity grid. The fills below set totalExp and totalLab for
            ' the total.
            GridExpense.Visible = False
            gridService.Visible = True
            fp_FillServiceGrid()
            fp_FillExpenseGrid()
            ' An empty misc amount becomes 0 so the conversion below gets a number.
            If txtMiscAmt.Text = "" Then
                txtMiscAmt.Text = 0
            End If
            ' The misc box may hold a currency-formatted value from an earlier render, so the
            ' dollar sign is stripped before conversion. With labor 1200, expenses 318.60 and misc
            ' 75 the total is 1593.60.
            Dim total As Double = (totalExp + Convert.ToDouble(txtMiscAmt.Text.Replace("$", "")) + totalLab)
            ' Format with "currency" uses the server's current culture for the symbol and
            ' separators.
            txtTotal.Text = Format(total, "currency")
            txtMiscAmt.Text = Format(txtMiscAmt.Text, "currency")
        Catch ex As Exception
        Finally
            If Not dreader Is Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Fills gridService with the current page of the estimate's activity rows and caches that page
    ''' in session for the amount column. A second query without paging then sums hours times rate
    ''' over every row, not only the page: rows of 10 h at 50 and 4 h at 75 give 500 + 300 = 800 in
    ''' txtLabTotal.
    ''' </summary>
    Private Sub fp_FillServiceGrid()
        ' this method is used to get the existing services
        '' and puts it into the grid
        Dim total As Double = 0

        Try
            ''---------paging coding starts here---------------
            Dim rCount As New OleDbCommand("Select COUNT(*) FROM BudgetActivity where BudgetID ='" & ddEstimateId.SelectedValue.ToString.Replace("'", "''") & "';", Session("cnGlobal"))
            Dim nCount As Integer
            If Not IsDBNull(rCount.ExecuteScalar) Then
                nCount = rCount.ExecuteScalar()
            End If
            rCount.Dispose()

            ' The full row count becomes VirtualItemCount, which a DataGrid with custom paging
            ' uses to size its pager while only one page of rows is bound.
            gridService.VirtualItemCount = nCount
            ''----------paging coding ends here-----------------

            sSql = "Select BAID,ActivityID,BADescription,BAHours,BARate,PercentComplete from BudgetActivity where BudgetID ='" & ddEstimateId.SelectedValue.ToString.Replace("'", "''") & "'"
            ' The query is saved without ORDER BY so gridService_SortCommand can append a new
            ' clause to it.
            Session("ls_EstServSql") = sSql
            ' The saved sort clause is appended; when none is in session, the newest-updated rows
            ' come first.
            If Session("fs_EstServOrderBy") <> "" Then
                sSql = sSql & Session("fs_EstServOrderBy")
            Else
                sSql = sSql + " ORDER BY LastUpdated DESC"
            End If
            dt = gf_GetDataTable(Session("cnGlobal"), sSql, gridService.CurrentPageIndex, 10, Session("MaximumRecords"), False)
            ' The bound page is cached so fp_FillAmtGridColumn can find each visible row's hours
            ' and rate by BAID.
            Session("EstimateServTb") = dt
            BindGrid(gridService, dt)
            ' get the services from the BudgetActivity which is Used to display the data for the edit Mode
            sSql = "Select BAHours,BARate from BudgetActivity where BudgetID ='" & ddEstimateId.SelectedValue.ToString.Replace("'", "''") & "'"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            dreader = cmd.ExecuteReader()
            While dreader.Read
                Dim hours = CDbl(dreader("BAHours") & "")
                Dim salary = CDbl(dreader("BARate") & "")
                Dim result = hours * salary
                total = total + result
            End While
            ' The labor sum is kept in totalExp, which callers add to totalLab and the misc
            ' amount.
            totalExp = total
            txtLabTotal.Text = Format(total, "currency")
            fp_FillAmtGridColumn("Services")
        Catch ex As Exception
        Finally
            If Not dreader Is Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the session table cached by the matching grid fill. Each visible row's first cell
    ''' holds the row ID used to find its data. Any failure, such as a row ID missing from the
    ''' cache, is swallowed, and the rows after it keep their previous text.
    ''' </summary>
    Private Sub fp_FillAmtGridColumn(ByVal gridtype As String)
        'There are two textbox controls BAAmt and BEAmt per row in the grid. This method prepares table containing amount of data
        'visible in the grid and then writes this calues to the controls using FormatCurrency
        Try
            Dim dt_Data As New DataTable       'temporary datatable
            Dim dr_Data() As DataRow            'array holding data rows to be summed up to get cost of the expense or service
            Dim dValue As Double = 0            'holds value which should be drawn in the grid row textbox
            Select Case gridtype
                Case "Services"
                    dt_Data = CType(Session("EstimateServTb"), DataTable)
                    For i As Integer = 0 To gridService.Items.Count - 1
                        dr_Data = dt_Data.Select("BAID='" & gridService.Items(i).Cells(0).Text & "'")                    'Search data rows containing data to be displayed in the grid row
                        ' A service amount is rate times hours, e.g. 8 hours at 95 gives 760.
                        fp_SetTemplateCellValue("gridService", i, "txtAmtSer", CDbl(dr_Data(0).Item("BARate") * dr_Data(0).Item("BAHours")))         'Writes sum of amounts calculated using DR rows to the template column in grid row
                    Next
                Case "Expenses"
                    dt_Data = CType(Session("EstimateExpTb"), DataTable)
                    For i As Integer = 0 To GridExpense.Items.Count - 1
                        dr_Data = dt_Data.Select("BEID='" & GridExpense.Items(i).Cells(0).Text & "'")                    'Search data rows containing data to be displayed in the grid row
                        dValue = 0
                        ' Example: 2 units at 50 give 100, and a 10% markup makes 110. Taxes of
                        ' 5%, 3% and 0% are each taken on the marked-up 110, adding 5.50 and 3.30
                        ' for 118.80, the same figure the formula in fp_FillExpenseGrid gives.
                        dValue = CDbl(dr_Data(0).Item("BEUnits") * dr_Data(0).Item("BEAmt"))

                        If dr_Data(0).Item("BEMarkup") <> 0 Then
                            dValue = dValue + (dValue * (dr_Data(0).Item("BEMarkup") / 100))
                        End If

                        dValue = dValue + (dValue * (dr_Data(0).Item("BETax1_Rate") / 100)) + (dValue * (dr_Data(0).Item("BETax2_Rate") / 100)) + (dValue * (dr_Data(0).Item("BETax3_Rate") / 100))

                        fp_SetTemplateCellValue("GridExpense", i, "txtAmtExp", dValue)         'Writes sum of amounts calculated using DR rows to the template column in grid row
                    Next
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes a currency amount into a named text box in one row of a named grid, formatted to the
    ''' session's decimal count. The grid is found on the page by its ID, and a row that lacks the
    ''' control is left as it is.
    ''' </summary>
    Private Sub fp_SetTemplateCellValue(ByVal gridname As String, ByVal rowID As Integer, ByVal controlName As String, ByVal value As Double)
        Dim tbx_ControlRef As TextBox
        ' The row is found by its index in the grid, as the numbering of generated control names depends on the host.
        tbx_ControlRef = CType(FindControl(gridname), DataGrid).Items(rowID).FindControl(controlName)
        If tbx_ControlRef IsNot Nothing Then
            ' For example, 118.8 with two decimals appears as $118.80 under a US culture.
            tbx_ControlRef.Text = FormatCurrency(value, CInt(Session("No_Decimals")))
        End If

    End Sub

    ''' <summary>
    ''' Mirrors fp_FillServiceGrid for BudgetExpense. It counts rows for the pager, binds and caches
    ''' the current page, then sums the amount of every expense line of the estimate into totalLab
    ''' and txtExpTotal, and finally fills the per-row amount column.
    ''' </summary>
    Private Sub fp_FillExpenseGrid()
        ' Display existing information about the Expense into the ExpenseGrid
        Dim total As Double = 0
        Dim totalcost As Double = 0
        Dim unit As Double = 0
        Dim cost As Double = 0
        Dim mu As Double = 0
        Dim tax1 As Double = 0
        Dim tax2 As Double = 0
        Dim tax3 As Double = 0

        Try
            ''---------paging coding starts here---------------
            Dim rCount As New OleDbCommand("Select COUNT(*) FROM BudgetExpense where BudgetID ='" & ddEstimateId.SelectedValue.ToString.Replace("'", "''") & "';", Session("cnGlobal"))
            Dim nCount As Integer
            If Not IsDBNull(rCount.ExecuteScalar) Then
                nCount = rCount.ExecuteScalar()
            End If
            rCount.Dispose()

            ' As in the service grid, the full count sizes the pager while only the current page
            ' is bound.
            GridExpense.VirtualItemCount = nCount
            ''----------paging coding ends here-----------------

            sSql = "Select BEID, ExpID,BEDescription,BEUnits,BEAmt,BEMarkup,BETax1_Rate,BETax2_Rate,BETax3_Rate,PercentComplete from BudgetExpense where BudgetID ='" & ddEstimateId.SelectedValue.ToString.Replace("'", "''") & "'"
            ' Saved without ORDER BY for GridExpense_SortCommand to reuse.
            Session("ls_EstExpSql") = sSql
            If Session("fs_EstExpOrderBy") <> "" Then
                sSql = sSql & Session("fs_EstExpOrderBy")
            Else
                sSql = sSql + " ORDER BY LastUpdated DESC"
            End If
            dt = gf_GetDataTable(Session("cnGlobal"), sSql, GridExpense.CurrentPageIndex, 10, Session("MaximumRecords"), False)
            Session("EstimateExpTb") = dt
            BindGrid(GridExpense, dt)
            ' Get the Expense from the BudgetExpense which is used to display the data in the fields during the edit Mode
            sSql = "Select BEUnits,BEAmt,BEMarkup,BETax1_Rate,BETax2_Rate,BETax3_Rate from BudgetExpense where BudgetID ='" & ddEstimateId.SelectedValue.ToString.Replace("'", "''") & "'"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            dreader = cmd.ExecuteReader()
            While dreader.Read
                unit = CDbl(dreader("BEUnits") & "")
                cost = CDbl(dreader("BEAmt") & "")
                mu = CDbl(dreader("BEMarkup") & "")
                tax1 = CDbl(dreader("BETax1_Rate") & "")
                tax2 = CDbl(dreader("BETax2_Rate") & "")
                tax3 = CDbl(dreader("BETax3_Rate") & "")
                Dim resmu As Double
                Dim restax1 As Double
                Dim restax2 As Double
                Dim restax3 As Double
                If Not IsDBNull(mu) Then
                    resmu = mu / 100
                End If
                If Not IsDBNull(tax1) Then
                    restax1 = tax1 / 100
                End If
                If Not IsDBNull(tax2) Then
                    restax2 = tax2 / 100
                End If
                If Not IsDBNull(tax3) Then
                    restax3 = tax3 / 100
                End If

                ' Markup multiplies the base, then the three tax rates are added together and
                ' applied once to the marked-up amount: 3 units at 20 with a 25% markup and taxes
                ' of 8% and 2% give 60 × 1.25 × 1.10 = 82.50.
                totalcost = unit * cost * (1 + resmu) * (1 + restax1 + restax2 + restax3)

                total = total + totalcost
            End While
            totalLab = total
            txtExpTotal.Text = Format(total, "currency")
            fp_FillAmtGridColumn("Expenses")
        Catch
        Finally
            If Not dreader Is Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The new index must be set before the fill, because fp_FillExpenseGrid reads CurrentPageIndex
    ''' to fetch the page; errors are swallowed.
    ''' </summary>
    Protected Sub GridExpense_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.Ui.webcontrols.DataGridPageChangedEventArgs) Handles GridExpense.PageIndexChanged
        Try
            GridExpense.CurrentPageIndex = e.NewPageIndex
            fp_FillExpenseGrid()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enters Edit Expense mode for the clicked row. Save is disabled and Cancel enabled, since an
    ''' existing row is changed through Update. The row's BEID is stored in session before its
    ''' values are loaded into the editor.
    ''' </summary>
    Private Sub GridExpense_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridExpense.SelectedIndexChanged
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        fp_ShowHideControls()
        Session("EstimateMode") = "Edit Expense"
        Session("BEID") = GridExpense.SelectedItem.Cells(0).Text
        ' this method is given to show the values in the text box to edit about a Expense when we select the row in the  Grid and click on it
        sSql = "Select * from BudgetExpense where BEID ='" & Replace(Session("BEID") & "", "'", "''") & "'"
        ' If no row matches the stored BEID, the editor keeps whatever it held.
        cmd = New OleDbCommand(sSql, Session("cnGlobal"))
        Try
            dreader = cmd.ExecuteReader()
            While dreader.Read
                txtExp.Text = (dreader("ExpID") & "")
                txtDesc.Text = (dreader("BEDescription") & "")
                txtUnit.Text = (dreader("BEUnits") & "")
                txtCost.Text = (dreader("BEAmt") & "")
                txtMU.Text = (dreader("BEMarkup") & "")
                txtTax1.Text = (dreader("BETax1_Rate") & "")
                txtTax2.Text = (dreader("BETax2_Rate") & "")
                txtTax3.Text = (dreader("BETax3_Rate") & "")
                txtDone.Text = (dreader("PercentComplete") & "")
            End While
            Dim resmuitem As Double
            Dim restax1item As Double
            Dim restax2item As Double
            Dim restax3item As Double
            If Not txtMU.Text = "" Then
                resmuitem = CDbl(txtMU.Text) / 100
            Else
                resmuitem = 0
            End If

            If Not (txtTax1.Text = "") Then
                restax1item = CDbl(txtTax1.Text) / 100
            Else
                restax1item = 0
            End If

            If Not (txtTax2.Text = "") Then
                restax2item = CDbl(txtTax2.Text) / 100
            Else
                restax2item = 0
            End If

            If Not (txtTax3.Text = "") Then
                restax3item = CDbl(txtTax3.Text) / 100
            Else
                restax3item = 0
            End If

            ' The add-expense controls stay available so the user can leave edit mode and start a
            ' new expense.
            imgaddExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
            lnkAddNewExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
            lnkExpenses.Enabled = True

        Catch ex As Exception
        Finally
            If Not dreader Is Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Same paging flow as the expense grid: the index is set first because fp_FillServiceGrid
    ''' reads it to fetch the page.
    ''' </summary>
    Protected Sub gridService_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.Ui.webcontrols.DataGridPageChangedEventArgs) Handles gridService.PageIndexChanged
        ' used for the paging purpose
        Try
            gridService.CurrentPageIndex = e.NewPageIndex
            fp_FillServiceGrid()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The activity version of GridExpense_SelectedIndexChanged: it sets Edit Activity mode, stores
    ''' the BAID in session, and loads the row's activity, description, hours, rate and percent
    ''' complete into the editor.
    ''' </summary>
    Private Sub gridService_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridService.SelectedIndexChanged
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        fp_ShowHideControls()
        Session("EstimateMode") = "Edit Activity"
        ' this method is given to show the values in the text box to edit about a service when we select the row in the  Grid and click on it
        Session("BAID") = gridService.SelectedItem.Cells(0).Text
        sSql = "Select * from BudgetActivity where BAID ='" & Replace(Session("BAID") & "", "'", "''") & "' "
        cmd = New OleDbCommand(sSql, Session("cnGlobal"))
        Try
            dreader = cmd.ExecuteReader()
            While dreader.Read
                txtact.Text = (dreader("ActivityID") & "")
                txtDesc.Text = (dreader("BADescription") & "")
                txtHrs.Text = (dreader("BAHours") & "")
                txtRate.Text = (dreader("BARate") & "")
                txtDone.Text = (dreader("PercentComplete") & "")

            End While
            imgaddAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
            lnkAddNewAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
            lnkservices.Enabled = True
        Catch ex As Exception
        Finally
            If Not dreader Is Nothing Then
                dreader.Close()
                dreader = Nothing
            End If
        End Try

    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()

    End Sub
    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()

    End Sub
    ''' <summary>
    ''' Clears this page's session state and the mode, then registers a client script call to
    ''' LogoutNavigator that runs when the response reaches the browser; there is no server-side
    ''' redirect.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        dt = Nothing
        fp_KillSessionVariables()
        Session("EstimateMode") = ""
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    ''' <summary>
    ''' Removes the mode, the selected row IDs, the sort memory, the base queries, the cached grid
    ''' pages and the permission flags listed here, so the next visit rebuilds them on its first
    ''' load instead of reusing this visit's state.
    ''' </summary>
    Private Sub fp_KillSessionVariables()
        Session.Remove("fs_EstExpOrderBy")
        Session.Remove("fs_EstServOrderBy")
        Session.Remove("ls_EstServSql")
        Session.Remove("ls_EstExpSql")
        Session.Remove("EstimateMode")
        Session.Remove("BEID")
        Session.Remove("BAID")
        Session.Remove("EstGridExp_LastSortField")
        Session.Remove("EstGridExp_LastSortOrder")
        Session.Remove("EstGridServ_LastSortOrder")
        Session.Remove("EstGridServ_LastSortOrder")
        Session.Remove("AllowToUse_Estimate")
        Session.Remove("AllowUpdate_Estimate")
        Session.Remove("AllowDelete_Estimate")
        Session.Remove("DeleteRow_Estimate")
        Session.Remove("AllowReadUpdateDelete_Estimate")
        Session.Remove("AllowPrint_Estimate")
        Session.Remove("AllowUpdateApproved_Estimate")
        Session.Remove("EstimateServTb")
        Session.Remove("EstimateExpTb")

    End Sub
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_UpdateEstimate()
    End Sub
    Private Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_UpdateEstimate()
    End Sub
    ''' <summary>
    ''' Writes the header fields to the Budget row and, in an edit mode, the selected activity or
    ''' expense row. It then refreshes both grids and the totals and returns to add mode for the
    ''' visible grid. In a New mode only the header is written. Any exception shows one generic
    ''' alert and skips the refresh.
    ''' </summary>
    Private Sub fp_UpdateEstimate()

        ' Update the Estimate table and also for Activity and Expenses
        '' Draw the UPdate transsct for Estimate table
        Dim s_Error As String
        Dim Approved As Short

        Try
            ' With no estimate selected nothing is written and a fixed alert is shown.
            If ddEstimateId.SelectedValue = "" Then
                s_Error = "You can not Update without " & Session("Estimate_CustomLabel") & "ID "
                Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('No Estimate Selected');</script>")
            Else

                ' A checked approval box is stored as -1 and a cleared one as 0, the values
                ' fp_SelectEstimateDetails reads back into chkApprove.
                If chkApprove.Checked = True Then
                    Approved = -1
                Else
                    Approved = 0
                End If
                If txtDone.Text = "" Then
                End If
                ' Update the data in the  Estimate table in the database
                If txtMiscAmt.Text = "" Then
                    ' An empty misc amount is written as 0, and the box also shows 0 afterwards.
                    txtMiscAmt.Text = 0
                End If
                ' The header update runs before the row checks below, so it is already saved when
                ' a missing activity or expense ID ends the method early.
                sSql = "UPDATE Budget SET BudgetGroupDesc='" & txEstimateDesc.Text.Replace("'", "''") & "',EmployeeID ='" & txtcreatedby.Text.Trim().Replace("'", "''") & "',Status='" & ddStatus.SelectedValue.Replace("'", "''") & "',IsLocked =" & Approved & ",BudgetMiscAmt =" & gf_ConvertNumToUSDecimal(txtMiscAmt.Text) & " WHERE BudgetID ='" & ddEstimateId.SelectedValue.Replace("'", "''") & "'"
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                cmd.ExecuteNonQuery()

                ' To update the data in the Budget Activity grid and Expense grid 
                If Session("EstimateMode") = "Edit Activity" Then
                    ' Edit Activity is set only by selecting a gridService row, so the selected
                    ' row's first cell gives the BAID being updated.
                    Dim strActivity As String = gridService.SelectedItem.Cells(0).Text
                    If txtact.Text = "" Then
                        s_Error = "You must enter a value for " & Session("Activity_CustomLabel") & "ID. "
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('" & s_Error & "');</script>")
                        Exit Sub
                    End If
                    ' Draw the update about the activty in the Budget Activity table
                    If txtDone.Text.Trim = "" Then
                        ' A blank percent-complete box leaves PercentComplete out of the SET list,
                        ' so the stored value stays unchanged. The ID is wrapped in braces the
                        ' same way fp_SaveActivityExpense writes new IDs.
                        sSql = "UPDATE BudgetActivity SET ActivityID='" & txtact.Text.Trim.Replace("'", "''") & "',BADescription='" & txtDesc.Text.Replace("'", "''") & "',BAHours=" & gf_ConvertNumToUSDecimal(txtHrs.Text) & ",BARate=" & gf_ConvertNumToUSDecimal(txtRate.Text) & " WHERE BAID ='{" & strActivity.Replace("'", "''") & "}'"
                    Else
                        sSql = "UPDATE BudgetActivity SET ActivityID='" & txtact.Text.Trim.Replace("'", "''") & "',BADescription='" & txtDesc.Text.Replace("'", "''") & "',BAHours=" & gf_ConvertNumToUSDecimal(txtHrs.Text) & ",BARate=" & gf_ConvertNumToUSDecimal(txtRate.Text) & ",PercentComplete =" & gf_ConvertNumToUSDecimal(txtDone.Text) & " WHERE BAID ='{" & strActivity.Replace("'", "''") & "}'"
                    End If

                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.ExecuteNonQuery()

                ElseIf Session("EstimateMode") = "Edit Expense" Then
                    ' As with activities, the selected GridExpense row's first cell gives the
                    ' BEID.
                    Dim strExpense As String = GridExpense.SelectedItem.Cells(0).Text
                    If txtExp.Text = "" Then
                        Dim strError As String = "You must enter a value for " & Session("EC_CustomLabel") & " ID."
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('" & strError & "');</script>")
                        Exit Sub
                    End If

                    ' Draw the update about the Expense in the BudgetExpense table

                    If txtUnit.Text = "" Then
                        ' Blank numeric boxes become 0 before conversion so every SET clause gets
                        ' a number; the 0 also stays visible in the box.
                        txtUnit.Text = 0
                    End If
                    If txtCost.Text = "" Then
                        txtCost.Text = 0
                    End If
                    If txtMU.Text = "" Then
                        txtMU.Text = 0
                    End If
                    If txtTax1.Text = "" Then
                        txtTax1.Text = 0
                    End If
                    If txtTax2.Text = "" Then
                        txtTax2.Text = 0
                    End If

                    If txtTax3.Text = "" Then
                        txtTax3.Text = 0
                    End If


                    If txtDone.Text.Trim = "" Then
                        sSql = "UPDATE BudgetExpense SET ExpID='" & txtExp.Text.Trim.Replace("'", "''") & "',BEDescription='" & txtDesc.Text.Replace("'", "''") & "',BEUnits=" & gf_ConvertNumToUSDecimal(txtUnit.Text) & ",BEAmt=" & gf_ConvertNumToUSDecimal(txtCost.Text) & ",BEMarkup=" & gf_ConvertNumToUSDecimal(txtMU.Text) & ",BETax1_Rate=" & gf_ConvertNumToUSDecimal(txtTax1.Text) & ",BETax2_Rate=" & gf_ConvertNumToUSDecimal(txtTax2.Text) & ",BETax3_Rate=" & gf_ConvertNumToUSDecimal(txtTax3.Text) & " WHERE BEID ='{" & strExpense.Replace("'", "''") & "}'"
                    Else
                        sSql = "UPDATE BudgetExpense SET ExpID='" & txtExp.Text.Trim.Replace("'", "''") & "',BEDescription='" & txtDesc.Text.Replace("'", "''") & "',BEUnits=" & gf_ConvertNumToUSDecimal(txtUnit.Text) & ",BEAmt=" & gf_ConvertNumToUSDecimal(txtCost.Text) & ",BEMarkup=" & gf_ConvertNumToUSDecimal(txtMU.Text) & ",BETax1_Rate=" & gf_ConvertNumToUSDecimal(txtTax1.Text) & ",BETax2_Rate=" & gf_ConvertNumToUSDecimal(txtTax2.Text) & ",BETax3_Rate=" & gf_ConvertNumToUSDecimal(txtTax3.Text) & ",PercentComplete=" & gf_ConvertNumToUSDecimal(txtDone.Text) & " WHERE BEID ='{" & strExpense.Replace("'", "''") & "}'"
                    End If

                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.ExecuteNonQuery()
                End If
                '~~~ Refill GRidS WITH UPDATED DATA~~''

                fp_FillServiceGrid()
                ' After each refill the selection is cleared so the edited row no longer appears
                ' chosen; the grand total is then recomputed from the new sums.
                gridService.SelectedIndex = -1
                fp_FillExpenseGrid()
                GridExpense.SelectedIndex = -1
                Dim total As Double
                total = (totalExp + Convert.ToDouble(txtMiscAmt.Text.Replace("$", "")) + totalLab)

                txtTotal.Text = Format(total, "currency")
                txtMiscAmt.Text = Format(txtMiscAmt.Text, "currency")
                ' An empty mode makes the add method below clear the editor fields.
                Session("EstimateMode") = ""
                ' A hidden expense grid means the activity tab was showing, so its add mode
                ' resumes; otherwise the expense add mode resumes.
                If GridExpense.Visible = False Then
                    fp_AddActivity()
                Else
                    fp_AddExpense()
                End If
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('The changes could not be saved.');</script>")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try

    End Sub
    Private Sub lnkAddNewAct_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAddNewAct.Click
        fp_CancelEst()
        fp_AddActivity()
    End Sub
    ''' <summary>
    ''' Puts the page into New Activity mode: shows gridService and the activity fields, enables
    ''' Save and Cancel, disables the add-activity controls, and refills the grid. Fields are
    ''' cleared only when the mode was empty, so Page_Load's call on each postback keeps text typed
    ''' in this mode. Save and add-expense also need chkApprove to be enabled, which
    ''' fp_SelectEstimateDetails turns off for a locked estimate.
    ''' </summary>
    Private Sub fp_AddActivity()
        lnkservices.Enabled = False
        lnkExpenses.Enabled = True
        If Session("EstimateMode") = "" Then
            txtact.Text = ""
            txtDesc.Text = ""
            txtHrs.Text = ""
            txtRate.Text = ""
            txtDone.Text = ""

        End If
        lnkAddNewAct.Enabled = False
        lnkAddNewExp.Enabled = CBool(Session("AllowUpdate_Estimate")) And chkApprove.Enabled
        lnkservices.Enabled = False
        lnkExpenses.Enabled = True
        imgaddAct.Enabled = False
        imgaddExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
        gridService.Visible = True
        GridExpense.Visible = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        Session("EstimateMode") = "New Activity"
        cmdSave.Enabled = CBool(Session("AllowUpdate_Estimate")) And chkApprove.Enabled
        lnkSave.Enabled = CBool(Session("AllowUpdate_Estimate")) And chkApprove.Enabled
        fp_ShowHideControls()
        fp_FillServiceGrid()
    End Sub
    Private Sub lnkAddNewExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAddNewExp.Click
        fp_CancelEst()
        fp_AddExpense()
    End Sub
    ''' <summary>
    ''' The expense version of fp_AddActivity. It enables the services link and disables the
    ''' expenses link, a state that fp_SaveActivityExpense reads to tell which tab is active. Unlike
    ''' fp_AddActivity it leaves txtDone as it is.
    ''' </summary>
    Private Sub fp_AddExpense()
        lnkservices.Enabled = True
        lnkExpenses.Enabled = False
        If Session("EstimateMode") = "" Then
            txtExp.Text = ""
            txtDesc.Text = ""
            txtUnit.Text = ""
            txtCost.Text = ""
            txtMU.Text = ""
            txtTax1.Text = ""
            txtTax2.Text = ""
            txtTax3.Text = ""

        End If
        lnkAddNewAct.Enabled = CBool(Session("AllowUpdate_Estimate")) And chkApprove.Enabled
        lnkAddNewExp.Enabled = False
        imgaddAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
        imgaddExp.Enabled = False
        gridService.Visible = False
        GridExpense.Visible = True
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        Session("EstimateMode") = "New Expense"
        cmdSave.Enabled = CBool(Session("AllowUpdate_Estimate")) And chkApprove.Enabled
        lnkSave.Enabled = CBool(Session("AllowUpdate_Estimate")) And chkApprove.Enabled
        fp_ShowHideControls()
        fp_FillExpenseGrid()
    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveActivityExpense()
    End Sub
    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveActivityExpense()
    End Sub
    ''' <summary>
    ''' Inserts a new activity or expense row for the selected estimate, as the mode dictates. It
    ''' then refreshes both grids at page 0, recomputes the totals, and returns to add mode on the
    ''' tab that was active. A missing ID or a failed insert alerts and exits before the refresh; in
    ''' any other mode nothing is inserted, but the refresh still runs.
    ''' </summary>
    Private Sub fp_SaveActivityExpense()
        ' For add the new row of information in the Activity grid and Expense grid
        ' Initialise the parameters

        Dim s_Error As String
        Dim CurDate As String

        If ddEstimateId.SelectedValue <> "" Then
            ' The server's current time is converted to UTC and formatted by MakeUSDATE. The SQL
            ' provider receives it as a quoted string literal, and the other provider as a #...#
            ' date literal.
            CurDate = MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True)
            If Session("gs_DataProvider").toUpper = "SQL" Then
                CurDate = "'" & CurDate & "'"
            Else
                CurDate = "#" & CurDate & "#"
            End If

            If txtDone.Text = "" Then
            End If

            '' New Service Mode
            If Session("EstimateMode") = "New Activity" Then
                If txtact.Text = "" Then
                    s_Error = "You must enter a value for " & Session("Activity_CustomLabel") & "ID. "
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('" & s_Error & "');</script>")
                    Exit Sub
                End If
                ' Insert the data in the Budget Activity table in the database
                Dim myGuid As Guid = Guid.NewGuid
                ' A fresh GUID is the new BAID. It is stored in braces so later updates and
                ' deletes can match it using the same '{...}' form around the grid cell text.
                Dim strActivity As String = myGuid.ToString
                Try
                    ' When percent complete is blank, the column is left out of the INSERT and the
                    ' row gets the column's default.
                    If txtDone.Text.Trim = "" Then
                        sSql = "INSERT INTO BudgetActivity(BAID,BudgetID,ActivityID,BADescription,BAHours,BARate,LastUpdated) values('{" & strActivity & "}','" & ddEstimateId.SelectedValue.Replace("'", "''") & "','" & txtact.Text.Replace("'", "''") & "','" & txtDesc.Text.Replace("'", "''") & "'," & gf_ConvertNumToUSDecimal(txtHrs.Text) & "," & gf_ConvertNumToUSDecimal(txtRate.Text) & "," & CurDate & ")"
                    Else
                        sSql = "INSERT INTO BudgetActivity(BAID,BudgetID,ActivityID,BADescription,BAHours,BARate,LastUpdated,PercentComplete) values('{" & strActivity & "}','" & ddEstimateId.SelectedValue.Replace("'", "''") & "','" & txtact.Text.Replace("'", "''") & "','" & txtDesc.Text.Replace("'", "''") & "'," & gf_ConvertNumToUSDecimal(txtHrs.Text) & "," & gf_ConvertNumToUSDecimal(txtRate.Text) & "," & CurDate & "," & gf_ConvertNumToUSDecimal(txtDone.Text) & ")"
                    End If
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))

                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    s_Error = "Unable to save the " & Session("Activity_CustomLabel") & "."
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('" & s_Error & "');</script>")
                    Exit Sub
                Finally
                    If Not cmd Is Nothing Then
                        cmd.Dispose()
                        cmd = Nothing
                    End If
                End Try
                '' New Expense Mode
            ElseIf Session("EstimateMode") = "New Expense" Then
                If txtExp.Text = "" Then
                    s_Error = "You must enter a value for " & Session("EC_CustomLabel") & "ID."
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('" & s_Error & "');</script>")
                    Exit Sub
                End If
                ' Insert the data in the Budget Expense table in the database
                Dim myGuid As Guid = Guid.NewGuid
                ' The new BEID is a fresh GUID stored in braces, the same as for activities.
                Dim strExpense As String = myGuid.ToString
                Try

                    If txtUnit.Text = "" Then
                        ' Blank expense numbers become 0 before the insert, as in
                        ' fp_UpdateEstimate.
                        txtUnit.Text = 0
                    End If
                    If txtCost.Text = "" Then
                        txtCost.Text = 0
                    End If
                    If txtMU.Text = "" Then
                        txtMU.Text = 0
                    End If
                    If txtTax1.Text = "" Then
                        txtTax1.Text = 0
                    End If
                    If txtTax2.Text = "" Then
                        txtTax2.Text = 0
                    End If

                    If txtTax3.Text = "" Then
                        txtTax3.Text = 0
                    End If


                    If txtDone.Text.Trim = "" Then
                        sSql = "INSERT INTO BudgetExpense(BEID,BudgetID,ExpID,BEDescription,BEUnits,BEAmt,BEMarkup,BETax1_Rate,BETax2_Rate,BETax3_Rate,LastUpdated) values('{" & strExpense & "}','" & ddEstimateId.SelectedValue.Replace("'", "''") & "','" & txtExp.Text.Trim.Replace("'", "''") & "','" & txtDesc.Text.Replace("'", "''") & "'," & gf_ConvertNumToUSDecimal(txtUnit.Text) & "," & gf_ConvertNumToUSDecimal(txtCost.Text) & "," & gf_ConvertNumToUSDecimal(txtMU.Text) & "," & gf_ConvertNumToUSDecimal(txtTax1.Text) & "," & gf_ConvertNumToUSDecimal(txtTax2.Text) & "," & gf_ConvertNumToUSDecimal(txtTax3.Text) & "," & CurDate & ")"
                    Else
                        sSql = "INSERT INTO BudgetExpense(BEID,BudgetID,ExpID,BEDescription,BEUnits,BEAmt,BEMarkup,BETax1_Rate,BETax2_Rate,BETax3_Rate,LastUpdated,PercentComplete) values('{" & strExpense & "}','" & ddEstimateId.SelectedValue.Replace("'", "''") & "','" & txtExp.Text.Trim.Replace("'", "''") & "','" & txtDesc.Text.Replace("'", "''") & "'," & gf_ConvertNumToUSDecimal(txtUnit.Text) & "," & gf_ConvertNumToUSDecimal(txtCost.Text) & "," & gf_ConvertNumToUSDecimal(txtMU.Text) & "," & gf_ConvertNumToUSDecimal(txtTax1.Text) & "," & gf_ConvertNumToUSDecimal(txtTax2.Text) & "," & gf_ConvertNumToUSDecimal(txtTax3.Text) & "," & CurDate & "," & gf_ConvertNumToUSDecimal(txtDone.Text) & ")"
                    End If

                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))

                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    s_Error = "Unable to save the " & Session("EC_CustomLabel") & "."
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('" & s_Error & "');</script>")
                    Exit Sub
                Finally
                    If Not cmd Is Nothing Then
                        cmd.Dispose()
                        cmd = Nothing
                    End If
                End Try
            End If
        Else
            ' Without a selected estimate only an alert is produced, and the grids below are still
            ' refreshed.
            s_Error = "You can not add " & Session("Activity_CustomLabel") & " without " & Session("Estimate_CustomLabel") & "ID"
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert message", "<script language = javascript> alert('" & s_Error & "');</script>")
        End If
        'both grids need to show data
        gridService.CurrentPageIndex = 0
        ' Both grids return to page 0 with no selection and are fetched again, which also
        ' refreshes the two sums used for the total.
        gridService.SelectedIndex = -1
        fp_FillServiceGrid()
        GridExpense.CurrentPageIndex = 0
        GridExpense.SelectedIndex = -1
        fp_FillExpenseGrid()

        Dim total As Double
        ' Here the misc amount passes through gf_ConvertNumToUSDecimal and then Val, which reads
        ' leading numeric characters into a number.
        total = (totalLab + Val(gf_ConvertNumToUSDecimal(txtMiscAmt.Text)) + totalExp)
        txtTotal.Text = Format(total, "currency")

        cmdSave.Enabled = False
        lnkSave.Enabled = False
        imgaddAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
        imgaddExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
        lnkAddNewAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
        lnkAddNewExp.Enabled = CBool(Session("AllowUpdate_Estimate"))

        ' An empty mode lets the add method reset the editor. fp_AddActivity leaves lnkservices
        ' disabled and fp_AddExpense enables it, so its state chooses the tab to return to.
        Session("EstimateMode") = ""
        If lnkservices.Enabled = False Then
            fp_AddActivity()
        Else
            fp_AddExpense()
        End If

    End Sub
    ''' <summary>
    ''' Deletes the selected row, empties the mode, and re-enters add mode for whichever grid is
    ''' visible, which also clears the editor; lnkDelete_Click repeats the same steps.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteActivityExpense()
        Session("EstimateMode") = ""
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub
    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteActivityExpense()
        Session("EstimateMode") = ""
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub
    ''' <summary>
    ''' In an edit mode, deletes the selected grid row from BudgetExpense or BudgetActivity by the
    ''' brace-wrapped ID in the row's first cell, then fetches that grid again from page 0 with no
    ''' selection. In any other mode it only asks the user to select a row.
    ''' </summary>
    Private Sub fp_DeleteActivityExpense()
        Dim strEstimate As String

        Try
            ' To delete the Activity in the BudgetActivity table or the Expense from the BudgetExpense Table 
            ' delete current row in activity or expense
            If Session("EstimateMode") = "Edit Expense" Then
                ' A row whose first cell is empty is skipped without a message.
                If GridExpense.SelectedItem.Cells(0).Text <> "" Then
                    strEstimate = GridExpense.SelectedItem.Cells(0).Text
                    sSql = "Delete from BudgetExpense where BEID ='{" & strEstimate.ToString.Replace("'", "''") & "}'"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.ExecuteNonQuery()
                    ' Refill the ExpenseGrid for the information after deleting the row from the GridExpense
                    GridExpense.CurrentPageIndex = 0
                    GridExpense.SelectedIndex = -1
                    fp_FillExpenseGrid()
                End If
            ElseIf Session("EstimateMode") = "Edit Activity" Then
                If gridService.SelectedItem.Cells(0).Text <> "" Then
                    strEstimate = gridService.SelectedItem.Cells(0).Text
                    sSql = "Delete from BudgetActivity where BAID  ='{" & strEstimate.ToString.Replace("'", "''") & "}'"

                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.ExecuteNonQuery()
                    ' Refill the Gridservice for the information after deleting the row from the ServiceGrid
                    gridService.CurrentPageIndex = 0
                    gridService.SelectedIndex = -1
                    fp_FillServiceGrid()
                End If

            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript> alert('Please Select a Row to Delete.'); </script>")
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript> alert('The selected row could not be deleted.'); </script>")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
            strEstimate = Nothing
        End Try
    End Sub
    ' Delete function for the Estimate 
    Private Sub fp_DeleteEstimate()
        ' The ID is captured first because fp_FillCombos rebinds ddEstimateId after the header
        ' delete; the activity and expense deletes must use the captured ID, not the list's new
        ' selection.
        Dim EstimateID As String = ddEstimateId.SelectedValue
        Try
            ' delete the budget with it's services and expenses
            sSql = "Delete from budget where BudgetID='" & EstimateID.Replace("'", "''") & "'"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.ExecuteNonQuery()
            ' The rebind drops the deleted ID, so the grid refills and fp_SelectEstimateDetails
            ' below show whatever estimate the list now selects.
            fp_FillCombos()
            sSql = "Delete from BudgetActivity where BudgetID='" & EstimateID.Replace("'", "''") & "'"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.ExecuteNonQuery()
            gridService.CurrentPageIndex = 0
            gridService.SelectedIndex = -1
            fp_FillServiceGrid()

            sSql = "Delete from BudgetExpense where BudgetID='" & EstimateID.Replace("'", "''") & "'"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.ExecuteNonQuery()
            GridExpense.CurrentPageIndex = 0
            GridExpense.SelectedIndex = -1
            fp_FillExpenseGrid()
            txtDesc.Text = ""
            fp_SelectEstimateDetails()

        Catch ex As Exception
            ' A failure at any step skips the remaining steps, so only some of the header,
            ' activity and expense deletes may have run when this alert appears.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript> alert('The estimate could not be fully deleted.'); </script>")
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
    End Sub
    Private Sub cmdDeletEstimate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDeletEstimate.Click
        fp_DeleteEstimate()
        gridService.SelectedIndex = -1
    End Sub
    Private Sub lnkDeleteEstimate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDeleteEstimate.Click
        fp_DeleteEstimate()
        gridService.SelectedIndex = -1
    End Sub
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        gp_OpenReport("Estimate Details", Session, Me.Page, True, False)
    End Sub
    Private Sub lnkPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Estimate Details", Session, Me.Page, True, False)
    End Sub
    ''' <summary>
    ''' Accepts a sort expression only when it matches, with a case-sensitive ordinal comparison,
    ''' the non-empty SortExpression of one of the grid's own columns; a null or empty input returns
    ''' False. Both sort handlers use it before the expression is put into SQL and into the saved
    ''' settings.
    ''' </summary>
    Private Function fp_IsGridSortField(ByVal grid As DataGrid, ByVal sortField As String) As Boolean
        If sortField Is Nothing OrElse sortField = "" Then
            Return False
        End If
        For Each col As DataGridColumn In grid.Columns
            If col.SortExpression <> "" AndAlso String.Equals(col.SortExpression, sortField, StringComparison.Ordinal) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Toggles or starts the expense grid's sort, rebinds the first page of sorted data, fills the
    ''' amount column again, and saves the order as the user's setting so Page_Load applies it on
    ''' the next first load.
    ''' </summary>
    Private Sub GridExpense_SortCommand(ByVal source As Object, ByVal e As System.Web.Ui.WebControls.DataGridSortCommandEventArgs) Handles GridExpense.SortCommand
        Dim SortExp As String

        If Not fp_IsGridSortField(GridExpense, e.SortExpression) Then
            Exit Sub
        End If

        ' Clicking the column sorted last flips its direction, and any other column starts
        ' ascending: a first click on ExpID gives "ExpID ASC", a second gives "ExpID DESC", and a
        ' click on another column gives that column ASC.
        If Session("EstGridExp_LastSortField") = e.SortExpression.ToString Then

            If Session("EstGridExp_LastSortOrder") = "ASC" Then
                ' descending order
                SortExp = e.SortExpression.ToString + " DESC"
                Session("EstGridExp_LastSortOrder") = "DESC"
            Else
                'Ascending order
                SortExp = e.SortExpression.ToString + " ASC"
                Session("EstGridExp_LastSortOrder") = "ASC"
            End If
        Else
            SortExp = e.SortExpression.ToString & " ASC"
            Session("EstGridExp_LastSortOrder") = "ASC"
        End If

        ' Build the SQL Order By clause and save it in a session variable for 
        ' later clicks.  The grid will sort itself when it does a Fill, because
        ' we're giving it an expression to sort by.
        Session("fs_EstExpOrderBy") = " ORDER BY " + SortExp
        ' The base query saved by the last fill has no ORDER BY, so the new clause is simply
        ' appended to it.
        sSql = Session("ls_EstExpSql") & Session("fs_EstExpOrderBy") & ";"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 0, 10, Session("MaximumRecords"), True)
        BindGrid(GridExpense, dt)
        fp_FillAmtGridColumn("Expenses")
        ' Stored for the next click's toggle.
        Session("EstGridExp_LastSortField") = e.SortExpression.ToString
        GridExpense.SelectedIndex = -1
        ' Saved for the upper-cased user under ESTEXP_GRID_SORTFLD, the key Page_Load reads on
        ' first load. The stored value already carries ASC or DESC.
        gf_WriteSettings(Session("cnGlobal"), "ESTEXP_GRID_SORTFLD", SortExp, True, Session("gs_UserID").ToUpper())
    End Sub
    ''' <summary>
    ''' Same toggle and rebind as GridExpense_SortCommand, using the service grid's session keys,
    ''' base query and ESTSERV_GRID_SORTFLD setting.
    ''' </summary>
    Private Sub gridService_SortCommand(ByVal source As Object, ByVal e As System.Web.Ui.WebControls.DataGridSortCommandEventArgs) Handles gridService.SortCommand
        Dim SortExp As String

        If Not fp_IsGridSortField(gridService, e.SortExpression) Then
            Exit Sub
        End If

        If Session("EstGridServ_LastSortField") = e.SortExpression.ToString Then

            If Session("EstGridServ_LastSortOrder") = "ASC" Then
                ' descending order
                SortExp = e.SortExpression.ToString + " DESC"
                Session("EstGridServ_LastSortOrder") = "DESC"
            Else
                'Ascending order
                SortExp = e.SortExpression.ToString + " ASC"
                Session("EstGridServ_LastSortOrder") = "ASC"
            End If
        Else
            SortExp = e.SortExpression.ToString & " ASC"
            Session("EstGridServ_LastSortOrder") = "ASC"
        End If

        ' Build the SQL Order By clause and save it in a session variable for 
        ' later clicks.  The grid will sort itself when it does a Fill, because
        ' we're giving it an expression to sort by.
        Session("fs_EstServOrderBy") = " ORDER BY " + SortExp
        sSql = Session("ls_EstServSql") & Session("fs_EstServOrderBy") & ";"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 0, 10, Session("MaximumRecords"), True)
        BindGrid(gridService, dt)
        fp_FillAmtGridColumn("Services")
        Session("EstGridServ_LastSortField") = e.SortExpression.ToString
        gridService.SelectedIndex = -1
        gf_WriteSettings(Session("cnGlobal"), "ESTSERV_GRID_SORTFLD", SortExp, True, Session("gs_UserID").ToUpper())
    End Sub
    ''' <summary>
    ''' Drops the mode and selection, then re-enters add mode on the visible grid, which clears the
    ''' editor; lnkCancel_Click does the same.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_CancelEst()
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub
    Private Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_CancelEst()
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub
    ''' <summary>
    ''' Leaves any mode. Save and Cancel are disabled, both grid selections are cleared, and New is
    ''' enabled again according to permission.
    ''' </summary>
    Public Sub fp_CancelEst()

        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = CBool(Session("AllowAddNew_Estimate"))
        lnkNew.Enabled = CBool(Session("AllowAddNew_Estimate"))
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        gridService.SelectedIndex = -1
        GridExpense.SelectedIndex = -1
        ' In a New mode, the add controls for that kind are enabled again according to the update
        ' flag; in an edit mode they are left as they are.
        If Session("EstimateMode") = "New Expense" Then
            imgaddExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
            lnkAddNewExp.Enabled = CBool(Session("AllowUpdate_Estimate"))
        ElseIf Session("EstimateMode") = "New Activity" Then
            lnkAddNewAct.Enabled = CBool(Session("AllowUpdate_Estimate"))
            imgaddAct.Enabled = CBool(Session("AllowUpdate_Estimate"))

        End If
        ' The mode is emptied last so the add method a caller runs next clears the editor fields.
        Session("EstimateMode") = ""
    End Sub

    Protected Sub lnkservices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkservices.Click
        fp_CancelEst()
        fp_AddActivity()
    End Sub

    ''' <summary>
    ''' Switches to the expense tab and swaps the two tab background images so Panel4 looks
    ''' selected.
    ''' </summary>
    Protected Sub lnkExpenses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkExpenses.Click
        fp_CancelEst()
        fp_AddExpense()
        Panel3.BackImageUrl = "../images_Navigator/Images2007/Tabs.gif"
        Panel4.BackImageUrl = "../images_Navigator/Images2007/TabSelected.gif"
    End Sub

    Protected Sub imgaddAct_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgaddAct.Click
        fp_CancelEst()
        fp_AddActivity()
    End Sub

    Protected Sub imgaddExp_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgaddExp.Click
        fp_CancelEst()
        fp_AddExpense()
    End Sub
    ''' <summary>
    ''' When the activity box changes on a postback, the Activity row with that ID fills the
    ''' description, hours and rate.
    ''' </summary>
    Protected Sub txtact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtact.TextChanged
        If txtact.Text.Trim() <> "" Then
            Try
                sSql = "Select * from Activity where ActivityID = '" & txtact.Text.Trim().Replace("'", "''") & "'"
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                dreader = cmd.ExecuteReader()
                While dreader.Read
                    txtDesc.Text = (dreader("ActivityDescription") & "")
                    txtHrs.Text = (dreader("AC_MinHours") & "")
                    txtRate.Text = (dreader("AC_BillRate") & "")
                End While
                ' Blank hours or rate become 0 so later conversions get a number; this also covers
                ' an unknown ID whose boxes were already empty.
                If txtHrs.Text = "" Then
                    txtHrs.Text = 0
                End If
                If txtRate.Text = "" Then
                    txtRate.Text = 0
                End If
                txtDone.Text = ""


            Catch ex As Exception
            Finally
                If Not dreader Is Nothing Then
                    dreader.Close()
                    dreader = Nothing
                End If
                cmd.Dispose()
                cmd = Nothing

            End Try


        End If
    End Sub
    ''' <summary>
    ''' Fills the expense editor from the Expense row with that ID: description, cost, markup and
    ''' the three tax rates.
    ''' </summary>
    Protected Sub txtExp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExp.TextChanged
        If txtExp.Text.Trim() <> "" Then
            Try
                sSql = "Select * from Expense where ExpID = '" & txtExp.Text.Trim().Replace("'", "''") & "'"
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                dreader = cmd.ExecuteReader()
                While dreader.Read
                    txtDesc.Text = (dreader("ExpDescription") & "")
                    txtCost.Text = (dreader("ExpCost") & "")
                    txtMU.Text = (dreader("ExpMarkup") & "")
                    txtTax1.Text = (dreader("Tax1_Rate") & "")
                    txtTax2.Text = (dreader("Tax2_Rate") & "")
                    txtTax3.Text = (dreader("Tax3_Rate") & "")

                End While
                ' Units reset to 1 and percent complete is cleared for each looked-up expense, and
                ' a blank cost becomes 0.
                txtUnit.Text = 1
                txtDone.Text = ""
                If txtCost.Text = "" Then
                    txtCost.Text = 0
                End If

                Dim resmu As Double
                If Not txtMU.Text = "" Then
                    resmu = CDbl(txtMU.Text) / 100
                Else
                    resmu = 0
                End If
                Dim restax1 As Double
                If Not txtTax1.Text = "" Then
                    restax1 = CDbl(txtTax1.Text) / 100
                Else
                    restax1 = 0
                End If
                Dim restax2 As Double
                If Not txtTax2.Text = "" Then
                    restax2 = CDbl(txtTax2.Text) / 100
                Else
                    restax2 = 0
                End If
                Dim restax3 As Double
                If Not txtTax3.Text = "" Then
                    restax3 = CDbl(txtTax3.Text) / 100
                Else
                    restax3 = 0
                End If


            Catch ex As Exception
            Finally
                If Not dreader Is Nothing Then
                    dreader.Close()
                    dreader = Nothing
                End If
                If Not cmd Is Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the conversion popup for the selected estimate. The ID is URL-encoded for the query
    ''' string and then JavaScript-string-encoded because it sits inside a single-quoted script
    ''' literal. With no estimate selected, only an alert is registered.
    ''' </summary>
    Protected Sub cmdConbudget_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdConbudget.Click
        If ddEstimateId.SelectedValue <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript> var Nwnd= window.open('../Estimate/ConvertEstimateToBudget.aspx?Estimateid=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(ddEstimateId.SelectedValue)) & "','CreateNewEstimateFromBudget','status=0,top=300,left=250,toolbar=0,height=275,scrollbars=0,resizable=0, width=405');Nwnd.focus(); </script>")
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript>alert('No Estimate to convert'); </script>")
        End If
    End Sub

    ''' <summary>
    ''' Link version of cmdConbudget_Click, with the same popup and the same encoding.
    ''' </summary>
    Protected Sub lnkCreatebudget_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCreatebudget.Click
        If ddEstimateId.SelectedValue <> "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript> var Nwnd=window.open('../Estimate/ConvertEstimateToBudget.aspx?Estimateid=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(ddEstimateId.SelectedValue)) & "','CreateNewEstimateFromBudget','status=0,top=300,left=250,toolbar=0,height=275,scrollbars=0,resizable=0, width=405');Nwnd.focus(); </script>")
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(Estimate), "Alert Message", "<script language=Javascript>alert('No Estimate to convert'); </script>")
        End If
    End Sub

    Protected Sub txtCost_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCost.TextChanged

    End Sub
#End Region

#Region "Page Postreader"
    ''' <summary>
    ''' Runs after all event handlers, so the links and handlers set here reflect the estimate,
    ''' status and selection the request ended with. List popups, lookup handlers, status-dependent
    ''' invoice and assign links, hover images and delete prompts are attached again on every
    ''' request.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        lnkbtnshowbudget.Attributes.Add("href", "javascript:OpenPage('../Budget/Budget.aspx','Budget')")
        ' Opening a list popup sets the Hidden2 element to 1 and passes the employee-control flag
        ' in the query string. The employee list at lstEmp does not set the flag.
        lstact.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=3&ReqObj=&CRul=True&reqtextbxName=txtact&flts=True&SkipEmployeeControl=" & Session("giEstimate_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        lstexp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=4&ReqObj=&CRul=True&reqtextbxName=txtExp&flts=True&SkipEmployeeControl=" & Session("giEstimate_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        lstEmp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&CRul=True&reqtextbxName=txtcreatedby&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")

        ' While Hidden2 is 1, focus returning to the box forces a postback, so a value now in the
        ' box reaches the server, where its TextChanged handler fills the related fields.
        txtact.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtact','');")
        txtExp.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtExp','');")
        txtact.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtact')")
        txtact.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        ' Browser autocomplete is turned off so its suggestions do not compete with the lstMatch
        ' list these key handlers use.
        txtact.Attributes.Add("autocomplete", "off")
        txtExp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtExp')")
        txtExp.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtExp.Attributes.Add("autocomplete", "off")
        txtcreatedby.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtcreatedby.Attributes.Add("autocomplete", "off")
        txtcreatedby.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcreatedby')")

        ' disable link invoice, create invoice, assign and assign buttons if budget is complete, else enable these buttons
        If (ddStatus.SelectedValue.Trim() = "Active") Then
            ' set the link for creating invoice and assign employees, asset and equipment hours
            lnkInvoice.Enabled = True
            cmdInvoice.Enabled = True
            cmdAssign.Enabled = True
            lnkAssign.Enabled = True
            ' The ID is URL-encoded for the query string, then JavaScript-string-encoded because
            ' it sits inside single-quoted script, and the four handlers below share it.
            Dim ls_EncodedID As String = HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(ddEstimateId.SelectedValue.Trim()))
            lnkInvoice.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Billing/ManualInvoice.aspx?EstimateID=" & ls_EncodedID & "','CreateInvoice','status=0,top=100,left=50,toolbar=0,scrollbars=1,resizable=1,width=900');Nwnd.focus();")
            cmdInvoice.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Billing/ManualInvoice.aspx?EstimateID=" & ls_EncodedID & "','CreateInvoice','status=0,top=100,left=50,toolbar=0,scrollbars=1,resizable=1,width=900');Nwnd.focus();return false;")
            cmdAssign.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=Estimate&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=100,left=50,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();return false;")
            lnkAssign.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=Estimate&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=100,left=50,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();")
        Else
            ' Any status other than Active disables invoicing and assignment, including an empty
            ' status when no estimate is loaded.
            lnkInvoice.Enabled = False
            cmdInvoice.Enabled = False
            cmdAssign.Enabled = False
            lnkAssign.Enabled = False
        End If
        'Images assign
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
        imgaddAct.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/addactivityglow.gif')")
        imgaddAct.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/addactivity.gif')")
        imgaddExp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/addexpenseglow.gif')")
        imgaddExp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/addexpense.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")
        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newbudgetglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/newbudget.gif')")
        cmdDeletEstimate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deletebudgetglow.gif')")
        cmdDeletEstimate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/deletebudget.gif')")
        cmdConbudget.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/estimateglow.gif')")
        cmdConbudget.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/estimate.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")
        cmdAssign.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newbudgetglow.gif')")
        cmdAssign.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/newbudget.gif')")
        cmdInvoice.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/estimateglow.gif')")
        cmdInvoice.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/estimate.gif')")
        lstact.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstact.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        lstexp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstexp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        lstEmp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstEmp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        ' The delete prompt is attached only when the list has estimates. Returning the confirm
        ' result cancels the postback when the user declines. With an empty list the handler is
        ' removed so no prompt appears.
        If ddEstimateId.Items.Count > 0 Then
            cmdDeletEstimate.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete This " & Session("Estimate_CustomLabel") & "?');return false;")
            lnkDeleteEstimate.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete This " & Session("Estimate_CustomLabel") & "?');return false;")
        Else
            cmdDeletEstimate.Attributes.Remove("onclick")
            lnkDeleteEstimate.Attributes.Remove("onclick")
        End If
    End Sub

#End Region

End Class
