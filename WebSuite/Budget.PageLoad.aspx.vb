' Gates the budget page on each request, then prepares its first view. Page_Load first checks that
' the session matches the one recorded at login and that the budget flag is set. On first load it
' turns a pipe-delimited permission string into session flags that enable or disable buttons,
' fills the lists, stores grid sort clauses, loads the selected budget, attaches client-side input
' and hover handlers, and applies custom labels. On postback it reloads only when a newly created
' budget ID is waiting in session. On every request it reruns the add-activity or add-expense
' setup chosen by the session's BudgetMode.
Imports System.Data.SqlClient
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports BQData
Imports BQControlData

Partial Public Class Budget
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Session("ID") is compared with the live session ID, so a missing or mismatched value
        ' counts as an expired login; Response.End stops the request so nothing below runs.
        If (Session("ID") <> Session.SessionID) Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Coarse page gate from a session flag; fp_BudgetSecurity applies the finer AllowToUse
        ' check on first load.
        If Session("MainSecurity_BUDGET") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' Copied on every request, postback or not, so the field always reflects the session's
        ' decimal setting.
        txtDecPlaces.Value = Session("No_Decimals")


        gp_AddGlobalClientVar(Me.Page)

        ' Order matters on first load: permissions set button states before fp_FillCombos and
        ' fp_SelectBudgetDetails, and the custom labels are applied after the grids have their
        ' columns.
        If Not Page.IsPostBack Then
            GridExpense.Visible = False
            gridService.Visible = True
            cmdCancel.Enabled = False
            lnkCancel.Enabled = False


            fp_BudgetSecurity(Session("gs_UserID").ToString())
            fp_FillCombos()

            ' Builds a complete ORDER BY clause from the user's saved sort field, passing ExpID
            ' (or ActivityID on the next line) as the default; if the default is used the result
            ' is "ORDER BY ExpID".
            Session("fs_BudgExpOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "BUDGEXP_GRID_SORTFLD", "ExpID", True, Session("gs_UserID").ToUpper)
            Session("fs_BudgServOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "BUDGSERV_GRID_SORTFLD", "ActivityID", True, Session("gs_UserID").ToUpper)

            fp_SelectBudgetDetails()
            HideShowCombos()
            fp_BudgetCustomLabel()
            fp_JavascriptValadation()
            ' Set only on first load; on postbacks the mode stays whatever was last stored in
            ' session, and that drives the branch at the end of Page_Load.
            Session("BudgetMode") = "New Activity"

            '=== If IsPostBack - was a new budget created? - added 2/9/05 ===
        Else
            ' Another step leaves NewBudgetID in session after creating a budget. The combos are
            ' refilled first so the new ID exists in the list before it is selected; a
            ' DropDownList rejects a SelectedValue it does not contain. The key is then cleared so
            ' the reload happens once.
            If Session("NewBudgetID") <> "" Then
                fp_FillCombos()
                ddBudgetId.SelectedValue = Session("NewBudgetID")
                fp_SelectBudgetDetails()
                Session("NewBudgetID") = ""
            End If
        End If

        ' Runs after the permission-based enabling, so with no budgets the add links stay disabled
        ' even for users allowed to update.
        If ddBudgetId.Items.Count < 1 Then
            lnkAddNewAct.Enabled = False
            lnkAddNewExp.Enabled = False

            imgaddAct.Enabled = False
            imgaddExp.Enabled = False


        End If

        ' Runs on every request, first load and postback alike, using the mode held in session.
        If Session("BudgetMode") = "New Activity" Then
            fp_AddActivity()

        ElseIf Session("BudgetMode") = "New Expense" Then
            fp_AddExpense()

        End If

    End Sub
    ''' <summary>
    ''' Fixes pixel widths on header fields, totals and the grid-tab entry fields by adding inline
    ''' width styles.
    ''' </summary>
    Private Sub fp_MacSettings()
        ddBudgetId.Style.Add("width", "190px")
        txtCreatedby.Style.Add("width", "185px")
        ddSFS.Style.Add("width", "190px")
        txtBudgetDesc.Style.Add("width", "200px")
        ddStatus.Style.Add("width", "200px")
        ddEFS.Style.Add("width", "200px")

        Label9.Style.Add("width", "134px")
        Label12.Style.Add("width", "134px")

        txtLabTotal.Style.Add("width", "96px")
        txtExpTotal.Style.Add("width", "96px")
        txtMiscAmt.Style.Add("width", "96px")
        txtTotal.Style.Add("width", "96px")

        lnkCreateEst.Style.Add("width", "38")

        'grid- tab 1
        txtEmp.Style.Add("width", "110px")
        ddEmpGroupId.Style.Add("width", "110px")
        txtact.Style.Add("width", "110px")
        ddAGID.Style.Add("width", "110px")
        txtDesc.Style.Add("width", "110px")
        txtDone.Style.Add("width", "110px")
        txtHrs.Style.Add("width", "110px")
        txtRate.Style.Add("width", "110px")
        txtMU.Style.Add("width", "110px")
        txtTax1.Style.Add("width", "110px")
        txtTax2.Style.Add("width", "110px")
        txtTax3.Style.Add("width", "110px")

        txtExp.Style.Add("width", "110px")
        ddXGID.Style.Add("width", "110px")
        txtUnit.Style.Add("width", "110px")
        txtCost.Style.Add("width", "110px")


    End Sub
    ''' <summary>
    ''' Attaches client-side handlers. Hours and rate recompute via amount() on blur, while units,
    ''' cost, markup and the three taxes recompute via totalcost(). Keypress filters restrict
    ''' numeric and text fields. The image buttons swap between normal and glow images on hover.
    ''' </summary>
    Private Sub fp_JavascriptValadation()

        txtHrs.Attributes.Add("onblur", "javascript:amount()")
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
        txtDone.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")
        txtDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtBudgetDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        txtMiscAmt.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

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

        cmdDeleteBudget.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deletebudgetglow.gif')")
        cmdDeleteBudget.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/deletebudget.gif')")

        cmdEstimate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/estimateglow.gif')")
        cmdEstimate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/estimate.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")

        cmdAssign.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newbudgetglow.gif')")
        cmdAssign.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/newbudget.gif')")

        cmdInvoice.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/estimateglow.gif')")
        cmdInvoice.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/estimate.gif')")

        lstEmp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lstEmp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        lnkactList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lnkactList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        lnkEmpList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lnkEmpList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        lnkExpList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        lnkExpList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        ' Returning false after DisplayHelp keeps the link from navigating or posting back.
        lnkHelp.Attributes.Add("onclick", "javascript: DisplayHelp('../webihelp/Management/budget.htm','false');return false;")
    End Sub
    ''' <summary>
    ''' Every permission starts as True and is narrowed only when security is on; the resulting
    ''' session flags then set the enabled state of the buttons and links at the end.
    ''' </summary>
    Private Sub fp_BudgetSecurity(ByVal UID As String)
        Dim lsb_secure As String
        Dim iIdx As Short
        Dim iJdx As Short
        ' Ten slots, one per permission position. Assigning the string "1" relies on VB's implicit
        ' conversion to the Byte value 1.
        Dim lvar_TimexpEntryItem(9) As Byte

        Session("AllowToUse_Budget") = True
        Session("AllowUpdate_Budget") = True
        Session("AllowDelete_Budget") = True
        Session("AllowAddNew_Budget") = True
        Session("DeleteRow_Budget") = True
        Session("AllowReadUpdateDelete_Budget") = True
        Session("AllowPrint_Budget") = True
        Session("AllowUpdateApproved_Budget") = True
        Session("giBudget_SkipEmployeeControl") = True

        For iIdx = 0 To 9
            lvar_TimexpEntryItem(iIdx) = "1"
        Next iIdx

        ' gf_GetSecuritySettings returns a pipe-delimited string of single-character flags for
        ' feature 5.
        If Session("gb_SecurityOn") = True Then
            lsb_secure = gf_GetSecuritySettings(5, UID, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), True)

            '=== For backward compatibility with version 4.5 ===
            '=== Sets old permission default as 1 for all features ===
            lsb_secure = lsb_secure.Replace("||", "|1|")
            ' One Replace pass cannot fill adjacent empty slots because matches do not overlap, so
            ' the pass is repeated. For example, "|0|||1|" becomes "|0|1||1|" after the first pass
            ' and "|0|1|1|1|" after the second.
            lsb_secure = lsb_secure.Replace("||", "|1|")
            lsb_secure = lsb_secure.Replace("||", "|1|")


            ' Drops the first and last characters, removing the leading pipe and, assuming one is
            ' there, the trailing pipe. For example, "|0|1|1|" becomes "0|1|1".
            If Left(lsb_secure, 1) = "|" Then
                lsb_secure = Mid(lsb_secure, 2, lsb_secure.Length - 2)
            End If

            ' Steps by 2 to read each one-character flag between the pipes; iJdx starts at 0 and
            ' counts slots. For "0|1|1", indices 0, 2 and 4 fill slots 0, 1 and 2.
            For iIdx = 0 To Len(Trim(lsb_secure)) - 1 Step 2
                ' Writes to slots past index 9 throw and are swallowed, so extra flags are
                ' ignored. Setting "1" first means a character that cannot convert to Byte leaves
                ' the slot at 1 when the second write fails.
                Try
                    lvar_TimexpEntryItem(iJdx) = "1"
                Catch
                End Try
                Try
                    lvar_TimexpEntryItem(iJdx) = lsb_secure.Substring(iIdx, 1)
                Catch
                End Try
                iJdx = iJdx + 1
            Next iIdx

            ' A flag of 0 denies the feature; any other digit keeps the default True.
            If lvar_TimexpEntryItem(0) = 0 Then
                Session("AllowToUse_Budget") = False
            End If
            ' Denial of use ends the request the same way as the page-level permission check in
            ' Page_Load.
            If Session("AllowToUse_Budget") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            If lvar_TimexpEntryItem(1) = 0 Then
                Session("AllowUpdate_Budget") = False
            End If

            If lvar_TimexpEntryItem(2) = 0 Then
                Session("AllowDelete_Budget") = False
            End If

            If lvar_TimexpEntryItem(3) = 0 Then
                Session("AllowAddNew_Budget") = False
            End If

            If lvar_TimexpEntryItem(4) = 0 Then
                Session("DeleteRow_Budget") = False
            End If

            If lvar_TimexpEntryItem(5) = 0 Then
                Session("AllowReadUpdateDelete_Budget") = False
            End If

            If lvar_TimexpEntryItem(6) = 0 Then
                Session("AllowPrint_Budget") = False
            End If

            If lvar_TimexpEntryItem(7) = 0 Then
                Session("AllowUpdateApproved_Budget") = False
            End If


            'ADDED 02/28/2011
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giBudget_SkipEmployeeControl") = True
            Else
                Session("giBudget_SkipEmployeeControl") = CBool(lvar_TimexpEntryItem(8))
            End If

        End If


        ' Save and both add buttons follow AllowUpdate rather than AllowAddNew. cmdDelete follows
        ' the row-delete flag, while cmdDeleteBudget follows AllowDelete.
        cmdUpdate.Enabled = Session("AllowUpdate_Budget")
        lnkUpdate.Enabled = Session("AllowUpdate_Budget")

        cmdDeleteBudget.Enabled = Session("AllowDelete_Budget")
        lnkDeleteBudget.Enabled = Session("AllowDelete_Budget")

        cmdNew.Enabled = Session("AllowAddNew_Budget")
        lnkNew.Enabled = Session("AllowAddNew_Budget")

        cmdSave.Enabled = Session("AllowUpdate_Budget")
        lnkSave.Enabled = Session("AllowUpdate_Budget")

        imgaddAct.Enabled = Session("AllowUpdate_Budget")
        lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")

        imgaddExp.Enabled = Session("AllowUpdate_Budget")
        lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")

        cmdDelete.Enabled = Session("DeleteRow_Budget")
        lnkDelete.Enabled = Session("DeleteRow_Budget")

        cmdPrint.Enabled = Session("AllowPrint_Budget")
        lnkPrint.Enabled = Session("AllowPrint_Budget")

    End Sub
    ''' <summary>
    ''' Replaces default captions, tooltips and grid headers with the custom names stored in
    ''' session. Appending "" turns a missing session value into an empty string, so each block runs
    ''' only when its label is set.
    ''' </summary>
    Private Sub fp_BudgetCustomLabel()
        '======================================== Budget custom label

        If Session("Budget_CustomLabel") & "" <> "" Then

            lblBudgetID.Text = Session("Budget_CustomLabel") & " ID:"

            '=== Added 3/23/2005 ===
            cmdNew.ToolTip = "Create new " & Session("Budget_CustomLabel")
            lnkNew.ToolTip = "Create new " & Session("Budget_CustomLabel")
            cmdDelete.ToolTip = "Delete " & Session("Budget_CustomLabel") & " Service or Expense"
            lnkDelete.ToolTip = "Delete " & Session("Budget_CustomLabel") & " Service or Expense"
            cmdDeleteBudget.ToolTip = "Delete " & Session("Budget_CustomLabel")
            lnkDeleteBudget.ToolTip = "Delete " & Session("Budget_CustomLabel")
            cmdUpdate.ToolTip = "Update " & Session("Budget_CustomLabel")
            lnkUpdate.ToolTip = "Update " & Session("Budget_CustomLabel")

            cmdEstimate.ToolTip = "Convert current " & Session("Budget_CustomLabel") & " to estimate"
            lnkCreateEst.ToolTip = "Convert current " & Session("Budget_CustomLabel") & " to estimate"

            ' Overrides the two tooltips set just above when an estimate label also exists.
            If Session("Estimate_CustomLabel") & "" <> "" Then
                cmdEstimate.ToolTip = "Convert current " & Session("Budget_CustomLabel") & " to " & Session("Estimate_CustomLabel")
                lnkCreateEst.ToolTip = "Convert current " & Session("Budget_CustomLabel") & " to " & Session("Estimate_CustomLabel")
            End If

            cmdPrint.ToolTip = ("Print " & Session("Budget_CustomLabel") & " reports")
            lnkPrint.ToolTip = ("Print " & Session("Budget_CustomLabel") & " reports")
        End If

        If Session("Estimate_CustomLabel") & "" <> "" Then
            ' Keeps the link short by taking ten characters of the label and then appending dots.
            lnkbtnshowEst.Text = "Show " & Left(Session("Estimate_CustomLabel"), 10) & "....."

        End If

        ' Update custom lables
        If Session("Budget_CustomLabel") & "" <> "" Then
            ' Link captions are capped at ten characters in total. For example, with "Project
            ' Budget", "Del Project Budget" becomes "Del Projec".
            lnkDeleteBudget.Text = Left("Del " & Session("Budget_CustomLabel"), 10)
        End If

        If Session("Budget_CustomLabel") & "" <> "" Then
            lnkNew.Text = Left("New " & Session("Budget_CustomLabel"), 10)
        End If

        '=== Changes employee custom label ===
        'If you change employee custom label to location then
        'means; Business entity is siste, branch is location, department is division,
        'group id is label_GID(Location_GID), initials is labelInit(LInit)
        'labels are change in all screen (code is changed in all file)

        If Session("gs_Employee_CusLabels_0") & "" <> "" Then
            Label13.Text = Session("gs_Employee_CusLabels_0")
            ' Takes the label's first letter plus "GID"; for example, "Location" gives "LGID".
            Label14.Text = Left(Session("gs_Employee_CusLabels_0"), 1) + "GID"

            '=== For the grid labels ===
            GridExpense.Columns(2).HeaderText = Session("gs_Employee_CusLabels_0")
            ' Grid headers use fixed column positions: 2 and 3 hold employee and employee group in
            ' both grids, and column 4 holds the activity or expense code. "Location" yields
            ' "LocGroup" here.
            GridExpense.Columns(3).HeaderText = Left(Session("gs_Employee_CusLabels_0"), 3) + "Group"
            gridService.Columns(2).HeaderText = Session("gs_Employee_CusLabels_0")
            gridService.Columns(3).HeaderText = Left(Session("gs_Employee_CusLabels_0"), 3) + "Group"

        End If

        '=================================== Activity

        If Session("Activity_CustomLabel") & "" <> "" Then
            lblAC.Text = Session("Activity_CustomLabel")
            ' Ten characters of the label plus " Group"; for example, "Activity" gives "Activity
            ' Group".
            lblAGID.Text = Left(Session("Activity_CustomLabel"), 10) & " Group"

            '=== For the grid labels ===
            gridService.Columns(4).HeaderText = Session("Activity_CustomLabel")
            ' Three-letter prefix plus "Group"; for example, "Activity" gives "ActGroup".
            gridService.Columns(5).HeaderText = Left(Session("Activity_CustomLabel"), 3) + "Group"

            imgaddAct.ToolTip = "Add new " & Session("Activity_CustomLabel")
            lnkAddNewAct.ToolTip = "Add new " & Session("Activity_CustomLabel")
        End If

        '=================================== Expense Codes

        If Session("EC_CustomLabel") & "" <> "" Then
            lblEC.Text = Session("EC_CustomLabel")
            lblXGID.Text = Left(Session("EC_CustomLabel"), 10) & " Group"

            '=== For the grid labels ===
            GridExpense.Columns(4).HeaderText = Session("EC_CustomLabel")
            ' Same three-letter pattern for the expense grid; for example, "Expense" gives
            ' "ExpGroup".
            GridExpense.Columns(5).HeaderText = Left(Session("EC_CustomLabel"), 3) + "Group"


            imgaddExp.ToolTip = "Add new " & Session("EC_CustomLabel")
            lnkAddNewExp.ToolTip = "Add new " & Session("EC_CustomLabel")
        End If

        ' Both labels must be set, because the save tooltip names the activity and the expense
        ' code together.
        If Session("Activity_CustomLabel") & "" <> "" And Session("EC_CustomLabel") & "" <> "" Then
            cmdSave.ToolTip = ("Save new " & Session("Activity_CustomLabel") & "/" & Session("EC_CustomLabel"))
            lnkSave.ToolTip = ("Save new " & Session("Activity_CustomLabel") & "/" & Session("EC_CustomLabel"))
        End If

        If Session("VNDRCustonLabel") & "" <> "" Then
            ' The plural is formed by appending "s" to the vendor label.
            chkShowVendors.Text = "Show " & Session("VNDRCustonLabel") & "s"

        End If

    End Sub

End Class
