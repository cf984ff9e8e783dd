' Lets a logged-in user choose which activities make up their saved activity filter, shown as a
' checkbox grid. On first load it sets the user's activity permission flags in session, queries
' the active activities (narrowed to the user's assigned ones when employee control applies),
' binds them and re-ticks the rows stored in the user's saved setting. Sorting re-queries, rebinds
' and re-ticks the same way. Saving writes the ticked codes back to that setting and records a
' status message in session, which the return handlers pass to the opening window or leave behind
' before redirecting.
#Region " Options and Imports "
Option Explicit On

Imports System.Drawing
Imports System.Web.UI.WebControls
#End Region

Partial Class FilterPageActivity
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Load and only calls the empty designer initializer.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

#Region " Page Load "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A session whose stored ID does not match the current session ID is treated as expired;
        ' Response.End stops the request, so nothing below runs for it.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        If Not Page.IsPostBack Then
            ' Must run before the query is built, because it sets giAC_SkipEmployeeControl, which
            ' decides whether the employee-control join is added.
            fp_getUserSecurityActivity(Session("gs_UserID"))

            Dim dt As New DataTable
            Dim sSQL As String

            sSQL = "SELECT ActivityID, ActivityDescription, ActivityBillable "
            sSQL = sSQL & "FROM Activity "
            ' The join applies only when employee control is not skipped, security is on and the
            ' user is not SUPERVISOR (compared in upper case). Single quotes in the user ID are
            ' doubled so it stays one SQL string literal.
            If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                sSQL = sSQL & "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID"), "'", "''") & "') EC "
                sSQL = sSQL & "ON Activity.ActivityID = EC.ControlID "
            End If
            sSQL = sSQL & "WHERE IsInActive <> -1 ORDER BY ActivityID;"

            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSQL, 0, 10, Session("MaximumRecords"), True)

            cmdSaveProjFilters.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/saveglow.gif')")
            cmdSaveProjFilters.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/save.gif')")

            cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/closeglow.gif')")
            cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/close.gif')")

            gridActivity.DataSource = dt
            gridActivity.DataBind()

            ' Ticks must be restored after DataBind, because binding recreates the row checkboxes
            ' unticked.
            fp_LoadFilters()
        End If

    End Sub
#End Region

