' Lets a logged-in user choose which active employees belong in a saved per-user employee filter.
' On first load the page turns the user's security strings into session flags, then fills the
' grid. If the flag read from slot 4 is off, the grid shows only the user's own row; if the vendor
' box is ticked, it shows only IsSub rows. It then ticks the rows whose IDs appear in the saved
' EMP_FILTERS setting, and that setting is read again after every rebind from sorting or the
' vendor box. Saving walks the row checkboxes, builds a quoted comma list and writes it back under
' the upper-cased user ID.
Imports System.Web.UI.Page
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class filterpageemployee
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' When ticked, both grid queries add IsSub=-1, so only those employee rows are listed.
    ''' </summary>
    Protected WithEvents chkVendorOnly As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents LinkReturn As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdReturn As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSaveProjFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSaveProjFilters As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Each row's second cell holds the employee ID, and each row carries a checkbox named chkEmp
    ''' that the load and save routines find by its unique ID.
    ''' </summary>
    Protected WithEvents gridEmployee As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Not Page.IsPostBack = True Then
            cmdSaveProjFilters.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/saveglow.gif')")
            cmdSaveProjFilters.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/save.gif')")
            cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/closeglow.gif')")
            cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/close.gif')")

            ' The order matters: the security call sets giTERUDNUrTEs, which fp_loadGrid reads,
            ' and fp_LoadFilters can only tick rows once the grid is bound.
            fp_GetTimeCardUserSecurity(Session("gs_UserID"))
            fp_loadGrid()

            fp_LoadFilters()
            ' The heading takes the user's custom label for employees, so a missing
            ' gs_Employee_CusLabels_0 entry throws here.
            Label1.Text = Session("gs_Employee_CusLabels_0").ToString & " Filters"

        End If
    End Sub
    Private Sub fp_loadGrid()
        Dim ds As New DataTable
        Dim sSQLQuery As String
        If chkVendorOnly.Checked Then
            sSQLQuery = "SELECT EmployeeID, EmpFName, EmpLName, IsSub FROM Employee WHERE Status = 'Active' AND IsSub=-1 "
        Else
            sSQLQuery = "SELECT EmployeeID, EmpFName, EmpLName, IsSub FROM Employee WHERE Status = 'Active' "
        End If

        ' When the user may not read other users' entries, the list shrinks to the user's own row;
        ' doubling single quotes keeps an ID such as O'Neil inside the literal.
        If Session("giTERUDNUrTEs") = False Then
            sSQLQuery = sSQLQuery & " AND (EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
        End If
        sSQLQuery = sSQLQuery & " ORDER BY EmployeeID;"
        ' The arguments 0 and MaximumRecords cap how many rows are bound.
        ds = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSQLQuery, 0, 10, Session("MaximumRecords"), True)
        gridEmployee.DataSource = ds
        gridEmployee.DataBind()
    End Sub
    Private Sub fp_LoadFilters()
        Dim sFilterCodes As String = String.Empty
        Dim iEmployeeCount As Integer
        iEmployeeCount = gridEmployee.Items.Count
        Dim sSettingKey As String
        ' The saved value has the form 'E1','E2', as written by fp_SaveFilters; an empty setting
        ' leaves every box unticked.
        sSettingKey = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
        Dim iRow As Integer
        Dim sEmployeeID As String
        Dim chk As CheckBox
        Dim sChkCol As String
        If sSettingKey <> "" Then
            For iRow = 0 To iEmployeeCount - 1
                sEmployeeID = gridEmployee.Items.Item(iRow).Cells(1).Text
                ' Matching with the quotes included stops an ID from matching part of another, so
                ' E1 is not found inside 'E10'.
                If sSettingKey.IndexOf("'" & sEmployeeID & "'") >= 0 Then
                    ' Row items sit two places after the grid's own naming slots and are
                    ' zero-padded to two digits. Because & binds looser than +, 0 & iRow + 2 gives
                    ' "02" for row 0 and "09" for row 7, while row 8 gives "10".
                    If iRow < 8 Then
                        sChkCol = 0 & iRow + 2
                        chk = CType(FindControl("gridemployee$ctl" & sChkCol & "$chkEmp"), CheckBox)
                    Else
                        chk = CType(FindControl("gridemployee$ctl" & iRow + 2 & "$chkEmp"), CheckBox)
                    End If
                    ' A row whose checkbox can't be found is left as it is, not treated as an
                    ' error.
                    If Not IsNothing(chk) Then chk.Checked = True
                End If
            Next
        End If

    End Sub

    Private Sub LinkReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkReturn.Click
        Try
            MaintainScrollPositionOnPostBack = False
            ' Opened from the navigator, the page is a popup: it clears the marker, shows the last
            ' save status in the opener's status bar and closes itself. Otherwise it redirects to
            ' the stored return URL.
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                Page.ClientScript.RegisterClientScriptBlock( _
                 GetType(filterpageemployee), "1", "<script language=Javascript>window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "'; window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            ' Any failure during the return falls back to just closing the window.
            Page.ClientScript.RegisterClientScriptBlock( _
                 GetType(filterpageemployee), "2", "<script language=Javascript>window.close();</script>")
        End Try

    End Sub

    Private Sub cmdSaveProjFilters_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSaveProjFilters.Click
        fp_SaveFilters()
    End Sub
    Private Sub lnkSaveProjFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveProjFilters.Click
        fp_SaveFilters()
    End Sub
    Private Sub fp_SaveFilters()
        Try
            Dim sFilterCodes As String = String.Empty
            Dim sChkCol As String = String.Empty
            Dim chk As CheckBox
            Dim iEmployeeGridLength As Integer
            iEmployeeGridLength = gridEmployee.Items.Count
            Dim iRow As Integer

            ' Uses the same two-digit control-ID rule as fp_LoadFilters, so both must change
            ' together if the grid's naming changes.
            For iRow = 0 To iEmployeeGridLength - 1
                If iRow < 8 Then
                    sChkCol = 0 & iRow + 2
                    chk = CType(FindControl("gridemployee$ctl" & sChkCol & "$chkEmp"), CheckBox)
                Else
                    chk = CType(FindControl("gridemployee$ctl" & iRow + 2 & "$chkEmp"), CheckBox)
                End If
                If Not chk Is Nothing Then
                    If chk.Checked = True Then
                        sFilterCodes = sFilterCodes & "'" & gridEmployee.Items.Item(iRow).Cells(1).Text & "',"
                    End If
                End If
            Next
            ' For example, ticking E1 and E3 builds 'E1','E3', and the trailing comma is trimmed
            ' to give 'E1','E3'. Saving with nothing ticked writes an empty string, which clears
            ' the filter.
            If sFilterCodes <> "" Then sFilterCodes = sFilterCodes.TrimEnd(CType(",", Char))
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "EMP_FILTERS", sFilterCodes, True, Session("gs_UserID").ToUpper)
            Label2.Visible = True
            Label2.ForeColor = Color.FromArgb(0, 0, 0, 255 - (New Random(Me.GetHashCode()).Next Mod 10) * 10)
            Label2.Text = " Changes Applied Successfully"
            Page.ClientScript.RegisterClientScriptBlock( _
    GetType(filterpageemployee), "Alert Message", "<script language=Javascript> window.status= 'Changes Applied Successfully.'; </script>")
        Catch ex As Exception
            Label2.Visible = True
            Label2.Text = " Error Saving Data!" & ex.Message.ToString
            Page.ClientScript.RegisterClientScriptBlock( _
    GetType(filterpageemployee), "Alert Message", "<script language=Javascript> window.status= 'Error Saving Data!'; </script>")
        End Try
        ' This runs after both the success and the error branch, so the return handlers pass
        ' whichever message was set to the opener.
        Session("showStatus") = "Employee Filters:-" & Label2.Text
    End Sub
    Private Sub cmdReturn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Try
            MaintainScrollPositionOnPostBack = False
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                Page.ClientScript.RegisterClientScriptBlock( _
                 GetType(filterpageemployee), "1", "<script language=Javascript> window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "';window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock( _
                 GetType(filterpageemployee), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub

    ''' <summary>
    ''' Escapes text for a single-quoted JavaScript string inside a script block. Backslashes are
    ''' doubled first so the later escapes are not doubled again, and &lt; becomes \x3c so a
    ''' "&lt;/script&gt;" in the text cannot end the block.
    ''' </summary>
    Private Function fp_JsEncode(ByVal sText As String) As String
        Return sText.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("<", "\x3c")
    End Function

    Private Sub gridEmployee_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridEmployee.SortCommand
        Dim ds As New DataTable
        Dim sSortOrder As String
        ' Clicking the same column toggles its direction, and a new column starts ascending. For
        ' example, EmpLName gives ASC, EmpLName again gives DESC, then EmployeeID gives ASC.
        If Session("fs_LastSortField") = e.SortExpression.ToString Then
            If Session("fs_LastSortOrder") = "ASC" Then
                sSortOrder = e.SortExpression.ToString & " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                sSortOrder = e.SortExpression.ToString & " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If
        Else
            sSortOrder = e.SortExpression.ToString & " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If

        Session("fs_LastSortField") = e.SortExpression.ToString
        Dim sSQLQuery As String
        ' This rebuilds the same filters as fp_loadGrid, but with the user ID passed as a
        ' positional OleDb parameter. fp_loadGrid ignores the stored sort, so after a vendor
        ' toggle the grid returns to EmployeeID order while the session still holds the last sort
        ' field and direction.
        sSQLQuery = "SELECT EmployeeID, EmpFName, EmpLName, IsSub FROM Employee WHERE Status = 'Active' "
        If chkVendorOnly.Checked Then sSQLQuery = sSQLQuery & "AND IsSub=-1 "
        ' The same limit to the user's own employee row as in fp_loadGrid.
        If Session("giTERUDNUrTEs") = False Then sSQLQuery = sSQLQuery & "AND (EmployeeID = ?) "
        sSQLQuery = sSQLQuery & "ORDER BY " & sSortOrder & ";"
        Dim da As New OleDbDataAdapter(sSQLQuery, CType(Session("cnGlobal"), OleDbConnection))
        If Session("giTERUDNUrTEs") = False Then da.SelectCommand.Parameters.AddWithValue("@EmployeeID", CStr(Session("gs_UserID")))
        ' Fills at most MaximumRecords rows, starting from the first.
        da.Fill(0, Session("MaximumRecords"), ds)
        gridEmployee.DataSource = ds
        gridEmployee.DataBind()

        ' Rebinding creates fresh checkboxes, so the saved selection is applied again.
        fp_LoadFilters()
    End Sub

    ''' <summary>
    ''' Requerying with the new vendor setting drops rows that no longer qualify, then re-ticks the
    ''' saved ones that remain.
    ''' </summary>
    Private Sub chkVendorOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVendorOnly.CheckedChanged
        fp_loadGrid()
        fp_LoadFilters()
    End Sub

    Private Sub gridEmployee_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridEmployee.ItemDataBound
        Select Case e.Item.ItemType
            'Attach JS Script to check all (by header click)
            Case ListItemType.Header

                ' Only the header row gets script: its checkbox calls the client function
                ' selectAllChk with its own client ID and the row checkbox name.
                If Not e.Item.FindControl("chkHeader") Is Nothing Then
                    CType(e.Item.FindControl("chkHeader"), CheckBox).Attributes.Add("onclick", "javascript: selectAllChk('" & CType(e.Item.FindControl("chkHeader"), CheckBox).ClientID & "','chkEmp','gridEmployee',2);")
                End If

        End Select
    End Sub

    Private Sub fp_GetTimeCardUserSecurity(ByVal UID As String)
        Dim bAryWebUser(23) As Byte
        Dim iIdx As Short
        Dim iPos As Short
        Dim sPermissions As String

        ' Every permission starts granted. They are revoked below only when security is on and the
        ' matching slot reads 0, and the SUPERVISOR user returns early with all of them still
        ' granted.
        Session("giAllowToUseTC") = True
        Session("giTEAllowUpdate") = True
        Session("giTEAllowDelete") = True
        Session("giTERUDNUrTEs") = True
        Session("giTEAccesTopEval") = True
        Session("giAllowPostTEs") = True
        Session("giAllowBN_NB") = True
        Session("giTEAllowPrint") = True
        Session("giTEAllowMemo") = True
        Session("giTEAllowAddNew") = True
        Session("gi_TEAllowPostedEdit") = True
        Session("gi_TEAllowBilledEdit") = True
        Session("gi_TEShowBill_CostRates") = True
        Session("gi_TEAllowDescriptionEdit") = True
        Session("gi_TEAllow_RUD_EmpMNGR") = True
        Session("gi_TEAllow_OT") = True

        ' The 24 slots default to 1, so any slot the stored string does not reach counts as
        ' allowed.
        For iIdx = 0 To 23
            bAryWebUser(iIdx) = "1"
        Next

        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then Exit Sub

        sPermissions = gf_GetSecuritySettings(8, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        ' Empty fields are filled with 1. Replace does not handle overlapping matches, so runs of
        ' empties need several passes: "|||" becomes "|1||" and then "|1|1|". Stripping the first
        ' and last characters turns "|1|1|0|" into "1|1|0".
        sPermissions = sPermissions.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        If Left(sPermissions, 1) = "|" Then sPermissions = Mid(sPermissions, 2, sPermissions.Length - 2)
        iPos = 0
        ' Reading every second character takes one digit per field: "1|1|0" gives slots 0, 1 and 2
        ' the values 1, 1 and 0.
        For iIdx = 0 To Len(Trim(sPermissions)) - 1 Step 2
            Try
                bAryWebUser(iPos) = "1"
            Catch
            End Try
            Try
                ' A character that isn't a digit fails to convert and leaves the 1 set just above.
                ' Fields past slot 23 throw and are ignored.
                bAryWebUser(iPos) = sPermissions.Substring(iIdx, 1)
            Catch
            End Try
            iPos = iPos + 1
        Next

        If Session("gb_SecurityOn") = True Then
            ' Slots 5, 8, 11, 12 and 20 to 23 are read but never map to a flag here.
            If bAryWebUser(0) = 0 Then Session("giAllowToUseTC") = False
            If bAryWebUser(1) = 0 Then Session("giTEAllowUpdate") = False
            If bAryWebUser(2) = 0 Then Session("giTEAllowDelete") = False
            If bAryWebUser(3) = 0 Then Session("giTEAllowAddNew") = False
            If bAryWebUser(4) = 0 Then Session("giTERUDNUrTEs") = False
            If bAryWebUser(6) = 0 Then Session("giAllowPostTEs") = False
            If bAryWebUser(7) = 0 Then Session("giAllowBN_NB") = False
            If bAryWebUser(9) = 0 Then Session("giTEAccesTopEval") = False
            If bAryWebUser(10) = 0 Then Session("giTEAllowPrint") = False
            If bAryWebUser(13) = 0 Then Session("gi_TEAllowBilledEdit") = False
            If bAryWebUser(14) = 0 Then Session("giTEAllowMemo") = False
            If bAryWebUser(15) = 0 Then Session("gi_TEShowBill_CostRates") = False
            If bAryWebUser(16) = 0 Then Session("gi_TEAllowPostedEdit") = False
            If bAryWebUser(17) = 0 Then Session("gi_TEAllowDescriptionEdit") = False
            If bAryWebUser(18) = 0 Then Session("gi_TEAllow_RUD_EmpMNGR") = False
            If bAryWebUser(19) = 0 Then Session("gi_TEAllow_OT") = False
        End If
        ' Without the time-card permission, the page writes a refusal and ends the response, so
        ' neither grid loading nor filtering runs.
        If Session("giAllowToUseTC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have BillQuick Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        'Apply Project Control Security
        Dim bAryWebPM(4) As Byte
        For iIdx = 0 To 4
            bAryWebPM(iIdx) = "1"
        Next

        ' Project-control rights are parsed the same way into five slots. Only slot 0 is used, and
        ' unlike the flags above it is set whether or not gb_SecurityOn is on.
        sPermissions = gf_GetSecuritySettings(31, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        sPermissions = sPermissions.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        If Left(sPermissions, 1) = "|" Then sPermissions = Mid(sPermissions, 2, sPermissions.Length - 2)
        iPos = 0
        For iIdx = 0 To Len(Trim(sPermissions)) - 1 Step 2
            Try
                bAryWebPM(iPos) = "1"
            Catch
            End Try
            Try
                bAryWebPM(iPos) = sPermissions.Substring(iIdx, 1)
            Catch
            End Try
            iPos = iPos + 1
        Next
        If bAryWebPM(0) = 0 Then
            Session("gi_AllowProjectControl") = False
        Else
            Session("gi_AllowProjectControl") = True
        End If
    End Sub

End Class
