#Region " Imports "
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.data
Imports System.Data.OleDb
Imports System.configuration
#End Region 'Imports

Partial Public Class ExpenseFeeSchedule
    Inherits System.Web.UI.Page  ' System.Web.UI.Page

#Region " web forms designer "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs at the Init stage, before Page_Load; its only work is the call to InitializeComponent,
    ''' whose body is empty.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Temporary holder for the sort counter. Its real value lives in ViewState("num"), and the
    ''' sort handler reloads it from there on each sort, so the field carries nothing between
    ''' requests.
    ''' </summary>
    Private num As Short

#Region " Page Load "

    ''' <summary>
    ''' Every request first checks that the session still belongs to this browser. On first load it
    ''' runs the setup chain in a fixed order. On a postback it saves any header edits and, when a
    ''' schedule has just been created, rebinds to show it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Session("ID") must equal the current SessionID. When it does not, a message is written
        ' and Response.End stops the request, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Copied from the session on every request, postbacks included, so the hidden
        ' decimal-places field always matches the session setting.
        Me.txtDecPlaces.Value = Session("No_Decimals")
        gp_AddGlobalClientVar(Me.Page)
        ' The first-load order matters. fp_CheckSecurity sets the permission flags that the
        ' schedule dropdown reads to decide on the add popup. fp_floodGrid and fp_floodOtherfields
        ' need the dropdown already bound. fp_SetAttributes reads the Enabled states that security
        ' set. Assignvals snapshots the header values only after fp_floodOtherfields has filled
        ' them.
        If IsPostBack = False Then
            ' Clearing DelFS lets fp_floodScheduleIdsDropDown open the add-schedule popup when no
            ' schedules exist. The delete handlers set it to "true" to suppress that popup.
            Session("DelFS") = ""
            Session("WhereClause") = ""
            ' The call needs its parentheses-free Call form only for style; what matters is that
            ' labels are set before the grid binds its headers.
            Call fp_AssignCustomLabels() 'Assign the Expense Dropdown to the custom label.
            Call fp_adoptBrowserCompatability()
            Call fp_CheckSecurity(Session("gs_UserID"))
            Call fp_floodScheduleIdsDropDown()
            Call fp_floodGrid()
            Call fp_floodOtherfields()
            ' Disables Save and Update until fp_AddNewMode, at the end of this chain, enables Save
            ' again according to b_AllowUpdate.
            Call fp_initProperties()
            Call fp_SetAttributes()
            ' Records the loaded description and status as the baseline that CheckNameStatusChange
            ' compares against on later postbacks.
            Call Assignvals()
            Call fp_BuildAJAXDataTables()
            Call fp_AddNewMode()
        Else
            ' Page_Load runs before control event handlers, so pending description or status edits
            ' are saved to the schedule they were loaded for before any selection change or button
            ' handler moves on.
            Call CheckNameStatusChange()
            ' A non-empty Session("NewEFSID") asks for the schedule list to be rebound with that
            ' ID selected. The key is cleared afterwards, so the rebind happens on one postback
            ' only.
            If Session("NewEFSID") <> "" Then
                ' Controls are re-enabled only when the no-records flag is False and the
                ' alternate-check flag is True. fp_ReverseNoRecordsFound then sets both flags to
                ' False.
                If CBool(Session("EFS_NoRecords") = False And Session("EFS_AlternateCheck") = True) Then
                    Call fp_ReverseNoRecordsFound()
                End If
                Call fp_floodScheduleIdsDropDown()
                ' Set after the rebind, because binding replaces the items. The ID has to be among
                ' the rebound FSExpID values for the selection to take.
                ddScheduleID.SelectedValue = Session("NewEFSID")
                Call fp_floodGrid()
                Call fp_floodOtherfields()
                Session("NewEFSID") = ""
                ' Leaves the editor empty, in add mode, for the newly selected schedule.
                Call fp_AddNewMode()
            End If
        End If
    End Sub

#End Region 'PageLoad

#Region " Page Variable Declarations "
    ''' <summary>
    ''' Starting state before fp_AddNewMode: neither Save nor Update can be clicked.
    ''' </summary>
    Private Sub fp_initProperties()
        cmdSave.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        lnkSave.Enabled = False
    End Sub
#End Region 'Page Variable Declarations

#Region " fp_adoptBrowserCompatability "
    ''' <summary>
    ''' Applies fixed inline widths to the header inputs. It runs only on first load, and the widths
    ''' persist through view state on postbacks.
    ''' </summary>
    Private Sub fp_adoptBrowserCompatability()
        txtMarkup.Style.Add("width", "154")
        txttax1.Style.Add("width", "156")
        txttax2.Style.Add("width", "153")
        txttax3.Style.Add("width", "151")
        chkReimb.Style.Add("width", "129")
        ddScheduleID.Style.Add("width", "168")
        txtDescription.Style.Add("width", "249")
        ddStatus.Style.Add("width", "98")
        txtFind.Style.Add("width", "120")
    End Sub
#End Region


#Region " fp_CheckSecurity "
    ''' <summary>
    ''' Reads the user's permission string into eight one-character flags. When security is on, it
    ''' turns session permission flags off, then enables or disables each button and link pair from
    ''' those flags. The permission flags stay in the session for the rest of the page's handlers.
    ''' </summary>
    Private Sub fp_CheckSecurity(ByVal UID As String)

        ' A missing MainSecurity_EFS key compares equal to False under late binding, so an unset
        ' key also ends the request here.
        If Session("MainSecurity_EFS") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' Eight slots, indexes 0 to 7. A string "1" assigned to a Byte slot is converted to the
        ' number 1.
        Dim lv_user_security(7) As Byte
        Dim lv_i, lv_Incr As Short
        Dim lv_strSecurity As String

        Try
            'Get read, write, print and delete settings stored in database
            'Then set the buttons to enabled or disabled based on the user's permissions
            Session("b_AllowRead") = True
            Session("b_AllowUpdate") = True
            Session("b_AllowDeleteEFS") = True
            Session("b_AllowDeleteEFS_Row") = True
            Session("b_AllowAddNew") = True
            Session("b_AllowPrint") = True
            Session("giEFS_SkipEmployeeControl") = True 'by default the user is restricted by employee including SUPERVISOR
            ' Presets every slot to 1, so a slot the settings string never reaches counts as
            ' allowed.
            For lv_i = 0 To 7
                lv_user_security(lv_i) = "1"
            Next

            ' The string is read below as single-character flags at even offsets, separated by one
            ' delimiter character.
            lv_strSecurity = gf_GetSecuritySettings(12, Session("gs_UserID"), Session("cnGlobal"), True)

            'WE ARE SIMULATING OLD LAYOUT OF MODULE SECURITY FOR THE EMPLOYEE SECURITY WE NEED TO RETURN TWO ADDITIONAL CHARCTERS
            lv_strSecurity = lv_strSecurity.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

            ' The Replace chain above fills empty fields with 1. Three passes are needed because
            ' Replace does not overlap matches: "1|||0" becomes "1|1||0" after one pass and
            ' "1|1|1|0" after two. Stepping by 2 then reads offsets 0, 2, 4 and 6 into slots 0 to
            ' 3.
            lv_Incr = 0
            ' An empty string skips the loop entirely. A string longer than 15 characters pushes
            ' lv_Incr past 7; the assignment then throws inside the inner Try, so extra flags are
            ' ignored.
            For lv_i = 0 To Len(Trim(lv_strSecurity)) - 1 Step 2
                Try
                    ' Resets the slot to 1 first. If the next character cannot convert to a Byte,
                    ' the conversion throws, the error is swallowed, and the slot keeps meaning
                    ' allowed.
                    lv_user_security(lv_Incr) = "1"
                Catch ex As Exception
                End Try

                Try
                    lv_user_security(lv_Incr) = lv_strSecurity.Substring(lv_i, 1)
                Catch ex As Exception
                End Try
                lv_Incr = lv_Incr + 1
            Next

            ' The slot order is: 0 read, 1 update, 2 delete schedule, 3 add, 4 delete row, 5
            ' print, 6 employee control. Only a flag of 0 removes a permission; any other digit
            ' leaves it True.
            If Session("gb_SecurityOn") = True Then
                If lv_user_security(0) = 0 Then  'Read
                    Session("b_AllowRead") = False
                End If

                If lv_user_security(1) = 0 Then  'Update
                    Session("b_AllowUpdate") = False
                End If

                If lv_user_security(2) = 0 Then  'Delete
                    Session("b_AllowDeleteEFS") = False
                End If

                If lv_user_security(3) = 0 Then  'Add
                    Session("b_AllowAddNew") = False
                End If

                If lv_user_security(4) = 0 Then  'Delete row
                    Session("b_AllowDeleteEFS_Row") = False
                End If

                If lv_user_security(5) = 0 Then  'Print
                    Session("b_AllowPrint") = False
                End If

                If gvi_NumOfPaidUsers < 5 Then 'for the standard version no need to check control no matter what is the value of the control
                    Session("giEFS_SkipEmployeeControl") = True
                Else
                    ' CBool of the Byte gives False only for a 0 flag. A False here makes
                    ' fp_BuildAJAXDataTables restrict the expense list through EmployeeControl.
                    Session("giEFS_SkipEmployeeControl") = CBool(lv_user_security(6)) 'if employee group or employee in control then restrict entries in activity only to employees in control
                End If
            End If

            ' Denied read access ends the response. Because this check comes after the flags are
            ' applied, read can only be denied when security is on.
            If Session("b_AllowRead") = False Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<CENTER><br><br><br><br><br><br><br><br><br>" & _
                "<FONT Face= 'Verdana' Color ='Navy'>You don't have permissions to access this page." & _
                "</B></FONT><br><P><P><FONT Face= 'Verdana' Color ='Navy' size='2'>" & _
                "Contact your administrator.<BR>Thank You!</FONT></CENTER>")
                Response.End()
            End If

            ' Each button and link pair mirrors one session permission: add for New and New
            ' Schedule, update for Update, delete-schedule, print, and delete-row.
            If Session("b_AllowAddNew") = True Then
                cmdNew.Enabled = True
            Else
                cmdNew.Enabled = False
            End If
            If Session("b_AllowAddNew") = True Then
                lnkNew.Enabled = True
            Else
                lnkNew.Enabled = False
            End If
            If Session("b_AllowAddNew") = True Then
                cmdNewScheduleID.Enabled = True
            Else
                cmdNewScheduleID.Enabled = False
            End If
            If Session("b_AllowAddNew") = True Then
                lnkNewScheduleID.Enabled = True
            Else
                lnkNewScheduleID.Enabled = False
            End If
            If Session("b_AllowUpdate") = True Then
                cmdUpdate.Enabled = True
            Else
                cmdUpdate.Enabled = False
            End If
            If Session("b_AllowUpdate") = True Then
                lnkUpdate.Enabled = True
            Else
                lnkUpdate.Enabled = False
            End If
            If Session("b_AllowDeleteEFS") = True Then
                cmdDelScheduleID.Enabled = True
            Else
                cmdDelScheduleID.Enabled = False
            End If
            If Session("b_AllowDeleteEFS") = True Then
                lnkdelsched.Enabled = True
            Else
                lnkdelsched.Enabled = False
            End If
            If Session("b_AllowPrint") = True Then
                cmdPrint.Enabled = True
            Else
                cmdPrint.Enabled = False
            End If
            If Session("b_AllowPrint") = True Then
                lnkPrint.Enabled = True
            Else
                lnkPrint.Enabled = False
            End If
            If Session("b_AllowDeleteEFS_Row") = True Then
                cmdDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
            End If
            If Session("b_AllowDeleteEFS_Row") = True Then
                lnkDelete.Enabled = True
            Else
                lnkDelete.Enabled = False
            End If

        Catch ex As Exception
            ' Any error ends the method early. Buttons already set and permission flags already
            ' written to the session keep their values.
            Exit Sub
        End Try
    End Sub
