' Runs the main page shown after login. Every request first checks that the session was marked for
' this browser session. The first load then wires client script onto the navigation tabs, shows
' any evaluation notice and builds the company and user banner. Both logout controls share one
' routine. It removes the user's live row through ff_UserLog, closes the OleDb connection held in
' session, deletes the session's export folder, writes an event-log entry, and ends the session
' before returning to Default.aspx. ff_UserLog also has a logon path that checks the purchased
' web-user licenses against rows in BQUsers, keyed by product code.
Imports System.IO
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb
Imports System.Net.Dns
Imports System.Net.IPAddress
Imports System.Net.IPEndPoint
Imports System.Environment

''' <summary>
''' All database work here uses the OleDbConnection stored in Session("cnGlobal"); the page never
''' opens a connection of its own.
''' </summary>
Public Class wbFrmMain
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, so the session guard below applies to each round
    ''' trip.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing ID or one from another session fails this test. Redirect with True ends the
        ' response, so nothing below runs for such a request.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Redirect("Default.aspx", True)
        End If

        ' Reset on every load, not just the first.
        Session("ShowOpenUnPrinted") = False

        ' Control attributes are kept in view state, so adding them only on the first request
        ' keeps them across postbacks.
        If Not Page.IsPostBack Then
            lblVersion.Text = Session("ls_Version")
            ' Each tab's onclick returns the result of showNavigator for its navigator page. If
            ' the script returns false, the link's own navigation or postback is cancelled.
            lnkTimeExpense.Attributes.Add("onclick", "javascript:return showNavigator(this,'\TENavigator.aspx')")
            lnkList.Attributes.Add("onclick", "javascript:return showNavigator(this,'\ListNavigator.aspx')")
            lnkBilling.Attributes.Add("onclick", "javascript:return showNavigator(this,'\BillingNavigator.aspx')")
            lnkSettings.Attributes.Add("onclick", "javascript:return showNavigator(this,'\SettingsNavigator.aspx')")
            lnkReports.Attributes.Add("onclick", "javascript:return showNavigator(this,'\ReportsNavigator.aspx')")
            lnkManagement.Attributes.Add("onclick", "javascript:return showNavigator(this,'\ManagementNavigator.aspx')")

            ' Each hover pair swaps one panel's background between two images. The link and panel
            ' are paired by hand, e.g. lnkBilling drives pnlTabClient, so renaming a panel means
            ' editing both strings.
            lnkTimeExpense.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabHome','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkTimeExpense.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabHome','images_Navigator/images2007/Tab2.jpg')")
            lnkList.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabList','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkList.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabList','images_Navigator/images2007/Tab2.jpg')")
            lnkBilling.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabClient','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkBilling.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabClient','images_Navigator/images2007/Tab2.jpg')")
            lnkManagement.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabBM','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkManagement.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabBM','images_Navigator/images2007/Tab2.jpg')")
            lnkReports.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabReports','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkReports.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabReports','images_Navigator/images2007/Tab2.jpg')")
            lnkSettings.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabSettings','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkSettings.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabSettings','images_Navigator/images2007/Tab2.jpg')")

            ' Opens a separate named window and returns false, so clicking this link never posts
            ' the page back.
            lnkReadyToBuy.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('http://www.vendor.example/ReadyToBuy.asp','BillQuick','status=1,resizable=1'); Nwnd.focus();return false;")

            ' Any non-empty message shows both the label and its panel; an empty or missing value
            ' hides both.
            If Session("EvalMessage") <> "" Then
                lblEvalMsg.Visible = True
                pnlEvalAlert.Visible = True
                lblEvalMsg.Text = Session("EvalMessage")
            Else
                lblEvalMsg.Visible = False
                pnlEvalAlert.Visible = False
            End If

            ' CBool of a missing value gives False, so the banner then reads Security OFF.
            ' Session("gs_UserID") must be present, because ToString is called on it.
            If CBool(Session("gb_SecurityOn")) Then
                ' Example: for user JD with security on, the text is the company name followed by
                ' "  - ( Logged User: JD - [ Security ON ] ) ".
                Session("gs_CoNameLoginInfo") = Session("gs_CoName") & "  - ( Logged User: " & Session("gs_UserID").ToString & " - [ Security ON ] ) "
            Else
                Session("gs_CoNameLoginInfo") = Session("gs_CoName") & "  - ( Logged User: " & Session("gs_UserID").ToString & " - [ Security OFF ] ) "
            End If

            ' The user ID already appears in the company banner, so this label is left blank.
            lblUser.Text = ""
            lblCompany.Text = Session("gs_CoNameLoginInfo")

            If Session("EvalMessage") <> "" Then
                lblEvalMsg.Visible = True
                lblEvalMsg.Text = Session("EvalMessage")
                pnlEvalAlert.Visible = True
            Else
                lblEvalMsg.Visible = False
                pnlEvalAlert.Visible = False
            End If

            ' The logout image button switches between the glow and normal images on hover.
            cmdLogOut.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'images_Navigator/Images2007/LogoutGlow.gif')")
            cmdLogOut.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'images_Navigator/Images2007/Logout.gif')")

            fp_MacSettings()
        End If
    End Sub

    Private Sub fp_MacSettings()
    End Sub

    Private Sub fp_LogoutWebi()
        ' With this in force, any failing step is skipped and the next one runs. The session is
        ' still cleared and the redirect still reached if the database or folder work fails.
        On Error Resume Next

        ' Must come before the connection is closed, because ff_UserLog runs its DELETE on that
        ' same connection.
        ff_UserLog(Session("gs_UserID"), "LOGOFF")

        ' CType of a missing session entry yields Nothing, so a session that never got a
        ' connection skips the close.
        If Not CType(Session("cnGlobal"), OleDbConnection) Is Nothing Then
            With CType(Session("cnGlobal"), OleDbConnection)
                If .State = ConnectionState.Open Then
                    .Close()
                End If
            End With
        End If

        ' Deletes the whole export folder with everything in it, not just its files.
        If Directory.Exists(CStr(Session("ExportFolder"))) = True Then Directory.Delete(CStr(Session("ExportFolder")), True)

        ' Trim of the company name concatenated with "" turns a missing name into an empty string.
        ' The details then read " -- <application path> (<user>)".
        WriteToEventLogFile(Session("gs_UserID").ToString() _
            , "Login" _
            , "Logged Out" _
            , (Trim(Session("gs_CoName") & "") + " -- " + System.Web.HttpContext.Current.Request.PhysicalApplicationPath) + _
            " (" + Session("gs_UserID").ToString() + ")")

        ' Clear empties the values at once for the rest of this request; Abandon ends the session
        ' itself when the request finishes.
        Session.Clear()
        Session.Abandon()

        Me.MaintainScrollPositionOnPostBack = False
        Response.Redirect("Default.aspx", True)
    End Sub

    ''' <summary>
    ''' Returns False for a blank empID, for an action other than LOGON, LOGOFF or RESET, and
    ''' whenever a command throws. Session("gsMessage") is cleared on entry and is filled only when
    ''' a license limit refuses a logon.
    ''' </summary>
    Private Function ff_UserLog(ByVal empID As String, ByVal fAction As String) As Boolean
        Dim l_llOK As Boolean
        Dim l_lsSQL As String = String.Empty
        Dim NumOfLiveUsers As Int16 = 0

        Session("gsMessage") = "" 'Global error message variable erases the last error value 

        If empID.Trim <> "" Then
            Select Case fAction.ToUpper
                Case "LOGON"
                    ' The first check compares employees flagged as web users with licenses
                    ' bought. Six flagged against five purchased refuses the logon before the
                    ' database is touched.
                    If Session("giBQWebUsers") > (Session("gvi_NumOfPaidWebUsers")) Then
                        Session("gsMessage") = " Number of purchased licenses = " & CStr(Session("gvi_NumOfPaidWebUsers")) & Chr(10)
                        Session("gsMessage") += " Number of Employees marked as Web Users = " & CStr(Session("giBQWebUsers")) & Chr(10)
                        Session("gsMessage") += " If you like to purchase additional licenses, please call " & Chr(10)
                        Session("gsMessage") += " Example Software at 555-0100.  " & Chr(10)

                        l_llOK = False
                    Else
                        Dim Loginuser As New OleDbCommand
                        Try
                            ' The earlier row for the same product code and client IP is deleted
                            ' first, so logging in again from one address is not counted twice.
                            If Session("gs_ClientIPAddress") <> "" Then
                                Session("gs_ClientIPAddress") = gf_CleanString(Session("gs_ClientIPAddress"))
                                l_lsSQL = "DELETE FROM BQUsers WHERE (BQUsers.Misc1=?) AND (BQUsers.Misc2=?);"

                                Loginuser.Connection = CType(Session("cnGlobal"), OleDbConnection)
                                Loginuser.CommandText = l_lsSQL
                                Loginuser.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                                Loginuser.Parameters.AddWithValue("@Misc2", Session("gs_ClientIPAddress") & "")
                                Loginuser.ExecuteNonQuery()
                            End If

                            ' Counts live sessions for this product code only; rows under other
                            ' product codes do not use up these licenses.
                            l_lsSQL = "SELECT COUNT(*) FROM BQUsers WHERE Misc1=?"

                            Loginuser.CommandText = l_lsSQL
                            Loginuser.Parameters.Clear()
                            Loginuser.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                            If IsDBNull(Loginuser.ExecuteScalar) = False Then
                                NumOfLiveUsers = Loginuser.ExecuteScalar()
                            End If

                            ' Uses >= because the insert below adds one row. With 5 licenses, 5
                            ' live rows refuse the logon, while 4 lets it through to make 5. Exit
                            ' Function returns False, and the Finally block still disposes the
                            ' command.
                            If NumOfLiveUsers >= Session("gvi_NumOfPaidWebUsers") Then
                                Session("gsMessage") = " Number of purchased licenses = " & CStr(Session("gvi_NumOfPaidWebUsers")) & Chr(10)
                                Session("gsMessage") += " Number of users currently logged = " & NumOfLiveUsers & Chr(10)
                                Session("gsMessage") += " If you like to purchase additional licenses, please call " & Chr(10)
                                Session("gsMessage") += " Example Software at 555-0100.  " & Chr(10)

                                l_llOK = False
                                Exit Function
                            End If

                            ' Each login row gets a new GUID as UserID and a UTC login time
                            ' formatted by MakeUSDATE. The employee ID is upper-cased, matching
                            ' the upper-cased value LOGOFF deletes by.
                            l_lsSQL = "INSERT INTO BQUsers(UserID, EmployeeID, LoginTime, Misc1, Misc2) VALUES( '" & Guid.NewGuid().ToString() & "',?,'" & MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now()), True) & "',"
                            l_lsSQL += "?,?)"

                            Loginuser.CommandText = l_lsSQL
                            Loginuser.Parameters.Clear()
                            Loginuser.Parameters.AddWithValue("@EmployeeID", empID.ToUpper())
                            Loginuser.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                            Loginuser.Parameters.AddWithValue("@Misc2", Session("gs_ClientIPAddress") & "")
                            Loginuser.ExecuteNonQuery()

                            l_llOK = True
                        Catch
                            l_llOK = False
                        Finally
                            Loginuser.Dispose()
                        End Try
                    End If
                ' Removes every row for this employee under the product code, whatever client IP
                ' it was made from.
                Case "LOGOFF"
                    Dim LogOffUser As New OleDbCommand

                    l_lsSQL = "DELETE FROM BQUsers WHERE (EmployeeID=?) "
                    l_lsSQL = l_lsSQL & "AND (Misc1 = ?)"
                    Try
                        LogOffUser.Connection = CType(Session("cnGlobal"), OleDbConnection)
                        LogOffUser.CommandText = l_lsSQL
                        LogOffUser.Parameters.AddWithValue("@EmployeeID", empID.ToUpper())
                        LogOffUser.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                        LogOffUser.ExecuteNonQuery()
                        l_llOK = True
                    Catch
                        l_llOK = False
                    Finally
                        LogOffUser.Dispose()
                    End Try
                ' Clears every live-user row for the product code, freeing all its licenses at
                ' once.
                Case "RESET"
                    Dim ResetOffUser As New OleDbCommand

                    l_lsSQL = "DELETE FROM BQUsers WHERE Misc1 = ?"
                    Try
                        ResetOffUser.Connection = CType(Session("cnGlobal"), OleDbConnection)
                        ResetOffUser.CommandText = l_lsSQL
                        ResetOffUser.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                        ResetOffUser.ExecuteNonQuery()
                        l_llOK = True
                    Catch
                        l_llOK = False
                    Finally
                        ResetOffUser.Dispose()
                    End Try
            End Select
        Else
            l_llOK = False
        End If
        Return (l_llOK)
    End Function

    ''' <summary>
    ''' Only records a session flag; it changes nothing on the page, and it runs only if the link's
    ''' script lets the postback happen.
    ''' </summary>
    Protected Sub lnkClient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkBilling.Click
        Session("MainImageCover") = True
    End Sub

    ''' <summary>
    ''' The image button and the text link below both end in the same logout routine.
    ''' </summary>
    Protected Sub cmdLogOut_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdLogOut.Click
        fp_LogoutWebi()
    End Sub

    Protected Sub lnkLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLogout.Click
        fp_LogoutWebi()
    End Sub

    Protected Sub lnkLicense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkLicense.Click
        ' Stores this page's name under ReturnURL before leaving for the license page.
        Session("ReturnURL") = "wbFrmMain.aspx"
        Response.Redirect("frmlicense.aspx", True)
    End Sub
End Class
