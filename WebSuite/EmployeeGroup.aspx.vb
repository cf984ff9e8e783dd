Option Explicit On
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Partial Public Class EmployeeGroup
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Page-level table that fp_GridRecords fills with the active non-vendor groups bound to
    ''' gridGroup; fp_clearAll and the sort handler declare their own local tables instead of using
    ''' this field.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Shared command field used only by fp_GridRecords for its count query; it is disposed and set
    ''' to Nothing right after, so no other method can rely on it holding a command.
    ''' </summary>
    Dim l_Cmd As OleDbCommand
    ''' <summary>
    ''' Holds the group list query for fp_GridRecords; other methods build their SQL in locals named
    ''' SSQL or lStr.
    ''' </summary>
    Dim sSQL As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Every request is checked for a live session first; first-time setup runs only on the initial
    ''' GET, while HiddenField1 is reset and the FrmGroups flag is checked on every request,
    ''' postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the stored session ID differs from the current one, for example in a new session
        ' where "ID" was never set, an expiry message is written and Response.End stops the
        ' request, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Security flags are applied before fp_GridRecords so that an empty group list can still
        ' switch Save and Clear All off; fp_GridRecords also applies the saved settings through
        ' fp_LoadGroups.
        If Not Page.IsPostBack Then
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '   Get the Employee Group Combo Data
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            fp_ImplementEmployeeSecurity()
            fp_ControlAttributes()
            fp_DisplayEmployeeCustomLabel()
            fp_PopulateCombos()
            fp_MacSettings()
            fp_GridRecords()
            ' An empty page list makes fp_LoadGroups treat every grid page as new and read its
            ' settings from the database rather than from session.
            Session("EmpGroupPageList") = ""
            ' The employee ID placed here is the key that Save, Clear All and the PreRender
            ' refresh use for all EmployeeGroupDetail reads and writes.
            txtEmpGrp.Text = CStr(Session("txtEmpID"))
            txtEmpName.Text = CStr(Session("txtEmpFName"))
            txtEmpManager.Text = CStr(Session("txtEmpManager"))
        End If
        ' HiddenField1 starts every response at 0; the client scripts added in Page_PreRender set
        ' it to 1, and txtEmpGrp's onfocus script posts back only while it is 1.
        HiddenField1.Value = CStr(0)
        ' When the session flag FrmGroups is "yes", the grid is reloaded once and the flag
        ' cleared, so later postbacks do not reload it again.
        If Session("FrmGroups") = "yes" Then
            fp_GridRecords()
            Session("FrmGroups") = ""
        End If
    End Sub

#Region "Custom Label"

    ''' <summary>
    ''' Builds captions from the session's custom label, e.g. a label of "Staff" gives "Staff ID:",
    ''' "Staff Name:", "Staff Manager:" and "Staff Groups"; any error is discarded so caption setup
    ''' never stops the page load.
    ''' </summary>
    Private Sub fp_DisplayEmployeeCustomLabel()
        Try
            lblEmpId.Text = Session("gs_Employee_CusLabels_0") & " ID:"
            lblEmpName.Text = Session("gs_Employee_CusLabels_0") & " Name:"
            lblNewGroupID.Text = Session("gs_Employee_CusLabels_0") & " Manager:"
            lblTitle.Text = Session("gs_Employee_CusLabels_0") & " Groups"
        Catch
        End Try
    End Sub

#End Region

#Region "Implement Security"

    ''' <summary>
    ''' Session permission values are converted implicitly to the Boolean Enabled property of both
    ''' the image and link version of each action; fp_GridRecords may later turn Save and Clear All
    ''' off again.
    ''' </summary>
    Private Sub fp_ImplementEmployeeSecurity()
        cmdSave.Enabled = Session("AllowGroupUpdate_Emp")
        lnkSave.Enabled = Session("AllowGroupUpdate_Emp")
        cmdClearAll.Enabled = Session("AllowGroupDelete_Emp")
        lnkClearAll.Enabled = Session("AllowGroupDelete_Emp")
    End Sub

#End Region

