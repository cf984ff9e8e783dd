Imports System.IO
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Class Client_ClientContact
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds the contact table last bound to gridClientContact. fp_PopulateClientGrid, the paging,
    ''' sort and find handlers each replace it before calling BindGrid, and fp_NavigateToHome sets
    ''' it to Nothing.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Set only on the first request, from the MAX_RECORDS setting. ASP.NET builds a new page
    ''' object for every postback, so on a postback this field starts at 0 and fp_PopulateClientGrid
    ''' passes 0 to gf_GetDataTable. The other grid handlers pass Session("MaximumRecords") instead.
    ''' </summary>
    Dim fs_MaxRecords As Integer


    ''' <summary>
    ''' Order matters here. The session and permission checks can end the response before any data
    ''' is read. Security flags go into session before fp_ImplementClientSecurity and the later
    ''' loaders read them. The client is chosen and the first contact is loaded before
    ''' fp_ClientGeneralLoad applies its focus and button rules for the mode that loading left in
    ''' Session("ClientConMode").
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'CODE TO PREVENT THIS PAGE FROM RUNNING IF THE SESSION VARIABLE ID CLASHES WITH THE ACTUAL SESSIONID
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Response.End stops the request at this point, so nothing below runs for a session
            ' whose stored ID differs from the current SessionID. The no-clients check and the
            ' use-permission check stop the page the same way.
            Response.End()
        End If
        ' IIf evaluates both branches, which is harmless here because appending "" to Nothing
        ' gives an empty string. With no label in session the caption becomes "Client Contact". A
        ' stored label such as "Contacts" is kept as it is.
        Session("ClientCon_CustomLabel") = IIf(IsNothing(Session("ClientCon_CustomLabel")), "Client Contact", Session("ClientCon_CustomLabel") & "")
        Page.Title = CStr(Session("ClientCon_CustomLabel"))
        ' The first request does all setup. A postback skips it and only reacts to a pending saved
        ' contact ID, because the handlers for the clicked control do the rest later in the page
        ' cycle.
        If Not Page.IsPostBack Then

            fp_CheckClientsExist()
            Session("ParentPage") = Nothing
            fp_GetClientSecurity(Session("gs_UserID").ToString)
            fp_ImplementClientSecurity()
            ' The MAX_RECORDS lookup falls back to Session("MaximumRecords"). The result lands in
            ' fs_MaxRecords, which only lives for this request.
            fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MAX_RECORDS", CStr(Session("MaximumRecords")), False, "")

            txtFind.Style.Add("width", "132px")
            ' LastSortField is not set on load, so the first header click on any column sorts
            ' ascending whatever this value is.
            Session("fs_ClieConLastSortOrder") = "ASC"
            fp_GetClientCustomLabel()

            ' The saved value is only the column and direction, for example "CliConLName DESC", as
            ' written by gridClient_SortCommand. The "ORDER BY " prefix is added here. With no
            ' saved value the default column is CliConID.
            Session("fs_ClieConOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "CLIENTC_GRID_SORTFLD", "CliConID", True, Session("gs_UserID").ToUpper)
            fp_HideShowControls()
            ' This picks MainClientID from the query string or from the first active client, then
            ' fills the grid and loads either the first contact or a blank new form.
            fp_getSelected_ClientContacts()
        ElseIf CStr(Session("NewCCloneConID")) <> "" Then
            chkCliMainContact.Checked = False
            fp_PopulateClientGrid(gridClientContact.CurrentPageIndex)
            Session("NewCCloneConID") = ""
        End If
        Session("MainImageCover") = True

        ' Both loaders run on every request. Parts of their work are guarded by IsPostBack inside
        ' them.
        fp_ClientGeneralLoad()
        fp_ClientDetailsLoad()

        ' In New mode the Update buttons stay off whatever the permission flags say, because no
        ' stored contact is loaded to update.
        If CStr(Session("ClientConMode") & "") = "New" Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Stops the page with a message when the Client table has no rows. An error in the count is
    ''' swallowed, and the page then carries on.
    ''' </summary>
    Sub fp_CheckClientsExist()
        Try
            'CHECK FOR TOTAL NUMBER OF CLIENT
            If CType(gf_ExecuteQueryScalar("SELECT Count(*) FROM Client;", CType(Session("cnGlobal"), OleDb.OleDbConnection)), Double) <= 0 Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>There are no Existing Clients ,Please Create a Client First.")
                ' Response.End raises a thread abort inside this Try. The empty Catch below
                ' receives it, but ASP.NET raises it again at the end of the Catch, so the request
                ' still stops.
                Response.End()
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Chooses whose contacts to show. A cliID query-string value wins and also marks the page as
    ''' opened from client.aspx, which the Close handlers use to decide between closing the window
    ''' and logging out.
    ''' </summary>
    Sub fp_getSelected_ClientContacts()
        If Request.QueryString("cliID") IsNot Nothing Then
            Session("MainClientID") = CStr(Request.QueryString("cliID"))
            Me.txtcClientID.Text = CStr(Session("MainClientID"))
            Session("ParentPage") = "client.aspx"
        Else
            ' ff_GetFirstClientID also writes the ID into txtcClientID, so the focus rule in
            ' fp_SetGridRecs sees it.
            Session("MainClientID") = ff_GetFirstClientID()
        End If

        fp_SetGridRecs()

    End Sub


    ''' <summary>
    ''' Returns an active client's ID, or "" when no client is active or any call fails.
    ''' </summary>
    Function ff_GetFirstClientID() As String
        '*****************************************************************************
        '  MODULE   : ff_GetFirstClientID
        '  PURPOSE  : This function retrieve client record.
        '  RETURNED : If the function fail to retrieve / no record, the returned value is
        '             an empty string
        '*****************************************************************************
        Dim lscmdbuild As OleDb.OleDbCommand
        Dim lsSQL As String = String.Empty
        Dim lsResult As String = String.Empty

        lscmdbuild = New OleDb.OleDbCommand

        Try
            With lscmdbuild
                .Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)

                '------------------------------------------------------------
                ' Build SELECT SQL Statement for Seek SQL
                '------------------------------------------------------------
                lsSQL = "SELECT COUNT(*) FROM client WHERE Status <> 'Inactive';"
                .CommandText = lsSQL

                ' ExecuteScalar is run twice: once for the DBNull test and once for the comparison
                ' with 0. Both run the same count query.
                If Not (IsDBNull(.ExecuteScalar)) And .ExecuteScalar > 0 Then

                    ' This query has no ORDER BY, so which active client comes back is not fixed
                    ' by this code.
                    lsSQL = "SELECT ClientID FROM Client WHERE Status <> 'Inactive';"
                    lsResult = gf_ExecuteQueryScalar(lsSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                    Me.txtcClientID.Text = lsResult

                Else
                    lsResult = ""
                    Return lsResult

                End If

            End With

        Catch ex As Exception
        Finally
            lscmdbuild.Dispose()
        End Try

        ' An exception in the Try leaves lsResult as it was, so a failure before the second query
        ' returns "".
        Return lsResult

    End Function


    ''' <summary>
    ''' The grid is filled first, then fp_CheckMode decides between edit and new mode. Focus goes to
    ''' the contact ID when a client is known, otherwise to the client box.
    ''' </summary>
    Sub fp_SetGridRecs()
        fp_PopulateClientGrid(gridClientContact.CurrentPageIndex)
        fp_CheckMode()
        If Not txtcClientID.Text = "" Then
            txtCliConID.Focus()
        Else
            txtcClientID.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Counts contacts for MainClientID. With one or more, the first grid row is loaded for
    ''' editing. With none, the form switches to New mode. A failed query is swallowed, and the form
    ''' then stays in whatever mode it had.
    ''' </summary>
    Sub fp_CheckMode()

        Dim lscmdBuild As New OleDb.OleDbCommand("SELECT Count(*) FROM Clientcontact WHERE ClientID=?", CType(Session("cnGlobal"), OleDb.OleDbConnection))
        Dim lnRecCount As Integer

        Try
            lscmdBuild.Parameters.AddWithValue("ClientID", CStr(Session("MainClientID") & ""))
            lnRecCount = CType(lscmdBuild.ExecuteScalar, Integer)

            If lnRecCount > 0 Then
                SetGridEditMode()
            Else
                fp_ClickNew()
            End If
        Catch ex As Exception
        Finally
            lscmdBuild.Dispose()
            lscmdBuild = Nothing
        End Try

    End Sub