#End Region

#Region " fp_SetAttributes "
    ''' <summary>
    ''' Wires client-side handlers by function name: help, rate-field focus and blur, the
    ''' new-schedule popup, delete confirmation, employee and expense autocomplete, and image swaps.
    ''' It runs on first load only, after fp_CheckSecurity, because it reads the Enabled states that
    ''' security set.
    ''' </summary>
    Private Sub fp_SetAttributes()

        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/management/expense_fee_schedule.htm','false')")
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/management/expense_fee_schedule.htm','false')")
        txtcost.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtcost.Attributes.Add("onblur", "javascript:RatesEdited('txtcost')")
        txtMarkup.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtMarkup.Attributes.Add("onblur", "javascript:RatesEdited('txtMarkup')")
        txttax1.Attributes.Add("onfocus", "javascript:Focused(this)")
        txttax1.Attributes.Add("onblur", "javascript:RatesEdited('txttax1')")
        txttax2.Attributes.Add("onfocus", "javascript:Focused(this)")
        txttax2.Attributes.Add("onblur", "javascript:RatesEdited('txttax2')")
        txttax3.Attributes.Add("onfocus", "javascript:Focused(this)")
        txttax3.Attributes.Add("onblur", "javascript:RatesEdited('txttax3')")
        cmdNewScheduleID.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../FeeSchedule/AddNewEFS.aspx','AddNew','status=0,top=300,left=250,toolbar=0,height=210,scrollbars=0,resizable=0, width=454');Nwnd.focus();")
        ' The popup link gets its href only when adding is allowed, so without that permission the
        ' link opens nothing.
        If cmdNewScheduleID.Enabled = True Then
            lnkNewScheduleID.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../FeeSchedule/AddNewEFS.aspx','AddNew','status=0,top=300,left=250,toolbar=0,height=210,scrollbars=0,resizable=0, width=454');Nwnd.focus();")
        End If
        ' The confirm handler goes only on enabled delete controls. A False result from confirm
        ' cancels the postback.
        If cmdDelete.Enabled = True Then
            cmdDelete.Attributes.Add("onclick", "JavaScript:return confirm('Are You Sure To Delete the Selected Row');")
            lnkDelete.Attributes.Add("onclick", "JavaScript:return confirm('Are You Sure To Delete the Selected Row');")
        End If
        ' Pairs each text box with its group dropdown: a change in one calls Clear with the
        ' other's id.
        txtEmp.Attributes.Add("OnChange", "JavaScript:Clear('ddEGID')")
        ddEGID.Attributes.Add("OnChange", "JavaScript:Clear('txtEmp')")
        txtExp.Attributes.Add("OnChange", "JavaScript:Clear('ddXGID')")
        ddXGID.Attributes.Add("OnChange", "JavaScript:Clear('txtExp')")
        txtExp.Attributes.Add("Onfocus", "JavaScript:Change(this,'ddXGID')")
        txtEmp.Attributes.Add("Onfocus", "JavaScript:Change(this,'ddEGID')")
        txtEmp.Attributes.Add("onkeyup", "javascript:GetItems(this,'Emp',event)")
        ' Turns off the browser's own form history so it does not cover the lstMatch list that
        ' GetItems fills while typing.
        txtEmp.Attributes.Add("autocomplete", "off")
        txtEmp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmp')")

        txtExp.Attributes.Add("onkeyup", "javascript:GetItems(this,'Exp',event)")
        txtExp.Attributes.Add("autocomplete", "off")
        txtExp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtExp')")

        imgListEmp.Attributes.Add("onclick", "javascript:SetList('txtEmp')")
        ' The session flag is concatenated into the script, so SetList receives the text "True" or
        ' "False".
        ImgListExpense.Attributes.Add("onclick", "javascript:SetList('txtExp','" & Session("giEFS_SkipEmployeeControl") & "')")

        imgListEmp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgListEmp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")

        ImgListExpense.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        ImgListExpense.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        fp_AllowImageGlowOnButtons()

    End Sub 'fp_SetAttributes
#End Region

#Region " fp_AllowImageGlowOnButtons "
    ''' <summary>
    ''' Swaps each button image for its glow version on mouse over and restores it on mouse out. It
    ''' is called from fp_SetAttributes, so it runs on first load.
    ''' </summary>
    Public Sub fp_AllowImageGlowOnButtons()
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")

        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdAssign.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdAssign.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdNewScheduleID.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNewScheduleID.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")

        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")

        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")

        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdDelScheduleID.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelScheduleID.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")

        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")

        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")

        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")
    End Sub
#End Region

#Region " fp_floodEmpExpAndGroupsDropDowns "
    ''' <summary>
    ''' Rebinds both group dropdowns to the groups whose IsInActive is not -1. Rebinding replaces
    ''' the items and so drops any selection, which is why the callers run this before choosing
    ''' values. Errors leave the lists as they were.
    ''' </summary>
    Private Sub fp_floodEmpExpAndGroupsDropDowns()
        Try
            'grab all the info for the dropdowns
            ddEGID.DataSource = getTable("Select EGID from EmployeeGroup where IsInActive <> -1;")
            ddEGID.DataValueField = "EGID"
            ddEGID.DataBind()
            ' The blank item is inserted after DataBind, which would otherwise remove it. At index
            ' 0 it makes SelectedValue "" mean no group, which ff_ReqFields relies on.
            ddEGID.Items.Insert(0, "")

            'grab all the info for the dropdowns
            ddXGID.DataSource = getTable("Select XGID from ExpenseGroup where IsInActive <> -1;")
            ddXGID.DataValueField = "XGID"
            ddXGID.DataBind()
            ddXGID.Items.Insert(0, "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills a new DataTable through the shared session connection. DataAdapter.Fill opens and
    ''' closes a closed connection itself. Any failure returns Nothing, so callers that call Select
    ''' on the result throw and fall into their own Catch.
    ''' </summary>
    Private Function getTable(ByVal sql As String) As DataTable
        Try
            Dim da As New OleDb.OleDbDataAdapter(sql, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            Dim dt As New DataTable
            da.Fill(dt)
            Return dt
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region

#Region " fp_floodGrid "
    ''' <summary>
    ''' Loads the detail rows of the selected schedule, in the stored sort order, and binds them to
    ''' the grid. It keeps the table and its adapter in the session, so the save, update and delete
    ''' paths can push changes through that adapter. Every such path calls this again afterwards to
    ''' refill from the database.
    ''' </summary>
    Private Sub fp_floodGrid()
        Try
            ' The ORDER BY text comes from the GRIDSORTFIELD_EFS setting, which the grid's sort
            ' handler writes as a column name followed by ASC or DESC. "EmployeeID" is passed in
            ' the same call.
            Dim lv_str_OrderBy As String = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "GRIDSORTFIELD_EFS", "EmployeeID", True, Session("gs_UserID").ToUpper)
            Dim lv_dt_ScheduleDetails As New DataTable
            ' With an empty dropdown, SelectedValue is "" and the query returns no rows. The Find
            ' WhereClause is not applied here, so any refill drops an active search filter.
            Dim lv_da_ScheduleDetails As New OleDb.OleDbDataAdapter("Select * from FeeScheduleDetailExp where FSEXPID='" & ddScheduleID.SelectedValue.Trim.Replace("'", "''") & "' " & lv_str_OrderBy, CType(Session("cnGlobal"), OleDb.OleDbConnection))
            ' The builder attaches itself to the adapter, so the adapter's later Update calls can
            ' generate INSERT, UPDATE and DELETE commands from the SELECT. The variable is never
            ' read again.
            Dim lv_cb_ScheduleDetails As New OleDb.OleDbCommandBuilder(lv_da_ScheduleDetails)
            lv_da_ScheduleDetails.Fill(lv_dt_ScheduleDetails)
            grdExpenseFeeSchedule.DataSource = lv_dt_ScheduleDetails
            grdExpenseFeeSchedule.DataBind()
            ' Other handlers find rows in this table by FSCounter rather than by grid index.
            ' Lookups therefore still work when sorting or Find bind a different view to the grid.
            Session("dt_ExpScheduleDetails") = lv_dt_ScheduleDetails
            Session("da_ExpScheduleDetails") = lv_da_ScheduleDetails
        Catch ex As Exception
        End Try
    End Sub 'fp_floodGrid