#Region " AppBrowser Settings"
    ''' <summary>
    ''' Fixed widths for the three text boxes, applied only on the first load.
    ''' </summary>
    Private Sub fp_MacSettings()
        txtEmpGrp.Style.Add("width", "245")
        txtEmpName.Style.Add("width", "244")
        txtEmpManager.Style.Add("width", "246")
    End Sub
#End Region

#Region " Populate Grid "

    ''' <summary>
    ''' Loads the active non-vendor groups ordered by EGID, binds them to gridGroup and pre-checks
    ''' boxes from saved settings; with no rows it shows a message, turns Save and Clear All off and
    ''' leaves only Return enabled.
    ''' </summary>
    Private Sub fp_GridRecords()

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Get the Default Group Record and Display in Screen
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim lintRowCount As Integer
        l_Cmd = New OleDbCommand("Select COUNT(EGID) FROM EmployeeGroup where IsVendorGroup=0 ;", CType(Session("cnGlobal"), OleDbConnection))
        ' A DBNull scalar falls back to a count of 1.
        If Not IsDBNull(l_Cmd.ExecuteScalar) Then
            lintRowCount = CInt(l_Cmd.ExecuteScalar)
        Else
            lintRowCount = 1
        End If
        ' Only the command is released; the connection comes from Session("cnGlobal") and stays
        ' open because every query on this page reuses it.
        l_Cmd.Dispose()
        l_Cmd = Nothing
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Get the Select Records to display in Grid
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sSQL = "SELECT EGID,EGName FROM EmployeeGroup where IsVendorGroup=0 and IsInActive=0 " & _
               "ORDER BY EGID;"
        ' The returned table replaces the dt field, and its row count decides below between
        ' binding the grid and showing the no-group message.
        dt = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSQL, 0, 100, CInt(Session("MaximumRecords")), False)

        If dt.Rows.Count > 0 Then
            gridGroup.DataSource = dt
            gridGroup.DataBind()
            ' Called with default arguments, so fp_LoadGroups always reads the user's saved
            ' settings from the database here.
            fp_LoadGroups()
        Else
            lblNoGroup.Visible = True
            lblNoGroup.Text = "No Group Exist., Please create Employee Groups."
            cmdReturn.Enabled = True
            LnkReturn.Enabled = True
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdClearAll.Enabled = False
            lnkClearAll.Enabled = False
        End If
    End Sub

#End Region

#Region " Control Attributes "

    ''' <summary>
    ''' Client-side wiring: Return closes the popup window, Help opens the help page, and New opens
    ''' Groups.aspx for employees in a sized window; the trailing "return false" on Help and New
    ''' stops those clicks from posting back.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        cmdReturn.Attributes.Add("onclick", "javascript:window.close();")
        LnkReturn.Attributes.Add("onclick", "javascript:window.close();")
        cmdNewHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/employee_group.htm',false);return false;")
        lnkNewHelp.Attributes.Add("href", "javascript:DisplayHelp('/employee_group.htm',false);")
        cmdNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Employee','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkNew.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Groups.aspx?VWBY=Employee','Groups','status=0,top=230,left=250,toolbar=0,,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
    End Sub

#End Region

