Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports System.IO
Imports System.Web

Partial Class ChartOfAccounts_ChartOfAccounts

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page-level DataSet that holds the "AccountTypes" and "SubAccount" tables used as data
    ''' sources for the type and parent-account dropdowns. A new page instance is built on every
    ''' request, so it only carries rows within a single request, for example when a save and the
    ''' form reset after it both fill it.
    ''' </summary>
    Dim dsAccList As New DataSet

    ''' <summary>
    ''' Runs the full setup only on the first request: session check, permissions, an empty
    ''' new-account form, the root level of the tree, the date combos and the client-side handlers.
    ''' After that, the block at the end runs on every request, postbacks included.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then
            ' The session check passes only when the value stored under "ID" matches the current
            ' session id. Otherwise a message is written and Response.End stops the page, so none
            ' of the setup below runs.
            If Session("ID") <> Session.SessionID Then
                Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
                Response.End()
            End If


            ' Check User Security Information Here
            fp_getUserSecurityChartOfAccounts(Session("gs_UserID"))
            ' This must follow fp_getUserSecurityChartOfAccounts, because it reads the five
            ' giCOA_Allow* session flags that call has just written.
            fp_ImplementSecurities()

            ' This fills both dropdowns and resets the form to new-account mode before the tree is
            ' built. The Save button therefore starts enabled only when adding records is allowed.
            fp_NewAccount()

            PopulateRootLevel()
            gp_SetDDmonthDDdayLocation(cmbMonth, cmbDay)
            FP_ControlAttributesCOA()
        End If
        ' The Update button and link lose their onclick attribute on every request. Event handlers
        ' run after Load, so the sub-account confirmation that DDAcctype_SelectedIndexChanged
        ' attaches is rendered only in the response to the postback that added it.
        txtDecPlaces.Value = Session("No_Decimals")
        cmdUpdate.Attributes.Remove("onclick")
        lnkUpdate.Attributes.Remove("onclick")

    End Sub
    ''' <summary>
    ''' First sets all five permission flags to True, then clears one only when security is on and
    ''' the matching character in the settings string is zero. When security is off, every action
    ''' stays allowed.
    ''' </summary>
    Private Function fp_getUserSecurityChartOfAccounts(ByVal UID As String) As Boolean
        Dim Pointer As Int16
        ' The array has six slots (indexes 0 to 5), each preset to allow. Only the first five map
        ' to permissions: read, update, add, delete and print.
        Dim security_status(5) As Byte
        Dim Str_Security As String
        Dim Count_For_Loop As Int16

        Session("giCOA_AllowRead") = True
        Session("giCOA_AllowUpdate") = True
        Session("giCOA_AllowAddNew") = True
        Session("giCOA_AllowDelete") = True
        Session("giCOA_AllowPrint") = True

        For Pointer = 0 To 5
            security_status(Pointer) = "1"
        Next

        ' The settings string is read as single characters at even positions with one separator
        ' between them. Each Replace pass fills only part of a run of empty fields, so it is
        ' repeated. For example, "1|||0" becomes "1|1||0" after one pass and "1|1|1|0" after two.
        Str_Security = gf_GetSecuritySettings(45, Session("gs_UserID"), Session("cnGlobal"), True)
        Str_Security = Str_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")


        ' Pointer steps 0, 2, 4 and so on, while Count_For_Loop (starting at 0) is the slot index.
        ' For example, "1|0|1|1|1" (length 9) reads positions 0, 2, 4, 6 and 8 into slots 0 to 4
        ' as 1, 0, 1, 1, 1. That result denies only update. Both steps are wrapped in Try because
        ' a string longer than twelve characters pushes the index past slot 5, which is swallowed.
        For Pointer = 0 To CInt(Len(Trim(Str_Security))) - 1 Step 2
            Try
                security_status(Count_For_Loop) = "1"
            Catch
            End Try

            Try
                ' The one-character string is converted to a Byte on assignment. A non-digit
                ' character fails that conversion, and the slot keeps the "1" written just above,
                ' so the action stays allowed.
                security_status(Count_For_Loop) = Str_Security.Substring(Pointer, 1)
            Catch
            End Try
            Count_For_Loop = Count_For_Loop + 1
        Next Pointer


        ' A permission is removed only by a character that converts to 0. Any other digit leaves
        ' it allowed.
        If Session("gb_SecurityOn") = True Then '---the secuirty is ON
            If security_status(0) = 0 Then
                Session("giCOA_AllowRead") = False
            End If
            If security_status(1) = 0 Then
                Session("giCOA_AllowUpdate") = False
            End If
            If security_status(2) = 0 Then
                Session("giCOA_AllowAddNew") = False
            End If
            If security_status(3) = 0 Then
                Session("giCOA_AllowDelete") = False
            End If
            If security_status(4) = 0 Then
                Session("giCOA_AllowPrint") = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Enforces the flags. When read access is denied, a message is written and the response ends.
    ''' Each other denied permission disables both the image button and the link for that action. A
    ''' denied add also disables Save, because Save is what inserts new accounts.
    ''' </summary>
    Private Sub fp_ImplementSecurities()
        If Session("giCOA_AllowRead") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<CENTER><br><br><br><br><br><br><br><br><br><FONT Face= 'Verdana' Color ='Navy'>You don't have Websuite permissions to access this page.</B></FONT><br><P><P><FONT Face= 'Verdana' Color ='Navy' size='2'>Contact your administrator.<BR>Thank You!</FONT></CENTER>")
            Response.End()
        End If

        If Session("giCOA_AllowUpdate") = False Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        End If

        If Session("giCOA_AllowDelete") = False Then
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
        End If

        If Session("giCOA_AllowAddNew") = False Then
            cmdNew.Enabled = False
            LnkNew.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False
        End If

        If Session("giCOA_AllowPrint") = False Then
            cmdPrint.Enabled = False
            lnkPrint.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Attaches the browser-side handlers by name, so those script functions must be available to
    ''' the page. The handlers cover: date validation across the three date combos, numeric-only
    ''' input for the opening balance, alphanumeric-only input for the account number, a
    ''' 95-character limit on the description, the help popup and glow images on hover. This is
    ''' called only on the first load, because control attributes are kept in view state across
    ''' postbacks.
    ''' </summary>
    Public Sub FP_ControlAttributesCOA()
        cmbDay.Attributes.Add("onchange", "javascript:validateDates2('cmbDay', 'cmbMonth', 'cmbYear')")
        cmbMonth.Attributes.Add("onchange", "javascript:validateDates2('cmbDay', 'cmbMonth', 'cmbYear')")
        cmbYear.Attributes.Add("onchange", "javascript:validateDates2('cmbDay', 'cmbMonth', 'cmbYear')")

        txtaccBlnc.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtaccBlnc.Attributes.Add("onblur", "javascript:RatesEdited('txtaccBlnc');")
        txtaccBlnc.Attributes.Add("onkeypress", "javascript:return NumericOnly(event)")
        txtaccname.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtaccno.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtaccDescrpsn.Attributes.Add("onkeyup", "javascript:textLimit(this, 95)")
        txtaccDescrpsn.Attributes.Add("onblur", "javascript:textLimit(this, 95)")


        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../Webihelp/master_information/chart_of_accounts.htm',false);")
        LnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../Webihelp/master_information/chart_of_accounts.htm',false);")

        CmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        CmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")

        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
    End Sub
    ''' <summary>
    ''' Fills the account type dropdown from AccountTypeList, then fills the parent-account dropdown
    ''' with accounts whose type id is 0, shown as "ID || Name". Any exception is swallowed, which
    ''' leaves both dropdowns as they were.
    ''' </summary>
    Private Sub fp_FillAccountTypesCombo()
        Try
            Dim sSQL As String = String.Empty
            sSQL = "SELECT AccountTypeID,AccountTypeName FROM AccountTypeList"
            Dim dadAccList As New OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))

            ' The existing table is cleared first because Fill adds to a table that is already in
            ' the DataSet. Without this, a second fill in the same request would duplicate the
            ' entries.
            If dsAccList.Tables("AccountTypes") IsNot Nothing Then
                dsAccList.Tables("AccountTypes").Clear()
            End If

            dadAccList.Fill(dsAccList, "AccountTypes")
            DDAcctype.DataSource = dsAccList.Tables("AccountTypes")
            DDAcctype.DataBind()

            DDAcctype.DataValueField = "AccountTypeID"
            DDAcctype.DataTextField = "AccountTypeName"

            ' Now fill the Sub Account of with only parent accountlist
            sSQL = "SELECT AccountID,AccountID + ' || ' + AccountName as NAME from accountlist where accounttypeid=0"
            ' The same adapter, and with it the same session connection, is reused for the second
            ' query; only its SQL text is changed.
            dadAccList.SelectCommand.CommandText = sSQL

            If dsAccList.Tables("SubAccount") IsNot Nothing Then
                dsAccList.Tables("SubAccount").Clear()
            End If

            dadAccList.Fill(dsAccList, "SubAccount")

            DDSubAcctOf.DataSource = dsAccList.Tables("SubAccount")
            DDSubAcctOf.DataBind()

            DDSubAcctOf.DataValueField = "AccountID"
            DDSubAcctOf.DataTextField = "Name"
            ' A blank item is appended and selected. An empty SelectedValue means "no parent",
            ' which fp_saveRecord stores as DBNull and fp_update writes as ParentAccountID=NULL.
            DDSubAcctOf.Items.Add("")
            DDSubAcctOf.SelectedValue = ""
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from the root accounts, meaning those whose ParentAccountID is NULL or
    ''' empty. Each row carries the display text "ID ( Name )" and a subquery count of its direct
    ''' children, which PopulateNodes uses to decide whether a node can expand. Both provider
    ''' branches build the same query text.
    ''' </summary>
    Private Sub PopulateRootLevel()
        ''gets the Parent level Nodes
        Dim sSQL As String = ""
        Dim tblAccList As New DataTable
        Dim sAccListTypeSql As String = ""
        Try
            If UCase(Session("gs_DataProvider")) = "JET" Then
                sAccListTypeSql = "SELECT AccountID, AccountID + ' ( ' + AccountName  + ' ) '  as TText, IsInactive, (SELECT count(*) FROM AccountList "
                sAccListTypeSql &= " WHERE ParentAccountID=AL.AccountID) AS childnodecount FROM AccountList AL WHERE ParentAccountID IS NULL OR ParentAccountID='' "
                sSQL = sAccListTypeSql

            Else
                sAccListTypeSql = "SELECT AccountID, AccountID + ' ( ' + AccountName  + ' ) '  as TText, IsInactive, (SELECT count(*) FROM AccountList "
                sAccListTypeSql &= " WHERE ParentAccountID=AL.AccountID) AS childnodecount FROM AccountList AL WHERE ParentAccountID IS NULL OR ParentAccountID='' "
                sSQL = sAccListTypeSql
            End If

            Dim dadAcc As New OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))
            dadAcc.Fill(tblAccList)

            If tblAccList.Rows.Count > 0 Then
                TreeView1.Nodes.Clear()
                PopulateNodes(tblAccList, TreeView1.Nodes)

                '' Show all the child nodes
                TreeView1.ExpandAll()
                ' ExpandAll opens the nodes loaded so far. ExpandDepth sets the default number of
                ' expanded levels to 10.
                TreeView1.ExpandDepth = 10
            Else
                ' An empty result still clears the tree, so a root account removed by the last
                ' delete does not stay visible.
                TreeView1.Nodes.Clear()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Looks up a type name by type id; despite the parameter name, the value is bound to
    ''' AccountTypeID. When the query throws, the empty string set at the start is returned.
    ''' </summary>
    Private Function Fp_GetAccoutTypeName(ByVal AccountID As String) As Object
        Dim cmd As OleDbCommand = Nothing
        Dim sSQL As String = ""
        Dim sAccTypeName As String = ""
        Try
            sSQL = "SELECT AccountTypeName FROM AccountTypeList WHERE AccountTypeID = ?;"
            cmd = New OleDbCommand(sSQL, Session("CnGlobal"))
            cmd.Parameters.AddWithValue("@AccountTypeID", AccountID)
            sAccTypeName = cmd.ExecuteScalar
        Catch ex As Exception
        Finally
            cmd.Dispose()
        End Try
        Return sAccTypeName
    End Function
    ''' <summary>
    ''' Loads the direct children of one account with the same columns as the root query and adds
    ''' them under the given node. OleDb binds "?" placeholders by position, so the parameter name
    ''' is only a label.
    ''' </summary>
    Private Sub PopulateSubLevel(ByVal parentid As String, ByVal parentNode As TreeNode)
        ''Gets the Child level Nodes(expand level)
        Dim tblSubAccList As New DataTable
        Dim sSQL As String = ""
        Dim sAccListTypeSql As String = ""
        If UCase(Session("gs_DataProvider")) = "JET" Then
            sAccListTypeSql = "SELECT AccountID, AccountID + ' ( ' + AccountName + ' ) '   AS TText,IsInactive,(SELECT count(*) FROM AccountList "
            sAccListTypeSql &= " WHERE ParentAccountID=AL.AccountID) as childnodecount FROM AccountList AL WHERE ParentAccountID=?"
            sSQL = sAccListTypeSql

        Else
            sAccListTypeSql = "SELECT AccountID, AccountID + ' ( ' + AccountName  + ' ) '  AS TText,IsInactive,(SELECT count(*) FROM AccountList "
            sAccListTypeSql &= " WHERE ParentAccountID=AL.AccountID) as childnodecount FROM AccountList AL WHERE ParentAccountID=?"
            sSQL = sAccListTypeSql
        End If

        Try
            Dim dadSubAcc As New OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))
            dadSubAcc.SelectCommand.Parameters.AddWithValue("@ParentAccountID", parentid)
            dadSubAcc.Fill(tblSubAccList)
            PopulateNodes(tblSubAccList, parentNode.ChildNodes)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each row becomes a node whose Text is "ID ( Name )" and whose Value is the AccountID. Other
    ''' handlers read that AccountID back through SelectedNode.Value and SelectedValue.
    ''' </summary>
    Private Sub PopulateNodes(ByVal dt As DataTable, ByVal nodes As TreeNodeCollection)
        ' adds the nodelist to the Treeview
        Try
            For Each dr As DataRow In dt.Rows
                Dim tn As New TreeNode()
                tn.Text = dr("TText").ToString()
                tn.Value = dr("AccountID").ToString()
                ' PopulateOnDemand is set only for rows with at least one child, so leaf accounts
                ' get no expand control and never raise TreeNodePopulate. Errors in the loop are
                ' swallowed, leaving the nodes added so far.
                nodes.Add(tn)
                'If node has child nodes, then enable on-demand populating
                tn.PopulateOnDemand = (CInt(dr("childnodecount")) > 0)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets only the tooltip. A checked node gets "InActive Account" put in front of its existing
    ''' tooltip; any other node has its tooltip replaced with "Active Account".
    ''' </summary>
    Protected Sub TreeView1_TreeNodeDataBound(ByVal sender As Object, ByVal e As TreeNodeEventArgs) Handles TreeView1.TreeNodeDataBound
        'The treeNodeDataBound makes a node inactive and add  to the Treeview in Red color
        If e.Node.Checked Then
            e.Node.ToolTip = e.Node.ToolTip.Insert(0, "InActive Account")
        Else
            e.Node.ToolTip = "Active Account"
        End If
    End Sub
    ''' <summary>
    ''' Raised the first time a node marked PopulateOnDemand is expanded. The node's Value (its
    ''' AccountID) is the parent id for the child query.
    ''' </summary>
    Protected Sub TreeView1_TreeNodePopulate(ByVal sender As Object, ByVal e As TreeNodeEventArgs) Handles TreeView1.TreeNodePopulate
        Try
            PopulateSubLevel(e.Node.Value, e.Node)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' In EDIT mode, this rebuilds the parent list for the new type while leaving out the account
    ''' itself and its descendants. If the selected node shows children, it also adds a confirmation
    ''' to Update, because fp_update will then push the new type down to every sub-account. In NEW
    ''' mode, it lists every account of the chosen type as a possible parent. The adapter is created
    ''' with empty SQL, and its text is set before any Fill.
    ''' </summary>
    Protected Sub DDAcctype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDAcctype.SelectedIndexChanged
        Dim sSQL As String = String.Empty
        Dim SQLCount As String = ""
        Dim dadAccList As New OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))
        If Session("ACC_MODE") = "EDIT" Then
            fp_setSubAccoutnOfCombo()
            '---Add Java Script while node is expanded
            If TreeView1.SelectedNode.ChildNodes.Count > 0 Then
                ' The same prompt goes on the image button and the link. Page_Load removes both
                ' again on the next request.
                cmdUpdate.Attributes.Add("onclick", "javascript: return confirm('There are some sub Accounts under this Account \n Would you Like to Update the Record \n and change the SubAccounts too ?');")
                lnkUpdate.Attributes.Add("onclick", "javascript: return confirm('There are some sub Accounts under this Account \n Would you Like to Update the Record \n and change the SubAccounts too ?');")
            End If

        Else
            Try
                sSQL = "SELECT AccountID,AccountID + ' || ' + AccountName as NAME from accountlist where accounttypeid=? "
                SQLCount = "SELECT COUNT(AccountID) from accountlist where accounttypeid=? "
                Dim cmd As OleDbCommand = New OleDbCommand(SQLCount, Session("cnGlobal"))
                cmd.Parameters.AddWithValue("@AccountTypeID", DDAcctype.SelectedValue)
                ' Counting first means a type with no accounts empties the dropdown completely.
                ' Otherwise it would be bound to an empty list with only the blank entry.
                If cmd.ExecuteScalar > 0 Then

                    dadAccList.SelectCommand.CommandText = sSQL
                    dadAccList.SelectCommand.Parameters.Clear()
                    ' The parameter list is cleared before the type id is added, so only one value
                    ' is bound to the single placeholder.
                    dadAccList.SelectCommand.Parameters.AddWithValue("@AccountTypeID", DDAcctype.SelectedValue)

                    If dsAccList.Tables("SubAccount") IsNot Nothing Then
                        dsAccList.Tables("SubAccount").Clear()
                    End If

                    dadAccList.Fill(dsAccList, "SubAccount")
                    DDSubAcctOf.DataSource = Nothing
                    DDSubAcctOf.DataSource = dsAccList.Tables("SubAccount")
                    DDSubAcctOf.DataBind()

                    DDSubAcctOf.DataValueField = "AccountID"
                    DDSubAcctOf.DataTextField = "Name"
                    DDSubAcctOf.Items.Add("")
                    ' The blank entry is added after binding and selected, so a new account starts
                    ' with no parent.
                    DDSubAcctOf.SelectedValue = ""

                Else
                    ' With no candidates, the list has no items, not even the blank one.
                    ' SelectedValue then returns an empty string, which the save treats as no
                    ' parent.
                    DDSubAcctOf.Items.Clear()
                    DDSubAcctOf.DataSource = Nothing
                    DDSubAcctOf.DataBind()
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Collects every descendant of the given account, not including the account itself, by a
    ''' breadth-first walk. arrSelectedAccs is the work list and i is its 1-based cursor. Each pass
    ''' loads the children of entry i-1 and adds them to the end of the list, so they are visited
    ''' later. For example, if A has children B and C, and B has child D, the list grows to A, B, C,
    ''' D and the result is "'B','C','D'". A leaf account gives "".
    ''' </summary>
    Public Function ff_GetAllChildNodes(ByVal pSelectedAccID As String) As String
        Dim sSQLStr As String = String.Empty
        Dim dtrValues As OleDbDataReader = Nothing
        Dim cmdRead As New OleDbCommand
        cmdRead.Connection = Session("cnGlobal")
        Dim sTempSelectedAccID As String = pSelectedAccID.Trim
        Dim builder As New StringBuilder
        Dim i As Integer = 1
        Dim arrSelectedAccs As New ArrayList
        arrSelectedAccs.Add(sTempSelectedAccID)
        Try
            ' The loop runs while the cursor has not passed the end of the list. The list grows as
            ' children are found, so the walk ends only after an account with no unvisited entries
            ' after it.
            While (arrSelectedAccs.Count >= i) ' something is there which is Yet to do
                sSQLStr = "SELECT AccountID from AccountList WHERE ParentAccountID = ?;"
                cmdRead.CommandText = sSQLStr
                cmdRead.Parameters.Clear()
                ' The query text is the same on every pass; only the single positional parameter
                ' changes, and the list is cleared first so one value stays bound.
                cmdRead.Parameters.AddWithValue("@ParentAccountID", arrSelectedAccs(i - 1))
                dtrValues = cmdRead.ExecuteReader
                While dtrValues.Read
                    ' Each child goes into the work list to be expanded later and into the result
                    ' as a quoted SQL literal with apostrophes doubled. Callers paste that result
                    ' directly into IN (...) and NOT IN (...) lists.
                    arrSelectedAccs.Add(dtrValues("AccountID"))
                    ' Ex: 'ABCDE',
                    builder.Append("'" & dtrValues("AccountID").ToString().Replace("'", "''") & "',")
                End While
                i = i + 1
                ' The reader is closed before the next pass because ExecuteReader fails while a
                ' reader is still open on the same connection.
                dtrValues.Close()
            End While
            ' Every literal is followed by a comma, so the last one is dropped. For example,
            ' "'B','C'," becomes "'B','C'".
            If builder.Length <> 0 Then
                'Ex: 'ABCDE',
                'Remove last comma
                builder = builder.Remove(builder.Length - 1, 1)
            End If
            'Ex: 'ABCDE','ABCDE'
            Return builder.ToString
        Catch ex As Exception
        Finally
            ' If an exception interrupted a pass, the reader may still be open here. It is closed
            ' so later commands on the shared session connection can run.
            If dtrValues IsNot Nothing Then
                If dtrValues.IsClosed = False Then
                    dtrValues.Close()
                End If
            End If
            cmdRead = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Checks the three required fields. DropDownList.Text returns the selected value, so a type
    ''' list with nothing selected counts as missing. Focus goes to the first missing field in the
    ''' order type, name, number. When all are present, a "WHERE 1 = 2" select that returns no rows
    ''' but gives the column layout is passed on, together with a count query for the entered
    ''' account number with its apostrophes doubled.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        If txtaccno.Text.Trim = "" Or txtaccname.Text.Trim = "" Or DDAcctype.Text.Trim() = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('Account Type, Account Number and Account Name are required fields. '); </script>")
            If DDAcctype.Text.Trim = "" Then
                DDAcctype.Focus()
            ElseIf txtaccname.Text.Trim = "" Then
                txtaccname.Focus()
            ElseIf txtaccno.Text.Trim = "" Then
                txtaccno.Focus()
            End If
            Exit Sub
        Else
            fp_saveRecord("SELECT * FROM AccountList WHERE 1 = 2 ;", "SELECT COUNT(AccountID) FROM AccountList WHERE AccountID = '" & txtaccno.Text.Trim.Replace("'", "''") & "';")
        End If

    End Sub
    ''' <summary>
    ''' Same checks and save as the image button, but the focus order when something is missing is
    ''' type, number, name.
    ''' </summary>
    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        If txtaccno.Text.Trim = "" Or txtaccname.Text.Trim = "" Or DDAcctype.Text.Trim() = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('Account Type, Account Number and Account Name are required fields. '); </script>")
            If DDAcctype.Text.Trim = "" Then
                DDAcctype.Focus()
            ElseIf txtaccno.Text.Trim = "" Then
                txtaccno.Focus()
            ElseIf txtaccname.Text.Trim = "" Then
                txtaccname.Focus()
            End If
            Exit Sub
        Else
            fp_saveRecord("SELECT * FROM AccountList WHERE 1 = 2 ;", "SELECT COUNT(AccountID) FROM AccountList WHERE AccountID = '" & txtaccno.Text.Trim.Replace("'", "''") & "';")
        End If
    End Sub
    ''' <summary>
    ''' Saves an edited account. It first resolves the opening-balance date and, when the selected
    ''' node shows children, sets the new type on every descendant. Then it updates the row keyed by
    ''' the account number, which cannot be edited in edit mode. Finally it reloads the tree.
    ''' </summary>
    Public Sub fp_update()
        '**=============================
        '** Update editted data 
        '**=============================
        Dim sSQLb As String = ""
        Dim sBlncDate As Object
        Dim sAccID As String = ""
        Dim objConnection As OleDbConnection
        ' Display a warning when a required field is missing.
        If txtaccname.Text = "" Or IsNothing(txtaccname.Text) Or txtaccno.Text = "" Or IsNothing(txtaccno.Text) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('Account Type, Account Number and Account Name are required fields. ' ); </script>")
            txtaccname.Focus()
            Exit Sub
        End If

        ' A placeholder or blank in any of the three date combos makes the whole date fall back to
        ' today. The chosen parts are stored in session because fp_saveRecord resolves the date
        ' the same way.
        If cmbMonth.SelectedItem.Text = "MM" Or cmbDay.SelectedItem.Text = "DD" Or cmbYear.SelectedItem.Text = "YYYY" Or cmbMonth.SelectedItem.Text = "" Or cmbDay.SelectedItem.Text = "" Or cmbYear.SelectedItem.Text = "" Then
            Session("AccountBlncDay") = Date.Today.Day
            Session("AccountBlncMonth") = Date.Today.Month
            Session("AccountBlncYear") = Date.Today.Year
        Else
            Session("AccountBlncDay") = cmbDay.SelectedValue
            Session("AccountBlncMonth") = cmbMonth.SelectedValue
            Session("AccountBlncYear") = cmbYear.SelectedValue
        End If


        ' The stored parts are checked for placeholders again before formatting. Any placeholder
        ' still leads to today's date.
        If Session("AccountBlncMonth").ToString = "MM" Or Session("AccountBlncDay").ToString = "DD" Or Session("AccountBlncYear").ToString = "YYYY" Then
            sBlncDate = gf_ConvertDateToString(System.DateTime.Today.Day, System.DateTime.Today.Month, System.DateTime.Today.Year)
        Else
            sBlncDate = gf_ConvertDateToString(Session("AccountBlncDay"), Session("AccountBlncMonth"), Session("AccountBlncYear"))
        End If

        '---Update all the child account types
        Try
            ' Descendants are updated in two steps. First the direct children are updated by
            ' ParentAccountID. Then ff_GetAllChildNodes lists all descendants, and every row whose
            ' parent is in that list is updated, which covers grandchildren and deeper. For A→B→D,
            ' B is updated first, then D, whose parent B is in "'B','D'". Exceptions in this block
            ' are swallowed, so the account's own update below still runs.
            If TreeView1.SelectedNode.ChildNodes.Count > 0 Then
                sSQLb = "UPDATE AccountList SET AccountTypeID = ?"
                sSQLb = sSQLb & " WHERE ParentAccountID=?;"
                objConnection = CType(Me.Session("cnGlobal"), OleDbConnection)
                Dim cmdChild As New OleDbCommand(sSQLb, objConnection)
                cmdChild.Parameters.AddWithValue("@AccountTypeID", DDAcctype.SelectedValue)
                cmdChild.Parameters.AddWithValue("@ParentAccountID", txtaccno.Text)
                cmdChild.ExecuteNonQuery()

                sAccID = ff_GetAllChildNodes(txtaccno.Text)

                If sAccID <> "" Or IsNothing(sAccID) = False Then
                    sSQLb = "UPDATE AccountList SET AccountTypeID = ?"
                    sSQLb = sSQLb & " WHERE ParentAccountID IN (" & sAccID & ");"
                    objConnection = CType(Me.Session("cnGlobal"), OleDbConnection)
                    Dim cmdDesc As New OleDbCommand(sSQLb, objConnection)
                    cmdDesc.Parameters.AddWithValue("@AccountTypeID", DDAcctype.SelectedValue)
                    cmdDesc.ExecuteNonQuery()
                End If
            End If
        Catch ex As Exception
        End Try


        sSQLb = "UPDATE accountlist set "

        ' The placeholders, in order, are type, name, balance, description, the optional parent,
        ' and then the account id in WHERE. Because OleDb binds by position, the parameters below
        ' must be added in exactly this order.
        sSQLb = sSQLb & "AccountTypeID=?,"
        sSQLb = sSQLb & "accountname=?,OpenBalance=?, AccountDesc=?,"
        ' With no parent chosen, NULL is written directly into the SQL and no placeholder is
        ' added.
        If DDSubAcctOf.SelectedValue = "" Then
            sSQLb = sSQLb & "ParentAccountID=NULL,"
        Else
            sSQLb = sSQLb & "ParentAccountID=?,"
        End If
        ' The date is written into the SQL as a literal. Jet takes dates between # marks; other
        ' providers get a quoted string.
        If UCase(Session("gs_DataProvider")) = "JET" Then
            sSQLb = sSQLb & "OpenBalanceDate = #" & MakeUSDATE(sBlncDate, False) & "#, "
        Else
            sSQLb = sSQLb & "OpenBalanceDate = '" & MakeUSDATE(sBlncDate, False) & "',"
        End If
        ' Inactive is stored as -1 and active as 0, the same values fp_saveRecord writes.
        If chkinactive.Checked = True Then
            sSQLb = sSQLb & " IsInactive=-1"
        Else
            sSQLb = sSQLb & " IsInactive=0"
        End If
        sSQLb = sSQLb & " WHERE AccountID=?;"

        Try
            Dim cmdU As New OleDbCommand
            cmdU = New OleDbCommand(sSQLb, Session("cnGlobal"))
            cmdU.Parameters.AddWithValue("@AccountTypeID", DDAcctype.SelectedValue)
            cmdU.Parameters.AddWithValue("@AccountName", gf_CleanString(txtaccname.Text))
            cmdU.Parameters.AddWithValue("@OpenBalance", txtaccBlnc.Text.Trim)
            cmdU.Parameters.AddWithValue("@AccountDesc", gf_CleanString(txtaccDescrpsn.Text.Trim))
            ' This parameter is added under the same condition that added its placeholder. That
            ' keeps the following @AccountID value in the last position.
            If DDSubAcctOf.SelectedValue <> "" Then
                cmdU.Parameters.AddWithValue("@ParentAccountID", DDSubAcctOf.SelectedValue)
            End If
            cmdU.Parameters.AddWithValue("@AccountID", txtaccno.Text)
            cmdU.ExecuteNonQuery()
        Catch ex As Exception
            ' A failed update is shown as a browser alert. The method then returns without
            ' reloading the tree.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('" + ex.Message.ToString + "'); </script>")
            Exit Sub
        Finally
        End Try
        '---sets the selected node to selected---
        If TreeView1.SelectedValue <> "" Then
            ' The selection is set again before PopulateRootLevel clears and rebuilds the root
            ' nodes from the database.
            TreeView1.SelectedNode.Selected = True
        End If
        '--reload default nodes
        PopulateRootLevel()

    End Sub
    ''' <summary>
    ''' Inserts a new account. It uses a zero-row select to get the table layout, and
    ''' OleDbCommandBuilder generates the INSERT from that select. The new row is filled by column
    ''' name and by ordinal, and da.Update sends the one added row. Ordinals 1 and 4 to 6 rely on
    ''' AccountList's column order, which fp_EditMode reads back by the same positions.
    ''' </summary>
    Private Sub fp_saveRecord(ByVal sSQL1 As String, ByVal SQLCount As String)
        'checks for dup no. creates the base table, then
        'creates the new record and gets the connection 
        'string and updates table data.
        Try
            Dim i As Double = gf_ExecuteQueryScalar(SQLCount, Session("cnGlobal"))
            ' Only a count of exactly 1 is reported as a duplicate.
            If i = 1 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('Account No. already exists.' ); </script>")
                txtaccno.Focus()
                Exit Sub
            End If
            Dim da As New OleDbDataAdapter(sSQL1, CType(Session("CnGlobal"), OleDbConnection))
            Dim dt As New DataTable
            Dim cb As New OleDbCommandBuilder(da)
            da.Fill(dt)

            Dim dr As DataRow
            dr = dt.NewRow()
            Dim sCurrencyName As String = String.Empty

            dr("AccountID") = gf_CleanString(txtaccno.Text.Trim)
            ' Column 1 takes the type id from the dropdown, in upper case.
            dr(1) = DDAcctype.SelectedValue.ToUpper
            dr("AccountName") = gf_CleanString(txtaccname.Text.Trim)
            ' A blank parent selection is stored as DBNull. That makes the account a root, picked
            ' up by the NULL test in PopulateRootLevel.
            dr("ParentAccountID") = IIf(DDSubAcctOf.SelectedValue = "", DBNull.Value, DDSubAcctOf.SelectedValue)
            'here index plays major Role 
            dr(4) = gf_CleanString(txtaccDescrpsn.Text.Trim)
            dr(5) = txtaccBlnc.Text.Trim

            ' Same date fallback as fp_update. Placeholders or blanks in the combos mean today's
            ' date, and the parts are kept in session.
            If cmbMonth.SelectedItem.Text = "MM" Or cmbDay.SelectedItem.Text = "DD" Or cmbYear.SelectedItem.Text = "YYYY" Or cmbMonth.SelectedItem.Text = "" Or cmbDay.SelectedItem.Text = "" Or cmbYear.SelectedItem.Text = "" Then
                Session("AccountBlncDay") = Date.Today.Day
                Session("AccountBlncMonth") = Date.Today.Month
                Session("AccountBlncYear") = Date.Today.Year
            Else
                Session("AccountBlncDay") = cmbDay.SelectedValue
                Session("AccountBlncMonth") = cmbMonth.SelectedValue
                Session("AccountBlncYear") = cmbYear.SelectedValue
            End If

            If Session("AccountBlncMonth").ToString = "MM" Or Session("AccountBlncDay").ToString = "DD" Or Session("AccountBlncYear").ToString = "YYYY" Then
                dr(6) = gf_ConvertDateToString(System.DateTime.Today.Day, System.DateTime.Today.Month, System.DateTime.Today.Year)
            Else
                dr(6) = gf_ConvertDateToString(Session("AccountBlncDay"), Session("AccountBlncMonth"), Session("AccountBlncYear"))
            End If

            If chkinactive.Checked = True Then
                dr("IsInActive") = -1
            Else
                dr("IsInActive") = 0
            End If

            ' The server's local time at save is converted to UTC for LastUpdated.
            dr("LastUpdated") = TimeZone.CurrentTimeZone.ToUniversalTime(Now)

            dt.Rows.Add(dr)
            ' After the insert, the tree is reloaded and fp_NewAccount clears the form for the
            ' next entry. On an exception, neither runs and the message is shown as an alert.
            da.Update(dt)

            '--reload node
            PopulateRootLevel()

            fp_NewAccount()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('" + ex.Message.ToString + "'); </script>")
        End Try
    End Sub
    ''' <summary>
    ''' Choosing a node in the tree loads that account into the form and switches the page to edit
    ''' mode.
    ''' </summary>
    Protected Sub TreeView1_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.SelectedNodeChanged

        'Procedure is executed when a node from treeview is selected.       
        ' The Account is set to edit mode here 
        fp_EditMode()
    End Sub
    ''' <summary>
    ''' Lists the possible parents for the selected account. These are accounts of the type in
    ''' DDAcctype, other than the account itself and any of its descendants, so an account cannot be
    ''' placed under itself or its own subtree. For example, with A selected, descendants "'B','D'"
    ''' and type 3, it lists the type-3 accounts other than A, B and D.
    ''' </summary>
    Public Sub fp_setSubAccoutnOfCombo()
        Dim sSQL As String = String.Empty
        Dim SQLCount As String = ""
        Dim sAccIDs As String = ""
        Dim dadAccList As New OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))
        Try
            ' Here we are getting All the ChildNodes of the Selected Node 
            Dim sAccounts As String = ff_GetAllChildNodes(TreeView1.SelectedNode.Value)
            ' NOT IN is added only when there are descendants, since an empty "NOT IN()" is not
            ' valid SQL. The descendant list is pasted into the text, while the type and the id
            ' are bound as the two positional parameters, in that order, in both queries.
            If sAccounts.Trim.Length > 0 Then
                sSQL = "SELECT AccountID,AccountID + ' || ' + AccountName as NAME from accountlist where accounttypeid=? "
                sSQL = sSQL & " and AccountID <> ? AND AccountID NOT IN(" & sAccounts & ")"
                SQLCount = "SELECT COUNT(AccountID) from accountlist where accounttypeid=? "
                SQLCount = SQLCount & "and AccountID <> ? AND AccountID NOT IN(" & sAccounts & ")"
            Else
                sSQL = "SELECT AccountID,AccountID + ' || ' + AccountName as NAME from accountlist where accounttypeid=? "
                sSQL = sSQL & "and AccountID <> ? "
                SQLCount = "SELECT COUNT(AccountID) from accountlist where accounttypeid=? "
                SQLCount = SQLCount & " and AccountID <> ? "

            End If

            Dim cmd As OleDbCommand = New OleDbCommand(SQLCount, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@AccountTypeID", DDAcctype.SelectedValue)
            cmd.Parameters.AddWithValue("@AccountID", TreeView1.SelectedNode.Value)
            ' A zero count empties the list completely. Otherwise the candidates are bound and a
            ' blank "no parent" entry is added and selected.
            If cmd.ExecuteScalar > 0 Then

                dadAccList.SelectCommand.CommandText = sSQL
                dadAccList.SelectCommand.Parameters.Clear()
                dadAccList.SelectCommand.Parameters.AddWithValue("@AccountTypeID", DDAcctype.SelectedValue)
                dadAccList.SelectCommand.Parameters.AddWithValue("@AccountID", TreeView1.SelectedNode.Value)

                If dsAccList.Tables("SubAccount") IsNot Nothing Then
                    dsAccList.Tables("SubAccount").Clear()
                End If

                dadAccList.Fill(dsAccList, "SubAccount")
                DDSubAcctOf.Items.Clear()
                DDSubAcctOf.DataSource = Nothing
                DDSubAcctOf.DataSource = dsAccList.Tables("SubAccount")
                DDSubAcctOf.DataBind()

                DDSubAcctOf.DataValueField = "AccountID"
                DDSubAcctOf.DataTextField = "Name"
                DDSubAcctOf.Items.Add("")
                DDSubAcctOf.SelectedValue = ""
            Else
                DDSubAcctOf.Items.Clear()
                DDSubAcctOf.DataSource = Nothing
                DDSubAcctOf.DataBind()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads the selected account into the form by ordinal position, matching the layout
    ''' fp_saveRecord writes. It rebuilds the parent list, then sets the buttons for editing. The
    ''' type must be set before fp_setSubAccoutnOfCombo runs, because that method filters candidates
    ''' by DDAcctype.
    ''' </summary>
    Public Sub fp_EditMode()
        Dim dr As OleDbDataReader = Nothing
        Try
            Dim sSQL As String
            Dim sParentID As String = Nothing

            Session("ACC_MODE") = "EDIT"

            sSQL = "SELECT * FROM AccountList WHERE AccountID = ?;"

            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, Session("CnGlobal"))
            cmd.Parameters.AddWithValue("@AccountID", TreeView1.SelectedNode.Value)
            dr = cmd.ExecuteReader()
            While dr.Read()
                DDAcctype.SelectedValue = dr(1)
                txtaccno.Text = dr(0) & ""
                txtaccname.Text = dr(2) & ""
                ' A NULL parent becomes "". sParentID therefore stays Nothing only when no row was
                ' found, and in that case the parent list is not rebuilt.
                sParentID = IIf(IsDBNull(dr(3)), "", dr(3)).ToString()
                txtaccDescrpsn.Text = dr(4) & ""
                txtaccBlnc.Text = dr(5) & ""
                ' Concatenating with "" turns the Boolean into "True" or "False", which VB
                ' converts back to Boolean for Checked.
                chkinactive.Checked = CBool(dr("IsInActive")) & ""
                If Not IsDBNull(dr("OpenBalanceDate")) Then
                    ' Day and month are selected by their plain numeric values, the same unpadded
                    ' form fp_NewAccount uses. The year goes through gf_HandleMissingComboItem and
                    ' is not assigned directly.
                    Dim sActDate As Date = dr("OpenBalanceDate")
                    cmbDay.SelectedValue = sActDate.Day
                    cmbMonth.SelectedValue = sActDate.Month
                    gf_HandleMissingComboItem(cmbYear, sActDate.Year.ToString)
                Else
                    ' A missing date shows the placeholders. When saved, fp_update turns those
                    ' placeholders into today's date.
                    cmbDay.SelectedValue = "DD"
                    cmbMonth.SelectedValue = "MM"
                    cmbYear.SelectedValue = "YYYY"
                End If
            End While
            ' The reader is closed before fp_setSubAccoutnOfCombo, because that method opens
            ' another reader on the same session connection.
            dr.Close()
            dr = Nothing
            If sParentID IsNot Nothing Then
                fp_setSubAccoutnOfCombo()
                ' The parent is selected after the list is rebuilt. An empty id selects the blank
                ' entry.
                DDSubAcctOf.SelectedValue = sParentID
            End If
            fp_SetControlAttributesWhileEdit()

            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = Session("giCOA_AllowUpdate")
            lnkUpdate.Enabled = Session("giCOA_AllowUpdate")
            ' The account number is locked in edit mode because fp_update uses it as the key in
            ' "WHERE AccountID=?".
            txtaccno.Enabled = False

        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('" + ex.Message.ToString + "'); </script>")
        Finally
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then
                dr.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Gives both delete controls a browser confirmation. Removing first replaces any earlier
    ''' onclick value.
    ''' </summary>
    Public Sub fp_SetControlAttributesWhileEdit()
        ''sets the control attributes while edit function is used
        cmdDelete.Attributes.Remove("onclick")
        lnkDelete.Attributes.Remove("onclick")
        cmdDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")
        lnkDelete.Attributes.Add("onclick", "javascript: return confirm('Are You Sure You want To Delete The Selected Row ?');")
    End Sub
    Protected Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_NewAccount()
    End Sub
    Protected Sub LnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LnkNew.Click
        fp_NewAccount()
    End Sub
    ''' <summary>
    ''' Switches to NEW mode. It refills both dropdowns, clears the tree selection and the fields,
    ''' and sets the date to today and the balance to 0. It enables Save only when adding is
    ''' allowed, turns off Update, removes the delete confirmation and unlocks the account number.
    ''' It runs on first load, from both New controls, and after a successful save or delete.
    ''' </summary>
    Public Sub fp_NewAccount()
        Try
            Session("ACC_MODE") = "NEW"
            fp_FillAccountTypesCombo()
            If TreeView1.SelectedValue <> "" Then
                TreeView1.SelectedNode.Selected = False
            End If
            txtaccno.Text = ""
            txtaccname.Text = ""
            txtaccDescrpsn.Text = ""
            ' The date parts are assigned as numbers converted to text, for example day 5 becomes
            ' "5". The combo values must therefore be unpadded.
            cmbDay.SelectedValue = Date.Today.Day
            cmbMonth.SelectedValue = Date.Today.Month
            cmbYear.SelectedValue = Date.Today.Year
            txtaccBlnc.Text = "0"
            DDSubAcctOf.SelectedValue = ""
            chkinactive.Checked = False

            txtaccname.Focus()
            cmdSave.Enabled = Session("giCOA_AllowAddNew")
            lnkSave.Enabled = Session("giCOA_AllowAddNew")
            ' The delete confirmation added in edit mode is taken off both delete controls.
            If cmdDelete.HasAttributes = True Then
                cmdDelete.Attributes.Remove("onclick")
                lnkDelete.Attributes.Remove("onclick")
            End If
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            txtaccno.Enabled = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the selected account only when no other account has it as parent. Sub-accounts must
    ''' therefore be deleted first, from the bottom up. The delete goes through gf_DeleteRecord
    ''' keyed on AccountID. The tree and the form are then reset.
    ''' </summary>
    Private Sub fp_DeleteAccount()

        Dim sSQL As String = String.Empty
        Dim iResult As Int16 = 0
        Dim sAcc_no As String

        If TreeView1.SelectedValue = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('Select a record to delete'); </script>")
            Exit Sub
        End If
        sAcc_no = TreeView1.SelectedNode.Value
        If sAcc_no = "" Then Exit Sub
        ' The account id is placed in the SQL as a quoted literal with its apostrophes doubled.
        sSQL = "SELECT COUNT(ParentAccountID) FROM AccountList WHERE ParentAccountID = '" & sAcc_no.Trim.Replace("'", "''") & "';"
        If gf_ExecuteQueryScalar(sSQL, Session("CnGlobal")) <> "0" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('Cannot delete Account because Of Assocaited sub-accounts.\n Delete the sub account(s) first.'); </script>")
            Exit Sub
        Else
            Try
                iResult = gf_DeleteRecord(sAcc_no.Trim, "AccountID", "AccountList", Session("gs_DataProvider"), CType(Session("cnGlobal"), OleDbConnection))

                '--Show Status
                If iResult = 0 Then
                    ' A result of 0 from gf_DeleteRecord is shown as a status-bar message. Either
                    ' way, the tree is rebuilt without the account and the form returns to new
                    ' mode.
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript>window.status='Data Deleted Successfully';</script>")
                End If
                'select Treeview
                PopulateRootLevel()
                fp_NewAccount()
            Catch ex As Exception
                ' On an exception, the message is shown as an alert and only the tree is reloaded;
                ' the form keeps its current values.
                Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Alert Message", "<script language=Javascript> alert('" + ex.Message.ToString + "'); </script>")
                PopulateRootLevel()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' After the update, the image button selects the node again; the link version does not.
    ''' </summary>
    Protected Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_update()
        If TreeView1.SelectedValue <> "" Then
            TreeView1.SelectedNode.Selected = True
        End If
    End Sub

    Protected Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_update()
    End Sub
    Protected Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteAccount()
    End Sub
    Protected Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteAccount()
    End Sub
    ''' <summary>
    ''' Both close controls only register a browser script that calls LogoutNavigator; no
    ''' server-side state is changed here.
    ''' </summary>
    Protected Sub CmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles CmdClose.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Close Window", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(ChartOfAccounts_ChartOfAccounts), "Close Window", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    ''' <summary>
    ''' Both print controls open the same report through gp_OpenReport, passing the session and the
    ''' page.
    ''' </summary>
    Protected Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        gp_OpenReport("Chart Of Accounts File(List)", Session, Page, True, False)
    End Sub
    Protected Sub lnkPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Chart Of Accounts File(List)", Session, Page, True, False)
    End Sub
End Class
