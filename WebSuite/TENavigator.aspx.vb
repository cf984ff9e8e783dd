' Code-behind for a navigator page that shows icon links into the time-and-expense screens and a
' list of unposted entries with approval status 1 or 3 that are assigned to the current user. On
' the first load, Page_Load attaches client-side click and hover scripts to the icons, then
' fp_ImplementMainSecurity disables whatever the session's security flags forbid, then
' fp_FloodTEList fills TEList from two grouped queries. Picking a list item and clicking
' lnkShowTEs both go through fp_ShowTE, which stores the chosen entry in the session and registers
' a script that opens the matching tab. All state comes from the Session, which a login step must
' have filled beforehand, and that includes the shared OleDb connection cnGlobal.
Imports System.Text
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Partial Class TENavigator
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    ' возвращает профиль для текущего пользовател¤
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' Casts the context profile to the default profile type so that page code gets typed
            ' access.
            Return DirectCast(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    ' возвращает реальный экземпл¤р класса Global.asax дл¤ текущего приложени¤
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ' Casts the running application object to the compiled Global.asax class, so its
            ' members can be used without a cast at each call.
            Return DirectCast(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Page setup happens only on the first GET; on postbacks the control state and attributes are
    ''' restored from view state, and only the event handlers below run.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stop the request if the session has expired
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Not IsPostBack Then
            ' The session must hold ELCustomLabel, or ToString throws here.
            lblEL.Text = Session("ELCustomLabel").ToString

            lnktcAJAX.Style.Add("width", "180px")
            lblTEWV.Style.Add("width", "180px")


            ' Each icon calls the same client function with the same page and its own view key and
            ' panel id. Only those two arguments tell the tabs apart.
            btntcAJAX.Attributes.Add("onclick", "javascript:OpenTabbedPage('TimeExpense/TimeandExpense.aspx','SheetView','pnlTabSheetView')")
            imgTCWV.Attributes.Add("onclick", "javascript:OpenTabbedPage('TimeExpense/TimeandExpense.aspx','CalView','pnlTabCalView')")
            imgEL.Attributes.Add("onclick", "javascript:OpenTabbedPage('TimeExpense/TimeandExpense.aspx','EL1', 'pnlTabEL')")
            imgSimpleTE.Attributes.Add("onclick", "javascript:OpenTabbedPage('TimeExpense/TimeandExpense.aspx','SimpleTE', 'pnlTabSimpleTE')")
            imgReviewer.Attributes.Add("onclick", "javascript:OpenTabbedPage('TimeExpense/TimeandExpense.aspx','Reviewer', 'pnlTabReviewer')")

            ' The Find screen opens through an href rather than onclick; fp_ImplementMainSecurity
            ' removes that href when search is not allowed.
            lnkSearchRec.Attributes.Add("href", "javascript:OpenCustomizedPage('Wbfrm_Find.aspx','FindScreen','status=1,top=20,left=70,toolbar=0,width=589,height=500,scrollbars=1,resizable=1')")

            ' OnMouseover, give the icon a glow effect
            btntcAJAX.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/timecards_75x75_Glow.jpg')")
            ' Each mouseout passes the same icon's non-Glow file, which restores the picture set
            ' by the matching mouseover.
            btntcAJAX.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/timecards_75x75.jpg')")
            imgTCWV.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/calendarView_75x75_Glow.jpg')")
            imgTCWV.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/calendarView_75x75.jpg')")
            imgEL.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/expense_log_75x75_Glow.jpg')")
            imgEL.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/expense_log_75x75.jpg')")
            imgTimer.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/timer_75x75_Glow.jpg')")
            imgTimer.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/timer_75x75.jpg')")
            imgSimpleTE.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/STC_76x76_Glow.jpg')")
            imgSimpleTE.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/STC_76x76.jpg')")
            imgReviewer.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Reviewer_75x75_Glow.jpg')")
            imgReviewer.Attributes.Add("onmouseout", "javascript:btn_onmouseover(this,'images_Navigator/images2007/Reviewer_75x75.jpg')")

            ' This has to run after the attributes above are added, so that the href removal in it
            ' is not overwritten.
            Call fp_ImplementMainSecurity()


            fp_FloodTEList()
        End If
    End Sub

    ''' <summary>
    ''' When security is on, each control group is enabled straight from its session flag, and the
    ''' TC flag drives the sheet, calendar and simple time-card controls alike. When security is
    ''' off, nothing is changed and every control keeps its markup state.
    ''' </summary>
    Private Sub fp_ImplementMainSecurity()
        'Enable or disable the controls according to the Main Security setting.
        If Session("gb_SecurityOn") = False Then
            Exit Sub
        End If

        btntcAJAX.Enabled = Session("MainSecurity_TC")
        lnktcAJAX.Enabled = Session("MainSecurity_TC")
        imgTCWV.Enabled = Session("MainSecurity_TC")
        lblTEWV.Enabled = Session("MainSecurity_TC")
        imgEL.Enabled = Session("MainSecurity_EL")
        lblEL.Enabled = Session("MainSecurity_EL")
        imgTimer.Enabled = Session("MainSecurity_TIMER")
        lblTimer.Enabled = Session("MainSecurity_TIMER")
        lnkSearchRec.Enabled = Session("MainSecurity_SEARCH")
        ' A disabled link can still carry its javascript href, so the href is removed to stop the
        ' Find window from opening.
        If Not lnkSearchRec.Enabled Then
            lnkSearchRec.Attributes.Remove("href")
        End If
        imgSimpleTE.Enabled = Session("MainSecurity_TC")
        lblSimpleTE.Enabled = Session("MainSecurity_TC")

        If Session("MainSecurity_REPORTS") = False _
        Or Session("giAllowRead") = False _
        Or Session("giCompanyReports") = False Then
        End If

    End Sub

    ''' <summary>
    ''' The multiple-timer check comes first and applies whether security is on or not. If timers
    ''' may not be multiplied and one is already loaded, only an alert is sent. The timer window
    ''' opens with scrollbars and resizing when security is on, and with both off when security is
    ''' off.
    ''' </summary>
    Private Sub imgTimer_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgTimer.Click
        If Session("giAllowMutipleTimer") = False Then
            If Session("IS_FRMTIMER_LOADED") = True Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TENavigator), "Alert Message", "<script language=Javascript> alert('You are not allowed to run multiple Timers.'); </script>")
                Exit Sub
            End If
        End If

        If Session("gb_SecurityOn") = True Then
            ' With security on, the user also needs giTimerAllowRun; without it only an alert is
            ' registered and no window opens.
            If Session("giTimerAllowRun") = True Then
                MaintainScrollPositionOnPostBack = False
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TENavigator), "Open Timer Window", "<script language=Javascript> window.open('TimeExpense/WbfrmTimer.aspx','_blank','status=0,top=20,left=70,toolbar=0,height=360,scrollbars=1,resizable=1,width =540');</script>")
            Else
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TENavigator), "Alert Message", "<script language=Javascript> alert('You are not authorized to use VelroVio Web Timer.\nPlease contact your system administrator'); </script>")
                Exit Sub
            End If
        Else
            MaintainScrollPositionOnPostBack = False
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TENavigator), "Open Timer Window", "<script language=Javascript> window.open('TimeExpense/WbfrmTimer.aspx','_blank','status=0,top=20,left=70,toolbar=0,height=360,scrollbars=0,resizable=0,width =540');</script>")
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TENavigator), "Open Timer Window", "<script language=Javascript> window.open('ActivityCodes.aspx','_blank','status=1,top=20,left=70,toolbar=0,height=400,scrollbars=1,resizable=1,width =710');</script>")
    End Sub

    ''' <summary>
    ''' Clicking the link and changing the list selection share one path through fp_ShowTE.
    ''' </summary>
    Protected Sub lnkShowTEs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkShowTEs.Click
        Call fp_ShowTE()
    End Sub
    ''' <summary>
    ''' No selection, whose value is an empty string, does nothing. The kind of entry is read from
    ''' the item text built in fp_FloodTEList: "Ann Lee - 4 Time Entries." contains "Time Entries"
    ''' after the name and dash, so its index is above 0 and the time-card tab opens. An expense
    ''' item ends in "Expense Entries." and falls to the else branch.
    ''' </summary>
    Private Sub fp_ShowTE()
        If TEList.SelectedValue = "" Then
            Exit Sub
        End If

        If TEList.Items(TEList.SelectedIndex).Text.IndexOf("Time Entries") > 0 Then
            ' When security is on, the matching permission flag decides. On refusal the
            ' ShowSubmitted state is reset, so the tab opened later does not pick up an earlier
            ' selection.
            If Session("gb_SecurityOn") = True Then
                If Session("giAllowToUseTC") = True Then
                    Session("ShowSubmitted") = True
                    ' The full item value is stored, not just the ID; for example "17;. Ann LeeTE"
                    ' for employee 17.
                    Session("ShowSubmittedEmpID") = TEList.SelectedValue
                    ClientScript.RegisterClientScriptBlock(GetType(Object), "TC", "<script language=Javascript>OpenTabbedPage('TimeExpense/TimeandExpense.aspx','SheetView','pnlTabSheetView')</script>")
                Else
                    Session("ShowSubmitted") = False
                    Session("ShowSubmittedEmpID") = ""
                    ClientScript.RegisterClientScriptBlock(GetType(Object), "TC", "<script language=Javascript>alert('You are not authorized to use Web Time Card\nPlease contact your system administrator.')</script>")
                End If
            Else
                Session("ShowSubmitted") = True
                Session("ShowSubmittedEmpID") = TEList.SelectedValue
                ClientScript.RegisterClientScriptBlock(GetType(Object), "TC", "<script language=Javascript>OpenTabbedPage('TimeExpense/TimeandExpense.aspx','SheetView','pnlTabSheetView')</script>")
            End If
        Else
            If Session("gb_SecurityOn") = True Then
                If Session("giAllowToUseEL") = True Then
                    Session("ShowSubmitted") = True
                    Session("ShowSubmittedEmpID") = TEList.SelectedValue
                    ClientScript.RegisterClientScriptBlock(GetType(Object), "EL", "<script language=Javascript>OpenTabbedPage('TimeExpense/TimeandExpense.aspx','EL1', 'pnlTabEL')</script>")

                Else
                    Session("ShowSubmitted") = False
                    Session("ShowSubmittedEmpID") = ""
                    ClientScript.RegisterClientScriptBlock(GetType(Object), "EL", "<script language=Javascript>alert('You are not authorized to use Expense Log Card\nPlease contact your system administrator.')</script>")
                End If
            Else
                Session("ShowSubmitted") = True
                Session("ShowSubmittedEmpID") = TEList.SelectedValue
                ClientScript.RegisterClientScriptBlock(GetType(Object), "EL", "<script language=Javascript>OpenTabbedPage('TimeExpense/TimeandExpense.aspx','EL1', 'pnlTabEL')</script>")
            End If
        End If

    End Sub
    ''' <summary>
    ''' The list is rebuilt from scratch: all expense rows are added first, then all time-entry
    ''' rows. Each query groups one table by EmployeeID and keeps rows that are unposted (Posted
    ''' &lt;&gt; -1), have approval status 1 or 3, and are dated within the last six months. A user
    ''' other than SUPERVISOR, in any letter case, also sees only rows whose ApprovedBy equals their
    ''' own user ID.
    ''' </summary>
    Private Sub fp_FloodTEList()
        If TEList.Items.Count > 0 Then
            TEList.Items.Clear()
        End If

        Dim lsSQL As New StringBuilder
        'EXPENSE 
        lsSQL.Append("SELECT ExpenseLog.EmployeeID as EmployeeID, Max(EmpFName + ' '+ EmpLName) AS EmpName, Count(ExpenseLog.EmployeeID) AS CountOfELID ")
        lsSQL.Append("FROM ExpenseLog INNER JOIN Employee ON ExpenseLog.EmployeeID = Employee.EmployeeID ")
        ' The parenthesis opened after WHERE is closed by the "))" in the date clause, so both
        ' date branches must keep that double close.
        lsSQL.Append("WHERE (ExpenseLog.ELPosted <> -1 AND (ExpenseLog.ApprovalStatus=1 OR ExpenseLog.ApprovalStatus =3) ")
        If Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
            lsSQL.Append("AND ((ExpenseLog.ApprovedBy)=?)")
        End If

        ' Any provider other than "SQL" gets #-delimited date literals; SQL gets a quoted string.
        ' Both use the US-format date from MakeUSDATE.
        If Session("gs_DataProvider").ToString <> "SQL" Then
            lsSQL.Append(" AND (ExpenseLog.ELDate > #" & MakeUSDATE(DateAdd(DateInterval.Month, -6, Now), False) & "#)) ")
        Else
            lsSQL.Append(" AND (ExpenseLog.ELDate > '" & MakeUSDATE(DateAdd(DateInterval.Month, -6, Now), False) & "')) ")
        End If
        lsSQL.Append("GROUP BY ExpenseLog.EmployeeID ")
        lsSQL.Append("ORDER BY ExpenseLog.EmployeeID;")

        ' The command runs on the session's shared connection, which has to be open already.
        ' ExecuteReader is outside the Try, so if the query fails the exception leaves this method
        ' with no alert.
        Dim Command As New OleDbCommand(lsSQL.ToString, Session("cnGlobal"))
        If Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
            ' The OleDb placeholder is positional, so this parameter matches the single "?" added
            ' only under the same non-SUPERVISOR condition.
            Command.Parameters.AddWithValue("?", Session("gs_UserID").ToString)
        End If
        Dim DataReader As OleDb.OleDbDataReader
        DataReader = Command.ExecuteReader
        Dim LItms As ListItem
        Try
            ' If a read fails, rows added so far stay in the list and an alert is shown.
            While DataReader.Read
                LItms = New ListItem
                LItms.Text = DataReader("EmpName") & " - " & DataReader("CountOfELID") & " Expense Entries."
                ' The value joins the ID, ";. ", the name and a two-letter kind tag: "EE" for
                ' expense, "TE" for time entries.
                LItms.Value = DataReader("EmployeeID") & ";. " & DataReader("EmpName") & "EE"
                Me.TEList.Items.Add(LItms)
            End While
        Catch ex As Exception
            'Error in Query Issue. Tell the user the list may be incomplete.
            ClientScript.RegisterClientScriptBlock(GetType(TENavigator), "List Error", "<script language=Javascript> alert('The pending list could not be loaded completely.'); </script>")
        Finally
            ' The reader is closed before the time-entry query runs on the same connection.
            If Not DataReader Is Nothing Then
                DataReader.Close()
            End If

            DataReader = Nothing
            Command.Dispose()
        End Try

        'TIME ENTRY
        lsSQL.Remove(0, lsSQL.Length)

        lsSQL.Append("SELECT TimeEntry.EmployeeID as EmployeeID, Max(EmpFName + ' '+ EmpLName) AS EmpName, Count(TimeEntry.EmployeeID) AS CountOfTEID ")
        lsSQL.Append("FROM TimeEntry INNER JOIN Employee ON TimeEntry.EmployeeID = Employee.EmployeeID ")
        lsSQL.Append("WHERE (TimeEntry.TEPosted <> -1 AND(TimeEntry.ApprovalStatus=1 OR TimeEntry.ApprovalStatus =3) ")
        If Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
            lsSQL.Append("AND ((TimeEntry.ApprovedBy)=?)")
        End If

        If Session("gs_DataProvider").ToString <> "SQL" Then
            lsSQL.Append(" AND (TimeEntry.TEDate > #" & MakeUSDATE(DateAdd(DateInterval.Month, -6, Now), False) & "#)) ")
        Else
            lsSQL.Append(" AND (TimeEntry.TEDate > '" & MakeUSDATE(DateAdd(DateInterval.Month, -6, Now), False) & "')) ")
        End If
        lsSQL.Append("GROUP BY TimeEntry.EmployeeID ")
        lsSQL.Append("ORDER BY TimeEntry.EmployeeID;")

        ' Same shape as the expense query, with TimeEntry columns and the "TE" tag, so the two
        ' groups can be told apart by text and value.
        Dim Command_TE As New OleDbCommand(lsSQL.ToString, Session("cnGlobal"))
        If Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
            Command_TE.Parameters.AddWithValue("?", Session("gs_UserID").ToString)
        End If
        Dim DataReader_TE As OleDb.OleDbDataReader
        DataReader_TE = Command_TE.ExecuteReader
        Try
            While DataReader_TE.Read
                LItms = New ListItem
                LItms.Text = DataReader_TE("EmpName") & " - " & DataReader_TE("CountOfTEID") & " Time Entries."
                LItms.Value = DataReader_TE("EmployeeID") & ";. " & DataReader_TE("EmpName") & "TE"
                Me.TEList.Items.Add(LItms)
            End While
        Catch ex As Exception
            'Error in Query Issue. Tell the user the list may be incomplete.
            ClientScript.RegisterClientScriptBlock(GetType(TENavigator), "List Error", "<script language=Javascript> alert('The pending list could not be loaded completely.'); </script>")
        Finally
            If Not DataReader_TE Is Nothing Then
                DataReader_TE.Close()
            End If

            DataReader_TE = Nothing
            Command_TE.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' A selection change does the same as the lnkShowTEs click.
    ''' </summary>
    Protected Sub TEList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TEList.SelectedIndexChanged
        Call fp_ShowTE()
    End Sub
End Class