#Region " Load Groups "

    ''' <summary>
    ''' Pre-checks grid boxes whose EGID appears in the user's EMP_GROUP settings string. On a page
    ''' change (IsSession True) settings come from Session("EmpGroup_" &amp; PageNumber) when the
    ''' page number is found in EmpGroupPageList; otherwise they are fetched through
    ''' gf_GetGroupSettings using the upper-cased user ID.
    ''' </summary>
    Private Sub fp_LoadGroups(Optional ByVal IsSession As Boolean = False, Optional ByVal PageNumber As String = "")
        Const ProcName As String = "fp_LoadGroups"
        Dim blnNewPage As Boolean = True
        Dim strGrpId As String = String.Empty
        Dim iRecordCount As Integer
        Dim strGroupSettings As String
        Dim j As Integer
        Dim strCheck As String
        Dim l_chkInnerBox As CheckBox

        Try
            If IsSession Then
                If Session("EmpGroupPageList") <> "" Then
                    If Session("EmpGroupPageList").IndexOf(PageNumber) >= 0 Then
                        blnNewPage = False
                    Else
                        blnNewPage = True
                    End If
                Else
                    blnNewPage = True
                End If
            Else
                blnNewPage = True
            End If

            ' Only the rows on the current grid page are visited.
            iRecordCount = gridGroup.Items.Count

            If blnNewPage Then
                strGroupSettings = mdlGProc.gf_GetGroupSettings(CType(Session("cnGlobal"), OleDbConnection), UCase(Session("gs_UserID")), "EMP_GROUP", "")
            Else
                strGroupSettings = CStr(Session("EmpGroup_" & PageNumber))
            End If

            If strGroupSettings <> "" Then
                'get the group settings and check the boxes based on these grpids
                For j = 0 To iRecordCount - 1
                    If j < 7 Then
                        strGrpId = "0" & CStr(j + 2)
                    Else
                        strGrpId = CStr(j + 2)
                    End If

                    'find the grpid here...
                    strCheck = gridGroup.Items(j).Cells(1).Text & ""
                    If strCheck <> "" Then
                        ' A substring test against the whole settings string, so an EGID appearing
                        ' anywhere in it checks the row, e.g. settings "G1,G5" check the rows with
                        ' EGID "G1" and "G5".
                        If strGroupSettings.IndexOf(strCheck) >= 0 Then
                            l_chkInnerBox = CType(Me.FindControl("gridGroup$ctl" & strGrpId & "$chkSel"), CheckBox)
                            If l_chkInnerBox IsNot Nothing Then
                                l_chkInnerBox.Checked = True
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            ' Any error is swallowed by the empty Catch, so boxes checked before a failure stay
            ' checked; these resets only clear locals.
            iRecordCount = 0
            j = 0
            strCheck = Nothing
            strGroupSettings = Nothing
            l_chkInnerBox = Nothing
            blnNewPage = False
        End Try
    End Sub

#End Region

