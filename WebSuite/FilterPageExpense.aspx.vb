' Lists active expense codes in a grid with a checkbox on each row, so the user can pick the codes
' kept as a saved expense filter. On the first request it checks the session and loads the user's
' expense rights into session flags. It then queries the Expense table, limited to the user's
' EmployeeControl rows when employee control applies, binds the grid and re-ticks rows from the
' stored EXPENSE_FILTERS setting. Sorting re-runs the same query with an ORDER BY built from the
' clicked column, then restores the ticks. Saving turns the ticked rows into a quoted,
' comma-separated list of their second-cell texts and stores it for the upper-cased user ID. The
' return buttons either close the popup and pass the last status to its opener, or redirect.
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Drawing.Color
Imports System.Diagnostics
Imports System.Web.HttpContext
Imports System.Runtime.CompilerServices
Imports System.Data.OleDb
Imports System.Environment

Imports System.Web.UI.ControlCollection


Public Class FilterPageExpense
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Row checkboxes are named chkSel and the header checkbox chkHeader; cell 1 of each item holds
    ''' the text that is saved and matched as the filter value.
    ''' </summary>
    Protected WithEvents gridExpense As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdReturn As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents LinkReturn As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkSaveProjFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSaveProjFilters As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' A missing or different stored ID means this request does not belong to the logged-in
        ' session. Response.End stops the page here, so no query or handler runs.
        If Session.Item("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Page.Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Page.Response.End()
        End If

        ' Binding only on the first request lets postbacks keep the existing grid rows and the
        ' boxes the user ticked, which fp_SaveFilters reads back.
        If Page.IsPostBack = False Then

            ' This must run before the query is built, because it sets giEC_SkipEmployeeControl,
            ' which the condition below reads. It may also end the response when the user lacks
            ' the use right.
            fp_GetExpenseSecurity(Session("gs_UserID").ToString)
            'Add the js function calls to the Save and Close buttons
            cmdSaveProjFilters.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/saveglow.gif')")
            ' The hover handlers receive the image path to swap in, so each button shows its glow
            ' image on hover and its normal image otherwise.
            cmdSaveProjFilters.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/save.gif')")

            cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/closeglow.gif')")
            cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/close.gif')")

            Dim rsRecordSet As New DataTable
            Dim lsSQL As String

            lsSQL = "SELECT ExpID, ExpDescription, ExpBillable "

            lsSQL += "FROM Expense "
            ' The restriction applies only when employee control is not skipped, security is on
            ' and the user is not SUPERVISOR, compared case-insensitively. The join keeps expense
            ' codes with a ControlType 3 row for this employee, and quotes in the ID are doubled
            ' for the SQL literal, so O'Neil becomes O''Neil.
            If Session.Item("giEC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                lsSQL += " INNER JOIN " & "(SELECT ControlID FROM EmployeeControl WHERE " & _
                        " ControlType = 3" & _
                        " AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') " & "EC "
                lsSQL += " ON Expense.ExpID = EC.ControlID "
            End If
            ' Rows whose IsInActive is -1 are left out; the first load is ordered by ExpID.
            lsSQL += "WHERE IsInActive <> -1 ORDER BY ExpID;"


            rsRecordSet.BeginLoadData()
            ' The table returned here replaces the one created above, so the later EndLoadData
            ' call acts on the returned table.
            rsRecordSet = gf_GetDataTable(Session.Item("cnGlobal"), lsSQL, 0, 10, CInt(Session("MaximumRecords")), True)
            rsRecordSet.EndLoadData()

            'Assign the DataTable to the DataGrid control.
            gridExpense.DataSource = rsRecordSet
            gridExpense.DataBind()

            ' This must follow DataBind, because it locates checkboxes by the IDs of the bound
            ' items and reads their cell texts.
            fp_LoadFilters()

        End If

    End Sub

    Private Sub gridExpense_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridExpense.SortCommand

        Dim lsSort As String

        ' The sort expression is pasted into the ORDER BY, so only a column's sort expression or
        ' one of the three selected fields is accepted. Anything else leaves the grid as it is.
        If Not fp_IsGridSortExpression(e.SortExpression.ToString()) Then
            Exit Sub
        End If

        ' Clicking the last sorted field again flips the direction; a new field starts ascending.
        ' For example, ExpDescription clicked twice gives ASC then DESC, and ExpID clicked next
        ' gives ASC.
        If Session.Item("fs_LastSortField") = e.SortExpression.ToString() Then
            If Session.Item("fs_LastSortOrder") = "ASC" Then
                lsSort = e.SortExpression.ToString() + " DESC"
                Session.Item("fs_LastSortOrder") = "DESC"
            Else
                lsSort = e.SortExpression.ToString() + " ASC"
                Session.Item("fs_LastSortOrder") = "ASC"
            End If
        Else
            lsSort = e.SortExpression.ToString() + " ASC"
            Session.Item("fs_LastSortOrder") = "ASC"
        End If

        Session.Item("fs_LastSortField") = e.SortExpression.ToString()

        Dim rsRecordSet As New DataTable
        Dim lsSQL As String

        lsSQL = "SELECT ExpID, ExpDescription, ExpBillable "

        lsSQL += "FROM Expense "
        If Session.Item("giEC_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
            lsSQL += " INNER JOIN " & "(SELECT ControlID FROM EmployeeControl WHERE " & _
                    " ControlType = 3" & _
                    " AND EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') " & "EC "
            lsSQL += " ON Expense.ExpID = EC.ControlID "
        End If
        ' The query matches the one in Page_Load except for the ORDER BY, so the row set stays the
        ' same and only its order changes.
        lsSQL += "WHERE IsInActive <> -1 " & _
                " ORDER BY " & lsSort & ";"

        rsRecordSet = gf_GetDataTable(Session.Item("cnGlobal"), lsSQL, 0, 10, CInt(Session("MaximumRecords")), True)

        'Assign the DataTable to the DataGrid control.
        gridExpense.DataSource = rsRecordSet
        gridExpense.DataBind()

        'recover the selection on the grid
        fp_LoadFilters()

    End Sub

    ''' <summary>
    ''' Matching ignores case. Columns without a sort expression are skipped, and an empty
    ''' expression matches nothing, so it returns False.
    ''' </summary>
    Private Function fp_IsGridSortExpression(ByVal asSortExpression As String) As Boolean
        For Each loColumn As DataGridColumn In gridExpense.Columns
            If loColumn.SortExpression <> "" AndAlso String.Equals(loColumn.SortExpression, asSortExpression, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        For Each lsField As String In New String() {"ExpID", "ExpDescription", "ExpBillable"}
            If String.Equals(lsField, asSortExpression, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Collects the ticked rows and stores them as one setting. Any failure is shown in Label2
    ''' instead of being thrown.
    ''' </summary>
    Private Sub fp_SaveFilters()
        Try
            Dim lsFilterList As String = String.Empty
            Dim lsControlID As String = String.Empty
            Dim lnGridCount As Integer = Me.gridExpense.Items.Count

            ' DataGrid items are named from ctl02 upward. Indexes 0 to 7 need a leading zero
            ' (index 3 gives ctl05), while index 8 gives ctl10, so both branches build
            ' gridExpense$ctlNN$chkSel. A checkbox that is not found is skipped.
            For lnDG_ItemCount As Integer = 0 To lnGridCount - 1
                Select Case lnDG_ItemCount
                    Case 0 To 7
                        lsControlID = CStr(0) & CStr(lnDG_ItemCount + 2)
                        Dim lochkSelect As CheckBox = CType(Me.FindControl("gridExpense$ctl" & lsControlID & "$chkSel"), CheckBox)
                        If lochkSelect IsNot Nothing Then
                            If lochkSelect.Checked = True Then
                                ' Each value is wrapped in single quotes, which is the form
                                ' fp_LoadFilters searches for.
                                lsFilterList &= "'" & gridExpense.Items(lnDG_ItemCount).Cells(1).Text & "',"
                            End If
                        End If
                    Case Else
                        Dim lochkSelect As CheckBox = CType(Me.FindControl("gridExpense$ctl" & CStr(lnDG_ItemCount + 2) & "$chkSel"), CheckBox)
                        If lochkSelect IsNot Nothing Then
                            If lochkSelect.Checked = True Then
                                lsFilterList &= "'" & gridExpense.Items(lnDG_ItemCount).Cells(1).Text & "',"
                            End If
                        End If
                End Select

            Next

            If lsFilterList <> "" Then
                ' Only the trailing comma is removed. An empty list is still written, which clears
                ' the saved filter.
                lsFilterList = lsFilterList.TrimEnd(CChar(","))
            End If

            ' The key and the upper-cased user ID match the read in fp_LoadFilters, so the
            ' settings are per user.
            gf_WriteSettings(Session.Item("cnGlobal"), "EXPENSE_FILTERS", lsFilterList, True, Session.Item("gs_UserID").ToUpper)

            Label2.Visible = True
            ' The blue part is 255 minus ten times a value from 0 to 9, so it lies between 165 and
            ' 255. A remainder of 3, for example, gives 225.
            Label2.ForeColor = FromArgb(0, 0, 0, 255 - (New Random(Me.GetHashCode).Next Mod 10) * 10)
            Label2.Text = " Changes Applied Successfully"
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageExpense), "Alert Message", "<script language=Javascript> window.status= 'Changes Applied Successfully.'; </script>")

        Catch ex As Exception
            Label2.Visible = True
            Label2.Text = " Error Saving Data!" & ex.Message.ToString
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageExpense), "Alert Message", "<script language=Javascript> window.status= 'Error Saving Data!'; </script>")
        End Try

        ' This is set after both success and failure, so the return buttons can hand the last save
        ' result to the opener window.
        Session.Item("showStatus") = "Expense Filters:-" & Label2.Text
    End Sub

    Private Sub lnkSaveProjFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveProjFilters.Click
        fp_SaveFilters()
    End Sub

    Private Sub cmdSaveProjFilters_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSaveProjFilters.Click
        fp_SaveFilters()
    End Sub

    ''' <summary>
    ''' When the page was opened from Navigator, the flag is cleared and a script sets the opener's
    ''' status and closes this window. Otherwise it redirects to the session's ReturnURL. Any
    ''' exception falls back to a script that only closes the window.
    ''' </summary>
    Private Sub LinkReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkReturn.Click
        Try
            Page.MaintainScrollPositionOnPostBack = False
            If Session.Item("FilterCalledFrom") = "Navigator" Then
                Session.Item("FilterCalledFrom") = ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageExpense), "1", "<script language=Javascript> window.opener.status='" & fp_JsEncode(Convert.ToString(Session.Item("showStatus"))) & "';window.close()</script>")
            Else
                Page.Response.Redirect(CStr(Session.Item("ReturnURL")))
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageExpense), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub

    ''' <summary>
    ''' This behaves like LinkReturn_Click, except that outside Navigator it always redirects to
    ''' TimeExpense/EL1.aspx rather than ReturnURL.
    ''' </summary>
    Private Sub cmdReturn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Try
            Page.MaintainScrollPositionOnPostBack = False
            If Session.Item("FilterCalledFrom") = "Navigator" Then
                Session.Item("FilterCalledFrom") = ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageExpense), "1", "<script language=Javascript> window.opener.status='" & fp_JsEncode(Convert.ToString(Session.Item("showStatus"))) & "';window.close()</script>")
            Else
                Page.Response.Redirect("TimeExpense/EL1.aspx")
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(FilterPageExpense), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub

    ''' <summary>
    ''' Escapes text for a single-quoted JavaScript string. Backslashes are doubled first so the
    ''' escapes added later are not doubled again, and &lt; becomes \x3c so the text cannot close
    ''' the script block. For example, It's becomes It\'s.
    ''' </summary>
    Private Function fp_JsEncode(ByVal sText As String) As String
        Return sText.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("<", "\x3c")
    End Function

    Private Sub fp_LoadFilters()

        Dim lsControlID As String = String.Empty
        Dim lnGridCount As Integer = Me.gridExpense.Items.Count
        ' An empty default means no filter has been saved, and then no box is ticked.
        Dim lsFilters As String = gf_GetSettings(Session("cnGlobal"), "EXPENSE_FILTERS", "", True, UCase(Session("gs_UserID")))

        If lsFilters <> "" Then
            For lnDG_ItemCount As Integer = 0 To lnGridCount - 1
                Dim lsGDCell_Text As String = CStr(gridExpense.Items(lnDG_ItemCount).Cells(1).Text)
                ' The stored list is quoted, comma-separated cell texts; the quoted form stops
                ' 'F1' from matching inside 'F10'.
                If lsFilters.IndexOf("'" & lsGDCell_Text & "'") >= 0 Then
                    Dim lochkSelect As CheckBox
                    ' This uses the same ctl02-upward naming rule as fp_SaveFilters, so a row
                    ' saved at index 8 is found again as ctl10.
                    If lnDG_ItemCount < 8 Then
                        lsControlID = CStr(0) & CStr(lnDG_ItemCount + 2)
                        lochkSelect = CType(Me.FindControl("gridExpense$ctl" & lsControlID & "$chkSel"), CheckBox)
                    Else
                        lochkSelect = CType(Me.FindControl("gridExpense$ctl" & CStr(lnDG_ItemCount + 2) & "$chkSel"), CheckBox)
                    End If
                    lochkSelect.Checked = True
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Only the header item is handled. Its checkbox gets an onclick that passes its own client ID,
    ''' the row checkbox name chkSel, the grid ID and 2 to selectAllChk.
    ''' </summary>
    Private Sub gridExpense_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridExpense.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                If e.Item.FindControl("chkHeader") Is Nothing = False Then
                    'accessing the checkBox in TemplateColumn in Header          
                    Dim CheckBox1 As CheckBox = CType(e.Item.FindControl("chkHeader"), CheckBox)

                    'Adding an atribute/call java script's function
                    CheckBox1.Attributes.Add("onclick", "javascript: selectAllChk('" & CheckBox1.ClientID & "','chkSel','gridExpense',2);")
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Every flag starts as granted, so users with security off keep full rights. Only when
    ''' security is on does the stored pattern turn flags off.
    ''' </summary>
    Private Sub fp_GetExpenseSecurity(ByVal UID As String)
        'Expense security
        Dim lsSecurityString As String
        ' The array has 13 slots, 0 to 12. Each starts at 1, meaning granted; the string "1"
        ' converts to the byte 1.
        Dim lbyt_RightsPattern(12) As Byte
        Dim liCtr As Int16
        Dim liSecurityCtr As Int16

        'init the positions for those users whose security is off
        Session.Item("AllowToUse_Exp") = True
        Session.Item("AllowUpdate_Exp") = True
        Session.Item("AllowDelete_Exp") = True
        Session.Item("AllowAddNew_Exp") = True
        Session.Item("AllowPrint_Exp") = True
        Session.Item("AllowGroupToUse_Exp") = True
        Session.Item("AllowGroupUpdate_Exp") = True
        Session.Item("AllowGroupDelete_Exp") = True
        Session.Item("AllowGroupAddNew_Exp") = True
        Session.Item("AllowAccessToCostRateMarkup_Exp") = True
        Session.Item("giEC_SkipEmployeeControl") = True

        For liCtr = 0 To 12
            lbyt_RightsPattern(liCtr) = "1"
        Next

        If Session.Item("gb_SecurityOn") = True Then
            'For those users whose I have the security on then
            'gather the rights from the database
            lsSecurityString = gf_GetSecuritySettings(21, UID, Session.Item("cnGlobal"), True)

            'The following just handles double separators "||"  to be sure we get 3 users in the array...
            lsSecurityString = lsSecurityString.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

            ' A leading separator means the string is wrapped in bars. The Mid call drops the
            ' first and last characters, so |1|0|1| becomes 1|0|1.
            If Left(lsSecurityString, 1) = "|" Then
                lsSecurityString = Mid(lsSecurityString, 2, lsSecurityString.Length - 2)
            End If


            ' Stepping by two reads one single-digit flag between separators. For 1|0|1, positions
            ' 0, 2 and 4 give 1, 0 and 1 in slots 0, 1 and 2.
            For liCtr = 0 To CShort(Len(Trim(lsSecurityString)) - 1) Step 2
                Try
                    ' The slot is reset to granted first, so a character that is not a digit
                    ' leaves it at 1. Flags beyond slot 12 throw here and are ignored.
                    lbyt_RightsPattern(liSecurityCtr) = "1"
                Catch
                End Try
                Try
                    lbyt_RightsPattern(liSecurityCtr) = CByte(lsSecurityString.Substring(liCtr, 1))
                Catch
                End Try

                liSecurityCtr = liSecurityCtr + 1
            Next

            ' Slot 0 is the right to use the page. Without it, the response ends before any query
            ' runs.
            If lbyt_RightsPattern(0) = 0 Then Session.Item("AllowToUse_Exp") = False
            If Session.Item("AllowToUse_Exp") = False Then
                MaintainScrollPositionOnPostBack = False
                Page.Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Page.Response.End()
            End If

            If lbyt_RightsPattern(1) = 0 Then Session.Item("AllowUpdate_Exp") = False
            If lbyt_RightsPattern(2) = 0 Then Session.Item("AllowDelete_Exp") = False
            If lbyt_RightsPattern(3) = 0 Then Session.Item("AllowAddNew_Exp") = False
            If lbyt_RightsPattern(4) = 0 Then Session.Item("AllowPrint_Exp") = False
            If lbyt_RightsPattern(5) = 0 Then Session.Item("AllowGroupToUse_Exp") = False
            If lbyt_RightsPattern(6) = 0 Then Session.Item("AllowGroupUpdate_Exp") = False
            If lbyt_RightsPattern(7) = 0 Then Session.Item("AllowGroupDelete_Exp") = False
            If lbyt_RightsPattern(8) = 0 Then Session.Item("AllowGroupAddNew_Exp") = False
            If lbyt_RightsPattern(10) = 0 Then Session.Item("AllowAccessToCostRateMarkup_Exp") = False
            ' With fewer than five paid users, employee control is always skipped. Otherwise a 0
            ' in slot 11 turns it on, and the query in Page_Load then joins EmployeeControl.
            If gvi_NumOfPaidUsers < 5 Then 'Manualy add one to skipEC"
                Session.Item("giEC_SkipEmployeeControl") = True
            Else
                If lbyt_RightsPattern(11) = 0 Then Session.Item("giEC_SkipEmployeeControl") = False
            End If
        End If
    End Sub

End Class
