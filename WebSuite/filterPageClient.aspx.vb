Imports System 
Imports System.Web.UI.Page
Imports System.Drawing.Color
Imports System.Web.UI.WebControls

''' <summary>
''' Web form that lists active clients in a checkbox grid. It ticks the clients saved in the user's
''' CLIENT_FILTERS setting and writes the ticked client IDs back to that setting as a quoted,
''' comma-separated list. Page_Load reads permissions and binds the grid, fp_LoadFilters restores
''' the ticks, fp_SaveFilters stores them, and the return handlers leave the page.
''' </summary>
Public Class filterPageClient
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs during Init, before Page_Load, so any designer setup is in place before the session and
    ''' permission checks run.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' If the session's stored "ID" does not match the current SessionID, the page writes a
        ' message and Response.End stops processing. A new session whose "ID" was never set also
        ' takes this path, so nothing below runs without a logged-in session.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' Binds only on the first request. On postbacks the grid rows and checkbox states come
        ' back from view state, so rebinding here would overwrite the user's ticks before the save
        ' handlers read them.
        If Not Page.IsPostBack Then

            'Read user's rights from security set and assign them to session variables
            fp_GetClientSecurity(Session("gs_UserID").ToString)

            ' Swaps button images on hover through the page's client-side btn_onmouseover and
            ' btn_onmouseout functions.
            cmdSaveClieFilters.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/saveglow.gif')")
            cmdSaveClieFilters.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/save.gif')")
            cmdReturn.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/closeglow.gif')")
            cmdReturn.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/close.gif')")

            'Build the SQL String based on the Security settings ControlID
            Dim lsSql As String = "SELECT Client.ClientID, ClientFName, ClientLName FROM Client "

            ' fp_GetClientSecurity has just set giClient_SkipEmployeeControl, so it must run
            ' first. The join is added only when employee control is not skipped, security is on
            ' and the user is not SUPERVISOR (compared after ToUpper). It then limits clients to
            ' those owning a project whose ProjectID is a ControlType 1 ControlID for this
            ' employee. DISTINCT keeps a client with several such projects from being listed
            ' twice.
            If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
                lsSql += "INNER JOIN (SELECT DISTINCT CLIENTID FROM Project INNER JOIN "
                lsSql += "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                ' Doubles single quotes so the user ID stays inside the SQL literal; for example
                ' O'Neil becomes O''Neil.
                lsSql += "EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC2 "
                lsSql += "ON Project.ProjectID = EC2.ControlID) EC "
                lsSql += "ON Client.ClientID = EC.ClientID "
            End If
            ' Default order is by ClientID. gridClient_SortCommand rebuilds the same query with a
            ' different ORDER BY.
            lsSql += "WHERE Status = 'Active' ORDER BY Client.ClientID;"

            Dim dtClient As New DataTable
            dtClient.BeginLoadData()

            dtClient = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), lsSql, 0, 10, Session("MaximumRecords"), True)
            gridClient.DataSource = (dtClient)

            dtClient.EndLoadData()
            ' DataBind must run before fp_LoadFilters, which walks gridClient.Items to find the
            ' checkboxes.
            gridClient.DataBind()

            fp_LoadFilters()

            Label1.Text = Session("Client_CustomLabel").ToString & " Filters"

        End If
    End Sub

    ''' <summary>
    ''' Reads the saved filter string for the upper-cased user ID and ticks each row whose cell 1
    ''' text appears in it wrapped in single quotes. The quotes stop partial matches: with "'C10'"
    ''' saved, the row C1 looks for "'C1'", which is not found.
    ''' </summary>
    Private Sub fp_LoadFilters()
        Dim strSGID As String = String.Empty
        Dim intRowCount As Integer = gridClient.Items.Count
        Dim lsFilters As String = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "CLIENT_FILTERS", "", True, UCase(Session("gs_UserID")))

        ' An empty setting means nothing was saved, so every row is left unticked.
        If lsFilters <> "" Then
            For z As Integer = 0 To intRowCount - 1
                Dim lsCode As String = CType(gridClient.Items(z).Cells(1).Text, String)
                If lsFilters.IndexOf("'" & lsCode & "'") >= 0 Then
                    Dim allControls As CheckBox
                    ' Row index z maps to the naming container ctl(z+2), padded to two digits. For
                    ' example, z=0 gives "ctl02" and z=7 gives "ctl09". From z=8 the number
                    ' already has two digits ("ctl10"), so no padding is added.
                    If z < 8 Then
                        strSGID = CType(0, String) & CType(z + 2, String)
                        allControls = CType(FindControl("gridClient$ctl" & strSGID & "$chkClie"), CheckBox)
                    Else
                        allControls = CType(FindControl("gridClient$ctl" & (z + 2) & "$chkClie"), CheckBox)
                    End If

                    ' If no checkbox is found under the built name, the row is silently left
                    ' unticked.
                    If Not allControls Is Nothing Then
                        allControls.Checked = True
                    End If

                End If

            Next
        End If


    End Sub

    ''' <summary>
    ''' The link and the image button both save through the same routine.
    ''' </summary>
    Private Sub lnkSaveClieFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveClieFilters.Click
        fp_SaveFilters()
    End Sub

    Private Sub cmdSaveClieFilters_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSaveClieFilters.Click


        fp_SaveFilters()


    End Sub

    ''' <summary>
    ''' Collects the cell 1 text of each ticked row in grid order. For example, if C1 and C3 are
    ''' ticked, the result is "'C1','C3'," and then "'C1','C3'" after the trim, which is the format
    ''' fp_LoadFilters searches. If nothing is ticked, an empty string is written, which clears the
    ''' saved filters.
    ''' </summary>
    Private Sub fp_SaveFilters()
        Try
            Dim strSGID As String = String.Empty
            Dim intRowCount As Integer = gridClient.Items.Count
            Dim strFilterClients As String = String.Empty
            Dim allControls As CheckBox

            ' Uses the same ctl(i+2) naming rule as fp_LoadFilters, so both methods address the
            ' same checkbox for each row.
            For i As Integer = 0 To intRowCount - 1
                If i < 8 Then
                    strSGID = CType(0, String) & CType(i + 2, String)
                    allControls = CType(FindControl("gridClient$ctl" & strSGID & "$chkClie"), CheckBox)
                Else
                    allControls = CType(FindControl("gridClient$ctl" & (i + 2) & "$chkClie"), CheckBox)
                End If

                If Not allControls Is Nothing Then
                    If allControls.Checked Then
                        strFilterClients = strFilterClients & "'" & CType(gridClient.Items(i).Cells(1).Text, String) & "',"
                    End If
                End If
            Next
            If strFilterClients <> "" Then
                strFilterClients = strFilterClients.TrimEnd(","c)
            End If

            ' The user ID is upper-cased, matching the UCase used when loading, so reads and
            ' writes use the same key.
            gf_WriteSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "CLIENT_FILTERS", strFilterClients, True, Session("gs_UserID").ToUpper)
            Label2.Visible = True
            ' The colour has alpha 0, red 0 and green 0. Blue is 255 minus ten times a value from
            ' 0 to 9, taken from a Random seeded with the page's hash code, so blue ranges from
            ' 165 to 255. For example, a value of 3 gives blue 225.
            Label2.ForeColor = FromArgb(0, 0, 0, 255 - (New Random(Me.GetHashCode).Next Mod 10) * 10)
            Label2.Text = " Changes Applied Successfully"
            ' Sets the browser status bar text as well as the label.
            Page.ClientScript.RegisterClientScriptBlock(GetType(filterPageClient), "Alert Message", "<script language=Javascript> window.status= 'Changes Applied Successfully.'; </script>")
        Catch ex As Exception
            Label2.Visible = True
            ' Appends the exception message so the user sees the cause of the failure.
            Label2.Text = " Error Saving Data!" & ex.Message.ToString
            Page.ClientScript.RegisterClientScriptBlock(GetType(filterPageClient), "Alert Message", "<script language=Javascript> window.status= 'Error Saving Data!'; </script>")
        End Try
        ' Runs after either branch, so showStatus holds the success or error text. The return
        ' handlers pass it to the opener window.
        Session("showStatus") = "Client Filters:-" & Label2.Text


    End Sub

    ''' <summary>
    ''' If the page was opened from "Navigator", the flag is cleared first, so a later return from
    ''' this page redirects instead. The handler then sets the opener's status to showStatus and
    ''' closes this window. Otherwise it redirects to ReturnURL. Any exception falls back to a
    ''' script that only closes the window.
    ''' </summary>
    Private Sub LinkReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkReturn.Click
        Try
            Me.MaintainScrollPositionOnPostBack = False
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                ' Convert.ToString turns a missing showStatus into an empty string, and
                ' fp_JsEncode keeps the text inside the single-quoted script literal.
                Page.ClientScript.RegisterClientScriptBlock(GetType(filterPageClient), "1", "<script language=Javascript>window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "'; window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(filterPageClient), "2", "<script language=Javascript>window.close();</script>")
        End Try

    End Sub

    ''' <summary>
    ''' Same behaviour as LinkReturn_Click for the image button, using the same script keys "1" and
    ''' "2".
    ''' </summary>
    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Try
            Me.MaintainScrollPositionOnPostBack = False
            If Session("FilterCalledFrom") = "Navigator" Then
                Session("FilterCalledFrom") = ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(filterPageClient), "1", "<script language=Javascript> window.opener.status='" & fp_JsEncode(Convert.ToString(Session("showStatus"))) & "'; window.close()</script>")
            Else
                Response.Redirect(Session("ReturnURL"))
            End If
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(filterPageClient), "2", "<script language=Javascript>window.close();</script>")
        End Try
    End Sub

    ''' <summary>
    ''' Escapes text for a single-quoted JavaScript literal inside a script block. Backslashes are
    ''' doubled first so the backslashes added later are not doubled again; for example, It's
    ''' becomes It\'s. CR and LF become escape sequences, and "&lt;" becomes \x3c so the text cannot
    ''' close the script tag.
    ''' </summary>
    Private Function fp_JsEncode(ByVal sText As String) As String
        Return sText.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("<", "\x3c")
    End Function


    ''' <summary>
    ''' Accepts only a sort expression that exactly matches (ordinal comparison) a non-empty
    ''' SortExpression of a grid column; anything else is ignored. The text is later spliced into
    ''' ORDER BY, so this check limits what can reach the query.
    ''' </summary>
    Private Sub gridClient_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridClient.SortCommand

        Dim strSortExp As String = ""
        Dim lbKnownSortExp As Boolean = False
        For Each loColumn As DataGridColumn In gridClient.Columns
            If loColumn.SortExpression <> "" AndAlso String.Equals(loColumn.SortExpression, e.SortExpression, StringComparison.Ordinal) Then
                lbKnownSortExp = True
                Exit For
            End If
        Next
        If Not lbKnownSortExp Then
            Exit Sub
        End If

        ' Clicking the same field again toggles the order: ASC, then DESC, then ASC. A different
        ' field, or the first sort when fs_LastSortField is unset, starts at ASC.
        If Session("fs_LastSortField") = e.SortExpression.ToString Then
            If Session("fs_LastSortOrder") = "ASC" Then
                strSortExp = e.SortExpression.ToString & " DESC"
                Session("fs_LastSortOrder") = "DESC"
            Else
                strSortExp = e.SortExpression.ToString & " ASC"
                Session("fs_LastSortOrder") = "ASC"
            End If

        Else
            strSortExp = e.SortExpression.ToString & " ASC"
            Session("fs_LastSortOrder") = "ASC"
        End If
        Session("fs_LastSortField") = e.SortExpression.ToString

        'Build the SQL String based on the Security settings ControlID
        Dim dtClient As New DataTable
        Dim lsSql As String = "SELECT Client.ClientID, ClientFName, ClientLName FROM Client "

        If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And (Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
            lsSql += "INNER JOIN (SELECT DISTINCT CLIENTID FROM Project INNER JOIN "
            lsSql += "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
            lsSql += "EmployeeControl.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') EC2 "
            lsSql += "ON Project.ProjectID = EC2.ControlID) EC "
            lsSql += "ON Client.ClientID = EC.ClientID "
        End If
        ' Prefixes the column with "Client."; for example, "ClientLName DESC" gives "ORDER BY
        ' Client.ClientLName DESC".
        lsSql += "WHERE Status = 'Active' ORDER BY Client." & strSortExp & ";"

        dtClient = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), lsSql, 0, 10, Session("MaximumRecords"), True)
        gridClient.DataSource = (dtClient)
        gridClient.DataBind()
        ' The rebind replaces all rows, so the ticks shown come from the saved setting, and
        ' unsaved ticks made before sorting are not kept.
        fp_LoadFilters()

    End Sub

    Private Sub gridClient_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridClient.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                If Not e.Item.FindControl("chkHeader") Is Nothing Then
                    ' Wires the header checkbox to the client-side selectAllChk, passing its
                    ' rendered ClientID, the row checkbox ID, the grid ID and 2.
                    CType(e.Item.FindControl("chkHeader"), CheckBox).Attributes.Add("onclick", "javascript: selectAllChk('" & CType(e.Item.FindControl("chkHeader"), CheckBox).ClientID & "','chkClie','gridClient',2);")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Starts every permission at True. They stay True when security is off or the user is
    ''' SUPERVISOR; otherwise they are cleared from a pipe-delimited string of flags read with
    ''' gf_GetSecuritySettings(6, ...).
    ''' </summary>
    Private Sub fp_GetClientSecurity(ByVal UID As String)
        Dim lsTempString As String
        ' Holds 17 flags, indices 0 to 16, each defaulting to 1 through the implicit conversion of
        ' "1" to Byte.
        Dim lby_Permissions(16) As Byte

        Dim lni_Counter1 As Short
        Dim lni_Counter2 As Short

        Try
            Session("AllowToUse_Client") = True
            Session("AllowUpdate_Client") = True
            Session("AllowDelete_Client") = True
            Session("AllowAddNew_Client") = True
            Session("AllowGroupToUse_Client") = True
            Session("AllowGroupUpdate_Client") = True
            Session("AllowGroupDelete_Client") = True
            Session("AllowAccessToAccTab_Client") = True
            Session("AllowAutoAddProject") = True
            Session("AllowClientHistory") = True
            Session("giClient_SkipEmployeeControl") = True
            Session("AllowToUse_ClientCon") = True
            Session("AllowUpdate_ClientCon") = True
            Session("AllowDelete_ClientCon") = True
            Session("AllowAddNew_ClientCon") = True

            For lni_Counter1 = 0 To 16
                lby_Permissions(lni_Counter1) = "1"
            Next
            If Session("gb_SecurityOn") = True And Not (Session("gs_UserID").ToString.ToUpper = "SUPERVISOR") Then
                lsTempString = gf_GetSecuritySettings(6, UID, CType(Session("cnGlobal"), OleDb.OleDbConnection), True)

                ' Fills empty fields between pipes with 1. Replace does not overlap matches, so
                ' "|||" becomes "|1||" after one pass and "|1|1|" after the second; three passes
                ' cover longer runs.
                lsTempString = lsTempString.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

                If Left(lsTempString, 1) = "|" Then
                    ' Drops the first and last characters, for example "|1|0|1|" (length 7)
                    ' becomes "1|0|1", so this expects a trailing pipe as well.
                    lsTempString = Mid(lsTempString, 2, lsTempString.Length - 2)

                End If
                lni_Counter2 = 0
                ' Reads one character every two positions, so each flag must be a single digit;
                ' for example, "1|0|1" gives flags 1, 0 and 1. A non-numeric character fails the
                ' conversion and keeps the default 1. Past index 16, both assignments throw and
                ' are swallowed.
                For lni_Counter1 = 0 To CType(Len(Trim(lsTempString)) - 1, Short) Step 2
                    Try
                        lby_Permissions(lni_Counter2) = "1"

                    Catch
                    End Try
                    Try
                        lby_Permissions(lni_Counter2) = CType(lsTempString.Substring(lni_Counter1, 1), Byte)

                    Catch
                    End Try
                    lni_Counter2 += 1
                Next

                ' Flag 0 controls access to the page; if it is 0, a message is written and the
                ' response ends.
                If lby_Permissions(0) = 0 Then
                    Session("AllowToUse_Client") = False
                End If

                If Session("AllowToUse_Client") = False Then
                    Me.MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                    Response.End()
                End If

                If lby_Permissions(1) = 0 Then
                    Session("AllowUpdate_Client") = False
                End If
                If lby_Permissions(2) = 0 Then
                    Session("AllowDelete_Client") = False

                End If
                If lby_Permissions(3) = 0 Then
                    Session("AllowAddNew_Client") = False
                End If
                If lby_Permissions(4) = 0 Then
                    Session("AllowGroupToUse_Client") = False
                End If
                If lby_Permissions(5) = 0 Then
                    Session("AllowGroupUpdate_Client") = False
                End If
                If lby_Permissions(6) = 0 Then
                    Session("AllowGroupDelete_Client") = False
                End If
                If lby_Permissions(12) = 0 Then
                    Session("AllowAccessToAccTab_Client") = False
                End If
                If lby_Permissions(13) = 0 Then
                    Session("AllowAutoAddProject") = False
                End If
                If lby_Permissions(14) = 0 Then
                    Session("AllowClientHistory") = False
                End If

                'Project Controls
                If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                    Session("giClient_SkipEmployeeControl") = True
                Else
                    ' Below 5 paid users the employee-control join is always skipped. Otherwise
                    ' CBool maps flag 15: nonzero skips the join, and 0 applies it in Page_Load
                    ' and the sort handler.
                    Session("giClient_SkipEmployeeControl") = CBool(lby_Permissions(15))
                End If

                'Client Contact
                If lby_Permissions(8) = 0 Then
                    Session("AllowToUse_ClientCon") = False
                End If
                If lby_Permissions(9) = 0 Then
                    Session("AllowUpdate_ClientCon") = False
                End If
                If lby_Permissions(10) = 0 Then
                    Session("AllowDelete_ClientCon") = False
                End If
                If lby_Permissions(11) = 0 Then
                    Session("AllowAddNew_ClientCon") = False
                End If
            End If

        Catch ex As Exception
            ' Rethrows the original exception to the caller unchanged.
            Throw
        End Try

    End Sub

End Class
