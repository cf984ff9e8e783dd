' Each request is first checked against the session's stored ID and the employee permission, and
' the response ends with a message if either check fails. The first load reads security, custom
' labels and settings, fills the employee grid, calls fp_ClickNew and places the date dropdowns. A
' postback refreshes the grid only after a clone has set NewECloneID. Every request then sets
' button states from EmpMode and AllowAddNew_Emp, stores the decimal places and fills the list.
' Page_PreRender runs after the event handlers and wires the manager lookup scripts.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Class Employee_Employee
    Inherits System.Web.UI.Page
    Dim dt As New DataTable

    Public Sub New()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.End stops processing here, so none of the later steps run for a request whose
        ' stored ID differs from the current session.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        ' This works the same way as the session check: a user without employee permission gets
        ' only the message, and the page ends.
        If Session("MainSecurity_EMPLOYEE") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        txtDecPlaces.Value = Session("No_Decimals")
        mdlGProc.gp_AddGlobalClientVar(Page)
        If Page.IsPostBack = False Then

            ' EmpMode is cleared before the helpers run, so the mode checks further down treat a
            ' fresh load as not Edit.
            Session("EmpMode") = ""
            fp_GetEmployeeSecurity(Session("gs_UserID").ToString)

            fp_GetVendorSecurity(Session("gs_UserID").ToString)
            'Implement security
            fp_ImplementEmployeeSecurity()
            'Write Java Script Functions
            fp_ControlAttributes()

            txtFind.Style.Add("width", "112px")
            ' The first load starts ascending; the sort handlers are expected to read and flip
            ' this value.
            Session("fs_EmpLastSortOrder") = "ASC"
            fp_GetEmployeeCustomLabel()
            ' Appending "" turns a missing session value into an empty string, so the column keeps
            ' its default heading when no custom label exists.
            If (Session("gs_Employee_CusLabels_0") & "") <> "" Then
                gridEmp.Columns(1).HeaderText = Session("gs_Employee_CusLabels_0") & " ID:"
            End If
            'Load initial settings
            fp_GetEmployeeSettings()
            fp_HideShowControls()
            'Display the Employees in the grid
            fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
            fp_ClickNew()
            fp_chkMask()
            fp_chkMaskMob()



            ' Each call receives one month/day dropdown pair, covering the hire, raise, release,
            ' remind and next remind dates.
            gp_SetDDmonthDDdayLocation(ddHireMonth, ddHireDay)
            gp_SetDDmonthDDdayLocation(ddRaiseMonth, ddRaiseday)
            gp_SetDDmonthDDdayLocation(ddReleaseMonth, ddReleaseDay)
            gp_SetDDmonthDDdayLocation(ddRemindMonth, ddRemindDay)
            gp_SetDDmonthDDdayLocation(ddNxtRemindMonth, ddNxtRemindDay)


        Else
            ' The refresh runs once, and clearing the flag afterwards keeps later postbacks from
            ' reloading the grid again.
            If Session("NewECloneID") <> "" Then
                Call fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
                Session("NewECloneID") = ""
            End If
        End If
        ' These assignments run on every request, and the later ones win. Outside Edit mode the New
        ' buttons end disabled and txtEmpID ends enabled, whatever AllowAddNew_Emp holds.
        cmdNew.Enabled = Session("AllowAddNew_Emp")
        lnkNew.Enabled = Session("AllowAddNew_Emp")
        lnkSave.Enabled = Session("AllowAddNew_Emp")
        cmdSave.Enabled = Session("AllowAddNew_Emp")
        txtEmpID.Enabled = False
        If Session("EmpMode") = "Edit" Then
            cmdUpdate.Enabled = True
            lnkUpdate.Enabled = True
        End If
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        If Session("EmpMode") <> "Edit" Then
            cmdNew.Enabled = False
            lnkNew.Enabled = False
        End If
        txtEmpID.Enabled = (Session("EmpMode") <> "Edit")
        ' Focus moves to the ID box unless the posted Hidden3 field equals 1.
        If Request.Form("Hidden3") <> 1 Then txtEmpID.Focus()
        'Get number of decimal places from settings
        Dim dblNumDecPlaces As Short
        dblNumDecPlaces = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_MISC_DECIMAL_PLACES", "2", False, "")
        ' A zero result falls back to 2; for example, a stored setting of "0" still leaves
        ' Decimal_Places at 2.
        If dblNumDecPlaces <> 0 Then
            Session("Decimal_Places") = dblNumDecPlaces
        Else
            Session("Decimal_Places") = 2
        End If

        'Fill list box 
        fp_FillList()
        ' For SUPERVISOR the dropdown keeps its current state; every other user gets it enabled
        ' only when MainSecurity_SECURITY allows it.
        If Session("gs_UserID").ToString <> "SUPERVISOR" Then
            ddEmpSecurity.Enabled = Session("MainSecurity_SECURITY")
        End If
    End Sub
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
        ' The two scripts differ only in the flts query value, which passes the filter checkbox
        ' state to the list window.
        If chkFilters.Checked = True Then
            imgList.Attributes.Add("OnClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")

        Else
            imgList.Attributes.Add("OnClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtMangr&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")

        End If
        ' Typing a '[' empties the box before GetItems looks up matches.
        txtMangr.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtMangr.Attributes.Add("autocomplete", "off")
        txtMangr.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Employee.aspx','||')")
        ' A handler that cleared the form to New mode (Cancel, Delete, paging) opens the ID box again.
        If Session("EmpMode") = "New" Then txtEmpID.Enabled = True

        ' This runs after the handlers, so it overrides any print state they set during this
        ' request.
        cmdPrint.Enabled = Session("AllowToUse_Emp")
        lnkPrint.Enabled = Session("AllowToUse_Emp")
    End Sub
End Class