#End Region

#Region " fp_floodScheduleIdsDropDown "
    ''' <summary>
    ''' Loads every schedule header. With none, the page is switched to its no-records state and, if
    ''' allowed, the add popup is opened. Otherwise the list is bound, the table and adapter are
    ''' cached in the session, and the assigned flag is refreshed. Errors are swallowed and leave
    ''' the earlier bindings in place.
    ''' </summary>
    Private Sub fp_floodScheduleIdsDropDown()
        Try

            Dim lv_dt_Schedule As New DataTable
            Dim lv_da_Schedule As New OleDb.OleDbDataAdapter("Select FSExpID,FSNAME,Status from FeeScheduleExp", CType(Session("cnGlobal"), OleDb.OleDbConnection))
            lv_da_Schedule.Fill(lv_dt_Schedule)
            ' Built after Fill, but still attached to the adapter, so the later Update calls for
            ' header edits and deletes have generated commands.
            Dim lv_cb_Schedule As New OleDb.OleDbCommandBuilder(lv_da_Schedule)

            If lv_dt_Schedule.Rows.Count = 0 Then
                Call fp_NoRecordsFound()
                ' DelFS is "true" after a schedule delete, so removing the last schedule does not
                ' immediately pop up the add window.
                If Session("DelFS") <> "true" Then
                    If CBool(Session("b_AllowAddNew") = True) Then
                        ' Registered under the type and the key "Open Window", so the block is
                        ' emitted at most once per request.
                        Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Open Window", "<script language=Javascript>var Nwnd= window.open('../FeeSchedule/AddNewEFS.aspx','AddNew','status=0,top=300,left=250,toolbar=0,height=210,scrollbars=0,resizable=0, width=454');Nwnd.focus();</script>")
                    End If
                End If
                ' Leaves the session table and adapter from the previous fill unchanged.
                Exit Sub
            End If

            ' No DataTextField is set, so each item's text equals its FSExpID value. That is why
            ' other methods use SelectedItem.Text, SelectedValue and Text interchangeably as the
            ' schedule ID.
            ddScheduleID.DataValueField = "FSExpID"
            ddScheduleID.DataSource = lv_dt_Schedule
            ddScheduleID.DataBind()
            Session("dt_ExpSchedule") = lv_dt_Schedule
            Session("da_ExpSchedule") = lv_da_Schedule

            If CBool(Session("NewRecordAdded") = True) Then
                ' NewRecordAdded is a one-shot flag: it selects the last item, then is reset so
                ' later rebinds keep the default selection.
                ddScheduleID.SelectedIndex = ddScheduleID.Items.Count - 1
                Session("NewRecordAdded") = False
            End If
            Call fp_CheckifSFSAssigned()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " fp_floodOtherfields "
    ''' <summary>
    ''' Finds the cached header row for the selected schedule and fills the description and status
    ''' controls. It saves both values, plus the selected ID as PrevSchedule, so UpdateSFSTable can
    ''' later write edits back to that same row. When no row matches, indexing the empty result
    ''' throws and the controls keep their old values.
    ''' </summary>
    Private Sub fp_floodOtherfields()
        Dim lv_drArr() As DataRow
        Try
            Dim lv_dt_Schedule As DataTable = Session("dt_ExpSchedule")

            ' Quotes in the ID are doubled so the value stays a single literal in the DataTable
            ' filter expression.
            lv_drArr = lv_dt_Schedule.Select("FSExpID='" & ddScheduleID.SelectedValue.Trim.Replace("'", "''") & "'")
            If Not IsDBNull(lv_drArr(0).Item("FSNAME")) Then txtDescription.Text = lv_drArr(0).Item("FSNAME")
            If Not IsDBNull(lv_drArr(0).Item("Status")) Then ddStatus.SelectedValue = lv_drArr(0).Item("Status")
            ' Stored even when DBNull, unlike the controls above, which skip DBNull values.
            Session("str_status") = lv_drArr(0).Item("Status")
            Session("str_desc") = lv_drArr(0).Item("FSNAME")
            ' Stored quote-escaped because UpdateSFSTable places it directly inside a Select
            ' filter.
            Session("PrevSchedule") = ddScheduleID.SelectedItem.Text.Trim.Replace("'", "''")
        Catch ex As Exception

        Finally
            lv_drArr = Nothing
        End Try
    End Sub
#End Region

#Region " ddScheduleID_SelectedIndexChanged "
    ''' <summary>
    ''' Switching schedules reloads the grid and header fields, rebinds the group lists, takes a new
    ''' baseline for change detection, refreshes the assigned flag, and empties the editor. Edits
    ''' made to the previous header were already saved by CheckNameStatusChange in Page_Load,
    ''' against PrevSchedule.
    ''' </summary>
    Private Sub ddScheduleID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddScheduleID.SelectedIndexChanged
        Try
            fp_floodGrid()
            fp_floodOtherfields()
            fp_floodEmpExpAndGroupsDropDowns()
            Call Assignvals()
            Call fp_CheckifSFSAssigned()
            Call fp_clearControls()

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " fp_Selectchange "
    ''' <summary>
    ''' Loads the selected grid row into the editor. The group lists are rebound first, because that
    ''' clears their selection; the row's groups are chosen afterwards. With no grid selection, or
    ''' on any error, the editor is simply cleared.
    ''' </summary>
    Private Sub fp_Selectchange()
        Try
            Call fp_floodEmpExpAndGroupsDropDowns()
            Call fp_showDropdowns(True)

            If grdExpenseFeeSchedule.SelectedIndex = -1 Then
                Call fp_clearControls()
                Exit Sub
            End If
            Dim lv_dt_ScheduleDetails As DataTable = Session("dt_ExpScheduleDetails")
            Dim lv_drArr() As DataRow
            ' The cell at index 12 of the selected grid item is read as the row's FSCounter key.
            ' The key is matched against the session table, not the grid's data source.
            lv_drArr = lv_dt_ScheduleDetails.Select("FSCounter='" & grdExpenseFeeSchedule.SelectedItem.Cells(12).Text & "'")
            ' Appending "" turns a DBNull into an empty string, so null columns show as blank text
            ' boxes.
            txtEmp.Text = lv_drArr(0).Item("EmployeeID") & ""

            If lv_drArr(0).Item("EGID") & "" <> "" Then
                gf_HandleMissingComboItem(ddEGID, lv_drArr(0).Item("EGID"))
            End If

            txtExp.Text = lv_drArr(0).Item("ExpID") & ""

            If lv_drArr(0).Item("XGID") & "" <> "" Then
                gf_HandleMissingComboItem(ddXGID, lv_drArr(0).Item("XGID"))
            End If

            txttax1.Text = lv_drArr(0).Item("Tax1_Rate") & ""
            txttax2.Text = lv_drArr(0).Item("Tax2_Rate") & ""
            txttax3.Text = lv_drArr(0).Item("Tax3_Rate") & ""
            txtcost.Text = lv_drArr(0).Item("ExpCost") & ""
            txtMarkup.Text = lv_drArr(0).Item("FSExpMarkup") & ""
            ' The save paths store Reimbursable as -1 or 0. A 0 unchecks the box and any other
            ' number checks it. A DBNull becomes "", whose numeric comparison throws, and the
            ' Catch then clears the editor.
            If (lv_drArr(0).Item("Reimbursable") & "") = 0 Then
                chkReimb.Checked = False
            Else
                chkReimb.Checked = True
            End If

            ' An existing row is being edited, so Update follows the update permission while Save
            ' is switched off just below.
            If CBool(Session("b_AllowUpdate") = True) Then
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
            End If

            lnkSave.Enabled = False
            cmdSave.Enabled = False

            If CBool(Session("b_AllowDeleteEFS_Row") = True) Then
                cmdDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
            End If

            If CBool(Session("b_AllowDeleteEFS_Row") = True) Then
                lnkDelete.Enabled = True
            Else
                lnkDelete.Enabled = False
            End If

        Catch ex As Exception
            Call fp_clearControls()

        End Try
    End Sub
#End Region
#Region " fp_showDropdowns "
    ''' <summary>
    ''' Shows the employee and expense inputs. Only a True flag changes anything; a False flag
    ''' leaves the current visibility as it is.
    ''' </summary>
    Private Sub fp_showDropdowns(ByVal flag As Boolean)
        If flag = True Then
            txtEmp.Visible = flag
            ddEGID.Visible = flag
            txtExp.Visible = flag
            ddXGID.Visible = flag
        End If
    End Sub
#End Region
#Region " grdExpenseFeeSchedule_SelectedIndexChanged "
    Private Sub grdExpenseFeeSchedule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdExpenseFeeSchedule.SelectedIndexChanged
        Call fp_Selectchange()
    End Sub
#End Region

#Region " cmdNew_Click "
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        Call fp_newRecord()
    End Sub
#End Region

#Region " fp_newRecord "
    ''' <summary>
    ''' Prepares the editor for a new detail row, but only when at least one schedule exists in the
    ''' cached header table. Otherwise it alerts and hides the group dropdowns.
    ''' </summary>
    Private Sub fp_newRecord()
        Call fp_floodEmpExpAndGroupsDropDowns()
        Call fp_showDropdowns(True)
        If CType(Session("dt_ExpSchedule"), DataTable).Rows.Count > 0 Then
            Call fp_clearControls()
            ' New follows the add permission, but Save is enabled here whatever the permissions.
            ' fp_AddNewMode, by contrast, gates Save on b_AllowUpdate.
            cmdNew.Enabled = CBool(Session("b_AllowAddNew"))
            lnkNew.Enabled = CBool(Session("b_AllowAddNew"))
            cmdSave.Enabled = True
            lnkSave.Enabled = True
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Message", "<script language=Javascript> alert('Please Create a New Schedule First.'); </script>")
            ddEGID.Visible = False
            ddXGID.Visible = False
        End If
    End Sub
#End Region

#Region " fp_clearControls "
    ''' <summary>
    ''' A SelectedIndex of -1 drops the selection, so each dropdown shows its blank first item.
    ''' </summary>
    Private Sub fp_clearControls()
        ddEGID.SelectedIndex = -1
        ddXGID.SelectedIndex = -1
        txtEmp.Text = ""
        txtExp.Text = ""
        txtcost.Text = ""
        txtMarkup.Text = ""
        txttax1.Text = ""
        txttax2.Text = ""
        txttax3.Text = ""
        chkReimb.Checked = False
    End Sub
