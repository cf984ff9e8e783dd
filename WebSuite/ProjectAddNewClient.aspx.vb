Imports System.Data
Imports System.Data.OleDb
Imports System.Configuration

Partial Class ProjectAddNewClient
    Inherits System.Web.UI.Page

#Region "Declarations"
    ''' <summary>
    ''' Reads the profile from the current request's Context on each access; nothing is cached on
    ''' the page.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Profile = Context.Profile
        End Get
    End Property

    ''' <summary>
    ''' Exposes the running application object, cast to the site's global application class, again
    ''' read from Context on every access.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ApplicationInstance = Context.ApplicationInstance
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Saves first, then registers a script that closes this popup and asks the opener to refresh.
    ''' RegisterClientScriptBlock ignores a second block with the same type and key. So when the
    ''' save has already registered its own "MyWin" reopen script (on an empty or duplicate ID),
    ''' that script is emitted and this close script is dropped.
    ''' </summary>
    Protected Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdOk.Click
        Call Me.fp_SaveCliRecord()
        Call Me.txtCliID.Focus()
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub

    ''' <summary>
    ''' The client-side onclick set in fp_ControlAttributes already closes the window; this server
    ''' handler registers the same close-and-refresh script in case a postback occurs.
    ''' </summary>
    Protected Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub

    ''' <summary>
    ''' Counts Client rows whose ClientID equals the trimmed value, using the connection kept in
    ''' Session("cnGlobal"), which must already be open. On a match it also queues the duplicate
    ''' alert. Errors are rethrown to the caller, and only the command is disposed; the shared
    ''' connection stays open.
    ''' </summary>
    Private Function ff_IsDuplicateClientID(ByVal NewClientID As String) As Boolean
        Dim cmdClient As OleDbCommand
        cmdClient = New OleDbCommand("SELECT Count(*) FROM Client WHERE ClientID=?", CType(Session("cnGlobal"), OleDbConnection))
        cmdClient.Parameters.AddWithValue("?", Trim(NewClientID))

        Try
            ' ExecuteScalar returns an Object, so the > 0 test relies on late binding. For
            ' example, a Count(*) of 1 returns True.
            If (cmdClient.ExecuteScalar() > 0) Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate Client ID. Client ID must be a unique value.'); </script>")
                Return True
            End If
            Return False
        Catch ex As Exception
            Throw
        Finally
            cmdClient.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Builds the manager lookup list for the current user. It stores the result as a DataTable
    ''' with a blank first row in Session("AddClientManagerData") rather than binding it here.
    ''' </summary>
    Sub fp_PopulateCombos()
        'PURPOSE: Populate the dataview with all the managers
        Dim sSQLstring As String
        Dim ods As DataTable
        Dim odr As DataRow


        ' The SQL Server form uses + with coalesce, so NULL name parts become empty text, and it
        ' also drops rows flagged IsSub. For example, E1/Doe/Jo/NULL/NULL gives "E1 || Doe || Jo
        ' ||  || ". The other form uses & and has no IsSub filter.
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            sSQLstring = "SELECT EmployeeID, EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || '  + coalesce(EmpFName,'') + ' || ' + coalesce(EmpMI,'') + ' || ' +  coalesce(EmpTitle,'') as ID FROM Employee WHERE (IsSub = 0  OR IsSub Is NULL)  AND (Status = 'Active' OR Status Is NULL ) "
        Else
            sSQLstring = "SELECT EmployeeID, EmployeeID & "" || "" & EmpLName & "" || ""  & EmpFName & "" || "" & EmpMI & "" || "" &  EmpTitle as ID FROM Employee WHERE (Status = 'Active' OR Status Is NULL ) "
        End If

        ' Users without the read-all project right, other than SUPERVISOR, see only their own row.
        ' Single quotes in the ID are doubled, so O'Neil is written as O''Neil inside the literal.
        If Session("AllowReadUpdateDeleteAll_Proj") = False And UCase(Session("gs_UserID")) <> "SUPERVISOR" Then
            sSQLstring = sSQLstring + (" AND EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "'")
        End If

        ' The stored employee filter is spliced directly into IN(...) as returned; an empty
        ' setting adds no filter.
        Dim sSQL As String = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
        If sSQL <> "" Then
            sSQLstring = sSQLstring + "AND EmployeeID IN(" + sSQL + ") "
        End If

        ' ORDER BY is appended last so that every WHERE fragment above comes before it.
        sSQLstring = sSQLstring + " ORDER BY EmployeeID;"


        '10-parent index 0-child(01)
        ods = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSQLstring, 0, 10, 1000, True)
        ' Only column 0 of the inserted row is set, so the list starts with an empty choice whose
        ' other columns are DBNull.
        odr = ods.NewRow()
        odr(0) = ""
        ods.Rows.InsertAt(odr, 0)
        Session("AddClientManagerData") = ods

        ods.Dispose()
        odr = Nothing
    End Sub

    ''' <summary>
    ''' A Session("ID") that does not match the current SessionID is treated as an expired login: a
    ''' message is written and Response.End stops the page. Setup runs only on the first GET, not on
    ''' postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        If Not Page.IsPostBack Then
            fp_PopulateCombos()
            Call Me.txtCliID.Focus()
            Me.txtCliID.Text = ""
            fp_ControlAttributes()
            fp_MacSettings()
            ' Must run before the next two lines, because it sets AllowAddNew_Client; it may also
            ' end the response when the user lacks use rights.
            fp_GetClientSecurity(Session("gs_UserID").ToString)
            cmdOk.Enabled = Session("AllowAddNew_Client")
            lnkOk.Enabled = Session("AllowAddNew_Client")
        End If
    End Sub

    Private Sub fp_SaveCliRecord()
        Try
            'first check if client id entered or not.
            If Trim(txtCliID.Text) = "" Or txtCliID.Text = "'" Then
                ' An empty ID, or one made of a single apostrophe, is rejected. The alert plus a
                ' script reopening this page means the caller's close script with the same "MyWin"
                ' key is not emitted.
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "Alert Message", "<script language=Javascript> alert('Client ID is required field.Please enter Client ID.'); </script>")
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>var Nwnd= window.open('../Project/ProjectAddNewClient.aspx','ProjectAddNewClient','status=0,top=300,left=200,toolbar=0,height=200,scrollbars=0,resizable=0, width=358');Nwnd.focus();</script>")
                Exit Sub
            End If
            'check for the existance of Client Id before saving record 
            If ff_IsDuplicateClientID(txtCliID.Text) = True Then
                ' Both fields are cleared so that the reopened form starts empty after the
                ' duplicate alert.
                txtCliID.Text = ""
                txtCliCom.Text = ""
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>var Nwnd= window.open('../Project/ProjectAddNewClient.aspx','ProjectAddNewClient','status=0,top=300,left=200,toolbar=0,height=200,scrollbars=0,resizable=0, width=358');Nwnd.focus();</script>")
                Exit Sub
            End If

            ' The column list and the VALUES list are built in parallel, so each column appended
            ' to sSQL must get exactly one value in sVALUES, in the same position.
            Dim sSQL As String = String.Empty
            Dim sVALUES As String = String.Empty
            sSQL = "INSERT INTO Client("

            ' Jet needs #...# date literals, while other providers take quoted strings.
            ' ClientSince is today's date, and LastUpdated is the current time converted to UTC.
            If UCase(Session("gs_DataProvider")) = "JET" Then
                sSQL = sSQL & "ClientSince,"
                sVALUES = sVALUES & "#" & mdlGProc.MakeUSDATE(System.DateTime.Today, False) & "#,"
                sSQL = sSQL & "LastUpdated,"
                sVALUES = sVALUES & "#" & mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "#,"
            Else
                sSQL = sSQL & "ClientSince,"
                sVALUES = sVALUES & "'" & mdlGProc.MakeUSDATE(System.DateTime.Today, False) & "',"
                sSQL = sSQL & "LastUpdated,"
                sVALUES = sVALUES & "'" & mdlGProc.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True) & "',"
            End If

            ' ClientID and EmployeeID are positional ? placeholders. OleDb binds by order, so the
            ' AddWithValue calls below must stay in the same order: ID first, then manager.
            sSQL = sSQL & "ClientID,"
            sVALUES = sVALUES & "?,"

            sSQL = sSQL & "ClientCompany,"
            ' The company name is inlined through gf_CleanString instead of being passed as a
            ' parameter.
            sVALUES = sVALUES & "'" & mdlGProc.gf_CleanString(txtCliCom.Text.Trim) & "',"

            sSQL = sSQL & "EmployeeID,"
            sVALUES = sVALUES & "?,"

            ' New clients start with both tax fields and both invoice flags at 0 and Status
            ' 'Active'. "" & 0 simply yields the text 0.
            sSQL = sSQL & "MainExpenseTax,"
            sVALUES = sVALUES & 0 & ","
            sSQL = sSQL & "MainServiceTax,"
            sVALUES = sVALUES & 0 & ","
            sSQL = sSQL & "Joint_Invoice,"
            sVALUES = sVALUES & "" & 0 & ","
            sSQL = sSQL & "Email_Invoice,"
            sVALUES = sVALUES & "" & 0 & ","

            sSQL = sSQL & "Status"
            sVALUES = sVALUES & "'Active'"

            ' The result reads INSERT INTO
            ' Client(ClientSince,LastUpdated,ClientID,ClientCompany,EmployeeID,MainExpenseTax,MainServiceTax,Joint_Invoice,Email_Invoice,Status)
            ' VALUES(date,date,?,'name',?,0,0,0,0,'Active');
            sSQL = sSQL & ") VALUES(" & sVALUES & ");"

            Using cmdClient As New OleDbCommand(sSQL, CType(Session("cnGlobal"), OleDbConnection))
                cmdClient.Parameters.AddWithValue("?", txtCliID.Text.Trim)
                cmdClient.Parameters.AddWithValue("?", txtMangr.Text.Trim)
                cmdClient.ExecuteNonQuery()
            End Using

            Dim sSQLGroupDetailID As String = String.Empty
            ' A fresh GUID becomes CGDetailID, and the new client is linked to the 'ALL' group
            ' through a separate command that runs after the client insert.
            Dim g As Guid = System.Guid.NewGuid

            sSQLGroupDetailID = "INSERT INTO ClientGroupDetail(CGDetailID, ClientID, CGID) VALUES('" + g.ToString + "' , ?,'ALL');"
            Using cmdClientGroupDetail As New OleDbCommand(sSQLGroupDetailID, CType(Session("cnGlobal"), OleDbConnection))
                cmdClientGroupDetail.Parameters.AddWithValue("?", txtCliID.Text.Trim.ToString)
                cmdClientGroupDetail.ExecuteNonQuery()
            End Using

            ' After a successful save the inputs are cleared and the manager list in session is
            ' rebuilt.
            txtCliID.Text = ""
            txtCliCom.Text = ""
            fp_PopulateCombos()
        Catch ex As Exception
            ' Any failure, including one rethrown by the duplicate check, ends here as a generic
            ' alert and is not rethrown. The calling click handler therefore continues and
            ' registers its close script.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors cmdOk_Click for the link version of the OK button, including the same "MyWin" key
    ''' behaviour.
    ''' </summary>
    Protected Sub lnkOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkOk.Click
        Call Me.fp_SaveCliRecord()
        Call Me.txtCliID.Focus()
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
    End Sub

    ''' <summary>
    ''' Called only on the first load. The attributes survive postbacks through view state, so they
    ''' are not re-added.
    ''' </summary>
    Private Sub fp_ControlAttributes()

        Me.cmdHelp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../Webihelp/master_information/client.htm');Nwnd.focus();")
        Me.lnkHelp.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../Webihelp/master_information/client.htm');Nwnd.focus();")


        Me.cmdCancel.Attributes.Add("onclick", "javascript:window.close()")
        Me.lnkCancel.Attributes.Add("onclick", "javascript:window.close()")
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. Both list controls open the lookup form with
    ''' reqtextbxName=txtMangr so that it writes the chosen manager back into that box.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Me.lnklistClient.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        Me.imgList.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")

        'manager
        Me.txtMangr.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        ' Browser autocomplete is turned off so that its suggestions do not cover the page's own
        ' lstMatch list driven by GetItems.
        Me.txtMangr.Attributes.Add("autocomplete", "off")
        Me.txtMangr.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Client.aspx','||')")
    End Sub

    ''' <summary>
    ''' Gives the three inputs the same fixed 205px width.
    ''' </summary>
    Private Sub fp_MacSettings()
        Me.txtCliID.Style.Add("width", "205px")
        Me.txtCliCom.Style.Add("width", "205px")
        Me.txtMangr.Style.Add("width", "205px")
    End Sub
    Protected Sub lnkCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(ProjectAddNewClient), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")

    End Sub
    ''' <summary>
    ''' Starts every client right as allowed and fills all 17 slots (indexes 0 to 16) with 1. Only
    ''' when security is on and the user is not SUPERVISOR does it read the stored string and clear
    ''' each right whose digit is 0.
    ''' </summary>
    Private Sub fp_GetClientSecurity(ByVal UID As String)
        Const ciMaxNum As Short = 16
        Dim aryAccess(ciMaxNum) As Byte
        Dim sAccess As String
        Dim nPos, nOffset, nCount As Short

        Try
            Session.Item("AllowToUse_Client") = True
            Session.Item("AllowUpdate_Client") = True
            Session.Item("AllowDelete_Client") = True
            Session.Item("AllowAddNew_Client") = True
            Session.Item("AllowGroupToUse_Client") = True
            Session.Item("AllowGroupUpdate_Client") = True
            Session.Item("AllowGroupDelete_Client") = True

            Session.Item("AllowAccessToAccTab_Client") = True
            Session.Item("AllowAutoAddProject") = True
            Session.Item("AllowClientHistory") = True

            Session.Item("giClient_SkipEmployeeControl") = True

            For nPos = 0 To ciMaxNum
                aryAccess(nPos) = CByte("1")
            Next nPos

            If (Session.Item("gb_SecurityOn") = True) And Session.Item("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
                sAccess = mdlGProc.gf_GetSecuritySettings(6, UID, CType(Session("cnGlobal"), OleDbConnection), True)
                'set old and new field to 1
                sAccess = sAccess.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

                'remove first "|" sign (if present)
                If Left(sAccess, 1) = "|" Then
                    ' Mid drops both the first and the last character. For example, "|1|0|1|"
                    ' (length 7) becomes "1|0|1". The earlier triple Replace fills adjacent empty
                    ' fields: "|||" becomes "|1||" and then "|1|1|".
                    sAccess = Mid(sAccess, 2, sAccess.Length - 2)
                End If

                nOffset = 0
                nPos = 0
                ' Reads one character at every even position, assuming single-character fields, so
                ' "1|0|1" sets slots 0 to 2 to 1, 0 and 1. A non-digit character, or a slot past
                ' 16, raises an error that the empty Catch swallows, leaving the default or
                ' ignoring the field.
                For nPos = 0 To Len(Trim(sAccess)) - 1 Step 2
                    'set the default value
                    Try
                        aryAccess(nOffset) = CByte("1")
                    Catch
                    End Try

                    'get single bit securoty setting
                    Try
                        aryAccess(nOffset) = CByte(sAccess.Substring(nPos, 1))
                    Catch
                    End Try

                    nOffset = CShort(nOffset + 1)
                Next nPos

                ' Slots map as 0 use, 1 update, 2 delete, 3 add, 4–6 group rights, 12 accounting
                ' tab, 13 auto-add project, 14 history and 15 employee control; slots 7–11 and 16
                ' are not read here.
                If aryAccess(0) = 0 Then
                    Session.Item("AllowToUse_Client") = False
                End If

                ' Without use rights the page writes a refusal and stops, so none of the following
                ' checks run.
                If Session("AllowToUse_Client") = False Then
                    Me.MaintainScrollPositionOnPostBack = False
                    Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                    Response.End()
                End If

                If aryAccess(1) = 0 Then
                    Session.Item("AllowUpdate_Client") = False
                End If

                If aryAccess(2) = 0 Then
                    Session.Item("AllowDelete_Client") = False
                End If

                If aryAccess(3) = 0 Then
                    Session.Item("AllowAddNew_Client") = False
                End If

                If aryAccess(4) = 0 Then
                    Session.Item("AllowGroupToUse_Client") = False
                End If

                If aryAccess(5) = 0 Then
                    Session.Item("AllowGroupUpdate_Client") = False
                End If

                If aryAccess(6) = 0 Then
                    Session.Item("AllowGroupDelete_Client") = False
                End If

                If aryAccess(12) = 0 Then
                    Session.Item("AllowAccessToAccTab_Client") = False
                End If


                If aryAccess(13) = 0 Then
                    Session.Item("AllowAutoAddProject") = False
                End If


                If aryAccess(14) = 0 Then
                    Session.Item("AllowClientHistory") = False
                End If

                ' With fewer than 5 paid users, employee control is always skipped; otherwise it
                ' is skipped only when slot 15 is non-zero.
                If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                    Session.Item("giClient_SkipEmployeeControl") = True
                Else
                    Session.Item("giClient_SkipEmployeeControl") = (aryAccess(15) <> 0)
                End If

            End If

        Catch ex As Exception
            ' Rethrows to Page_Load, which has no handler of its own.
            Throw
        End Try
    End Sub

End Class