#Region " Populate Comobos"

    ''' <summary>
    ''' Builds the employee list and stores it in Session("EmpGroupData") without binding it here.
    ''' Users without the read-all permission get only their own record; others get every employee
    ''' whose Status is null or 'Active'.
    ''' </summary>
    Private Sub fp_PopulateCombos()
        Const cTable As String = "EMPLOYEE"
        Const ProcName As String = "fp_PopulateCombos"
        Dim SSQL As String

        'If user login id is not an ADMIN show the particular employee records
        If Session("AllowReadUpdateDeleteAll_Emp") = False Then
            SSQL = "SELECT EmployeeID, EmployeeID as ID "
            ' Single quotes in the user ID are doubled, e.g. O'Neil becomes O''Neil, so the
            ' literal stays intact inside the SQL text.
            SSQL += " FROM Employee WHERE Employee.EmployeeID = '" & Replace(CStr(Session("gs_UserID")), "'", "''") & "' " & _
                    "AND (Status IS NULL OR Status='Active')" & _
                    " ORDER BY EmployeeID;"
        Else
            SSQL = "SELECT EmployeeID, EmployeeID as ID "
            SSQL += " FROM Employee WHERE (Status IS NULL OR Status='Active') ORDER BY EmployeeID;"
        End If

        Session("EmpGroupData") = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SSQL, 1, 10, CInt(Session("MaximumRecords")), True)
    End Sub

#End Region

#Region " Save  Button Click"

    ''' <summary>
    ''' The image button and the link button share fp_SaveGroup.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveGroup()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveGroup()
    End Sub

#End Region

#Region " Display Selected Value"

    ''' <summary>
    ''' Runs from lblEmpId's PreRender, so it executes on every rendered request after postback
    ''' events. It reads name and manager for the ID typed in txtEmpGrp through a positional
    ''' parameter, fills the text boxes, then fp_RefreshGrid in Finally resets the checkboxes to the
    ''' stored memberships.
    ''' </summary>
    Private Sub fp_DisplaySelectedGroupValues()
        Const ProcName As String = "fp_DisplaySelectedGroupValues"

        Dim lStr As String = String.Empty
        Dim lobjRead As OleDbDataReader = Nothing
        Dim lCmd As OleDbCommand = Nothing
        ' Last row index on the current page; with an empty grid it is -1, so the For loops below
        ' never run.
        Dim l_intRecordCount As Short = CShort(gridGroup.Items.Count - 1)
        Dim l_str As String = String.Empty
        Dim lstrEmpGrp As String = txtEmpGrp.Text

        lStr = "SELECT EmpFName, EmpManager FROM Employee WHERE EmployeeID = ?;"

        Dim sCount As Short
        Dim l_chkInnerBox As CheckBox

        Try
            lCmd = New OleDbCommand(lStr, CType(Session("cnGlobal"), OleDbConnection))
            lCmd.Parameters.AddWithValue("?", lstrEmpGrp)
            lobjRead = lCmd.ExecuteReader

            While lobjRead.Read
                ' An empty or null first name leaves the previous text in place, while a non-null
                ' manager value is always copied, even when empty.
                If Not IsDBNull(lobjRead("EmpFName")) AndAlso lobjRead("EmpFName") <> "" Then
                    txtEmpName.Text = CType(lobjRead("EmpFName"), String)
                End If
                If Not IsDBNull(lobjRead("EmpManager")) Then
                    txtEmpManager.Text = CType(lobjRead("EmpManager"), String)
                End If

                For sCount = 0 To l_intRecordCount
                    If sCount < 7 Then
                        l_str = "0" & CStr(sCount + 2)
                    Else
                        l_str = CStr(sCount + 2)
                    End If

                    l_chkInnerBox = CType(Me.FindControl("gridGroup$ctl" & l_str & "$chkSel"), CheckBox)

                    If l_chkInnerBox IsNot Nothing Then
                        If l_chkInnerBox.Checked Then
                        End If
                    End If
                Next
            End While

        Catch ex As Exception
        Finally
            ' The reader is closed before fp_RefreshGrid runs its own reader on the same session
            ' connection.
            If lobjRead IsNot Nothing Then lobjRead.Close()
            lobjRead = Nothing
            lStr = Nothing
            If lCmd IsNot Nothing Then lCmd.Dispose()
            lCmd = Nothing
            sCount = 0
            l_intRecordCount = 0
            l_chkInnerBox = Nothing

            ' Placed in Finally so the checkboxes are refreshed even when the name lookup fails.
            fp_RefreshGrid(lstrEmpGrp)
            lstrEmpGrp = Nothing
        End Try
    End Sub
#End Region

#Region "Refresh Grid"

    ''' <summary>
    ''' First unchecks every box on the current page, then for each EmployeeGroupDetail row of pID
    ''' checks the grid row whose cell-1 EGID matches. An ID with no detail rows leaves all boxes
    ''' unchecked. Because this runs at PreRender after any DataBind, it also replaces
    ''' ItemDataBound's pre-check of the ALL row unless a detail row with EGID "ALL" exists.
    ''' </summary>
    Private Sub fp_RefreshGrid(ByVal pID As String)
        Const ProcName As String = "fp_RefreshGrid"

        Dim lStr As String = String.Empty
        Dim lCmd As OleDbCommand = Nothing
        Dim lobjRead As OleDbDataReader = Nothing
        Dim l_intRecordCount As Short = CShort(gridGroup.Items.Count - 1)
        Dim l_str As String = String.Empty

        lStr = "Select EGID FROM EmployeeGroupDetail WHERE EmployeeID = ?;"

        Dim sCount As Short
        Dim l_chkInnerBox As CheckBox

        Try
            lCmd = New OleDbCommand(lStr, CType(Session("cnGlobal"), OleDbConnection))
            lCmd.Parameters.AddWithValue("?", pID)
            lobjRead = lCmd.ExecuteReader

            For sCount = 0 To l_intRecordCount
                If sCount < 7 Then
                    l_str = "0" & CStr(sCount + 2)
                Else
                    l_str = CStr(sCount + 2)
                End If

                l_chkInnerBox = CType(Me.FindControl("gridGroup$ctl" & l_str & "$chkSel"), CheckBox)

                If l_chkInnerBox IsNot Nothing Then
                    l_chkInnerBox.Checked = False
                End If
            Next

            ' Each reader row is compared with every grid row, so the work is detail rows times
            ' page rows.
            If lobjRead.HasRows Then
                While lobjRead.Read

                    For sCount = 0 To l_intRecordCount
                        If sCount < 7 Then
                            l_str = "0" & CStr(sCount + 2)
                        Else
                            l_str = CStr(sCount + 2)
                        End If

                        l_chkInnerBox = CType(Me.FindControl("gridGroup$ctl" & l_str & "$chkSel"), CheckBox)

                        If l_chkInnerBox IsNot Nothing Then
                            ' With Option Strict off this compares the reader's field and the cell
                            ' text as strings, e.g. EGID "SALES" matches a cell showing "SALES".
                            If lobjRead("EGID") = gridGroup.Items(sCount).Cells(1).Text Then
                                l_chkInnerBox.Checked = True
                            End If
                        End If
                    Next
                End While
            End If

        Catch ex As Exception
        Finally
            If lobjRead IsNot Nothing Then lobjRead.Close()
            lobjRead = Nothing
            If lCmd IsNot Nothing Then lCmd.Dispose()
            lCmd = Nothing
            lStr = Nothing
            l_chkInnerBox = Nothing
            sCount = 0
            l_intRecordCount = 0
        End Try
    End Sub

#End Region

#Region " Save GroupID "

    ''' <summary>
    ''' Collects the EGIDs of checked and unchecked boxes on the current page, deletes this
    ''' employee's detail rows for the unchecked ones, then inserts rows for checked ones not
    ''' already stored. Rows on other grid pages are not touched. There is no transaction, so
    ''' statements run before a failure stay applied.
    ''' </summary>
    Private Sub fp_SaveGroup()
        Const ProcName As String = "fp_SaveGroup"

        Dim lstrChkChecked As String = String.Empty
        Dim lstrChkUnChecked As String = String.Empty
        Dim lStr As String = String.Empty
        Dim l_Id As String = String.Empty
        Dim l_str As String = String.Empty
        Dim iRecordCount As Integer = gridGroup.Items.Count

        l_Id = txtEmpGrp.Text

        Dim i As Integer
        Dim l_chkInnerBox As CheckBox
        Dim lCmd As OleDbCommand
        Dim lGuid As Guid

        Try
            For i = 0 To iRecordCount - 1
                If i < 7 Then
                    l_str = "0" & CStr(i + 2)
                Else
                    l_str = CStr(i + 2)
                End If

                l_chkInnerBox = CType(Me.FindControl("gridGroup$ctl" & l_str & "$chkSel"), CheckBox)
                If l_chkInnerBox IsNot Nothing Then
                    If l_chkInnerBox.Checked Then
                        ' Each EGID is followed by a comma, e.g. "A,B," splits into "A", "B" and a
                        ' final empty entry, so a length above 1 below means at least one ID was
                        ' collected.
                        lstrChkChecked = lstrChkChecked & gridGroup.Items(i).Cells(1).Text & ","
                    ElseIf l_chkInnerBox.Checked = False Then
                        lstrChkUnChecked = lstrChkUnChecked & gridGroup.Items(i).Cells(1).Text & ","
                    End If
                End If
            Next

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Split the stringa and Insert record into DB
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim myStrings() As String
            myStrings = Split(lstrChkChecked, ",")

            Dim myUnStrings() As String
            myUnStrings = Split(lstrChkUnChecked, ",")

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Delete if necessary
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim x As Integer = myUnStrings.Length
            If x > 1 Then
                For i = 0 To x - 1
                    lStr = "DELETE FROM EmployeeGroupDetail WHERE (EmployeeID = ? " & _
                                                               "AND EGID = ?);"

                    ' OleDb parameters are positional: the employee ID must be added before the
                    ' EGID to match the order of the ? markers.
                    lCmd = New OleDbCommand(lStr, CType(Session("cnGlobal"), OleDbConnection))
                    lCmd.Parameters.AddWithValue("?", l_Id)
                    lCmd.Parameters.AddWithValue("?", myUnStrings(i))
                    lCmd.ExecuteNonQuery()
                    lCmd.Dispose()
                Next
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Insert Group ID if necessary
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            x = myStrings.Length
            If x > 1 Then
                For i = 0 To x - 1
                    ' The empty last split entry is skipped, and ff_ChechDupe prevents a second
                    ' row for the same employee and group pair.
                    If myStrings(i) <> "" AndAlso Not ff_ChechDupe(l_Id, myStrings(i)) Then
                        ' A fresh GUID string becomes the EGDetailID key of each inserted row.
                        lGuid = Guid.NewGuid
                        lStr = "INSERT INTO EmployeeGroupDetail(EGDetailID, EmployeeID, EGID) " & _
                                                        "VALUES(? , ?, ?);"
                        lCmd = New OleDbCommand(lStr, CType(Session("cnGlobal"), OleDbConnection))
                        lCmd.Parameters.AddWithValue("?", lGuid.ToString)
                        lCmd.Parameters.AddWithValue("?", l_Id)
                        lCmd.Parameters.AddWithValue("?", myStrings(i))
                        lCmd.ExecuteNonQuery()
                        lCmd.Dispose()
                    End If
                Next
            End If
        Catch ex As Exception
            ' The failure reason is shown in the message label; the PreRender refresh still resets
            ' the boxes to what the database holds.
            lblNoGroup.Visible = True
            lblNoGroup.Text = "Groups could not be saved: " & ex.Message
        Finally
            lCmd = Nothing
            iRecordCount = 0
            i = 0
            lstrChkChecked = Nothing
            lstrChkUnChecked = Nothing
            lStr = Nothing
            l_Id = Nothing
            l_chkInnerBox = Nothing
            lGuid = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one EmployeeGroupDetail row already links val1 as EmployeeID to
    ''' val2 as EGID; the Object scalar is compared with 0 through late binding.
    ''' </summary>
    Private Function ff_ChechDupe(ByVal val1 As String, ByVal val2 As String) As Boolean
        Dim sSql As String = "SELECT Count(*) FROM EmployeeGroupDetail WHERE EmployeeID=? AND EGID=?"
        Dim cmd As OleDbCommand = New OleDbCommand(sSql, CType(Session("cnGlobal"), OleDbConnection))
        cmd.Parameters.AddWithValue("?", val1)
        cmd.Parameters.AddWithValue("?", val2)

        If cmd.ExecuteScalar > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
#End Region

#Region "Clear All"
    ''' <summary>
    ''' The image button and the link button share fp_clearAll.
    ''' </summary>
    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClearAll.Click
        fp_clearAll()
    End Sub

    Private Sub lnkClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClearAll.Click
        fp_clearAll()
    End Sub

    ''' <summary>
    ''' Deletes every membership of the employee in txtEmpGrp except EGID 'ALL', then rebinds the
    ''' grid without fp_LoadGroups; the PreRender refresh then re-checks boxes from the remaining
    ''' stored rows. This query lists groups with IsInActive &lt;&gt; -1, a different filter from
    ''' fp_GridRecords.
    ''' </summary>
    Private Sub fp_clearAll()

        Dim lCmd As New OleDbCommand("DELETE FROM EmployeeGroupDetail WHERE EmployeeID = ? AND EGID <> 'ALL';", CType(Session("cnGlobal"), OleDbConnection))
        lCmd.Parameters.AddWithValue("?", txtEmpGrp.Text)
        lCmd.ExecuteNonQuery()
        lCmd.Dispose()

        Dim dt As New DataTable
        Dim SSQL As String

        SSQL = "SELECT EGID,EGName FROM EmployeeGroup where IsVendorGroup=0 AND IsInActive <>-1  " & _
               "ORDER BY EGID;"
        ' The local dt hides the page-level field, so the field keeps whatever fp_GridRecords
        ' stored.
        dt = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SSQL, 0, 100, CInt(Session("MaximumRecords")), False)

        gridGroup.DataSource = dt
        gridGroup.DataBind()

    End Sub