#End Region

#Region " cmdSave_Click "
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        Call fp_saveRecord()
    End Sub
#End Region

#Region " fp_saveRecord "
    ''' <summary>
    ''' Validates the inputs, then builds a new detail row keyed by a new Guid. Blank rates are
    ''' filled from the chosen expense's defaults, or with 0 when only an expense group is given.
    ''' The Amount is computed, the row is added to the session table, and the session adapter
    ''' inserts it. Any failure shows one generic alert.
    ''' </summary>
    Private Sub fp_saveRecord()
        Try
            Call fp_showDropdowns(False)

            ' The message names the employee label when both employee inputs are empty, and the
            ' expense label otherwise.
            If ff_ReqFields() = False Then
                If txtEmp.Text = "" And ddEGID.SelectedValue = "" Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Message", "<script language=Javascript>alert('Please choose an " & Session("gs_Employee_CusLabels_0") & " or " & Session("gs_Employee_CusLabels_0") & " Group')</script>")
                Else
                    Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Message", "<script language=Javascript>alert('Please choose an " & Session("EC_CustomLabel") & " or " & Session("EC_CustomLabel") & " Group')</script>")
                End If
                Call fp_showDropdowns(True)
                Exit Sub
            End If
            Dim lv_dt_ScheduleDetails As DataTable = Session("dt_ExpScheduleDetails")
            Dim lv_dr_ScheduleDetails As DataRow = lv_dt_ScheduleDetails.NewRow
            lv_dr_ScheduleDetails("FSCounter") = System.Guid.NewGuid
            ' The item's text is the FSExpID value, so the new row links to the selected schedule.
            lv_dr_ScheduleDetails("FSEXPID") = ddScheduleID.SelectedItem.Text.Trim

            ' With an expense ID, defaults come from the matching row of the Expense table.
            ' drArr(0) is only touched where a field is blank or the box is unchecked, so a
            ' missing expense fails only when a default is actually needed, and then the Catch
            ' shows the save error.
            If txtExp.Text <> "" Then
                Dim drArr() As DataRow = getTable("Select * from Expense").Select("ExpID='" & txtExp.Text.Trim & "'")
                lv_dr_ScheduleDetails("EmployeeID") = txtEmp.Text.Trim
                lv_dr_ScheduleDetails("ExpID") = txtExp.Text.Trim
                ' A blank dropdown selection stores an empty string rather than DBNull.
                lv_dr_ScheduleDetails("EGID") = ddEGID.SelectedItem.Text.Trim
                lv_dr_ScheduleDetails("XGID") = ddXGID.SelectedItem.Text.Trim

                If txtcost.Text.Trim <> "" Then
                    ' CDbl throws on non-numeric text; the Catch turns that into the save error
                    ' alert.
                    lv_dr_ScheduleDetails("ExpCost") = CDbl(txtcost.Text.Trim)
                Else
                    lv_dr_ScheduleDetails("ExpCost") = drArr(0).Item("ExpCost")
                End If
                If txtMarkup.Text.Trim <> "" Then
                    ' Assigned as text. The DataRow converts it to the column's type, or throws
                    ' for text that does not fit.
                    lv_dr_ScheduleDetails("FSExpMarkup") = txtMarkup.Text.Trim
                Else
                    lv_dr_ScheduleDetails("FSExpMarkup") = drArr(0).Item("ExpMarkup")
                End If
                If txttax1.Text.Trim <> "" Then
                    lv_dr_ScheduleDetails("Tax1_Rate") = CDbl(txttax1.Text.Trim)
                Else
                    lv_dr_ScheduleDetails("Tax1_Rate") = drArr(0).Item("Tax1_Rate")
                End If
                If txttax2.Text.Trim <> "" Then
                    lv_dr_ScheduleDetails("Tax2_Rate") = CDbl(txttax2.Text.Trim)
                Else
                    lv_dr_ScheduleDetails("Tax2_Rate") = drArr(0).Item("Tax2_Rate")
                End If
                If txttax3.Text.Trim <> "" Then
                    lv_dr_ScheduleDetails("Tax3_Rate") = CDbl(txttax3.Text.Trim)
                Else
                    lv_dr_ScheduleDetails("Tax3_Rate") = drArr(0).Item("Tax3_Rate")
                End If

                ' When the box is unchecked, this path takes the expense's own Reimbursable value,
                ' whereas the group-only path and the update path store 0.
                If chkReimb.Checked = True Then
                    lv_dr_ScheduleDetails("Reimbursable") = -1
                Else
                    lv_dr_ScheduleDetails("Reimbursable") = drArr(0).Item("Reimbursable")
                End If

                ' The defaults are copied back into the text boxes because ff_calculateAmount
                ' reads the text boxes, not the row. For example, with cost left blank and an
                ' expense cost of 50, txtcost becomes "50" and the Amount is based on 50.
                If txttax1.Text.Trim = "" Then
                    If Not drArr(0).Item("Tax1_Rate") Is DBNull.Value Then
                        txttax1.Text = drArr(0).Item("Tax1_Rate")
                    End If
                End If
                If txttax2.Text.Trim = "" Then
                    If Not drArr(0).Item("Tax2_Rate") Is DBNull.Value Then
                        txttax2.Text = drArr(0).Item("Tax2_Rate")
                    End If
                End If
                If txttax3.Text.Trim = "" Then
                    If Not drArr(0).Item("Tax3_Rate") Is DBNull.Value Then
                        txttax3.Text = drArr(0).Item("Tax3_Rate")
                    End If
                End If
                If txtMarkup.Text.Trim = "" Then
                    If Not drArr(0).Item("ExpMarkup") Is DBNull.Value Then
                        txtMarkup.Text = drArr(0).Item("ExpMarkup")
                    End If
                End If
                If txtcost.Text.Trim = "" Then
                    If Not drArr(0).Item("ExpCost") Is DBNull.Value Then
                        txtcost.Text = drArr(0).Item("ExpCost")
                    End If
                End If

                lv_dr_ScheduleDetails("Amount") = ff_calculateAmount()
            Else
                ' Group-only entry: blanks become "0" first, so the CDbl calls below do not fail
                ' on empty text.
                fp_initializeValues()
                lv_dr_ScheduleDetails("EmployeeID") = txtEmp.Text.Trim
                lv_dr_ScheduleDetails("ExpID") = txtExp.Text.Trim
                lv_dr_ScheduleDetails("EGID") = ddEGID.SelectedItem.Text.Trim
                lv_dr_ScheduleDetails("XGID") = ddXGID.SelectedItem.Text.Trim
                lv_dr_ScheduleDetails("ExpCost") = txtcost.Text.Trim
                lv_dr_ScheduleDetails("FSExpMarkup") = txtMarkup.Text.Trim
                lv_dr_ScheduleDetails("Tax1_Rate") = CDbl(txttax1.Text.Trim)
                lv_dr_ScheduleDetails("Tax2_Rate") = CDbl(txttax2.Text.Trim)
                lv_dr_ScheduleDetails("Tax3_Rate") = CDbl(txttax3.Text.Trim)
                If chkReimb.Checked = True Then
                    lv_dr_ScheduleDetails("Reimbursable") = -1
                Else
                    lv_dr_ScheduleDetails("Reimbursable") = 0
                End If
                lv_dr_ScheduleDetails("Amount") = ff_calculateAmount()
            End If

            ' The adapter's Update pushes every pending change in the session table, not only this
            ' new row.
            lv_dt_ScheduleDetails.Rows.Add(lv_dr_ScheduleDetails)
            CType(Session("da_ExpScheduleDetails"), OleDb.OleDbDataAdapter).Update(CType(Session("dt_ExpScheduleDetails"), DataTable))
            ' Refilling replaces the session table and adapter with fresh ones from the database.
            Call fp_floodGrid()
            cmdSave.Enabled = False
            lnkSave.Enabled = False

            If CBool(Session("b_AllowUpdate") = True) Then
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
            End If

            cmdNew.Enabled = CBool(Session("b_AllowAddNew"))
            lnkNew.Enabled = CBool(Session("b_AllowAddNew"))
            ' Clears the editor and sets Save again from b_AllowUpdate, overriding the Save state
            ' set just above.
            Call fp_AddNewMode()
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Message", "<script language=Javascript> alert('Data Save / Update Error'); </script>")
        End Try
    End Sub
