Imports System.Drawing
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Partial Class ExpenseCodes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the DataTable most recently bound to gridExp. It is an instance field, and a new page
    ''' instance serves each request, so every handler that rebinds the grid fetches the table again
    ''' through gf_GetDataTable.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Record cap that fp_fillExpenseGrid passes to gf_GetDataTable. Only the first-load branch of
    ''' Page_Load assigns it, so on postbacks this new page instance holds 0. Find and Sort pass
    ''' Session("MaximumRecords") instead.
    ''' </summary>
    Dim fs_MaxRecords As Integer
    ''' <summary>
    ''' Decimal count passed to the client-side cost script. Page_Load sets it to 4 before
    ''' fp_ControlAttributes reads it. If it were still 0 at that point, the If there would treat it
    ''' as False and wire the plain RatesEdited handler.
    ''' </summary>
    Dim ExpenseRate_Round As Int16

#Region "Auto-Generated Constructor"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Load and only calls the empty designer initializer. Nothing else on this page
    ''' depends on it.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Required by Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Every request must pass two gates before anything else runs. Only the first, non-postback
    ''' request runs the setup sequence. Postbacks rely on the Session keys and control state that
    ''' this sequence leaves behind.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When Session("ID") differs from the current session identifier, for example in a fresh
        ' session where "ID" was never stored, the message is written and Response.End stops the
        ' request. No later line runs.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' This gate reads a flag that is set outside this page. It is separate from the finer
        ' per-action flags that fp_GetExpenseSecurity computes below.
        If Session("MainSecurity_EC") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' The title, the tax captions and the delete prompts all reuse labels kept in Session.
        ' Changing a label there changes the wording here without touching this code.
        Page.Title = Session("EC_CustomLabel")
        ' Runs on every request, postbacks included, so client script always sees the current
        ' decimal setting in this hidden field.
        txtDecPlaces.Value = Session("No_Decimals")
        gp_AddGlobalClientVar(Me)

        ' Order matters in this sequence. Security flags must exist before controls are enabled.
        ' ExpenseRate_Round must be set before fp_ControlAttributes. The sort order must exist
        ' before the first grid fill. The tax defaults must be loaded before fp_ClickNew copies
        ' them into a blank record.
        If Page.IsPostBack = False Then

            fp_GetExpenseSecurity(Session("gs_UserID").ToString)
            fp_ImplementExpenseSecurity()
            ' Set before fp_ControlAttributes, so the cost box's onblur becomes
            ' RatesEditedExpenseCost('txtExpCost','4').
            ExpenseRate_Round = 4

            fp_ControlAttributes()
            ' If the MAX_RECORDS setting is not found, the value falls back to
            ' Session("MaximumRecords").
            fs_MaxRecords = CInt(gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", CType(Session("MaximumRecords"), String), False, ""))
            fp_MacSettings()
            fp_GetExpenseCodeCustomLabel()
            fp_DisplayCustomLabels()

            ' Seeds the toggle state that gridExp_SortCommand reads. Because fs_LastSortField is
            ' not stored yet, the first header click sorts ascending.
            Session("fs_ExpLastSortOrder") = "ASC"
            ' The idle state set here is replaced by fp_ClickNew at the end of this sequence, so
            ' the first view opens in new-record mode.
            fp_HideShowControls()
            ' The saved per-user sort is a "field direction" string, which gridExp_SortCommand
            ' writes (for example "ExpCost DESC"). Prefixing ORDER BY restores that user's last
            ' sort. With no saved value, the fallback is "ExpID".
            Session("fs_ExpOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "EXP_GRID_SORTFLD", "ExpID", True, Session("gs_UserID").ToUpper)

            ' ExpenseStatus 0 and a checked chk_Status belong together. fp_fillExpenseGrid then
            ' adds WHERE IsInActive=0, and cmdFind_Click, seeing the box checked, joins its filter
            ' with AND rather than WHERE.
            Session("ExpenseStatus") = 0
            chk_Status.Checked = True

            ' Must run before fp_ClickNew. Its swap sets both account lists' SelectedValue to "",
            ' which needs the blank item added here.
            fp_FillAccountCombos()
            fp_fillExpenseGrid(gridExp.CurrentPageIndex)
            ' Must run before fp_ClickNew, because the reset inside fp_ClickNew copies these three
            ' EXP_RateTax values into the blank record's tax fields.
            fp_GetEXPTaxRatesFromGlobalSettings()
            fp_ClickNew()

        End If

    End Sub
    ''' <summary>
    ''' Reads the three global default tax rates into Session, each defaulting to "0". Any exception
    ''' is swallowed, and the keys keep whatever values they held before.
    ''' </summary>
    Public Sub fp_GetEXPTaxRatesFromGlobalSettings()
        Try
            Session("EXP_RateTax1") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TAXES_TAX1AMT", "0", False, "") 'TAX1
            Session("EXP_RateTax2") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TAXES_TAX2AMT", "0", False, "") 'TAX2
            Session("EXP_RateTax3") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TAXES_TAX3AMT", "0", False, "") 'TAX3
        Catch Ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Starts with every permission granted. Only when security is on does it clear flags from the
    ''' pipe-delimited string returned by gf_GetSecuritySettings for 21. Slot positions: 0 use, 1
    ''' update, 2 delete, 3 add, 4 print, 5 to 8 the matching group actions, 10 cost and markup
    ''' access, 11 employee control.
    ''' </summary>
    Private Sub fp_GetExpenseSecurity(ByVal UID As String)

        ' Thirteen slots, indexed 0 to 12. Each starts at 1 (allowed), so a short security string
        ' leaves the permissions past its end granted.
        Dim Arr(12) As Byte
        Session("AllowToUse_Exp") = True
        Session("AllowUpdate_Exp") = True
        Session("AllowDelete_Exp") = True
        Session("AllowAddNew_Exp") = True
        Session("AllowPrint_Exp") = True

        Session("AllowGroupToUse_Exp") = True
        Session("AllowGroupUpdate_Exp") = True
        Session("AllowGroupDelete_Exp") = True
        Session("AllowGroupAddNew_Exp") = True

        Session("AllowAccessToCostRateMarkup_Exp") = True

        ' Stays True when security is off. That keeps the EmployeeControl join out of every grid
        ' and find query.
        Session("giEC_SkipEmployeeControl") = True ' needs to be true so that we don't inadvertently filter for controls
        Dim I As Short
        ' Assigning the string "1" to a Byte relies on implicit conversion, which stores the
        ' number 1.
        For I = 0 To 12
            Arr(I) = "1"
        Next
        Dim Sec As String

        Dim K As Short
        If Session("gb_SecurityOn") = True Then
            Sec = gf_GetSecuritySettings(21, UID, CType(Session("cnGlobal"), OleDbConnection), True)

            ' An empty entry counts as allowed: each "||" becomes "|1|". Replace does not rescan
            ' text it has just produced, so a run of empties needs repeated passes. For example,
            ' "|||" becomes "|1||" after one pass and "|1|1|" after two.
            Sec = Sec.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

            ' When the string starts with a pipe, both the first and the last character are cut.
            ' For example, "|1|1|0|1|" becomes "1|1|0|1".
            If Left(Sec, 1) = "|" Then
                Sec = Mid(Sec, 2, Sec.Length - 2)
            End If

            ' Reads every second character as one flag, assuming single-character entries between
            ' pipes. For "1|1|0|1" the loop visits offsets 0, 2, 4 and 6 and fills Arr(0..3) with
            ' 1, 1, 0, 1, so only the add-new permission is cleared. A non-digit makes CByte
            ' throw, which leaves that slot at 1. Writing past Arr(12) throws and is swallowed.
            For I = 0 To CShort(Len(Trim(Sec)) - 1) Step 2
                Try
                    Arr(K) = "1"
                Catch
                End Try
                Try
                    Arr(K) = CByte(Sec.Substring(I, 1))
                Catch
                End Try
                K = CShort(K + 1)
            Next

            ' A zero in slot 0 ends the request right away with the permission message. The
            ' remaining flags then have no effect for that user.
            If Arr(0) = 0 Then Session("AllowToUse_Exp") = False
            If Session("AllowToUse_Exp") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
            If Arr(1) = 0 Then Session("AllowUpdate_Exp") = False

            If Arr(2) = 0 Then Session("AllowDelete_Exp") = False
            If Arr(3) = 0 Then Session("AllowAddNew_Exp") = False
            If Arr(4) = 0 Then Session("AllowPrint_Exp") = False

            If Arr(5) = 0 Then Session("AllowGroupToUse_Exp") = False
            If Arr(6) = 0 Then Session("AllowGroupUpdate_Exp") = False
            If Arr(7) = 0 Then Session("AllowGroupDelete_Exp") = False
            If Arr(8) = 0 Then Session("AllowGroupAddNew_Exp") = False

            If Arr(10) = 0 Then Session("AllowAccessToCostRateMarkup_Exp") = False

            ' Slot 11 matters only when TimeLockRegLic.gvi_NumOfPaidUsers is 5 or more. Below
            ' that, the skip flag is forced True whatever the string says.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giEC_SkipEmployeeControl") = True
            Else
                'DO NOT SKIP EMPLOYEE CONTROL
                If Arr(11) = 0 Then Session("giEC_SkipEmployeeControl") = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies the permission flags onto each image button and its link twin. Every change to a
    ''' button's enabled state in this class sets both controls of the pair. Save follows the
    ''' add-new permission because saving always inserts a new row.
    ''' </summary>
    Private Sub fp_ImplementExpenseSecurity()
        cmdUpdate.Enabled = Session("AllowUpdate_Exp")
        lnkUpdate.Enabled = Session("AllowUpdate_Exp")
        cmdNew.Enabled = Session("AllowAddNew_Exp")
        lnkNew.Enabled = Session("AllowAddNew_Exp")
        cmdSave.Enabled = Session("AllowAddNew_Exp")
        lnkSave.Enabled = Session("AllowAddNew_Exp")

        cmdGroup.Enabled = Session("AllowGroupToUse_Exp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Exp")

        cmdDelete.Enabled = Session("AllowDelete_Exp")
        lnkDelete.Enabled = Session("AllowDelete_Exp")
        cmdPrint.Enabled = Session("AllowPrint_Exp")
        lnkPrint.Enabled = Session("AllowPrint_Exp")

        txtExpCost.Enabled = Session("AllowAccessToCostRateMarkup_Exp")
        txtExpMark.Enabled = Session("AllowAccessToCostRateMarkup_Exp")

    End Sub

    ''' <summary>
    ''' Fills both account drop-downs from the same query. Each item's text joins the account name
    ''' and the account type name with " || ", ordered by type and then name. Each list gets an
    ''' extra blank item, which matches the "" that fp_ProcessSessionVariables stores for a record
    ''' with no account. Errors leave the lists empty or partly filled.
    ''' </summary>
    Public Sub fp_FillAccountCombos()
        Dim lsSQL As String = ""
        Try
            lsSQL = "SELECT AccountList.AccountID as ID, AccountList.AccountName  + ' || ' + AccountTypeList.AccountTypeName AS ActName "
            lsSQL += "FROM AccountTypeList INNER JOIN AccountList ON AccountTypeList.AccountTypeID = AccountList.AccountTypeID "
            lsSQL += "ORDER BY AccountTypeList.AccountTypeName, AccountList.AccountName;"

            DDIncAccntID.DataSource = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), lsSQL, 0, 10, 1000, True)
            DDIncAccntID.DataBind()
            DDIncAccntID.DataValueField = "ID"
            DDIncAccntID.DataTextField = "ActName"
            DDIncAccntID.Items.Add("")
            DDIncAccntID.SelectedValue = ""

            DDExpnseAccntID.DataSource = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), lsSQL, 0, 10, 1000, True)
            DDExpnseAccntID.DataBind()
            DDExpnseAccntID.DataValueField = "ID"
            DDExpnseAccntID.DataTextField = "ActName"
            DDExpnseAccntID.Items.Add("")
            DDExpnseAccntID.SelectedValue = ""
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads captions for the three tax fields from the CustomLabel rows of 'Expense Code'. The
    ''' defaults "Tax1" to "Tax3" are set first, so a missing row, a null caption or a failed query
    ''' keeps the default. Field names are upper-cased before comparison, so their case in the table
    ''' does not matter.
    ''' </summary>
    Private Sub fp_GetExpenseCodeCustomLabel()

        Dim lrdrData As OleDbDataReader = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim lsSQL As String = String.Empty
        Dim lsFldName As String
        Session("EC_CustomLabel_1") = "Tax1"
        Session("EC_CustomLabel_2") = "Tax2"
        Session("EC_CustomLabel_3") = "Tax3"
        lsSQL = "SELECT cFieldName,cFieldCaption,cFieldMask FROM CustomLabel WHERE cTableName = 'Expense Code'"
        cmd = New OleDbCommand(lsSQL, CType(Session("cnGlobal"), OleDbConnection))
        Try
            lrdrData = cmd.ExecuteReader()
            While lrdrData.Read()
                lsFldName = CStr(lrdrData("cFieldName")).ToUpper
                If lsFldName = "TAX1" Then
                    If Not IsDBNull(lrdrData("cFieldCaption")) Then Session("EC_CustomLabel_1") = lrdrData("cFieldCaption")
                ElseIf lsFldName = "TAX2" Then
                    If Not IsDBNull(lrdrData("cFieldCaption")) Then Session("EC_CustomLabel_2") = lrdrData("cFieldCaption")
                ElseIf lsFldName = "TAX3" Then
                    If Not IsDBNull(lrdrData("cFieldCaption")) Then Session("EC_CustomLabel_3") = lrdrData("cFieldCaption")
                End If
            End While
        Catch ex As Exception
        Finally
            ' Runs whether or not the read succeeded. The reader is closed before the command is
            ' disposed.
            If lrdrData IsNot Nothing Then lrdrData.Close()
            lrdrData = Nothing
            cmd.Dispose()
            cmd = Nothing
            lsSQL = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Applies each non-blank tax caption to its form label, with a trailing colon, and to the
    ''' header of grid columns 9, 10 and 11 in that order. fp_GetExpenseCodeCustomLabel must run
    ''' first to fill the keys, which is why Page_Load calls it first.
    ''' </summary>
    Private Sub fp_DisplayCustomLabels()

        Try
            ' Appending "" turns a missing key into an empty string. A missing caption is
            ' therefore skipped instead of failing in CStr or Trim.
            If Trim(CStr(Session("EC_CustomLabel_1") & "")) <> "" Then
                lblExpCodeTax1.Text = CStr(Session("EC_CustomLabel_1") & ":")
                gridExp.Columns(9).HeaderText = CStr(Session("EC_CustomLabel_1"))
            End If
            If Trim(CStr(Session("EC_CustomLabel_2") & "")) <> "" Then
                lblExpCodeTax2.Text = CStr(Session("EC_CustomLabel_2") & ":")
                gridExp.Columns(10).HeaderText = CStr(Session("EC_CustomLabel_2"))
            End If
            If Trim(CStr(Session("EC_CustomLabel_3") & "")) <> "" Then
                lblExpCodeTax3.Text = CStr(Session("EC_CustomLabel_3") & ":")
                gridExp.Columns(11).HeaderText = CStr(Session("EC_CustomLabel_3"))
            End If
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes a fixed width into each entry control's style attribute.
    ''' </summary>
    Private Sub fp_MacSettings()
        txtFind.Style.Add("width", "120")
        txtExpCode.Style.Add("width", "96")
        txtExpSub.Style.Add("width", "96")
        txtExpDesc.Style.Add("width", "289")
        ddExpenseType.Style.Add("width", "136")
        txtExpCost.Style.Add("width", "88")
        txtExpMark.Style.Add("width", "84")
        txtExpTax1.Style.Add("width", "72")
        txtExpTax2.Style.Add("width", "72")
        txtExpTax3.Style.Add("width", "72")
        txtExpMemo.Style.Add("width", "272")
    End Sub

    ''' <summary>
    ''' Puts the form into its idle state. The cover image is shown, and save, update, delete and
    ''' cancel are disabled; only Group still follows its permission. fp_ClickNew or
    ''' fp_DisplaySelectedRecord re-enable the relevant actions later.
    ''' </summary>
    Private Sub fp_HideShowControls()
        imgCover.Visible = True

        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False


        cmdGroup.Enabled = Session("AllowGroupToUse_Exp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Exp")


    End Sub

    ''' <summary>
    ''' Wires the client-side scripts. Cost and tax boxes get numeric-only and rate handlers, markup
    ''' gets validation, text fields get character filtering, image buttons get hover images, and
    ''' Group gets a pop-up. Control attributes persist in view state, so running this once on first
    ''' load is enough.
    ''' </summary>
    Private Sub fp_ControlAttributes()

        txtExpCost.Attributes.Add("onfocus", "javascript:Focused(this)")

        ' An Int16 in an If counts as true for any nonzero value. With the 4 set in Page_Load, the
        ' first branch is taken.
        If ExpenseRate_Round Then
            txtExpCost.Attributes.Add("onblur", "javascript:RatesEditedExpenseCost('txtExpCost','" & ExpenseRate_Round & "')")
        Else
            txtExpCost.Attributes.Add("onblur", "javascript:RatesEdited('txtExpCost')")
        End If

        txtExpCost.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtExpMark.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtExpMark.Attributes.Add("onblur", "javascript:markupValid(this)")

        txtExpTax1.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtExpTax1.Attributes.Add("onblur", "javascript:RatesEdited('txtExpTax1')")
        txtExpTax1.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtExpTax2.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtExpTax2.Attributes.Add("onblur", "javascript:RatesEdited('txtExpTax2')")
        txtExpTax2.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtExpTax3.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtExpTax3.Attributes.Add("onblur", "javascript:RatesEdited('txtExpTax3')")
        txtExpTax3.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/master_information/expense_code.htm',true)")

        'Invalid Char Check
        txtExpCode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' Each blur handler receives the control itself; the keypress filters below return false
        ' to block a key.
        txtExpSub.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtExpDesc.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtExpMemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        'Alpha Numeric Check
        txtExpCode.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtExpSub.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtExpDesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        ' The memo box uses a different key filter, checkSpecialChar, instead of the
        ' AlphaNumericOnly filter used on code, sub and description.
        txtExpMemo.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")

        ' For the Find Text Box
        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' The Find box gets the same filters as the code fields, so search text is limited the
        ' same way as the values being searched.
        txtFind.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        'MouseOver and Mouseout Scripts for Navigational Links
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/close.gif')")

        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/new.gif')")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/save.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/update.gif')")

        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/delete.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/print.gif')")

        cmdGroup.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/groupsglow.gif')")
        cmdGroup.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/groups.gif')")


        ' ADDED CLICK EVENT TO OPEN WINDOW
        cmdGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('ExpenseGroup.aspx','ExpenseGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        ' Both Group controls open ExpenseGroup.aspx in a pop-up window and then return false,
        ' which stops the click from posting back. The server-side Group click handlers therefore
        ' have nothing to do.
        lnkGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('ExpenseGroup.aspx','ExpenseGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")

    End Sub
    ''' <summary>
    ''' Builds the grid query in three steps. A COUNT decides whether the grid is shown. A base
    ''' SELECT is saved as fs_ExpSelect for Find and Sort to reuse. fs_ExpsSQL then adds the ORDER
    ''' BY. With IsUpdate True the current row stays selected; otherwise the selection is cleared.
    ''' Any failure is swallowed and the grid keeps its previous contents.
    ''' </summary>
    Private Sub fp_fillExpenseGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal IsUpdate As Boolean = False)
        Try
            Dim lscmdBuilder As String = "SELECT COUNT(*) FROM Expense "
            ' A non-supervisor user under employee control sees only Expense rows listed for them
            ' in EmployeeControl with ControlType 3. The same join is repeated in each query below
            ' and in cmdFind_Click, so counts and rows follow the same restriction.
            If (Session("giEC_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lscmdBuilder += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 3 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                lscmdBuilder &= " ON Expense.ExpID = EC.ControlID "
            End If
            Dim lnCount As Integer
            Dim cmdCount As OleDbCommand
            cmdCount = New OleDbCommand(lscmdBuilder, CType(Session("cnGlobal"), OleDbConnection))
            ' ExecuteScalar runs twice: once for the null test and once for the value. A null
            ' result is treated as one row, so the grid stays visible.
            If Not IsDBNull(cmdCount.ExecuteScalar()) Then
                lnCount = CInt(cmdCount.ExecuteScalar())
            Else
                lnCount = 1
            End If
            cmdCount.Dispose()
            cmdCount = Nothing
            ' The count has no IsInActive filter, so the grid stays visible even when only
            ' inactive rows exist.
            If lnCount > 0 Then
                gridExp.Visible = True
            Else
                gridExp.Visible = False
            End If

            If Session("ExpenseStatus") = 0 Then
                lscmdBuilder = "SELECT * FROM Expense "
                If (Session("giEC_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                    lscmdBuilder += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 3 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                    lscmdBuilder &= " ON Expense.ExpID = EC.ControlID "
                End If
                ' In the active-only view the base SELECT already ends in a WHERE. That is why
                ' cmdFind_Click starts its filter with AND when chk_Status is checked and with
                ' WHERE when it is not.
                lscmdBuilder &= " WHERE IsInActive=0 "
            Else
                lscmdBuilder = "SELECT * FROM Expense "
                If (Session("giEC_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                    lscmdBuilder += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 3 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                    lscmdBuilder &= " ON Expense.ExpID = EC.ControlID "
                End If
            End If
            ' Stored without ORDER BY, so cmdFind_Click and gridExp_SortCommand can place their
            ' filter between this select and the order clause.
            Session("fs_ExpSelect") = lscmdBuilder
            Dim lsOrderBy As String
            ' A blank stored order falls back to newest-first by LastUpdated.
            If Session("fs_ExpOrderBy") <> "" Then
                lsOrderBy = Session("fs_ExpOrderBy")
            Else
                lsOrderBy = " ORDER BY LastUpdated DESC"
            End If
            Session("fs_ExpsSQL") = lscmdBuilder & lsOrderBy & ";"

            ' The page number, a page size of 10 and the record cap fs_MaxRecords are passed
            ' along. The result replaces dt before binding.
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("fs_ExpsSQL")), CShort(PageNumber), 10, fs_MaxRecords, True)
            If IsUpdate = True Then
                BindGrid(gridExp, dt, True)
            Else
                BindGrid(gridExp, dt, False)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds grid to pTable. SelectedIndex -1 removes the highlighted row. Callers that pass
    ''' IsUpdate True keep the index, so after an update the same grid position stays selected.
    ''' Binding errors are swallowed.
    ''' </summary>
    Public Sub BindGrid(ByRef grid As DataGrid, ByRef pTable As DataTable, Optional ByVal IsUpdate As Boolean = False)
        Try
            grid.DataSource = Nothing
            grid.DataSource = pTable
            grid.DataBind()
            If IsUpdate = False Then
                grid.SelectedIndex = -1
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The Session keys named after each control hold the form's working copy of the record. Save
    ''' and update read these keys rather than the controls, so this swap must run first. A blank
    ''' cost or markup is stored as "0". Each checkbox is stored as CInt(Checked), which is -1 when
    ''' checked and 0 when not.
    ''' </summary>
    Private Sub fp_SwapSessionVariables(ByVal pSwapFromControls As Boolean)  'Dir(True)=From Controls to Vars : False=From Session Vars to Controls

        Try
            If pSwapFromControls Then
                Session("txtExpID") = txtExpID.Text
                Session("txtExpCode") = txtExpCode.Text
                Session("txtExpSub") = txtExpSub.Text
                Session("txtExpDesc") = txtExpDesc.Text
                Session("txtincomeaccountid") = DDIncAccntID.SelectedValue
                Session("txtexpenseaccountid") = DDExpnseAccntID.SelectedValue
                Session("ddexpensetype") = ddExpenseType.SelectedValue
                If txtExpCost.Text <> "" Then
                    Session("txtExpCost") = txtExpCost.Text
                Else
                    Session("txtExpCost") = "0"
                End If

                If txtExpMark.Text <> "" Then
                    Session("txtExpMark") = txtExpMark.Text
                Else
                    Session("txtExpMark") = "0"
                End If

                Session("txtExpTax1") = txtExpTax1.Text
                Session("txtExpTax2") = txtExpTax2.Text
                Session("txtExpTax3") = txtExpTax3.Text
                Session("txtExpMemo") = txtExpMemo.Text

                Session("chkExpBillable") = CInt(chkExpBillable.Checked)
                Session("chkExpRem") = CInt(chkExpRem.Checked)
                Session("chkExpProd") = CInt(chkExpProd.Checked)
                Session("chkExpInActive") = CInt(chkExpInActive.Checked)

            Else
                ' Setting a drop-down's SelectedValue to a value missing from its list throws. The
                ' Catch then skips every later assignment in this branch, so the order of these
                ' lines decides which controls still get updated.
                txtExpID.Text = CStr(Session("txtExpID"))
                txtExpCode.Text = CStr(Session("txtExpCode"))
                txtExpSub.Text = CStr(Session("txtExpSub"))
                txtExpDesc.Text = CStr(Session("txtExpDesc"))
                DDIncAccntID.SelectedValue = CStr(Session("txtincomeaccountid"))
                DDExpnseAccntID.SelectedValue = CStr(Session("txtexpenseaccountid"))
                ddExpenseType.SelectedValue = CStr(Session("ddexpensetype"))
                txtExpCost.Text = Session("txtExpCost") & ""
                txtExpMark.Text = CStr(Session("txtExpMark"))
                txtExpTax1.Text = CStr(Session("txtExpTax1"))
                txtExpTax2.Text = CStr(Session("txtExpTax2"))
                txtExpTax3.Text = CStr(Session("txtExpTax3"))
                ' CBool accepts both the -1/0 written by the swap and the "True"/"False" text
                ' written by fp_ProcessSessionVariables. Either source restores the checkboxes.
                chkExpBillable.Checked = CBool(Session("chkExpBillable"))
                chkExpRem.Checked = CBool(Session("chkExpRem"))
                chkExpProd.Checked = CBool(Session("chkExpProd"))
                chkExpInActive.Checked = CBool(Session("chkExpInActive"))
                txtExpMemo.Text = CStr(Session("txtExpMemo"))
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fires when a grid row is selected and loads that row into the form.
    ''' </summary>
    Private Sub gridExp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridExp.SelectedIndexChanged
        fp_DisplaySelectedRecord()
    End Sub
    ''' <summary>
    ''' Switches the form to edit mode for the selected row. Code and sub are locked because
    ''' together they form the ID used as the key. The record is reloaded from the database by that
    ''' ID, and the delete prompt depends on whether ExpenseLog uses it. With no selected row,
    ''' SelectedItem is Nothing; the exception is caught and the method exits after only the button
    ''' states have changed.
    ''' </summary>
    Private Sub fp_DisplaySelectedRecord()
        imgCover.Visible = False
        Try
            cmdUpdate.Enabled = Session("AllowUpdate_Exp")
            lnkUpdate.Enabled = Session("AllowUpdate_Exp")
            cmdDelete.Enabled = Session("AllowDelete_Exp")
            lnkDelete.Enabled = Session("AllowDelete_Exp")
            cmdPrint.Enabled = Session("AllowPrint_Exp")
            lnkPrint.Enabled = Session("AllowPrint_Exp")
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            txtExpSub.Enabled = False
            txtExpCode.Enabled = False
            txtExpDesc.Focus()
            Dim lsExpID As String
            ' Cell 1 of the grid row must hold ExpID. Reordering the grid's columns changes what
            ' this lookup reads.
            lsExpID = gridExp.SelectedItem.Cells(1).Text
            fp_ProcessSessionVariables(True, True, lsExpID)
            fp_SwapSessionVariables(False)

            'SEE IF EXPENSE ID IS BEING USED.
            Dim lscmd As String
            Dim cmd As OleDbCommand
            Dim lnCount As Integer
            lscmd = "SELECT COUNT(*) FROM ExpenseLog "
            ' OLE DB binds each "?" by position, in the order the parameters are added.
            cmd = New OleDbCommand(lscmd & " WHERE ExpID=?;", CType(Session("cnGlobal"), OleDbConnection))
            cmd.Parameters.AddWithValue("?", lsExpID)
            Try
                If Not IsDBNull(cmd.ExecuteScalar()) Then
                    lnCount = CType(cmd.ExecuteScalar(), Integer)
                End If
            Catch
            Finally
                cmd.Dispose()
            End Try
            ' The onclick on both delete controls sets the prompt shown before the delete posts
            ' back. Answering Cancel in confirm returns false and stops the postback. Each
            ' selection rebuilds the prompt, so a code that has log rows gets the warning naming
            ' both custom labels.
            If lnCount > 0 Then 'display message when attempting to delete
                cmdDelete.Attributes.Add("onclick", "javascript: return confirm('The " & Session("EC_CustomLabel") & " Is Used In " & Session("ELCustomLabel") & ".\n Are You Sure You Want To Delete The Selected Row ?');")
                lnkDelete.Attributes.Add("onclick", "javascript:  return confirm('The " & Session("EC_CustomLabel") & " Is Used In " & Session("ELCustomLabel") & ".\n Are You  Sure You  Want To Delete The Selected Row ?');")
            Else
                cmdDelete.Attributes.Remove("onclick")
                lnkDelete.Attributes.Remove("onclick")

                cmdDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")
                lnkDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")
            End If
        Catch Ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' A true pDoReset blanks every form key: the taxes take the global EXP_RateTax values and
    ''' ExpMode becomes "". A true pDoFlood with a non-empty pID then fills the keys from the
    ''' Expense row with that ID. The one caller that floods also resets first, so a field the row
    ''' leaves null keeps its blank default.
    ''' </summary>
    Private Sub fp_ProcessSessionVariables(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")
        ' Dir = True Set Fields to Nothing 
        ' Dir = False Populate the Session Vars with Table Data
        Try
            If pDoReset Then
                Session("txtExpID") = ""
                Session("txtExpCode") = ""
                Session("txtExpSub") = ""
                Session("txtExpDesc") = ""
                Session("txtincomeaccountid") = ""
                Session("txtexpenseaccountid") = ""
                Session("ddexpensetype") = 0
                Session("txtExpCost") = "0"
                Session("txtExpMark") = "0"
                Session("txtExpTax1") = Session("EXP_RateTax1") 'TAX1
                Session("txtExpTax2") = Session("EXP_RateTax2") 'TAX2
                Session("txtExpTax3") = Session("EXP_RateTax3") 'TAX3
                Session("chkExpBillable") = False
                Session("chkExpRem") = False
                Session("chkExpProd") = False
                Session("chkExpInActive") = False
                Session("txtExpMemo") = ""
                Session("ExpMode") = ""
            End If

            If pDoFlood Then
                Dim lrdrData As OleDbDataReader = Nothing
                Dim cmd As OleDbCommand = Nothing
                Dim lsSQL As String = String.Empty
                Dim lsMemo As String = String.Empty

                If pID <> "" Then
                    lsSQL = "SELECT * FROM Expense WHERE ExpID = ?;"
                    cmd = New OleDbCommand(lsSQL, CType(Session("cnGlobal"), OleDbConnection))
                    cmd.Parameters.AddWithValue("?", pID)
                    Try
                        lrdrData = cmd.ExecuteReader()
                        ' Each row read overwrites the keys. ExpMode becomes "Edit", and
                        ' ExpSelectedID records the loaded ID.
                        While lrdrData.Read()
                            Session("ExpMode") = "Edit"
                            Session("ExpSelectedID") = lrdrData("ExpID") & ""
                            Session("txtExpID") = lrdrData("ExpID") & ""
                            Session("txtExpCode") = lrdrData("ExpCode") & ""
                            Session("txtExpSub") = lrdrData("ExpSub") & ""
                            Session("txtExpDesc") = lrdrData("ExpDescription") & ""
                            Session("txtincomeaccountid") = lrdrData("IncomeAccountID") & ""
                            Session("txtexpenseaccountid") = lrdrData("ExpenseAccountID") & ""
                            Session("ddexpensetype") = lrdrData("ExpType")
                            Session("txtExpCost") = lrdrData("ExpCost") & ""
                            Session("txtExpMark") = lrdrData("ExpMarkup") & ""
                            Session("txtExpTax1") = lrdrData("Tax1_Rate") & ""
                            Session("txtExpTax2") = lrdrData("Tax2_Rate") & ""
                            Session("txtExpTax3") = lrdrData("Tax3_Rate") & ""
                            lsMemo = CStr(lrdrData("Exp_Memo") & "")
                            If lsMemo.Length > 0 Then
                                ' A non-empty memo goes through CRTF2Text before display. An empty
                                ' memo keeps the "" set by the reset.
                                Session("txtExpMemo") = CRTF2Text(lsMemo)
                            End If

                            ' Three flags are stored as the text "True" or "False", and IsInActive
                            ' as a Boolean. Both forms pass through CBool when
                            ' fp_SwapSessionVariables copies them into the checkboxes.
                            If Not IsDBNull(lrdrData("ExpBillable")) Then Session("chkExpBillable") = CBool(lrdrData("ExpBillable")) & ""
                            If Not IsDBNull(lrdrData("Reimbursable")) Then Session("chkExpRem") = CBool(lrdrData("Reimbursable")) & ""
                            If Not IsDBNull(lrdrData("IsProduct")) Then Session("chkExpProd") = CBool(lrdrData("IsProduct")) & ""
                            If Not IsDBNull(lrdrData("IsInActive")) Then Session("chkExpInActive") = CBool(lrdrData("IsInActive"))

                        End While
                    Catch ex As Exception
                    Finally
                        cmd.Dispose()
                        cmd = Nothing
                        lsSQL = Nothing
                        lrdrData.Close()
                        lrdrData = Nothing
                        lsMemo = Nothing
                    End Try
                End If
            End If
        Catch
        End Try

    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub
    ''' <summary>
    ''' Clears the page's table and the form keys, then registers a LogoutNavigator call for the
    ''' browser. On Error Resume Next lets each step run even if an earlier one fails.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        On Error Resume Next
        dt = Nothing
        fp_KillSessionVariables()
        Me.MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Close Window", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    ''' <summary>
    ''' Removes only the form keys and ExpMode. Sort, filter, permission and label keys, such as
    ''' fs_ExpOrderBy and AllowUpdate_Exp, stay in Session.
    ''' </summary>
    Private Sub fp_KillSessionVariables()
        Session.Remove("txtExpID")
        Session.Remove("txtExpCode")
        Session.Remove("txtExpSub")
        Session.Remove("txtExpDesc")
        Session.Remove("txtincomeaccountid")
        Session.Remove("txtexpenseaccountid")
        Session.Remove("ddexpensetype")
        Session.Remove("txtExpCost")
        Session.Remove("txtExpMark")
        Session.Remove("txtExpTax1")
        Session.Remove("txtExpTax2")
        Session.Remove("txtExpTax3")
        Session.Remove("chkExpBillable")
        Session.Remove("chkExpRem")
        Session.Remove("chkExpProd")
        Session.Remove("chkExpInActive")
        Session.Remove("txtExpMemo")
        Session.Remove("ExpMode")
    End Sub
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_ClickNew()
    End Sub

    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_ClickNew()
    End Sub
    ''' <summary>
    ''' Puts the form into new-record mode. Code and sub are unlocked, Save follows the add-new
    ''' permission, Update is off, and New stays off until Cancel or a save turns it back on.
    ''' ExpMode is set to "New" after the reset, because the reset sets it to "".
    ''' </summary>
    Private Sub fp_ClickNew()
        Try
            imgCover.Visible = False
            txtExpSub.Enabled = True
            txtExpCode.Enabled = True
            txtExpCode.Focus()

            cmdGroup.Enabled = Session("AllowGroupToUse_Exp")
            lnkGroup.Enabled = Session("AllowGroupToUse_Exp")

            cmdSave.Enabled = Session("AllowAddNew_Exp")
            lnkSave.Enabled = Session("AllowAddNew_Exp")
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdNew.Enabled = False
            lnkNew.Enabled = False
            fp_ProcessSessionVariables(True)
            Session("ExpMode") = "New"
            fp_SwapSessionVariables(False)
            ' Clearing the selection and the delete onclick means no prompt from a previously
            ' selected row carries over.
            gridExp.SelectedIndex = -1

            cmdDelete.Attributes.Remove("onclick")
            lnkDelete.Attributes.Remove("onclick")

        Catch ex As Exception
            Exit Sub
        End Try


    End Sub
    ''' <summary>
    ''' Called after a successful delete. It restores the idle button states, then refills the grid
    ''' and selects its first row, so the form ends up showing row 0 instead of the deleted record.
    ''' </summary>
    Public Sub fp_CancelCP()
        Try
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdGroup.Enabled = Session("AllowGroupToUse_Exp")
            lnkGroup.Enabled = Session("AllowGroupToUse_Exp")
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdNew.Enabled = Session("AllowAddNew_Exp")
            lnkNew.Enabled = Session("AllowAddNew_Exp")
            imgCover.Visible = True
            SetGridEditMode()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' A false flag skips the refill, for callers that have just bound the grid themselves (Find
    ''' and Sort). Setting SelectedIndex in code does not raise SelectedIndexChanged, so
    ''' fp_DisplaySelectedRecord is called directly to load row 0 into the form.
    ''' </summary>
    Private Sub SetGridEditMode(Optional ByVal flag As Boolean = True)
        Try
            If flag Then
                fp_fillExpenseGrid()
            End If

            gridExp.SelectedIndex = 0
            fp_DisplaySelectedRecord()

            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the unfiltered grid and a blank record, then clears fs_ExpWhere so the next sort
    ''' does not reapply the last search. Cancel is disabled again here because fp_ClickNew turns it
    ''' on.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_fillExpenseGrid()
        fp_ClickNew()
        Session("fs_ExpWhere") = ""
        cmdNew.Enabled = Session("AllowAddNew_Exp")
        lnkNew.Enabled = Session("AllowAddNew_Exp")


        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub
    ''' <summary>
    ''' Does the same as cmdCancel_Click except that fs_ExpWhere is left in place, so a later sort
    ''' keeps the last Find filter.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_fillExpenseGrid()
        fp_ClickNew()
        cmdNew.Enabled = Session("AllowAddNew_Exp")
        lnkNew.Enabled = Session("AllowAddNew_Exp")
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveRecord()
    End Sub
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveRecord()
    End Sub
    ''' <summary>
    ''' Insert path: validate the form, build ExpID as code + ":" + sub, reject duplicates, copy the
    ''' form into Session, then insert through a command builder. For code "TRAVEL" with an empty
    ''' sub, the ID is "TRAVEL:". After success the group tables and, under employee control, the
    ''' EmployeeControl link are updated, then the form returns to new-record mode. A failure shows
    ''' an alert and leaves the form as typed.
    ''' </summary>
    Private Sub fp_SaveRecord()

        Dim lsTID As String = String.Empty
        If Not ff_GeneralRequiredFieldsExists() Then Exit Sub
        txtExpID.Text = txtExpCode.Text & ":" & txtExpSub.Text
        If ff_IsDuplicateClientID(txtExpID.Text) Then Exit Sub
        fp_SwapSessionVariables(True)


        ' The never-true WHERE returns no rows but gives the table the Expense schema, which
        ' OleDbCommandBuilder needs to generate the INSERT that da.Update runs. This local dt is
        ' separate from the page field of the same name.
        Dim lsSQL As String = "SELECT * FROM Expense WHERE 1 = 2 ;"
        Dim da As New OleDbDataAdapter(lsSQL, CType(Session("cnGlobal"), OleDbConnection))
        Dim dt As New DataTable
        Dim cb As New OleDbCommandBuilder(da)


        Dim dr As DataRow
        Try
            da.Fill(dt)
            dr = dt.NewRow
            dr.Item("ExpID") = Session("txtExpID")
            dr.Item("ExpCode") = Session("txtExpCode")
            dr.Item("ExpSub") = Session("txtExpSub")
            dr.Item("ExpDescription") = Session("txtExpDesc")
            dr.Item("IncomeAccountID") = Session("txtincomeaccountid")
            dr.Item("ExpenseAccountID") = Session("txtexpenseaccountid")
            dr.Item("ExpType") = Session("ddexpensetype")
            dr.Item("ExpCost") = Session("txtExpCost")
            dr.Item("ExpMarkup") = Session("txtExpMark")
            dr.Item("Tax1_Rate") = Session("txtExpTax1")
            dr.Item("Tax2_Rate") = Session("txtExpTax2")
            dr.Item("Tax3_Rate") = Session("txtExpTax3")
            ' These four flag columns receive -1 or 0 from CInt(Checked).
            dr.Item("ExpBillable") = Session("chkExpBillable")
            dr.Item("Reimbursable") = Session("chkExpRem")
            dr.Item("IsProduct") = Session("chkExpProd")
            dr.Item("IsInActive") = Session("chkExpInActive")
            dr.Item("Exp_Memo") = Session("txtExpMemo")
            dt.Rows.Add(dr)
            da.Update(dt)
            Try
                WriteToEventLogFile(Session("gs_UserID").ToString, "Expense", "New", txtExpID.Text)
            Catch ex As Exception
            End Try

            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> window.status='Data Saved  successfully.'; </script>")
            Session("ExpMode") = Nothing
            ' ExpID is read back from Session after the insert and used as the key for
            ' gp_UpdateGroupTables.
            Call gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDbConnection), Session("txtExpID").ToString, "Expense", CType(Session("gs_DataProvider"), String), "")

            ' Same condition that adds the EmployeeControl join to the grid queries. The link
            ' written here lets a restricted user see the record they just created.
            If (Session("giEC_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                fp_UpdateEmployeeControlTable(Session("txtExpID"), "Expense")
            End If

            fp_HideShowControls()
            cmdNew.Enabled = Session("AllowAddNew_Exp")
            lnkNew.Enabled = Session("AllowAddNew_Exp")
            fp_fillExpenseGrid()
            ' Copies the saved values back to the controls, then fp_ClickNew resets them to a
            ' blank record. The grid has already been refilled with the new row.
            fp_SwapSessionVariables(False)
            fp_ClickNew()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> alert(' Error! Ocurred while saving data.' ); </script>")
        Finally
            da.Dispose()
            da = Nothing
            dt.Dispose()
            dt = Nothing
            cb.Dispose()
            cb = Nothing
            lsSQL = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Counts Expense rows whose ExpID equals the trimmed ID. Any count above zero shows an alert
    ''' and returns True. If the query throws, the Catch swallows it and the function ends with no
    ''' Return, so it gives Visual Basic's default False and the save goes ahead.
    ''' </summary>
    Private Function ff_IsDuplicateClientID(ByVal NewExptID As String) As Boolean
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT Count(*) FROM Expense WHERE ExpID=?", CType(Session("cnGlobal"), OleDbConnection))
        cmd.Parameters.AddWithValue("?", Trim(NewExptID))
        Try
            If cmd.ExecuteScalar() > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate ' + '" & Session("EC_CustomLabel") & "' + 'ID. ' + '" & Session("EC_CustomLabel") & "' + 'ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch
        Finally
            cmd.Dispose()
            cmd = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Code and description must be non-blank after trimming; sub may be empty.
    ''' </summary>
    Private Function ff_GeneralRequiredFieldsExists() As Boolean
        If Trim(txtExpCode.Text.Trim) = "" Or txtExpDesc.Text.Trim = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> alert('Expense Code & Expense Description are required field and cannot be left blank.'); </script>")
            Return False
        End If
        Return True
    End Function
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_RateUpdate()
    End Sub

    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_RateUpdate()
    End Sub
    ''' <summary>
    ''' Update path for the selected row. Code and sub are disabled in edit mode, so joining them
    ''' again reproduces the loaded ExpID used in the WHERE. ExpCode and ExpSub are not in the SET
    ''' list. Text goes through gf_CleanString, numbers through gf_ConvertNumToUSDecimal, and the
    ''' two account IDs are passed as parameters.
    ''' </summary>
    Private Sub fp_RateUpdate()

        If Trim(txtExpCode.Text) = "" Or txtExpDesc.Text = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> alert('Employee Code, Expense Description are required field and cannot be left blank.'); </script>")
            Exit Sub
        End If
        txtExpID.Text = txtExpCode.Text & ":" & txtExpSub.Text
        fp_SwapSessionVariables(True)
        Dim lsSQL As String
        Try
            lsSQL = "UPDATE Expense SET "
            lsSQL &= "ExpDescription = '" & gf_CleanString(CStr(Session("txtExpDesc"))) & "', "

            lsSQL += "ExpCost = " & gf_ConvertNumToUSDecimal(CStr(Session("txtExpCost"))) & ", "
            lsSQL += "ExpMarkup = " & gf_ConvertNumToUSDecimal(CStr(Session("txtExpMark"))) & ", "
            lsSQL += "Tax1_Rate = " & gf_ConvertNumToUSDecimal(CStr(Session("txtExpTax1"))) & ", "
            lsSQL += "Tax2_Rate = " & gf_ConvertNumToUSDecimal(CStr(Session("txtExpTax2"))) & ", "
            lsSQL += "Tax3_Rate = " & gf_ConvertNumToUSDecimal(CStr(Session("txtExpTax3"))) & ", "
            lsSQL &= "Exp_Memo = '" & gf_CleanString(CStr(Session("txtExpMemo"))) & "', "
            ' These flag values are -1 or 0 from fp_SwapSessionVariables. Three are written as
            ' quoted text and Reimbursable as a bare number.
            lsSQL += "ExpBillable = '" & Session("chkExpBillable") & "', "
            lsSQL += "Reimbursable = " & Session("chkExpRem") & ", "
            lsSQL += "IsProduct = '" & Session("chkExpProd") & "', "
            lsSQL += "IsInActive = '" & Session("chkExpInActive") & "', "

            ' The two "?" markers are bound by position, so the income account parameter must be
            ' added before the expense account parameter below.
            lsSQL += "IncomeAccountID = ?, "
            lsSQL += "ExpenseAccountID = ?, "
            lsSQL &= "ExpType = " & CInt(Session("ddexpensetype")) & " "
            lsSQL &= " WHERE ExpID = '" & Replace(txtExpID.Text, "'", "''") & "';"

            Dim cmdUpdt As OleDbCommand = New OleDbCommand(lsSQL, CType(Session("cnGlobal"), OleDbConnection))
            cmdUpdt.Parameters.AddWithValue("?", CStr(Session("txtincomeaccountid") & ""))
            cmdUpdt.Parameters.AddWithValue("?", CStr(Session("txtexpenseaccountid") & ""))
            cmdUpdt.ExecuteNonQuery()
            Try
                WriteToEventLogFile(Session("gs_UserID").ToString, "Expense", "Modify", txtExpID.Text)
            Catch ex As Exception
            End Try

            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> window.status='Data Updated  successfully.'; </script>")

            ' Rebinds with IsUpdate True so the same grid row stays selected. The controls are
            ' then refreshed from the Session copy.
            fp_fillExpenseGrid(0, True)
            cmdUpdt.Dispose()
            cmdUpdt = Nothing
            fp_SwapSessionVariables(False)
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        Finally
            lsSQL = Nothing
        End Try

    End Sub
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteCP()
    End Sub
    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteCP()
    End Sub
    ''' <summary>
    ''' A result of 0 from gf_DeleteRecord is the only case that resets the form and reports
    ''' success. The event log entry is written whatever the result, and any exception ends the
    ''' method silently.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim lnDelResult As Short = 0
        Dim lsStrTranDate As String = String.Empty
        Try
            lnDelResult = gf_DeleteRecord(CType(Session("txtExpID"), String), "ExpID", "Expense", CType(Session("gs_DataProvider"), String), CType(Session("cnGlobal"), OleDbConnection))
            WriteToEventLogFile(Session("gs_UserID").ToString, "Expense", "Delete", CStr(Session("txtExpID")))
            If lnDelResult = 0 Then
                fp_CancelCP()
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> window.status= 'Data Deleted Successfully'; </script>")
            End If

        Catch
        Finally
            lnDelResult = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Searches the current sort column. For flag columns, text containing "y" becomes -1 and text
    ''' containing "n" becomes 0. For ExpType, "i" becomes 1, "n" becomes 2 and "0" stays 0. The
    ''' typed text is kept in lsExpenseCode and put back in the box after the query.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        'SEARCH THE GRID FOR THE TEXT OR NUMBER ENTERED
        Dim lsStrTranDate As String = String.Empty
        Dim lsExpenseCode As String = String.Empty
        Try

            ' Until a column header is clicked, Find searches ExpID.
            If Session("ExpSortField") = "" Then Session("ExpSortField") = "ExpID"
            If Session("ExpSortField") = "ExpBillable" Or _
                Session("ExpSortField") = "Reimbursable" Or _
                Session("ExpSortField") = "IsInActive" Or _
                Session("ExpSortField") = "IsProduct" Then
                ' Example "Yes": it contains "y", so the box becomes "-1". The "n" test then
                ' checks "-1", finds none and leaves it. "No" fails the first test and becomes
                ' "0".
                If InStr(txtFind.Text.ToLower.Trim, "y") <> 0 Then
                    lsExpenseCode = txtFind.Text
                    txtFind.Text = "-1"
                End If
                If InStr(txtFind.Text.ToLower.Trim, "n") <> 0 Then
                    lsExpenseCode = txtFind.Text
                    txtFind.Text = "0"
                End If
            End If
            If Session("ExpSortField") = "ExpType" Then
                If InStr(txtFind.Text.ToLower.Trim, "i") <> 0 Then
                    lsExpenseCode = txtFind.Text
                    txtFind.Text = "1"
                End If
                If InStr(txtFind.Text.ToLower.Trim, "n") <> 0 Then
                    lsExpenseCode = txtFind.Text
                    txtFind.Text = "2"
                End If
                If InStr(txtFind.Text.ToLower().Trim(), "0") <> 0 Then
                    lsExpenseCode = txtFind.Text
                    txtFind.Text = "0"
                End If
            End If

            ' fs_ExpWhere is appended after fs_ExpSelect. It starts with AND when the active-only
            ' select already has a WHERE (box checked), and with WHERE otherwise.
            If txtFind.Text <> "" Then
                If chk_Status.Checked = True Then
                    Session("fs_ExpWhere") = " AND (" & Session("ExpSortField") & " Like '%" & Replace(txtFind.Text, "'", "''") & "%') "
                Else
                    Session("fs_ExpWhere") = " WHERE (" & Session("ExpSortField") & " Like '%" & Replace(txtFind.Text, "'", "''") & "%') "
                End If
            Else
                Session("fs_ExpWhere") = ""
            End If
            Dim lsWhere As String

            ' The count applies the search only when chk_Status is checked. When unchecked,
            ' lsWhere is empty and the count covers every row the user can see.
            If chk_Status.Checked = True Then
                lsWhere = " WHERE (" & Session("ExpSortField") & " Like '%" & Replace(txtFind.Text, "'", "''") & "%') "
            Else
                lsWhere = ""
            End If

            Dim lscmdBuilder As String = "SELECT COUNT(*)FROM Expense "
            If (Session("giEC_SkipEmployeeControl") = False) And (Session("gb_SecurityOn") = True) And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then

                lscmdBuilder += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 3 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                lscmdBuilder &= " ON Expense.ExpID = EC.ControlID "
            End If
            Dim cmdCount As OleDbCommand = New OleDbCommand(lscmdBuilder & lsWhere, CType(Session("cnGlobal"), OleDbConnection))
            Dim lnCount As Integer
            If Not IsDBNull(cmdCount.ExecuteScalar()) Then
                lnCount = CInt(cmdCount.ExecuteScalar())
                ' When nothing matches, the grid falls back to the unfiltered select, the search
                ' box and filter are cleared, and the first row is shown.
                If lnCount = 0 Then

                    cmdCount.Dispose()
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
                    Session("fs_ExpsSQL") = Session("fs_ExpSelect") & Session("fs_ExpOrderBy") & ";"
                    dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("fs_ExpsSQL")), 0, 10, CInt(Session("MaximumRecords")), True)
                    BindGrid(gridExp, dt, False)
                    txtFind.Text = ""
                    Session("fs_ExpWhere") = ""
                    SetGridEditMode(False)
                    Exit Sub
                End If
                ' When rows match, the filter becomes part of fs_ExpsSQL and stays in fs_ExpWhere,
                ' so a later sort keeps it. Cancel is enabled so the filter can be cleared.
                Session("fs_ExpsSQL") = Session("fs_ExpSelect") & Session("fs_ExpWhere") & Session("fs_ExpOrderBy") & ";"
                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("fs_ExpsSQL")), 0, 10, CInt(Session("MaximumRecords")), True)
                BindGrid(gridExp, dt, False)
                If Not lsExpenseCode = "" Then txtFind.Text = lsExpenseCode
                cmdCancel.Enabled = True
                lnkCancel.Enabled = True
                SetGridEditMode(False)

            Else
                ' A null count is treated as no data, and SetGridEditMode refills the grid through
                ' fp_fillExpenseGrid.
                If Not lsExpenseCode = "" Then txtFind.Text = lsExpenseCode
                lnCount = 1
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseCodes), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
                Session("fs_ExpWhere") = ""
                SetGridEditMode()
            End If
            cmdCount.Dispose()
            cmdCount = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the header of the column already sorted flips its direction; a new column starts
    ''' ascending. Clicking ExpCost twice gives "ExpCost ASC", then "ExpCost DESC". The order is
    ''' saved per user as EXP_GRID_SORTFLD, which Page_Load reads on the next visit. The Find
    ''' caption follows the sort column because Find searches that column.
    ''' </summary>
    Private Sub gridExp_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridExp.SortCommand
        'SORT SELECTED COLUMN VIA CTRL BREAK
        Try
            ' The sort continues only when the expression equals the SortExpression of some
            ' gridExp column. The value placed into ORDER BY is therefore always one of the grid's
            ' configured column names.
            If Not ff_IsGridSortExpression(e.SortExpression.ToString) Then Exit Sub
            Dim lsSortOrder As String
            If Session("fs_LastSortField") = e.SortExpression.ToString Then
                If Session("fs_ExpLastSortOrder") = "ASC" Then
                    lsSortOrder = e.SortExpression.ToString & " DESC"
                    Session("fs_ExpLastSortOrder") = "DESC"
                Else
                    lsSortOrder = e.SortExpression.ToString & " ASC"
                    Session("fs_ExpLastSortOrder") = "ASC"
                End If
            Else
                lsSortOrder = e.SortExpression.ToString & " ASC"
                Session("fs_ExpLastSortOrder") = "ASC"
            End If
            ' The sort column also becomes the column that cmdFind_Click searches.
            Session("ExpSortField") = e.SortExpression.ToString
            Select Case CStr(Session("ExpSortField"))
                Case "IsProduct"
                    cmdFind.Text = "Find Product"
                    lblExample.Text = "e.g Product"
                Case "ExpSub"
                    cmdFind.Text = "Find Sub"
                    lblExample.Text = "e.g Sub"
                Case "ExpDescription"
                    cmdFind.Text = "Find Description"
                    lblExample.Text = "e.g Description"
                Case "ExpCost"
                    cmdFind.Text = "Find Cost"
                    lblExample.Text = "e.g Cost"
                Case "ExpMarkup"
                    cmdFind.Text = "Find Markup"
                    lblExample.Text = "e.g Markup"
                Case "ExpBillable"
                    cmdFind.Text = "Find Billable"
                    lblExample.Text = "e.g Billable"
                Case "Reimbursable"
                    cmdFind.Text = "Find Reimbursable"
                    lblExample.Text = "e.g Reimbursable"
                Case "Tax1_Rate"
                    cmdFind.Text = "Find Tax1_Rate"
                    lblExample.Text = "e.g Tax1_Rate"
                Case "Tax2_Rate"
                    cmdFind.Text = "Find Tax2_Rate"
                    lblExample.Text = "e.g Tax2_Rate"
                Case "Tax3_Rate"
                    cmdFind.Text = "Find Tax3_Rate"
                    lblExample.Text = "e.g Tax3_Rate"
                Case "IsInActive"
                    cmdFind.Text = "Find InActive"
                    lblExample.Text = "e.g Inactive"
                Case "IncomeAccountID"
                    cmdFind.Text = "Find Income AccID"
                    lblExample.Text = "e.g Income AccoutID"
                Case "ExpenseAccountID"
                    cmdFind.Text = "Find Expense AccID"
                    lblExample.Text = "e.g Expense AccountID"
                Case "ExpType"
                    cmdFind.Text = "Find Expense Type"
                    lblExample.Text = "e.g Expense Type"

                Case Else
                    cmdFind.Text = "Find Code"
            End Select

            Session("fs_ExpOrderBy") = " ORDER BY " & lsSortOrder
            ' The current Find filter in fs_ExpWhere is kept when re-sorting.
            Session("fs_ExpsSQL") = Session("fs_ExpSelect") & Session("fs_ExpWhere") & Session("fs_ExpOrderBy") & ";"
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), CStr(Session("fs_ExpsSQL")), CShort(gridExp.CurrentPageIndex), 10, CInt(Session("MaximumRecords")), True)
            BindGrid(gridExp, dt, False)
            Session("fs_LastSortField") = e.SortExpression.ToString
            ' Stored under the upper-cased user ID as a string such as "ExpCost DESC". Page_Load
            ' prefixes this string with ORDER BY.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "EXP_GRID_SORTFLD", lsSortOrder, True, CType(Session("gs_UserID").ToUpper, String))
            ' After re-sorting, the form keys are blanked. SetGridEditMode(False) then loads the
            ' first row of the newly sorted grid.
            fp_ProcessSessionVariables(True)
            imgCover.Visible = True


            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False

            SetGridEditMode(False)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Uses an ordinal, case-sensitive comparison. An empty or missing expression is rejected.
    ''' </summary>
    Private Function ff_IsGridSortExpression(ByVal pSortExpression As String) As Boolean
        If String.IsNullOrEmpty(pSortExpression) Then Return False
        For Each col As DataGridColumn In gridExp.Columns
            If String.Equals(col.SortExpression, pSortExpression, StringComparison.Ordinal) Then Return True
        Next
        Return False
    End Function

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        ' Both print controls open the same "Expense Codes" report through gp_OpenReport.
        gp_OpenReport("Expense Codes", Session, Me.Page, False, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Expense Codes", Session, Me.Page, False, False)
    End Sub

    ''' <summary>
    ''' A markup typed with a leading "$" is taken as an amount and converted to a percentage of
    ''' cost: 100 / cost × amount. For cost 50 and "$10" that gives 20, formatted to
    ''' Session("No_Decimals") places (20.00 with 2). A cost of "0" or "0.0000", or a blank cost,
    ''' sets markup to 0 instead of dividing. Text without "$" is left as typed.
    ''' </summary>
    Private Sub txtExpMark_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExpMark.TextChanged
        If txtExpMark.Text.Trim.StartsWith("$") Then
            Dim lsMark As String = txtExpMark.Text.Trim.Substring(1, txtExpMark.Text.Trim.Length - 1)
            If txtExpCost.Text = "" Then
                txtExpCost.Text = "0"
            End If
            If txtExpCost.Text.Trim = "0" Or txtExpCost.Text.Trim = "0.0000" Then
                txtExpMark.Text = 0
            ElseIf lsMark <> "" And txtExpMark.Text.Trim <> "" And txtExpCost.Text.Trim <> "0" Then
                ' The cost may itself start with "$"; that character is stripped before
                ' conversion.
                txtExpMark.Text = FormatNumber(100 / Convert.ToDouble(IIf(txtExpCost.Text.Trim.StartsWith("$"), txtExpCost.Text.Trim.Substring(1, txtExpCost.Text.Trim.Length - 1), txtExpCost.Text.Trim)) * Convert.ToDouble(lsMark), CInt(Session("No_Decimals")), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                txtExpMark.Text = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows whose cell 12 reads "Yes" get the "Inactive" tooltip and a gray fore color. Cell 14's
    ''' numeric ExpType is replaced by its display name: 0 Other Charge Item, 1 Inventory, 2
    ''' Non-Inventory. Cells holding any other text, such as header text, are left unchanged.
    ''' </summary>
    Protected Sub gridExp_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridExp.ItemDataBound
        If e.Item.Cells(12).Text.Trim = "Yes" Then
            e.Item.ToolTip = "Inactive"
            e.Item.ForeColor = Color.FromArgb(0, 128, 128, 128)
        End If
        Dim lsExpType As String = e.Item.Cells(14).Text
        If lsExpType = CStr(0) Then
            e.Item.Cells(14).Text = "Other Charge Item"
        ElseIf lsExpType = CStr(1) Then
            e.Item.Cells(14).Text = "Inventory"
        ElseIf lsExpType = CStr(2) Then
            e.Item.Cells(14).Text = "Non-Inventory"
        End If

    End Sub

    ''' <summary>
    ''' Has no body. The Group pop-up is opened client-side by the onclick set in
    ''' fp_ControlAttributes.
    ''' </summary>
    Protected Sub lnkGroup_Click(sender As Object, e As System.EventArgs) Handles lnkGroup.Click

    End Sub

    Protected Sub cmdGroup_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles cmdGroup.Click

    End Sub

    ''' <summary>
    ''' Keeps ExpenseStatus in step with the box: 0 for active rows only, -1 for all. The grid
    ''' refill rebuilds fs_ExpSelect, but fs_ExpWhere is not rebuilt here.
    ''' </summary>
    Protected Sub chk_Status_CheckedChanged(sender As Object, e As System.EventArgs) Handles chk_Status.CheckedChanged
        If chk_Status.Checked = True Then
            Session("ExpenseStatus") = 0
        Else
            Session("ExpenseStatus") = -1
        End If
        fp_fillExpenseGrid()
    End Sub


    ''' <summary>
    ''' Adds the EmployeeControl row with ControlType 3 that links the current user to an Expense
    ''' ID, unless one exists already. Only pTable "Expense" with a type other than "DELETE" does
    ''' any work. A blank ID (without DoAll) or a blank table exits at once, and errors are
    ''' swallowed.
    ''' </summary>
    Public Sub fp_UpdateEmployeeControlTable(ByVal pID As String, ByVal pTable As String, Optional ByVal pType As String = "", Optional ByVal DoAll As Boolean = False)
        If pID.Trim = "" And Not DoAll Then Exit Sub
        If pTable.Trim = "" Then Exit Sub
        Try
            Dim lsSQL As String
            Select Case pType
                Case "DELETE"

                Case Else
                    Select Case pTable
                        Case "Expense"
                            lsSQL = "SELECT COUNT(*) FROM EmployeeControl WHERE EmployeeID = '" & Session("gs_UserID") & "' AND ControlType =3 AND ControlID='" & Replace(pID, "'", "''") & "';"
                            Dim lsCount As String = gf_ExecuteQueryScalar(lsSQL, CType(Session("CnGlobal"), OleDbConnection))
                            ' gf_ExecuteQueryScalar returns text. Both "0" and an empty result
                            ' mean no link exists yet.
                            If lsCount = "0" Or lsCount = "" Then
                                lsSQL = "INSERT INTO EmployeeControl(EmployeeControlID, EmployeeID, ControlType, ControlID, LastUpdated)"
                                ' The literal syntax depends on the provider. For "SQL" the GUID
                                ' and the UTC timestamp are written as quoted strings. Otherwise
                                ' the GUID uses the {guid {...}} form and the date is wrapped in #
                                ' delimiters.
                                If UCase(Session("gs_DataProvider")) = "SQL" Then
                                    lsSQL += " VALUES ('{" + System.Guid.NewGuid.ToString + "}','" & Session("gs_UserID") & "',3,'" & Replace(pID, "'", "''") & "','" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "');"
                                Else
                                    lsSQL += " VALUES ({guid {" + System.Guid.NewGuid.ToString + "}},'" & Session("gs_UserID") & "',3,'" & Replace(pID, "'", "''") & "',#" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#);"
                                End If
                                gf_ExecuteQuery(CType(Session("CnGlobal"), OleDbConnection), lsSQL)
                            End If
                        Case Else
                    End Select
            End Select

        Catch
            Exit Sub
        End Try

    End Sub

End Class