#End Region

#Region "Datagrid Event"

    ''' <summary>
    ''' For the row whose EGID is "ALL" the checkbox is checked and disabled, and the name cell is
    ''' rewritten from the custom label, e.g. "Staff" gives "ALL Staffs"; the checkbox lookup uses
    ''' the same index-plus-2 naming as the other loops.
    ''' </summary>
    Protected Sub gridGroup_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridGroup.ItemDataBound
        ' Security Groups - Set to ALL to CHECKED and disable
        'Default ALL = 0

        If e.Item.Cells(1).Text.Trim = "ALL" Then
            Dim GrpId As String = String.Empty
            Dim Index As Short = CShort(e.Item.ItemIndex)
            Dim l_chkInnerBox As CheckBox
            If (Index < 7) Then
                GrpId = "0" & CStr(Index + 2)
                l_chkInnerBox = CType(Me.FindControl("gridGroup$ctl" & GrpId & "$chkSel"), CheckBox)
            Else
                l_chkInnerBox = CType(Me.FindControl("gridGroup$ctl" & CStr(Index + 2) & "$chkSel"), CheckBox)
            End If
            If l_chkInnerBox IsNot Nothing Then
                l_chkInnerBox.Checked = True
                l_chkInnerBox.Enabled = False
            End If
            e.Item.Cells(2).Text = "ALL&nbsp;" & Session("gs_Employee_CusLabels_0") & "s"
        End If
    End Sub

    ''' <summary>
    ''' fp_GridRecords rebinds the new page and applies database settings, then fp_LoadGroups runs
    ''' again in page mode with the page index as its key.
    ''' </summary>
    Private Sub gridGroup_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridGroup.PageIndexChanged
        gridGroup.CurrentPageIndex = e.NewPageIndex
        fp_GridRecords()

        fp_LoadGroups(True, CStr(gridGroup.CurrentPageIndex))
    End Sub

#End Region

#Region "Sort Grid"

    ''' <summary>
    ''' Clicking the same column again flips the order, and a new column starts ascending, e.g.
    ''' EGName twice gives "EGName ASC" then "EGName DESC"; the last field and order are kept in
    ''' session across postbacks.
    ''' </summary>
    Private Sub gridGroup_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridGroup.SortCommand

        Dim strSort As String
        Dim SSQL As String

        If Session("fs_EmpLastSortField") = e.SortExpression.ToString() Then
            If Session("fs_EmpLastSortOrder") = "ASC" Then
                strSort = e.SortExpression.ToString() & " DESC"
                Session("fs_EmpLastSortOrder") = "DESC"
            Else
                strSort = e.SortExpression.ToString() & " ASC"
                Session("fs_EmpLastSortOrder") = "ASC"
            End If
        Else
            strSort = e.SortExpression.ToString() & " ASC"
            Session("fs_EmpLastSortOrder") = "ASC"
        End If
        Session("fs_EmpLastSortField") = e.SortExpression.ToString()

        Dim dt As New DataTable
        SSQL = "SELECT EGID,EGName FROM EmployeeGroup where IsVendorGroup=0  AND IsInActive <>-1     " & _
               "ORDER BY " & strSort & ";"
        ' The grid is rebound with the sorted list and boxes re-applied from the database;
        ' clearing the page list makes later page changes read settings from the database again.
        dt = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SSQL, 0, 10, CInt(Session("MaximumRecords")), True)
        gridGroup.DataSource = dt
        gridGroup.DataBind()
        fp_LoadGroups()
        Session("EmpGroupPageList") = ""
    End Sub