#End Region

#Region " ff_calculateAmount "
    ''' <summary>
    ''' Applies all three tax rates to the cost, then applies the markup to the taxed total. For
    ''' example, cost 100 with taxes 5, 2 and 0 gives 107, and a markup of 10 makes 117.7. The
    ''' result is read from the text boxes, not from a data row.
    ''' </summary>
    Private Function ff_calculateAmount() As Decimal
        ' use the rates to calculate total amount for this expense fee.
        Dim tax1, tax2, tax3, cost, Components, Markup As Decimal

        ' Val reads only the leading number and uses "." as the decimal point. Empty text gives 0,
        ' and "1,5" gives 1.
        tax1 = CDec(Val(txttax1.Text))
        tax2 = CDec(Val(txttax2.Text))
        tax3 = CDec(Val(txttax3.Text))
        cost = CDec(Val(txtcost.Text))
        Markup = CDec(Val(txtMarkup.Text))
        ' will calculate with the tax1, tax2 and tax3 added, then add the markup
        Components = (tax1 / 100 * cost) + (tax2 / 100 * cost) + (tax3 / 100 * cost) + cost
        Components = Components + (Markup / 100 * Components)
        ff_calculateAmount = Components

    End Function

#End Region

#Region " fp_initializeValues "
    ''' <summary>
    ''' Replaces only blank rate and cost fields with "0"; entered values are untouched. The
    ''' group-only save path needs this before its CDbl calls.
    ''' </summary>
    Private Sub fp_initializeValues()
        If txttax1.Text.Trim = "" Then
            txttax1.Text = "0"
        End If
        If txttax2.Text.Trim = "" Then
            txttax2.Text = "0"
        End If
        If txttax3.Text.Trim = "" Then
            txttax3.Text = "0"
        End If
        If txtMarkup.Text.Trim = "" Then
            txtMarkup.Text = "0"
        End If
        If txtcost.Text.Trim = "" Then
            txtcost.Text = "0"
        End If
    End Sub
#End Region
#Region " ff_ReqFields "
    ''' <summary>
    ''' And binds tighter than Or, so this fails when both employee inputs are empty or both expense
    ''' inputs are empty. For example, employee "E1" with no expense or expense group returns False.
    ''' A valid row needs one value on each side.
    ''' </summary>
    Private Function ff_ReqFields() As Boolean
        If txtEmp.Text = "" And ddEGID.SelectedValue = "" Or txtExp.Text = "" And ddXGID.SelectedValue = "" Then
            Return False
        Else : Return True
        End If
    End Function
#End Region

#Region " cmdUpdate_Click "
    ''' <summary>
    ''' fp_updateRecord returns False on a validation failure or an error, and then the editor is
    ''' left as it was. Otherwise the editor returns to add mode and the grid selection is cleared.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        If fp_updateRecord() = False Then Exit Sub
        Call fp_showDropdowns(False)
        Call fp_AddNewMode()

        grdExpenseFeeSchedule.SelectedIndex = -1

    End Sub
#End Region
#Region " fp_updateRecord "
    ''' <summary>
    ''' Writes the editor values into the session row whose FSCounter matches the selected grid
    ''' item, then pushes the change through the session adapter and refills the grid. Returns True
    ''' only on success.
    ''' </summary>
    Private Function fp_updateRecord() As Boolean
        Try

            If ff_ReqFields() = False Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Message", "<script language=Javascript> alert('some or all required fields are blank'); </script>")
                ' Exit Function returns the default False, which both update handlers treat as
                ' failure.
                Exit Function
            End If

            Dim lv_dt_ScheduleDetails As DataTable = Session("dt_ExpScheduleDetails")
            ' With no grid selection, SelectedItem is Nothing; the access throws and the Catch
            ' shows the error alert.
            Dim lv_drArr() As DataRow = lv_dt_ScheduleDetails.Select("FSCounter='" & grdExpenseFeeSchedule.SelectedItem.Cells(12).Text.Trim & "'")

            lv_drArr(0).BeginEdit()
            lv_drArr(0).Item("EmployeeID") = txtEmp.Text.Trim
            lv_drArr(0).Item("ExpID") = txtExp.Text.Trim
            lv_drArr(0).Item("EGID") = ddEGID.SelectedItem.Text.Trim
            lv_drArr(0).Item("XGID") = ddXGID.SelectedItem.Text.Trim
            ' A blank rate, cost or markup field keeps the row's stored value for that column.
            If txttax1.Text.Trim <> "" Then
                lv_drArr(0).Item("Tax1_Rate") = txttax1.Text.Trim
            End If
            If txttax2.Text.Trim <> "" Then
                lv_drArr(0).Item("Tax2_Rate") = txttax2.Text.Trim
            End If
            If txttax3.Text.Trim <> "" Then
                lv_drArr(0).Item("Tax3_Rate") = txttax3.Text.Trim
            End If
            If txtcost.Text.Trim <> "" Then
                lv_drArr(0).Item("ExpCost") = txtcost.Text.Trim
            End If
            If txtMarkup.Text.Trim <> "" Then
                lv_drArr(0).Item("FSExpMarkup") = txtMarkup.Text.Trim
            End If
            lv_drArr(0).Item("Amount") = ff_calculateAmount()
            ' An unchecked box always stores 0 on update.
            If chkReimb.Checked = True Then
                lv_drArr(0).Item("Reimbursable") = -1
            Else
                lv_drArr(0).Item("Reimbursable") = 0
            End If
            lv_drArr(0).EndEdit()
            ' The generated UPDATE matches the row's original values. If another change already
            ' altered the row in the database, the update fails into the Catch.
            CType(Session("da_ExpScheduleDetails"), OleDb.OleDbDataAdapter).Update(CType(Session("dt_ExpScheduleDetails"), DataTable))
            Call fp_floodGrid()
            Return True
        Catch ex As Exception
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Message", "<script language=Javascript> alert('Data Save / Update Error'); </script>")
        End Try
    End Function
#End Region

#Region " cmdDelete_Click "
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        Call fp_DelRecord()
        Call fp_AddNewMode()
        grdExpenseFeeSchedule.SelectedIndex = -1
    End Sub
#End Region
#Region " fp_DelRecord "
    ''' <summary>
    ''' Marks the selected detail row deleted in the session table and sends the DELETE through the
    ''' session adapter. It then refills the grid, and fp_Selectchange with no selection clears the
    ''' editor. With no selected row the lookup throws and nothing happens.
    ''' </summary>
    Private Sub fp_DelRecord()
        Try
            Dim lv_dtSDet As DataTable = CType(Session("dt_ExpScheduleDetails"), DataTable)
            lv_dtSDet.Select("FSCounter='" & grdExpenseFeeSchedule.SelectedItem.Cells(12).Text.Trim & "'")(0).Delete()
            CType(Session("da_ExpScheduleDetails"), OleDb.OleDbDataAdapter).Update(lv_dtSDet)

            Call fp_floodGrid()
            grdExpenseFeeSchedule.SelectedIndex = -1
            Call fp_Selectchange()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " cmdClose_Click "
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        Call fp_closeform()
    End Sub
#End Region

#Region " ff_chechkDupeID "
    ''' <summary>
    ''' Returns True when a schedule header with this ID exists. Unlike adapter Fill, ExecuteScalar
    ''' needs the session connection to be open already.
    ''' </summary>
    Private Function ff_chechkDupeID(ByVal id As String) As Boolean
        Dim lv_cmd_CheckDupe As New OleDb.OleDbCommand("Select count(*) from FeeScheduleExp where FSExpID='" & id.Replace("'", "''") & "'", Session("cnGlobal"))
        If CBool(lv_cmd_CheckDupe.ExecuteScalar > 0) Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region " fp_AssignCustomLabels "
    ''' <summary>
    ''' Puts the custom employee and expense labels on grid columns 1 and 3 and on their editor
    ''' labels, unless the session labels still read "Employee" or "Expense".
    ''' </summary>
    Private Sub fp_AssignCustomLabels()
        If Session("gs_Employee_CusLabels_0") <> "Employee" Then
            grdExpenseFeeSchedule.Columns(1).HeaderText = Session("gs_Employee_CusLabels_0")
            Label10.Text = Session("gs_Employee_CusLabels_0")
        End If
        If Session("Activity_CustomLabel") <> "Expense" Then
            grdExpenseFeeSchedule.Columns(3).HeaderText = Session("EC_CustomLabel")
            Label12.Text = Session("EC_CustomLabel")
        End If
    End Sub
#End Region

#Region " img_NCancel_Click "
    Private Sub img_NCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Call fp_cancelNew()
    End Sub
#End Region

#Region " fp_cancelNew "
    Private Sub fp_cancelNew()
        Call fp_ShowPanel(False, True)
    End Sub
#End Region

#Region " cmdDelScheduleID_Click "
    ''' <summary>
    ''' DelFS is set before deleting, so emptying the list does not trigger the add-schedule popup.
    ''' </summary>
    Private Sub cmdDelScheduleID_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelScheduleID.Click
        Session("DelFS") = "true"
        fp_delSchedule()
        Call fp_AddNewMode()
    End Sub
