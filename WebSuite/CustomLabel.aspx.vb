' Serves a settings page where users give custom captions, data types and input masks to fields
' grouped by table, stored as rows of the CustomLabel table. On first load, Page_Load checks the
' session and permissions, then fills the data type and mask lists and marks each tree field that
' already has a saved row. Clicking a field node runs client script that fills the edit controls
' and posted form values. The update and delete handlers use those values to write or remove rows,
' refresh matching session captions, and rebuild the tree and mask list. Permission flags kept in
' session link the security check to the save and delete guards.
Imports System.Web.HttpUtility
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' Page class for the custom label editor; every request in the handlers below reads and writes
''' session keys, so the page implements IRequiresSessionState to get read-write session access.
''' </summary>
Public Class CustomLabel
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
#Region "Declarations"


#End Region

    ''' <summary>
    ''' Runs on every request. The session and permission checks come first so a rejected request
    ''' ends before any control is set up; client attributes are then re-added on each pass, while
    ''' data loading runs only on the first load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When the ID stored in session does not match the current session's ID, the message is
        ' written and Response.End stops the page, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' This is a separate page-level gate from the read/update flags computed later by
        ' fp_getUserSecurityACtivity.
        If Session("MainSecurity_CL") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page" & "<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' The client-side chkIsGlobal handler runs before each postback; returning false from an
        ' onclick cancels the click, so a reset or update can be stopped in the browser.
        lnkDelete.Attributes.Add("onclick", "javascript:return chkIsGlobal('reset')")
        lnkUpdate.Attributes.Add("onclick", "javascript:return chkIsGlobal('update')")
        cmdUpdate.Attributes.Add("onclick", "javascript:return chkIsGlobal('update')")
        cmdDelete.Attributes.Add("onclick", "javascript:return chkIsGlobal('reset')")

        ' The keypress and keyup handlers let the browser filter and format mask text as it is
        ' typed, without a postback.
        txtMask.Attributes.Add("onkeypress", "javascript:return GetItems(event)")

        txtMask.Attributes.Add("onkeyup", "javascript:return MaskItems(event)")
        cmbMask.Attributes.Add("onkeyup", "javascript:return MaskItems(event)")
        cmbMask.Attributes.Add("onclick", "javascript:FillMask()")
        If Page.IsPostBack = False Then
            ' Order matters: fp_getUserSecurityACtivity must set giCL_AllowRead and
            ' giCL_AllowUpdate in session before fp_ImlementSecurities reads them.
            Call fp_getUserSecurityACtivity(Session("gs_UserID"))
            fp_ImlementSecurities()


            ' The tooltip lists the mask characters the client-side mask handlers accept, one per
            ' line, separated by vbLf.
            Dim Tooltip As String = "Use these characters to create custom masks:"
            Tooltip += vbLf & " (  - Left Parenthesis."
            Tooltip += vbLf & " )  - Right Parenthesis."
            Tooltip += vbLf & "&&&  - Ampersand: For Alpha Numeric characters."
            Tooltip += vbLf & " ?  - Question Mark: For Alpha characters."
            Tooltip += vbLf & " 9  - Number Nine: For Numeric characters."
            Tooltip += vbLf & " -  - Hypen."
            Tooltip += vbLf & " :  - Colon."
            txtMask.ToolTip = Tooltip


            ' These steps run only on the first load. Later, after a save or delete, the click
            ' handlers call getCustomLabelStatus and fillPreDefinedMasks again themselves.
            fp_setControlAttributes()
            fillDataTypeCombo()
            fillPreDefinedMasks()
            getCustomLabelStatus()
            ' Any click inside the tree goes through GetTreeVwNodeId on the client, in addition to
            ' the per-node NavigateUrl scripts set in getCustomLabelStatus.
            trvCustomLabel.Attributes.Add("onclick", "javascript:return GetTreeVwNodeId(event)")
        End If

        ' Runs on every request, including postbacks, so focus returns to the tree after each
        ' update or delete.
        trvCustomLabel.Focus()
    End Sub

    ''' <summary>
    ''' Sets the first-load state of the form: help links, hover images for the image buttons, and
    ''' the editing controls disabled until a node is chosen.
    ''' </summary>
    Private Sub fp_setControlAttributes()
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('" & "../Webihelp/settings/custom_labels.htm" & "',false);return false;")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('" & "../Webihelp/settings/custom_labels.htm" & "',false)")

        ' Update and delete start disabled here, and fp_ImlementSecurities may disable them again
        ' for users without update rights.
        txtMask.Enabled = False
        cmbMask.Enabled = False
        cmbDataType.Enabled = False
        txtcaption.Enabled = False
        cmdDelete.Enabled = False
        cmdUpdate.Enabled = False
        lblMsg.Text = ""

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")

        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")

    End Sub

    ''' <summary>
    ''' Binds the fixed data type choices. The chosen text is saved as-is into cFieldType by
    ''' fp_saveCustomLabel, so these strings are the values stored in the table.
    ''' </summary>
    Private Sub fillDataTypeCombo()

        Dim sListItem() As String = New String() {"String", "Numeric", "Date", "Currency"}
        cmbDataType.DataSource = sListItem
        cmbDataType.DataBind()

    End Sub

    ''' <summary>
    ''' Builds the mask drop-down from the 26 built-in masks followed by any distinct masks already
    ''' saved in CustomLabel that are not built-in. For example, if one saved mask "99/99" is not in
    ''' the built-in list, iLenStore goes from 26 to 27, the array grows to 27 slots, and the mask
    ''' is placed at index 26.
    ''' </summary>
    Private Sub fillPreDefinedMasks()
        Dim sMasksList() As String = New String() {"None(Default)", "999-99-9999", "99-999-9999", "9-9999-9999", _
                      "999-999-999", "99-9999-999", "999.99.9999", "99.999.9999", "999.999.999", "(999)-999-9999", "(99)-999-9999", _
                      "(9)-999-9999", "9-999-9999", "999-999-9999", "9.999.9999", "9-999-9999", "999-9999", _
                      "99-9999999", "&&&", "&&-&", "??-?", "???", "?-??", "&-&&", "&-&-&", "?-?-?"}

        Dim sMaskList1() As String
        Dim objcmd As New OleDbCommand
        Dim dreader As OleDbDataReader
        Dim iLenStore As Integer


        ' sMaskList1 starts as the same array as sMasksList. ReDim Preserve then gives sMaskList1
        ' a new, larger copy, so sMasksList keeps only the built-in entries and the IndexOf
        ' lookups check against them alone.
        iLenStore = sMasksList.Length
        sMaskList1 = sMasksList
        ' If the query below throws, DataBind is skipped in the Catch, so the drop-down keeps
        ' whatever items it already had.
        cmbMask.DataSource = Nothing

        Try
            ' Null and empty masks are filtered out in SQL and DISTINCT removes repeats, so each
            ' saved mask is appended at most once.
            Dim sSQL As String = "Select Distinct cFieldMask from CustomLabel where cFieldMask is Not Null And cFieldMask <> ''"
            objcmd = New OleDbCommand(sSQL, Session("cnGlobal"))
            dreader = objcmd.ExecuteReader

            While dreader.Read
                ' Array.IndexOf compares with Equals, so the match is exact and case-sensitive:
                ' "aaa" would be added even though "???" or "&&&" exist.
                If Array.IndexOf(sMasksList, dreader("cFieldMask")) = -1 Then
                    iLenStore += 1
                    ReDim Preserve sMaskList1(iLenStore - 1)
                    sMaskList1.SetValue(dreader("cFieldMask"), iLenStore - 1)
                End If
            End While
            cmbMask.DataSource = sMaskList1
            cmbMask.DataBind()
        Catch ex As Exception

        Finally
            ' The reader is closed only if it was opened and is still open, which covers failures
            ' before or during ExecuteReader.
            If Not (dreader Is Nothing) AndAlso Not (dreader.IsClosed) Then
                dreader.Close()
            End If

            If Not (objcmd Is Nothing) Then
                objcmd.Dispose()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Loads every CustomLabel row once, then walks a tree that is already built: Nodes(0) is the
    ''' root, its children are table names and their children are field names. Each field node gets
    ''' a check image if a row matches its table and field, plus a NavigateUrl that passes the saved
    ''' values to the client-side fillCustomLabels.
    ''' </summary>
    Private Sub getCustomLabelStatus()
        Try
            Dim tblCustomLabels As DataTable
            tblCustomLabels = New DataTable
            Dim sSQL As String = "SELECT cFieldCaption, cFieldMask, cFieldName, cFieldType, cTableName, CustomLabelID FROM CustomLabel"
            Dim objAdp As OleDb.OleDbDataAdapter
            objAdp = New OleDb.OleDbDataAdapter(sSQL, CType(Session("cnGlobal"), OleDbConnection))

            objAdp.Fill(tblCustomLabels)


            Dim rootNode As TreeNode = Me.trvCustomLabel.Nodes(0)
            ' Clicking the root calls clearControls with "Custom Label", while table nodes pass
            ' their own text (set after the inner loop). The client script uses this to tell root,
            ' table and field clicks apart.
            rootNode.NavigateUrl = "javascript:clearControls(" & Chr(34) & "Custom Label" & Chr(34) & ",this)"

            Dim chldNode As TreeNode
            For childCounter As Integer = 0 To (rootNode.ChildNodes.Count - 1)
                chldNode = rootNode.ChildNodes(childCounter)
                chldNode.ToolTip = chldNode.Text
                Dim m_NodeValue As String = ""
                For grandChildCounter As Integer = 0 To chldNode.ChildNodes.Count - 1
                    Dim grandChildNode As TreeNode
                    grandChildNode = chldNode.ChildNodes(grandChildCounter)
                    Dim sField As String = grandChildNode.Text
                    Dim sTable As String = grandChildNode.Parent.Text
                    ' Field names shown as "Custom..." are stored with "Other" in cFieldName, so
                    ' "Custom Text 1" is looked up as "Other Text 1". The StartsWith test ignores
                    ' case, but Replace is case-sensitive and changes only the exact "Custom".
                    If sField.ToUpper.StartsWith("CUSTOM") Then
                        sField = sField.Replace("Custom", "Other")
                    End If
                    ' DataTable.Select takes a filter expression with quoted literals, so
                    ' fp_filterValue doubles any single quote in the table or field text before it
                    ' goes inside the quotes.
                    Dim dr As DataRow() = tblCustomLabels.Select("cTableName = '" & fp_filterValue(chldNode.Text.Trim) & "'" & " And cFieldName ='" & fp_filterValue(sField.Trim) & "'")
                    If dr.Length > 0 Then
                        grandChildNode.ImageUrl = "Check.gif"
                        ' Only the first matching row is used. Column indexes follow the SELECT
                        ' order, so 0 is cFieldCaption, 1 is cFieldMask and 3 is cFieldType. For
                        ' example, caption "Staff", no mask and type "String" give
                        ' "Staff||||String".
                        m_NodeValue = CStr(dr(0)(0).ToString) & "||" & dr(0)(1).ToString & "||" & dr(0)(3).ToString
                    Else
                        m_NodeValue = ""
                        grandChildNode.ImageUrl = ""
                    End If
                    ' The target keeps the displayed field text (still "Custom..."), not the
                    ' "Other" form. For example, the Employee table and Phone field give
                    ' "Employee||Phone".
                    Dim strTargetField As String = sTable + "||" + grandChildNode.Text
                    ' Every argument is passed through fp_jsString so quotes or angle brackets in
                    ' captions or masks cannot end the single-quoted JavaScript literals early.
                    grandChildNode.NavigateUrl = "javascript:fillCustomLabels(" & "'" & fp_jsString(m_NodeValue) & "'" & "," & "'" & fp_jsString(strTargetField) & "'" & "," & "'" & fp_jsString(trvCustomLabel.ClientID) & "'" & ")"
                    grandChildNode.ToolTip = grandChildNode.Text
                Next
                chldNode.NavigateUrl = "javascript:clearControls('" & fp_jsString(chldNode.Text) & "'" & ",this)"
            Next
        Catch ex As Exception
            Dim eX1 As Exception = ex


        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can be placed inside a quoted literal in a DataTable filter
    ''' or SQL text, e.g. O'Neil becomes O''Neil. Nothing gives an empty string.
    ''' </summary>
    Private Function fp_filterValue(ByVal sValue As String) As String
        If sValue Is Nothing Then Return String.Empty
        Return sValue.Replace("'", "''")
    End Function

    Private Function fp_jsString(ByVal sValue As String) As String
        If sValue Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In sValue
            If c = "\"c OrElse c = "'"c OrElse c = """"c OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c OrElse c = "%"c OrElse Char.IsControl(c) Then
                sb.Append("\u").Append(AscW(c).ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Applies the session flags set by fp_getUserSecurityACtivity. No read right ends the response
    ''' with a message. No update right disables both the button and link forms of update and
    ''' delete; the save and delete routines also check this flag on their own.
    ''' </summary>
    Private Sub fp_ImlementSecurities()
        If Session("giCL_AllowRead") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<CENTER><br><br><br><br><br><br><br><br><br>" & _
            "<FONT Face= 'Verdana' Color ='Navy'>You don't have BillQuick permissions to access this page.</B></FONT><br>" & _
            "<P><P><FONT Face= 'Verdana' Color ='Navy' size='2'>Contact your administrator." & _
            "<BR>Thank You!</FONT></CENTER>")
            Response.End()
        End If

        If Session("giCL_AllowUpdate") = False Then
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Reads the permission string for security area 30 and turns its pipe-separated fields into
    ''' three flags, of which only the first (read) and second (update) are used. Both session flags
    ''' default to True and are only turned off when the global security switch is on.
    ''' </summary>
    Private Function fp_getUserSecurityACtivity(ByVal UID As String) As Boolean
        Dim sPermissionStr As String
        Dim iLen As Short
        Dim iSecLoop As Short
        Dim bSecurity(2) As Byte

        ' These defaults stay in effect whenever security is off or the permission string cannot
        ' be parsed.
        Session("giCL_AllowRead") = True
        Session("giCL_AllowUpdate") = True

        For iLen = 0 To 2
            bSecurity(iLen) = "1"
        Next

        ' The user ID is read again from session here, not taken from the UID parameter.
        sPermissionStr = gf_GetSecuritySettings(30, Session("gs_UserID"), Session("cnGlobal"), True)

        'Replace for User who doesn't have  Field as Update
        sPermissionStr = sPermissionStr.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

        'Convert String to Secuties Array
        iLen = Len(Trim(sPermissionStr)) - 1
        iSecLoop = 0

        Dim i As Short
        ' Reads one character every two positions, skipping the separators. For example, "1|0|1"
        ' has iLen 4, so i is 0, 2 and 4, giving flags 1, 0 and 1 (read allowed, update denied).
        For i = iSecLoop To iLen Step 2
            ' The first Try resets the slot to 1. If the next character cannot be converted to a
            ' byte, the slot keeps that 1. Writing past the third slot throws and is absorbed by
            ' these Try blocks.
            Try
                bSecurity(iSecLoop) = "1"
            Catch
            End Try
            Try
                bSecurity(iSecLoop) = sPermissionStr.Substring(i, 1)
            Catch
                'Note:Need to set the corressponding steps if we miss anything setting by InActiveing from Table So Lead to wrong indexValue so it breaks
            End Try

            iSecLoop = iSecLoop + 1
        Next

        ' A flag of 0 turns the right off only when the session-wide security switch is on.
        If Session("gb_SecurityOn") = True Then
            If ((bSecurity(0) = 0)) Then
                Session("giCL_AllowRead") = False
            End If
            If (bSecurity(1) = 0) Then
                Session("giCL_AllowUpdate") = False
            End If

        End If

    End Function
    ''' <summary>
    ''' Rebuilds the tree marks and mask list only after a successful save, so a newly stored mask
    ''' shows up in the drop-down.
    ''' </summary>
    Protected Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        'if save true, update the custom area
        If fp_saveCustomLabel() Then
            getCustomLabelStatus()
            fillPreDefinedMasks()
            lblMsg.Text = "Data Updated Successfully"
        End If
    End Sub


    ''' <summary>
    ''' Saves caption, type and mask from the form for either a single field or a grouped field.
    ''' Hidden form values give the operation ("1" means the field applies to several tables at
    ''' once), the field name and the table name. Rows are edited in a DataTable and written back
    ''' through the adapter. Returns True only when the write and session refresh finish without an
    ''' exception.
    ''' </summary>
    Private Function fp_saveCustomLabel() As Boolean
        ' This server-side check applies even when the buttons were enabled on the client.
        If Session("giCL_AllowUpdate") = False Then Return False
        Dim sOprStatus As String = Request.Form("hidoprstatus")
        Dim sFName As String = Request.Form("lblFieldName")
        Dim sTableName As String = Request.Form("lblTableName")
        Dim sCaption As String = txtcaption.Text.Trim
        Dim sDataType As String = cmbDataType.Text
        Dim sFMask As String = txtMask.Text.Trim
        Dim objCmd As OleDbCommand
        Dim dblNewID As String
        Dim iReturnValue As Integer

        ' Matches the "Custom" to "Other" renaming used when getCustomLabelStatus looks up rows.
        If sFName.ToUpper.StartsWith("CUSTOM") Then
            sFName = sFName.Replace("Custom", "Other")
        End If
        Dim strSQL As String = "SELECT * FROM CustomLabel;"
        Dim objAdap As OleDbDataAdapter = New OleDbDataAdapter(strSQL, CType(Session("CnGlobal"), OleDbConnection))
        Dim dsCustomLabel As DataTable = New DataTable

        ' OleDbCommandBuilder derives the INSERT and UPDATE commands used by objAdap.Update from
        ' this SELECT, which requires the result to include a primary key or unique column.
        Dim em = New OleDbCommandBuilder(objAdap)
        objAdap.Fill(dsCustomLabel)


        Try
            If sOprStatus = "1" Then
                'code for clicking root node
                Dim TableArray(9) As String
                ' All ten slots start empty. Only the first UpperBound+1 slots are filled by the
                ' Select Case and read by the loop.
                With TableArray
                    .SetValue("", 0)
                    .SetValue("", 1)
                    .SetValue("", 2)
                    .SetValue("", 3)
                    .SetValue("", 4)
                    .SetValue("", 5)
                    .SetValue("", 6)
                    .SetValue("", 7)
                    .SetValue("", 8)
                    .SetValue("", 9)

                End With

                Dim UpperBound As Integer = 0
                ' Each grouped field name maps to the fixed set of tables it is saved under. For
                ' example, "Phone" copies Employee, Client and Vendor into slots 0 to 2 and sets
                ' UpperBound to 2.
                Select Case sFName
                    Case "State Label"
                        Dim aTempTbl() As String = {"Project", "Employee", "Client", "Vendor", "Client Contact", "Company"}
                        aTempTbl.CopyTo(TableArray, 0)
                        UpperBound = CInt(aTempTbl.Length - 1)
                    Case "Zip Label"
                        Dim aTempTbl() As String = {"Project", "Employee", "Client", "Vendor", "Client Contact", "Company"}
                        aTempTbl.CopyTo(TableArray, 0)
                        UpperBound = CInt(aTempTbl.Length - 1)
                    Case "State"
                        Dim aTempTbl() As String = {"Project", "Employee", "Client", "Vendor", "Client Contact", "Company"}
                        aTempTbl.CopyTo(TableArray, 0)
                        UpperBound = CInt(aTempTbl.Length - 1)
                    Case "Zip"
                        Dim aTempTbl() As String = {"Project", "Employee", "Client", "Vendor", "Client Contact", "Company"}
                        aTempTbl.CopyTo(TableArray, 0)
                        UpperBound = CInt(aTempTbl.Length - 1)
                    Case "Phone"
                        Dim aTempTbl() As String = {"Employee", "Client", "Vendor"}
                        aTempTbl.CopyTo(TableArray, 0)
                        UpperBound = CInt(aTempTbl.Length - 1)
                    Case "Fax"
                        Dim aTempTbl() As String = {"Employee", "Client", "Vendor", "Company"}
                        aTempTbl.CopyTo(TableArray, 0)
                        UpperBound = CInt(aTempTbl.Length - 1)
                End Select

                Dim X As Integer
                ' For each table in the group, a new row is added if none matches; otherwise the
                ' existing row's values are overwritten.
                For X = 0 To UpperBound
                    'add the record if table not found

                    Dim dr As DataRow() = dsCustomLabel.Select("cTableName = '" & fp_filterValue(TableArray(X).Trim) & "'" & " And cFieldName ='" & fp_filterValue(sFName.Trim) & "'")
                    If dr.Length = 0 Then
                        Dim drNew As DataRow = dsCustomLabel.NewRow
                        With drNew
                            ' Each new row gets a new Guid as its key.
                            .Item("CustomLabelID") = System.Guid.NewGuid
                            .Item("cTableName") = TableArray(X).Trim
                            .Item("cFieldName") = sFName
                            ' Blank inputs are not written. A new row leaves those columns null,
                            ' and an existing row keeps its stored values, so clearing a caption
                            ' here does not remove it; the delete routine does that.
                            If sDataType <> "" Then .Item("cFieldtype") = sDataType
                            If sCaption <> "" Then .Item("cFieldCaption") = sCaption
                            ' "None(Default)" is the drop-down's no-mask choice and is never
                            ' stored as a mask.
                            If (sFMask <> "") And (sFMask <> "None(Default)") Then .Item("cFieldMask") = sFMask
                        End With

                        dsCustomLabel.Rows.Add(drNew)
                    Else
                        If sDataType <> "" Then dr(0).Item("cFieldtype") = sDataType
                        If sCaption <> "" Then dr(0).Item("cFieldCaption") = sCaption
                        If (sFMask <> "") And (sFMask <> "None(Default)") Then dr(0).Item("cFieldMask") = sFMask
                    End If
                Next
            Else
                'code for child node
                Dim dr As DataRow() = dsCustomLabel.Select("cTableName = '" & fp_filterValue(sTableName.Trim) & "'" & " And cFieldName ='" & fp_filterValue(sFName.Trim) & "'")
                If dr.Length = 0 Then
                    Dim drNew As DataRow = dsCustomLabel.NewRow
                    With drNew
                        .Item("CustomLabelID") = System.Guid.NewGuid
                        .Item("cTableName") = sTableName
                        .Item("cFieldName") = sFName
                        If sDataType <> "" Then .Item("cFieldtype") = sDataType
                        If sCaption <> "" Then .Item("cFieldCaption") = sCaption
                        If (sFMask <> "") And (sFMask <> "None(Default)") Then .Item("cFieldMask") = sFMask
                    End With

                    dsCustomLabel.Rows.Add(drNew)
                Else
                    If sDataType <> "" Then dr(0).Item("cFieldtype") = sDataType
                    If sCaption <> "" Then dr(0).Item("cFieldCaption") = sCaption
                    If (sFMask <> "") And (sFMask <> "None(Default)") Then dr(0).Item("cFieldMask") = sFMask
                End If
            End If
            ' One Update call sends all added and changed rows, so a grouped save writes every
            ' table of the group in one step.
            objAdap.Update(dsCustomLabel)
            ' Refreshes any session caption that other pages read for this table and field. For
            ' grouped saves, the posted table name decides which session keys (if any) change.
            fp_updateCustomSession(sTableName.Trim, sFName.Trim, sCaption)
            Return True
        Catch ex As Exception
            Dim exc As Exception = ex
            lblMsg.Text = "Data could not be updated."
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Maps a table name and field name (not case-sensitive) to the session keys holding display
    ''' captions. An empty newValue restores the built-in default. "ALL" as the field resets that
    ''' table's captions, and "ALL" as the table resets every key listed. Pairs not listed leave the
    ''' session unchanged.
    ''' </summary>
    Private Sub fp_updateCustomSession(ByVal sParentText As String, ByVal sText As String, ByVal newValue As String)
        Try
            Select Case UCase(sParentText.Trim)
                Case "COMPANY"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION"
                            If (newValue <> "") Then
                                Session("CompanyCustomLabel") = newValue
                            Else
                                Session("CompanyCustomLabel") = "Company"
                            End If
                        Case "MAIN EXPENSE TAX (MET)"
                            If (newValue <> "") Then
                                Session("CMainExpenseTax") = newValue
                            Else
                                Session("CMainExpenseTax") = "Main Expense Tax"
                            End If

                        Case "MAIN SERVICE TAX (MST)"
                            If (newValue <> "") Then
                                Session("CMainServiceTax") = newValue
                            Else
                                Session("CMainServiceTax") = "Main Service Tax"
                            End If

                        ' Reached from delete when a whole table is cleared; all three company
                        ' captions go back to their defaults.
                        Case "ALL"
                            Session("CompanyCustomLabel") = "Company"
                            Session("CMainExpenseTax") = "Main Expense Tax"
                            Session("CMainServiceTax") = "Main Service Tax"

                    End Select
                Case "EMPLOYEE"
                    Select Case UCase(sText.Trim)
                        ' For these tables "ALL" behaves like "Caption". Since the delete path
                        ' passes an empty newValue, it also restores the default.
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("gs_Employee_CusLabels_0") = newValue
                            Else
                                Session("gs_Employee_CusLabels_0") = "Employee"
                            End If
                    End Select

                Case "TIME ENTRY"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION"
                            If (newValue <> "") Then
                                Session("TECustomLabel") = newValue
                            Else
                                Session("TECustomLabel") = "Time Entry"
                            End If
                        Case "FLAG1"
                            If (newValue <> "") Then
                                Session("TECustomLabelFlag1") = newValue
                            Else
                                Session("TECustomLabelFlag1") = "Flag 1"
                            End If
                        Case "FLAG2"
                            If (newValue <> "") Then
                                Session("TECustomLabelFlag2") = newValue
                            Else
                                Session("TECustomLabelFlag2") = "Flag 2"
                            End If
                        Case "FLAG3"
                            If (newValue <> "") Then
                                Session("TECustomLabelFlag3") = newValue
                            Else
                                Session("TECustomLabelFlag3") = "Flag 3"
                            End If
                        Case "ALL"
                            Session("TECustomLabel") = "Time Entry"
                            Session("TECustomLabelFlag1") = "Flag 1"
                            Session("TECustomLabelFlag2") = "Flag 2"
                            Session("TECustomLabelFlag3") = "Flag 3"
                    End Select
                Case "VENDOR"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("VNDRCustonLabel") = newValue
                            Else
                                Session("VNDRCustonLabel") = "Vendor"
                            End If
                    End Select
                Case "EXPENSE LOG"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("ELCustomLabel") = newValue
                            Else
                                Session("ELCustomLabel") = "Expense Log"
                            End If
                    End Select
                Case "PROJECT"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("gs_Project_CusLabels_0") = newValue
                            Else
                                Session("gs_Project_CusLabels_0") = "Project"
                            End If
                    End Select
                Case "EXPENSE CODE"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("EC_CustomLabel") = newValue
                            Else
                                Session("EC_CustomLabel") = "Expense"
                            End If
                    End Select
                Case "CLIENT"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("Client_CustomLabel") = newValue
                            Else
                                Session("Client_CustomLabel") = "Client"
                            End If
                    End Select
                Case "ACTIVITY CODE"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("Activity_CustomLabel") = newValue
                            Else
                                Session("Activity_CustomLabel") = "Activity"
                            End If
                    End Select
                Case "BUDGET"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("Budget_CustomLabel") = newValue
                            Else
                                Session("Budget_CustomLabel") = "Budget"
                            End If
                    End Select
                Case "ESTIMATE"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("Estimate_CustomLabel") = newValue
                            Else
                                Session("Estimate_CustomLabel") = "Estimate"
                            End If
                    End Select
                Case "CLIENT CONTACT"
                    Select Case UCase(sText.Trim)
                        Case "CAPTION", "ALL"
                            If (newValue <> "") Then
                                Session("ClientCon_CustomLabel") = newValue
                            Else
                                Session("ClientCon_CustomLabel") = "Client Contact"
                            End If
                    End Select
                ' Reached when every custom label row is deleted.
                Case "ALL"
                    Session("CompanyCustomLabel") = "Company"
                    Session("CMainExpenseTax") = "Main Expense Tax"
                    Session("CMainServiceTax") = "Main Service Tax"
                    Session("gs_Employee_CusLabels_0") = "Employee"
                    Session("TECustomLabel") = "Time Entry"
                    Session("TECustomLabelFlag1") = "Flag 1"
                    Session("TECustomLabelFlag2") = "Flag 2"
                    Session("TECustomLabelFlag3") = "Flag 3"
                    Session("VNDRCustonLabel") = "Vendor"
                    Session("ELCustomLabel") = "Expense Log"
                    Session("gs_Project_CusLabels_0") = "Project"
                    Session("EC_CustomLabel") = "Expense"
                    Session("Client_CustomLabel") = "Client"
                    Session("Activity_CustomLabel") = "Activity"
                    Session("Budget_CustomLabel") = "Budget"
                    Session("Estimate_CustomLabel") = "Estimate"
                    Session("ClientCon_CustomLabel") = "Client Contact"
            End Select
        Catch ex As Exception
            Dim eX1 As Exception = ex

        End Try
    End Sub

    ''' <summary>
    ''' Same as cmdUpdate_Click, for the link form of the button.
    ''' </summary>
    Protected Sub lnkUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        If fp_saveCustomLabel() Then
            lblMsg.Text = "Data Updated Successfully"
            getCustomLabelStatus()
            fillPreDefinedMasks()
        End If
    End Sub

    ''' <summary>
    ''' Registers a script block that closes the browser window when the response loads; cmdClose
    ''' and lnkClose use the same type and key, so only one block is emitted.
    ''' </summary>
    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(CustomLabel), "MyWin", "<script language=Javascript>window.close();</script>")
    End Sub

    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(CustomLabel), "MyWin", "<script language=Javascript>window.close();</script>")
    End Sub

    ''' <summary>
    ''' Unlike update, the tree and mask list are rebuilt whether or not the delete succeeded.
    ''' </summary>
    Protected Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        If fp_deleteCustomLabel() Then
            lblMsg.Text = "Data Deleted Successfully"
        Else
            lblMsg.Text = "Data could not be deleted."
        End If
        getCustomLabelStatus()
        fillPreDefinedMasks()
    End Sub

    ''' <summary>
    ''' Builds one DELETE statement from the posted operation code. "0" deletes one table and field,
    ''' "1" deletes a grouped field across its fixed tables, "2" deletes every row and "3" deletes
    ''' every row of one table. The SQL is run through gf_ExecuteQuery and then the matching session
    ''' captions are reset. Any exception, or a case that produces no SQL, returns False.
    ''' </summary>
    Private Function fp_deleteCustomLabel() As Boolean
        If Session("giCL_AllowUpdate") = False Then Return False
        Dim sOprStatus As String = Request.Form("hidoprstatus")
        Dim iReturnValue As Integer
        Dim objCmd As OleDbCommand
        Dim strSQL As String = String.Empty
        Dim sListValues As String
        Dim sFName As String = Request.Form("lblFieldName")
        Dim sTableName As String = Request.Form("lblTableName")
        ' Same "Custom" to "Other" renaming as in saving, so the delete matches stored field
        ' names.
        If sFName.ToUpper.StartsWith("CUSTOM") Then
            sFName = sFName.Replace("Custom", "Other")
        End If
        Dim sStr As String = String.Empty


        Try
            Select Case sOprStatus
                Case "1"
                    ' The table lists match those in fp_saveCustomLabel, so a grouped delete
                    ' removes exactly the rows a grouped save creates. For example, "Fax" gives IN
                    ' ('Employee','Client','Vendor','Company').
                    Select Case sFName
                        Case "State Label"
                            sStr = "'Project','Employee','Client','Vendor','Client Contact','Company'"
                        Case "Zip Label"
                            sStr = "'Project','Employee','Client','Vendor','Client Contact','Company'"
                        Case "State"
                            sStr = "'Project','Employee','Client','Vendor','Client Contact','Company'"
                        Case "Zip"
                            sStr = "'Project','Employee','Client','Vendor','Client Contact','Company'"
                        Case "Phone"
                            sStr = "'Employee','Client','Vendor'"
                        Case "Fax"
                            sStr = "'Employee','Client','Vendor','Company'"
                    End Select
                    If sStr <> String.Empty Then
                        strSQL = "DELETE FROM CustomLabel WHERE cTableName IN (" & sStr & ") AND cFieldName = '" & Replace(sFName, "'", "''") & "'"
                    End If
                Case "0"
                    strSQL = "DELETE FROM CustomLabel WHERE cTableName = '" & Replace(sTableName, "'", "''") & "' AND cFieldName = '" & Replace(sFName, "'", "''") & "'"
                Case "2"
                    strSQL = "DELETE FROM CustomLabel"
                    ' Setting both names to "ALL" makes fp_updateCustomSession reset every session
                    ' caption.
                    sTableName = "ALL"
                    sFName = "ALL"
                Case "3"
                    strSQL = "DELETE FROM CustomLabel WHERE cTableName='" & Replace(sTableName, "'", "''") & "'"
                    ' "ALL" as the field resets the captions of only this table.
                    sFName = "ALL"
            End Select


            Dim myConn As System.Data.OleDb.OleDbConnection
            myConn = Session("cnGlobal")
            ' An unknown operation code, or a grouped field name not in the list above, leaves
            ' strSQL empty and nothing is deleted.
            If strSQL = String.Empty Then Return False
            gf_ExecuteQuery(myConn, strSQL)
            ' An empty new value makes each affected session caption return to its default.
            fp_updateCustomSession(sTableName.Trim, sFName.Trim, "")
            Return True
        Catch

        End Try

    End Function

    ''' <summary>
    ''' Same as cmdDelete_Click, for the link form of the button.
    ''' </summary>
    Protected Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        If fp_deleteCustomLabel() Then
            lblMsg.Text = "Data Deleted Successfully"
        Else
            lblMsg.Text = "Data could not be deleted."
        End If
        getCustomLabelStatus()
        fillPreDefinedMasks()
    End Sub

    Protected Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        ' Hands the report name, session and page to gp_OpenReport, which handles showing the list
        ' of custom labels.
        gp_OpenReport("Custom Labels File(List)", Session, Me.Page, True, False)
    End Sub

    Protected Sub lnkPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrint.Click

        gp_OpenReport("Custom Labels File(List)", Session, Me.Page, True, False)
    End Sub


End Class
