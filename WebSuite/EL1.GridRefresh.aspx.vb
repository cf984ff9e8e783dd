' Drives an expense log grid page that lists ExpenseLog rows for one employee or one project.
' fp_Refresh is the central path: it reads the view mode, ID text, date dropdowns and permission
' flags held in Session, builds the SQL in Session pieces, counts matching rows for the grid's
' virtual paging, then fetches and binds one page. The rows dropdown reuses the stored SQL and
' then calls fp_Refresh again. The user's display choices go to the database as one
' comma-separated string on close and are read back by index in fp_GetLastUserInfo, so both
' methods must keep the same field order.
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web

Imports System.Data
Imports System.Data.OleDb
Imports System.Web.Mail
Imports System.Web.HttpContext
Partial Class EL1
    Inherits System.Web.UI.Page
    Implements System.Web.UI.ICallbackEventHandler

#Region " Web Form Designer Generated Code "

#End Region


#Region "  EXPENSE LOG   "

    Private Sub fp_Refresh(Optional ByVal PageNumber As Integer = 0)
        'PURPOSE: Executes common layout functions including setting grid parameters and populating page and reports
        Dim s_EmpProjID As String
        Dim s_SearchDate As String
        Dim s_DateFilter As String

        ' Page 0 and any other value both end up as the page index, so the grid shows the
        ' requested page before the data is bound.
        If PageNumber = 0 Then '00064 - begin
            CType(Me.gridEL, DataGrid).CurrentPageIndex = 0
        Else
            CType(Me.gridEL, DataGrid).CurrentPageIndex = PageNumber
        End If
        Me.gridEL.PageSize = ddRows.SelectedValue

        ' With no ID entered, no query runs and no Session key is written; only the message is
        ' shown.
        If Me.txtEmpProj.Text = String.Empty Then
            Me.gridEL.Visible = False
            Me.txtMsg.Visible = True
            Exit Sub
        End If

        'Get current EmployeeID or ProjectID
        s_EmpProjID = Me.txtEmpProj.Text
        Session("ItemID") = s_EmpProjID

        s_SearchDate = gf_ConvertDateToString(ddDay.SelectedValue, ddMonth.SelectedValue, ddYear.SelectedValue)

        ' The date filter is built from the same dropdown date that the calendar is then moved to
        ' show.
        s_DateFilter = GetDateFilter(s_EmpProjID, CDate(s_SearchDate), False, "", "")
        Me.Calendar1.VisibleDate = s_SearchDate

        'Build primary SQL statement
        Session("EL_Select") = "SELECT ELID, ELDate, ProjectID, EmployeeID, ExpID, ELUnits, ELCost, " & _
             "ELDescription, ELChgAmt, ELBillable, ELPosted, ELBilled, ELMemoFlag FROM ExpenseLog "

        'We are looking up inputted Employee ID, look by EmployeeID
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            ' Index 0 or 2 filters by employee and any other index filters by project. Doubling
            ' single quotes keeps an ID such as O'Brien as O''Brien inside the literal.
            Session("EL_Where") = " WHERE EmployeeID = '" & Replace(s_EmpProjID, "'", "''") & _
                  "' AND " & s_DateFilter & " "

            If Me.chkSubmitted.Checked Then
                Session("EL_Where") &= "AND (ApprovalStatus=1 and ELPosted=0) "
            End If
            ' Column 4 is shown for employee lookups and column 5 for project lookups, the reverse
            ' of the other branch.
            Me.gridEL.Columns(4).Visible = True
            Me.gridEL.Columns(5).Visible = False
            'Save distinct Projects off to session variable for dropdown filter-finding
            fp_GetCurrentIDs()

        Else    'we are looking up by ProjectID
            Session("EL_Where") = " WHERE ProjectID = '" & Replace(s_EmpProjID, "'", "''") & _
                                   "' AND " & s_DateFilter & " "
            If Me.chkSubmitted.Checked Then
                Session("EL_Where") &= "AND (ApprovalStatus=1 and ELPosted=0) "
            End If
            Me.gridEL.Columns(4).Visible = False
            Me.gridEL.Columns(5).Visible = True
            'Save distinct Employees off to session variable for dropdown filter-finding
            fp_GetCurrentIDs()

            If Session("EL_ReFillDDs") = True Or _
                        Session("EL_CurrentProjectID") <> Session("EL_LastProjectID") Or _
                        Session("EL_CurrentEmployeeID") <> Session("EL_LastEmployeeID") Then
                '20050219 Filters Null Change
            End If
        End If

        ' Users who may not read all employee data are limited to their own rows, or, with the
        ' manager flag, to their own rows plus those of employees whose EmpManager is them.
        If Session("giELReadAllEmpData") = False Then
            If Session("gi_ELAllow_RUD_EmpMNGR") = True Then
                Session("EL_Where") &= " AND ((EmployeeID='" & _
                            Session("gs_UserID") & "') "
                Session("EL_Where") += "OR (EmployeeID IN(SELECT EmployeeID FROM Employee WHERE Employee.EmpManager = '" & _
                            Session("gs_UserID") & "'))) "
            Else
                Session("EL_Where") &= " AND  EmployeeID ='" & _
                                       Session("gs_UserID") & "' "
            End If
        End If

        ' Get maximum rows returned by query
        Session("EL_sSQL") = Session("EL_Select") & _
                              Session("EL_Where") & _
                              Session("gs_EmpFilter") & _
                              Session("EL_OrderByEL") & ";"
        '*******************************************************
        ' Don't remove this next line -- it's needed to set the value of gridEL.VirtualItemCount
        Dim cmdTmp As OleDbCommand = New OleDbCommand("Select COUNT(*) FROM ExpenseLog " & _
                          Session("EL_Where") & _
                          Session("gs_EmpFilter") & _
                          ";", Session("cnGlobal"))

        Dim iRetRecs As Integer

        ' A DBNull count is treated as 1, which keeps the grid visible.
        If Not IsDBNull(cmdTmp.ExecuteScalar) Then
            iRetRecs = CInt(cmdTmp.ExecuteScalar)
        Else
            iRetRecs = 1
        End If

        cmdTmp.Dispose()
        ' VirtualItemCount tells the grid the total across all pages, because only one page of
        ' rows is bound at a time.
        Me.gridEL.VirtualItemCount = iRetRecs
        If iRetRecs > 0 Then
            Me.gridEL.Visible = True
            Me.txtMsg.Visible = False
        Else
            Me.gridEL.Visible = False
            Me.txtMsg.Visible = True
        End If
        '*******************************************************


        ' Now run regular filtered SQL
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("EL_sSQL"), CShort(PageNumber), _
                            CShort(ddRows.SelectedValue), Session("MaximumRecords"), False)

        Call BindGrid(Me.gridEL, dt)

        ' An empty page switches the screen to display-only mode and disables both save controls.
        If dt.Rows.Count <= 0 Then
            'enable display only mode
            Call ShowHideEditPanel(False)
            Me.cmdSave.Enabled = False
            Me.lnkSave.Enabled = False
        End If

        'Populate colors
        fp_ColorCoding()
        ' From here on, an error in fp_SetSecurity or later does not stop the method, so the
        ' update and delete controls still end up disabled after each refresh that gets this far.
        On Error Resume Next
        fp_SetSecurity()
        Me.cmdUpdate.Enabled = False
        Me.lnkUpdate.Enabled = False
        Me.cmdDelete.Enabled = False
        Me.lnkDelete.Enabled = False


    End Sub

    Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        'PURPOSE: Redisplay grid based on new user-selected parameters (i.e. rows per page, page location)
        'NOTES: Grid index set to 0 so user not thrown to nonexistent page

        Me.gridEL.CurrentPageIndex = 0
        Me.gridEL.PageSize = ddRows.SelectedValue 'gets # of rows to display
        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("EL_sSQL"), _
                    CShort(0), CShort(ddRows.SelectedValue), _
                    Session("MaximumRecords"), False)

        Call BindGrid(Me.gridEL, dt)

        ' fp_Refresh then rebuilds the query and binds page 0 again, replacing the binding done
        ' just above.
        fp_Refresh()

    End Sub


    ''' <summary>
    ''' Joins the display choices into one string in a fixed order that fp_GetLastUserInfo reads
    ''' back by position. Any exception is swallowed, so a failed save leaves the earlier stored
    ''' settings in place.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Dim sSettings As String
        Dim CBy As String
        ' Retrieve application settings
        Try
            CBy = Session("gs_UserID").ToUpper
            sSettings = CStr(cmbViewBy.SelectedIndex)  'recID = 0
            sSettings &= "," & txtEmpProj.Text.Trim    'recID = 1
            sSettings &= "," & CStr(cmbPeriod.SelectedIndex)        'recID = 2
            sSettings &= "," & CStr(ddMonth.SelectedIndex)          'recID = 3
            sSettings &= "," & CStr(ddDay.SelectedIndex)            'recID = 4
            sSettings &= "," & CStr(ddYear.SelectedIndex)            'recID = 5
            sSettings &= "," & CStr(ddRows.SelectedIndex)            'recID = 6
            ' CInt of a checked box gives -1 and of an unchecked one gives 0; CBool turns "-1"
            ' back into True when read.
            sSettings &= "," & CInt(Me.chkFilters.Checked)            'recID = 7
            sSettings &= "," & CInt(Me.chkMatchByName.Checked)            'recID = 8

            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "EL_DisplaySettings", sSettings, True, CBy)

        Catch exc As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Clears the page's tables and permission keys, saves the display settings, then asks the
    ''' browser to run LogoutNavigator.
    ''' </summary>
    Private Sub fp_NavigateToHome()
        On Error Resume Next

        dt = Nothing
        dt_Emp = Nothing
        dt_Proj = Nothing
        dt_Expense = Nothing

        Session.Remove("giELAllowUpdate")
        Session.Remove("giELAllowDelete")
        Session.Remove("giELReadAllEmpData")
        Session.Remove("giELAccesTopEval")
        Session.Remove("giELAllowPrint")
        Session.Remove("giELAccesBillCol")
        Session.Remove("giELAllowRemb")
        Session.Remove("giELAllowMarkPaid")
        Session.Remove("giELAllowPost")
        Session.Remove("giELAllowMemo")
        Session.Remove("gi_ELAllowBilledEdit")
        Session.Remove("gi_ELAllowPostedEdit")
        Session.Remove("giELAllowAddNew")
        Session.Remove("giELPostWhenEmpIsMgr")
        Session.Remove("gi_ELAllowDescriptionEdit")
        Session.Remove("HideTaxFieldforExpE")
        Session.Remove("gs_ELFocusID")

        ' WRITE USER VALUES TO DB
        fp_SaveDisplaySettings()


        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(EL1), _
                                        "Alert Message", _
                                        "<script language=Javascript> LogoutNavigator(); </script>")

    End Sub

    ''' <summary>
    ''' Restores the controls from the saved settings string, or presets today's date when fewer
    ''' than four fields come back.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()
        Dim sSettings As String
        Dim aSettings As String()

        ' Retrieve application settings
        sSettings = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "EL_DisplaySettings", "0", True, UCase(Session("gs_UserID")))
        aSettings = Split(sSettings, ",")

        ' UBound above 2 means at least four fields, for example "0,E100,1,2,14,3,1,-1,0".
        If UBound(aSettings) > 2 Then
            cmbViewBy.SelectedIndex = CInt(aSettings(0))
            ' The saved ID is restored only for users who may read all employee data, so other
            ' users keep the ID already in the box.
            If Session("giELReadAllEmpData") = False Then
                'Do Not change employeeID
            Else
                Try
                    txtEmpProj.Text = aSettings(1)
                Catch ex As Exception
                End Try

            End If
            ' Each field is set in its own Try, so a bad or missing value leaves only that control
            ' unchanged and later fields still load.
            Try
                cmbPeriod.SelectedIndex = CInt(aSettings(2))
            Catch
            End Try

            Try
                ddMonth.SelectedIndex = CInt(aSettings(3))
            Catch
            End Try

            Try
                ddDay.SelectedIndex = CInt(aSettings(4))
            Catch
            End Try

            Try
                ddYear.SelectedIndex = CInt(aSettings(5))
            Catch
            End Try

            Try
                ddRows.SelectedIndex = CInt(aSettings(6))
            Catch
            End Try
            Try
                chkFilters.Checked = CBool(aSettings(7))
            Catch ex As Exception

            End Try
        Else
            Try
                'Preselect the current month and current year in the drop-down boxes
                'Subtract one because the months is set to a zero-based index
                ddMonth.SelectedIndex = DateTime.Now.Month() - 1
                ' On the 15th of March, for example, the month index becomes 2 and the day index
                ' 14.
                ddDay.SelectedIndex = DateTime.Now.Day() - 1
                ddYear.SelectedValue = DateTime.Now.Year()
            Catch excpt As Exception

            End Try
        End If
    End Sub

#End Region

#Region " Action BUTTONS !!!"
    ''' <summary>
    ''' The image button and the link both go through the same close path, so settings are saved
    ''' whichever one is used.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub
    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

#End Region


End Class