#End Region

#Region " fp_delSchedule "
    ''' <summary>
    ''' Deletes the selected schedule header through the session adapter and rebinds with the last
    ''' remaining schedule selected. It then clears FSExpID on every project that used the schedule
    ''' and deletes the schedule's detail rows. Any failure stops the remaining steps silently.
    ''' </summary>
    Private Sub fp_delSchedule()
        Try
            ' ListControl.Text returns the selected value. The ID is captured here because the
            ' rebind below changes the selection.
            Dim lv_str_DelID As String = ddScheduleID.Text.Trim()
            Dim lv_dt_Schedule As DataTable = Session("dt_ExpSchedule")
            ' Row index equals dropdown index only because the list was bound straight from this
            ' table, with no items inserted.
            lv_dt_Schedule.Rows(ddScheduleID.SelectedIndex).Delete()
            CType(Session("da_ExpSchedule"), OleDb.OleDbDataAdapter).Update(lv_dt_Schedule)
            Call fp_floodScheduleIdsDropDown()
            ' If the last schedule was removed, the list is empty and this sets -1, which later
            ' selection checks treat as no schedule.
            ddScheduleID.SelectedIndex = ddScheduleID.Items.Count - 1
            Call fp_floodGrid()
            Call fp_floodOtherfields()
            Call fp_CheckifSFSAssigned()
            Dim sqlStr As String = String.Empty
            Dim cn As New OleDb.OleDbConnection
            sqlStr = "UPDATE Project "
            sqlStr &= "SET FSExpID = '' "
            sqlStr &= "WHERE FSExpID = ?;"
            cn = Session("cnGlobal")
            Dim com As New OleDb.OleDbCommand(sqlStr, cn)
            ' OleDb binds "?" placeholders by position, so the name is ignored. The same parameter
            ' serves the DELETE that reuses this command below.
            com.Parameters.AddWithValue("@FSExpID", lv_str_DelID)
            com.ExecuteNonQuery()
            com.CommandText = "DELETE FROM FeeScheduleDetailExp WHERE FSExpID = ?;"
            com.ExecuteNonQuery()
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region " cmdNewSchedule_Click "
    Private Sub cmdNewSchedule_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
    End Sub
#End Region

#Region " cmdCancel_Click "
    ''' <summary>
    ''' Resets the buttons to their permission defaults, returns the editor to add mode, and clears
    ''' the grid selection. Errors are swallowed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        Try
            Call fp_cancelOperation()
            Call fp_floodEmpExpAndGroupsDropDowns()
            Call fp_showDropdowns(False)
            Call fp_AddNewMode()

            grdExpenseFeeSchedule.SelectedIndex = -1

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Turns off Save and Update, and sets New from the add permission.
    ''' </summary>
    Private Sub fp_cancelOperation()
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdNew.Enabled = CBool(Session("b_AllowAddNew"))
        lnkNew.Enabled = CBool(Session("b_AllowAddNew"))
    End Sub
#End Region

#Region " fp_ShowPanel "
    ''' <summary>
    ''' The second flag shows or hides the grid and enables or disables the header and general
    ''' buttons. Permission-gated buttons are changed only when the user has that permission, so a
    ''' denied button stays disabled even when the flag is True.
    ''' </summary>
    Private Sub fp_ShowPanel(ByVal MyVal1 As Boolean, ByVal MyVal2 As Boolean)

        grdExpenseFeeSchedule.Visible = MyVal2
        lnkHelp.Enabled = MyVal2
        cmdHelp.Enabled = MyVal2
        cmdClose.Enabled = MyVal2
        lnkClose.Enabled = MyVal2
        txtDescription.Enabled = MyVal2
        ddScheduleID.Enabled = MyVal2
        ddStatus.Enabled = MyVal2
        lblstatus.Enabled = MyVal2
        lblDesc.Enabled = MyVal2
        lblShID.Enabled = MyVal2
        cmdFind.Enabled = MyVal2
        txtFind.Enabled = MyVal2
        cmdCancel.Enabled = MyVal2
        lnkCancel.Enabled = MyVal2

        If CBool(Session("b_AllowPrint") = True) Then
            cmdPrint.Enabled = MyVal2
            lnkPrint.Enabled = MyVal2
        End If

        If CBool(Session("b_AllowAddNew") = True) Then
            cmdNew.Enabled = MyVal2
            lnkNew.Enabled = MyVal2
        End If

        If CBool(Session("b_AllowDeleteEFS") = True) Then
            cmdDelScheduleID.Enabled = MyVal2
            lnkdelsched.Enabled = MyVal2
        End If

        If CBool(Session("b_AllowDeleteEFS_Row") = True) Then
            cmdDelete.Enabled = MyVal2
            lnkDelete.Enabled = MyVal2
        End If

        If CBool(Session("b_AllowUpdate") = True) Then
            cmdUpdate.Enabled = MyVal2
            lnkUpdate.Enabled = MyVal2
        End If

    End Sub
#End Region

#Region " lnkClose_Click "
    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Call fp_closeform()
    End Sub
#End Region
#Region " fp_closeform "
    ''' <summary>
    ''' Clears this page's session keys and asks the client to run LogoutNavigator. On Error Resume
    ''' Next makes any failing step continue with the next.
    ''' </summary>
    Private Sub fp_closeform()
        On Error Resume Next
        MaintainScrollPositionOnPostBack = False
        Session("WhereClause") = Nothing
        Session("SortField") = Nothing
        Session("dt_ExpScheduleDetails") = Nothing
        Session("da_ExpScheduleDetails") = Nothing
        Session("dt_ExpSchedule") = Nothing
        Session("da_ExpSchedule") = Nothing
        Session("b_AllowRead") = Nothing
        Session("b_AllowUpdate") = Nothing
        Session("b_AllowDeleteEFS") = Nothing
        Session("b_AllowDeleteEFS_Row") = Nothing
        Session("b_AllowAddNew") = Nothing
        Session("b_AllowPrint") = Nothing
        Session("str_desc") = Nothing
        Session("str_status") = Nothing
        Session("NewRecordAdded") = Nothing
        Session("EFS_OrgDesc") = Nothing
        Session("EFS_OrgStatus") = Nothing
        Session("EFS_FSID") = Nothing
        Session("FeeSch_EmployeeFilterList") = Nothing
        Session("FeeSchSEmpTable") = Nothing
        Session("FeeSch_ExpenseFilterList") = Nothing
        Session("FeeSchExpTable") = Nothing
        Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Close Window", "<script language=Javascript> LogoutNavigator();</script>")
    End Sub
#End Region

#Region " lnkNew_Click "
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        Call fp_newRecord()
    End Sub
#End Region

#Region " lnkSave_Click "
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        Call fp_saveRecord()
    End Sub
#End Region

#Region " lnkUpdate_Click "
    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        ' Unlike the image button, the link rebinds the group dropdowns again after fp_AddNewMode.
        If fp_updateRecord() = False Then Exit Sub
        Call fp_AddNewMode()

        Call fp_floodEmpExpAndGroupsDropDowns()
        grdExpenseFeeSchedule.SelectedIndex = -1

    End Sub
#End Region

#Region " lnkCancel_Click "
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        Call fp_cancelOperation()
        Call fp_AddNewMode()
        grdExpenseFeeSchedule.SelectedIndex = -1

    End Sub
#End Region

#Region " lnkDelete_Click "
    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        Call fp_DelRecord()
        Call fp_AddNewMode()
        grdExpenseFeeSchedule.SelectedIndex = -1
    End Sub
#End Region

#Region " cmdPrint_Click "
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        ' Both the print button and the print link open the same report through gp_OpenReport.
        Call gp_OpenReport("Expense Fee Schedule Report", Session, Page, True, False)
    End Sub
#End Region

#Region " lnkPrint_Click "
    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        Call gp_OpenReport("Expense Fee Schedule Report", Session, Page, True, False)
    End Sub
#End Region