#Region "Client General"

    ''' <summary>
    ''' Runs on every request, after the mode for this request is known. In Edit mode with a loaded
    ''' ID, the contact ID box is locked because that ID is the key fp_Update writes against.
    ''' </summary>
    Private Sub fp_ClientGeneralLoad()

        If CStr(Session("ClientConMode") & "") = "Edit" And Not txtCliConID.Text = "" Then
            Me.txtCliConID.Enabled = False

            ' The print buttons set HdnChkReportWinFocus to 1 in the browser. When it is posted as
            ' 1, focus is left alone.
            If Not Request.Form("HdnChkReportWinFocus") = "1" Then

                Me.txtCliCo.Focus()

            End If

        ElseIf CStr(Session("ClientConMode") & "") = "New" Then

            Me.txtCliConID.Enabled = True

            If Not Request.Form("HdnChkReportWinFocus") = "1" Then

                Me.txtCliConID.Focus()

            End If

        End If

        ' Security, layout and label setup only run on the first request. fp_GetClientCustomLabel
        ' must already have put the label captions in session, which Page_Load does before calling
        ' this.
        If Not Page.IsPostBack Then

            fp_ImplementClientSecurityClientGeneral()

            fp_MacSettingsClientGeneral()

            fp_DisplayCustomLabelsClientGeneral()

        End If

        fp_HideShowControlsClientGeneral()


        ' Rebuilds the session client list on every request, so it follows changes to the Client
        ' table and to the user's access.
        fp_FillClientIDS()


    End Sub


    ''' <summary>
    ''' Builds "ClientID||Company" strings for active clients and stores the table in
    ''' Session("cClientTableAjax"). For example, client C001 with a null company becomes "C001||".
    ''' </summary>
    Sub fp_FillClientIDS()

        Dim lsSQL As String

        Try


            'IF DATABASE IS JET SQL THEN CONVERT THE EXPRESSION

            If UCase(Session("gs_DataProvider")) = "JET" Then
                lsSQL = "SELECT Client.ClientID + '||' + IIF(ISNULL(ClientCompany),'',ClientCompany) AS ID FROM Client "
                ' The employee join applies only when the skip flag is False, security is on and
                ' the user is not SUPERVISOR. It keeps clients that have a project whose ProjectID
                ' appears in the user's EmployeeControl rows with ControlType 1.
                If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    lsSQL = lsSQL & "INNER JOIN (SELECT DISTINCT Project.CLIENTID FROM Project INNER JOIN "
                    lsSQL = lsSQL & "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    lsSQL = lsSQL & "EmployeeControl.EmployeeID = '" & ff_SqlText(Session("gs_UserID")) & "') EC2 "
                    lsSQL = lsSQL & "ON Project.ProjectID = EC2.ControlID) EC "
                    lsSQL = lsSQL & "ON Client.ClientID = EC.ClientID "
                End If
                lsSQL = lsSQL & " WHERE Status <> 'InActive' ORDER BY Client.ClientID;"
            Else
                lsSQL = "SELECT Client.ClientID + '||' + ISNULL(ClientCompany,'') AS ID FROM Client "
                If Session("giClient_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR" Then
                    lsSQL = lsSQL & "INNER JOIN (SELECT DISTINCT Project.CLIENTID FROM Project INNER JOIN "
                    lsSQL = lsSQL & "(SELECT ControlID FROM EmployeeControl WHERE ControlType =1 AND "
                    lsSQL = lsSQL & "EmployeeControl.EmployeeID = '" & ff_SqlText(Session("gs_UserID")) & "') EC2 "
                    lsSQL = lsSQL & "ON Project.ProjectID = EC2.ControlID) EC "
                    lsSQL = lsSQL & "ON Client.ClientID = EC.ClientID "
                End If
                lsSQL = lsSQL & " WHERE Status <> 'InActive' ORDER BY Client.ClientID;"
            End If

            ' This local dt hides the page's dt field, so the grid table is not touched.
            Dim dt As DataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), lsSQL, 1, 10, Session("MaximumRecords"), True)
            Session("cClientTableAjax") = dt


        Catch ex As Exception
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' Update follows the permission flag, except in New mode, where it is always off.
    ''' </summary>
    Private Sub fp_ImplementClientSecurityClientGeneral()
        cmdUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
        lnkUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
        If CStr(Session("ClientConMode") & "") = "New" Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If

    End Sub

    Private Sub fp_MacSettingsClientGeneral()

    End Sub

    ''' <summary>
    ''' These labels are filled from session values set by fp_GetClientCustomLabel, which defaults
    ''' them to "State" and "Zip". A colon is appended, so a caption such as "Province" shows as
    ''' "Province:".
    ''' </summary>
    Private Sub fp_DisplayCustomLabelsClientGeneral()
        Try
            If Trim(CStr(Session("ClientCon_CustomLabel_6") & "")) <> "" Then
                lblClientState.Text = CStr(Session("ClientCon_CustomLabel_6") & ":")
            End If
            If Trim(CStr(Session("ClientCon_CustomLabel_7") & "")) <> "" Then
                lblClientZip.Text = CStr(Session("ClientCon_CustomLabel_7") & ":")
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Applies button rules for the current mode. Edit allows Update, if permitted, and blocks
    ''' Save. New allows Save, if permitted, and blocks Update. An empty mode changes nothing.
    ''' </summary>
    Private Sub fp_HideShowControlsClientGeneral()
        Try
            If CStr(Session("ClientConMode") & "") = "Edit" Or CStr(Session("ClientConMode") & "") = "New" Then
                If CStr(Session("ClientConMode") & "") = "Edit" Then
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                    cmdUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
                    lnkUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
                Else
                    cmdSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
                    lnkSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Called from Page_PreRender on every request. Attributes.Add replaces any value under the
    ''' same key, so running it again does not stack handlers.
    ''' </summary>
    Private Sub fp_ControlAttributesClientGeneral()
        txtMI.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtLastName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCliCo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCliDeptt.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCliTitle.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCliSt.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtStreet2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCliCity.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCliState.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        ' The masks found here are stored in session. fp_ProcessSessionVariables reads them when
        ' formatting loaded numbers, so formatting uses the values stored by the last PreRender
        ' that ran.
        Session("CliCon_ZipPhPassd") = gf_chkMask("Client Contact", "Zip")

        ' When gf_SetMaskAttributes returns False, the box falls back to the checkPhoneFax
        ' keypress filter. The same pattern repeats for each phone, fax and pager field below.
        If Not gf_SetMaskAttributes(txtCliZip, Session("CliCon_ZipPhPassd")) Then
            txtCliZip.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        Session("WorkPhPassd") = gf_chkMask("Client Contact", "Work Phone")

        If Not gf_SetMaskAttributes(TxtCliWork, Session("WorkPhPassd")) Then
            TxtCliWork.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        txtExt.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        Session("HomePhPassd") = gf_chkMask("Client Contact", "Home Phone")

        If Not gf_SetMaskAttributes(txtCliHomePhone, Session("HomePhPassd")) Then
            txtCliHomePhone.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        Session("WorkFaxPassd") = gf_chkMask("Client Contact", "Work Fax")
        If Not gf_SetMaskAttributes(txtFax, Session("WorkFaxPassd")) Then
            txtFax.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        Session("MobilePhPassd") = gf_chkMask("Client Contact", "Mobile")

        If Not gf_SetMaskAttributes(txtCliMobile, Session("MobilePhPassd")) Then
            txtCliMobile.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        Session("HomeFaxPassd") = gf_chkMask("Client Contact", "Home Fax")
        If Not gf_SetMaskAttributes(TxtCliHomeFax, Session("HomeFaxPassd")) Then
            TxtCliHomeFax.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If

        ' Double-click and blur both call validateEmail, with true and false respectively.
        ' Keypress may open the mail client, and the hover handlers only change the cursor.
        txtCliEmail.Attributes.Add("ondblclick", "javascript:validateEmail(this,true)")
        txtCliEmail.Attributes.Add("onblur", "javascript:validateEmail(this,false)")
        txtCliEmail.Attributes.Add("onkeypress", "javascript:return OpenDefaultEmailClient(this,event)")
        txtCliEmail.Attributes.Add("onmouseover", "this.style.cursor='hand'")
        txtCliEmail.Attributes.Add("onmouseout", "this.style.cursor='default'")


        Session("CliCon_PagerPhPassd") = gf_chkMask("Client Contact", "Pager")

        If Not gf_SetMaskAttributes(TxtCliPager, Session("CliCon_PagerPhPassd")) Then
            TxtCliPager.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        End If
        txtCliConID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCliConID.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")


        txtCliMemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' The browser confirm returns false on Cancel, which stops the postback, so fp_DeleteCP
        ' only runs after the user agrees.
        cmdDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You Want To Delete The Selected Row ?');")

        lnkDelete.Attributes.Add("onclick", "javascript:  return confirm('Are You  Sure You  Want To Delete The Selected Row ?');")


        ' Typing a value that contains "[" empties the box before the item lookup runs.
        txtcClientID.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")


        txtcClientID.Attributes.Add("autocomplete", "off")

        txtcClientID.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtcClientID')")
        ' Hidden2 is set to 1 by the list button below. When focus returns to the client box with
        ' that flag set, a postback is raised from txtcClientID so that txtcClientID_TextChanged
        ' can load the picked client's contacts.
        txtcClientID.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtcClientID','');")
        ' Session("giClient_SkipEmployeeControl") is passed to the list window in the URL, so the
        ' pop-up list can apply the same employee restriction as fp_FillClientIDS.
        imgListCli.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=0&reqtextbxName=txtcClientID&flts=false&ShowActiveClientsOnly=yes&SkipEmployeeControl=" & Session("giClient_SkipEmployeeControl") & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();document.getElementById('Hidden2').value=1;")
        imgListCli.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListCli.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

    End Sub

#End Region
#Region "Client Account"

    Private Sub fp_MacSettingsClientAccount()

    End Sub


    Private Sub fp_CopySessionVariables()
        Try

        Catch ex As Exception
        End Try
    End Sub

#End Region
#Region "Client General Details"

    ''' <summary>
    ''' On the first request this sets Update from the permission flag and applies field widths. Any
    ''' exception is rethrown, unlike the other loaders, which swallow theirs.
    ''' </summary>
    Private Sub fp_ClientDetailsLoad()

        Try
            If Page.IsPostBack = False Then


                cmdUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
                lnkUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)


                fp_MacSettingsClientDetails()


            End If

        Catch ex As Exception
            Throw
        End Try


    End Sub


    Private Sub fp_MacSettingsClientDetails()


        'FIRST NAME
        txtFName.Style.Add("width", "230")

        'MIDDLE INITIAL
        txtMI.Style.Add("width", "35")

        'LAST NAME
        txtLastName.Style.Add("width", "230")

        'EXTENTION
        txtExt.Style.Add("width", "50")

        'SALUTATION
        ddClientSalute.Style.Add("width", "50")

    End Sub

