#Region "Imports"
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Web.HttpContext
Imports System.Security
Imports System.Security.AccessControl
#End Region

''' <summary>
''' Web form that creates or opens the application's database, either a Jet .mdb file or a SQL
''' Server catalog reached through OLE DB. Page_Load stores the mode (NEW, OPEN, OPENSAMPLE) and
''' provider type in Session("DBMode") and Session("DBProviderType") on the first request, and every
''' later handler reads those session values rather than the query string. cmdOK_Click validates the
''' input, creates or opens the database, writes the connection settings, seeds new databases from
''' the Activity.cdb template, loads session state and redirects.
''' </summary>
Public Class frmNewdatabase
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web Form Designer Generated Code "
    Protected WithEvents lblVersion As System.Web.UI.WebControls.Label
    Protected WithEvents pnlHdrTop As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrLogo As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrBottom As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlHdrMain As System.Web.UI.WebControls.Panel
    Protected WithEvents Hyperlink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblCaption As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents lblDBName As System.Web.UI.WebControls.Label
    Protected WithEvents txtDatabaseName As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdOK As System.Web.UI.WebControls.Button
    Protected WithEvents lnkHelp As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblCompanyName As System.Web.UI.WebControls.Label
    Protected WithEvents txtCompanyName As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblServerName As System.Web.UI.WebControls.Label
    Protected WithEvents txtSQLServerName As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSQLUserID As System.Web.UI.WebControls.Label
    Protected WithEvents txtSQLUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSQLPassword As System.Web.UI.WebControls.Label
    Protected WithEvents txtSQLPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkUseWinAuth As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSQLDB As System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlSQLServer As System.Web.UI.WebControls.Panel
    Protected WithEvents lblTips As System.Web.UI.WebControls.Label
    Protected WithEvents txtMessage As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBrowse As System.Web.UI.WebControls.Image
    Protected WithEvents cmdCancel As System.Web.UI.WebControls.Button
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPassword As System.Web.UI.WebControls.Label
    Protected WithEvents pnlLogin As System.Web.UI.WebControls.Panel
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm


#End Region


    ''' <summary>
    ''' Starts True and is reassigned only by gf_LicKeyCheck60, according to the time-lock branch it
    ''' takes. A new page instance is built for every request, so the value does not outlive the
    ''' request.
    ''' </summary>
    Dim gb_InEvalMode As Boolean = True

    ''' <summary>
    ''' Typed view of Context.Profile. CType raises InvalidCastException if the configured profile
    ''' is not a DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