#Region " Grid "
    Private Sub gridActivity_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridActivity.SortCommand
        'Sort column here
        Dim sSortExpression As String

        ' Only an expression that matches a grid column's SortExpression or one of the three
        ' selected field names reaches the ORDER BY built below; anything else leaves the grid
        ' unchanged.
        If Not fp_IsGridSortExpression(e.SortExpression) Then
            Exit Sub
        End If

        ' Clicking the same column again flips the direction; a different column always starts
        ' ascending. For example, ActivityDescription clicked twice gives ASC then DESC, and
        ' clicking ActivityID next gives ActivityID ASC.
        If Session("fs_LastSortField") = e.SortExpression.ToString Then
            If Session("fs_LastSortOrder") = "ASC" Then
                sSortExpression = e.SortExpression.ToString & " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                sSortExpression = e.SortExpression.ToString & " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If
        Else
            sSortExpression = e.SortExpression.ToString & " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If

        Session("fs_LastSortField") = e.SortExpression.ToString

        Dim dt As New DataTable
        Dim sSQL As String

        sSQL = "SELECT ActivityID, ActivityDescription, ActivityBillable "
        sSQL = sSQL & "FROM Activity "
        ' Uses the session flags set during the first load, so the same rows as the initial query
        ' are returned, only reordered.
        If Session("giAC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
            sSQL = sSQL & "INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 2 AND EmployeeControl.EmployeeID = '" & Replace(Session("gs_UserID"), "'", "''") & "') EC "
            sSQL = sSQL & "ON Activity.ActivityID = EC.ControlID "
        End If
        sSQL = sSQL & "WHERE IsInActive <> -1  ORDER BY " & sSortExpression & ";"

        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSQL, 0, 10, Session("MaximumRecords"), True)

        gridActivity.DataSource = dt
        gridActivity.DataBind()

        ' Rebinding for the sort clears the ticks, so the saved filter is applied again.
        fp_LoadFilters()
    End Sub

    ''' <summary>
    ''' Case-insensitive match, so "activityid" is accepted for ActivityID; null or empty never
    ''' matches.
    ''' </summary>
    Private Function fp_IsGridSortExpression(ByVal sExpression As String) As Boolean
        If String.IsNullOrEmpty(sExpression) Then
            Return False
        End If
        For Each col As DataGridColumn In gridActivity.Columns
            If Not String.IsNullOrEmpty(col.SortExpression) AndAlso String.Equals(col.SortExpression, sExpression, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        For Each sField As String In New String() {"ActivityID", "ActivityDescription", "ActivityBillable"}
            If String.Equals(sField, sExpression, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function
#End Region

#Region " Save Filters "
    Private Sub fp_SaveFilters()
        Try
            Dim ls_FiChecked As String = String.Empty
            Dim sCtrlName As String = String.Empty

            ' Each row's checkbox is looked up by its generated name: row index i maps to ctl(i +
            ' 2), zero-padded to two digits below index 8. Index 0 gives ctl02, index 7 gives
            ' ctl09 and index 8 gives ctl10.
            Dim liNumOfRowsInGrid As Integer = gridActivity.Items.Count
            For liIndex As Integer = 0 To liNumOfRowsInGrid - 1 Step 1
                If liIndex < 8 Then
                    sCtrlName = 0 & CStr(liIndex + 2)
                Else
                    sCtrlName = CStr(liIndex + 2)
                End If

                Dim chkTemp As CheckBox = CType(FindControl("gridActivity$ctl" & sCtrlName & "$chkSel"), CheckBox)
                If chkTemp IsNot Nothing Then
                    If chkTemp.Checked = True Then
                        ' Cells(1) holds the activity code. Each ticked code is stored wrapped in
                        ' single quotes, giving a list such as 'A1','B2', so the loader can search
                        ' for an exact quoted code.
                        ls_FiChecked &= "'" & gridActivity.Items(liIndex).Cells(1).Text & "',"
                    End If
                End If

            Next liIndex

            ' Only the trailing comma is trimmed. With nothing ticked, an empty string is still
            ' written, which clears the saved filter.
            If ls_FiChecked <> "" Then
                ls_FiChecked = ls_FiChecked.TrimEnd(","c)
            End If

            ' Saved under ACTIVITY_FILTERS for the upper-cased user ID, the same key
            ' fp_LoadFilters reads.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ACTIVITY_FILTERS", ls_FiChecked, True, Session("gs_UserID").ToUpper)

            Label2.Visible = True
            ' Random.Next is non-negative, so Mod 10 gives 0 to 9 and the last argument (blue)
            ' falls between 165 and 255, seeded from this page's hash code.
            Label2.ForeColor = Color.FromArgb(0, 0, 0, 255 - (New System.Random(Me.GetHashCode).Next() Mod 10) * 10)

            Label2.Text = " Changes Applied Successfully"
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageActivity), "Alert Message", "<script language=Javascript> window.status= 'Changes Applied Successfully.'; </script>")

        Catch Exp As Exception

            Label2.Visible = True
            Label2.Text = " Error Saving Data!" & Exp.Message.ToString
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageActivity), "Alert Message", "<script language=Javascript> window.status= 'Error Saving Data!';  </script>")
        End Try

        ' Set after the Try so the success text and the error text are both kept, e.g. "Activity
        ' Filters:- Changes Applied Successfully", for the return handlers to show.
        Session("showStatus") = "Activity Filters:-" & Label2.Text

    End Sub

    Private Sub lnkSaveProjFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSaveProjFilters.Click
        fp_SaveFilters()
    End Sub


    Private Sub cmdSaveProjFilters_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSaveProjFilters.Click
        fp_SaveFilters()
    End Sub

#End Region