#End Region
#Region "Client Security and Custom Labels"


    ''' <summary>
    ''' Reads the user's security string for this form into a byte array and turns positions 8 to 11
    ''' and 15 into session flags. With security off or a SUPERVISOR user, every flag keeps the
    ''' permissive default set first.
    ''' </summary>
    Private Sub fp_GetClientSecurity(ByVal UID As String)
        ' The array is declared with an upper bound of 16, so it holds 17 entries, indexes 0 to
        ' 16.
        Const MAX_SECURIY_ITEMS = 16
        Dim lsSecurityValueString As String
        Dim laSecurityArray(MAX_SECURIY_ITEMS) As Byte
        Dim lnDataIndex As Short
        Dim lnSecuritySettingItem As Short

        Try
            Session("AllowToUse_ClientCon") = True
            Session("AllowUpdate_ClientCon") = True
            Session("AllowDelete_ClientCon") = True
            Session("AllowAddNew_ClientCon") = True
            Session("giClient_SkipEmployeeControl") = True



            'INITIALIZE TO ALLOW KEY SECURITY ITEMS. THE NTH ITEM NUMBER CORRESPONDS TO THE
            'POSITION WITHIN THE SECURITY STRING
            'Init compare array
            For lnDataIndex = 0 To MAX_SECURIY_ITEMS
                ' Every slot starts at 1 (allowed), so any item missing from a short security
                ' string stays allowed.
                laSecurityArray(lnDataIndex) = CByte("1")
            Next

            If Session("gb_SecurityOn") = True And Not Session("gs_UserID").ToString.ToUpper = "SUPERVISOR" Then

                'GET THE SECURITY SETTING STRING FROM THE DATABASE
                lsSecurityValueString = gf_GetSecuritySettings(6, UID, CType(Session("cnGlobal"), OleDb.OleDbConnection), True)

                'ENSURE THAT THERE ARE NO TWO ADJACENT DELIMITERS
                lsSecurityValueString = lsSecurityValueString.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
                'INCASE FIRST CHAR IS "|", SKIP IT & START AFTER IT
                If Left(lsSecurityValueString, 1) = "|" Then
                    ' Mid takes Length-2 characters from position 2, so the characters kept are
                    ' those between the first and the last. For example, "|1|0|1|" becomes
                    ' "1|0|1".
                    lsSecurityValueString = Mid(lsSecurityValueString, 2, lsSecurityValueString.Length - 2)
                End If
                ' Items are single characters at even positions, with a delimiter at each odd
                ' position. For example, "1|0|1" gives item 0 = 1, item 1 = 0 and item 2 = 1.
                For lnDataIndex = 0 To CShort(Len(Trim(lsSecurityValueString)) - 1) Step 2
                    'ATTEMPT TO CONVERT CORRESPONDING DATA ITEM TO A BYTE VALUE
                    Try
                        ' The slot is first reset to 1 so that a failed conversion below leaves it
                        ' allowed. Items past index 16 fall outside the array, and the empty Catch
                        ' blocks skip them.
                        laSecurityArray(lnSecuritySettingItem) = CByte("1")
                    Catch
                        'DO NOTHING
                    End Try
                    'GET SECURITY SETTING
                    Try
                        ' CByte fails for a non-digit character. The failure is caught, so that
                        ' item keeps the 1 set just above.
                        laSecurityArray(lnSecuritySettingItem) = CByte(lsSecurityValueString.Substring(lnDataIndex, 1))
                    Catch
                        'DO NOTHING
                    End Try
                    'TRY THE NEXT DATA ITEM
                    lnSecuritySettingItem = CShort(lnSecuritySettingItem + 1)
                Next

                'EVALUATE ITEM ONE: ALLOW USER TO USE THIS FORM ?
                If laSecurityArray(8) = 0 Then
                    Session("AllowToUse_ClientCon") = False
                End If

                If Session("AllowToUse_ClientCon") = False Then
                    'DO NOT ALLOW USER TO CONTINUE. DIE HERE
                    MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                    ' Response.End throws a thread abort, which the outer Catch receives, so all
                    ' four permission flags are set to False before the request stops.
                    Response.End()
                End If


                'EVALUATE ITEM TWO: ALLOW USER TO UPDATE RECORDS ON THIS FORM?
                If laSecurityArray(9) = 0 Then
                    Session("AllowUpdate_ClientCon") = False
                End If


                'EVALUATE ITEM THREE: ALLOW USER TO DELETE RECORDS ON THIS FORM ?
                If laSecurityArray(10) = 0 Then
                    Session("AllowDelete_ClientCon") = False
                End If


                'EVALUATE ITEM FOUR: ALLOW USER TO INSERT RECORDS ON THIS FORM ?
                If laSecurityArray(11) = 0 Then
                    Session("AllowAddNew_ClientCon") = False
                End If


                ' With fewer than 5 paid users in TimeLockRegLic, the employee restriction is
                ' always skipped. Otherwise slot 15 decides, and any nonzero value skips it.
                If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                    Session("giClient_SkipEmployeeControl") = True
                Else
                    Session("giClient_SkipEmployeeControl") = laSecurityArray(15) <> 0
                End If
            End If
        Catch ex As Exception
            Session("AllowToUse_ClientCon") = False
            Session("AllowUpdate_ClientCon") = False
            Session("AllowDelete_ClientCon") = False
            Session("AllowAddNew_ClientCon") = False
        End Try


    End Sub


    ''' <summary>
    ''' Maps the permission flags onto the toolbar. New, Save and Clone follow the add-new flag, and
    ''' Delete follows the delete flag.
    ''' </summary>
    Private Sub fp_ImplementClientSecurity()


        Try


            cmdNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmdSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmdDelete.Enabled = CType(Session("AllowDelete_ClientCon"), Boolean)
            lnkDelete.Enabled = CType(Session("AllowDelete_ClientCon"), Boolean)
            cmdClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Fills the Client ID and Company captions from session labels. It also sets State and Zip
    ''' defaults and then overrides them with CustomLabel rows for the "Client Contact" table.
    ''' </summary>
    Private Sub fp_GetClientCustomLabel()
        '*****************************************************************************
        '
        '   MODULE  : fp_GetClientCustomLabel
        '   PURPOSE : Load the custom label table and put the captions into the labels
        '
        '*****************************************************************************
        Dim lrsLabelExist As OleDb.OleDbDataReader = Nothing
        Dim lscmdBuild As OleDb.OleDbCommand = Nothing
        Dim lsSql As String = String.Empty

        Try
            If CStr(Session("Client_CustomLabel") & "") <> "" Then
                LbLClient.Text = CStr(Session("Client_CustomLabel") & " ID:")
            End If

            If CStr(Session("CompanyCustomLabel") & "") <> "" Then
                lblCompany.Text = CStr(Session("CompanyCustomLabel") & ":")
            End If

            ' Defaults are set before the query, so they survive when the CustomLabel table has no
            ' rows, when the query fails or when a caption is null.
            Session("ClientCon_CustomLabel_6") = "State"

            Session("ClientCon_CustomLabel_7") = "Zip"

            lsSql = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType FROM CustomLabel " & _
                "WHERE cTableName = 'Client Contact'"
            lscmdBuild = New OleDb.OleDbCommand(lsSql, CType(Session("cnGlobal"), OleDb.OleDbConnection))

            Try
                lrsLabelExist = lscmdBuild.ExecuteReader

                Do While lrsLabelExist.Read
                    ' Field names are compared in upper case, so "State Label" and "STATE LABEL"
                    ' both match. If several rows match, the last one read wins.
                    Select Case CStr(lrsLabelExist.Item("cFieldName")).ToUpper
                        Case "STATE LABEL"
                            If Not (IsDBNull(lrsLabelExist.Item("cFieldCaption"))) Then
                                Session("ClientCon_CustomLabel_6") = lrsLabelExist.Item("cFieldCaption")
                            End If
                        Case "ZIP LABEL"
                            If Not (IsDBNull(lrsLabelExist.Item("cFieldCaption"))) Then
                                Session("ClientCon_CustomLabel_7") = lrsLabelExist.Item("cFieldCaption")
                            End If
                    End Select
                Loop
            Catch ex As Exception
            Finally
                If lrsLabelExist IsNot Nothing Then lrsLabelExist.Close()
                lrsLabelExist = Nothing

                lscmdBuild.Dispose()
                lscmdBuild = Nothing

                lsSql = Nothing
            End Try

        Catch ex As Exception
        End Try
    End Sub

#End Region
#Region "Client Hide Show Control"

    ''' <summary>
    ''' Starting state for the first request. Save and Update are off until fp_CheckMode or a later
    ''' handler picks a mode. Clone follows the add-new flag.
    ''' </summary>
    Private Sub fp_HideShowControls()
        Try
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)

        Catch ex As Exception
        End Try
    End Sub

#End Region
#Region "Client Attributes"

    ''' <summary>
    ''' Called in PreRender after all event handlers, so the main-contact checkbox reflects the mode
    ''' those handlers left in session.
    ''' </summary>
    Private Sub fp_ControlAttributes()


        'CLONE
        lnkClone.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Client/ClientContactClone.aspx','ClientContactClone','status=0,top=300,left=250,toolbar=0,height=280,scrollbars=0,resizable=0, width=405'); Nwnd.focus();")
        cmdClone.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Client/ClientContactClone.aspx','ClientContactClone','status=0,top=300,left=250,toolbar=0,height=280,scrollbars=0,resizable=0, width=405'); Nwnd.focus();return false;")


        'HELP
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/master_information/client_contact.htm',false);return false;")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/master_information/client_contact.htm',false)")

        'SEARCH
        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFind.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")

        'CLOSE
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")


        'NEW
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        'SAVE
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        'PRINT
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

        ' This flag is posted with the next request and read in fp_ClientGeneralLoad, so the print
        ' postback does not move focus away from the report window.
        cmdPrint.Attributes.Add("onclick", "javascript: document.getElementById('HdnChkReportWinFocus').value=1;")
        lnkPrint.Attributes.Add("onclick", "javascript: document.getElementById('HdnChkReportWinFocus').value=1;")

        'UPDATE
        If CStr(Session("ClientConMode")) = "Edit" Then
            chkCliMainContact.Attributes.Add("onclick", "javascript:chkclientContactIsMain()")
            chkCliMainContact.Enabled = True
        Else
            chkCliMainContact.Attributes.Remove("onclick")
            chkCliMainContact.Enabled = False

        End If

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")

        'DELETE
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        'PRINT
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

        'CANCEL
        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")

        'CLONE
        cmdClone.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cloneglow.gif')")
        cmdClone.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/clone.gif')")

        'HELP
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

    End Sub
#End Region
#Region "Client Grid"

    ''' <summary>
    ''' Counts the contacts of MainClientID for the virtual item count and rebuilds the select and
    ''' full SQL in session. It then fetches one page and binds it. Any error shows an alert and
    ''' leaves the grid as it was.
    ''' </summary>
    Sub fp_PopulateClientGrid(Optional ByVal PageNumber As Integer = 0, Optional ByVal NotAllRows As Boolean = False)

        Dim ds As New DataSet
        Dim lscmdBuild As OleDb.OleDbCommand
        Dim RecordCount As Integer
        Dim lsSql As String
        Dim lsOrderBy As String

        Try


            ' Both branches assign the given page, so page 0 and any other page are set the same
            ' way.
            If PageNumber = 0 Then
                gridClientContact.CurrentPageIndex = 0
            Else
                gridClientContact.CurrentPageIndex = PageNumber
            End If

            ' ddRows holds the rows-per-page value. It also goes to gf_GetDataTable below, so the
            ' grid and the fetch use the same size.
            gridClientContact.PageSize = CInt(ddRows.SelectedValue)


            lscmdBuild = New OleDb.OleDbCommand("SELECT COUNT(*) FROM ClientContact WHERE ClientID=?;", CType(Session("cnGlobal"), OleDb.OleDbConnection))
            lscmdBuild.Parameters.AddWithValue("ClientID", CStr(Session("MainClientID") & ""))

            ' ExecuteScalar runs twice, once for the DBNull test and once for the value. A DBNull
            ' count is treated as 1.
            If Not IsDBNull(lscmdBuild.ExecuteScalar) Then
                RecordCount = CType(lscmdBuild.ExecuteScalar(), Integer)
            Else
                RecordCount = 1
            End If
            lscmdBuild.Dispose()


            ' VirtualItemCount lets the grid show pager links for every matching row while only
            ' one page of data is bound. For example, 45 contacts at 10 rows per page give 5
            ' pages.
            gridClientContact.VirtualItemCount = RecordCount


            ' The grid stays visible in both cases. With no contacts it is only disabled.
            If RecordCount > 0 Then
                gridClientContact.Visible = True
                gridClientContact.Enabled = True
            Else
                gridClientContact.Enabled = False
                gridClientContact.Visible = True
            End If

            ' ff_SqlText doubles quotes in the client ID, so "O'Neil" is written as 'O''Neil'.
            lsSql = "SELECT Clientcontact.CliConID,Clientcontact.CliConCompany,Clientcontact.CliconFName," & _
         "Clientcontact.CliConLName,Clientcontact.CliConMain FROM Clientcontact " & _
           "Where ClientID = '" & ff_SqlText(Session("MainClientID")) & "'"

            ' The bare select is kept in session so the sort and find handlers can rebuild the SQL
            ' with their own WHERE and ORDER BY parts.
            Session("fs_ClieConSelect") = lsSql

            ' The page-load setting always starts with "ORDER BY", so this LastUpdated fallback is
            ' used only when that session value is empty.
            If Session("fs_ClieConOrderBy") <> "" Then
                lsOrderBy = CStr(Session("fs_ClieConOrderBy"))
            Else
                lsOrderBy = " ORDER BY LastUpdated DESC"
            End If


            ' fs_ClieConWhere is not part of this SQL, so refilling here shows every contact of
            ' the client even when a find filter is still stored in session.
            Session("fs_CliesConSQL") = lsSql & lsOrderBy & ";"

            ' The two calls differ only in the last argument passed to gf_GetDataTable. The update
            ' handlers ask for the NotAllRows form.
            If NotAllRows Then
                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), CStr(Session("fs_CliesConSQL")), CType(PageNumber, Short), CType(ddRows.SelectedValue, Short), fs_MaxRecords, False)
            Else
                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), CStr(Session("fs_CliesConSQL")), CType(PageNumber, Short), CType(ddRows.SelectedValue, Short), fs_MaxRecords, True)
            End If
            BindGrid(gridClientContact, dt)


        Catch Ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Grid Error", "<script language=Javascript> alert('The contact list could not be loaded.'); </script>")
        Finally
            lsSql = Nothing
            lsOrderBy = Nothing

            RecordCount = Nothing
            ds.Dispose()
            ds = Nothing
        End Try

    End Sub


    Protected Sub gridClient_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridClientContact.ItemDataBound


    End Sub

    ''' <summary>
    ''' Rebinds the requested page from the stored SQL, so the current sort and any find filter stay
    ''' in effect. It then loads the first row of the new page into the form.
    ''' </summary>
    Private Sub gridClient_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridClientContact.PageIndexChanged

        Try

            gridClientContact.CurrentPageIndex = e.NewPageIndex

            Session("clieCon_PageNumber") = e.NewPageIndex

            ' The page number is also kept in Session("clieCon_PageNumber"). The limit comes from
            ' Session("MaximumRecords") rather than fs_MaxRecords.
            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), CStr(Session("fs_CliesConSQL")), CType(e.NewPageIndex, Short), CType(ddRows.SelectedValue, Short), CInt(Session("MaximumRecords")), False)
            BindGrid(gridClientContact, dt)

            SetGridEditMode()


        Catch
            'do nothing
        End Try
    End Sub


    ''' <summary>
    ''' A new page size restarts at page 0. Selection is cleared and then set to row 0 again by
    ''' SetGridEditMode, which also loads that row.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        Try

            gridClientContact.CurrentPageIndex = 0
            gridClientContact.PageSize = CInt(ddRows.SelectedValue)

            fp_PopulateClientGrid(gridClientContact.CurrentPageIndex)
            gridClientContact.SelectedIndex = -1


            SetGridEditMode()

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Clicking the same column twice flips its direction. For example, CliConLName gives
    ''' "CliConLName ASC" and then "CliConLName DESC". A different column always starts with ASC.
    ''' </summary>
    Private Sub gridClient_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridClientContact.SortCommand

        Dim lsOrderBy As String


        Try

            If Session("fs_ClieConLastSortField") = e.SortExpression.ToString() Then
                If Session("fs_ClieConLastSortOrder") = "ASC" Then
                    lsOrderBy = e.SortExpression.ToString() & " DESC"
                    Session("fs_ClieConLastSortOrder") = "DESC"
                Else
                    lsOrderBy = e.SortExpression.ToString() & " ASC"
                    Session("fs_ClieConLastSortOrder") = "ASC"
                End If
            Else
                lsOrderBy = e.SortExpression.ToString() & " ASC"
                Session("fs_ClieConLastSortOrder") = "ASC"
            End If

            ' The sort column is also the column FindID searches, and the Find button caption is
            ' set here to match it. Unknown columns fall back to the ID caption.
            Session("ClieConSortField") = e.SortExpression.ToString

            Select Case CStr(Session("ClieConSortField"))
                Case "CliConCompany"
                    cmdFind.Text = "Find Company"
                Case "CliConLName"
                    cmdFind.Text = "Find LastName"
                Case "CliConFName"
                    cmdFind.Text = "Find FirstName"
                Case Else
                    cmdFind.Text = "Find ID"
            End Select
            Session("fs_ClieConOrderBy") = " ORDER BY " & lsOrderBy

            ' The stored find filter is kept between the select and the new ORDER BY, so sorting
            ' does not drop an active search.
            Session("fs_CliesConSQL") = Session("fs_ClieConSelect") & Session("fs_ClieConWhere") & _
              Session("fs_ClieConOrderBy") & ";"

            dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), CStr(Session("fs_CliesConSQL")), CType(gridClientContact.CurrentPageIndex, Short), CType(ddRows.SelectedValue, Short), CInt(Session("MaximumRecords")), False)

            ' If the filtered sort returns nothing on the current page, the query is rebuilt
            ' without the filter and fetched again.
            If dt.Rows.Count = 0 Then
                Session("fs_CliesConSQL") = Session("fs_ClieConSelect") & Session("fs_ClieConOrderBy") & ";"

                dt = Nothing

                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), CStr(Session("fs_CliesConSQL")), CType(gridClientContact.CurrentPageIndex, Short), CType(ddRows.SelectedValue, Short), CInt(Session("MaximumRecords")), False)

            End If

            BindGrid(gridClientContact, dt)

            Session("fs_ClieConLastSortField") = e.SortExpression.ToString

            gridClientContact.SelectedIndex = -1

            ' Only the column and direction are saved, without "ORDER BY". Page_Load adds that
            ' prefix back on the next first load.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), _
            "CLIENTC_GRID_SORTFLD", lsOrderBy, True, Session("gs_UserID").ToUpper)

            SetGridEditMode()
        Catch

        End Try

        ' SetGridEditMode sets the mode to "Edit" when it loads the first row, and this line
        ' resets it to empty after the sort.
        Session("ClientConMode") = ""

    End Sub


    ''' <summary>
    ''' Loads the clicked row into the form and sets the toolbar for editing an existing contact.
    ''' Delete, Clone and Update follow their permission flags.
    ''' </summary>
    Private Sub gridClient_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridClientContact.SelectedIndexChanged
        Dim lsCliConID As String

        Try


            cmdDelete.Enabled = CType(Session("AllowDelete_ClientCon"), Boolean)
            lnkDelete.Enabled = CType(Session("AllowDelete_ClientCon"), Boolean)
            cmdClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdNew.Enabled = True
            lnkNew.Enabled = True
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
            lnkUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)


            ' Cell 1 holds the contact ID. SetGridEditMode, fp_setSelectedIndex and the update
            ' handlers read the same cell.
            lsCliConID = gridClientContact.SelectedItem.Cells(1).Text
            Session("ClientConMode") = ""
            ' The mode is cleared first. fp_ProcessSessionVariables then sets it to "Edit" and
            ' stores the contact and client IDs once the row is read.
            fp_ProcessSessionVariables(True, True, lsCliConID)

            Try

            Catch Ex As Exception
            End Try

            txtCliConID.Enabled = False
            txtCliCo.Focus()


        Catch Ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Returns the index of the row whose cell 1 equals CliID, scanning grdpagesize rows. When
    ''' nothing matches it returns 0, which is the same as a match on the first row.
    ''' </summary>
    Function fp_setSelectedIndex(ByVal grdpagesize As Integer, ByVal CliID As String) As Integer
        Dim ii As Integer
        Dim retnum As Integer
        For ii = 0 To grdpagesize - 1
            If CliID = gridClientContact.Items(ii).Cells(1).Text Then
                retnum = ii
                Exit For
            End If
        Next
        Return retnum

    End Function


#End Region
#Region "Client ToolStrips"

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click

        fp_ClickNew()

    End Sub

    ''' <summary>
    ''' Switches the form to New mode. It clears the fields and, when a client ID is entered,
    ''' pre-fills the company and address from that client. The toolbar allows only Save, if
    ''' permitted, and Cancel.
    ''' </summary>
    Private Sub fp_ClickNew()
        Try

            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkSave.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdClone.Enabled = False
            lnkClone.Enabled = False
            cmdNew.Enabled = False
            lnkNew.Enabled = False

            ' The mode must be "New" before fp_ProcessSessionVariables runs, because that is what
            ' makes it read the Client row instead of a contact.
            Session("ClientConMode") = "New"
            fp_ProcessSessionVariables(True)

            Session("mClientID") = ""

            txtCliConID.Enabled = True

            If Not txtcClientID.Text = "" Then
                txtCliConID.Focus()
            Else
                txtcClientID.Focus()
            End If


            ' Clearing the selection makes the update handlers' SelectedItem check fail, so they
            ' do nothing more while no row is selected.
            gridClientContact.SelectedIndex = -1

        Catch ex As Exception
        End Try

    End Sub

    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click

        fp_ClickNew()

    End Sub


    ''' <summary>
    ''' On Error Resume Next lets the logout script be registered even if clearing the table fails.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        '******************************************************************************
        'PURPOSE : Navigate to Login Page
        '******************************************************************************
        On Error Resume Next

        dt = Nothing

        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Page), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub


    Private Sub fp_KillSessionVariables()

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteCP()
    End Sub

    ''' <summary>
    ''' Deletes the contact whose ID was last loaded into Session("CliConID"), not the grid row
    ''' under the pointer. It logs the event and then always resets the toolbar and reloads through
    ''' fp_CancelCP.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim lnResult As Short = 0
        Dim lscmdBuild As OleDb.OleDbCommand = Nothing

        Try
            ' The code treats a result of 0 as success. Any other value skips the status message
            ' and the refill below.
            lnResult = gf_DeleteRecord(CStr(Session("CliConID")), "CliConID", "ClientContact", CStr(Session("gs_DataProvider")), CType(Session("cnGlobal"), OleDb.OleDbConnection))

            'KEEP TRACK OF THIS EVENT
            Try
                ' The log entry is written whatever the delete result. Its text is
                ' "ClientID:ContactID", for example "C001:JSMITH".
                WriteToEventLogFile(Session("gs_UserID").ToString, "Client Contact", "Delete", CStr(Session("MainClientID")) & ":" & CStr(Session("CliConID")))
            Catch ex As Exception
            End Try
            If lnResult = 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript>window.status='Data Deleted Successfully';</script>")
                fp_PopulateClientGrid()
                gridClientContact.SelectedIndex = -1
            End If

        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Delete Error", "<script language=Javascript> alert('The contact could not be deleted.'); </script>")
        Finally
            lscmdBuild = Nothing

            lnResult = Nothing
            Dim lnRowsAffected As Short = Nothing

            ' Running in Finally means the grid is refilled and the first remaining contact loaded
            ' even after a failed delete.
            fp_CancelCP()
        End Try

    End Sub

    ''' <summary>
    ''' Resets the toolbar after a delete and refills the grid from page 0. It then loads the first
    ''' row, which makes the form follow whatever contact now heads the list.
    ''' </summary>
    Sub fp_CancelCP()
        Try


            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdClone.Enabled = True
            lnkClone.Enabled = True
            cmdNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmdCancel.Enabled = False
            lnkCancel.Enabled = False


            fp_PopulateClientGrid()
            gridClientContact.SelectedIndex = -1


            SetGridEditMode()

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Refills the grid and reopens the first contact, or switches to New mode when the client has
    ''' none.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_PopulateClientGrid()
        If gridClientContact.Items.Count > 0 Then
            SetGridEditMode()
        Else
            fp_ClickNew()
        End If

        ' fp_ClickNew turns New off, so New is restored here from the permission flag after either
        ' branch.
        cmdNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
        lnkNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        ' Clearing the stored filter means later sorts no longer apply the last search.
        Session("fs_ClieConWhere") = ""
    End Sub

    ''' <summary>
    ''' Same steps as cmdCancel_Click, for the text-link version of the Cancel button.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_PopulateClientGrid()
        If gridClientContact.Items.Count > 0 Then
            SetGridEditMode()
        Else
            fp_ClickNew()
        End If

        cmdNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
        lnkNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        Session("fs_ClieConWhere") = ""
    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteCP()
    End Sub

    Private Sub fp_GetClientsAddressDetails()

    End Sub

    ''' <summary>
    ''' Loads one row into the form. With pDoFlood it loads the ClientContact row for pID and
    ''' switches to Edit mode. In New mode with a client ID it loads the Client row's company and
    ''' address as defaults. pDoReset clears the panel first.
    ''' </summary>
    Private Sub fp_ProcessSessionVariables(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")
        '******************************************************************************
        'PURPOSE : Process Session Variables
        '******************************************************************************
        Dim lrsSqlRcdSet As OleDb.OleDbDataReader = Nothing
        Dim lscmdBuild As OleDb.OleDbCommand = Nothing
        Dim lsSql As String = String.Empty
        Dim lsParam As String = String.Empty

        Dim lsCliCo As String = String.Empty
        Dim lsCliStr As String = String.Empty
        Dim lsCliStr2 As String = String.Empty
        Dim lsMemo As String = String.Empty

        'CHECK WHETHER TO CLEAR THE CONTROLS OR NOT
        If pDoReset Then
            ClearAllPanelControls()
        End If

        Try

            'bind specific data to controls
            If CStr(Session("ClientConMode")) = "New" And Not txtcClientID.Text = "" Then
                lsSql = "SELECT * FROM Client WHERE ClientID = ?;"
                lsParam = Me.txtcClientID.Text
            End If

            If pDoFlood Then
                lsSql = "SELECT * FROM ClientContact WHERE CliConID = ?;"
                lsParam = pID
            End If


            ' Both queries take a single ? parameter. OleDb matches parameters by position, so the
            ' name "ID" does not need to match the column.
            lscmdBuild = New OleDb.OleDbCommand(lsSql, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            lscmdBuild.Parameters.AddWithValue("ID", lsParam & "")
            lrsSqlRcdSet = lscmdBuild.ExecuteReader

            If lrsSqlRcdSet.HasRows Then
                Do While lrsSqlRcdSet.Read
                    ' In New mode only the company and address fields are filled. The contact ID
                    ' and names stay blank for the user to enter.
                    If CStr(Session("ClientConMode")) = "New" Then
                        txtCliCo.Text = CStr(lrsSqlRcdSet.Item("ClientCompany") & "")
                        txtCliSt.Text = CStr(lrsSqlRcdSet.Item("ClientStreet") & "")
                        txtStreet2.Text = CStr(lrsSqlRcdSet.Item("Clientstreet2") & "")
                        txtCliCity.Text = CStr(lrsSqlRcdSet.Item("ClientCity") & "")
                        txtCliState.Text = CStr(lrsSqlRcdSet.Item("ClientState") & "")
                        txtCliZip.Text = CStr(lrsSqlRcdSet.Item("ClientZip") & "")

                    End If

                    If pDoFlood AndAlso pID <> "" Then

                        ' Loading a contact fixes the state fp_Update depends on: the Edit mode,
                        ' the owning client in mClientID and the key in CliConID.
                        Session("ClientConMode") = "Edit"
                        Session("mClientID") = CStr(lrsSqlRcdSet.Item("ClientID") & "")
                        Session("CliConID") = CStr(lrsSqlRcdSet.Item("CliConID") & "")
                        txtCliConID.Text = CStr(lrsSqlRcdSet.Item("CliConID") & "")

                        txtCliCo.Text = CStr(lrsSqlRcdSet.Item("CliConCompany") & "")

                        txtCliSt.Text = CStr(lrsSqlRcdSet.Item("CliConStreet") & "")
                        txtStreet2.Text = CStr(lrsSqlRcdSet.Item("CliConStreet2") & "")
                        txtCliCity.Text = CStr(lrsSqlRcdSet.Item("CliConCity") & "")
                        txtCliState.Text = CStr(lrsSqlRcdSet.Item("CliConState") & "")
                        ' Stored numbers are formatted with the masks cached in session by
                        ' fp_ControlAttributesClientGeneral. gf_CleanPhoneNumber is applied before
                        ' writing them back.
                        txtCliZip.Text = gf_FormatPhoneNumber2(CStr(lrsSqlRcdSet.Item("CliConZip") & ""), CStr(Session("CliCon_ZipPhPassd")))
                        txtCliDeptt.Text = CStr(lrsSqlRcdSet.Item("CliConDept") & "")
                        txtCliTitle.Text = CStr(lrsSqlRcdSet.Item("CliConTitle") & "")
                        TxtCliWork.Text = gf_FormatPhoneNumber2(CStr(lrsSqlRcdSet.Item("CliConWPhone") & ""), CStr(Session("WorkPhPassd")))
                        txtCliMobile.Text = gf_FormatPhoneNumber2(CStr(lrsSqlRcdSet.Item("CliConMobile") & ""), CStr(Session("MobilePhPassd")))
                        TxtCliHomeFax.Text = gf_FormatPhoneNumber2(CStr(lrsSqlRcdSet.Item("CliConHFax") & ""), CStr(Session("HomeFaxPassd")))
                        TxtCliPager.Text = gf_FormatPhoneNumber2(CStr(lrsSqlRcdSet.Item("CliConPager") & ""), CStr(Session("CliCon_PagerPhPassd")))

                        txtFax.Text = gf_FormatPhoneNumber2(CStr(lrsSqlRcdSet.Item("CliConWFax") & ""), CStr(Session("WorkFaxPassd")))

                        txtCliEmail.Text = CStr(lrsSqlRcdSet.Item("CliConEmail") & "")

                        ' CInt(True) is -1 in VB, so a main contact is stored as -1. A DBNull
                        ' value is read as "0", which converts to False when assigned to Checked.
                        chkCliMainContact.Checked = IIf(IsDBNull(lrsSqlRcdSet.Item("CliConMain")), "0", lrsSqlRcdSet.Item("CliConMain"))
                        ' This remembers whether the loaded contact was already the main contact.
                        ' fp_Update reads it to decide whether to copy names and phones to the
                        ' Client row, then resets it.
                        Session("IsMainContact") = chkCliMainContact.Checked


                        ' The memo is converted from RTF only when non-empty. Otherwise the box
                        ' keeps the empty text set by ClearAllPanelControls.
                        lsMemo = CStr(lrsSqlRcdSet.Item("CliConMemo") & "")
                        If lsMemo.Length > 0 Then
                            txtCliMemo.Text = CRTF2Text(lsMemo)
                        End If


                        ' gf_HandleMissingComboItem is called with the same cleaned salutation
                        ' before SelectedValue is set. An empty salutation skips that call, and
                        ' the list is set to the empty value.
                        If CStr(lrsSqlRcdSet.Item("CliConSalt") & "") <> "" Then
                            gf_HandleMissingComboItem(ddClientSalute, gf_CleanString(lrsSqlRcdSet.Item("CliConSalt").ToString))
                        End If
                        ddClientSalute.SelectedValue = gf_CleanString(lrsSqlRcdSet.Item("CliConSalt").ToString) & ""

                        txtFName.Text = CStr(lrsSqlRcdSet.Item("CliConFName") & "")
                        txtMI.Text = CStr(lrsSqlRcdSet.Item("CliConMI") & "")
                        txtLastName.Text = CStr(lrsSqlRcdSet.Item("CliConLName") & "")

                        txtCliHomePhone.Text = gf_FormatPhoneNumber2(CStr(lrsSqlRcdSet.Item("CliConHPhone") & ""), CStr(Session("HomePhPassd")))

                        txtExt.Text = CStr(lrsSqlRcdSet.Item("CliConExt") & "")
                    End If

                Loop
            Else
                ' When no row comes back, the ID box is opened for typing a new contact ID.
                txtCliConID.Enabled = True
                txtCliConID.Focus()
            End If
            lrsSqlRcdSet.Close()
            lrsSqlRcdSet = Nothing

        Catch ex As Exception
        Finally
            If Not (lrsSqlRcdSet Is Nothing) Then
                lrsSqlRcdSet.Close()
                lrsSqlRcdSet = Nothing
            End If
            lscmdBuild = Nothing
            lsSql = Nothing

            lsCliCo = Nothing
            lsCliStr = Nothing
            lsCliStr2 = Nothing
            lsMemo = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Resets every editable field and the main-contact flag. It does not change the mode or the
    ''' session IDs.
    ''' </summary>
    Sub ClearAllPanelControls()
        txtCliConID.Text = ""
        txtCliCo.Text = ""
        txtCliSt.Text = ""
        txtStreet2.Text = ""
        txtCliCity.Text = ""
        txtCliState.Text = ""
        txtCliZip.Text = ""


        txtFax.Text = ""
        txtCliEmail.Text = ""
        txtCliMemo.Text = ""
        ddClientSalute.SelectedValue = ""
        txtFName.Text = ""
        txtMI.Text = ""
        txtLastName.Text = ""
        txtCliHomePhone.Text = ""
        txtFax.Text = ""
        txtExt.Text = ""
        txtCliDeptt.Text = ""
        txtCliTitle.Text = ""
        TxtCliWork.Text = ""
        txtCliMobile.Text = ""
        TxtCliHomeFax.Text = ""
        TxtCliPager.Text = ""
        chkCliMainContact.Checked = False
    End Sub


    ''' <summary>
    ''' Inserts a new contact for MainClientID from the form fields after the required-field and
    ''' duplicate checks. It then logs the event, marks the new ID for the next postback and puts
    ''' the form back into New mode.
    ''' </summary>
    Private Sub fp_SaveRecord()


        Dim lsSQLClientCont As String = String.Empty
        Dim lsSql As String = String.Empty
        Dim lsClientConID As String = String.Empty
        Dim lsClientID As String = String.Empty

        Try

            If ff_RequiredFieldsExists() = False Then
                Exit Sub
            End If

            ' The duplicate check looks at CliConID across all clients, so the same contact ID
            ' cannot be reused under a different client.
            If ff_IsDuplicateClientID(txtCliConID.Text) = True Then
                Exit Sub
            End If


            ' WHERE 1 = 2 returns no rows, so Fill only loads the column schema. That gives an
            ' empty table with the right columns for NewRow, and lets the command builder generate
            ' the INSERT.
            lsSql = "SELECT ClientContact.* FROM ClientContact WHERE 1 = 2 ;"

            Dim lodapClient As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(lsSql, CType(Session("cnGlobal"), OleDb.OleDbConnection))

            Dim lodtClientContact As DataTable = New DataTable

            Dim lcbClientContact As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(lodapClient)

            lodapClient.Fill(lodtClientContact)

            Dim lodrClientContact As DataRow = lodtClientContact.NewRow

            ' mClientID is set to the owning client so a later main-contact update in fp_Update
            ' targets the right Client row.
            Session("mClientID") = Session("MainClientID")


            lodrClientContact.Item("ClientID") = Session("MainClientID")
            lodrClientContact.Item("CliConID") = txtCliConID.Text

            lodrClientContact.Item("CliConSalt") = ddClientSalute.SelectedValue
            lodrClientContact.Item("CliConFName") = txtFName.Text
            lodrClientContact.Item("CliConMI") = txtMI.Text
            lodrClientContact.Item("CliConLName") = txtLastName.Text

            lodrClientContact.Item("CliConCompany") = txtCliCo.Text

            lodrClientContact.Item("CliConDept") = txtCliDeptt.Text
            lodrClientContact.Item("CliConTitle") = txtCliTitle.Text

            lodrClientContact.Item("CliConStreet") = txtCliSt.Text
            lodrClientContact.Item("CliConStreet2") = txtStreet2.Text
            lodrClientContact.Item("CliConCity") = txtCliCity.Text
            lodrClientContact.Item("CliConState") = txtCliState.Text
            lodrClientContact.Item("CliConZip") = gf_CleanPhoneNumber(txtCliZip.Text)

            lodrClientContact.Item("CliConWPhone") = gf_CleanPhoneNumber(TxtCliWork.Text)
            lodrClientContact.Item("CliConExt") = txtExt.Text
            lodrClientContact.Item("CliConHPhone") = gf_CleanPhoneNumber(txtCliHomePhone.Text)
            lodrClientContact.Item("CliConWFax") = gf_CleanPhoneNumber(txtFax.Text)
            lodrClientContact.Item("CliConMobile") = gf_CleanPhoneNumber(txtCliMobile.Text)
            lodrClientContact.Item("CliConHFax") = gf_CleanPhoneNumber(TxtCliHomeFax.Text)

            lodrClientContact.Item("CliConEmail") = txtCliEmail.Text
            lodrClientContact.Item("CliConPager") = gf_CleanPhoneNumber(TxtCliPager.Text)
            lodrClientContact.Item("CliConMemo") = txtCliMemo.Text
            ' CInt of a checked box is -1 and of an unchecked box is 0, matching the CliConMain=-1
            ' test in fp_Update.
            lodrClientContact.Item("CliConMain") = CInt(chkCliMainContact.Checked)

            ' LastUpdated is the column fp_PopulateClientGrid sorts by, newest first, when no
            ' order is stored.
            lodrClientContact.Item("LastUpdated") = Now()

            lodtClientContact.Rows.Add(lodrClientContact)

            ' Update sends the single added row through the builder-generated INSERT. A constraint
            ' failure jumps to the error alert, and the log and status steps are skipped.
            lodapClient.Update(lodtClientContact)
            lodapClient.Dispose()
            lodapClient = Nothing

            lodtClientContact.Dispose()
            lodtClientContact = Nothing

            lcbClientContact.Dispose()
            lcbClientContact = Nothing

            'KEEP TRACK OF THIS EVENT
            Try
                mdlGProc.WriteToEventLogFile(Session("gs_UserID").ToString, "client Contact", "New", CStr(Session("MainClientID")) & ":" & txtCliConID.Text)

            Catch ex As Exception
            End Try

            ' Page_Load reads this on the next postback to refill the grid and untick the
            ' main-contact box.
            Session("NewCCloneConID") = txtCliConID.Text


            cmdUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
            lnkUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
            cmdSave.Enabled = False
            lnkSave.Enabled = False

            ' fp_ClickNew then clears the form and resets the buttons to the New layout, replacing
            ' the Update and Save settings just above. The mode is then cleared.
            fp_ClickNew()

            Session("ClientConMode") = ""


            Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Alert Message1", "<script language=Javascript>window.status='Data Saved Successfully.'; </script>")
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")


        Finally

            lsSQLClientCont = Nothing
            lsSql = Nothing
            lsClientConID = Nothing
            lsClientID = Nothing

        End Try

    End Sub


    ''' <summary>
    ''' Returns True when any contact already has the trimmed ID. In that case it also empties the
    ''' ID box and queues an alert naming the client that owns it.
    ''' </summary>
    Private Function ff_IsDuplicateClientID(ByVal NewClientConID As String) As Boolean

        Dim lsSql As String = "SELECT ClientID FROM Clientcontact WHERE CliConID=?"
        Dim CBuild As New OleDb.OleDbCommand(lsSql, CType(Session("cnGlobal"), OleDb.OleDbConnection))

        Try
            CBuild.Parameters.AddWithValue("CliConID", Trim(NewClientConID))

            ' ExecuteScalar gives Nothing only when no row matches. A matching row whose ClientID
            ' is null returns DBNull, which still counts as a duplicate.
            If Not (CBuild.ExecuteScalar Is Nothing) Then

                txtCliConID.Text = ""


                ' ExecuteScalar runs a second time to put the owning ClientID into the message.
                ' Single quotes in the custom label would end the JavaScript string early.
                Page.ClientScript.RegisterStartupScript(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate " & Session("ClientCon_CustomLabel") & " ID.\n" & Session("ClientCon_CustomLabel") & " ID must be a unique value.The same ContactID is\n already assigned to the Client[" & CBuild.ExecuteScalar & "]'); </script>")
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            Throw

        Finally
            CBuild.Dispose()
            CBuild = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Writes the form back to the loaded contact, keyed by Session("CliConID"). When the contact
    ''' is marked main, other main contacts of the same client are cleared first, and the contact's
    ''' names and phones are copied to the Client row.
    ''' </summary>
    Private Sub fp_Update()


        Dim strUpdateSQL As String = String.Empty
        Dim lsSql As String = String.Empty

        Dim lscmdBuild As OleDb.OleDbCommand = Nothing

        lscmdBuild = New OleDb.OleDbCommand
        lscmdBuild.Connection = CType(Session("cnGlobal"), OleDb.OleDbConnection)

        ' The command is created before this check, and the early Exit Sub leaves it undisposed
        ' because it is outside the Try.
        If txtcClientID.Text.Trim = "" Then
            Page.ClientScript.RegisterStartupScript(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('Client ID is a required field and cannot be left blank.'); </script>")
            Exit Sub
        End If


        Try

            ' When the box is ticked and Hidden1 is posted as 1, every contact of mClientID with
            ' CliConMain=-1 is set to 0. The saved contact then becomes the only main one. For
            ' example, if A was main and B is ticked, A becomes 0 and B becomes -1.
            If Me.chkCliMainContact.Checked = True And Request.Form("Hidden1") = 1 Then


                strUpdateSQL = "update ClientContact set CliConMain=0 where CliConMain=-1 AND ClientID = '" & ff_SqlText(Session("mClientID")) & "';"

                lscmdBuild.CommandText = strUpdateSQL
                lscmdBuild.ExecuteNonQuery()


            End If


            ' Text values go through gf_CleanString or ff_SqlText, numbers through
            ' gf_CleanPhoneNumber, and CliConMain is written as the bare number -1 or 0.
            strUpdateSQL = "UPDATE ClientContact SET "

            strUpdateSQL = strUpdateSQL & "CliConSalt = '" & ff_SqlText(ddClientSalute.SelectedValue) & "', "

            strUpdateSQL = strUpdateSQL & "CliConFName = '" & gf_CleanString(txtFName.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConMI = '" & gf_CleanString(txtMI.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConLName = '" & gf_CleanString(txtLastName.Text) & "', "


            strUpdateSQL = strUpdateSQL & "CliConCompany = '" & gf_CleanString(txtCliCo.Text) & "', "

            strUpdateSQL = strUpdateSQL & "CliConDept = '" & gf_CleanString(txtCliDeptt.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConTitle = '" & gf_CleanString(txtCliTitle.Text) & "', "

            strUpdateSQL = strUpdateSQL & "CliConStreet = '" & gf_CleanString(txtCliSt.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConStreet2 = '" & gf_CleanString(txtStreet2.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConCity = '" & gf_CleanString(txtCliCity.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConState = '" & gf_CleanString(txtCliState.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConZip = '" & gf_CleanPhoneNumber(txtCliZip.Text) & "', "

            strUpdateSQL = strUpdateSQL & "CliConWPhone  = '" & gf_CleanPhoneNumber(TxtCliWork.Text) & "', "

            strUpdateSQL = strUpdateSQL & "CliConExt  = '" & gf_CleanString(txtExt.Text) & "', "

            strUpdateSQL = strUpdateSQL & "CliConHPhone = '" & gf_CleanPhoneNumber(txtCliHomePhone.Text) & "', "

            strUpdateSQL = strUpdateSQL & "CliConWFax = '" & gf_CleanPhoneNumber(txtFax.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConMobile = '" & gf_CleanPhoneNumber(txtCliMobile.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConHFax = '" & gf_CleanPhoneNumber(TxtCliHomeFax.Text) & "', "

            strUpdateSQL = strUpdateSQL & "CliConEmail = '" & gf_CleanString(txtCliEmail.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConPager = '" & gf_CleanPhoneNumber(TxtCliPager.Text) & "', "
            strUpdateSQL = strUpdateSQL & "CliConMain = " & CInt(Me.chkCliMainContact.Checked) & ", "
            strUpdateSQL = strUpdateSQL & "CliConMemo = '" & ff_SqlText(Me.txtCliMemo.Text) & "' "

            ' Only CliConID is used as the key, which the duplicate check on insert keeps unique
            ' across clients.
            strUpdateSQL = strUpdateSQL & " WHERE CliConID = '" & ff_SqlText(Session("CliConID")) & "';"

            lscmdBuild.CommandText = strUpdateSQL

            ' The log entry and the Client copy happen only if at least one contact row changed.
            ' An unknown CliConID updates nothing and skips both.
            If lscmdBuild.ExecuteNonQuery > 0 Then


                'KEEP TRACK OF THIS EVENT
                Try

                    mdlGProc.WriteToEventLogFile(Session("gs_UserID").ToString, "Client Contact", "Modify", CStr(Session("MainClientID")) & ":" & Session("CliConID"))

                Catch ex As Exception
                End Try


                ' The Client row is updated when the contact was already main on load, or when
                ' Hidden1 is 1, and only while the box is ticked.
                If Me.chkCliMainContact.Checked = True And (CType(Session("IsMainContact"), Boolean) = True Or Request.Form("Hidden1") = 1) Then


                    strUpdateSQL = "UPDATE Client SET "

                    strUpdateSQL = strUpdateSQL & "ClientMainSalt = '" & ff_SqlText(ddClientSalute.SelectedValue) & "', "
                    strUpdateSQL = strUpdateSQL & "ClientFName = '" & gf_CleanString(txtFName.Text) & "', "
                    strUpdateSQL = strUpdateSQL & "ClientMI = '" & gf_CleanString(txtMI.Text) & "', "
                    strUpdateSQL = strUpdateSQL & "ClientLName = '" & gf_CleanString(txtLastName.Text) & "', "


                    strUpdateSQL = strUpdateSQL & "ClientMainPhone  = '" & gf_CleanPhoneNumber(TxtCliWork.Text) & "', "

                    strUpdateSQL = strUpdateSQL & "ClientMainExt  = '" & gf_CleanString(txtExt.Text) & "', "

                    strUpdateSQL = strUpdateSQL & "ClientMainFax = '" & gf_CleanPhoneNumber(txtFax.Text) & "', "

                    strUpdateSQL = strUpdateSQL & "MobileNumber = '" & gf_CleanPhoneNumber(txtCliMobile.Text) & "' "


                    strUpdateSQL = strUpdateSQL & " WHERE ClientID = '" & ff_SqlText(Session("mClientID")) & "';"

                    lscmdBuild.CommandText = strUpdateSQL
                    lscmdBuild.ExecuteNonQuery()


                End If


            End If
            ' Reset after every update attempt that gets this far, so the next update relies on
            ' the value set by the next load.
            Session("IsMainContact") = False
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript>window.status='Data Updated Successfully';</script>")
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while Updating data.' ); </script>")
        Finally
            strUpdateSQL = ""
            lsSql = ""

            lscmdBuild.Dispose()
            lscmdBuild = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Checks the client ID first and then the contact ID. Each failure queues its own alert and
    ''' returns False, so at most one alert is queued per call.
    ''' </summary>
    Private Function ff_RequiredFieldsExists() As Boolean

        If txtcClientID.Text.Trim = "" Then
            Page.ClientScript.RegisterStartupScript(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('ClientID cannot be Empty '); </script>")
            Return False
        End If

        If Trim(txtCliConID.Text) = "" Then
            Page.ClientScript.RegisterStartupScript(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('Client ContactID is a required field and cannot be left blank.'); </script>")
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' Filters the current client's contacts with LIKE on the active sort column and shows page 0
    ''' of the result. When nothing matches, it alerts and shows the unfiltered list.
    ''' </summary>
    Private Sub FindID()


        Dim lsSQL As String
        Dim lscmdBuild As OleDb.OleDbCommand

        Dim RecordCount As Integer


        Try

            ' Without a sort chosen, the search runs on CliConID.
            If Session("ClieConSortField") = "" Then
                Session("ClieConSortField") = "CliConID"
            End If


            If txtFind.Text <> "" Then
                ' The text is matched anywhere in the column. For example, sort column CliConLName
                ' and text "smi" give " AND (CliConLName Like '%smi%') ".
                Session("fs_ClieConWhere") = " AND (" & CStr(Session("ClieConSortField")) & " Like '%" & ff_SqlText(txtFind.Text) & "%') "
            Else
                Session("fs_ClieConWhere") = ""
            End If


            ' WHERE 1 = 1 lets the stored filter, which starts with AND, be placed directly after
            ' it.
            lsSQL = "SELECT COUNT(*) FROM Clientcontact Where 1 = 1 " & Session("fs_ClieConWhere") & " AND " & "ClientID='" & ff_SqlText(Session("MainClientID")) & "'"
            lscmdBuild = New OleDb.OleDbCommand(lsSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))


            If Not IsDBNull(lscmdBuild.ExecuteScalar) Then

                RecordCount = lscmdBuild.ExecuteScalar()

                If RecordCount = 0 Then

                    lscmdBuild.Dispose()

                    Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")

                    ' The unfiltered SQL is shown, but fs_ClieConWhere keeps the failed filter,
                    ' and gridClient_SortCommand will apply it on the next sort.
                    Session("fs_CliesConSQL") = Session("fs_ClieConSelect") & Session("fs_ClieConOrderBy") & ";"

                    gridClientContact.CurrentPageIndex = 0
                    dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), CStr(Session("fs_CliesConSQL")), CType(0, Short), CType(ddRows.SelectedValue, Short), CInt(Session("MaximumRecords")), False)
                    BindGrid(gridClientContact, dt)


                    gridClientContact.SelectedIndex = -1


                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False

                    Exit Sub


                End If

                ' The virtual count is set to the filtered total so the pager matches the search
                ' result.
                gridClientContact.VirtualItemCount = RecordCount

                Session("fs_CliesConSQL") = Session("fs_ClieConSelect") & Session("fs_ClieConWhere") & Session("fs_ClieConOrderBy") & ";"



                gridClientContact.CurrentPageIndex = 0
                dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), CStr(Session("fs_CliesConSQL")), CType(0, Short), CType(ddRows.SelectedValue, Short), CInt(Session("MaximumRecords")), False)
                BindGrid(gridClientContact, dt)

                gridClientContact.SelectedIndex = -1

                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmdCancel.Enabled = True
                lnkCancel.Enabled = True


            Else
                ' Reached only when the count comes back as DBNull. The grid is left as it was,
                ' and only the count, selection and buttons change.
                RecordCount = 1

                gridClientContact.VirtualItemCount = RecordCount


                gridClientContact.SelectedIndex = -1
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                Page.ClientScript.RegisterClientScriptBlock(GetType(Client_ClientContact), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")

            End If

            lscmdBuild.Dispose()


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The search box is emptied after the search, and SetGridEditMode then loads the first
    ''' filtered row into the form.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click

        FindID()
        txtFind.Text = ""
        Try

            SetGridEditMode()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Both print handlers open the same "Client Contacts File(List)" report. The browser script
    ''' added in fp_ControlAttributes has already set the flag that keeps focus on the report.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click

        gp_OpenReport("Client Contacts File(List)", Session, Page, True, False)

    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click

        gp_OpenReport("Client Contacts File(List)", Session, Page, True, False)

    End Sub

    ''' <summary>
    ''' Help only clears the mode on the server. The help page itself is opened by the client-side
    ''' DisplayHelp handler.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click
        Session("ClientConMode") = ""
    End Sub

    Private Sub lnkHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkHelp.Click
        Session("ClientConMode") = ""
    End Sub

    ''' <summary>
    ''' fp_SaveRecord may exit early on a failed check, but the grid is refilled from page 0 either
    ''' way.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveRecord()
        fp_PopulateClientGrid()

    End Sub

    ''' <summary>
    ''' Updates the record and refills the current page. If the selected row no longer carries the
    ''' loaded contact ID, for example after the list order changes, it resets to page 0 and clears
    ''' the form.
    ''' </summary>
    Protected Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click

        fp_Update()
        fp_PopulateClientGrid(gridClientContact.CurrentPageIndex, True)

        Try

            ' With no row selected, SelectedItem is Nothing, the comparison throws and the empty
            ' Catch leaves the grid and form as they are.
            If gridClientContact.SelectedItem.Cells(1).Text <> Session("CliConID").ToString Then

                fp_PopulateClientGrid()
                ClearAllPanelControls()
                gridClientContact.SelectedIndex = -1
                gridClientContact.Focus()
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False

            End If
        Catch

        End Try

    End Sub
    Protected Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveRecord()
        fp_PopulateClientGrid()
    End Sub

    ''' <summary>
    ''' Loads the first row of the current grid page into the form, selects it and sets the toolbar
    ''' for editing. With an empty grid, Items(0) throws and the Catch skips the rest, leaving
    ''' buttons unchanged.
    ''' </summary>
    Private Sub SetGridEditMode()

        Dim lsCliConID As String

        Try

            Session("ClientConMode") = ""


            lsCliConID = gridClientContact.Items(0).Cells(1).Text

            ' fp_ProcessSessionVariables sets the mode back to "Edit" and stores the contact and
            ' client IDs for later update and delete calls.
            fp_ProcessSessionVariables(True, True, lsCliConID)

            gridClientContact.SelectedIndex = 0


            txtCliConID.Enabled = False
            txtCliCo.Focus()


            cmdDelete.Enabled = CType(Session("AllowDelete_ClientCon"), Boolean)
            lnkDelete.Enabled = CType(Session("AllowDelete_ClientCon"), Boolean)
            cmdClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkClone.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmdCancel.Enabled = True
            lnkCancel.Enabled = True
            cmdNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            lnkNew.Enabled = CType(Session("AllowAddNew_ClientCon"), Boolean)
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)
            lnkUpdate.Enabled = CType(Session("AllowUpdate_ClientCon"), Boolean)

        Catch ex As Exception
        End Try


    End Sub

    Protected Sub txtFind_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged


    End Sub

    ''' <summary>
    ''' Attributes are added here, after all event handlers, so they match the mode and buttons
    ''' those handlers leave for the rendered page.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        fp_ControlAttributes()
        fp_ControlAttributesClientGeneral()

    End Sub

    ''' <summary>
    ''' Same as cmdUpdate_Click, except that on a mismatch the panel is not cleared and focus is not
    ''' moved.
    ''' </summary>
    Protected Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_Update()
        fp_PopulateClientGrid(gridClientContact.CurrentPageIndex, True)

        Try

            If gridClientContact.SelectedItem.Cells(1).Text <> Session("CliConID").ToString Then
                fp_PopulateClientGrid()
                gridClientContact.SelectedIndex = -1
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' ParentPage is set when the page was opened with a cliID query string, and then the window is
    ''' closed. Otherwise LogoutNavigator runs. Both paths clear MainClientID.
    ''' </summary>
    Protected Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click

        On Error Resume Next

        If Not Session("ParentPage") Is Nothing Then
            Session("MainClientID") = ""
            Page.ClientScript.RegisterClientScriptBlock(GetType(Page), "Alert Message", "<script language=Javascript> window.close(); </script>")
        Else
            Session("MainClientID") = ""
            Page.ClientScript.RegisterClientScriptBlock(GetType(Page), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
        End If
    End Sub

    ''' <summary>
    ''' A non-blank client ID becomes MainClientID, and the grid and form are reloaded for that
    ''' client. A blank value changes nothing.
    ''' </summary>
    Protected Sub txtcClientID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcClientID.TextChanged

        If Me.txtcClientID.Text.Trim <> "" Then
            Session("MainClientID") = Me.txtcClientID.Text
            fp_SetGridRecs()
        Else

        End If

    End Sub

    Protected Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        On Error Resume Next

        If Not Session("ParentPage") Is Nothing Then
            Session("MainClientID") = ""
            Page.ClientScript.RegisterClientScriptBlock(GetType(Page), "Alert Message", "<script language=Javascript> window.close(); </script>")
        Else
            Session("MainClientID") = ""
            Page.ClientScript.RegisterClientScriptBlock(GetType(Page), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
        End If
    End Sub

    ''' <summary>
    ''' Nothing becomes "" through the concatenation, and O'Brien becomes O''Brien.
    ''' </summary>
    Private Function ff_SqlText(ByVal pValue As Object) As String
        'DOUBLE THE QUOTES SO THE VALUE STAYS INSIDE ITS SQL STRING LITERAL
        Return CStr(pValue & "").Replace("'", "''")
    End Function
#End Region
End Class
