' Sets up the bill review page. It fills the view-by list, sets label text from custom-label
' session keys, and applies per-user permission flags from session to inputs and commands. It also
' hides and sizes fields, and restores or saves the user's filter choices as one comma-separated
' settings string. fp_GetLastUserInfo reads that string through gf_GetSettings, and
' fp_SaveDisplaySettings writes it back in the same field order, so the two must change together.
' fp_NavigateToHome clears the page's session entries, replaces the JI_ModifiedBill array, saves
' the settings and registers a client script. Label code calls ToString on session entries such as
' Client_CustomLabel, so those entries must be set before these methods run.
Imports System.Web.SessionState
Imports Microsoft.VisualBasic
Imports System.Web
Imports Jayrock.Json
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO

Partial Public Class BReview
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


#End Region
    ''' <summary>
    ''' The cast fails at run time if the configured profile object is not a DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

#Region " 'Application, 'Session, 'Request, 'Response Implementations "
    'The following implementation will allow you to use 'Application, 'Session, 'Request, 'Response directly from your code as you would from your .aspx file.

    'This new property will return the same instance of the ASP _ApplicationClass class 
    'that ASP.NET uses when resolving the 'Application object.
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ' The cast fails if the running application instance is not the page's global_asax
            ' class.
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Kept in the session, so each user has their own 101 x 10 array (indices 0..100 and 0..9).
    ''' </summary>
    Private Shared Property JI_ModifiedBill() As Object(,)
        Get
            ' A missing entry, or an entry of another type, gives Nothing here and is replaced by
            ' a fresh array that is also stored. The getter therefore never returns Nothing, and
            ' later reads return the same instance, so element writes last without calling the
            ' setter.
            Dim lvBill As Object(,) = TryCast(HttpContext.Current.Session("JI_ModifiedBill"), Object(,))
            If lvBill Is Nothing Then
                lvBill = New Object(100, 9) {}
                HttpContext.Current.Session("JI_ModifiedBill") = lvBill
            End If
            Return lvBill
        End Get
        Set(ByVal value As Object(,))
            HttpContext.Current.Session("JI_ModifiedBill") = value
        End Set
    End Property

    ''' <summary>
    ''' Only commas are replaced, so a value such as "1,000" is stored as "1%2C000" and stays one
    ''' field when the settings string is split on commas.
    ''' </summary>
    Private Shared Function fp_EscapeSetting(ByVal pvText As String) As String
        Return Replace(pvText, ",", "%2C")
    End Function

    ''' <summary>
    ''' Reverses fp_EscapeSetting when text fields are read back, so "1%2C000" becomes "1,000"
    ''' again.
    ''' </summary>
    Private Shared Function fp_UnescapeSetting(ByVal pvText As String) As String
        Return Replace(pvText, "%2C", ",")
    End Function

#Region "BR Methods"

    Private Sub fp_NavigateToHome()
        ' A failing step, such as a missing session entry while saving settings, is skipped so the
        ' remaining clean-up and the script registration still run.
        On Error Resume Next
        Session("BR_SelectedBillNo") = Nothing
        Session("BR_TEDProjectID") = Nothing
        Session("BR_TEDProjectName") = Nothing
        Session("BR_TEDClientID") = Nothing
        Session("dtBR") = Nothing
        Session("BR_BSDInclExp") = Nothing
        Session("BR_BillSchedProjects") = Nothing
        Session("BR_BSRetainer") = Nothing
        Session("BR_BillSchedAmount") = Nothing
        Session("BR_BSDCounterReal") = Nothing
        Session("BR_BSDNotes") = Nothing
        Session("BR_ENTRIES_UPDATED") = ""
        Session("isJI") = False
        ' Replacing the array here clears it only for the user leaving the page.
        JI_ModifiedBill = New Object(100, 9) {}
        fp_ChangeLtoN()
        ' Saving here lets the next visit restore the same view and dates through
        ' fp_GetLastUserInfo.
        fp_SaveDisplaySettings()
        Me.MaintainScrollPositionOnPostBack = False
        ' The block is keyed by page type and "Alert Message", so a second registration in the
        ' same request is not emitted twice. The page must define the LogoutNavigator client
        ' function.
        Page.ClientScript.RegisterClientScriptBlock(GetType(BReview), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub
    Private Sub fp_ToggleLabels()


        ' The cases follow the order in which fp_FillViewByCombo adds items. For example, index 2
        ' with a project label of "Job" gives "Job Mgr From:". An index outside 0 to 7 leaves the
        ' label unchanged.
        Select Case cmbViewBy.SelectedIndex
            Case 0
                lblFrom.Text = Session("Client_CustomLabel").ToString() & " From:"
            Case 1
                lblFrom.Text = Session("gs_Project_CusLabels_0").ToString() & " From:"
            Case 2
                lblFrom.Text = Session("gs_Project_CusLabels_0").ToString() & " Mgr From:"
            Case 3
                lblFrom.Text = Session("Client_CustomLabel").ToString() & " Group From:"
            Case 4
                lblFrom.Text = Session("gs_Project_CusLabels_0").ToString() & " Group From:"
            Case 5
                lblFrom.Text = Session("gs_Project_CusLabels_0").ToString() & " Mgr Group From:"
            Case 6
                lblFrom.Text = Session("Client_CustomLabel").ToString() & " Manager From:"
            Case 7
                lblFrom.Text = "Contract Type From:"
        End Select

        ' The filters link shows only for the first three views, which are the client, project and
        ' project manager views.
        lnkFilters.Visible = cmbViewBy.SelectedIndex < 3

    End Sub
    Private Sub fp_ImplementCustomLabels()
        ' Columns are chosen by position, so reordering the grid's columns moves these headers.
        ' The grid is rebound after the change.
        gridBR.Columns(4).HeaderText = Session("gs_Project_CusLabels_0").ToString() & " ID"
        gridBR.Columns(5).HeaderText = Session("Client_CustomLabel").ToString() & " ID"
        gridBR.DataBind()
    End Sub

    Private Sub fp_ImplementSecurity()

        ' The session value is compared late-bound, so a missing flag counts as False and the
        ' method exits with every control left enabled.
        If Session("gb_SecurityOn") = False Then Exit Sub

        'Allow Update
        If Session("AllowUpdate_BR") = False Then
            txtInvNo.ReadOnly = True
            ' txtRetainer and txtDiscount are set again further down from ApplyRetainer_BR and
            ' ApplyDiscount_BR, so their final read-only state follows those flags, not
            ' AllowUpdate_BR.
            txtRetainer.ReadOnly = True
            txtDiscount.ReadOnly = True
            txtMST.ReadOnly = True
            txtMET.ReadOnly = True
            txtNetBill.ReadOnly = True
            txtPerComplete.ReadOnly = True

            ddInvMonth.Enabled = False
            ddInvDay.Enabled = False
            ddInvYear.Enabled = False

            lnkInvPrevDay.Enabled = False
            lnkInvToday.Enabled = False
            lnkInvNextDay.Enabled = False
        End If

        'update memo
        txtMemo.ReadOnly = Not Session("UpdateMemo_BR")

        'PROCESS
        cmdProcess.Enabled = Session("AllowToBill_BR")
        ' Each link copies its button's state, so both routes to an action are on or off together.
        ' A missing session flag converts to False.
        lnkProcess.Enabled = cmdProcess.Enabled

        'TIME DETAILS
        cmdTD.Enabled = Session("ViewTD_BR")
        lnkTD.Enabled = Session("ViewTD_BR")

        'EXPENSE DETAILS
        cmdExpDetails.Enabled = Session("ViewExpDetails_BR")
        lnkExpDetails.Enabled = Session("ViewExpDetails_BR")


        'Print
        cmdPrint.Enabled = Session("AllowPrint_BR")
        lnkPrint.Enabled = Session("AllowPrint_BR")

        'Apply Retainer
        txtRetainer.ReadOnly = Not Session("ApplyRetainer_BR")

        'Apply Discount
        txtDiscount.ReadOnly = Not Session("ApplyDiscount_BR")

        'Allow create Draft Invoice
        cmdDraft.Enabled = Session("AllowCreateDraftInv_BR")
        lnkDraft.Enabled = Session("AllowCreateDraftInv_BR")

        'Allow to bill other user/Projects
        If Session("AllowBillOtherMgrs_BR") = False Then
            ' Users who may not bill for other managers are held to the project manager view. The
            ' From/To lists are refilled so they match that locked view.
            cmbViewBy.SelectedIndex = 2
            cmbViewBy.Enabled = False
            fp_FillFromToCombos()
        End If

    End Sub
    Private Sub fp_HideFields()

        ' visibility:hidden keeps each field's layout space. The controls are still rendered, so
        ' their values stay in the page.
        txtActualServiceAmt.Style.Item("visibility") = "hidden"
        txtMainExpenseTax.Style.Item("visibility") = "hidden"
        txtMainServiceTax.Style.Item("visibility") = "hidden"
        txtContractAmount.Style.Item("visibility") = "hidden"
        txtServiceAmtBilledtoDate.Style.Item("visibility") = "hidden"
        txtClientRetApplied.Style.Item("visibility") = "hidden"
        txtWUD.Style.Item("visibility") = "hidden"

        txtServiceTaxAmt.Style.Item("visibility") = "hidden"
        txtExpTaxAmt.Style.Item("visibility") = "hidden"

    End Sub
    Private Sub fp_SetControlSizes()

        ' Widths are written as inline CSS on each control.
        cmbViewBy.Style.Add("width", "120px")
        cmbFrom.Style.Add("width", "185px")
        cmbTo.Style.Add("width", "185px")
        txtminBillAmt.Style.Add("width", "56px")

        txtInvNo.Style.Add("width", "88px")
        txtDiscount.Style.Add("width", "80px")
        txtRetainer.Style.Add("width", "80px")
        txtMST.Style.Add("width", "80px")
        txtMET.Style.Add("width", "80px")
        txtNetBill.Style.Add("width", "96px")
        lblInvNum.Style.Add("width", "72px")
        txtServiceAmt.Style.Add("width", "80px")
        txtRetAvail.Style.Add("width", "80px")
        txtExpAmt.Style.Add("width", "72px")
        txtClientRetAvail.Style.Add("width", "80px")
        txtContractAmt.Style.Add("width", "80px")
        txtPerComplete.Style.Add("width", "78px")
        txtMemo.Style.Add("width", "272px")
        txtMemo.Style.Add("height", "52px")

    End Sub
    Private Sub fp_GetLastUserInfo()

        ' A bad stored value, such as an index beyond a list's items, skips only that assignment
        ' and the later ones still run.
        On Error Resume Next

        Dim lvDRet As String
        Dim laSplit() As String

        ' The user ID is upper-cased to match the key used when saving. The default "0" splits
        ' into a single element, which leads to the Else branch.
        lvDRet = gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "BR_DisplaySettings", "0", True, UCase(Session("gs_UserID")))
        laSplit = Split(lvDRet, ",")

        ' Saved strings hold 14 fields, indices 0 to 13. Any string with more than three fields
        ' takes this branch.
        If UBound(laSplit) > 2 Then

            ' The view and the filter flag are set before fp_FillFromToCombos, so the From/To
            ' lists are built for the saved view before their saved indices are applied. The
            ' stored flag "-1" converts to True and "0" to False.
            cmbViewBy.SelectedIndex = laSplit(0)
            chkFilters.Checked = laSplit(11)
            fp_FillFromToCombos()

            cmbFrom.SelectedIndex = laSplit(1)
            cmbTo.SelectedIndex = laSplit(2)

            ' The day, month and year order matches the order fields 3 to 8 are written in
            ' fp_SaveDisplaySettings.
            ddFromDay.SelectedIndex = laSplit(3)
            ddFromMonth.SelectedIndex = laSplit(4)
            ddFromYear.SelectedIndex = laSplit(5)

            ddToDay.SelectedIndex = laSplit(6)
            ddToMonth.SelectedIndex = laSplit(7)
            ddToYear.SelectedIndex = laSplit(8)

            txtminBillAmt.Text = fp_UnescapeSetting(laSplit(9))

            ddRows.SelectedIndex = laSplit(10)

            txtFrom.Text = fp_UnescapeSetting(laSplit(12))
            txtTo.Text = fp_UnescapeSetting(laSplit(13))

        Else

            ' With no usable saved string, both date ranges start at today and are set by value
            ' rather than by index.
            ddFromMonth.SelectedValue = Month(Now())
            ddFromDay.SelectedValue = Day(Now())
            ddFromYear.SelectedValue = Year(Now())

            ddToMonth.SelectedValue = Month(Now())
            ddToDay.SelectedValue = Day(Now())
            ddToYear.SelectedValue = Year(Now())

            txtminBillAmt.Text = "0"
            ddRows.SelectedIndex = 0
            chkFilters.Checked = False

            fp_FillFromToCombos()

        End If

    End Sub
    Private Sub fp_SaveDisplaySettings()

        Dim lvValue As String
        Dim lvUserID As String

        lvUserID = Session("gs_UserID").ToUpper
        ' Field positions must match the indices read in fp_GetLastUserInfo. These are 0 view, 1
        ' to 2 From/To, 3 to 5 from date, 6 to 8 to date, 9 minimum amount, 10 rows, 11 filters,
        ' and 12 to 13 From/To text.
        lvValue = cmbViewBy.SelectedIndex
        lvValue = lvValue & "," & cmbFrom.SelectedIndex
        lvValue = lvValue & "," & cmbTo.SelectedIndex
        lvValue = lvValue & "," & ddFromDay.SelectedIndex
        lvValue = lvValue & "," & ddFromMonth.SelectedIndex
        lvValue = lvValue & "," & ddFromYear.SelectedIndex

        lvValue = lvValue & "," & ddToDay.SelectedIndex
        lvValue = lvValue & "," & ddToMonth.SelectedIndex
        lvValue = lvValue & "," & ddToYear.SelectedIndex

        ' Text values have commas escaped so they do not shift later fields when read back.
        lvValue = lvValue & "," & fp_EscapeSetting(txtminBillAmt.Text)
        lvValue = lvValue & "," & ddRows.SelectedIndex
        ' CInt(True) is -1 in Visual Basic, so a checked box is stored as "-1" and an unchecked
        ' one as "0".
        lvValue = lvValue & "," & CInt(chkFilters.Checked)

        lvValue = lvValue & "," & fp_EscapeSetting(txtFrom.Text)
        lvValue = lvValue & "," & fp_EscapeSetting(txtTo.Text)

        ' The settings are stored per user under the upper-cased ID, the same key
        ' fp_GetLastUserInfo reads.
        gf_WriteSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "BR_DisplaySettings", lvValue, True, lvUserID)

    End Sub
    Private Sub fp_FillViewByCombo()

        ' Clearing first keeps repeated calls from adding duplicates. The order of the Add calls
        ' fixes the indices used by fp_ToggleLabels and fp_ImplementSecurity.
        cmbViewBy.Items.Clear()
        cmbViewBy.Items.Add(Session("Client_CustomLabel").ToString())
        cmbViewBy.Items.Add(Session("gs_Project_CusLabels_0").ToString())
        cmbViewBy.Items.Add((Session("gs_Project_CusLabels_0").ToString() & " Manager"))
        cmbViewBy.Items.Add((Session("Client_CustomLabel").ToString() & " Group"))
        cmbViewBy.Items.Add((Session("gs_Project_CusLabels_0").ToString() & " Group"))
        cmbViewBy.Items.Add((Session("gs_Project_CusLabels_0").ToString() & " Manager Group"))
        cmbViewBy.Items.Add((Session("Client_CustomLabel").ToString() & " Manager"))
        cmbViewBy.Items.Add("Contract Type")

    End Sub

#End Region


End Class
