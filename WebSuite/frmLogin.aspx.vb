Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Web.HttpContext
Imports System.Security.Principal

Partial Class wbFrmLogin
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#End Region
#Region "Private Sub Page_Load(),cmdOK_Click()"

    ''' <summary>
    ''' Runs on every request and first stores the ini path that the TimeLockRegLic.ff_GetSettings
    ''' calls read. On the first GET it also reads application settings into session, sends the user
    ''' to the startup options page when the database is not configured, and fills the version,
    ''' company and disclaimer display. Post-backs only redo the path, the widths and the message
    ''' clearing, so the session values set here must still be there when cmdOK_Click runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Request.QueryString("Show") Is Nothing AndAlso Request.QueryString("Show").ToUpper = "TRUE" Then
            Try
                Response.Write("<DIV>")
                Response.Write("Request LogonUserIdentity VARIABLE -------------------------")
                Response.Write("<BR>")
                Response.Write("<BR>Request LogonUserIdentity Name: " & Request.LogonUserIdentity.Name)
                Response.Write("<BR>")
                Response.Write("<BR>Request LogonUserIdentity User: " & Request.LogonUserIdentity.User.ToString)
                Response.Write("<BR>")
                Response.Write("<BR>Request LogonUserIdentity Owner: " & Request.LogonUserIdentity.Owner.ToString)
                Response.Write("<BR>")
                Response.Write("<BR>")
                Response.Write("ENVIRONMENT VARIABLE-----------------------------------------")
                Response.Write("<BR>")
                Response.Write("<BR>Environment Username: " & System.Environment.UserName.ToString)
                Response.Write("<BR>")
                Response.Write("<br>Environment User Domain Name: " & System.Environment.UserDomainName.ToString)
                Response.Write("<BR>")
                Response.Write("<BR>")
                Response.Write("Page User Identity VARIABLE----------------------------------")
                Response.Write("<BR>")
                Response.Write("<br>Page User Identity Name: " & Me.Page.User.Identity.Name.ToString)
                Response.Write("<BR>")
                Response.Write("<br>Page User IsAuthenticated: " & Me.Page.User.Identity.IsAuthenticated.ToString)
                Response.Write("<BR>")
                Response.Write("<br>Page User AuthenticationType: " & Me.Page.User.Identity.AuthenticationType.ToString)
                Response.Write("<DIV>")
                Response.Write("<BR>")
                Response.Write("<BR>")
                Response.Write("<DIV>")
            Catch exNull As NullReferenceException
                Response.Write("Error")
            Finally
                Response.End()
            End Try
        End If

        ' The ini file sits in a Setting folder under the page's own directory. Storing its path
        ' in Session("gs_SettingPath") lets every later settings read here find it without
        ' recomputing it.
        Dim sSettingPath As String = Server.MapPath(".") & "\Setting\BQWEBIS2008.ini"
        Session("gs_SettingPath") = sSettingPath
        txtPW.Style.Add("width", "246px")
        txtID.Style.Add("width", "246px")
        cmdOK.Style.Add("width", "67px")
        ' Cleared on every request, post-backs included, so a message from an earlier attempt
        ' never carries over; gp_GetUpdates or cmdOK_Click fills it again.
        txtMessage.Text = ""
        If Not IsPostBack Then
            mdlGProc.gs_InitializeGlobilization()
            lnkReadyToBuy.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('http://www.vendor.example/ReadyToBuy.asp','BillQuick','status=1,resizable=1'); Nwnd.focus();return false;")
            Dim sVersion As String = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
            If sVersion Is Nothing Or sVersion = "" Or sVersion = "0.0.0.0" Then
                sVersion = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "AppVer", Session("gs_SettingPath"))
            End If
            sVersion = "Version: " & sVersion
            lblVersion.Text = sVersion
            Session("ls_Version") = sVersion
            Session("BQAppMode") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "BQAPPMODE", Session("gs_SettingPath"))
            Session("NOOFAJAXRECORDS") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "NOOFAJAXRECORDS", Session("gs_SettingPath"))
            ' An empty ini entry falls back to 29 records, so the session then holds a number
            ' rather than the string read from the file.
            If Session("NOOFAJAXRECORDS") = "" Then
                Session("NOOFAJAXRECORDS") = 29
            End If

            Dim sBaseURL As String = Request.Url.GetLeftPart(UriPartial.Authority) & Request.FilePath.Substring(0, Request.FilePath.LastIndexOf("/"))
            Dim sReturnURL As String = sBaseURL & "/default.aspx"
            ' ReturnPath carries the physical folder with its backslashes turned into forward
            ' slashes, e.g. C:\Sites\App becomes C:/Sites/App.
            Dim sQuery As String = "ReturnURL=" & sReturnURL & "&ReturnPath=" & Server.MapPath(".").Replace("\", "/")
            Dim sAdminPage As String = sBaseURL & "/Admin/frmStartupOptions.aspx?" & sQuery
            Session("strAdminPage") = sAdminPage
            ' An app mode that is empty or contains NEW, in any case, sends the request to the
            ' startup options page. Redirect with True ends the response, so nothing below runs. A
            ' missing key (Nothing) does not redirect.
            If Not Session("BQAppMode") Is Nothing AndAlso (Session("BQAppMode") = "" Or CStr(Session("BQAppMode")).ToUpper.Contains("NEW")) Then
                Response.Redirect(sAdminPage, True)
            End If

            Session("gs_DataProvider") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DataProvider", System.Web.HttpContext.Current.Session("gs_SettingPath"))
            Session("DBName") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DBName", System.Web.HttpContext.Current.Session("gs_SettingPath"))
            Session("gs_InitialCatalog") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "InitialCatalog", System.Web.HttpContext.Current.Session("gs_SettingPath"))

            ' JET needs a database file name and SQL needs an initial catalog; if either is
            ' missing, the user goes to the startup options page. Any other provider value, or a
            ' complete configuration, falls through to the normal login form.
            If Session("DBName") = "" And Session("gs_DataProvider") = "JET" Then
                Response.Redirect(Session("strAdminPage"), True)
            ElseIf Session("gs_InitialCatalog") = "" And Session("gs_DataProvider") = "SQL" Then
                Response.Redirect(Session("strAdminPage"), True)
            Else
                lnkStartUpOptions.Attributes.Add("href", "javascript:OpenCustomizedPage('" & sAdminPage & "','Options','status=1,top=20,left=70,toolbar=0,width=850,height=800,scrollbars=1,resizable=1')")
                lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('login.htm',true)")
                txtDisclaimer.Style.Add("width", "352px")
                txtDisclaimer.Style.Add("height", "52px")

                Session("HasCustomField1") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "HasCustomField1", Session("gs_SettingPath"))
                Session("LabelCustomField1") = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "LabelCustomField1", Session("gs_SettingPath"))

                ' Reset on each first visit so disclaimer values left from an earlier page in the
                ' same session are not reused.
                Session("ShowDisclaimer") = "0"
                Session("DisclaimerText") = ""
                ' SHOWDISCLAIMER is converted with CBool, so it must hold a value VB reads as
                ' Boolean, such as True, False or a number. When the disclaimer is shown, its box
                ' starts unchecked, and cmdOK_Click refuses the login until the user ticks it.
                If Not CBool(TimeLockRegLic.ff_GetSettings("APPSETTINGS", "SHOWDISCLAIMER", Session("gs_SettingPath"))) Then
                    chkDisclaimer.Visible = False
                    txtDisclaimer.Visible = False
                Else
                    chkDisclaimer.Checked = False
                    txtDisclaimer.Text = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DISCLAIMERTEXT", Session("gs_SettingPath"))
                End If

                ' DBMode=NEW on the query string shows the first-login hint. It also registers a
                ' script block that opens the tutorial help page when the page loads.
                If Not Request.QueryString("DBMode") Is Nothing AndAlso Request.QueryString("DBMode").ToUpper = "NEW" Then
                    lblStatus.Text = "Your data file was created successfully.To get started, please login in with User ID as <b>supervisor</b> and Password as <b>supervisor</b>. <BR> "
                    lblStatus.Text += "It is highly recommended to view <a href=""WebiHelp/billquick_web_suite_tutorial.htm"" target=""_blank"">getting started tutorial.</a>"
                    ClientScript.RegisterClientScriptBlock(GetType(System.Web.UI.Page), "New Datafile Tutorial", "<script language=Javascript> DisplayHelp('billquick_web_suite_tutorial.htm',true); </script>")
                End If

                Try
                    ' Opens the global connection only to read the company name for display. Any
                    ' error in this block is swallowed and leaves the label as it was. The Finally
                    ' closes the connection, so none is left open between requests.
                    mdlGProc.gp_cnGlobal(True)
                    Dim sSQL As String = "SELECT CoName FROM Company;"
                    Dim sCompany As String = mdlGProc.gf_ExecuteQueryScalar(sSQL, CType(Session("cnGlobal"), OleDbConnection))
                    ' A blank company name leaves the label empty and skips the database details
                    ' entirely.
                    If sCompany = "" Then
                        lblCompany.Text = ""
                    Else
                        lblCompany.Text = sCompany
                        ' For JET the label shows the file name after the last backslash: with
                        ' CoName Acme and a DBName of C:\Data\Firm.mdb, it reads "Acme Using
                        ' (Firm.mdb)". For SQL it shows the catalog and, when
                        ' Session("gs_ServerName") is set, appends " on (server)".
                        If Session("gs_DataProvider") = "JET" Then
                            sCompany = Session("DBName") & ""
                            If sCompany <> "" AndAlso sCompany.LastIndexOf("\") <> -1 Then
                                sCompany = sCompany.Substring(sCompany.LastIndexOf("\") + 1, sCompany.Length - sCompany.LastIndexOf("\") - 1)
                            End If
                            lblCompany.Text += " Using (" & sCompany & ")"
                        Else
                            sCompany = Session("gs_InitialCatalog") & ""
                            If sCompany <> "" Then
                                lblCompany.Text += " Using (" & sCompany & ")"
                                sCompany = Session("gs_ServerName") & ""
                                If sCompany <> "" Then
                                    lblCompany.Text += " on (" & sCompany & ")"
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                Finally
                    If Session("cnGlobal") IsNot Nothing Then CType(Session("cnGlobal"), OleDbConnection).Close()
                End Try
                txtMessage.Text = mdlGProc.gp_GetUpdates(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the form, then checks the license, the web-user flag and the password in that
    ''' order. On success it loads the user's security and settings into session, records the logon
    ''' and redirects to wbFrmMain.aspx. Every path that does not redirect writes a Login Failed
    ''' entry to the event log and tries to close the global connection.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        lblStatus.Visible = True
        lblStatus.Text = ""
        txtMessage.Text = ""
        If txtID.Text.Trim = "" Then
            lblStatus.Text = "Status: Please enter a valid User ID."
        ElseIf chkDisclaimer.Visible AndAlso Not chkDisclaimer.Checked Then
            lblStatus.Text = "You have not agreed to the below mentioned terms and conditions."
        Else
            ' The client host is stored before ff_UserLog runs, because both the logon record and
            ' the cleanup of earlier records from the same client key on it.
            Session("gs_ClientIPAddress") = Request.UserHostName
            ' Opened first because the license, web-user, password and security checks below all
            ' run their queries on Session("cnGlobal").
            mdlGProc.gp_cnGlobal(True)
            Session("ID") = Session.SessionID

            ' A connect string containing SQLOLEDB together with a product code of REG stops here
            ' with a license message. The connect string and connection are cleared so the session
            ' cannot reuse them, and Response.End ends the request.
            If Not InStr(1, Session("gs_ConnectString").ToString, "SQLOLEDB") = 0 And UCase(Session("ProdCode")) = "REG" Then
                Response.Write("<P><P><U><Center><B><FONT Face= 'Arial' color ='darkBlue' size=4 >Invalid BillQuick Web Suite Enterprise License Number</B><br><P></U><P><FONT Face= 'Arial' color ='black' size=3 >You don't have a valid License for BillQuick Web Suite Enterprise version.<br>To purchase License for Enterprise version please call BRINOMEX Software Inc.<BR> <P>Thank You!")
                Session("gs_ConnectString") = ""
                Session("cnGlobal") = Nothing
                Response.End()
            Else
                ' Reset before gp_SetSecuritySessionVariables, so a value left from an earlier
                ' attempt in the session cannot switch on the per-area security loads.
                Session("gb_SecurityOn") = False
                If fb_IsLicencedCopy() Then
                    ' AndAlso means the password is checked only for an accepted web user.
                    ' fb_IsWebUser also stores the web-user count that ff_UserLog compares with
                    ' the paid license count, so it must run first. fb_IsValidBQPassword sets
                    ' Session("gs_UserID"), which every later call in this block reads.
                    If fb_IsWebUser(txtID.Text.Trim) AndAlso fb_IsValidBQPassword(txtID.Text.Trim, txtPW.Text.Trim) Then
                        mdlGProc.gp_SetSecuritySessionVariables()
                        ' The four security loaders only ever set session flags to False or read
                        ' them from the stored strings, so they run only when security is on.
                        If Session("gb_SecurityOn") = True Then
                            fp_GetMainSecurity(Session("gs_UserID").ToString)
                            fp_GetStandardReportsSecurity(Session("gs_UserID").ToString)
                            fp_getOtherUserSecurity(Session("gs_UserID").ToString)
                            fp_GetSystemSettingUserSecurity(Session("gs_UserID").ToString)
                        End If
                        ' These settings loads run for every accepted user, whether or not
                        ' security is on.
                        mdlGProc.gp_GetWebiSettings()
                        mdlGProc.gp_SetDecFormat()
                        mdlGProc.gp_GetCustomLabels()
                        mdlGProc.gp_GetCustomActivities()

                        ' Or does not short-circuit, so ff_UserLog runs and inserts the logon
                        ' record even in evaluation mode; evaluation mode only overrides its
                        ' result. The event log write has its own Try, so a logging failure cannot
                        ' block the redirect.
                        If ff_UserLog(Session("gs_UserID"), "LOGON") Or Session("InEvalMode") = True Then
                            Try
                                mdlGProc.WriteToEventLogFile(Session("gs_UserID").ToString, "Login", "Logged In", Trim(Session("gs_CoName") & "") & " -- " & My.Request.PhysicalApplicationPath & " (" & Session("gs_UserID").ToString & ")")
                            Catch ex As Exception
                            End Try
                            Response.Redirect("wbFrmMain.aspx", True)
                        Else
                            ' On a refused logon, ff_UserLog leaves its reason in
                            ' Session("gsMessage"). The user ID and password are cleared so later
                            ' pages do not see a half-logged-in user.
                            txtMessage.Text = Session("gsMessage")
                            Session("gs_UserID") = ""
                            Session("gs_UserPassword") = ""
                        End If
                    End If
                Else
                    ' fb_IsLicencedCopy has already set the status text or the evaluation panel,
                    ' so making the label visible shows that reason.
                    lblStatus.Visible = True
                End If

                ' Reached on every failed path, because a successful logon redirects first.
                ' Session("gs_UserID") may be Nothing here, hence the appended "".
                Try
                    mdlGProc.WriteToEventLogFile(Session("gs_UserID") & "", "Security", "Login Failed", "Some one tried to login with User ID : " & txtID.Text.Trim)
                Catch ex As Exception
                End Try

                Try
                    ' Late-bound close; any error, such as the connection already being closed or
                    ' cleared, is ignored.
                    Session("cnGlobal").Close()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

#End Region
#Region "Private Function fp_GetMainSecurity "
    ''' <summary>
    ''' Reads the general toolbar security string for the user and turns each pipe-separated field
    ''' into a MainSecurity_* Boolean in session. Each field is picked by the position given by a
    ''' ToolbarButtons value.
    ''' </summary>
    Private Sub fp_GetMainSecurity(ByVal UID As String)
        Dim sSecISettings As String
        Dim lsSecuritySettings() As String
        sSecISettings = mdlGProc.gf_GetSecuritySettings(ToolbarButtons.GEN, UID, CType(Session("cnGlobal"), OleDbConnection), True)

        'If there are more records then it is causing the VB Error in this function .
        sSecISettings = sSecISettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

        ' Each Replace pass fills empty fields with 1, but Replace does not overlap its matches,
        ' so a run of empty fields needs more than one pass. "1|||0" becomes "1|1||0" after the
        ' first pass and "1|1|1|0" after the second. An empty field at either end touches only one
        ' pipe and is not filled.
        If sSecISettings <> "" Then
            Try
                ' Each field goes through CBool, so "1" gives True and "0" gives False. An index
                ' past the end of the array, or a field CBool cannot read, throws. The Catch then
                ' leaves that key and every later one unset, while earlier keys keep their values.
                lsSecuritySettings = Split(sSecISettings, "|")
                Session("MainSecurity_BR") = CBool(lsSecuritySettings(ToolbarButtons.BR))
                Session("MainSecurity_IR") = CBool(lsSecuritySettings(ToolbarButtons.IR))
                Session("MainSecurity_CLIENT") = CBool(lsSecuritySettings(ToolbarButtons.CLIENT))
                Session("MainSecurity_PROJECT") = CBool(lsSecuritySettings(ToolbarButtons.PROJECT))
                Session("MainSecurity_EMPLOYEE") = CBool(lsSecuritySettings(ToolbarButtons.EMPLOYEE))
                Session("MainSecurity_TC") = CBool(lsSecuritySettings(ToolbarButtons.TC))
                Session("MainSecurity_TIMER") = CBool(lsSecuritySettings(ToolbarButtons.TIMER))
                Session("MainSecurity_EL") = CBool(lsSecuritySettings(ToolbarButtons.EL))
                Session("MainSecurity_SEARCH") = CBool(lsSecuritySettings(ToolbarButtons.SEARCH))
                Session("MainSecurity_AC") = CBool(lsSecuritySettings(ToolbarButtons.AC))
                Session("MainSecurity_EC") = CBool(lsSecuritySettings(ToolbarButtons.EC))
                Session("MainSecurity_REPORTS") = CBool(lsSecuritySettings(ToolbarButtons.REPORTSVIEWER))
                Session("MainSecurity_MOREREPORTS") = CBool(lsSecuritySettings(ToolbarButtons.MOREREPORTS))
                Session("MainSecurity_SYS_SETTINGS") = CBool(lsSecuritySettings(ToolbarButtons.SYS_SETTINGS))
                Session("MainSecurity_USER_SETTINGS") = CBool(lsSecuritySettings(ToolbarButtons.USER_SETTINGS))
                Session("MainSecurity_BUDGET") = CBool(lsSecuritySettings(ToolbarButtons.BUDGET))
                Session("MainSecurity_ESTIMATE") = CBool(lsSecuritySettings(ToolbarButtons.ESTIMATE))
                Session("MainSecurity_PAYMENT") = CBool(lsSecuritySettings(ToolbarButtons.PAYMENT))
                Session("MainSecurity_PROJECTCONTROL") = CBool(lsSecuritySettings(ToolbarButtons.PROJECTCONTROL))
                Session("MainSecurity_SFS") = CBool(lsSecuritySettings(ToolbarButtons.SFS))
                Session("MainSecurity_EFS") = CBool(lsSecuritySettings(ToolbarButtons.EFS))
                Session("MainSecurity_Vendor") = CBool(lsSecuritySettings(ToolbarButtons.VENDOR))
                Session("MainSecurity_CL") = CBool(lsSecuritySettings(ToolbarButtons.CL))
                Session("MainSecurity_MI") = CBool(lsSecuritySettings(ToolbarButtons.BR))
                Session("MainSecurity_PROJECTJOURNAL") = CBool(lsSecuritySettings(ToolbarButtons.PROJECTJOURNAL))
                Session("MainSecurity_CHARTOFACCOUNTS") = CBool(lsSecuritySettings(ToolbarButtons.CHARTOFACCOUNTS))
                Session("MainSecurity_SECURITY") = CBool(lsSecuritySettings(ToolbarButtons.SECURITY))
                Session("MainSecurity_COMPANY") = CBool(lsSecuritySettings(ToolbarButtons.COMPANY))
                Session("MainSecurity_LOGVIEWER") = CBool(lsSecuritySettings(ToolbarButtons.LOGVIEWER))
            Catch ex As Exception
                'Handles Out of Bound and Index Errors
                'Array Length is lesser than maxsecuritybuttons
            End Try
        End If
    End Sub
#End Region
#Region "Public Sub fp_GetCustomLabels()"

    ''' <summary>
    ''' Puts a default caption for each entity into session and replaces it with the CustomLabel
    ''' caption when one exists. Each query has its own Try, so a failed query leaves only its own
    ''' default in place. Appending "" turns a missing row into an empty string, which also keeps
    ''' the default. Session("cnGlobal") must already be open, since nothing here opens it.
    ''' </summary>
    Sub fp_GetCustomLabels()
        Dim cmdCustomLabel As New OleDbCommand
        Dim sCustLabel As String

        cmdCustomLabel.Connection = Session("cnGlobal")
        Session("CompanyCustomLabel") = "Company"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='CAPTION';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("CompanyCustomLabel") = sCustLabel
            End If
        Catch
        End Try
        Session("CMainExpenseTax") = "Main Expense Tax"
        'Main Tax Def change
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='Main Expense Tax (MET)';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("CMainExpenseTax") = sCustLabel
            End If
        Catch
        End Try
        Session("CMainServiceTax") = "Main Service Tax"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='Main Service Tax (MST)';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then

                Session("CMainServiceTax") = sCustLabel
            End If
        Catch
        End Try
        Session("TECustomLabel") = "Time Entry"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='CAPTION';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("TECustomLabel") = sCustLabel
            End If
        Catch
        End Try
        Session("TECustomLabelFlag1") = "Flag 1"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag1';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("TECustomLabelFlag1") = sCustLabel
            End If
        Catch
        End Try
        Session("TECustomLabelFlag2") = "Flag 2"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag2';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("TECustomLabelFlag2") = sCustLabel
            End If
        Catch
        End Try
        Session("TECustomLabelFlag3") = "Flag 3"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag3';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("TECustomLabelFlag3") = sCustLabel
            End If
        Catch
        End Try
        Session("VNDRCustonLabel") = "Vendor"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Vendor' AND cFieldName='CAPTION';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("VNDRCustonLabel") = sCustLabel
            End If
        Catch
        End Try
        Session("ELCustomLabel") = "Expense Log"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Expense Log' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("ELCustomLabel") = sCustLabel
            End If
        Catch
        End Try
        Session("gs_Project_CusLabels_0") = "Project"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Project' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("gs_Project_CusLabels_0") = sCustLabel
            End If
        Catch
        End Try
        Session("gs_Employee_CusLabels_0") = "Employee"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Employee' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("gs_Employee_CusLabels_0") = sCustLabel
            End If
        Catch

        End Try
        Session("EC_CustomLabel") = "Expense"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Expense Code' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("EC_CustomLabel") = sCustLabel
            End If
        Catch

        End Try
        Session("Client_CustomLabel") = "Client"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Client' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then

                Session("Client_CustomLabel") = sCustLabel
            End If
        Catch

        End Try
        Session("ClientCon_CustomLabel") = "Client Contact"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Client Contact' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("ClientCon_CustomLabel") = sCustLabel
            End If
        Catch

        End Try
        Session("Activity_CustomLabel") = "Activity"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Activity Code' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("Activity_CustomLabel") = sCustLabel
            End If
        Catch

        End Try
        Session("Budget_CustomLabel") = "Budget"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Budget' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("Budget_CustomLabel") = sCustLabel
            End If
        Catch

        End Try
        Session("Estimate_CustomLabel") = "Estimate"
        Try
            cmdCustomLabel.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Estimate' AND cFieldName='CAPTION'"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("Estimate_CustomLabel") = sCustLabel
            End If
        Catch

        End Try
        cmdCustomLabel.Dispose()
    End Sub
#End Region
#Region "Private Function ff_GetRegistrationKey(),fp_IsRegistered()"

    Private Function ff_GetRegistrationKey(ByVal coname As String, ByVal pdCode As String) As String
        Dim i As Long
        Dim tw As Long
        Dim cw As String
        Dim ci As Long
        Dim hi As Long
        Dim lo As Long
        Dim sumc As Long
        Dim mover As Integer
        Dim num1 As Long
        Dim num2 As Long
        Dim num3 As Long

        coname = UCase(coname)
        coname = Trim(coname)
        tw = Len(coname)
        If tw = 0 Then
            ff_GetRegistrationKey = ""
            Exit Function
        End If
        For i = 1 To tw
            cw = Mid$(coname, i, i)
            ci = Asc(cw)
            If i = 1 Then
                hi = ci
                lo = ci
            End If
            If hi > ci Then hi = ci
            If lo < ci Then lo = ci
            sumc = sumc + ci
        Next

        mover = 300

        lo = ((lo + Len(coname)) = Len(coname))
        hi = hi + Len(coname)
        num1 = ((lo + hi) + mover) * 12
        num2 = (lo + hi) * 13

        If UCase(pdCode) = "ENT" Then
            num3 = mover * 75 + 25 + sumc
        Else
            num3 = mover * 69 + 50 + sumc
        End If

        Dim val3 As String
        Dim val2 As String
        Dim val1 As String
        val3 = Trim(Str(num3))
        val2 = Trim(Str(num1))
        val1 = Trim(Str(num2))

        ff_GetRegistrationKey = val2 & "-" & val3 & "-" & val1
    End Function

    ''' <summary>
    ''' Decides whether the copy may run. A registration key stored in the database that
    ''' gf_IsRegKeyOK accepts passes outright. Otherwise the expiry date held encrypted in the ini
    ''' DataMode entry is decrypted, and the copy runs as an evaluation while that date is still
    ''' ahead. Sets Session("InEvalMode"), which ff_LicKeyCheck70, ff_UserLog and cmdOK_Click read,
    ''' and shows the evaluation panel once the period is over.
    ''' </summary>
    Private Function fp_IsRegistered() As Boolean
        Dim sDataMode As String
        Dim sTimeLockData As String
        Dim sDay As String
        Dim lbOK As Boolean

        sTimeLockData = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "DataMode", Session("gs_SettingPath"))
        'WebBQSuite 2006 saved regiserd key in BQWSSTable
        sDataMode = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "WS2008_REGKEY", "", False, "")
        If Not sDataMode = "" Then
            lbOK = TimeLockRegLic.gf_IsRegKeyOK(sDataMode, Session("gs_CoName"), "WS08E", "2008V900")
            If Not lbOK Then
                sDay = mdlGProc.DoDecrypt(sTimeLockData)
                ' In this branch CDate is applied directly, so a decrypted value that is not a
                ' date throws, and fb_IsLicencedCopy's Catch shows the error panel. Any future
                ' date is accepted here, with no upper limit.
                If CDate(sDay) > Today Then
                    Dim sdiff As Object
                    ' Whole days from today to the expiry date, e.g. an expiry ten days ahead
                    ' gives "Days remaining = 10".
                    sdiff = DateDiff(DateInterval.Day, Today, CDate(sDay))
                    Session("EvalMessage") = "You are currently using an evaluation copy of BillQuick Web Suite 2008."
                    Session("EvalMessage") += "The program will expire on " + sDay
                    Session("EvalMessage") += ". Days remaining = " & sdiff
                    lbOK = True
                    sDataMode = "EVAL"
                Else
                    lblEvalMsg.Text = "Your Evaluation period has expired." & vbLf
                    lblEvalMsg.Text += "Please call 888-555-0100 to purchase license keys." & vbLf
                    lblEvalMsg.Visible = True
                    lbOK = False
                    lblStatus.Text = ""
                    pnlEvalAlert.Visible = True
                End If
            End If
        Else
            sDay = mdlGProc.DoDecrypt(sTimeLockData)

            ' With no stored key, an empty or unreadable date is replaced by yesterday, which
            ' always fails the test below and shows the expired panel.
            If Not sDay = "" Then
                If Not IsDate(sDay) Then
                    sDay = Today.AddDays(-1).ToShortDateString
                End If
            Else
                sDay = Today.AddDays(-1).ToShortDateString
            End If

            ' Both bounds are strict: a date 1 to 30 days ahead passes. Today, a past date, or a
            ' date 31 or more days ahead shows the expired panel.
            If CDate(sDay) > Today And CDate(sDay) < Today.AddDays(31) Then
                Dim sdiff As Object
                sdiff = DateDiff(DateInterval.Day, Today, CDate(sDay))
                Session("EvalMessage") = "You are currently using an evaluation copy of Web Suite 2008."
                Session("EvalMessage") += "The program will expire on " + sDay
                Session("EvalMessage") += ". Days remaining = " & sdiff
                lbOK = True
                sDataMode = "EVAL"
            Else
                lblEvalMsg.Text = "Your Evaluation period has expired." & vbLf
                lblEvalMsg.Text += "Please call 888-555-0100 to purchase license keys." & vbLf
                lblEvalMsg.Visible = True
                lbOK = False
                lblStatus.Text = ""
                pnlEvalAlert.Visible = True
            End If
        End If

        ' Only the evaluation paths set sDataMode to EVAL. A valid key leaves it holding the key
        ' text, so InEvalMode becomes False.
        If sDataMode = "EVAL" Then
            Session("InEvalMode") = True
        Else
            Session("InEvalMode") = False
        End If

        Return lbOK
    End Function

    Private Function fp_IsBQSecurityOn() As Boolean
        Dim sSecSetting As String
        Dim liAllowRead As Short
        Dim lbAllowRead As Boolean

        sSecSetting = mdlGProc.gf_GetSecuritySettings(0, "SUPERVISOR", CType(Session("cnGlobal"), OleDbConnection), True)
        If sSecSetting <> "" Then
            Try
                liAllowRead = CShort(Microsoft.VisualBasic.Left(sSecSetting, 1))
            Catch
                liAllowRead = 0
            End Try
            If liAllowRead = 1 Then
                lbAllowRead = True
            Else
                lbAllowRead = False
            End If
        Else
            lbAllowRead = False
        End If
        Return lbAllowRead
    End Function

#End Region
#Region "Private Function fb_IsLicencedCopy() As Boolean"
    ''' <summary>
    ''' Reads the company row, caches its name and address in session, and then runs fp_IsRegistered
    ''' and ff_LicKeyCheck70. gs_CoName must be cached first because both of those use it. A blank
    ''' name, or no row at all, returns False with a status message.
    ''' </summary>
    Private Function fb_IsLicencedCopy() As Boolean
        Dim liError As Short = -1
        mdlGProc.gp_cnGlobal(True)
        Dim lsSQL As String
        Dim cmdGeneric As OleDbCommand
        Dim dtrGeneric As OleDbDataReader
        lsSQL = "SELECT CoName, COAddress, COAddress2, COCity, COState, COZip,CoPhone,CoFax FROM Company;"
        cmdGeneric = New OleDbCommand(lsSQL, CType(Session("cnGlobal"), OleDbConnection))
        cmdGeneric.CommandText = lsSQL
        ' SingleRow asks the provider for one row, so only the first company record is considered.
        dtrGeneric = cmdGeneric.ExecuteReader(CommandBehavior.SingleRow)

        Try
            If dtrGeneric.Read() Then
                If dtrGeneric.Item("CoName").ToString.Trim = "" Then
                    fb_IsLicencedCopy = False
                    lblStatus.Text = "The Company Name in your database is blank. Please enter your company name in BillQuick application."
                    fb_IsLicencedCopy = False
                    Return fb_IsLicencedCopy
                Else
                    Session("gs_CoName") = dtrGeneric.Item("CoName").ToString.Trim

                    Session("gs_CoAddress") = dtrGeneric.Item("CoAddress").ToString.Trim
                    Session("gs_CoAddress2") = dtrGeneric.Item("CoAddress2").ToString.Trim
                    Session("gs_CoCity") = dtrGeneric.Item("CoCity").ToString.Trim
                    Session("gs_CoState") = dtrGeneric.Item("CoState").ToString.Trim
                    Session("gs_CoZip") = dtrGeneric.Item("CoZip").ToString.Trim
                    Session("gs_CoPhone") = dtrGeneric.Item("CoPhone").ToString.Trim
                    Session("gs_CoFax") = dtrGeneric.Item("CoFax").ToString.Trim
                End If
            Else
                fb_IsLicencedCopy = False
                lblStatus.Text = "The Company Name in your database is blank. Please enter your company name in BillQuick application."
                fb_IsLicencedCopy = False
                Return fb_IsLicencedCopy
            End If
            ' The reader is closed before fp_IsRegistered and ff_LicKeyCheck70 run further
            ' commands on the same connection. An OleDb connection cannot run another command
            ' while a reader on it is still open.
            If dtrGeneric.IsClosed = False Then
                dtrGeneric.Close()
            End If

            If fp_IsRegistered() = False Then
                fb_IsLicencedCopy = False
                Return fb_IsLicencedCopy
            End If
            fb_IsLicencedCopy = ff_LicKeyCheck70(CType(Session("cnGlobal"), OleDbConnection))
            ' Every normal path returns from inside the Try after the Finally runs. The assignment
            ' after End Try is therefore reached only through the Catch, where liError has been
            ' set to False, so the result is False.
            Return fb_IsLicencedCopy
        Catch Excep As Exception
            liError = False
            lblEvalMsg.Text = "An Error Occurred While Validating Licence Key" & vbNewLine & "Error: " & Excep.Message & vbNewLine & "Please Contact Technical Support for Assistance."
            pnlEvalAlert.Visible = True
        Finally
            If Not dtrGeneric Is Nothing Then
                dtrGeneric.Close()
            End If
            cmdGeneric.Dispose()
            dtrGeneric = Nothing
        End Try
        fb_IsLicencedCopy = liError

    End Function

#End Region
#Region "Private Function fb_IsWebUser(),fb_IsValidBQPassword(), ff_UserLog() As Boolean"

    '****Purpose: Returns true if the current user is marked as a Web Suite user in WebUsers table
    Private Function fb_IsWebUser(ByVal UID As String) As Boolean
        ' Accepts SUPERVISOR outright, and any other ID only if WebUsers has a row for it under
        ' the current product code. iWebUser starts at -1, which converts to True, and is set to
        ' False (0) on refusal. It also stores in Session("giBQWebUsers") the count of all web
        ' users for the product code, which ff_UserLog compares with the paid license count.
        Dim cmdGeneric As OleDbCommand = Nothing
        Dim sSQL As String = String.Empty
        Dim iWebUser As Short = -1

        Try

            'Supervisor user need not be marked as Web Suite user to use Web Suite
            If Not UID.ToUpper = "SUPERVISOR" Then
                ' Check if it is a Web Interface User
                sSQL = "SELECT COUNT(*) FROM WebUsers " & _
                       "WHERE  WebUsers.Misc1 = ?" & _
                       " AND EmployeeID=?;"

                cmdGeneric = New OleDbCommand(sSQL, Session("cnGlobal"))
                cmdGeneric.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                cmdGeneric.Parameters.AddWithValue("@EmployeeID", UID)
                ' The count query runs twice, once for the null test and once to store the value.
                ' A count of 0 for this ID refuses the user.
                If Not IsDBNull(cmdGeneric.ExecuteScalar()) Then
                    ' Store No of Web Users For Later Checking
                    Session("giBQWebUsers") = cmdGeneric.ExecuteScalar
                    If Session("giBQWebUsers") < 1 Then
                        iWebUser = False
                    Else
                        ' This is a registered user
                    End If
                Else
                    iWebUser = False
                    ' This is not a BillQuick Interface User
                End If
            Else
                iWebUser = True

            End If

            ' Runs for every ID, SUPERVISOR included, and overwrites the per-user count stored
            ' above with the product-wide count. For example, 6 web users under the product code
            ' stores 6, whatever ID was entered.
            sSQL = "SELECT COUNT(*) FROM WebUsers " & _
                  "WHERE  WebUsers.Misc1 = ?;"
            cmdGeneric = New OleDbCommand(sSQL, Session("cnGlobal"))
            cmdGeneric.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
            If Not IsDBNull(cmdGeneric.ExecuteScalar()) Then
                ' Store No of Web Users For Later Checking
                Session("giBQWebUsers") = cmdGeneric.ExecuteScalar
            Else
                Session("giBQWebUsers") = 0
            End If
        Catch Excep As Exception
            iWebUser = False
            txtMessage.Text = "An Error Occurred While Validating Web Users" & vbNewLine & "Error: " & Excep.Message & vbNewLine & "Please Contact Technical Support for Assistance."
        Finally
            cmdGeneric.Dispose()
        End Try
        ' Any refusal, including one caused by an exception, replaces txtMessage with the
        ' not-authorized text, so the exception detail written in the Catch is overwritten.
        If iWebUser = False Then
            txtMessage.Text = "You are not authorized to use BillQuick Web Interface." & vbNewLine & "Please contact your system administrator."
        End If

        Return iWebUser
    End Function


    ''' <summary>
    ''' Reads the user's stored security string and takes the text before its first pipe as the
    ''' stored password. On success it stores the user ID and the entered password in session; on
    ''' failure it sets the denial status. Any exception returns False.
    ''' </summary>
    Private Function fb_IsValidBQPassword(ByVal UID As String, ByVal PWD As String) As Boolean
        ' Check if User has Entered PassWord And That it matches themt Entered one
        Dim sPassword As String = ""
        Dim BQUserPassword As String = ""
        Dim intIndex As Integer
        Dim isValid As Short

        Try
            BQUserPassword = mdlGProc.gf_GetSecuritySettings(0, UID, CType(Session("cnGlobal"), OleDbConnection), False)
            If BQUserPassword.Trim <> "" Then
                intIndex = InStr(BQUserPassword, "|")
                If intIndex Then
                    sPassword = Microsoft.VisualBasic.Left(BQUserPassword, intIndex - 1)
                    If PWD.ToUpper = sPassword.ToUpper Then
                        isValid = True
                    Else
                        isValid = False
                    End If
                Else
                    'There are no passwords set for BillQuick
                    If PWD.Trim.ToUpper = UID.Trim.ToUpper Then
                        isValid = True
                    Else
                        isValid = False
                    End If

                End If
            Else
                'There are no passwords set for BillQuick
                If PWD.Trim.ToUpper = UID.Trim.ToUpper Then
                    isValid = True
                Else
                    isValid = False
                End If
            End If

            If isValid = False Then
                lblStatus.Text = "Login Denied: Not a Valid Password."
            Else
                ' For users other than SUPERVISOR, the Employee lookup below replaces this
                ' upper-cased ID with the query's result. If that query throws, the upper-cased
                ' value stays.
                Session("gs_UserID") = UID.ToUpper.Trim

                Try
                    If Not UID.ToUpper.Trim = "SUPERVISOR" Then
                        Session("gs_UserID") = mdlGProc.gf_ExecuteQueryScalar("SELECT EmployeeID FROM Employee WHERE EmployeeID = '" & mdlGProc.gf_CleanString(UID.Trim) & "';", CType(Session("cnGlobal"), OleDbConnection))

                    End If

                Catch excp As Exception
                End Try
                Session("gs_UserPassword") = PWD.Trim
            End If
            Return isValid
        Catch Excep As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maintains the BQUsers table of current logons for the product code. LOGON checks the paid
    ''' license count twice, first against marked web users and then against current logons, before
    ''' inserting a row. LOGOFF removes the employee's rows and any row older than two days, and
    ''' RESET removes every row for the product code. An empty employee ID, or an action not listed,
    ''' returns False.
    ''' </summary>
    Private Function ff_UserLog(ByVal empID As String, ByVal fAction As String) As Boolean

        Dim iExceeded As Short
        Dim sSql As String
        iExceeded = 0
        Session("gsMessage") = ""

        If Not empID.Trim = "" Then
            Select Case fAction.ToUpper
                Case "LOGON"
                    ' Evaluation mode skips this limit and the one below. Example: 6 marked web
                    ' users with 5 paid licenses refuses the logon before any table change.
                    If Session("giBQWebUsers") > Session("gvi_NumOfPaidWebUsers") And Session("InEvalMode") = False Then
                        'exceeded your license level, any more users should be disallowed
                        Session("gsMessage") = " Number of purchased licenses = " & Session("gvi_NumOfPaidWebUsers") & vbLf
                        Session("gsMessage") += " Number of Employees marked as Web Users = " & Session("giBQWebUsers") & vbLf
                        Session("gsMessage") += " If you like to purchase additional licenses, please call " & vbLf
                        Session("gsMessage") += " BRINOMEX Software at 310-555-0101.  " & vbLf
                        ff_UserLog = False
                        Exit Function
                    End If

                    Dim cmdSetting As OleDbCommand = New OleDbCommand
                    Try
                        ' An earlier row from the same client address under this product code is
                        ' deleted first, so logging in again from the same machine does not take a
                        ' second seat.
                        If Session("gs_ClientIPAddress") <> "" Then
                            ' gf_CleanString is applied to the stored address, so the same cleaned
                            ' value is used for the delete and the insert below.
                            Session("gs_ClientIPAddress") = mdlGProc.gf_CleanString(Session("gs_ClientIPAddress"))
                            sSql = "DELETE FROM BQUsers" & _
                                   " WHERE (BQUsers.Misc1=?)" & _
                                   " AND (BQUsers.Misc2=?);"
                            cmdSetting.Connection = CType(Session("cnGlobal"), OleDbConnection)
                            cmdSetting.CommandText = sSql
                            cmdSetting.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                            cmdSetting.Parameters.AddWithValue("@Misc2", Session("gs_ClientIPAddress") & "")
                            cmdSetting.ExecuteNonQuery()
                        End If

                        ' The count is taken before the new row is inserted, so it does not
                        ' include this logon; with 5 paid licenses, 5 existing rows still pass.
                        sSql = "SELECT COUNT(*) FROM BQUsers " & _
                                "WHERE Misc1=?"
                        cmdSetting.CommandText = sSql
                        ' The same command object serves the delete, the count and the insert, so
                        ' parameters are cleared before each new statement.
                        cmdSetting.Parameters.Clear()
                        cmdSetting.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                        If Not IsDBNull(cmdSetting.ExecuteScalar) Then
                            iExceeded = CShort(cmdSetting.ExecuteScalar)
                        End If
                        If iExceeded > Session("gvi_NumOfPaidWebUsers") And Session("InEvalMode") = False Then
                            'exceeded your license level, any more users should be disallowed
                            Session("gsMessage") = " Number of purchased licenses = " & Session("gvi_NumOfPaidWebUsers") & vbLf
                            Session("gsMessage") += " Number of users currently logged = " & CStr(iExceeded) & vbLf
                            Session("gsMessage") += " If you like to purchase additional licenses, please call " & vbLf
                            Session("gsMessage") += " BRINOMEX Software at 310-555-0102.  " & vbLf
                            ff_UserLog = False
                            Exit Function
                        End If

                        ' Ok We can create a record for this Employee for this application
                        sSql = "INSERT INTO BQUsers(UserID, EmployeeID, LoginTime, Misc1, Misc2)" & _
                               " VALUES(?, ?, '"
                        ' The login time is embedded as text, converted to UTC and formatted by
                        ' MakeUSDATE, while the other values go in as parameters. OleDb parameters
                        ' are positional, so the order of the AddWithValue calls must match the
                        ' order of the question marks.
                        sSql += mdlGProc.MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(Now()), True) & "', ?, ?)"

                        cmdSetting.CommandText = sSql
                        cmdSetting.Parameters.Clear()
                        cmdSetting.Parameters.AddWithValue("@UserID", System.Guid.NewGuid.ToString)
                        cmdSetting.Parameters.AddWithValue("@EmployeeID", empID.ToUpper)
                        cmdSetting.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                        cmdSetting.Parameters.AddWithValue("@Misc2", Session("gs_ClientIPAddress") & "")
                        cmdSetting.ExecuteNonQuery()
                        ff_UserLog = True
                    Catch Excep As Exception
                        ff_UserLog = False
                    Finally
                        cmdSetting.Dispose()
                    End Try

                Case "LOGOFF"
                    Dim ldtDate As DateTime
                    Try
                        ' Rows more than two days old are removed first, with the date written as
                        ' a decimal for SQL and as a #...# literal otherwise. A failure here is
                        ' ignored, so the employee's own rows are still deleted below.
                        ldtDate = DateAdd(DateInterval.Day, -2.0, Now)
                        If Session("gs_DataProvider") = "SQL" Then
                            sSql = "DELETE FROM BQUsers" & _
                                            " WHERE LoginTime < " & mdlGProc.gf_GetDecimalDate(ldtDate) & ";"
                        Else
                            sSql = "DELETE FROM BQUsers" & _
                                            " WHERE LoginTime < #" & mdlGProc.MakeUSDATE(ldtDate, False) & "#;"
                        End If
                        mdlGProc.gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), sSql)
                    Catch Excep As Exception
                    End Try

                    Dim cmdSetting As OleDbCommand = New OleDbCommand
                    sSql = "DELETE FROM BQUsers" & _
                            " WHERE (EmployeeID=?) "
                    sSql += "AND (Misc1 = ?)"

                    Try
                        cmdSetting.Connection = CType(Session("cnGlobal"), OleDbConnection)
                        cmdSetting.CommandText = sSql
                        cmdSetting.Parameters.AddWithValue("@EmployeeID", empID.ToUpper)
                        cmdSetting.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                        cmdSetting.ExecuteNonQuery()
                        ff_UserLog = True
                    Catch Excep As Exception
                        ff_UserLog = False
                    Finally
                        cmdSetting.Dispose()
                    End Try

                ' Removes every logon row for the current product code, whichever employee or
                ' address made it.
                Case "RESET"
                    Dim cmdSetting As OleDbCommand = New OleDbCommand
                    sSql = "DELETE FROM BQUsers" & _
                            " WHERE Misc1 = ?"

                    Try
                        cmdSetting.Connection = CType(Session("cnGlobal"), OleDbConnection)
                        cmdSetting.CommandText = sSql
                        cmdSetting.Parameters.AddWithValue("@Misc1", Session("ProdCode") & "")
                        cmdSetting.ExecuteNonQuery()
                        ff_UserLog = True
                    Catch Excep As Exception
                        ff_UserLog = False
                    Finally
                        cmdSetting.Dispose()
                    End Try
            End Select
        Else
            ff_UserLog = False
        End If

    End Function

#End Region
#Region "private sub cmdCancel_Click(),fp_GetWebiSettings()"

    ''' <summary>
    ''' Has no Handles clause, so it runs only if it is wired from the page markup. On Error Resume
    ''' Next lets the session entry still be cleared when the connection is missing or already
    ''' closed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Session("cnGlobal").Close()
        Session("cnGlobal") = Nothing
    End Sub


    Private Sub fp_GetWebiSettings()
        Dim sGN As String = UCase(Session("gs_UserID"))

        mdlGProc.gp_GetLastInvNum(Session, -1)
        Session("MaximumRecords") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "")
        Session("UseProjectCtrl") = True
        Session("UseProjectCtrl") = CBool(mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", "0", False, ""))

        ' Default Activities
        Session("gs_DefaultGENVAC") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ACTIVITY_COMP", "GEN:COMP", False, "")

    End Sub
#End Region
#Region "Private Sub fp_GetStandardReportsSecurity()"
    ''' <summary>
    ''' Reads the report-viewer security string and sets report-group flags in session from its
    ''' one-character fields. Every slot starts at 1, and only a field of 0 turns the matching
    ''' session flag to False; a 1 leaves whatever the session already holds.
    ''' </summary>
    Private Sub fp_GetStandardReportsSecurity(ByVal UID As String)
        'BQWebSuite 5.0 had a serious security flaw
        'Users that did not have access to a report were able to execute 
        'commands on the URL and bypass security to get reports not 
        'accessible through the menu structure.
        'Examples of restricted reports are the G/L reports available to supervisor
        'only or the employee rates included in the management information
        'WebI and Smiley version where not affected (security was effective there)
        'as the security setting applies to the menu structure in those versions only
        'but not access to forms. Users could bypass this simply by iterating the
        'reportnormbr code on the URL
        Dim sStdRptSec As String
        Dim iSecBtn As Short
        Dim bySecurity(12) As Byte
        For iSecBtn = 0 To 12
            bySecurity(iSecBtn) = "1"
        Next
        sStdRptSec = mdlGProc.gf_GetSecuritySettings(ToolbarButtons.REPORTSVIEWER, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        'If there are more records then it is causing the VB Error in this function .
        sStdRptSec = sStdRptSec.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

        ' With a leading pipe, Mid$ drops both the first and the last character, e.g. "|1|0|1|"
        ' becomes "1|0|1".
        If Left(sStdRptSec, 1) = "|" Then
            sStdRptSec = Mid$(sStdRptSec, 2, sStdRptSec.Length - 2)
        End If

        ' The loop reads every second character, which assumes one-character fields separated by
        ' single pipes. "1|0|1" reads positions 0, 2 and 4 into slots 0, 1 and 2, so slot 1
        ' becomes 0 and giAgingReports becomes False. An even index divided by 2 converts exactly.
        ' A character CByte cannot read leaves the 1 set by the first Try, and positions past slot
        ' 12 throw and are ignored.
        For iSecBtn = 0 To Len(Trim(sStdRptSec)) - 1 Step 2
            Try
                bySecurity(iSecBtn / 2) = "1"
            Catch
            End Try

            Try
                bySecurity(iSecBtn / 2) = CByte(sStdRptSec.Substring(iSecBtn, 1))
            Catch
            End Try
        Next

        ' Slots 0 to 11 each drive one session flag.
        If bySecurity(0) = 0 Then
            Session("giAllowRead") = False
        End If
        If bySecurity(1) = 0 Then
            Session("giAgingReports") = False
        End If
        If bySecurity(2) = 0 Then
            Session("giActivityReports") = False
        End If
        If bySecurity(3) = 0 Then
            Session("giExpenseReports") = False
        End If
        If bySecurity(4) = 0 Then
            Session("giBillingReports") = False
        End If
        If bySecurity(5) = 0 Then
            Session("giClientReports") = False
        End If
        If bySecurity(6) = 0 Then
            Session("giCompanyReports") = False
        End If
        If bySecurity(7) = 0 Then
            Session("giEmployeeReports") = False
        End If
        If bySecurity(8) = 0 Then
            Session("giProjectReports") = False
        End If
        If bySecurity(9) = 0 Then
            Session("giPaymentReports") = False
        End If
        If bySecurity(10) = 0 Then
            Session("giAnalysisReports") = False
        End If
        If bySecurity(11) = 0 Then
            Session("giRecentReports") = False
        End If
    End Sub

#End Region
#Region "Private Function ff_LicKeyCheck70(ByRef pCN As OleDbConnection) As Boolean"
    ''' <summary>
    ''' Reads four more security strings, picked by numeric group, and turns the timer, time card,
    ''' IR read and expense-log permissions to False when the matching field is 0. There is no Try,
    ''' so each string must have enough fields for the indexes read; the first one needs at least
    ''' three, for index 2.
    ''' </summary>
    Private Function fp_getOtherUserSecurity(ByVal UID As String) As Boolean

        'Variable Declaration
        Dim sSecDORVEDORSettings As String
        Dim lsSecurity() As String

        sSecDORVEDORSettings = mdlGProc.gf_GetSecuritySettings(23, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        'If there are more records then it is causing the VB Error in this function .
        sSecDORVEDORSettings = sSecDORVEDORSettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        lsSecurity = sSecDORVEDORSettings.Split("|")
        ' The string field is compared with the number 0, which Option Strict Off allows by
        ' converting the field to a number before comparing.
        If lsSecurity(0) = 0 Then
            Session("giTimerAllowRun") = False
        End If
        If lsSecurity(2) = 0 Then
            Session("giAllowMutipleTimer") = False
        End If
        lsSecurity = Nothing
        sSecDORVEDORSettings = mdlGProc.gf_GetSecuritySettings(8, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        'If there are more records then it is causing the VB Error in this function .
        sSecDORVEDORSettings = sSecDORVEDORSettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        lsSecurity = sSecDORVEDORSettings.Split("|")
        If lsSecurity(0) = 0 Then
            Session("giAllowToUseTC") = False
        End If

        lsSecurity = Nothing
        sSecDORVEDORSettings = mdlGProc.gf_GetSecuritySettings(13, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        'If there are more records then it is causing the VB Error in this function .
        sSecDORVEDORSettings = sSecDORVEDORSettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        lsSecurity = sSecDORVEDORSettings.Split("|")
        If lsSecurity(0) = 0 Then
            Session("AllowRead_IR") = False
        End If
        lsSecurity = Nothing

        sSecDORVEDORSettings = mdlGProc.gf_GetSecuritySettings(10, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        'If there are more records then it is causing the VB Error in this function .
        sSecDORVEDORSettings = sSecDORVEDORSettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        lsSecurity = sSecDORVEDORSettings.Split("|")
        If lsSecurity(0) = 0 Then
            Session("giAllowToUseEL") = False
        End If

    End Function

    ''' <summary>
    ''' Reads security group 20 and turns SYS_AllowRead and SYS_AllowUpdate off when their fields
    ''' are "0". These are string comparisons, so only an exact "0" counts. The gb_SecurityOn test
    ''' repeats the one cmdOK_Click makes before calling, so both must hold.
    ''' </summary>
    Private Function fp_GetSystemSettingUserSecurity(ByVal UID As String) As Boolean
        'Variable Declaration
        Dim sSecDORVEDORSettings As String
        Dim lsSecurity() As String


        sSecDORVEDORSettings = mdlGProc.gf_GetSecuritySettings(20, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        'If there are more records then it is causing the VB Error in this function .
        sSecDORVEDORSettings = sSecDORVEDORSettings.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
        lsSecurity = sSecDORVEDORSettings.Split("|")
        If Session("gb_SecurityOn") = True Then
            If lsSecurity(0) = "0" Then
                Session("SYS_AllowRead") = False
            End If
            If lsSecurity(1) = "0" Then
                Session("SYS_AllowUpdate") = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs the licensing check for the company name, then copies the paid user count and product
    ''' identity from TimeLockRegLic into session. fb_IsWebUser and ff_UserLog read ProdCode and the
    ''' paid count from there. Always returns True, so the result of gf_CheckLicensing only matters
    ''' in evaluation mode.
    ''' </summary>
    Private Function ff_LicKeyCheck70(ByRef pCN As OleDbConnection) As Boolean
        'Variable Declaration
        Dim iRet As Integer

        iRet = TimeLockRegLic.gf_CheckLicensing(pCN, Session("gs_CoName").ToString.Trim, "WS08", "BillQuick Web Suite 2008", "2008V900", "")

        If Session("InEvalMode") = True Then
            ' In evaluation mode a paid count of 0 becomes 5, and a nonzero check result marks the
            ' product as the enterprise edition before the values are copied to session.
            If TimeLockRegLic.gvi_NumOfPaidUsers = 0 Then TimeLockRegLic.gvi_NumOfPaidUsers = 5
            If iRet Then
                TimeLockRegLic.gs_ProdFlavor = "ENT"
                TimeLockRegLic.gs_ProdCode = "WS08E"
                TimeLockRegLic.gs_ProdName = "BillQuick Web Suite Enterprise"
            End If
        End If

        Session("gvi_NumOfPaidWebUsers") = TimeLockRegLic.gvi_NumOfPaidUsers
        Session("gs_ProdFlavor") = TimeLockRegLic.gs_ProdFlavor
        Session("ProdCode") = TimeLockRegLic.gs_ProdCode
        Session("gs_ProdName") = TimeLockRegLic.gs_ProdName

        Return True


    End Function

#End Region
#Region "Get Custom Activities for GEN, TIME and Expense"

    ''' <summary>
    ''' Sets the four default activity codes and the number of decimal places from BQSTable. Each
    ''' starts from its default and is replaced only by a non-blank ParamValue, and each query has
    ''' its own Try. A MISC_DECIMAL_PLACES value that does not convert to Integer throws inside its
    ''' Try, so No_Decimals stays at 2.
    ''' </summary>
    Public Sub fp_GetCustomActivities()
        Dim cmdCustomLabel As New OleDbCommand
        Dim sCustLabel As String

        cmdCustomLabel.Connection = CType(Session("cnGlobal"), OleDbConnection)

        'Generic Comp Act
        System.Web.HttpContext.Current.Session("gs_DefaultGENCOMP") = "GEN:COMP"
        Try
            cmdCustomLabel.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName = 'ACTIVITY_COMP' ;"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENCOMP") = sCustLabel
            End If
        Catch
        End Try

        'Generic Holiday Act
        System.Web.HttpContext.Current.Session("gs_DefaultGENHOL") = "GEN:HOL"
        Try
            cmdCustomLabel.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_HOL';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENHOL") = sCustLabel
            End If
        Catch
        End Try
        System.Web.HttpContext.Current.Session("gs_DefaultGENSICK") = "GEN:SICK"
        Try
            cmdCustomLabel.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_SICK';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENSICK") = sCustLabel
            End If
        Catch
        End Try
        'Generic Vacation Act
        System.Web.HttpContext.Current.Session("gs_DefaultGENVAC") = "GEN:VAC"
        Try
            cmdCustomLabel.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_VAC';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENVAC") = sCustLabel
            End If
        Catch
        End Try
        'Get Decimal Places Decimal Places of Miscs Specified by Users
        Session("No_Decimals") = 2
        Try
            cmdCustomLabel.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='MISC_DECIMAL_PLACES';"
            sCustLabel = cmdCustomLabel.ExecuteScalar & ""
            If sCustLabel.Trim <> "" Then
                Session("No_Decimals") = CType(sCustLabel, Integer)
            End If
        Catch
        End Try
        cmdCustomLabel.Dispose()
    End Sub
#End Region
#Region "User Level Licensing"

    ''' <summary>
    ''' Stores Default.aspx as the page to come back to before sending the user to the license page;
    ''' Redirect with True ends the current response.
    ''' </summary>
    Protected Sub lnkLicense_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkLicense.Click

        Session("ReturnURL") = "Default.aspx"
        Response.Redirect("frmlicense.aspx", True)

    End Sub

#End Region

End Class