#Region " grdExpenseFeeSchedule_SortCommand "
    ''' <summary>
    ''' Re-queries the current schedule's rows with the Find filter still applied and sorts them on
    ''' the clicked column. The direction alternates on each click, and "column ASC" or "column
    ''' DESC" is saved as GRIDSORTFIELD_EFS, which fp_floodGrid later uses. The session table is not
    ''' replaced.
    ''' </summary>
    Private Sub grdExpenseFeeSchedule_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdExpenseFeeSchedule.SortCommand
        Try
            Dim lv_da_Sch As New OleDb.OleDbDataAdapter("select * from FeeScheduleDetailExp Where FSExpID ='" & ddScheduleID.SelectedItem.Text.Trim.Replace("'", "''") & "'" & Session("WhereClause"), CType(Session("CnGlobal"), OleDb.OleDbConnection))
            Dim dt_FSch As New DataTable
            Dim cb_FSch As New OleDb.OleDbCommandBuilder(lv_da_Sch)
            Dim strsql As String
            lv_da_Sch.Fill(dt_FSch)

            ' Only a name that is a column of the result is accepted. The stored sort setting is
            ' therefore always a column name plus a direction.
            If String.IsNullOrEmpty(e.SortExpression) OrElse Not dt_FSch.Columns.Contains(e.SortExpression) Then
                Exit Sub
            End If

            Dim dv_FSch As New DataView(dt_FSch)
            ' The Find button searches whichever column was last sorted.
            Session("SortField") = e.SortExpression
            fp_setButtonCaption(e.SortExpression)

            ' One counter serves all columns. The first click sorts ascending; clicking column A
            ' and then column B sorts B descending, because the counter is already 1. CShort of a
            ' missing ViewState value gives 0.
            num = CShort(ViewState("num"))
            If num Mod 2 = 0 Then
                dv_FSch.Sort = e.SortExpression & " ASC"
                strsql = e.SortExpression & " ASC"

            Else
                dv_FSch.Sort = e.SortExpression & " DESC"
                strsql = e.SortExpression & " DESC"
            End If
            num = CType(num + 1, Short)
            ViewState("num") = num
            grdExpenseFeeSchedule.DataSource = dv_FSch
            grdExpenseFeeSchedule.DataBind()
            gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "GRIDSORTFIELD_EFS", strsql, True, Session("gs_UserID").ToUpper)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Find button caption to name the column that Find will search. Columns it does not
    ''' list fall back to the employee label.
    ''' </summary>
    Private Sub fp_setButtonCaption(ByVal s As String)
        Select Case s
            Case "EmployeeID"
                cmdFind.Text = "Find Employee"
                cmdFind.Text = "Find " & Session("gs_Employee_CusLabels_0")
            Case "FSExpMarkup"
                cmdFind.Text = "Find MarkUp"
            Case "EGID"
                cmdFind.Text = "Find " & Session("gs_Employee_CusLabels_0") & " Group"
            Case "XGID"
                cmdFind.Text = "Find " & Session("EC_CustomLabel") & " Group"
            Case "Tax1_Rate"
                cmdFind.Text = "Find Tax1"
            Case "Tax2_Rate"
                cmdFind.Text = "Find Tax2"
            Case "Tax3_Rate"
                cmdFind.Text = "Find Tax3"
            Case "Reimbursable"
                cmdFind.Text = "Cant Find Reimb"
            Case "ExpID"
                cmdFind.Text = "Find " & Session("EC_CustomLabel")
            Case "ExpCost"
                cmdFind.Text = "Find Cost"
            Case "Amount"
                cmdFind.Text = "Find Amount"
            Case Else
                cmdFind.Text = "Find " & Session("gs_Employee_CusLabels_0")
        End Select
    End Sub
#End Region

#Region " lnkdelsched_Click "
    Private Sub lnkdelsched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkdelsched.Click
        Session("DelFS") = "true"
        fp_delSchedule()
        Call fp_AddNewMode()
    End Sub
#End Region

#Region " lnk_NCancel_Click "
    Private Sub lnk_NCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call fp_cancelNew()
    End Sub
#End Region

#Region " img_NHelp_Click "
    Private Sub img_NHelp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)

    End Sub
#End Region

#Region " cmdHelp_Click "
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click

    End Sub
#End Region

#Region " cmdFind_Click "
    ''' <summary>
    ''' Builds a LIKE filter on the last-sorted column, or on EmployeeID when none was sorted. The
    ''' filter is kept in the session so sorting keeps it. When no rows match, the grid is not
    ''' rebound and keeps showing its previous rows.
    ''' </summary>
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        Dim dt_Search As New DataTable
        Try

            ' Empty search text clears the filter, so clicking Find with an empty box shows all
            ' rows again.
            If txtFind.Text = "" Then
                Session("WhereClause") = ""
            ElseIf Session("SortField") <> "" Then
                Session("WhereClause") = " AND " & Session("SortField") & " like '%" & txtFind.Text.Trim.Replace("'", "''") & "%'"
            Else
                Session("WhereClause") = " AND EmployeeID like '%" & txtFind.Text.Trim.Replace("'", "''") & "%'"
            End If
            Dim da_Search As New OleDb.OleDbDataAdapter("Select * from FeeScheduleDetailExp where FSExpID='" & ddScheduleID.SelectedItem.Text.Trim.Replace("'", "''") & "'" & Session("WhereClause"), CType(Session("cnGlobal"), OleDb.OleDbConnection))
            da_Search.Fill(dt_Search)
            grdExpenseFeeSchedule.DataSource = dt_Search
            If dt_Search.Rows.Count = 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Alert Message", "<script language=Javascript> alert('Your search did not return any data. Please enter correct search value. To display data without any search criterion, leave the search box blank and click on Find.'); </script>")
                Exit Sub
            Else
                grdExpenseFeeSchedule.DataBind()
            End If


        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " CheckNameStatusChange "
    ''' <summary>
    ''' Compares the posted description and status with the baseline saved by Assignvals or by the
    ''' previous run. A difference is saved to the schedule in PrevSchedule, and the posted values
    ''' then become the new baseline.
    ''' </summary>
    Private Sub CheckNameStatusChange()
        Dim strSDesc, strSStatus, strDesc, strStatus As String
        strDesc = txtDescription.Text.Trim
        strStatus = ddStatus.SelectedItem.Text.Trim
        strSDesc = Session("EFS_OrgDesc")
        strSStatus = Session("EFS_OrgStatus")

        If (strDesc = strSDesc) And (strStatus = strSStatus) Then
            Exit Sub 'If no change make no change leave sub.
        End If

        ' A string compared with Nothing treats Nothing as "". Nothing is saved while both
        ' baseline values are still empty, before any snapshot exists.
        If strSDesc <> Nothing Or strSStatus <> Nothing Then
            If strDesc <> strSDesc Or strStatus <> strSStatus Then
                If strDesc <> strSDesc Then
                    Call UpdateSFSTable("Desc")
                    If strStatus <> strSStatus Then
                        Call UpdateSFSTable("Status")
                    End If
                Else : Call UpdateSFSTable("Status")
                End If
            End If
        End If
        ' The new baseline is stored untrimmed, while the comparison above trims the posted text.
        ' A description with trailing spaces will not match on the next postback.
        Session("EFS_OrgDesc") = txtDescription.Text
        Session("EFS_OrgStatus") = ddStatus.Text
    End Sub

    ''' <summary>
    ''' Writes the posted description and status into the cached header row named by PrevSchedule
    ''' and pushes it through the session adapter. Without update permission nothing is written.
    ''' </summary>
    Private Sub UpdateSFSTable(ByVal FieldName As String)
        If Session("b_AllowUpdate") = False Then 'if not allowed to update grid them exit sub.
            Exit Sub
        End If
        Dim lv_dt_Schedule As DataTable = Session("dt_ExpSchedule")
        Dim lv_drArr() As DataRow = lv_dt_Schedule.Select("FSExpID='" & Session("PrevSchedule") & "'")
        ' Skipped when no schedule is selected, as after the list has been emptied.
        If ddScheduleID.SelectedIndex <> -1 Then
            lv_drArr(0).BeginEdit()
            lv_drArr(0).Item("FSName") = txtDescription.Text.Trim
            lv_drArr(0).Item("Status") = ddStatus.SelectedItem.Text.Trim
            lv_drArr(0).EndEdit()
            CType(Session("da_ExpSchedule"), OleDb.OleDbDataAdapter).Update(CType(Session("dt_ExpSchedule"), DataTable))
        End If
    End Sub

#End Region

#Region " Assignvals "
    ''' <summary>
    ''' Records the current description, status and schedule ID only when a schedule is selected.
    ''' CheckNameStatusChange compares against this baseline.
    ''' </summary>
    Private Sub Assignvals()
        If ddScheduleID.SelectedIndex <> -1 Then
            Session("EFS_OrgDesc") = txtDescription.Text.Trim
            Session("EFS_OrgStatus") = ddStatus.SelectedItem.Text.Trim
            Session("EFS_FSID") = ddScheduleID.SelectedItem.Text.Trim
        End If
    End Sub
#End Region

