Imports System
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
''' <summary>
''' Code-behind for the page that lists, adds, edits, deletes and searches activity codes. Most
''' state lives in Session and not in page fields: permission flags, the current sort order, the
''' active/all filter, and the fields of the selected record. Every handler rebuilds its SQL from
''' those session values on each postback. The database connection is the OleDbConnection stored
''' under Session("cnGlobal").
''' </summary>
Public Class ActivityCodes
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Set only on the first load, from the MAX_RECORDS setting, with Session("MaximumRecords") as
    ''' the default. It is a page instance field, so its value lasts only for the request that set
    ''' it.
    ''' </summary>
    Dim fs_MaxRecords As Integer

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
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
    ''' <summary>
    ''' Two gates run first. A session whose stored ID does not match the current session ID is
    ''' treated as expired. A user without the main activity-code permission is turned away.
    ''' Response.End stops the request in both cases, so nothing below runs for them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("ID") <> Session.SessionID Then
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Session("MainSecurity_AC") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have Websuite permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        ' The page title and the number of decimal places come from session values set elsewhere.
        ' They are applied on every request, postbacks included.
        Page.Title = Session("Activity_CustomLabel")
        txtDecPlaces.Value = Session("No_Decimals")
        'put user code to initialize the page here
        gp_AddGlobalClientVar(Page)

        ' The first load sets things up in an order that matters. Security flags are computed
        ' before they are applied. Custom tax labels are read before they are shown.
        ' ActivityStatus is set before BindGrid filters on it. Account lists and default tax rates
        ' are filled before fp_NewActivity clears the form to them. On postbacks the controls keep
        ' their state from view state instead.
        If Not Page.IsPostBack() Then
            fp_getUserSecurityActivity(Session("gs_UserID"))
            fp_ImplementSecurities()
            ' The saved sort field is read per user: the flag True is passed along with the
            ' upper-cased user ID. ActivityID is the default. The result, such as "ORDER BY
            ' ActivityID", is kept in Session("fs_OrderBy_AC") so that paging and Find reuse the
            ' same order.
            Dim stemp As String = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_ACTIVITY", "ActivityID", True, Session("gs_UserID").ToUpper())
            Session("fs_OrderBy_AC") = stemp
            fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "")
            fp_GetActivityCodeCustomLabel()
            fp_DisplayActivityCustomLabels()
            fp_SetBrowserCompatabilitySettings()
            Session("ActivityStatus") = 0
            chk_Status.Checked = True
            fp_FillAccountCombos()
            BindGrid(stemp)
            ' Sets the starting direction that gridActivity_SortCommand flips when the same column
            ' header is clicked twice.
            Session("fs_LastSortOrder_AC") = "ASC"
            fp_GetACTaxRatesFromGlobalSettings()
            fp_NewActivity()
            stemp = Nothing
            fp_setControlAttributes()
            gp_SetCSSGrid(gridActivity)
        End If
    End Sub

    ''' <summary>
    ''' Loads the three global default tax rates, with "0" when a setting is missing.
    ''' fp_initializeControlValues copies these into the tax boxes whenever a blank new record is
    ''' prepared.
    ''' </summary>
    Public Sub fp_GetACTaxRatesFromGlobalSettings()
        Session("AC_RateTax1") = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "TAXES_TAX1AMT", "0", False, "")
        Session("AC_RateTax2") = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "TAXES_TAX2AMT", "0", False, "")
        Session("AC_RateTax3") = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "TAXES_TAX3AMT", "0", False, "")
    End Sub
    ''' <summary>
    ''' Fills the income and expense account drop-downs from the same query. Each entry shows the
    ''' account name and account type joined by " || ", sorted by type and then by name. A blank
    ''' item is appended and selected so that a record can have no account. Any failure is
    ''' swallowed, which leaves the lists as they were.
    ''' </summary>
    Public Sub fp_FillAccountCombos()
        Dim sSQL As String = ""
        Try
            sSQL = "SELECT AccountList.AccountID as ID, AccountList.AccountName  + ' || ' + AccountTypeList.AccountTypeName AS ActName "
            sSQL = sSQL & "FROM AccountTypeList INNER JOIN AccountList ON AccountTypeList.AccountTypeID = AccountList.AccountTypeID "
            sSQL = sSQL & "ORDER BY AccountTypeList.AccountTypeName, AccountList.AccountName;"
            DDIncAccntID.DataSource = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), sSQL, 0, 10, 1000, True)
            DDIncAccntID.DataBind()
            DDIncAccntID.DataValueField = "ID"
            DDIncAccntID.DataTextField = "ActName"
            ' The blank entry added after binding gives SelectedValue = "" an item to match.
            ' fp_initializeControlValues and fp_saveRecord depend on that when no account is
            ' chosen.
            DDIncAccntID.Items.Add("")
            DDIncAccntID.SelectedValue = ""

            DDExpnseAccntID.DataSource = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), sSQL, 0, 10, 1000, True)
            DDExpnseAccntID.DataBind()
            DDExpnseAccntID.DataValueField = "ID"
            DDExpnseAccntID.DataTextField = "ActName"
            DDExpnseAccntID.Items.Add("")
            DDExpnseAccntID.SelectedValue = ""
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fixes the widths of the entry boxes as inline styles, in pixels, so the layout does not
    ''' depend on the browser's default box sizes.
    ''' </summary>
    Private Sub fp_SetBrowserCompatabilitySettings()
        txtFind.Style.Add("width", "120")
        txtactcode.Style.Add("width", "141")
        txtactsub.Style.Add("width", "141")
        txtactdesc.Style.Add("width", "238")
        txtactcostrate.Style.Add("width", "64")
        txtactbillrate.Style.Add("width", "64")
        txtactotbillrate.Style.Add("width", "64")
        txtminhrs.Style.Add("width", "64")
        txtactrat1.Style.Add("width", "88")
        txtactrat2.Style.Add("width", "88")
        txtactrate3.Style.Add("width", "88")
        txtactmemo.Style.Add("width", "323")
    End Sub

    ''' <summary>
    ''' Attaches client-side script handlers by name. The server only writes attribute text, so the
    ''' named functions must exist in the page's script. Rate boxes accept digits only and call
    ''' RatesEdited on blur. Text boxes strip invalid characters. Image buttons swap to their glow
    ''' image on hover.
    ''' </summary>
    Private Sub fp_setControlAttributes()
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/master_information/activity_code.htm',false)")
        ' The handler returns false, so the click opens the group page in a popup named
        ' ActivityGroup and does not post back. Because the window has a name, repeated clicks
        ' reuse the same popup.
        cmdGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Activity/ActivityGroup.aspx','ActivityGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Activity/ActivityGroup.aspx','ActivityGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        txtactcostrate.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtactcostrate.Attributes.Add("onblur", "javascript:RatesEdited('txtactcostrate');")
        txtactcostrate.Attributes.Add("onkeypress", "javascript:return NumericOnly(event)")

        txtactbillrate.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtactbillrate.Attributes.Add("onblur", "javascript:RatesEdited('txtactbillrate');")
        txtactbillrate.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtactotbillrate.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtactotbillrate.Attributes.Add("onblur", "javascript:RatesEdited('txtactotbillrate');")
        txtactotbillrate.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtminhrs.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtminhrs.Attributes.Add("onblur", "javascript:RatesEdited('txtminhrs');")
        txtminhrs.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtactrat1.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtactrat1.Attributes.Add("onblur", "javascript:RatesEdited('txtactrat1');")
        txtactrat1.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtactrat2.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtactrat2.Attributes.Add("onblur", "javascript:RatesEdited('txtactrat2');")
        txtactrat2.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtactrate3.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtactrate3.Attributes.Add("onblur", "javascript:RatesEdited('txtactrate3');")
        txtactrate3.Attributes.Add("onkeypress", "javascript:return NumericOnly(event);")

        txtactcode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtactsub.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtactdesc.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtactmemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtactcode.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtactsub.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtactdesc.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtactmemo.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")
        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFind.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")

        cmdGroup.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/groupsglow.gif')")
        cmdGroup.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/groups.gif')")

    End Sub
    ''' <summary>
    ''' Applies the session permission flags to the controls. It can only take buttons away, never
    ''' give them back. SetGridEditMode calls it after enabling its own buttons, so a user's
    ''' permissions still win there. A missing read permission ends the response with a message.
    ''' </summary>
    Private Sub fp_ImplementSecurities()
        If Session("giAC_AllowRead") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<CENTER><br><br><br><br><br><br><br><br><br><FONT Face= 'Verdana' Color ='Navy'>You don't have Websuite permissions to access this page.</B></FONT><br><P><P><FONT Face= 'Verdana' Color ='Navy' size='2'>Contact your administrator.<BR>Thank You!</FONT></CENTER>")
            Response.End()
        End If
        If Session("giAC_AllowUpdate") = False Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If
        If Session("giAC_AllowDelete") = False Then
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
        End If
        If Session("giAC_AllowAddNew") = False Then
            cmdNew.Enabled = False
            lnkNew.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False
        End If
        If Session("giAC_AllowPrint") = False Then
            cmdPrint.Enabled = False
            lnkPrint.Enabled = False
        End If
        ' Without access to bill and cost rates, the three rate boxes are disabled and grid
        ' columns 9 to 11 are hidden. Those indexes follow the column order in the markup and must
        ' move with it.
        If Session("gi_AccesstoBRandCR") = False Then
            txtactbillrate.Enabled = False
            txtactcostrate.Enabled = False
            txtactotbillrate.Enabled = False
            gridActivity.Columns(9).Visible = False
            gridActivity.Columns(10).Visible = False
            gridActivity.Columns(11).Visible = False
        End If
        If Session("giAC_ActivityGroupRead") = False Then
            cmdGroup.Enabled = False
            lnkGroup.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the activity permission flags for the user. Every flag starts as True. A flag is
    ''' cleared only when security is on and the matching position in the user's security string is
    ''' 0.
    ''' </summary>
    Private Function fp_getUserSecurityActivity(ByVal UID As String) As Boolean
        Dim i As Short
        Dim ary(12) As Byte
        Dim EmpID As String
        Dim s As String

        Session("giAC_AllowRead") = True
        Session("giAC_AllowUpdate") = True
        Session("giAC_AllowDelete") = True
        Session("giAC_AllowAddNew") = True
        Session("giAC_AllowPrint") = True
        Session("giAC_ActivityGroupRead") = True
        Session("giAC_ActivityGroupUpdate") = True
        Session("giAC_AllowGroupDelete") = True
        Session("giAC_ActivityGroupAddNew") = True
        Session("giAC_AllowGroupPrint") = True
        Session("gi_AccesstoBRandCR") = True
        Session("giAC_SkipEmployeeControl") = True

        ' Each slot defaults to 1, meaning allowed. A position missing from a short security
        ' string therefore grants access.
        For i = 0 To 12
            ary(i) = "1"
        Next
        ' Reads the user's security string for area 1. The string is treated as single-character
        ' flags separated by "|".
        EmpID = gf_GetSecuritySettings(1, Session("gs_UserID"), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), True)

        ' Empty entries become 1. Replace does not match overlapping pairs, so one pass over "|||"
        ' only yields "|1||", and the next pass yields "|1|1|". For example, "0||1" becomes
        ' "0|1|1", which gives flags 0, 1, 1.
        s = EmpID.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        Dim counter As Short = 0
        ' Reads every second character, which skips the separators. For "0|1|1" it reads positions
        ' 0, 2 and 4.
        For i = 0 To Len(Trim(s)) - 1 Step 2
            Try
                ' Resets the slot to 1 first. If the next assignment fails, the slot stays
                ' allowed; this happens for a non-digit character that will not convert to Byte.
                ' Past index 12 both assignments fail and are ignored.
                ary(counter) = "1"
            Catch ex As Exception
            End Try

            Try
                ary(counter) = s.Substring(i, 1)
            Catch ex As Exception
            End Try
            counter = counter + 1
        Next

        If Session("gb_SecurityOn") = True Then
            If ary(0) = 0 Then Session("giAC_AllowRead") = False
            If ary(1) = 0 Then Session("giAC_AllowUpdate") = False
            If ary(2) = 0 Then Session("giAC_AllowDelete") = False
            If ary(3) = 0 Then Session("giAC_AllowAddNew") = False
            If ary(4) = 0 Then Session("giAC_AllowPrint") = False
            If ary(5) = 0 Then Session("giAC_ActivityGroupRead") = False
            If ary(6) = 0 Then Session("giAC_ActivityGroupUpdate") = False
            If ary(7) = 0 Then Session("giAC_AllowGroupDelete") = False
            If ary(8) = 0 Then Session("giAC_ActivityGroupAddNew") = False
            If ary(9) = 0 Then Session("giAC_AllowGroupPrint") = False
            If ary(10) = 0 Then Session("gi_AccesstoBRandCR") = False
            ' With fewer than 5 paid users, the employee-control restriction is always skipped
            ' whatever flag 11 says. Slot 12 is filled but never checked here.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giAC_SkipEmployeeControl") = True
            Else
                If ary(11) = 0 Then Session("giAC_SkipEmployeeControl") = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Keeps Save and Cancel off, and turns the group buttons off when the user may not read
    ''' activity groups.
    ''' </summary>
    Private Sub HideShowControls()

        If Session("giAC_ActivityGroupRead") = False Then
            cmdGroup.Enabled = False
            lnkGroup.Enabled = False
        End If
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False

    End Sub

    ''' <summary>
    ''' Sets the captions for the three tax fields. They default to Tax1, Tax2 and Tax3. A
    ''' CustomLabel row for 'Activity Code' whose field name is TAX1, TAX2 or TAX3 in any case
    ''' replaces the default, as long as its caption is not null. A failed query leaves the defaults
    ''' in place.
    ''' </summary>
    Private Sub fp_GetActivityCodeCustomLabel()
        Dim orstemp As OleDbDataReader = Nothing
        Dim ocmdTemp As OleDbCommand = Nothing
        Dim sSQL As String = String.Empty
        Dim sLabel As String

        Session("AC_CustomLabel_1") = "Tax1"
        Session("AC_CustomLabel_2") = "Tax2"
        Session("AC_CustomLabel_3") = "Tax3"

        sSQL = "SELECT cFieldName,cFieldCaption,cFieldMask FROM CustomLabel WHERE cTableName = 'Activity Code'"
        ocmdTemp = New OleDbCommand(sSQL, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
        Try
            orstemp = ocmdTemp.ExecuteReader()
            While orstemp.Read
                sLabel = CStr(orstemp("cFieldName")).ToUpper
                Select Case sLabel
                    Case "TAX1"
                        If Not IsDBNull(orstemp("cFieldCaption")) Then Session("AC_CustomLabel_1") = orstemp("cFieldCaption")
                    Case "TAX2"
                        If Not IsDBNull(orstemp("cFieldCaption")) Then Session("AC_CustomLabel_2") = orstemp("cFieldCaption")
                    Case "TAX3"
                        If Not IsDBNull(orstemp("cFieldCaption")) Then Session("AC_CustomLabel_3") = orstemp("cFieldCaption")
                End Select
            End While
        Catch ex As Exception
        Finally
            ' Closes the reader before disposing the command. The guard covers the case where
            ' ExecuteReader threw before the reader was assigned.
            If orstemp IsNot Nothing Then orstemp.Close()
            orstemp = Nothing
            ocmdTemp.Dispose()
            ocmdTemp = Nothing
            sSQL = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Shows the custom tax captions as form labels with a trailing colon, and as headers of grid
    ''' columns 6 to 8. A blank caption leaves the form label unchanged. The grid header is still
    ''' set to the blank caption.
    ''' </summary>
    Private Sub fp_DisplayActivityCustomLabels()
        Try
            If Trim(Session("AC_CustomLabel_1") & "") <> "" Then lbtax1.Text = Session("AC_CustomLabel_1") & ":"
            gridActivity.Columns(6).HeaderText = Session("AC_CustomLabel_1")

            If Trim(Session("AC_CustomLabel_2") & "") <> "" Then lbtax2.Text = Session("AC_CustomLabel_2") & ":"
            gridActivity.Columns(7).HeaderText = Session("AC_CustomLabel_2")

            If Trim(Session("AC_CustomLabel_3") & "") <> "" Then lbtax3.Text = Session("AC_CustomLabel_3") & ":"
            gridActivity.Columns(8).HeaderText = Session("AC_CustomLabel_3")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads the activity list into the grid. The argument must be a complete ORDER BY clause; it
    ''' is appended to the SQL as it stands, and the default is "ORDER BY ActivityID;". Errors are
    ''' swallowed. The grid is then shown or hidden by its item count.
    ''' </summary>
    Private Sub BindGrid(Optional ByVal sortfield As String = "ORDER BY ActivityID;")
        Try
            Dim SQL As String
            Dim dsTemp As New DataTable
            Dim oadptemp As OleDbDataAdapter
            ' ActivityStatus 0 means active rows only, through the filter IsInActive=0. Any other
            ' value, which is -1 here, drops the WHERE clause and lists active and inactive rows
            ' together.
            If Session("ActivityStatus") = 0 Then
                SQL = "SELECT * FROM Activity "
                ' Under employee control, the join keeps only activities listed for this user in
                ' EmployeeControl with ControlType 2. The join is skipped when the skip flag is
                ' set, when security is off, or when the user is SUPERVISOR. The same test appears
                ' in the sort, find and save code and must stay in step with it.
                If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                    SQL += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                    SQL += "ON Activity.ActivityID = EC.ControlID "
                End If
                SQL += " WHERE IsInActive=" & Session("ActivityStatus") & " " & sortfield
            Else
                SQL = "SELECT * FROM Activity "
                If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                    SQL += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                    SQL += "ON Activity.ActivityID = EC.ControlID "
                End If
                SQL += sortfield
            End If
            oadptemp = New OleDbDataAdapter(SQL, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            oadptemp.Fill(dsTemp)
            gridActivity.DataSource = dsTemp
            gridActivity.DataBind()
        Catch ex As Exception

        Finally
            ' Runs even after a failure, so an empty result or a failed query hides the grid
            ' instead of showing an empty frame.
            If gridActivity.Items.Count > 0 Then
                gridActivity.Visible = True
            Else
                gridActivity.Visible = False
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Leaves inline edit mode and rebinds with the default ActivityID order, not the order saved
    ''' in session.
    ''' </summary>
    Sub ItemsGrid_Cancel(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridActivity.CancelCommand
        gridActivity.EditItemIndex = -1
        BindGrid()
    End Sub
    ''' <summary>
    ''' Returns the index of the first grid row whose cell 1 holds the given activity ID. Cell 1 is
    ''' the key column everywhere else on this page. If no row matches, the result stays at the
    ''' Integer default of 0.
    ''' </summary>
    Function fp_setSelectedIndex(ByVal grdItmCount As Integer, ByVal ActID As String) As Integer
        Dim iCtr As Integer
        For iCtr = 0 To grdItmCount - 1
            If ActID = gridActivity.Items.Item(iCtr).Cells(1).Text Then
                fp_setSelectedIndex = iCtr
                Exit For
            End If
        Next
    End Function
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_NewActivity()
    End Sub

    ''' <summary>
    ''' Resets the form for a new record. Text is cleared, accounts go back to the blank entry, and
    ''' rates and minimum hours go to 0. The tax rates go to the global defaults loaded by
    ''' fp_GetACTaxRatesFromGlobalSettings.
    ''' </summary>
    Private Sub fp_initializeControlValues()
        txtactcode.Text = ""
        txtactsub.Text = ""
        txtactdesc.Text = ""
        ' Selecting the blank value throws if the blank item is not in the list, for example when
        ' fp_FillAccountCombos failed. The error is ignored so the reset can continue.
        Try
            DDIncAccntID.SelectedValue = ""
            DDExpnseAccntID.SelectedValue = ""
        Catch ex As Exception
        End Try
        txtactmemo.Text = ""
        txtactrat1.Text = Session("AC_RateTax1")
        txtactrat2.Text = Session("AC_RateTax2")
        txtactrate3.Text = Session("AC_RateTax3")
        txtactcostrate.Text = "0"
        txtactbillrate.Text = "0"
        txtactotbillrate.Text = "0"
        txtminhrs.Text = "0"
    End Sub
    ''' <summary>
    ''' Clears this page's session keys and then calls the client LogoutNavigator script. On Error
    ''' Resume Next means a failure in either step does not stop the other.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        On Error Resume Next

        MaintainScrollPositionOnPostBack = False
        fp_DisposeSessionVariables()
        Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Close Window", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub
    ''' <summary>
    ''' Releases the session values that this page sets for the selected record, sorting, searching,
    ''' labels and most permissions.
    ''' </summary>
    Private Sub fp_DisposeSessionVariables()
        Session("ActivityCode") = Nothing
        Session("ActivitySub") = Nothing
        Session("ActivityDescription") = Nothing
        Session("Tax1_Rate") = Nothing
        Session("Tax2_Rate") = Nothing
        Session("Tax3_Rate") = Nothing
        Session("AC_CostRate") = Nothing
        Session("AC_BillRate") = Nothing
        Session("AC_OTBillRate") = Nothing
        Session("AC_MinHours") = Nothing
        Session("AC_Memo") = Nothing
        Session("ActivityBillable") = Nothing
        Session("IsInActive") = Nothing
        Session("fs_LastSortOrder_AC") = Nothing
        Session("SortField_AC") = Nothing
        Session("MaximumRecords_AC") = Nothing
        Session("fs_sSQL_AC") = Nothing
        Session("fs_OrderBy_AC") = Nothing
        Session("giAC_AllowAddNew") = Nothing
        Session("giAC_AllowPrint") = Nothing
        Session("giAC_ActivityGroupRead") = Nothing
        Session("giAC_ActivityGroupUpdate") = Nothing
        Session("giAC_AllowGroupDelete") = Nothing
        Session("giAC_ActivityGroupAddNew") = Nothing
        Session("giAC_AllowGroupPrint") = Nothing
        Session("gi_AccesstoBRandCR") = Nothing
        Session("AC_CustomLabel_1") = Nothing
        Session("AC_CustomLabel_2") = Nothing
        Session("AC_CustomLabel_3") = Nothing
        Session("ActivityIncomeaccountid") = Nothing
        Session("ActivityExpenseaccountid") = Nothing
    End Sub

    ''' <summary>
    ''' Does the same as cmdClose_Click, except that the page's session keys are not cleared first.
    ''' </summary>
    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        On Error Resume Next

        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Close Window", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub

    ''' <summary>
    ''' Loads the selected row into session and then copies it to the form. The order matters
    ''' because fp_fillControls reads only from session.
    ''' </summary>
    Private Sub cmdedit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        fp_UpdateSessionVars()
        fp_fillControls()
    End Sub
    ''' <summary>
    ''' Reads the selected row's full record by its key from grid cell 1 and caches each field in
    ''' session. With no selection it alerts and stops. Errors are swallowed, which leaves the
    ''' earlier session values in place.
    ''' </summary>
    Private Sub fp_UpdateSessionVars()
        Dim strSelectedRowKey As String
        Dim SQL As String
        Dim cmdTemp As OleDbCommand
        Dim dtrTemp As OleDbDataReader

        Try
            If gridActivity.SelectedIndex < 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('Select the record from grid'); </script>")
                Exit Sub
            End If
            strSelectedRowKey = gridActivity.SelectedItem.Cells(1).Text
            SQL = "SELECT * FROM Activity WHERE ActivityID = ?;"

            ' Session keys are not case-sensitive, so "CnGlobal" finds the same connection as
            ' "cnGlobal".
            cmdTemp = New OleDbCommand(SQL, CType(Session("CnGlobal"), System.Data.OleDb.OleDbConnection))
            cmdTemp.Parameters.AddWithValue("@ActivityID", strSelectedRowKey)
            dtrTemp = cmdTemp.ExecuteReader()
            While dtrTemp.Read()
                ' Concatenating with "" turns DBNull into an empty string, so each cached value is
                ' a string.
                Session("ActivityID") = dtrTemp("ActivityID") & ""
                Session("ActivityCode") = dtrTemp("ActivityCode") & ""
                Session("ActivitySub") = dtrTemp("ActivitySub") & ""
                Session("ActivityDescription") = dtrTemp("ActivityDescription") & ""
                Session("ActivityIncomeaccountid") = dtrTemp("incomeaccountid") & ""
                Session("ActivityExpenseaccountid") = dtrTemp("expenseaccountid") & ""
                Session("Tax1_Rate") = dtrTemp("Tax1_Rate") & ""
                Session("Tax2_Rate") = dtrTemp("Tax2_Rate") & ""
                Session("Tax3_Rate") = dtrTemp("Tax3_Rate") & ""
                Session("AC_CostRate") = dtrTemp("AC_CostRate") & ""
                Session("AC_BillRate") = dtrTemp("AC_BillRate") & ""
                Session("AC_OTBillRate") = dtrTemp("OTBR") & ""
                Session("AC_MinHours") = dtrTemp("AC_MinHours") & ""
                Session("AC_Memo") = dtrTemp("AC_Memo") & ""
                ' The two flags are stored as "True" or "False" for fp_fillControls to convert
                ' back. A null flag leaves the previous record's value in session.
                If Not IsDBNull(dtrTemp("ActivityBillable")) Then
                    Session("ActivityBillable") = CStr(CBool(dtrTemp("ActivityBillable"))) & ""
                End If
                If Not IsDBNull(dtrTemp("IsInActive")) Then
                    Session("IsInActive") = CStr(CBool(dtrTemp("IsInActive"))) & ""
                End If

            End While
            dtrTemp.Close()
            dtrTemp = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies the cached session record into the form controls. The account lists are cleared with
    ''' SelectedIndex = -1 before their stored IDs are selected.
    ''' </summary>
    Private Sub fp_fillControls()
        txtactcode.Text = Session("ActivityCode")
        txtactsub.Text = Session("ActivitySub")
        txtactdesc.Text = Session("ActivityDescription")
        DDIncAccntID.SelectedIndex = -1
        DDExpnseAccntID.SelectedIndex = -1
        DDIncAccntID.SelectedValue = Session("ActivityIncomeaccountid")
        DDExpnseAccntID.SelectedValue = Session("ActivityExpenseaccountid")
        txtactrat1.Text = Session("Tax1_Rate")
        txtactrat2.Text = Session("Tax2_Rate")
        txtactrate3.Text = Session("Tax3_Rate")
        txtactcostrate.Text = Session("AC_CostRate")
        txtactbillrate.Text = Session("AC_BillRate")
        ' An empty overtime rate is shown as 0, the same as a new record.
        If Session("AC_OTBillRate").ToString <> "" Then
            txtactotbillrate.Text = Session("AC_OTBillRate")
        Else
            txtactotbillrate.Text = "0"
        End If
        txtminhrs.Text = Session("AC_MinHours")
        txtactmemo.Text = Session("AC_Memo")

        chkBillable.Checked = CBool(Session("ActivityBillable"))
        chkinactive.Checked = CBool(Session("IsInActive"))
    End Sub
    ''' <summary>
    ''' Greys out a row and gives it an Inactive tooltip when the text in its column 13 is exactly
    ''' "Yes".
    ''' </summary>
    Protected Sub gridActivity_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridActivity.ItemDataBound
        Dim status As String = e.Item.Cells(13).Text
        If status = "Yes" Then
            e.Item.ToolTip = ("Inactive")
            e.Item.ForeColor = Color.FromArgb(0, 128, 128, 128)
        End If
    End Sub
    ''' <summary>
    ''' Moves to the new page using the sort order saved in session. It then selects the first row
    ''' on that page and loads it into edit mode.
    ''' </summary>
    Protected Sub gridActivity_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridActivity.PageIndexChanged
        Try
            gridActivity.CurrentPageIndex = e.NewPageIndex
            BindGrid(Session("fs_OrderBy_AC"))
            gridActivity.SelectedIndex = 0
            SetGridEditMode()
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Switches the form to editing the selected grid row. Update, Delete and Cancel are enabled;
    ''' Save and New are disabled. The code and sub boxes are locked because together they form the
    ''' ActivityID key that the update matches on. Permissions are applied again after this so they
    ''' can take back buttons enabled here.
    ''' </summary>
    Private Sub SetGridEditMode()
        Try
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = True
            lnkUpdate.Enabled = True
            cmdDelete.Enabled = True
            lnkDelete.Enabled = True
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdNew.Enabled = False
            lnkNew.Enabled = False
            txtactcode.Enabled = False
            txtactsub.Enabled = False
            txtactdesc.Focus()
            fp_UpdateSessionVars()
            fp_fillControls()
            fp_ImplementSecurities()

            Dim ocmdTemp As OleDbCommand = Nothing
            Dim iCount As Integer

            ' Counts time entries that use the selected activity. The count sets which delete
            ' confirmation to show. If the query fails, iCount stays 0 and the plain confirmation
            ' is used.
            ocmdTemp = New OleDbCommand("Select COUNT(*) FROM TimeEntry  where ActivityID=?;", CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            ocmdTemp.Parameters.AddWithValue("@ActivityID", gridActivity.SelectedItem.Cells(1).Text.Trim())
            Try
                If Not IsDBNull(ocmdTemp.ExecuteScalar()) Then
                    iCount = ocmdTemp.ExecuteScalar()
                End If
            Catch
            Finally
                ocmdTemp.Dispose()
            End Try

            ' When time entries exist, the confirmation names both custom labels, for example "The
            ' Activity Is Used In Time Entry". A false return from confirm cancels the delete
            ' postback.
            If iCount > 0 Then
                cmdDelete.Attributes.Add("onclick", "javascript: return confirm('The " & Session("Activity_CustomLabel") & " Is Used In " & Session("TECustomLabel") _
                & ".\n Are You Sure You Want To Delete The Selected Row ?');")
                lnkDelete.Attributes.Add("onclick", "javascript:  return confirm('The " & Session("Activity_CustomLabel") & " Is Used In " & Session("TECustomLabel") _
                & ".\n Are You  Sure You  Want To Delete The Selected Row ?');")
            Else
                ' Removes any earlier handler first, so the button carries only one onclick.
                cmdDelete.Attributes.Remove("onclick")
                lnkDelete.Attributes.Remove("onclick")
                cmdDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")
                lnkDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub gridActivity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridActivity.SelectedIndexChanged
        SetGridEditMode()
    End Sub
    ''' <summary>
    ''' Both the image button and the link call the same save routine.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_saveRecord()
    End Sub
    ''' <summary>
    ''' Requires a non-blank code and description after trimming. If either is missing it queues an
    ''' alert and returns False.
    ''' </summary>
    Private Function ff_GeneralRequiredFieldsExists() As Boolean
        If txtactcode.Text.Trim() = "" Or txtactdesc.Text.Trim() = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('Activity Code and Description are required fields.'); </script>")
            ff_GeneralRequiredFieldsExists = False
            Exit Function
        End If
        ff_GeneralRequiredFieldsExists = True
    End Function
    ''' <summary>
    ''' Checks whether an activity with this ID already exists and queues an alert when it does. If
    ''' the query throws, nothing is assigned and the function returns False.
    ''' </summary>
    Private Function ff_IsDuplicateActID(ByVal NewActID As String) As Boolean
        Dim adpTemp As System.Data.OleDb.OleDbConnection
        Dim cmdTemp As System.Data.OleDb.OleDbCommand
        adpTemp = CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection)
        cmdTemp = New System.Data.OleDb.OleDbCommand("SELECT Count(*) FROM Activity WHERE ActivityID=?", adpTemp)
        cmdTemp.Parameters.AddWithValue("@ActivityID", Trim(NewActID))
        Try
            If cmdTemp.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('" & Session("Activity_CustomLabel") & "' +'ID already exists.' ); </script>")
                ff_IsDuplicateActID = True
                Exit Function
            Else
                ff_IsDuplicateActID = False
                Exit Function
            End If
        Catch ex As Exception

        Finally
            cmdTemp.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Puts the form into new-record mode. Code and sub are editable, Save follows the add
    ''' permission, Update, Delete and New are off, and the grid has no selection. The fields are
    ''' reset, and the delete confirmation handlers are removed because no row is selected.
    ''' </summary>
    Private Sub fp_NewActivity()
        txtactcode.Enabled = True
        txtactsub.Enabled = True

        txtactcode.Focus()
        If Session("giAC_ActivityGroupRead") = True Then
            cmdGroup.Enabled = True
            lnkGroup.Enabled = True
        End If
        cmdSave.Enabled = Session("giAC_AllowAddNew")
        lnkSave.Enabled = Session("giAC_AllowAddNew")
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        cmdNew.Enabled = False
        lnkNew.Enabled = False
        chkBillable.Checked = False
        gridActivity.SelectedIndex = -1
        fp_initializeControlValues()
        cmdDelete.Attributes.Remove("onclick")
        lnkDelete.Attributes.Remove("onclick")
    End Sub
    ''' <summary>
    ''' Inserts a new activity. The key is made from code and sub joined with a colon: code "ENG"
    ''' with sub "DES" gives ActivityID "ENG:DES", and an empty sub gives "ENG:". It stops on
    ''' missing required fields or a duplicate key. Any other failure shows a generic error alert.
    ''' </summary>
    Private Sub fp_saveRecord()
        Dim strSQL As String = String.Empty
        Try

            If ff_GeneralRequiredFieldsExists = False Then Exit Sub
            If ff_IsDuplicateActID(txtactcode.Text.Trim.ToUpper & ":" & txtactsub.Text.Trim.ToUpper) Then
                Exit Sub
            End If

            ' The query returns no rows, only the table's columns. This gives a correctly shaped
            ' DataTable for NewRow, and a SELECT that OleDbCommandBuilder can turn into the INSERT
            ' used by adpCust.Update.
            Dim strSelectQuery As String = "SELECT * FROM Activity WHERE 1 = 2 ;"
            Dim adpCust As OleDbDataAdapter = New OleDbDataAdapter(strSelectQuery, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            Dim dtsCust As DataTable = New DataTable
            Dim oCmd As OleDbCommandBuilder = New OleDbCommandBuilder(adpCust)
            Dim rowNew As DataRow
            Dim ActID As String = String.Empty

            adpCust.Fill(dtsCust)
            rowNew = dtsCust.NewRow()
            ActID = txtactcode.Text.Trim & ":" & txtactsub.Text.Trim
            rowNew("ActivityID") = ActID
            rowNew("ActivityCode") = txtactcode.Text.Trim
            rowNew("ActivitySub") = txtactsub.Text.Trim
            rowNew("ActivityDescription") = txtactdesc.Text.Trim
            rowNew("IncomeAccountID") = DDIncAccntID.SelectedValue
            rowNew("ExpenseAccountID") = DDExpnseAccntID.SelectedValue
            rowNew("Tax1_Rate") = txtactrat1.Text.Trim
            rowNew("Tax2_Rate") = txtactrat2.Text.Trim
            rowNew("Tax3_Rate") = txtactrate3.Text.Trim
            rowNew("AC_CostRate") = txtactcostrate.Text.Trim
            rowNew("AC_BillRate") = txtactbillrate.Text.Trim
            rowNew("OTBR") = txtactotbillrate.Text.Trim
            rowNew("AC_MinHours") = txtminhrs.Text.Trim
            rowNew("AC_Memo") = txtactmemo.Text.Trim
            ' True is stored as -1 and false as 0, the same values used by the update SQL and the
            ' Find search.
            If chkBillable.Checked = True Then
                rowNew("ActivityBillable") = -1
            Else
                rowNew("ActivityBillable") = 0
            End If
            If chkinactive.Checked = True Then
                rowNew("IsInactive") = -1
            Else
                rowNew("IsInactive") = 0
            End If
            rowNew("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)

            dtsCust.Rows.Add(rowNew)
            adpCust.Update(dtsCust)
            ' Registers the new activity with the group tables. Under employee control it also
            ' adds an EmployeeControl row for this user; without that row, BindGrid's join would
            ' hide the record the user just created.
            gp_UpdateGroupTables(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), ActID, "Activity", Session("gs_DataProvider"), "")
            If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                fp_UpdateEmployeeControlTable(ActID, "Activity")
            End If
            Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript>window.status='Data Saved Successfully';</script>")

            BindGrid("ORDER BY ActivityID;")

            ' fp_NewActivity then enables the code and sub boxes again and sets Save by
            ' permission, ready for the next entry.
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            txtactcode.Enabled = False
            txtactsub.Enabled = False
            fp_NewActivity()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try
    End Sub
    ''' <summary>
    ''' Updates the selected activity. Code and sub are not changed because they make up the key.
    ''' Numeric fields are written as US-format literals into the SQL text. Description, both
    ''' account IDs and the key are passed as parameters.
    ''' </summary>
    Private Sub fp_UpdateRecord()
        Dim SQL As New System.Text.StringBuilder
        Dim cmdTemp As OleDbCommand = Nothing


        Try
            Dim strSelectedRowKey As String = gridActivity.SelectedItem.Cells(1).Text.Trim.ToUpper
            If ff_GeneralRequiredFieldsExists() = False Then Exit Sub

            SQL.Append("UPDATE Activity SET ")
            SQL.Append("ActivityDescription=?,")
            ' gf_ConvertNumToUSDecimal formats each rate for the SQL text, so the decimal
            ' separator does not depend on the user's locale.
            SQL.Append("Tax1_Rate=" & gf_ConvertNumToUSDecimal(txtactrat1.Text.Trim) & ",")
            SQL.Append("Tax2_Rate=" & gf_ConvertNumToUSDecimal(txtactrat2.Text.Trim) & ",")
            SQL.Append("Tax3_Rate=" & gf_ConvertNumToUSDecimal(txtactrate3.Text.Trim) & ",")
            SQL.Append("AC_MinHours=" & gf_ConvertNumToUSDecimal(txtminhrs.Text.Trim) & ",")
            SQL.Append("AC_CostRate=" & gf_ConvertNumToUSDecimal(txtactcostrate.Text.Trim) & ",")
            SQL.Append("AC_BillRate=" & gf_ConvertNumToUSDecimal(txtactbillrate.Text.Trim) & ",")
            SQL.Append("OTBR=" & gf_ConvertNumToUSDecimal(txtactotbillrate.Text.Trim) & ",")
            SQL.Append("IncomeAccountID=?,")
            SQL.Append("ExpenseAccountID=?,")
            If chkBillable.Checked = True Then
                SQL.Append("ActivityBillable=-1,")
            Else
                SQL.Append("ActivityBillable=0,")
            End If
            If chkinactive.Checked = True Then
                SQL.Append("IsInactive=-1,")
            Else
                SQL.Append("IsInactive=0,")
            End If
            SQL.Append("AC_Memo='" & gf_CleanString(txtactmemo.Text.Trim) & "',")
            SQL.Append("LastUpdated='" & MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "'")
            SQL.Append(" WHERE ActivityID=?;")
            cmdTemp = New OleDbCommand(SQL.ToString(), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            ' OleDb binds "?" placeholders by position, not by name. These four parameters must
            ' stay in the same order as the placeholders: description, income account, expense
            ' account, and then the ActivityID in the WHERE clause.
            cmdTemp.Parameters.AddWithValue("@ActivityDescription", txtactdesc.Text.Trim)
            cmdTemp.Parameters.AddWithValue("@IncomeAccountID", DDIncAccntID.SelectedValue)
            cmdTemp.Parameters.AddWithValue("@ExpenseAccountID", DDExpnseAccntID.SelectedValue)
            cmdTemp.Parameters.AddWithValue("@ActivityID", strSelectedRowKey)
            cmdTemp.ExecuteNonQuery()

            BindGrid("ORDER BY ActivityID;")
            Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> window.status='Data Updated successfully.'; </script>")
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        Finally
        End Try
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_UpdateRecord()
    End Sub
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DelRecord()
    End Sub
    ''' <summary>
    ''' Deletes the selected activity unless it is one of the configured standard codes. A status of
    ''' 0 from gf_DeleteRecord reports success. The grid is reloaded and its first row selected in
    ''' any case.
    ''' </summary>
    Private Sub fp_DelRecord()
        Dim strSelectedRowKey As String = String.Empty
        Dim intStatus As Short = 0
        If gridActivity.SelectedIndex < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('Select a record to delete'); </script>")
            Exit Sub
        End If

        If ff_CheckforStandardCodes(gridActivity.SelectedItem.Cells(1).Text.Trim, "Delete") Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('This Activity is a standard BillQuick Activity and cannot be deleted'); </script>")
            Exit Sub
        Else
            Try
                strSelectedRowKey = gridActivity.SelectedItem.Cells(1).Text.Trim
                intStatus = gf_DeleteRecord(strSelectedRowKey, "ActivityID", "Activity", CStr(Session("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
                If intStatus = 0 Then Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript>window.status='Data Deleted Successfully';</script>")
                fp_Cancel()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reports whether an ID is one of the four standard activities for vacation, sick, holiday and
    ''' comp time, as set in the settings. For example, "gen:vac" upper-cases to "GEN:VAC" and
    ''' matches the default. "Delete" is always refused for these IDs. "Update" is refused if the
    ''' typed code and sub differ from the ID or Billable is checked. Any other action returns
    ''' False.
    ''' </summary>
    Private Function ff_CheckforStandardCodes(ByVal ID As String, ByVal action As String) As Boolean
        ' The four settings are re-read on each call, with GEN:VAC, GEN:SICK, GEN:HOL and GEN:COMP
        ' as defaults. They are cached in session and then compared after upper-casing both sides.
        System.Web.HttpContext.Current.Session("gs_DefaultGENVAC") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "ACTIVITY_VAC", "GEN:VAC", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENSICK") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "ACTIVITY_SICK", "GEN:SICK", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENHOL") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "ACTIVITY_HOL", "GEN:HOL", False, "")
        System.Web.HttpContext.Current.Session("gs_DefaultGENCOMP") = gf_GetSettings(CType(System.Web.HttpContext.Current.Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "ACTIVITY_COMP", "GEN:COMP", False, "")

        Dim sAct As String = ID.ToUpper()
        If sAct = CStr(Session("gs_DefaultGENCOMP")).ToUpper() OrElse sAct = CStr(Session("gs_DefaultGENHOL")).ToUpper() OrElse sAct = CStr(Session("gs_DefaultGENSICK")).ToUpper() OrElse sAct = CStr(Session("gs_DefaultGENVAC")).ToUpper() Then
            Select Case action
                Case "Delete"
                    Return True
                Case "Update"
                    If (txtactcode.Text.Trim.ToUpper + ":" + txtactsub.Text.Trim.ToUpper <> ID) Or chkBillable.Checked Then
                        Return True
                    Else
                        Return False
                    End If


            End Select
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the values of the four standard-activity parameters, each preceded by a comma, for
    ''' example ",GEN:VAC,GEN:SICK". The row order is whatever the database returns. On error the
    ''' result is Nothing.
    ''' </summary>
    Private Function ff_getStandardActivityCodes() As String
        Dim orstemp As OleDbDataReader = Nothing
        Dim ocmdTemp As OleDbCommand = Nothing
        Dim sSQL As String = String.Empty
        Dim strres As String = String.Empty

        Try
            sSQL = "Select ParamName,ParamValue from BQSTable where ParamName='ACTIVITY_COMP' or ParamName='ACTIVITY_HOL' or ParamName='ACTIVITY_SICK' or ParamName='ACTIVITY_VAC'"
            ocmdTemp = New OleDbCommand(sSQL, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
            orstemp = ocmdTemp.ExecuteReader()
            While orstemp.Read
                strres = strres & "," & orstemp("ParamValue")

            End While
            Return (strres)
        Catch ex As Exception
        Finally
            ocmdTemp.Dispose()
            If orstemp IsNot Nothing Then orstemp.Close()
        End Try

    End Function
    ''' <summary>
    ''' Cancels the current action by reloading the grid in the default order and going back to
    ''' new-record mode. New is then enabled again by permission, since fp_NewActivity turns it off.
    ''' Cancel itself is disabled.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        BindGrid("ORDER BY ActivityID;")
        fp_NewActivity()
        cmdNew.Enabled = Session("giAC_AllowAddNew")
        lnkNew.Enabled = Session("giAC_AllowAddNew")
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub
    ''' <summary>
    ''' Opens the activity codes report, passing the current session and page.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        gp_OpenReport("Activity Codes Master File", Session, Me.Page, True, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Activity Codes Master File", Session, Me.Page, True, False)
    End Sub
    ''' <summary>
    ''' Sorts the grid by a clicked column. Clicking the same column again flips between ASC and
    ''' DESC; a new column starts at ASC. For example, ActivityCode gives "ORDER BY ActivityCode
    ''' ASC", and a second click gives DESC. The chosen order is saved per user under
    ''' GRIDSORTFIELD_ACTIVITY, which Page_Load reads on the next visit.
    ''' </summary>
    Private Sub gridActivity_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridActivity.SortCommand
        Dim dsTemp As New DataTable
        Try
            Dim strSortExpression As String
            ' Only sort expressions declared on the grid's own columns are accepted, because the
            ' expression is concatenated into the ORDER BY text.
            If Not ff_IsGridSortExpression(e.SortExpression.ToString()) Then Exit Sub
            If Session("fs_LastSortField_AC") = e.SortExpression.ToString() Then

                If Session("fs_LastSortOrder_AC") = "ASC" Then
                    strSortExpression = e.SortExpression.ToString() & " DESC"
                    Session("fs_LastSortOrder_AC") = "DESC"
                Else
                    strSortExpression = e.SortExpression.ToString() & " ASC"
                    Session("fs_LastSortOrder_AC") = "ASC"
                End If
            Else
                strSortExpression = e.SortExpression.ToString() & " ASC"
                Session("fs_LastSortOrder_AC") = "ASC"
            End If
            Session("SortField_AC") = e.SortExpression.ToString()
            ' The sort field also becomes the column that Find searches, so the Find button's
            ' caption is updated to match.
            fp_ChangeButtonCaption(Session("SortField_AC"))
            Session("fs_OrderBy_AC") = "ORDER BY " & strSortExpression
            Session("fs_sSQL_AC") = "SELECT * FROM Activity "
            If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                Session("fs_sSQL_AC") += "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                Session("fs_sSQL_AC") += "ON Activity.ActivityID = EC.ControlID "
            End If
            Session("fs_sSQL_AC") += Session("fs_OrderBy_AC") & ";"
            dsTemp = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), Session("fs_sSQL_AC"), CShort(gridActivity.CurrentPageIndex), CShort(CInt(Session("MaximumRecords_AC"))), 0, False)
            ' The grid is filled by BindGrid using the new order, with the active/inactive filter
            ' still applied.
            BindGrid(Session("fs_OrderBy_AC"))
            Session("fs_LastSortField_AC") = e.SortExpression.ToString()
            gridActivity.SelectedIndex = 0
            gf_WriteSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "GRIDSORTFIELD_ACTIVITY", strSortExpression, True, Session("gs_UserID").ToUpper())
            SetGridEditMode()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when a column has a non-blank SortExpression that equals the given text
    ''' exactly, case included.
    ''' </summary>
    Private Function ff_IsGridSortExpression(ByVal sExpr As String) As Boolean
        For Each col As DataGridColumn In gridActivity.Columns
            If col.SortExpression <> "" AndAlso col.SortExpression = sExpr Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Sets the Find button caption and example text for the column being searched. Unknown fields
    ''' show the captions for the activity code.
    ''' </summary>
    Private Sub fp_ChangeButtonCaption(ByVal setText As String)
        Select Case setText
            Case "IsProduct"
                cmdFind.Text = "Find Product"
                lblExample.Text = "e.g Product"
            Case "ActivitySub"
                cmdFind.Text = "Find Sub"
                lblExample.Text = "e.g Sub"
            Case "ActivityCode"
                cmdFind.Text = "Find Code"
                lblExample.Text = "e.g Code"
            Case "ActivityDescription"
                cmdFind.Text = "Find Description"
                lblExample.Text = "e.g Description"
            Case "AC_CostRate"
                cmdFind.Text = "Find Cost Rate"
                lblExample.Text = "e.g Cost Rate"
            Case "AC_BillRate"
                cmdFind.Text = "Find Bill Rate"
                lblExample.Text = "e.g Bill Rate"
            Case "OTBR"
                cmdFind.Text = "Find OT Bill Rate"
                lblExample.Text = "e.g OT Bill Rate"
            Case "ActivityBillable"
                cmdFind.Text = "Find Billable"
                lblExample.Text = "e.g Billable "
            Case "AC_MinHours"
                cmdFind.Text = "Find Min Hrs"
                lblExample.Text = "e.g Min Hrs"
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
                lblExample.Text = "e.g InActive"
            Case "IncomeAccountID"
                cmdFind.Text = "Find Income AccID"
                lblExample.Text = "e.g Income AccoutID"
            Case "ExpenseAccountID"
                cmdFind.Text = "Find Expense AccID"
                lblExample.Text = "e.g Expense AccountID"
            Case Else
                cmdFind.Text = "Find Code"
                lblExample.Text = "e.g Code"
        End Select
    End Sub

    ''' <summary>
    ''' Searches the column saved in Session("SortField_AC"), which defaults to ActivityID, for rows
    ''' containing the typed text. Rows are counted first so an empty result can be reported without
    ''' rebinding. Matches are shown in the current session sort order.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        Dim ocmdTemp As OleDbCommand = Nothing
        Try
            Dim dsTemp As New DataTable
            Dim sSQL As String = String.Empty
            Dim sSQL1 As String = String.Empty
            Dim Hold As String = String.Empty
            If Session("SortField_AC") = "" Then
                Session("SortField_AC") = "ActivityID"
            End If

            ' For the two yes/no columns, text containing "y" is rewritten as -1 and text
            ' containing "n" as 0, the stored flag values. "Yes" becomes -1 and "No" becomes 0.
            ' Hold keeps the typed text so it can be put back in the box afterwards.
            If Session("SortField_AC") = "ActivityBillable" Or Session("SortField_AC") = "IsInActive" Then
                If InStr(txtFind.Text.ToLower().Trim(), "y") Then
                    Hold = txtFind.Text
                    txtFind.Text = "-1"
                End If
                If InStr(txtFind.Text.ToLower().Trim(), "n") Then
                    Hold = txtFind.Text
                    txtFind.Text = "0"
                End If
            End If
            If Not txtFind.Text = "" Then
                ' Single quotes are doubled before the text goes into the LIKE pattern.
                sSQL = " WHERE (" & Session("SortField_AC") & " Like '%" & txtFind.Text.Replace("'", "''") & "%') "
            Else
                ' A blank search reloads the full list in ActivityID order. The count below then
                ' runs with no WHERE clause.
                BindGrid("ORDER BY ActivityID;")
            End If
            Dim sSQLSelect As String = "SELECT COUNT(*) FROM Activity "
            If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                sSQLSelect += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                sSQLSelect += " ON Activity.ActivityID = EC.ControlID "
            End If
            ocmdTemp = New OleDbCommand(sSQLSelect & sSQL, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))

            Dim iCount As Integer
            If Not IsDBNull(ocmdTemp.ExecuteScalar()) Then
                iCount = CInt(ocmdTemp.ExecuteScalar())
                If iCount = 0 Then
                    ocmdTemp.Dispose()
                    gridActivity.VirtualItemCount = iCount
                    If Hold <> "" Then
                        txtFind.Text = Hold
                    End If
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion,\n leave the search box blank and click on Find.'); </script>")
                    ' Leaving here still runs the Finally block, so the first row is selected and
                    ' edit mode is set even when nothing was found.
                    Exit Sub
                Else
                    gridActivity.VirtualItemCount = iCount
                    sSQL1 = "SELECT * FROM Activity "
                    If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper() <> "SUPERVISOR" Then
                        sSQL1 += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Session("gs_UserID") & "') EC "
                        sSQL1 += " ON Activity.ActivityID = EC.ControlID "
                    End If
                    sSQL1 += sSQL & Session("fs_OrderBy_AC") & ";"

                    dsTemp = ff_findRows(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), sSQL1)
                    gridActivity.DataSource = dsTemp
                    gridActivity.DataBind()
                    ' A search on the inactive column must see inactive rows, so the status filter
                    ' switches to all and its checkbox is cleared to match.
                    If Session("SortField_AC") = "IsInActive" Then
                        Session("ActivityStatus") = -1
                        chk_Status.Checked = False
                    End If
                    If Hold <> "" Then
                        txtFind.Text = Hold
                    End If
                End If
            Else
                If Hold <> "" Then
                    txtFind.Text = Hold
                End If
                iCount = 1
                gridActivity.VirtualItemCount = iCount
                Page.ClientScript.RegisterClientScriptBlock(GetType(ActivityCodes), "Alert Message", "<script language=Javascript> alert('Your search did not return any data.Please enter correct search value. \n To display data without any search criterion, leave the search box blank and click on Find.'); </script>")

            End If
            gridActivity.SelectedIndex = 0
            SetGridEditMode()

        Catch ex As Exception
        Finally
            ' Runs on every path. It disposes the command and selects the first grid row in edit
            ' mode.
            ocmdTemp.Dispose()
            ocmdTemp = Nothing
            gridActivity.SelectedIndex = 0
            SetGridEditMode()
        End Try
    End Sub
    ''' <summary>
    ''' Fills and returns a table for the given SQL. The data adapter opens the connection if it is
    ''' closed and closes it again after filling.
    ''' </summary>
    Function ff_findRows(ByRef pcnGlobal As OleDbConnection, ByVal SQL As String) As DataTable
        Dim oadpTemp As New OleDbDataAdapter(SQL, pcnGlobal)
        Dim odstTemp As New DataTable

        oadpTemp.Fill(odstTemp)

        Return (odstTemp)
    End Function
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_NewActivity()
    End Sub
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_saveRecord()
    End Sub
    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_UpdateRecord()
    End Sub
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        BindGrid("ORDER BY ActivityID;")
        fp_NewActivity()
        cmdNew.Enabled = Session("giAC_AllowAddNew")
        lnkNew.Enabled = Session("giAC_AllowAddNew")
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
    End Sub
    ''' <summary>
    ''' Used after a delete. It reloads the grid in ActivityID order and selects its first row.
    ''' </summary>
    Private Sub fp_Cancel()
        Try
            BindGrid("ORDER BY ActivityID;")
            gridActivity.SelectedIndex = 0
            SetGridEditMode()
        Catch

        End Try
    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DelRecord()
    End Sub

    ''' <summary>
    ''' The button's onclick returns false and opens the group popup on the client, so a click does
    ''' not post back to this handler.
    ''' </summary>
    Protected Sub cmdGroup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdGroup.Click

    End Sub

    Protected Sub lnkGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkGroup.Click

    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
    End Sub

    ''' <summary>
    ''' Checked shows only active activities, stored as status 0. Unchecked shows all activities,
    ''' stored as -1. The grid is rebound in ActivityID order.
    ''' </summary>
    Protected Sub chk_Status_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Status.CheckedChanged
        If chk_Status.Checked = True Then
            Session("ActivityStatus") = 0
        Else
            Session("ActivityStatus") = -1
        End If
        BindGrid("ORDER BY ActivityID;")
    End Sub


    ''' <summary>
    ''' Records that the current user may see the given item by inserting an EmployeeControl row
    ''' with ControlType 2. This is done only for the "Activity" table and only when no such row
    ''' exists yet. A "DELETE" request changes nothing. Errors are swallowed.
    ''' </summary>
    Public Sub fp_UpdateEmployeeControlTable(ByVal pID As String, ByVal pTable As String, Optional ByVal pType As String = "", Optional ByVal DoAll As Boolean = False)
        Dim sSQL As String


        'just in case...
        If pID.Trim = "" And DoAll = False Then Exit Sub
        ' A blank table name always exits. A blank ID exits unless DoAll is set.
        If pTable.Trim = "" Then Exit Sub

        Try
            Select Case pType
                Case "DELETE"
                    'at this time, we simply let any deleted records stay in the EmployeeControl table

                Case Else
                    Select Case pTable
                        Case "Activity"
                            Dim scheck As String
                            sSQL = "SELECT COUNT(*) FROM EmployeeControl WHERE EmployeeID = '" & Session("gs_UserID") & "' AND ControlType =2 AND ControlID='" & pID.Replace("'", "''") & "';"
                            scheck = gf_ExecuteQueryScalar(sSQL, CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
                            ' An empty result is treated like a count of 0, so the row is
                            ' inserted.
                            If scheck = "0" Or scheck = "" Then
                                sSQL = "INSERT INTO EmployeeControl(EmployeeControlID, EmployeeID, ControlType, ControlID, LastUpdated)"
                                ' The GUID and date literals depend on the provider. For "SQL"
                                ' both are quoted strings. For other providers the GUID uses {guid
                                ' {...}} and the date is wrapped in # marks in US format.
                                If UCase(Session("gs_DataProvider")) = "SQL" Then
                                    sSQL += " VALUES ('{" + Guid.NewGuid.ToString + "}','" & Session("gs_UserID") & "',2,'" & pID.Replace("'", "''") & "','" & DateTime.UtcNow & "');"
                                Else
                                    sSQL += " VALUES ({guid {" + Guid.NewGuid.ToString + "}},'" & Session("gs_UserID") & "',2,'" & pID.Replace("'", "''") & "',#" & MakeUSDATE(DateTime.UtcNow, False) & "#);"
                                End If
                                gf_ExecuteQuery(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), sSQL)
                            End If
                    End Select
            End Select

        Catch ex As Exception
        End Try

    End Sub
End Class