#Region "Private procedures "
    ''' <summary>
    ''' Drives the whole create/open flow. chkSQLDB.Checked picks the SQL or Jet branch, and
    ''' Session("DBMode") picks create or open. Each failure either sets txtMessage and leaves,
    ''' redirects, or writes a full HTML error page and ends the response. Only a success reaches
    ''' the closing block that writes settings, seeds a new database, loads session settings and
    ''' redirects to default.aspx.
    ''' </summary>
    Protected Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Keeps its default of 0 unless a create call returns an error code, so the closing block
        ' depends on the failing paths having already exited.
        Dim lng_Err As Long
        Dim lstr_DBName As String = ""
        Dim lstr_DBServerName As String = ""
        Dim lstr_DBCatalog As String = ""
        Dim lstr_DBUserID As String = ""
        Dim lstr_DBPassword As String = ""
        ' The Jet database password used when nothing better is known. It is replaced by
        ' txtPassword when that box has text, or by the decrypted contents of the .PWD side file
        ' during the password retry.
        Dim lstr_DBAdminPassword As String = "admin"
        ' Handed to the create functions as their error-message argument; its contents appear in
        ' txtMessage together with the numeric code when creation returns nonzero.
        Dim lstr_errMsg As String = Space(255)
        Dim lstr_ConnString As String

        ' In the SQL branch the same text box also serves as the catalog name, and the Jet branch
        ' reads it again further down.
        lstr_DBName = Me.txtDatabaseName.Text()
        ' Page_Load sets chkSQLDB.Checked from Session("DBProviderType") on every request: False
        ' for JET, True for SQL or MSDE. So by the time this click handler runs, the branch
        ' follows the provider type chosen when the page was opened.
        If chkSQLDB.Checked = True Then
            lstr_DBServerName = Me.txtSQLServerName.Text
            lstr_DBCatalog = Me.txtDatabaseName.Text
            lstr_DBUserID = Me.txtSQLUserID.Text
            lstr_DBPassword = Me.txtSQLPassword.Text

            If Session("DBMode") = "NEW" Then
                ' The company name is checked before any credentials, so a NEW request with a
                ' blank company name stops here whatever else is filled in.
                If txtCompanyName.Text.Trim() = "" Then
                    txtMessage.Text = "Company Name is required to create the data file. Please enter your company name."
                    Exit Sub
                End If

                'create sql database
                If chkUseWinAuth.Checked = False Then
                    ' SQL authentication needs all four values. The Windows-authentication path
                    ' below needs only the server and catalog.
                    If lstr_DBServerName = "" Or lstr_DBCatalog = "" Or lstr_DBUserID = "" Or lstr_DBPassword = "" Then
                        txtMessage.Text = "You need to provide SQL Server name, database name, User ID and Password."
                        Exit Sub
                    End If
                    ' Creation with a SQL login: the final argument is "0", and the Windows path
                    ' passes "1" with blank credentials instead. A return of 0 leaves lng_Err at
                    ' 0, so control falls through to the shared closing block. A nonzero return
                    ' shows both the message buffer and the code, then exits.
                    lng_Err = gf_CreateSQLDatabase("BQ90", lstr_DBServerName, lstr_DBUserID, lstr_DBPassword, lstr_DBCatalog, lstr_errMsg, "", "0")
                    If lng_Err = 0 Then
                        txtMessage.Text = "Database created sucessfully."
                    Else
                        txtMessage.Text = "An error occured while creating data base ( " & lstr_errMsg & " - " & lng_Err.ToString & " )"
                        Exit Sub
                    End If
                Else 'use windows authentication
                    If lstr_DBServerName = "" Or lstr_DBCatalog = "" Then
                        txtMessage.Text = "You need to provide SQL Server Name and database name."
                        Exit Sub
                    Else
                        ' Same creation call for Windows authentication: empty user ID and
                        ' password, final argument "1".
                        lng_Err = gf_CreateSQLDatabase("BQ90", lstr_DBServerName, "", "", lstr_DBCatalog, lstr_errMsg, "", "1")
                        If lng_Err = 0 Then
                            txtMessage.Text = "Database created sucessfully."
                        Else
                            txtMessage.Text = "An error occured while creating data base ( " & lstr_errMsg & " - " & lng_Err.ToString & " )"
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' Non-NEW modes (OPEN and OPENSAMPLE) open an existing catalog and check its
                ' version rather than creating anything.
                If chkUseWinAuth.Checked = False Then
                    If lstr_DBServerName = "" Or lstr_DBCatalog = "" Or lstr_DBUserID = "" Or lstr_DBPassword = "" Then
                        txtMessage.Text = "You need to provide SQL Server name, database name, User ID and Password."
                        Exit Sub
                    End If
                    ' Example: server SRV1, catalog Acme, user u, password p give
                    ' "Provider=SQLOLEDB;Data Source=SRV1;Initial Catalog=Acme;User
                    ' ID=u;Password=p".
                    lstr_ConnString = "Provider=SQLOLEDB;Data Source=" & lstr_DBServerName & ";Initial Catalog=" & _
                        lstr_DBCatalog & ";User ID=" & lstr_DBUserID & ";Password=" & lstr_DBPassword
                Else 'use windows authentication
                    If lstr_DBServerName = "" Or lstr_DBCatalog = "" Then
                        txtMessage.Text = "You need to provide SQL Server name, database name."
                        Exit Sub
                    End If
                    ' With SSPI the connection uses the Windows identity of the worker process,
                    ' which is why no user ID or password is required on this path.
                    lstr_ConnString = "Provider=SQLOLEDB;Data Source=" & lstr_DBServerName & ";Initial Catalog=" & _
                        lstr_DBCatalog & ";Integrated Security = SSPI;"
                End If

                ' This connection exists only to prove the catalog opens and has the expected
                ' version. The session-wide connection is built later by gp_cnGlobal from the
                ' saved settings.
                Dim oCon As New OleDb.OleDbConnection(lstr_ConnString)
                Dim strMsg As String
                Try
                    oCon.Open()
                    ' An empty string from fp_checkValidDB means the version matched or was null.
                    ' Any other text (a version message or an exception message) is shown, and the
                    ' page stays put.
                    strMsg = fp_checkValidDB(oCon)
                    If strMsg <> "" Then
                        txtMessage.Text = strMsg
                        oCon.Close()
                        Exit Sub
                    End If
                Catch ex As OleDbException
                    ' OleDbException derives from Exception, so this more specific handler must
                    ' precede the general one. Provider errors stay on the form as a message and
                    ' error code.
                    txtMessage.Text = ex.Message & "<BR>Error Code: " & ex.ErrorCode
                    Exit Sub
                Catch ex As Exception

                    Dim strMsg1 As String
                    Dim strMsg2 As String

                    ' Any other failure replaces the page with an HTML error built by
                    ' gf_BuildHTMLErrMsg. The connection string shown is the one already stored in
                    ' Session("gs_ConnectString"), not the one just built.
                    strMsg1 = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                    strMsg1 += "Database Connection String : " & _
                                System.Web.HttpContext.Current.Session("gs_ConnectString") & "<BR>"

                    strMsg1 += "Error Message:-  " & ex.Message() & "<BR>"
                    strMsg1 += "Error Stack Trace :-  " & ex.StackTrace & "<BR>"
                    strMsg1 += "Error Source :-  " & ex.Source & "<BR><BR><BR>"

                    strMsg2 = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
                    System.Web.HttpContext.Current.Response.Write(WebSuite.mdlGProc.gf_BuildHTMLErrMsg(strMsg1, strMsg2, ""))
                    ' Response.End stops the request by throwing ThreadAbortException, so the
                    ' following Exit Sub is not normally reached.
                    System.Web.HttpContext.Current.Response.End()

                    Exit Sub
                End Try
                ' The state test guards the settings writes. Each earlier failure has already left
                ' the method, so reaching this point means the catalog opened and passed
                ' validation.
                If oCon.State = ConnectionState.Open Then
                    oCon.Close()
                    oCon = Nothing
                    ' Each write goes to the APPSETTINGS section of the file named by
                    ' Session("gs_SettingPath"). That session value is given its default only
                    ' after both branches, so these writes use whatever path the session already
                    ' holds.
                    ff_WriteSettings("APPSETTINGS", "DataProvider", "SQL", Session("gs_SettingPath"))
                    ff_WriteSettings("APPSETTINGS", "DBName", "", Session("gs_SettingPath"))
                    ff_WriteSettings("APPSETTINGS", "ServerName", lstr_DBServerName, Session("gs_SettingPath"))
                    ff_WriteSettings("APPSETTINGS", "InitialCatalog", lstr_DBCatalog, Session("gs_SettingPath"))
                    ff_WriteSettings("APPSETTINGS", "UID", lstr_DBUserID, Session("gs_SettingPath"))
                    ' DBName is blanked so a SQL configuration carries no Jet file path. The SQL
                    ' password is stored through DoEncrypt, never as typed.
                    ff_WriteSettings("APPSETTINGS", "PWD", DoEncrypt(lstr_DBPassword), Session("gs_SettingPath"))
                    ' CInt of a Boolean in Visual Basic gives -1 for True and 0 for False, so
                    ' UseWinAuth is stored as -1 or 0.
                    ff_WriteSettings("APPSETTINGS", "UseWinAuth", CInt(chkUseWinAuth.Checked), Session("gs_SettingPath"))
                    lng_Err = 0
                End If
            End If
        Else
            ' Jet branch. The typed name can be a bare file name or a full path, and is normalised
            ' to a full .mdb path before any file checks.
            lstr_DBName = txtDatabaseName.Text
            If lstr_DBName <> "" Then
                'lstr_DBName must be full path to MDB file
                If lstr_DBName.EndsWith(".mdb") = False Then
                    ' Example: "Acme" becomes "Acme.mdb". This also guarantees the three-letter
                    ' extension that the .PWD lookup below strips off.
                    lstr_DBName &= ".mdb"
                End If
                If lstr_DBName.Contains("\") = False Then
                    ' A name without a backslash is placed in a fixed data folder at the root of
                    ' the site's drive. If Server.MapPath(".") is "D:\inetpub\site", IndexOf(":")
                    ' is 1 and Substring(0, 2) gives "D:". Any name containing a backslash is used
                    ' as the path as given.
                    lstr_DBName = Server.MapPath(".").Substring(0, (Server.MapPath(".").IndexOf(":") + 1)) + "\" + "BillQuickData\2008\" + lstr_DBName
                End If
                ' FileInfo supplies both the parent folder for the directory check and the Exists
                ' flag used below.
                Dim inf As FileInfo = New FileInfo(lstr_DBName)
                ' A missing folder is created only when creating a new database. In the open modes
                ' it is reported as a bad path or missing permission.
                If Directory.Exists(inf.DirectoryName) = False Then
                    If Session("DBMode") = "NEW" Then
                        If txtCompanyName.Text.Trim() = "" Then
                            txtMessage.Text = "Company Name is required to create the data file. Please enter your company name."
                            Exit Sub
                        End If
                        Try
                            ' CreateDirectory also creates any missing intermediate folders. If it
                            ' fails, the exception message is shown and the request ends without
                            ' creating the database.
                            Dim oInfo As DirectoryInfo = Directory.CreateDirectory(inf.DirectoryName)
                            Try
                                ' The ACL changes that follow are best effort: each grant sits in
                                ' its own Try with an empty Catch. A failure there still lets
                                ' creation continue with whatever permissions the folder
                                ' inherited.
                                Dim oDirAUth As DirectorySecurity = oInfo.GetAccessControl()
                                Try
                                    ' Two rules per account: one on the folder itself, and an
                                    ' inherit-only rule that flows to the subfolders and files
                                    ' created later. The local ASPNET account is named through the
                                    ' machine name.
                                    oDirAUth.AddAccessRule(New FileSystemAccessRule(System.Environment.MachineName.ToString & "\ASPNET", FileSystemRights.FullControl, AccessControlType.Allow))
                                    'Apply these rules to files in the subdirectory 
                                    oDirAUth.AddAccessRule(New FileSystemAccessRule(System.Environment.MachineName.ToString & "\ASPNET", FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, AccessControlType.Allow))
                                    'Apply these changes to the DirectoryInfo object - 
                                    oInfo.SetAccessControl(oDirAUth)
                                Catch ex As Exception

                                End Try
                                Try
                                    ' Same pair of rules for NETWORK SERVICE, attempted whether or
                                    ' not the ASPNET grant succeeded.
                                    oDirAUth.AddAccessRule(New FileSystemAccessRule("NETWORK SERVICE", FileSystemRights.FullControl, AccessControlType.Allow))
                                    'Apply these rules to files in the subdirectory 
                                    oDirAUth.AddAccessRule(New FileSystemAccessRule("NETWORK SERVICE", FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, AccessControlType.Allow))
                                    'Apply these changes to the DirectoryInfo object - 
                                    oInfo.SetAccessControl(oDirAUth)
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            txtMessage.Text = ex.Message
                            Exit Sub
                        End Try
                    Else
                        txtMessage.Text = "The specified data file path does not exists. or you do not have proper permission to this data path. Please select a correct data file name and path or check permissions."
                        Exit Sub
                    End If
                End If
                'It's possible that database does not exist
                If inf.Exists = False Then
                    ' A missing file is created only in NEW mode. A newly created file skips the
                    ' fp_checkValidDB check that the open path performs.
                    If Session("DBMode") = "NEW" Then
                        ' The "BQ90" argument matches the one passed to the SQL create call.
                        ' Success leaves lng_Err at 0 for the closing block.
                        lng_Err = gf_CreateAccessDatabase("BQ90", lstr_DBName, lstr_errMsg, "")
                        If lng_Err = 0 Then
                            txtMessage.Text = "Database created sucessfully."
                        Else
                            txtMessage.Text = "An error occured while creating data base ( " & lstr_errMsg & " - " & lng_Err.ToString & " )"
                            Exit Sub
                        End If
                    Else
                        txtMessage.Text = "The File ( " & lstr_DBName & " ) does not exists. Please select a valid BillQuick data file."
                        Exit Sub
                    End If
                Else
                    ' NEW mode refuses an existing file, so creation never overwrites a data file.
                    If Session("DBMode") = "NEW" Then
                        txtMessage.Text = "The File ( " & lstr_DBName & " ) already exists. Please select a different data file name."
                        Exit Sub
                    End If

                    ' txtPassword is visible only when the page was reached with PWDMODE=ON, which
                    ' the redirect in the retry path below supplies. Otherwise the default
                    ' password is tried first.
                    If txtPassword.Text IsNot Nothing AndAlso txtPassword.Text <> "" Then
                        lstr_DBAdminPassword = txtPassword.Text
                    End If
                    ' Jet opens the .mdb with the database password carried in the connection
                    ' string.
                    lstr_ConnString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & _
       lstr_DBName & ";Jet OLEDB:Database Password=" & lstr_DBAdminPassword
                    Dim oCon As New OleDb.OleDbConnection(lstr_ConnString)
                    Dim strMsg As String
                    Try
                        oCon.Open()
                        strMsg = fp_checkValidDB(oCon)
                        If strMsg <> "" Then
                            txtMessage.Text = strMsg
                            oCon.Close()
                            Exit Sub
                        End If
                    Catch ex As OleDbException
                        ' A wrong-password error gets one retry with the password saved beside the
                        ' data file. Other provider errors skip straight to the HTML error page
                        ' below.
                        If ex.Message.ToLower.Contains("not a valid password") Then
                            ' The last three characters, "mdb", are swapped for "PWD". Example:
                            ' "C:\Data\Acme.mdb" becomes "C:\Data\Acme.PWD".
                            Dim strPWDFilePath As String = lstr_DBName.Substring(0, lstr_DBName.Length - 3) & "PWD"
                            If File.Exists(strPWDFilePath) Then
                                Dim stream As New StreamReader(strPWDFilePath)
                                lstr_DBAdminPassword = stream.ReadLine()
                                stream.Close()
                            End If
                            ' ReadLine returns Nothing for an empty file, and Visual Basic treats
                            ' Nothing as equal to "", so that case falls back to the default
                            ' password. Any non-empty value held at this point is passed through
                            ' DoDecrypt.
                            If lstr_DBAdminPassword <> "" Then
                                lstr_DBAdminPassword = DoDecrypt(lstr_DBAdminPassword)
                            Else
                                lstr_DBAdminPassword = "admin"
                            End If
                            lstr_ConnString = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" & _
                    lstr_DBName & ";Jet OLEDB:Database Password=" & lstr_DBAdminPassword
                            oCon.ConnectionString = lstr_ConnString
                            Try
                                oCon.Open()
                            Catch eex As OleDbException
                                If eex.Message.ToLower.Contains("not a valid password") Then
                                    ' If the retry is also refused for the password, the page
                                    ' reloads in OPEN/JET mode with PWDMODE=ON, which makes the
                                    ' password box visible. Response.Redirect ends the current
                                    ' response.
                                    Response.Redirect("frmNewdatabase.aspx?Mode=OPEN&DataProviderType=JET&PWDMODE=ON")
                                End If
                            End Try
                            ' A retry that opened is validated here. An empty message uses Exit
                            ' Try to jump past the error page straight to the settings writes
                            ' below. A version message is shown and the request leaves.
                            If oCon.State = ConnectionState.Open Then
                                strMsg = fp_checkValidDB(oCon)
                                If strMsg = "" Then Exit Try
                                txtMessage.Text = strMsg
                                oCon.Close()
                                Exit Sub
                            End If
                        End If
                        ' Reached when the error was not a password error, or when the retry did
                        ' not open. The full diagnostic page replaces the form, and Response.End
                        ' stops the request, so no Exit Sub is needed.
                        strMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                        strMsg += "Database Connection String : " & _
                                    System.Web.HttpContext.Current.Session("gs_ConnectString") & "<BR>"

                        strMsg += "Error Message:-  " & ex.Message() & "<BR>"
                        strMsg += "Error Stack Trace :-  " & ex.StackTrace & "<BR>"
                        strMsg += "Error Source :-  " & ex.Source & "<BR><BR><BR>"

                        Dim strMsg2 As String = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
                        System.Web.HttpContext.Current.Response.Write(WebSuite.mdlGProc.gf_BuildHTMLErrMsg(strMsg, strMsg2, ""))
                        System.Web.HttpContext.Current.Response.End()
                    Catch ex As Exception
                        ' Non-provider exceptions get the same diagnostic page as the provider
                        ' errors above.
                        strMsg = "Web Suite encountered problem when trying to open your database.<BR><BR>"
                        strMsg += "Database Connection String : " & _
                                    System.Web.HttpContext.Current.Session("gs_ConnectString") & "<BR>"

                        strMsg += "Error Message:-  " & ex.Message() & "<BR>"
                        strMsg += "Error Stack Trace :-  " & ex.StackTrace & "<BR>"
                        strMsg += "Error Source :-  " & ex.Source & "<BR><BR><BR>"

                        Dim strMsg2 As String = "Please contact BillQuick administrator and refer to installation guide section - Security Permission.<BR>"
                        System.Web.HttpContext.Current.Response.Write(WebSuite.mdlGProc.gf_BuildHTMLErrMsg(strMsg, strMsg2, ""))
                        System.Web.HttpContext.Current.Response.End()
                        Exit Sub
                    End Try
                    ' Reached with an open connection after the first or the retried open. The
                    ' password that actually worked, whether default, typed or taken from the .PWD
                    ' file, is what gets encrypted and stored.
                    If oCon.State = ConnectionState.Open Then
                        oCon.Close()
                        oCon = Nothing
                        ff_WriteSettings("APPSETTINGS", "DataProvider", "JET", Session("gs_SettingPath"))
                        ff_WriteSettings("APPSETTINGS", "DBName", lstr_DBName, Session("gs_SettingPath"))
                        Dim strEncPassword As String = DoEncrypt(lstr_DBAdminPassword)
                        ff_WriteSettings("APPSETTINGS", "Password", strEncPassword, Session("gs_SettingPath"))
                        ' ProdCode is stored encrypted from a constant, the same code that
                        ' gf_LicKeyCheck60 assigns to gs_ProdCode.
                        ff_WriteSettings("APPSETTINGS", "ProdCode", DoEncrypt("WS08E"), Session("gs_SettingPath"))
                        lng_Err = 0
                    End If
                End If
            Else
                ' An empty name is rejected before any path is built.
                txtMessage.Text = "You need to provide Database Name."
                Exit Sub
            End If
        End If
        ' Default settings path, used when the session has none yet: the Setting folder under the
        ' page's own directory.
        If Session("gs_SettingPath") Is Nothing Then
            Session("gs_SettingPath") = Server.MapPath(".") & "\Setting\BQWEBIS2008.ini"
        End If
        ' Every failure above leaves through Exit Sub, a redirect or Response.End, so this block
        ' runs after a successful create or open. It rewrites the provider settings for both
        ' branches.
        If lng_Err = 0 Then
            ' Writes the BQAPPMODE flag with the value "Exists" before the provider-specific keys.
            ff_WriteSettings("APPSETTINGS", "BQAPPMODE", "Exists", Session("gs_SettingPath"))
            If chkSQLDB.Checked = False Then
                ff_WriteSettings("APPSETTINGS", "DataProvider", "JET", Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "DBName", lstr_DBName, Session("gs_SettingPath"))
                Dim strEncPassword As String = DoEncrypt(lstr_DBAdminPassword)
                ff_WriteSettings("APPSETTINGS", "Password", strEncPassword, Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "ProdCode", DoEncrypt("WS08E"), Session("gs_SettingPath"))

                ' Echoes the fully resolved path, such as the drive-rooted form built from a bare
                ' name, back into the text box.
                txtDatabaseName.Text = lstr_DBName
                'Give aspnet account permission for the database
                Try
                    ' File-level grants for NETWORK SERVICE and then the local ASPNET account,
                    ' each in its own Try. A failed grant is ignored and the flow continues.
                    Dim fAuth As FileSecurity = File.GetAccessControl(lstr_DBName)
                    'Add the FileSystemAccessRule to the security settings. 
                    Dim fsar = New FileSystemAccessRule("NETWORK SERVICE", FileSystemRights.FullControl, AccessControlType.Allow)
                    fAuth.AddAccessRule(fsar)
                    'Set the new access settings.
                    File.SetAccessControl(lstr_DBName, fAuth)
                Catch ex As Exception
                End Try
                Try
                    Dim fAuth As FileSecurity = File.GetAccessControl(lstr_DBName)
                    'Add the FileSystemAccessRule to the security settings. 
                    Dim str As String = System.Environment.MachineName.ToString
                    Dim fsar = New FileSystemAccessRule(System.Environment.MachineName.ToString & "\ASPNET", FileSystemRights.FullControl, AccessControlType.Allow)
                    fAuth.AddAccessRule(fsar)
                    'Set the new access settings.
                    File.SetAccessControl(lstr_DBName, fAuth)
                Catch ex As Exception
                End Try
            Else
                ' Same SQL keys as the open path writes, repeated so that a newly created SQL
                ' database gets them too.
                ff_WriteSettings("APPSETTINGS", "DataProvider", "SQL", Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "DBName", "", Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "ServerName", lstr_DBServerName, Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "InitialCatalog", lstr_DBCatalog, Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "UID", lstr_DBUserID, Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "PWD", DoEncrypt(lstr_DBPassword), Session("gs_SettingPath"))
                ff_WriteSettings("APPSETTINGS", "UseWinAuth", CInt(chkUseWinAuth.Checked), Session("gs_SettingPath"))
            End If
            ' Called with True here and again after the seeding, and with False once the session
            ' settings are loaded. Session("cnGlobal"), which the imports below use, is read only
            ' after this call.
            Call WebSuite.mdlGProc.gp_cnGlobal(True)

            If Session("DBMode") = "NEW" Then
                ' The provider is read from Session("gs_DataProvider") rather than the checkbox. A
                ' failure while creating the SQL accounts is ignored.
                If Session("gs_DataProvider").ToString.ToUpper = "SQL" Then
                    '---- Create SQL Accounts for BillQuick
                    Try
                        Dim pCN As OleDbConnection = Session("cnGlobal")
                        WebSuite.mdlGProc.gf_CreateSQLAccounts(pCN)
                    Catch ex As Exception
                    End Try
                End If
                'set company name
                If txtCompanyName.Text.Trim() <> "" Then
                    ' A provisional value. gp_GetCompanyInfo below overwrites it with whatever the
                    ' Company table returns.
                    Session("gs_CoName") = txtCompanyName.Text.Trim()
                End If
                ' Seeds a new database in this order: company row, activity codes, currency
                ' multipliers, account types, report list, security template. Each import opens
                ' Activity.cdb on its own and writes through Session("cnGlobal"). Most swallow
                ' their errors, so a partial seed still ends in the redirect.
                fp_updateCompanyTable()
                fp_importActivityCodes()
                fp_ImportCurrencyMultipliers()
                fp_ImportChartOfAccounts()
                gp_ImportReportList()
                fp_ImportEmpSecurityTemplate()
            End If
            ' The session is treated as the SUPERVISOR user before the settings and security
            ' variables are loaded.
            Session("gs_UserID") = "SUPERVISOR"

            ' Called again after the seeding, before the company name and settings are read back
            ' through the session connection.
            Call WebSuite.mdlGProc.gp_cnGlobal(True)
            Call gp_GetCompanyInfo()

            ' Security is marked off for this session before gp_SetSecuritySessionVariables runs.
            Session("ID") = Session.SessionID
            Session("gb_SecurityOn") = False
            Call WebSuite.mdlGProc.gp_GetWebiSettings()
            WebSuite.mdlGProc.gp_GetCustomActivities()
            WebSuite.mdlGProc.gp_GetCustomLabels()
            WebSuite.mdlGProc.gp_SetSecuritySessionVariables()

            Call WebSuite.mdlGProc.gp_cnGlobal(False)


            Dim strRetURL As String = Session("strRequestReturnURL") & ""
            If strRetURL.LastIndexOf("/") >= 0 Then
                strRetURL = strRetURL.Substring(0, strRetURL.LastIndexOf("/"))
                If Session("DBMode") = "NEW" Then
                    Response.Redirect(strRetURL + "/default.aspx?DBMode=NEW", True)
                Else
                    Response.Redirect(strRetURL + "/default.aspx", True)
                End If
            End If
            Exit Sub
        End If

    End Sub

#End Region
#Region "Public Procedures"

    ''' <summary>
    ''' Replaces the system reports in the target ReportList with the rows from the Activity.cdb
    ''' template. The target table is first loaded into a DataSet to get its schema, the template
    ''' rows are added as new rows, the rows flagged -1 are deleted by SQL, and only then does the
    ''' adapter push the new rows.
    ''' </summary>
    Public Sub gp_ImportReportList()
        Dim oDBCon As OleDb.OleDbConnection = Nothing
        Try
            Dim sqlstr_delete As String = "DELETE FROM ReportList WHERE isSystemReport = -1;"

            Dim ds As New DataSet
            Dim DBFilePath As String = Server.MapPath(".") & "\Setting\Activity.cdb"
            Dim strCon As String = "Provider=Microsoft.Jet.OLEDB.4.0;" + _
                     "Data Source=" & DBFilePath & ""

            oDBCon = New OleDb.OleDbConnection(strCon)
            oDBCon.Open()

            Dim sqlstr_select As String = "SELECT ReportList.* FROM ReportList;"

            Dim cmd As New OleDb.OleDbCommand( _
                   sqlstr_select, oDBCon)
            Dim myReader As OleDb.OleDbDataReader = cmd.ExecuteReader()

            ' Fill loads the current target rows as Unchanged. Update sends only added, changed or
            ' deleted rows, so the rows loaded here are not written back, and the SQL delete below
            ' removes the old system reports.
            Dim da As New OleDbDataAdapter("SELECT ReportList.* FROM ReportList;", CType(Session("cnGlobal"), OleDbConnection))
            da.Fill(ds, "ReportList")

            ' The command builder must exist before Update so the adapter has an insert command
            ' generated from its SELECT.
            Dim cb As New OleDbCommandBuilder(da)
            Dim oRow As DataRow
            While myReader.Read()
                oRow = ds.Tables("ReportList").NewRow()
                oRow("ReportID") = myReader("ReportID")
                oRow("ReportName") = myReader("ReportName") & ""
                oRow("ReportFileName") = myReader("ReportFileName") & ""
                ' Each value is concatenated with "" so a null template value becomes an empty
                ' string before the DataRow converts it to the column type.
                oRow("isSystemReport") = myReader("isSystemReport") & ""
                oRow("ReportGroup") = myReader("ReportGroup") & ""
                ' LastUpdated is stamped with the current UTC time instead of being copied from
                ' the template.
                oRow("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                ds.Tables("ReportList").Rows.Add(oRow)
            End While

            myReader.Close()
            ' The delete runs after the reader is closed and before the adapter update, so the
            ' freshly added template rows are not removed.
            Call WebSuite.mdlGProc.gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), sqlstr_delete)
            da.Update(ds.Tables("ReportList"))
            cmd.Dispose()
            oDBCon.Close()
            da.Dispose()
            cb.Dispose()
        Catch ex As Exception
            ' On failure the template connection is closed and the message goes to txtMessage. The
            ' caller still continues and redirects.
            If oDBCon IsNot Nothing Then oDBCon.Close()
            txtMessage.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Copies the four general activity codes from the template into ACTIVITY, and links each one
    ''' to the 'ALL' activity group.
    ''' </summary>
    Public Sub fp_importActivityCodes()
        ' Under On Error Resume Next a failing statement is skipped and execution carries on. A
        ' bad insert for one row does not stop the loop, and a failed open leaves the later
        ' statements failing quietly.
        On Error Resume Next

        Dim DBFilePath As String = String.Concat(Server.MapPath("."), "\Setting\Activity.cdb")
        Dim strCon As String = "Provider=Microsoft.Jet.OLEDB.4.0;" + _
                 "Data Source=" & DBFilePath & ""

        Dim oCmdBB As New OleDb.OleDbCommand
        Dim oCmdBQ As New OleDb.OleDbCommand
        Dim oCon As New OleDb.OleDbConnection

        With oCon
            .ConnectionString = strCon
            .Open()
        End With

        Dim strSelect As String = ""

        ' Only the GEN code with the subcodes SICK, VAC, HOL and COMP is copied, ordered by Code
        ' and Sub.
        strSelect = "SELECT * FROM ActivityBank WHERE " & _
                    " Code = 'GEN' AND Sub IN ('SICK','VAC','HOL','COMP') " & _
                    " ORDER BY Code , Sub"

        With oCmdBB
            .Connection = oCon
            .CommandType = CommandType.Text
            .CommandTimeout = 90
            .CommandText = strSelect
        End With
        Dim drBB As OleDb.OleDbDataReader = oCmdBB.ExecuteReader

        With oCmdBQ
            ' The insert command runs on the session's database connection, while the reader uses
            ' the template connection.
            .Connection = Session("cnGlobal")
            .CommandType = CommandType.Text
            .CommandTimeout = 90
        End With
        Dim strCode As String = ""
        Dim strSub As String = ""
        Dim strActivityID As String = ""
        Dim strDesc As String = ""
        Dim ActivityBillable As Short

        While drBB.Read()

            strCode = drBB("Code") & ""
            strSub = drBB("Sub") & ""
            ' Example: Code "GEN" and Sub "VAC" give the ActivityID "GEN:VAC".
            strActivityID = strCode & ":" & strSub 'ActivityID is a concatenate of Code:Sub
            strDesc = drBB("ActivityDescription") & ""
            ' Billable is stored as -1 for true and 0 for false, matching the ACTIVITY column's
            ' Boolean convention, and IsInActive is always inserted as 0.
            If drBB("Billable") = True Then
                ActivityBillable = -1
            Else
                ActivityBillable = 0
            End If

            strSelect = "INSERT INTO ACTIVITY (ActivityID, ActivityCode,ActivitySub,ActivityDescription," & _
                        " ActivityBillable,IsInActive) VALUES("

            strSelect = strSelect & "'" & strActivityID & "', "
            strSelect = strSelect & "'" & strCode & "', "
            strSelect = strSelect & "'" & strSub & "', "
            strSelect = strSelect & "'" & strDesc & "', "
            strSelect = strSelect & "" & ActivityBillable & ",0);"

            oCmdBQ.CommandText = strSelect
            oCmdBQ.ExecuteNonQuery()

            'Insert into Activity2Group
            If Session("gs_DataProvider").ToUpper = "SQL" Then
                ' SQL Server form: a new GUID in braces as AGDetailID, and the UTC timestamp from
                ' MakeUSDATE inside single quotes.
                strSelect = "INSERT INTO ActivityGroupDetail(" & _
                            "AGDetailID,ActivityID,AGID, LastUpdated)" & _
                            " VALUES ( '{" & _
                            System.Guid.NewGuid.ToString & "}','" & _
                            strActivityID.Trim & "','ALL', '" & _
                            WebSuite.mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now()), True) & "');"

                oCmdBQ.CommandText = strSelect
                oCmdBQ.ExecuteNonQuery()
            Else
                ' Jet form of the same insert. The only difference is that Access date literals
                ' are wrapped in # instead of quotes.
                strSelect = "INSERT INTO ActivityGroupDetail (" & _
                            "AGDetailID,ActivityID,AGID, LastUpdated)" & _
                            "  VALUES ('{" & _
                            System.Guid.NewGuid.ToString & "}','" & _
                            strActivityID.Trim & "','ALL', #" & _
                            WebSuite.mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now()), True) & "#);"

                oCmdBQ.CommandText = strSelect
                oCmdBQ.ExecuteNonQuery()
            End If

        End While ' end of Loop       

        ' Detaches both commands before closing the template connection. The session connection
        ' itself is left open for the rest of the seeding.
        oCmdBQ.Connection = Nothing
        oCmdBQ = Nothing
        oCmdBB.Connection = Nothing
        oCmdBB = Nothing
        oCon.Close()
        oCon = Nothing

    End Sub

    ''' <summary>
    ''' Enables or disables the three SQL fields to match the checkbox. Page_Load runs first on a
    ''' postback and sets the same fields from the provider type, so this handler has the last word
    ''' for the request.
    ''' </summary>
    Protected Sub chkSQLDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSQLDB.CheckedChanged
        If chkSQLDB.Checked Then
            txtSQLUserID.Enabled = True
            txtSQLPassword.Enabled = True
            txtSQLServerName.Enabled = True
        Else
            txtSQLUserID.Enabled = False
            txtSQLPassword.Enabled = False
            txtSQLServerName.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Appends every template currency to CurrencyMultiplier with a fresh GUID as CurrencyID and a
    ''' UTC LastUpdated. Nothing is deleted first, and any error is swallowed.
    ''' </summary>
    Public Sub fp_ImportCurrencyMultipliers()
        Try
            Dim ds As New DataSet
            Dim DBFilePath As String = Server.MapPath(".") & "\Setting\Activity.cdb"
            Dim strCon As String = "Provider=Microsoft.Jet.OLEDB.4.0;" + _
                     "Data Source=" & DBFilePath & ""

            Dim oDBCon As New OleDb.OleDbConnection(strCon)
            oDBCon.Open()

            Dim cmd As New OleDb.OleDbCommand( _
                   "SELECT CurrencyBank.* FROM CurrencyBank;", oDBCon)
            Dim myReader As OleDb.OleDbDataReader = cmd.ExecuteReader()

            Dim da As New OleDbDataAdapter("SELECT CurrencyMultiplier.* FROM CurrencyMultiplier;", CType(Session("cnGlobal"), OleDbConnection))
            da.Fill(ds, "CurrencyMultiplier")

            Dim cb As New OleDbCommandBuilder(da)
            Dim oRow As DataRow
            While myReader.Read()
                oRow = ds.Tables("CurrencyMultiplier").NewRow()
                oRow("CurrencyID") = Guid.NewGuid
                oRow("Country") = myReader("Country") & ""
                oRow("CurrentMultiplier") = myReader("CurrentMultiplier") & ""
                oRow("CurrencySymbol") = myReader("CurrencySymbol") & ""
                oRow("DecimalChar") = myReader("DecimalChar") & ""
                oRow("SeparatorChar") = myReader("SeparatorChar") & ""
                oRow("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)
                ds.Tables("CurrencyMultiplier").Rows.Add(oRow)
            End While

            myReader.Close()
            da.Update(ds.Tables("CurrencyMultiplier"))
            cmd.Dispose()
            oDBCon.Close()
            da.Dispose()
            cb.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the template's ChartOfAccounts table but writes into the target's AccountTypeList,
    ''' copying only the type ID and name. Errors are swallowed.
    ''' </summary>
    Public Sub fp_ImportChartOfAccounts()
        Try
            Dim ds As New DataSet
            Dim DBFilePath As String = Server.MapPath(".") & "\Setting\Activity.cdb"
            Dim strCon As String = "Provider=Microsoft.Jet.OLEDB.4.0;" + _
                     "Data Source=" & DBFilePath & ""

            Dim oDBCon As New OleDb.OleDbConnection(strCon)
            oDBCon.Open()

            Dim cmd As New OleDb.OleDbCommand( _
                   "SELECT ChartOfAccounts.* FROM ChartOfAccounts;", oDBCon)
            Dim myReader As OleDb.OleDbDataReader = cmd.ExecuteReader()

            Dim da As New OleDbDataAdapter("SELECT AccountTypeList.* FROM AccountTypeList;", CType(Session("cnGlobal"), OleDbConnection))
            da.Fill(ds, "AccountTypeList")

            Dim cb As New OleDbCommandBuilder(da)
            Dim oRow As DataRow
            While myReader.Read()
                oRow = ds.Tables("AccountTypeList").NewRow()
                oRow("AccountTypeID") = myReader("AccountTypeID") & ""
                oRow("AccountTypeName") = myReader("AccountTypeName") & ""
                ds.Tables("AccountTypeList").Rows.Add(oRow)
            End While

            myReader.Close()
            da.Update(ds.Tables("AccountTypeList"))
            cmd.Dispose()
            oDBCon.Close()
            da.Dispose()
            cb.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the single Company row from the trimmed company name after passing it through
    ''' gf_CleanString. It has no handler of its own, so any exception propagates to cmdOK_Click.
    ''' </summary>
    Public Sub fp_updateCompanyTable()
        Dim strSql As String = "INSERT INTO " & _
                    "Company(CoName)" & _
                    " VALUES ( '" & WebSuite.mdlGProc.gf_CleanString(txtCompanyName.Text.Trim()) & "');"
        Call WebSuite.mdlGProc.gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), strSql)
    End Sub

    ''' <summary>
    ''' Copies each security template row into the same-named target table through the adapter and
    ''' command builder. Errors are swallowed.
    ''' </summary>
    Public Sub fp_ImportEmpSecurityTemplate()
        Try
            Dim ds As New DataSet
            Dim DBFilePath As String = Server.MapPath(".") & "\Setting\Activity.cdb"
            Dim strCon As String = "Provider=Microsoft.Jet.OLEDB.4.0;" + _
                     "Data Source=" & DBFilePath & ""

            Dim oDBCon As New OleDb.OleDbConnection(strCon)
            oDBCon.Open()

            Dim cmd As New OleDb.OleDbCommand( _
                   "SELECT * FROM EmpSecurityTemplate;", oDBCon)
            Dim myReader As OleDb.OleDbDataReader = cmd.ExecuteReader()

            Dim da As New OleDbDataAdapter("SELECT * FROM EmpSecurityTemplate;", CType(Session("cnGlobal"), OleDbConnection))
            da.Fill(ds, "EmpSecurityTemplate")

            Dim cb As New OleDbCommandBuilder(da)
            Dim oRow As DataRow
            While myReader.Read()
                oRow = ds.Tables("EmpSecurityTemplate").NewRow()
                oRow("ModuleID") = myReader("ModuleID") & ""
                oRow("SettingName") = myReader("SettingName") & ""
                oRow("Settings") = myReader("Settings") & ""
                ds.Tables("EmpSecurityTemplate").Rows.Add(oRow)
            End While

            myReader.Close()
            da.Update(ds.Tables("EmpSecurityTemplate"))
            cmd.Dispose()
            oDBCon.Close()
            da.Dispose()
            cb.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns "" when the database is acceptable, otherwise text to display. A null VersionNum
    ''' counts as acceptable. With no rows, ExecuteScalar returns Nothing, which compares as "" and
    ''' so fails the version test. A failing query, such as a missing table, returns the exception
    ''' message.
    ''' </summary>
    Public Function fp_checkValidDB(ByRef pCon As OleDbConnection) As String
        Dim sErr As String = ""
        Dim sVersion As String = String.Empty
        Dim i As Integer = 0
        Dim tblMisc As OleDbCommand
        Try
            tblMisc = New OleDbCommand("SELECT Miscellaneous.VersionNum FROM Miscellaneous;", pCon)

            ' The query runs twice: once for the null test and again for the value.
            If Not IsDBNull(tblMisc.ExecuteScalar()) Then
                sVersion = tblMisc.ExecuteScalar()
                ' Exact string comparison: "9.0" or "9.00 " would be rejected just like an older
                ' version.
                If sVersion <> "9.00" Then

                    tblMisc = Nothing

                    sErr = "Web Suite has detected that your data file needs "
                    sErr += "to be updated to the current version. Web Suite "
                    sErr += "cannot open this file."
                    sErr += "You need to update your data file using BillQuick 2008. <BR>"


                    Return sErr

                End If
            End If

            Return ""
        Catch Ex As Exception
            Return Ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the form for the mode and provider on every request. Only the first GET reads the
    ''' query string; if it has no keys at all, NEW and JET are used. Postbacks rely on the session
    ''' copies.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The cancel button goes back in browser history and returns false, so in a browser
        ' running the script it never posts back.
        Me.cmdCancel.OnClientClick = "javascript:window.history.go(-1);return false;"

        Dim strTips As String = ""
        If Not IsPostBack Then
            Dim mode As String = "NEW"
            Dim dpt As String = "JET"
            If Request.QueryString.Count > 0 Then
                mode = Request.QueryString("Mode")
                dpt = Request.QueryString("DataProviderType")
            End If
            ' Both values are stored uppercased; cmdOK_Click and Page_PreRender compare them
            ' against uppercase literals.
            Session("DBMode") = mode.ToUpper
            Session("DBProviderType") = dpt.ToUpper
        End If

        ' Sets the caption, button text and tips for the mode. An unrecognised mode changes none
        ' of them, and the tips stay empty.
        Select Case Session("DBMode").ToString.ToUpper
            Case "OPENSAMPLE"
                Me.lblCaption.Text = "Open Sample database"
                Me.cmdOK.Text = "Open"
                Me.txtCompanyName.Visible = False
                Me.lblCompanyName.Visible = False
                If Session("DBProviderType").ToUpper() = "JET" Then
                    strTips = "Please enter full path of your BillQuick 2008 data file.<BR>"
                    strTips += "Example: C:\BillQuickData\2008\MyCompany.mdb"
                Else
                    strTips = "Please enter your SQL Server name, database name and login credentials. By default "
                    strTips += "BillQuick 2008 SQL Server User ID is <b>BillQuickSQL</b> and Password is <b>admin</b>"
                End If
            Case "OPEN"
                Me.lblCaption.Text = "Open an existing database"
                Me.cmdOK.Text = "Open"
                Me.txtCompanyName.Visible = False
                Me.lblCompanyName.Visible = False
                If Session("DBProviderType").ToUpper() = "JET" Then
                    strTips = "Please enter full path of your BillQuick 2008 data file.<BR>"
                    strTips += "Example: C:\BillQuickData\2008\MyCompany.mdb"
                Else
                    strTips = "Please enter your SQL Server name, database name and login credentials. By default "
                    strTips += "BillQuick 2008 SQL Server User ID is <b>BillQuickSQL</b> and Password is <b>admin</b>"
                End If
            Case "NEW"
                Me.lblCaption.Text = "Create a new database"
                Me.cmdOK.Text = "Create"
                If Session("DBProviderType").ToUpper() = "JET" Then
                    strTips = "Please enter your company name and data file name. By default <BR>"
                    strTips += "your data file will be created in BillQuickData folder on the same drive as your web site.<BR>"
                    strTips += "Example: C:\BillQuickData\2008\MyCompany.mdb"
                Else
                    strTips = "Please enter SQL Server Name, database name and SQL Server system administrator's User ID and Password."
                End If
                Me.txtCompanyName.Enabled = True
                Me.lblCompanyName.Enabled = True
                ' On leaving the company box, the browser copies its value into the database-name
                ' box if that box is empty. This relies on the client ID being exactly
                ' 'txtDatabaseName'.
                Me.txtCompanyName.Attributes.Add("onblur", "javascript:if(document.getElementById('txtDatabaseName').value=='') document.getElementById('txtDatabaseName').value=this.value;")
        End Select
        ' The password box starts hidden on every request and is shown only in the JET case when
        ' PWDMODE=ON.
        txtPassword.Visible = False
        lblPassword.Visible = False
        Me.lblTips.Text = strTips
        ' Shows either the file fields (with the browse image) or the SQL fields. It also forces
        ' chkSQLDB.Checked, which decides the branch cmdOK_Click takes. MSDE is handled the same
        ' as SQL.
        Select Case Session("DBProviderType").ToString.ToUpper
            Case "JET"
                chkUseWinAuth.Enabled = False
                Me.txtSQLUserID.Enabled = False
                Me.txtSQLPassword.Enabled = False
                Me.txtSQLServerName.Enabled = False
                chkUseWinAuth.Visible = False
                Me.txtSQLUserID.Visible = False
                Me.txtSQLPassword.Visible = False
                Me.txtSQLServerName.Visible = False
                Me.txtDatabaseName.Enabled = True
                chkSQLDB.Checked = False
                chkSQLDB.Visible = False
                pnlSQLServer.Visible = False
                Me.cmdBrowse.Visible = True
                If Request.QueryString("PWDMODE") = "ON" Then
                    txtPassword.Visible = True
                    lblPassword.Visible = True
                End If
            Case "SQL", "MSDE"
                Me.cmdBrowse.Visible = False
                chkUseWinAuth.Enabled = True
                Me.txtSQLUserID.Enabled = True
                Me.txtSQLPassword.Enabled = True
                Me.txtSQLServerName.Enabled = True
                Me.txtDatabaseName.Enabled = True
                chkSQLDB.Checked = True
                chkUseWinAuth.Visible = True
                Me.txtSQLUserID.Visible = True
                Me.txtSQLPassword.Visible = True
                Me.txtSQLServerName.Visible = True
                pnlSQLServer.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Maps the time-lock status to a return value: 0, 999 and 1000 return 0, and any other status
    ''' is returned as is. With an empty company name neither check runs, so the status stays 0:
    ''' execution passes the assignment of 0 to the function name, takes the first branch, calls
    ''' gf_CheckLicensing anyway and returns 0 with gb_InEvalMode False.
    ''' </summary>
    Public Function gf_LicKeyCheck60(ByRef pCN As OleDbConnection) As Integer
        'This function return licensing status as below
        '1. If Launching App has no block limit return 0
        '2. If Launching App is Demo version and in Eval Mode return 1
        '3. If user has bought licesnsing info return 0 
        Dim li_ActionDIGITAL As Integer
        Dim li_TimeLockStatus As Integer

        If Session("gs_CoName") <> "" Then
            li_ActionDIGITAL = gf_CheckLicensing(pCN, Session("gs_CoName"), "WS08", "BillQuick Web Suite 2008", "2008V900")
            li_TimeLockStatus = gf_CheckTimeLock(Session("gs_CoName"), "WS08", "BillQuick Web Suite 2008", "2008V900")
        Else
            gb_InEvalMode = True
            gf_LicKeyCheck60 = 0
        End If

        ' A status of 0 repeats the licensing check with the current gs_ProdCode and clears the
        ' evaluation flag.
        If li_TimeLockStatus = 0 Then ' Demo is not expired
            li_ActionDIGITAL = gf_CheckLicensing(pCN, Session("gs_CoName"), gs_ProdCode, "BillQuick Web Suite 2008", "2008V900")
            gb_InEvalMode = False
            Return 0
        ElseIf li_TimeLockStatus = 999 Then    'USER IS IN EVAL MODE 
            ' Evaluation mode falls back to 5 paid users when none are recorded, and switches the
            ' product fields to the enterprise values when the licensing check returned nonzero.
            If gvi_NumOfPaidUsers = 0 Then
                gvi_NumOfPaidUsers = 5
            End If
            If li_ActionDIGITAL <> 0 Then
                gs_ProdFlavor = "ENT"
                gs_ProdCode = "WS08E"
                gs_ProdName = "BillQuick Web Suite Enterprise"
            End If
            gb_InEvalMode = True
            Return 0
        ElseIf li_TimeLockStatus = 1000 Then    'COULD NOT READ PHYSICAL PATH
            If gvi_NumOfPaidUsers = 0 Then
                gvi_NumOfPaidUsers = 5
            End If
            If li_ActionDIGITAL <> 0 Then
                gs_ProdFlavor = "ENT"
                gs_ProdCode = "WS08E"
                gs_ProdName = "BillQuick Web Suite Enterprise"
            End If
            gb_InEvalMode = True
            Return 0
        Else  'Demo version has Expired
            gb_InEvalMode = True
            Return li_TimeLockStatus
        End If

    End Function

    ''' <summary>
    ''' Chained, keyed byte cipher producing hex text. Encryption writes a random start value in
    ''' hex, then for each character adds the previous output byte, takes Mod 255, XORs with the
    ''' next key character (cycling through the key) and appends the hex. Decryption reverses this,
    ''' reading the start from the first two hex digits and every later byte from two-digit pairs.
    ''' </summary>
    Public Function gf_crypt(ByVal Action As String, ByVal Key As String, ByVal Src As String, Optional ByVal doReverseCheck As Boolean = True) As Object
        Dim Ch As String
        Dim Dest As String
        Dim Tmp As String
        Dim KeyLength As Short
        Dim I As Short
        Dim SrcLen As Short
        Dim PosSrc As Short
        Dim PosKey As Short
        Dim CryptByte As Short
        Dim StartVal As Short
        Dim TmpByte As Short
        Dim TmpErr As Short

        Dest = String.Empty

        Tmp = Src
        KeyLength = Key.Length
        If Action = "E" Then
            'Encryption
            Randomize()
            ' The random start makes each encryption of the same text different, which is why
            ' DoEncrypt and DoDecrypt compare round trips instead of ciphertexts.
            StartVal = CShort(Rnd() * 10000 Mod 255 + 1)
            Dest = Hex(StartVal)

            SrcLen = Len(Src)
            For PosSrc = 1 To SrcLen
                ' Example with start 100, source "A" (65) and a key character of code 75: (65 +
                ' 100) Mod 255 = 165, 165 Xor 75 = 238, so the output is "64EE", and 238 becomes
                ' the start for the next character.
                TmpByte = (Asc(Mid(Src, PosSrc, 1)) + StartVal) Mod 255
                If PosKey < KeyLength Then PosKey += 1 Else PosKey = 1
                TmpByte = TmpByte Xor Asc(Mid(Key, PosKey, 1))
                ' Hex does not pad, so a byte below 16 is written as one digit. The decoder always
                ' reads pairs, so such an output does not decode back, and DoEncrypt retries until
                ' the round trip matches.
                Dest = Dest & Hex(TmpByte)
                StartVal = TmpByte
            Next PosSrc

        Else
            'Decrypt
            StartVal = CShort(Val("&H" & Left(Src, 2)))

            For PosSrc = 3 To Len(Src) Step 2
                TmpByte = CShort(Val("&H" & Trim(Mid(Src, PosSrc, 2))))
                If PosKey < KeyLength Then PosKey += 1 Else PosKey = 1
                CryptByte = TmpByte Xor Asc(Mid(Key, PosKey, 1))
                ' Undoes the Mod 255 wrap. Example: source 200 with start 100 encrypts to 300 Mod
                ' 255 = 45; on decryption 45 <= 100, so 255 + 45 - 100 = 200.
                If CryptByte <= StartVal Then
                    CryptByte = 255 + CryptByte - StartVal
                Else
                    CryptByte = CryptByte - StartVal
                End If

                Dest = Dest & Chr(CryptByte)
                StartVal = TmpByte
            Next PosSrc
        End If

        Return Dest

    End Function

    ''' <summary>
    ''' Encrypts with gf_crypt and returns the first result that decrypts back to the input. It
    ''' makes up to 101 attempts (count 0 to 100), each with a new random start. If none matches,
    ''' the last attempt is returned anyway. Nothing is treated as "".
    ''' </summary>
    Public Function DoEncrypt(ByVal StringPassed As String) As String

        ' Function that encrypts a string passed and returns the
        ' encrypted string.

        Dim Scrambled As String
        Dim Unscrambled As String
        Dim count As Integer

        If StringPassed Is Nothing Then StringPassed = ""

        Scrambled = ""
        Unscrambled = ""
        count = 0

        'does a max of 100 times 

        Do While count <= 100
            ' Null characters are stripped from both the ciphertext and the trial decryption
            ' before they are compared.
            Scrambled = gf_crypt("E", "<encryption-key>", StringPassed)
            ' Remove any Null characters
            Scrambled = Scrambled.Replace(vbNullChar, "")

            Unscrambled = gf_crypt("D", "<encryption-key>", Scrambled)
            ' Remove any Null characters
            Unscrambled = Unscrambled.Replace(vbNullChar, "")

            If Unscrambled = StringPassed Then
                Return Scrambled
            End If
            count = count + 1
        Loop

        Return Scrambled

    End Function

    ''' <summary>
    ''' Decrypts with gf_crypt, then checks that re-encrypting and decrypting again gives the same
    ''' text. The decryption of the input is identical on every pass, so the loop only decides
    ''' whether to return early; after 101 passes the same value is returned regardless.
    ''' </summary>
    Public Function DoDecrypt(ByVal StringPassed As String) As String

        ' Function that decrypts a string passed and returns the
        ' decrypted string.

        Dim Scrambled As String
        Dim Unscrambled As String
        Dim count As Integer

        If StringPassed Is Nothing Then StringPassed = ""

        Scrambled = ""
        Unscrambled = ""
        count = 0

        ' Does a max of 100 times.

        Do While count <= 100

            Unscrambled = gf_crypt("D", "<encryption-key>", StringPassed)
            ' Remove any Null characters
            Unscrambled = Unscrambled.Replace(vbNullChar, "")

            Scrambled = gf_crypt("E", "<encryption-key>", Unscrambled)
            ' Remove any Null characters
            Scrambled = Scrambled.Replace(vbNullChar, "")

            ' The comparison decrypts the fresh ciphertext without stripping null characters,
            ' unlike the value being compared.
            If Unscrambled = gf_crypt("D", "<encryption-key>", Scrambled) Then
                Return Unscrambled
            End If
            count = count + 1
        Loop

        Return Unscrambled

    End Function

    ''' <summary>
    ''' Reads CoName from the Company table into Session("gs_CoName"). Errors leave the session
    ''' value unchanged.
    ''' </summary>
    Public Sub gp_GetCompanyInfo()
        Dim sStr As String

        Try
            sStr = "SELECT CoName FROM Company;"
            Dim strValue As String = WebSuite.mdlGProc.gf_ExecuteQueryScalar(sStr, CType(Session("cnGlobal"), OleDbConnection))
            ' Nothing compares equal to "" in Visual Basic, so a missing company name is stored as
            ' "" rather than Nothing.
            If strValue = "" Then
                Session("gs_CoName") = ""
            Else
                Session("gs_CoName") = strValue
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads a value under HKEY_CURRENT_USER of the process identity. The default applies only when
    ''' the subkey is missing. If the subkey exists but the value does not, GetValue returns
    ''' Nothing, and that is returned instead of the default.
    ''' </summary>
    Public Function gf_GetfromReg(ByRef keybuffer As String, ByRef KeyValue As String, Optional ByVal defaultValue As String = "") As String
        Dim lstr_Buff As String = ""
        Dim keyAppBuff As String = keybuffer
        Dim RegAppKey As Microsoft.Win32.RegistryKey = _
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey( _
                keyAppBuff)

        If Not RegAppKey Is Nothing Then
            lstr_Buff = CType(RegAppKey.GetValue(KeyValue), String)
        Else
            If defaultValue <> "" Then
                lstr_Buff = defaultValue
            End If
        End If
        If Not RegAppKey Is Nothing Then
            RegAppKey.Close()
        End If
        Return lstr_Buff
    End Function
    ''' <summary>
    ''' For Jet only, wires the browse image to a folderlist.aspx pop-up that fills txtDatabaseName.
    ''' NEW mode picks a folder (SelMode=Folder), and the open modes pick an .mdb file.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        If Session("DBProviderType").ToString.ToUpper() = "JET" Then
            If Session("DBMode").ToString.ToUpper = "NEW" Then
                Me.cmdBrowse.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=frmNewDatabase&txtBox=txtDatabaseName&RootFolder=&FileType=mdb&SelMode=Folder&IsAbsolutePath=True','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
            Else
                Me.cmdBrowse.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=frmNewDatabase&txtBox=txtDatabaseName&RootFolder=&FileType=mdb&SelMode=File&IsAbsolutePath=True','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Left empty: the OnClientClick script set in Page_Load navigates back and returns false, so
    ''' this server event is not raised by a browser running that script.
    ''' </summary>
    Protected Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    End Sub

#End Region

End Class