#End Region

#Region "Return"
    ''' <summary>
    ''' Both return controls turn off scroll restoring and redirect to Employee.aspx.
    ''' </summary>
    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdReturn.Click
        Me.MaintainScrollPositionOnPostBack = False
        Response.Redirect("Employee.aspx")
    End Sub

    Private Sub LnkReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkReturn.Click
        Me.MaintainScrollPositionOnPostBack = False
        Response.Redirect("Employee.aspx")
    End Sub
#End Region

#Region "Pre Render"

    ''' <summary>
    ''' Attributes are added on every render. The list link and icon open frmList.aspx targeted at
    ''' txtEmpGrp; the link and Save set HiddenField1 to 1, so the next focus on txtEmpGrp posts
    ''' back and lblEmpId's PreRender reloads name, manager and checkboxes. Typing a "[" clears the
    ''' box, and leaving it calls gf_HideListBox for the match list.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        listlink.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&CRul=True&reqtextbxName=txtEmpGrp&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        imgList.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&CRul=True&reqtextbxName=txtEmpGrp&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        listlink.Attributes.Add("onclick", "document.getElementById('HiddenField1').value=1;")
        txtEmpGrp.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtEmpGrp.Attributes.Add("autocomplete", "off")
        txtEmpGrp.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'EmployeeGroup.aspx','||')")
        txtEmpGrp.Attributes.Add("onfocus", "if( document.getElementById('HiddenField1').value==1) __doPostBack('txtEmpGrp','');")
        cmdSave.Attributes.Add("onclick", "document.getElementById('HiddenField1').value=1;")
        lnkSave.Attributes.Add("onclick", "document.getElementById('HiddenField1').value=1;")
        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
    End Sub

    ''' <summary>
    ''' Drives fp_DisplaySelectedGroupValues, so every rendered request reloads the employee details
    ''' and stored group checks.
    ''' </summary>
    Protected Sub Label1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmpId.PreRender
        fp_DisplaySelectedGroupValues()
    End Sub

#End Region

End Class