#Region " Return "
    Private Sub LinkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkReturn.Click
        Try
            ' When opened from the Navigator, the flag is cleared, the saved status is shown in
            ' the opener's status bar and this window closes. Otherwise the browser is sent back
            ' to ReturnURL.
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageActivity), "1", "<script language=Javascript>window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "'; window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            ' Any failure in either branch falls back to just closing the window.
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageActivity), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub


    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Try
            ' Same behaviour as LinkReturn_Click, for the image button.
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageActivity), "1", "<script language=Javascript> window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "';window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageActivity), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub

    ''' <summary>
    ''' Backslashes are escaped first so the ones added by the later replacements are not doubled.
    ''' "It's" becomes It\'s, and "&lt;" becomes \x3c, so the text cannot end the surrounding script
    ''' block.
    ''' </summary>
    Private Function fp_JsEncode(ByVal sText As String) As String
        Return sText.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("<", "\x3c")
    End Function

#End Region

#Region " Load Filters "

    Private Sub fp_LoadFilters()
        Dim ls_FiChecked As String = String.Empty

        Dim liNumOfRowsInGrid As Integer = gridActivity.Items.Count

        ' The saved string is the quoted, comma-separated code list written by fp_SaveFilters; an
        ' empty value leaves every row unticked.
        Dim profileFilter As String = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ACTIVITY_FILTERS", "", True, UCase(Session("gs_UserID")))

        If profileFilter <> "" Then
            For liIndex As Integer = 0 To liNumOfRowsInGrid - 1 Step 1

                Dim code As String = gridActivity.Items(liIndex).Cells(1).Text

                ' Matching on the quoted code avoids partial hits: code A1 is found in 'A1','B2'
                ' but not inside 'A10'.
                If profileFilter.IndexOf("'" & code & "'") >= 0 Then
                    ' Uses the same index-to-name mapping as fp_SaveFilters (ctl02 for the first
                    ' row, ctl10 for the ninth).
                    If liIndex < 8 Then
                        ls_FiChecked = 0 & CStr(liIndex + 2)
                        Dim chkTemp As CheckBox = CType(FindControl("gridActivity$ctl" & ls_FiChecked & "$chkSel"), CheckBox)

                        chkTemp.Checked = True
                    Else
                        Dim chkTemp As CheckBox = CType(FindControl("gridActivity$ctl" & CStr(liIndex + 2) & "$chkSel"), CheckBox)

                        chkTemp.Checked = True
                    End If
                End If

            Next liIndex
        End If

    End Sub

#End Region


#Region " ItemDataBound "
    Private Sub gridActivity_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridActivity.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                If e.Item.FindControl("chkHeader") IsNot Nothing Then
                    ' The header checkbox calls the client-side selectAllChk with its own client
                    ' ID, the row checkbox ID chkSel and the grid ID, so it can tick or untick
                    ' every row at once.
                    CType(e.Item.FindControl("chkHeader"), System.Web.UI.WebControls.CheckBox).Attributes.Add("onclick", "javascript: selectAllChk('" + CType(e.Item.FindControl("chkHeader"), System.Web.UI.WebControls.CheckBox).ClientID + "','chkSel','gridActivity',2);")
                End If
        End Select
    End Sub
#End Region


    Private Function fp_getUserSecurityActivity(ByVal UID As String) As Boolean

        Dim up_enabled(12) As Byte

        ' Every permission starts as allowed; flags are cleared below only when security is on and
        ' the matching setting is 0.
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

        Dim icnt As Int16
        ' All 13 slots default to 1, so a setting string that is short or missing leaves the
        ' remaining permissions enabled.
        For icnt = 0 To 12
            up_enabled(icnt) = CByte("1")
        Next icnt

        Dim strTare As String = gf_GetSecuritySettings(1, Session("gs_UserID"), Session("cnGlobal"), True)
        ' Empty fields between pipes are filled with 1 so each field keeps its position. Three
        ' passes are needed because a single Replace skips overlapping pairs: "0||||1" becomes
        ' "0|1||1|1" and then "0|1|1|1|1".
        strTare = strTare.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|") 'This handles empty security settings
        Dim i_Pos1 As Int16
        ' Reads every second character, assuming single-character flags separated by one
        ' delimiter. "1|0|1" gives slots 0=1, 1=0 and 2=1.
        For i_Pos As Int16 = 0 To (Len(Trim(strTare)) - 1) Step 2
            Try
                up_enabled(i_Pos1) = CByte("1")
            Catch
            End Try
            Try
                ' A non-digit character fails CByte and the slot keeps the 1 set just before; an
                ' index past 12 fails on both assignments, and both errors are swallowed.
                up_enabled(i_Pos1) = CByte(strTare.Substring(i_Pos, 1)) 'enabled?
            Catch
            End Try
            i_Pos1 += 1
        Next i_Pos

        If Session("gb_SecurityOn") = True Then
            If up_enabled(0) = 0 Then
                Session("giAC_AllowRead") = False
            End If
            If up_enabled(1) = 0 Then
                Session("giAC_AllowUpdate") = False
            End If
            If up_enabled(2) = 0 Then
                Session("giAC_AllowDelete") = False
            End If
            If up_enabled(3) = 0 Then
                Session("giAC_AllowAddNew") = False
            End If
            If up_enabled(4) = 0 Then
                Session("giAC_AllowPrint") = False
            End If
            If up_enabled(5) = 0 Then
                Session("giAC_ActivityGroupRead") = False
            End If
            If up_enabled(6) = 0 Then
                Session("giAC_ActivityGroupUpdate") = False
            End If
            If up_enabled(7) = 0 Then
                Session("giAC_AllowGroupDelete") = False
            End If
            If up_enabled(8) = 0 Then
                Session("giAC_ActivityGroupAddNew") = False
            End If
            If up_enabled(9) = 0 Then
                Session("giAC_AllowGroupPrint") = False
            End If
            If up_enabled(10) = 0 Then
                Session("gi_AccesstoBRandCR") = False
            End If

            ' With fewer than 5 paid users, employee control is always skipped regardless of slot
            ' 11.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giAC_SkipEmployeeControl") = True
            Else
                If up_enabled(11) = 0 Then
                    Session("giAC_SkipEmployeeControl") = False
                End If
            End If
        End If
    End Function

End Class