#Region "Build AJAX DataTables"
    ''' <summary>
    ''' Stores two one-column lookup tables in the session. Each row's ID column joins the code and
    ''' name, like "E01;. First Last". The employee table holds active employees and the expense
    ''' table holds active expenses, each optionally narrowed by the user's saved filters. The
    ''' expense table is also narrowed by employee control when that applies.
    ''' </summary>
    Private Sub fp_BuildAJAXDataTables()
        ' this routine will build the data tables used by AJAX for fil lin the dropdowns
        'build employee table
        Dim sqlstr As String = String.Empty

        Dim cn As New OleDb.OleDbConnection
        cn = Session("cnGlobal")
        sqlstr = "SELECT EmployeeID + ';. ' + EmpFName + ' ' + EmpLName as ID FROM Employee WHERE ((Status ='Active'))"

        ' The saved employee filter list is read only when the box is checked, and it is placed
        ' inside IN(...) as stored.
        If chkFilters.Checked Then
            Session("FeeSch_EmployeeFilterList") = gf_GetSettings(cn, "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
            If CBool(Session("FeeSch_EmployeeFilterList") <> "") Then
                sqlstr += " and (EmployeeID IN(" & Session("FeeSch_EmployeeFilterList") & ")) "
            End If
        End If
        Dim lvDT As DataTable = gf_GetDataTable(cn, sqlstr, 0, 10, 5000, True)
        Session("FeeSchSEmpTable") = lvDT
        lvDT = Nothing
        sqlstr = "SELECT ExpID + ';. ' + ExpDescription as ID FROM Expense "

        ' The expense list is restricted to this user's EmployeeControl entries of ControlType 3
        ' only when control is not skipped, security is on, and the user is not SUPERVISOR.
        If CBool(Session("giEFS_SkipEmployeeControl") = False And Session("gb_SecurityOn") = True And Session("gs_UserID").ToUpper <> "SUPERVISOR") Then
            sqlstr += " INNER JOIN (SELECT ControlID FROM EmployeeControl WHERE  ControlType = 3 AND EmployeeControl.EmployeeID = '" & CStr(Session("gs_UserID")).Replace("'", "''") & "') EC "
            sqlstr += " ON Expense.ExpID = EC.ControlID "
        End If

        sqlstr += " WHERE IsInActive=0 "

        ' Unlike the employee list, the expense filter list is read on every call, but it is
        ' applied only when the box is checked.
        Session("FeeSch_ExpenseFilterList") = gf_GetSettings(cn, "EXPENSE_FILTERS", "", True, UCase(Session("gs_UserID")))
        If chkFilters.Checked AndAlso Session("FeeSch_ExpenseFilterList") <> "" Then
            sqlstr += " AND (ExpID IN(" & Session("FeeSch_ExpenseFilterList") & ")) "
        End If

        lvDT = gf_GetDataTable(cn, sqlstr, 0, 10, 5000, True)
        Session("FeeSchExpTable") = lvDT
        lvDT = Nothing
    End Sub
#End Region

#Region " fp_CheckNo_EFS "
    ''' <summary>
    ''' When the cached schedule table is empty, alerts the user to create a schedule first and
    ''' hides both group dropdowns.
    ''' </summary>
    Private Sub fp_CheckNo_EFS()
        If CType(Session("dt_ExpSchedule"), DataTable).Rows.Count = 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseFeeSchedule), "Message", "<script language=Javascript> alert('Please Create a New Schedule First.'); </script>")
            ddEGID.Visible = False
            ddXGID.Visible = False
        End If
    End Sub
#End Region
#Region " fp_CheckifSFSAssigned "
    ''' <summary>
    ''' Counts the projects that use the selected schedule and puts the result in TxtFSAssigned as
    ''' the text "True" or "False". With no selection, or on an error, the previous text stays.
    ''' </summary>
    Private Sub fp_CheckifSFSAssigned()
        Dim sqlStr As String = String.Empty
        Dim cn As New OleDb.OleDbConnection

        If ddScheduleID.SelectedIndex = -1 Then
            Exit Sub
        End If

        sqlStr = "select count(*) from Project where FSExpID=?;"
        Try
            cn = Session("cnGlobal")
            Dim com As New OleDb.OleDbCommand(sqlStr, cn)
            com.Parameters.AddWithValue("@FSExpID", ddScheduleID.SelectedItem.Text.Trim())

            If com.ExecuteScalar > 0 Then
                TxtFSAssigned.Text = True
            Else
                TxtFSAssigned.Text = False
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " fp_NoRecordsFound "
    ''' <summary>
    ''' Puts the page in its empty state: editing and navigation controls are disabled, the schedule
    ''' list is emptied, the grid is hidden, the warning is shown, and EFS_NoRecords is set.
    ''' </summary>
    Private Sub fp_NoRecordsFound()
        Call fp_showDropdowns(False)

        cmdPrint.Enabled = False
        lnkPrint.Enabled = False
        cmdDelScheduleID.Enabled = False
        lnkdelsched.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = False
        lnkNew.Enabled = False
        cmdFind.Enabled = False
        txtFind.Enabled = False
        lblShID.Enabled = False
        lblDesc.Enabled = False
        lblstatus.Enabled = False
        ddStatus.Enabled = False
        ddScheduleID.Enabled = False
        txtDescription.Enabled = False

        ' An empty list makes SelectedIndex -1, so PreRender and fp_CheckifSFSAssigned skip their
        ' schedule-specific work.
        ddScheduleID.Items.Clear()
        txtDescription.Text = ""

        grdExpenseFeeSchedule.Visible = False
        lblWarning.Visible = True
        lblWarning.Text = "There are no existing Expense Fee Schedule records in your datafile"

        Session("EFS_NoRecords") = True

    End Sub
#End Region

#Region " fp_ReverseNoRecordsFound "
    ''' <summary>
    ''' Re-enables every control that fp_NoRecordsFound disabled, without checking the session
    ''' permission flags. The later fp_AddNewMode call in Page_Load then resets Save, Update and
    ''' Delete.
    ''' </summary>
    Private Sub fp_ReverseNoRecordsFound()

        cmdPrint.Enabled = True
        lnkPrint.Enabled = True
        cmdDelScheduleID.Enabled = True
        lnkdelsched.Enabled = True
        cmdDelete.Enabled = True
        lnkDelete.Enabled = True
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        cmdUpdate.Enabled = True
        lnkUpdate.Enabled = True
        cmdSave.Enabled = True
        lnkSave.Enabled = True
        cmdNew.Enabled = True
        lnkNew.Enabled = True
        cmdFind.Enabled = True
        txtFind.Enabled = True
        lblShID.Enabled = True
        lblDesc.Enabled = True
        lblstatus.Enabled = True
        ddStatus.Enabled = True
        ddScheduleID.Enabled = True
        txtDescription.Enabled = True

        grdExpenseFeeSchedule.Visible = True
        lblWarning.Visible = False
        lblWarning.Text = ""

        Session("EFS_NoRecords") = False
        Session("EFS_AlternateCheck") = False
    End Sub
#End Region

#Region " chkFilters_CheckedChanged "
    Protected Sub chkFilters_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilters.CheckedChanged
        ' Rebuilds both lookup tables so the filter checkbox takes effect at once.
        Call fp_BuildAJAXDataTables()
    End Sub
#End Region
#Region " fp_AddNewMode "
    ''' <summary>
    ''' Readies the editor for a new row: the inputs are shown and cleared, Delete and Update are
    ''' disabled, Save follows the update permission, and the group lists are rebound.
    ''' </summary>
    Private Sub fp_AddNewMode()
        ddEGID.Visible = True
        ddXGID.Visible = True
        txtEmp.Visible = True
        txtExp.Visible = True
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        Call fp_clearControls()
        If CBool(Session("b_AllowUpdate") = True) Then
            cmdSave.Enabled = True
        Else
            cmdSave.Enabled = False
        End If
        If CBool(Session("b_AllowUpdate") = True) Then
            lnkSave.Enabled = True
        Else
            lnkSave.Enabled = False
        End If
        Call fp_floodEmpExpAndGroupsDropDowns()
    End Sub
#End Region

#Region "Handle PreRender"
    ''' <summary>
    ''' Runs after all event handlers, so the Assign controls and delete confirmations reflect the
    ''' final selection of this request. Errors are swallowed.
    ''' </summary>
    Protected Sub Page_PreRender(sender As Object, e As EventArgs) Handles MyBase.PreRender
        Try
            If ddScheduleID.SelectedIndex <> -1 Then
                If Not CBool(ff_CheckInActiveScheduleID()) Then
                    cmdAssign.Enabled = True
                    LnkAssign.Enabled = True
                    ' URL-encoded for the query string, then JavaScript-string-encoded so the ID
                    ' cannot end the quoted literal inside the onclick script.
                    Dim ls_EncodedID As String = HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(ddScheduleID.SelectedItem.Text))
                    cmdAssign.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=EFS&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=70,left=70,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();return false;")
                    LnkAssign.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/Assign.aspx?VWBY=EFS&SchdlID=" & ls_EncodedID & "','Assign','status=0,top=70,left=70,toolbar=0,height=410,scrollbars=1,resizable=1,width=840');Nwnd.focus();return false;")
                    cmdAssign.ToolTip = "Assign Expense Fee Schedule"
                Else
                    ' For an inactive schedule, the popup handler is removed and both Assign
                    ' controls are disabled.
                    cmdAssign.Attributes.Remove("onclick")
                    LnkAssign.Attributes.Remove("onclick")
                    cmdAssign.ToolTip = "Cannot Assign InActive Expense Fee Schedule"
                    cmdAssign.Enabled = False
                    LnkAssign.Enabled = False
                End If
            End If

            If ddScheduleID.Items.Count > 0 Then
                ' The confirmation is added only while schedules exist; otherwise it is removed.
                cmdDelScheduleID.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete The Selected EFS ?');return false;")
                lnkdelsched.Attributes.Add("onclick", "javascript:return confirm('Are You Sure You Want To Delete The Selected EFS ?');return false;")
            Else
                cmdDelScheduleID.Attributes.Remove("onclick")
                lnkdelsched.Attributes.Remove("onclick")
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " ff_CheckInActiveScheduleID "
    ''' <summary>
    ''' Returns True when the selected schedule's status is anything other than 'Active'. An error
    ''' in the query makes it return the default False, so the schedule is treated as active.
    ''' </summary>
    Private Function ff_CheckInActiveScheduleID() As Boolean
        Dim cmdCheck As OleDb.OleDbCommand = Nothing
        Try
            cmdCheck = New OleDb.OleDbCommand("SELECT Count(*) FROM FeeScheduleExp WHERE FSExpID=? AND status<>'Active'", Session("cnGlobal"))
            cmdCheck.Parameters.AddWithValue("@FSExpID", ddScheduleID.SelectedItem.Text)
            If CBool(cmdCheck.ExecuteScalar > 0) Then
                Return True
            End If
            Return False
        Catch ex As Exception
        Finally
            cmdCheck.Dispose()
            cmdCheck = Nothing
        End Try
    End Function
#End Region
End Class 'ExpenseFeeSchedule
