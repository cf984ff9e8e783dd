Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Security.AccessControl
Imports System.Reflection
Imports System.Diagnostics.FileVersionInfo

Partial Public Class frmStartupOptions
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' On the first request only, reads the query string into session, settles the settings file
    ''' path, keeps the DataMode entry current, shows the version and preselects a company-file
    ''' option; postbacks skip all of this and rely on what was stored in session then.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Put user code to initialize the page here
        Dim ls_Version As String
        If IsPostBack = False Then
            ' The executing assembly's FileVersion is used first; the AppVer setting is read
            ' further down only when this comes back empty or as 0.0.0.0.
            ls_Version = GetVersionInfo(Assembly.GetExecutingAssembly().Location).FileVersion
            cmdCancel.OnClientClick = "window.close();"
            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../WebiHelp/billquick_web_suite_admin_options.htm',false)")

            ' All session setup here depends on some query string being present; without one,
            ' gs_SettingPath stays unset until fp_OpenSampleDatafile falls back to this page's own
            ' Setting folder.
            If Request.QueryString.Count > 0 Then
                Dim ls_ReturnURL As String
                Dim ls_ReturnPath As String
                Dim ls_key As String
                ' Appending an empty string turns a missing key (Nothing) into "", so the
                ' comparisons and Replace calls below never see Nothing.
                ls_ReturnURL = Request.QueryString.Item("ReturnURL") & ""
                ls_ReturnPath = Request.QueryString.Item("ReturnPath") & ""
                ' The return path must be the site's own folder or one inside it; any other path is taken as missing.
                If ls_ReturnPath <> "" AndAlso Not (Path.GetFullPath(ls_ReturnPath.Replace("\", "/")).Replace("\", "/").TrimEnd("/"c) & "/").StartsWith(Request.PhysicalApplicationPath.Replace("\", "/").TrimEnd("/"c) & "/", StringComparison.Ordinal) Then ls_ReturnPath = ""
                Session("strRequestReturnURL") = ls_ReturnURL
                ' Stored with backslashes so the concatenation below forms a Windows path, e.g.
                ' "C:/site/app" becomes "C:\site\app" and the key becomes
                ' "C:\site\app\Setting\BQWEBIS2008.ini".
                Session("strRequestReturnPath") = ls_ReturnPath.Replace("/", "\")

                ' Set once per session: a later request with a different ReturnPath keeps the
                ' first settings path.
                If Session("gs_SettingPath") Is Nothing Then
                    ls_key = Session("strRequestReturnPath") & "\Setting\" & "BQWEBIS2008.ini"
                    ' An empty return path (absent, or rejected by the folder check above) points
                    ' to the Setting folder beside this page instead.
                    If ls_ReturnPath = "" Then ls_key = Server.MapPath(".") & "\Setting\BQWEBIS2008.ini"
                    Session("gs_SettingPath") = ls_key
                End If
                Dim ls_BQAppmode As String
                Dim ls_BDataMode As String
                Dim ldt_Date As DateTime
                Dim ls_newValue As String

                ls_BQAppmode = ff_GetSettings("APPSETTINGS", "BQAPPMODE", Session("gs_SettingPath"))
                ls_BDataMode = ff_GetSettings("APPSETTINGS", "DataMode", Session("gs_SettingPath"))
                ' First-run branch: BQAPPMODE is empty or contains NEW in any case. An empty
                ' DataMode gets a date 30 days ahead, an existing one gets yesterday; both are
                ' written encrypted and BQAPPMODE becomes "Exists" so this branch is not taken
                ' again.
                If ls_BQAppmode = "" Or ls_BQAppmode.ToUpper.Contains("NEW") Then
                    ldt_Date = Now()
                    If ls_BDataMode = "" Then
                        ldt_Date = ldt_Date.AddDays(30)
                    Else
                        ldt_Date = ldt_Date.AddDays(-1)
                    End If
                    ' ToShortDateString uses the server's current culture, so the decrypted text
                    ' read back below must convert to a date in that same format.
                    ls_newValue = DoEncrypt(ldt_Date.ToShortDateString)
                    ff_WriteSettings("APPSETTINGS", "DataMode", ls_newValue, Session("gs_SettingPath"))
                    ff_WriteSettings("APPSETTINGS", "BQAPPMODE", "Exists", Session("gs_SettingPath"))
                Else
                    Try
                        ldt_Date = DoDecrypt(ls_BDataMode)
                        ' DateDiff is positive when the stored date lies ahead of today. A date 40
                        ' days ahead gives 40 > 31 and is rewritten as yesterday; the 30-day value
                        ' from first run gives 30 and is kept.
                        If DateDiff(DateInterval.Day, Now(), ldt_Date) > 31 Then
                            ldt_Date = Now()
                            ldt_Date = ldt_Date.AddDays(-1)
                            ls_newValue = DoEncrypt(ldt_Date.ToShortDateString)
                            ff_WriteSettings("APPSETTINGS", "DataMode", ls_newValue, Session("gs_SettingPath"))
                            ff_WriteSettings("APPSETTINGS", "BQAPPMODE", "Exists", Session("gs_SettingPath"))
                        End If
                    Catch ex As Exception
                        ' If decrypting or converting DataMode throws, it is replaced with
                        ' yesterday's date exactly as in the out-of-range case.
                        ldt_Date = Now()
                        ldt_Date = ldt_Date.AddDays(-1)
                        ls_newValue = DoEncrypt(ldt_Date.ToShortDateString)
                        ff_WriteSettings("APPSETTINGS", "DataMode", ls_newValue, Session("gs_SettingPath"))
                        ff_WriteSettings("APPSETTINGS", "BQAPPMODE", "Exists", Session("gs_SettingPath"))
                    End Try
                End If

                If ls_Version Is Nothing Or ls_Version = "" Or ls_Version = "0.0.0.0" Then
                    ls_Version = ff_GetSettings("APPSETTINGS", "AppVer", Session("gs_SettingPath"))
                End If
                ls_Version = "Version: " + ls_Version
                lblVersion.Text = ls_Version
                ' The session copy keeps the "Version: " prefix, the same text as the label.
                Session("ls_Version") = ls_Version

                Dim ls_AlteredStatus As String
                ' OpenAs is upper-cased before matching, so "sample" and "SAMPLE" behave alike.
                ' SAMPLE disables MSDE and SQL just as radCompanyFileOptions_SelectedIndexChanged
                ' does for index 2, and any unknown value falls back to New.
                If Not Request.QueryString.Item("OpenAs") Is Nothing Then
                    ls_AlteredStatus = Request.QueryString.Item("OpenAs").ToString
                    Session("OpenAs") = ls_AlteredStatus.ToString.ToUpper
                    Select Case Session("OpenAs").ToString.ToUpper
                        Case "NEW"
                            radCompanyFileOptions.Items(1).Selected = True
                        Case "OPEN"
                            radCompanyFileOptions.Items(0).Selected = True
                        Case "SAMPLE"
                            radCompanyFileOptions.Items(2).Selected = True
                            radMSDE.Enabled = False
                            radSQL.Enabled = False
                        Case Else
                            radCompanyFileOptions.Items(1).Selected = True
                    End Select
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Routes the chosen option; JET is the provider whenever none of the three radio buttons is
    ''' checked.
    ''' </summary>
    Protected Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim ls_DataSource = "JET"
        If radStandard.Checked = True Then
            ls_DataSource = "JET"
        ElseIf radMSDE.Checked = True Then
            ls_DataSource = "MSDE"
        ElseIf radSQL.Checked = True Then
            ls_DataSource = "SQL"
        End If
        ' SelectedValue is a string, so each Case compares it numerically with 0, 1 or 2; a value
        ' matching none of them leaves the page as it is.
        Dim lstOption As String = radCompanyFileOptions.SelectedValue

        Select Case lstOption
            Case 0
                ' Passing True ends the response, so nothing after the redirect runs.
                Response.Redirect("frmNewdatabase.aspx?Mode=Open&DataProviderType=" & ls_DataSource, True)
            Case 1
                Response.Redirect("frmNewdatabase.aspx?Mode=New&DataProviderType=" & ls_DataSource, True)
            Case 2
                ' The provider choice is not passed on here; the sample is always opened through
                ' JET.
                fp_OpenSampleDatafile()
        End Select
    End Sub

    ''' <summary>
    ''' Open BillQuick Sample 2008 datafile
    ''' </summary>
    Private Sub fp_OpenSampleDatafile()

        Dim ls_filename As String = "Sample_Datafile2008.mdb"
        ' Builds the path on the drive of the site folder: a site at "D:\web\app" gives
        ' IndexOf(":") = 1, so the prefix is "D:". A path with no colon gives an empty prefix and
        ' a path starting with "\".
        ls_filename = Server.MapPath(".").Substring(0, Server.MapPath(".").IndexOf(":") + 1) + "\BillQuickData\2008\" & ls_filename

        Dim newFile As New FileInfo(ls_filename)
        ' The folder setup, access rules and copy run only when the sample file is not already at
        ' that location.
        If Not newFile.Exists Then

            If Not Directory.Exists(newFile.DirectoryName) Then
                Try
                    Directory.CreateDirectory(newFile.DirectoryName)
                    Dim mainDirectory As String = newFile.DirectoryName
                    Try
                        Dim dir1 As DirectoryInfo = New DirectoryInfo(mainDirectory)
                        Dim dirAcl As DirectorySecurity = dir1.GetAccessControl
                        Try
                            ' Each account gets two rules: one on the folder itself and one
                            ' InheritOnly rule passed down to its files and subfolders. Any
                            ' failure, such as the account not existing, is ignored so the copy
                            ' still goes ahead.
                            dirAcl.AddAccessRule(New FileSystemAccessRule(System.Environment.MachineName.ToString & "\ASPNET", FileSystemRights.FullControl, AccessControlType.Allow))
                            dirAcl.AddAccessRule(New FileSystemAccessRule(System.Environment.MachineName.ToString & "\ASPNET", FileSystemRights.FullControl, InheritanceFlags.ObjectInherit Or InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow))
                            dir1.SetAccessControl(dirAcl)
                        Catch ex As Exception

                        End Try

                        Try
                            ' The same dirAcl object is reused, so this SetAccessControl writes
                            ' any ASPNET rules added above together with the NETWORK SERVICE
                            ' rules.
                            dirAcl.AddAccessRule(New FileSystemAccessRule("NETWORK SERVICE", FileSystemRights.FullControl, AccessControlType.Allow))
                            dirAcl.AddAccessRule(New FileSystemAccessRule("NETWORK SERVICE", FileSystemRights.FullControl, InheritanceFlags.ObjectInherit Or InheritanceFlags.ContainerInherit, PropagationFlags.InheritOnly, AccessControlType.Allow))
                            dir1.SetAccessControl(dirAcl)
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try


                Catch ex As Exception

                End Try
            End If
            ' FileInfo caches Exists from its first read, so this repeats the earlier result and
            ' the copy is attempted whenever the file was missing.
            If Not newFile.Exists Then
                Dim ls_sourceFile As String
                Dim ls_DestFile As String

                ls_sourceFile = Server.MapPath(".") & "\Setting\Sample_Datafile2008.mdb"
                ' The installed copy is expected in the Setting folder beside this page; if it is
                ' absent, only a message is set and the open attempt below still runs.
                If System.IO.File.Exists(ls_sourceFile) Then
                    ls_DestFile = newFile.DirectoryName
                    If Not Directory.Exists(ls_DestFile) Then
                        Try
                            Directory.CreateDirectory(ls_DestFile)
                        Catch ex As Exception

                        End Try

                    End If

                    Try
                        ' File.Copy does not overwrite, so an existing destination throws; the
                        ' error text is shown and the method stops.
                        System.IO.File.Copy(ls_sourceFile, ls_DestFile + "\Sample_Datafile2008.mdb")
                        ls_filename = ls_DestFile + "\Sample_Datafile2008.mdb"
                    Catch ex As Exception
                        txtMessage.Text = "Sample Data file could not be copied: " & ex.Message
                        Exit Sub
                    End Try
                Else
                    txtMessage.Text = "Installed Sample Data file could not be located."
                End If
            End If
        End If

        ' Each grant has its own Try so that a failure for one account neither blocks the other
        ' nor prevents the open attempt.
        Try
            Dim fSecurity As FileSecurity = File.GetAccessControl(ls_filename)
            Dim myFileRule As New FileSystemAccessRule("NETWORK SERVICE", FileSystemRights.FullControl, _
                                                       AccessControlType.Allow)
            fSecurity.AddAccessRule(myFileRule)
            File.SetAccessControl(ls_filename, fSecurity)
        Catch ex As Exception

        End Try
        Try
            Dim fSecurity As FileSecurity = File.GetAccessControl(ls_filename)
            Dim serverName As String = System.Environment.MachineName.ToString
            Dim myFileRule As New FileSystemAccessRule(serverName & "\ASPNET", FileSystemRights.FullControl, AccessControlType.Allow)
            fSecurity.AddAccessRule(myFileRule)
            File.SetAccessControl(ls_filename, fSecurity)
        Catch ex As Exception

        End Try

        ' Covers the case where Page_Load had no query string and never set the settings path.
        If Session("gs_SettingPath") Is Nothing Then
            Session("gs_SettingPath") = Server.MapPath(".") & "\Setting\BQWEBIS2008.ini"
        End If

        ' Check to see if the file is password protected
        Dim ls_defPassword As String = "admin"
        Dim ls_ConnectionString As String = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & ls_filename & ";Jet OLEDB:Database Password=" & ls_defPassword
        Dim objConnection As New OleDbConnection(ls_ConnectionString)
        Try
            ' Open the connection
            objConnection.Open()
            ' fp_checkValidDB returns "" for an acceptable file; any other text is written as an
            ' HTML error page and the response ends.
            Dim ls_Msg As String = fp_checkValidDB(objConnection)
            If ls_Msg <> "" Then
                objConnection.Close()
                HttpContext.Current.Response.Write(gf_BuildHTMLErrMsg(ls_Msg, "", ""))
                HttpContext.Current.Response.End()
                Exit Sub
            End If
        Catch excp As OleDbException
            ' if the error is for password then we try again
            If excp.Message.ToLower().Contains("not a valid password") Then ' If the database is protected by password.
                ' The password file sits beside the database with the last three characters
                ' swapped, e.g. "Sample_Datafile2008.mdb" becomes "Sample_Datafile2008.PWD". Its
                ' first line holds the encrypted password, and an empty line falls back to the
                ' default.
                Dim lsPWDFile As String = ls_filename.Substring(0, ls_filename.Length - 3) & "PWD"
                Dim objws As StreamReader
                If (File.Exists(lsPWDFile)) Then
                    objws = New StreamReader(lsPWDFile)
                    ls_defPassword = objws.ReadLine()
                    objws.Close()
                End If
                If ls_defPassword <> "" Then
                    ls_defPassword = DoDecrypt(ls_defPassword)
                Else
                    ls_defPassword = "admin"
                End If
                'Retry with password
                ls_ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & ls_filename & ";Jet OLEDB:Database Password=" & ls_defPassword
                objConnection.ConnectionString = ls_ConnectionString
                Try
                    objConnection.Open()
                Catch excp1 As OleDbException
                    ' If the retry is still refused, the user is sent to the password prompt. Any
                    ' other retry error, or a first OleDbException not about the password, is
                    ' swallowed, and the State check below reports the failure.
                    If excp1.Message.ToLower().Contains("not a valid password") Then ' If the database is protected by password.
                        ' redirect to the screen to show the password option
                        Response.Redirect("frmNewdatabase.aspx?Mode=OPENSAMPLE&DataProviderType=JET&PWDMODE=ON")
                    End If
                End Try
            End If
        Catch ex As Exception
            ' The message shows the session's gs_ConnectString rather than the connection string
            ' built in this method, plus the exception's stack trace and source.
            Dim lstrError As String
            lstrError = "Web Suite encountered problem when trying to open your database.<BR><BR>" & _
                        "Database Connection String : " & HttpContext.Current.Session("gs_ConnectString") & "<BR>" & _
                          "Error Message:-  " & ex.Message & "<BR>" & _
                          "Error Stack Trace :-  " & ex.StackTrace & "<BR>" & _
                          "Error Source :-  " & ex.Source & "<BR><BR><BR>"
            Dim lsHelpMsg As String = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
            HttpContext.Current.Response.Write(gf_BuildHTMLErrMsg(lstrError, lsHelpMsg, ""))
            HttpContext.Current.Response.End()
            Exit Sub
        End Try

        ' Only an open connection counts as success; the password that worked, product code, mode,
        ' provider and file path are saved so later pages use the sample. A connection opened by
        ' the retry is not passed through fp_checkValidDB.
        If objConnection.State = System.Data.ConnectionState.Open Then
            objConnection.Close()
            objConnection = Nothing
            Dim ls_value As String = DoEncrypt(ls_defPassword)
            ff_WriteSettings("APPSETTINGS", "Password", ls_value, Session("gs_SettingPath"))
            ff_WriteSettings("APPSETTINGS", "ProdCode", DoEncrypt("WS08E"), Session("gs_SettingPath"))
            ff_WriteSettings("APPSETTINGS", "BQAPPMODE", "Exists", Session("gs_SettingPath"))
            ff_WriteSettings("APPSETTINGS", "DataProvider", "JET", Session("gs_SettingPath"))
            ff_WriteSettings("APPSETTINGS", "DBName", ls_filename, Session("gs_SettingPath"))
            txtMessage.Text = "Sample Opened sucessfully."
        Else
            txtMessage.Text = "Failed to Open Sample data file. Please try again!"

            Exit Sub
        End If

        Dim url As String
        url = Session("strRequestReturnURL") & ""
        ' Returns to default.aspx in the same folder as ReturnURL, e.g. "/app/page.aspx" leads to
        ' "/app/default.aspx". A URL with no slash causes no redirect, and the page shows the
        ' success message instead.
        If url.LastIndexOf("/") >= 0 Then
            url = url.Substring(0, url.LastIndexOf("/"))
            Response.Redirect(url + "/default.aspx", True)
        End If
    End Sub

    Protected Sub radCompanyFileOptions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radCompanyFileOptions.SelectedIndexChanged
        ' Keeps the provider buttons consistent with Page_Load's SAMPLE case: index 2 (sample)
        ' allows only the standard provider, and the other options re-enable all three.
        If radCompanyFileOptions.SelectedIndex = 2 Then
            radStandard.Enabled = True
            radMSDE.Enabled = False
            radSQL.Enabled = False
        Else
            radStandard.Enabled = True
            radMSDE.Enabled = True
            radSQL.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks for a valid DB.  Returns error message, nothing if clean
    ''' </summary>
    Private Function fp_checkValidDB(ByRef pCon As OleDbConnection) As String
        ' Accepts only a VersionNum of exactly "9.00" and runs the query twice. A DBNull value
        ' passes, while no rows yields Nothing, which differs from "9.00" and gets the update
        ' message. Any exception, such as a missing Miscellaneous table, returns its own message,
        ' which the caller shows as an error.
        Dim lsMsg As String = ""
        Dim lsDBver As String = String.Empty
        Dim li_recs As Integer = 0


        Dim odc As OleDbCommand

        Try
            odc = New OleDbCommand("SELECT Miscellaneous.VersionNum FROM Miscellaneous;", pCon)
            If Not IsDBNull(odc.ExecuteScalar) Then
                lsDBver = odc.ExecuteScalar
                If lsDBver <> "9.00" Then
                    odc = Nothing
                    lsMsg = "Web Suite has detected that your data file needs "
                    lsMsg &= "to be updated to the current version. Web Suite "
                    lsMsg &= "cannot open this file.<BR>"
                    lsMsg &= "You need to update your data file using BillQuick 2008. <BR>"
                    Return lsMsg
                End If
            End If

            Return ""

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
