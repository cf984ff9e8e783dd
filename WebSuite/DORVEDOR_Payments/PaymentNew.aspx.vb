Option Explicit On
Imports System.Data
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.ReportAppServer.Controllers
Imports CrystalDecisions.ReportAppServer.DataDefModel
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Namespace DORVEDOR_Payments
''' <summary>
''' Payment entry page. Page_Load checks the session and builds the two payment layer objects.
''' Control events set filters and reload the invoice grid and the previous-payments grid.
''' Page_PreRender applies the security string to the controls and rebuilds the labels. SavePayment
''' and DeletePayment write through the data layer and then reload both grids. State shared across
''' postbacks lives in Session: PaymentSecurity, PrevPayID and the client, project and invoice
''' lists.
''' </summary>
Public Class Payment
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Protected da_applypayments As OleDb.OleDbDataAdapter
    Protected da_Transaction As OleDb.OleDbDataAdapter
    Protected cb_Transaction As OleDb.OleDbCommandBuilder
    ''' <summary>
    ''' Business-layer payment object, rebuilt from the session connection string on every request
    ''' in Page_Load and closed in Page_Unload. Its filter properties (ViewBy, ClientID, ProjectID,
    ''' ShowActiveOnly, EmployeeID and others) are set just before each query, so callers must set
    ''' them first rather than rely on values from an earlier request.
    ''' </summary>
    Protected Obj_BL_Payment As BQENUMS.BL_Payments
    ''' <summary>
    ''' Set by SavePayment when a retainer amount had to be lowered. Page fields start fresh on each
    ''' request, so this only tells Page_PreRender of the same postback to keep the adjusted amount
    ''' in txtAmount instead of clearing it.
    ''' </summary>
    Protected obj_PM As Boolean = False
    ''' <summary>
    ''' Raised when a previous payment is picked from the grid. Page_PreRender then keeps its
    ''' amount, zeroes the remainder and balance boxes, locks auto-apply and resets the flag.
    ''' </summary>
    Protected obj_PreviousPayment As Boolean = False
    ''' <summary>
    ''' Data-layer payment object used for saving, deleting and retainer checks; like the business
    ''' object it lives only for one request.
    ''' </summary>
    Protected Obj_DL_Payment As DL_Payments

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Both layer objects are built anew per request from the stored connection string; the
        ' provider name "JET" selects the Access dialect and any other name selects SQL.
        Obj_BL_Payment = New BQENUMS.BL_Payments(CStr(Session("gs_ConnectString")))
        Obj_DL_Payment = New DL_Payments(CStr(Session("gs_ConnectString")))
        If Session("gs_DataProvider").ToUpper = "JET" Then
            Obj_BL_Payment.DatabaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess
        Else
            Obj_BL_Payment.DatabaseType = BQENUMS.DORVEDOR_DataBaseType.SQL
        End If
        ' These two values are read from the raw posted form, so a value sent under that name
        ' replaces what the control would otherwise hold before any event handler reads it;
        ' SavePayment later reads txtrem.
        If Request.Form("lblprojname") IsNot Nothing Then
            lblprojname.Text = Request.Form("lblprojname")
        End If
        If Request.Form("txtrem") IsNot Nothing Then
            txtrem.Text = Request.Form("txtrem")
        End If
        'Put user code to initialize the page here
        gp_AddGlobalClientVar(Me.Page)
        ' First GET only: the security string is loaded into session, client handlers are
        ' attached, the pick lists and the session client and project lists are filled, and both
        ' grids load in client view.
        If Not Page.IsPostBack Then
            'Put user code to initialize the page here

            Session.Remove("PrevPayID")
            ' Must run before anything that reads Session("PaymentSecurity"), such as the
            ' character check further down and SetPaymentSecurity in PreRender.
            GetPaymentSecurity(Session("gs_UserID").ToUpper)
            'take out when we take off gForm.js
            AddAttributesToControls()

            'Default Values removed form here                
            lstbxReference.DataSource = Obj_BL_Payment.GetReferences()
            lstbxReference.DataBind()

            lstbxmemo.DataSource = Obj_BL_Payment.GetMemo()
            lstbxmemo.DataBind()

            ' ShowActiveOnly is a single flag on the business object. It is set from the client
            ' checkbox before GetClients and then overwritten from the project checkbox before
            ' GetProjects.
            If chkShowActiveClientOnly.Checked = True Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))

            Session("PayClients") = Obj_BL_Payment.GetClients
            If chkShowActiveProjectIDonly.Checked = True Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If
            ' The project-only filter starts disabled because the view starts at client (index 0);
            ' ddViewBy_SelectedIndexChanged enables it for project view.
            chkShowActiveProjectIDonly.Enabled = False
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            UIChange(False)
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
            ' Character 4 of the security string set to "0" limits GetProjects to the current
            ' employee's projects. For example, "11110111111" has "0" there, so
            ' RetrieveEmployeeProjectsOnly is set before the call.
            If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
                Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            Else
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes both layer objects at the end of each request; the checks cover requests in which
    ''' they were never built.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Obj_DL_Payment IsNot Nothing Then Obj_DL_Payment.Close()
        If Obj_BL_Payment IsNot Nothing Then Obj_BL_Payment.Close()
    End Sub

    ''' <summary>
    ''' Headers are reset each time the previous-payments grid binds, so column 3 shows the
    ''' session's custom client label.
    ''' </summary>
    Private Sub gridPreviousPayments_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridPreviousPayments.DataBinding
        InitializeLayoutGridPayment()
    End Sub

    ''' <summary>
    ''' The DataGrid holds no rows across postbacks, so after the page index moves, the current view
    ''' is queried again for that page; clearing SelectedIndex stops a highlight landing on an
    ''' unrelated row of the new page.
    ''' </summary>
    Private Sub grdApplyPayments_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdApplyPayments.PageIndexChanged
        grdApplyPayments.CurrentPageIndex = e.NewPageIndex
        RefreshGridP()
        grdApplyPayments.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Runs on every load of the dropdown, before its change event. It puts the session's custom
    ''' client and project names on items 0 and 1 and enables the ID boxes and list buttons for the
    ''' current view; item 2 is the invoice view.
    ''' </summary>
    Protected Sub ddViewBy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddViewBy.Load
        ddViewBy.Items(0).Text = CType(Session("Client_CustomLabel"), String)
        ddViewBy.Items(1).Text = CType(Session("gs_Project_CusLabels_0"), String)
        If ddViewBy.SelectedIndex = 0 Then
            lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
            txtProjectID.Enabled = True
            lstproject.Enabled = True
            lstclient.Enabled = True
        ElseIf ddViewBy.SelectedIndex = 1 Then
            txtProjectID.Enabled = True
            lstproject.Enabled = True
            lstclient.Enabled = False
            txtInv_ClientID.Enabled = False
        ElseIf ddViewBy.SelectedIndex = 2 Then
            lblClient_Inv_ID.Text = "Invoice #"
            txtProjectID.Enabled = False
            lstproject.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Switching view clears both ID boxes so filters from the old view do not reach the new query.
    ''' Each branch refreshes the session list for its lookup (clients, projects or invoice numbers)
    ''' and then reloads with the matching ViewBy.
    ''' </summary>
    Private Sub ddViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddViewBy.SelectedIndexChanged
        txtProjectID.Text = String.Empty
        txtInv_ClientID.Text = String.Empty
        If ddViewBy.SelectedIndex = 0 Then
            chkShowActiveClientOnly.Enabled = True
            chkShowActiveProjectIDonly.Enabled = False
            txtInv_ClientID.Enabled = True
            txtProjectID.Enabled = True
            If chkShowActiveClientOnly.Checked = True Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
            Session("PayClients") = Obj_BL_Payment.GetClients
            lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            chkShowActiveClientOnly.Enabled = False
            chkShowActiveProjectIDonly.Enabled = True
            txtInv_ClientID.Enabled = False
            lstclient.Enabled = False
            If chkShowActiveProjectIDonly.Checked = True Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
            If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
                Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            Else
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            End If
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Project)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
            ' lblClient_Inv_ID still holds the text from the previous render, so "Invoice #" here
            ' means the user is coming from the invoice view.
            If lblClient_Inv_ID.Text = "Invoice #" Then
                txtProjectID.Enabled = False
            Else
                txtProjectID.Enabled = True
            End If
        ElseIf ddViewBy.SelectedIndex = 2 Then
            chkShowActiveClientOnly.Enabled = False
            chkShowActiveProjectIDonly.Enabled = False
            txtInv_ClientID.Enabled = True
            lstclient.Enabled = True
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
            Session("PayInvoices") = Obj_BL_Payment.GetInvoiceNumbers
            lblClient_Inv_ID.Text = "Invoice #"
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
        End If
    End Sub

    ''' <summary>
    ''' Only the session client list is refreshed with the new active-only choice; neither grid is
    ''' reloaded here.
    ''' </summary>
    Private Sub chkShowActiveClientOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowActiveClientOnly.CheckedChanged
        If chkShowActiveClientOnly.Checked = True Then
            Obj_BL_Payment.ShowActiveOnly = True
        Else
            Obj_BL_Payment.ShowActiveOnly = False
        End If
        Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
        Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
        Session("PayClients") = Obj_BL_Payment.GetClients
        lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
    End Sub

    ''' <summary>
    ''' Refreshes the session project list; character 4 of the security string still limits
    ''' project-manager users to their own projects.
    ''' </summary>
    Private Sub chkShowActiveProjectIDonly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowActiveProjectIDonly.CheckedChanged
        If chkShowActiveProjectIDonly.Checked = True Then
            Obj_BL_Payment.ShowActiveOnly = True
        Else
            Obj_BL_Payment.ShowActiveOnly = False
        End If
        Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
        Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
        If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
            Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
            Session("PayProjects") = Obj_BL_Payment.GetProjects
        Else
            Session("PayProjects") = Obj_BL_Payment.GetProjects
        End If
    End Sub

    ''' <summary>
    ''' The dropdown index picks the view (0 client, 1 project, 2 invoice) and the grid is rebound
    ''' at the new page. It is made visible because most other paths hide it by style.
    ''' </summary>
    Private Sub gridPreviousPayments_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridPreviousPayments.PageIndexChanged
        gridPreviousPayments.CurrentPageIndex = e.NewPageIndex
        If ddViewBy.SelectedIndex = 0 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        ElseIf ddViewBy.SelectedIndex = 2 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
        End If
        gridPreviousPayments.SelectedIndex = -1
        gridPreviousPayments.Style("visibility") = "visible"
    End Sub

    ''' <summary>
    ''' Wires client script into each invoice row as it binds. Under On Error Resume Next, a row
    ''' whose cell fails to convert or whose control is missing just skips that statement and
    ''' continues with the next one.
    ''' </summary>
    Private Sub grdApplyPayments_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdApplyPayments.ItemDataBound
        On Error Resume Next
        'Add the event for popup JournalNote
        Select Case e.Item.ItemType
            ' Header, footer and pager rows are skipped; only data rows carry the checkbox and the
            ' amount boxes.
            Case ListItemType.AlternatingItem, ListItemType.EditItem, ListItemType.Item
                If e.Item.FindControl("chkSelInv") IsNot Nothing Then
                    ' CheckApplyPayment receives the checkbox id, the row balance from cell 8, the
                    ' remainder in txtrem at click time, and the ids of the amount and late-fee
                    ' boxes. CDbl throws when the balance text is not numeric, and the error
                    ' handler then skips this attribute.
                    CType(e.Item.FindControl("chkSelInv"), CheckBox).Attributes.Add("onclick", "javascript:CheckApplyPayment('" & CType(e.Item.FindControl("chkSelInv"), CheckBox).ClientID & "','" & CDbl(e.Item.Cells(8).Text) & "', document.getElementById('txtrem').value,'" & CType(e.Item.FindControl("txtAmntApp"), TextBox).ClientID & "','" & CType(e.Item.FindControl("txtLateFeeApp"), TextBox).ClientID & "');")
                End If
                If e.Item.FindControl("txtAmntApp") IsNot Nothing Then
                    'Add onchange event to keep track of sum total
                    CType(e.Item.FindControl("txtAmntApp"), TextBox).Attributes.Add("onchange", "javascript:calculate()")
                    CType(e.Item.FindControl("txtAmntApp"), TextBox).Attributes.Add("onkeyup", "javascript:calculate()")
                End If
                If e.Item.FindControl("txtLateFeeApp") IsNot Nothing Then
                    'Add onchange event to keep track of sum total
                    CType(e.Item.FindControl("txtLateFeeApp"), TextBox).Attributes.Add("onchange", "javascript:calculate()")
                    CType(e.Item.FindControl("txtLateFeeApp"), TextBox).Attributes.Add("onkeyup", "javascript:calculate()")
                End If
                'Add the event for popup JournalNote

                If CStr(Session("PaymentSecurity")).Substring(1, 1) = "1" Then
                    Dim linkid As String = String.Concat(CType(e.Item.Cells(4).Text, String), "{}")
                    CType(e.Item.FindControl("lstProjJournal"), LinkButton).Attributes.Remove("href")
                    CType(e.Item.FindControl("lstProjJournal"), LinkButton).Attributes.Add("href", "javascript:var Nwnd= window.open('../Project/ProjectJournal.aspx?jProjectID='+encodeURIComponent('" & JsStringEncode(e.Item.Cells(3).Text) & "')+'&jLinkID='+encodeURIComponent('" & JsStringEncode(linkid) & "')+'&JType=3','ProjectJournal','status=0,top=200,left=50,toolbar=0,width=804,height=240,scrollbars=0,resizable=0');Nwnd.focus();")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Image-button save; the link handler below does the same work. New is re-enabled before
    ''' saving so it stays usable even when the save fails.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        btnNew.Enabled = True
        lnkNew.Enabled = True
        ' Entry boxes are cleared and Save disabled only on success, so a failed save keeps the
        ' user's input for another try.
        If SavePayment() = True Then
            txtAmount.Text = String.Empty
            btnSave.Enabled = False
            lnkSave.Enabled = False
            txtReference.Text = String.Empty
            txtrem.Text = String.Empty
            txtPreviousPayment.Text = String.Empty
            txtMemo.Text = String.Empty
        End If
          
    End Sub
    ''' <summary>
    ''' Link-button overload; it differs only in its event-args type, which lets both handlers share
    ''' the name.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        btnNew.Enabled = True
        lnkNew.Enabled = True
        If SavePayment() = True Then
            txtAmount.Text = String.Empty
            btnSave.Enabled = False
            lnkSave.Enabled = False
            txtReference.Text = String.Empty
            txtrem.Text = String.Empty
            txtPreviousPayment.Text = String.Empty
            txtMemo.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Both delete controls end in DeletePayment. The onclick script attached in
    ''' AddAttributesToControls runs first in the browser, and a false return there cancels the
    ''' postback.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
        DeletePayment()
    End Sub
    Protected Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        DeletePayment()
    End Sub
    ''' <summary>
    ''' Loads the chosen previous payment into the entry area as read-only. Cells read: 7 payment
    ''' id, 2 shown payment number, 4 date, 8 reference, 10 memo, 6 amount, 9 method code. The id
    ''' goes both to the data object for this request and to Session("PrevPayID"), which
    ''' DeletePayment reads on a later postback.
    ''' </summary>
    Private Sub gridPreviousPayments_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridPreviousPayments.SelectedIndexChanged
        obj_PreviousPayment = True
        Obj_DL_Payment.PreviousPayId = gridPreviousPayments.SelectedItem.Cells(7).Text
        Session("PrevPayID") = gridPreviousPayments.SelectedItem.Cells(7).Text
        txtPreviousPayment.Text = gridPreviousPayments.SelectedItem.Cells(2).Text
        Payment_DateControl.PDate = CDate(gridPreviousPayments.SelectedItem.Cells(4).Text)
        ' DataGrid renders an empty cell as "&nbsp;", so that text means no value and the box is
        ' left as it was.
        If gridPreviousPayments.SelectedItem.Cells(8).Text <> "&nbsp;" Then
            txtReference.Text = gridPreviousPayments.SelectedItem.Cells(8).Text
        End If
        If gridPreviousPayments.SelectedItem.Cells(10).Text <> "&nbsp;" Then
            txtMemo.Text = gridPreviousPayments.SelectedItem.Cells(10).Text
        End If
        If gridPreviousPayments.SelectedItem.Cells(6).Text <> "&nbsp;" Then
            txtAmount.Text = gridPreviousPayments.SelectedItem.Cells(6).Text
        End If
        ' Method code "A" selects item 9. Any other code is taken as a one-based number, so "3"
        ' selects item 2; a non-numeric code other than "A" makes CInt throw.
        Select Case gridPreviousPayments.SelectedItem.Cells(9).Text
            Case "A"
                ddPayMethod.SelectedIndex = 9
            Case Else
                ddPayMethod.SelectedIndex = CInt(gridPreviousPayments.SelectedItem.Cells(9).Text) - 1
        End Select
        ' The applied retainer is always looked up in client view, using whatever client and
        ' project ids are in the boxes; the figure goes to lblJsRtn for the client script.
        Obj_DL_Payment.ViewBy = BQENUMS.DORVEDOR_ViewBY.Client
        If txtInv_ClientID.Text <> String.Empty Then
            Obj_DL_Payment.ClientID = txtInv_ClientID.Text.Trim()
        End If
        If txtProjectID.Text <> String.Empty Then
            Obj_DL_Payment.ProjectID = txtProjectID.Text.Trim()
        End If
        Dim rtnval As Double
        rtnval = Obj_DL_Payment.GetRetainerPaymentApplied()
        lblJsRtn.Text = CStr(rtnval)
        ' Delete follows security character 2. Everything that would change the payment is
        ' disabled, leaving Cancel as the way back to a new entry.
        If DirectCast(Session("PaymentSecurity"), String).Substring(2, 1) = "0" Then
            lnkDelete.Enabled = False
            btnDelete.Enabled = False
        Else
            lnkDelete.Enabled = True
            btnDelete.Enabled = True
        End If
        chkApplyRet.Enabled = False
        txtMemo.Enabled = False
        lstbxmemo.Enabled = False
        txtAmount.Enabled = False
        ddPayMethod.Enabled = False
        txtReference.Enabled = False
        lstbxReference.Enabled = False
        btnNew.Enabled = False
        lnkNew.Enabled = False
        btnSave.Enabled = False
        lnkSave.Enabled = False
        btnCancel.Enabled = True
        lnkCancel.Enabled = True
        chkAutoApply.Checked = False
        chkAutoApply.Enabled = False
        ' Hidden by style rather than Visible=False, so the grid still renders and keeps its state
        ' for the next postback.
        gridPreviousPayments.Style("visibility") = "hidden"
    End Sub

    ''' <summary>
    ''' Only the invoice grid depends on HidePaidInvoices, so only it is reloaded.
    ''' </summary>
    Private Sub chkHidePaidInvoices_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHidePaidInvoices.CheckedChanged
        RefreshGridP()
    End Sub

    ''' <summary>
    ''' Headers are set just before rendering, so they show the current session labels after any
    ''' rebind or page change.
    ''' </summary>
    Private Sub grdApplyPayments_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdApplyPayments.PreRender
        InitializeLayoutGridInvoices()
    End Sub

    ''' <summary>
    ''' Clears the session security string so Page_Load's first-GET path rebuilds it on the next
    ''' visit; LogoutNavigator() then runs in the browser when the page renders.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClose.Click
        Me.Page.Dispose()
        Session("PaymentSecurity") = Nothing
        Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    Private Sub lnkclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Me.Page.Dispose()
        Session("PaymentSecurity") = Nothing
        Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    ''' <summary>
    ''' Link version of New: it hides previous payments and enables Save and Cancel.
    ''' </summary>
    Private Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        UIChange(True)
        btnSave.Enabled = True
        lnkSave.Enabled = True
        btnCancel.Enabled = True
        lnkCancel.Enabled = True
    End Sub
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        UIChange(True)
        btnSave.Enabled = True
        lnkSave.Enabled = True
        btnCancel.Enabled = True
        lnkCancel.Enabled = True
        ' The image button also clears and re-enables the retainer checkbox.
        chkApplyRet.Checked = False
        chkApplyRet.Enabled = True
    End Sub

    ''' <summary>
    ''' Resets to a fresh entry. Save follows security character 1, the date returns to today, the
    ''' invoice grid is hidden, entry boxes are re-enabled and the ID boxes cleared.
    ''' SetPaymentSecurity in PreRender can still disable Save through character 3.
    ''' </summary>
    Private Sub lnkcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        If DirectCast(Session("PaymentSecurity"), String).Substring(1, 1) = "1" Then
            btnSave.Enabled = True
            lnkSave.Enabled = True
        Else
            btnSave.Enabled = False
            lnkSave.Enabled = False
        End If

        ' Formatting to a short date and converting back drops the time part, giving today at
        ' midnight; both steps use the current culture.
        Payment_DateControl.PDate = CDate(Now.ToShortDateString)
        grdApplyPayments.Visible = False

        txtMemo.Enabled = True
        lstbxmemo.Enabled = True
        txtAmount.Enabled = True
        ddPayMethod.Enabled = True
        txtReference.Enabled = True
        lstbxReference.Enabled = True
        txtProjectID.Text = String.Empty
        txtInv_ClientID.Text = String.Empty
        chkApplyRet.Checked = False
        chkApplyRet.Enabled = True
        txtPreviousPayment.Text = ""
        btnNew.Enabled = True
        lnkNew.Enabled = True
        btnCancel.Enabled = False
        lnkCancel.Enabled = False
        UIChange(False)
    End Sub
    ''' <summary>
    ''' Same reset as the link version, and it also unlocks auto-apply; DeletePayment calls it with
    ''' Nothing arguments to reset the form after a delete.
    ''' </summary>
    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        If DirectCast(Session("PaymentSecurity"), String).Substring(1, 1) = "1" Then
            btnSave.Enabled = True
            lnkSave.Enabled = True
        Else
            btnSave.Enabled = False
            lnkSave.Enabled = False
        End If

        Payment_DateControl.PDate = CDate(Now.ToShortDateString)
        grdApplyPayments.Visible = False

        txtMemo.Enabled = True
        lstbxmemo.Enabled = True
        txtAmount.Enabled = True
        ddPayMethod.Enabled = True
        txtReference.Enabled = True
        lstbxReference.Enabled = True
        txtProjectID.Text = String.Empty
        txtInv_ClientID.Text = String.Empty
        chkApplyRet.Checked = False
        chkApplyRet.Enabled = True
        chkAutoApply.Checked = False
        chkAutoApply.Enabled = True
        txtPreviousPayment.Text = ""
        btnNew.Enabled = True
        lnkNew.Enabled = True
        btnCancel.Enabled = False
        lnkCancel.Enabled = False
        UIChange(False)
    End Sub

    ''' <summary>
    ''' Both print controls open the same report through gp_OpenReport with the current session and
    ''' page.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPrint.Click
        gp_OpenReport("Account Transaction Details", Session, Me.Page, True, False)
    End Sub
    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Account Transaction Details", Session, Me.Page, True, False)
    End Sub
    ''' <summary>
    ''' Runs after all control events, so the security settings applied here override any enable
    ''' state set by the handlers; labels are rebuilt from the session's custom names on every
    ''' render.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        SetPaymentSecurity()
        lblProjectID.Text = Session("gs_Project_CusLabels_0") & " ID"
        lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"

        lblClientRetainerAvailable.Text = Session("Client_CustomLabel") & " Retainer Available"
        lblProjectRetainerAvailable.Text = Session("gs_Project_CusLabels_0") & " Retainer Available"
        ' txtAmount is cleared on a normal render and survives only when SavePayment adjusted a
        ' retainer amount or a previous payment was just loaded.
        If obj_PM = False And obj_PreviousPayment = False Then
            txtAmount.Text = String.Empty
        End If
        chkAutoApply.Checked = False
        chkAutoApply.Enabled = True
        ' The remainder starts equal to the amount. A loaded previous payment shows zero remainder
        ' and balance instead. Assigning Nothing to the Boolean flag sets it to False.
        If obj_PreviousPayment = False Then
            txtrem.Text = txtAmount.Text
        Else
            txtrem.Text = "0"
            txtBalance.Text = "0"
            chkAutoApply.Checked = False
            chkAutoApply.Enabled = False
            obj_PreviousPayment = Nothing
        End If
        chkShowActiveClientOnly.ToolTip = CStr("Choose the " & Session("Client_CustomLabel") & "Status.")
        chkShowActiveProjectIDonly.ToolTip = CStr("Choose the " & Session("gs_Project_CusLabels_0") & "Status.")
        ddViewBy.Items(0).Text = CType(Session("Client_CustomLabel"), String)
        ddViewBy.Items(1).Text = CType(Session("gs_Project_CusLabels_0"), String)
        ' Builds the lookup pop-ups for the current view. In client view, once a client id is
        ' filled, the project list gets that id as ClntID with CLPS=True; otherwise it opens
        ' without a client. reqtextbxName names the box that receives the pick.
        If ddViewBy.SelectedIndex = 0 Then
            lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
            If txtInv_ClientID.Text <> "" Then
                lstproject.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&CRul=True&flts=False&CLPS=True&SkipEmployeeControl=" & Session("giPayment_SkipEmployeeControl") & "&ClntID='+escape('" & JsStringEncode(txtInv_ClientID.Text) & "'),'List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            Else
                lstproject.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&CRul=True&flts=False&SkipEmployeeControl=" & Session("giPayment_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            End If
            lstclient.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtInv_ClientID&CRul=True&flts=True&SkipEmployeeControl=" & Session("giPayment_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');")
        ElseIf ddViewBy.SelectedIndex = 2 Then
            lblClient_Inv_ID.Text = "Invoice #"
            lstclient.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=11&ReqObj=&reqtextbxName=txtInv_ClientID&CRul=True&flts=True&SkipEmployeeControl=" & Session("giPayment_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        Else
            ' Project view passes security character 4 to the list as EmpMNGR.
            lstproject.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&CRul=True&flts=False&SkipEmployeeControl=" & Session("giPayment_SkipEmployeeControl") & "&EmpMNGR='+escape('" + Session("PaymentSecurity").Substring(4, 1) + "'),'List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        End If
    End Sub
    Private Shared Function JsStringEncode(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c OrElse c = "-"c OrElse c = "_"c OrElse c = "."c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' A new page size resets to the first page because the old index may not exist: at 10 rows on
    ''' page 5 (index 4), switching to 50 rows can leave fewer pages than that.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        grdApplyPayments.CurrentPageIndex = 0
        RefreshGridP()
        InitializeLayoutGridInvoices()
    End Sub
    ''' <summary>
    ''' A new client or invoice id drops any previously picked payment (PrevPayID) and shows the
    ''' invoice grid again. Invoice view reloads both grids by invoice. Client view refreshes the
    ''' client list, then fetches that client's projects with RetrieveClientProjects and the
    ''' project-only filter before loading both grids in client view.
    ''' </summary>
    Protected Sub txtInv_ClientID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInv_ClientID.TextChanged
        Session.Remove("PrevPayID")
        grdApplyPayments.Visible = True
        If ddViewBy.SelectedIndex = 2 Then
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
        ElseIf ddViewBy.SelectedIndex = 0 Then
            Obj_BL_Payment.ShowActiveOnly = chkShowActiveClientOnly.Checked
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
            Session("PayClients") = Obj_BL_Payment.GetClients
            Obj_BL_Payment.ClientID = txtInv_ClientID.Text
            Obj_BL_Payment.RetrieveClientProjects = True
            ' ShowActiveOnly now switches from the client checkbox to the project checkbox for the
            ' project query.
            Obj_BL_Payment.ShowActiveOnly = chkShowActiveProjectIDonly.Checked
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Obj_BL_Payment.SkipEmployeeControl = CBool(Session("giPayment_SkipEmployeeControl"))
            If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
                Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            Else
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            End If
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        End If
        txtPreviousPayment.Text = String.Empty
    End Sub
    ''' <summary>
    ''' In client view a project only counts with a client, so an empty client box returns before
    ''' loading. In project view GetProjectClient finds the project's client and writes it into the
    ''' client box. Both paths load with ViewBy Project.
    ''' </summary>
    Protected Sub txtProjectID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectID.TextChanged
        grdApplyPayments.Visible = True
        If ddViewBy.SelectedIndex = 0 Then
            If txtInv_ClientID.Text = String.Empty Then Return
            Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
            Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
        ElseIf ddViewBy.SelectedIndex = 1 Then
            Obj_BL_Payment.ProjectID = txtProjectID.Text
            txtInv_ClientID.Text = Obj_BL_Payment.GetProjectClient
            If txtInv_ClientID.Text <> String.Empty Then
                Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim()
            End If
        End If
        GridPLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        txtPreviousPayment.Text = String.Empty
    End Sub
    Protected Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        RefreshGridP()
    End Sub
    Protected Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        RefreshGridP()
    End Sub

    ''' <summary>
    ''' Reloads only the invoice grid for the dropdown's view; an index outside 0 to 2 loads
    ''' nothing.
    ''' </summary>
    Private Sub RefreshGridP()
        If ddViewBy.SelectedIndex = 0 Then
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        ElseIf ddViewBy.SelectedIndex = 2 Then
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
        End If
    End Sub
    Private Sub UIChange(ByVal Visible As Boolean)
        gridPreviousPayments.Style("visibility") = "hidden"
    End Sub
    ''' <summary>
    ''' Maps the dropdown text, trimmed and upper-cased, to the method enum. "Credit Card " maps to
    ''' Credit_Card, and any text not listed falls back to CHECK.
    ''' </summary>
    Private Function PaymentMethod() As Integer
        Select Case ddPayMethod.SelectedItem.Text.Trim.ToUpper
            Case "CASH"
                Return BQENUMS.DORVEDOR_PayMethod.CASH
            Case "CHECK"
                Return BQENUMS.DORVEDOR_PayMethod.CHECK
            Case "CREDIT"
                Return BQENUMS.DORVEDOR_PayMethod.CREDIT
            Case "CREDIT CARD"
                Return BQENUMS.DORVEDOR_PayMethod.Credit_Card
            Case "DEBIT"
                Return BQENUMS.DORVEDOR_PayMethod.DEBIT
            Case "EFT"
                Return BQENUMS.DORVEDOR_PayMethod.EFT
            Case "MONEY ORDER"
                Return BQENUMS.DORVEDOR_PayMethod.Money_Order
            Case "WRITEOFF"
                Return BQENUMS.DORVEDOR_PayMethod.WRITEOFF
            Case "OTHER"
                Return BQENUMS.DORVEDOR_PayMethod.OTHER
            Case "USE RETAINER"
                Return BQENUMS.DORVEDOR_PayMethod.USERETAINER
            Case Else
                Return BQENUMS.DORVEDOR_PayMethod.CHECK
        End Select
    End Function

    ''' <summary>
    ''' Deletes the payment whose id was stored in Session("PrevPayID") when it was selected. The
    ''' key is removed at once so a repeated post cannot reuse it, and any message from the data
    ''' layer is shown in an alert.
    ''' </summary>
    Private Sub DeletePayment()
        Obj_DL_Payment.PreviousPayId = Session("PrevPayID")
        Obj_DL_Payment.DeleteP()
        Session.Remove("PrevPayID")
        If Not Obj_DL_Payment.ReturnMessage.Equals(String.Empty) Then
            Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('" & Obj_DL_Payment.ReturnMessage & "'); </script>")
        End If
        txtPreviousPayment.Text = String.Empty
        btnDelete.Enabled = False
        lnkDelete.Enabled = False
        RefreshGridP()
        ' Previous payments are reloaded only in client or project view; the cancel handler then
        ' resets the entry area.
        If ddViewBy.SelectedIndex = 0 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        End If
        btncancel_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Builds Session("PaymentSecurity"), a string of "0"/"1" characters read by position
    ''' elsewhere. Uses seen on this page: 0 page access, 1 save and journal link, 2 delete, 3
    ''' amount change and save, 4 project limit when "0", 5 previous-payments grid, 6 print, 10 skip
    ''' employee control. A supervisor, or a site with security off, gets eleven "1" characters.
    ''' </summary>
    Private Sub GetPaymentSecurity(ByVal UID As String)
        ' Twelve slots preset to 1, so any position that cannot be read defaults to allowed.
        Dim kj(11) As Byte
        For j As Short = 0 To 11
            kj(j) = CType("1", Byte)
        Next j
        Session("PaymentSecurity") = String.Empty
        Session("giPayment_SkipEmployeeControl") = True
        '''''''''''''''''''''''''''''''''' get control view /add/modify/delete previously entered payments 
        Dim Sec As String = String.Empty
        If Session("gs_UserID").ToUpper = "SUPERVISOR" OrElse Session("gb_SecurityOn") = False Then
            Session("PaymentSecurity") = "11111111111"
            Exit Sub
        Else
            ' Settings arrive as a pipe-separated list. Empty slots "||" are filled with "1", and
            ' the replace is repeated because one pass over "|||" fills only every other gap:
            ' "|||" becomes "|1||" and then "|1|1|".
            Dim gstemp As String = gf_GetSecuritySettings(14, UID, CType(Session("cnGlobal"), OleDbConnection), True)
            gstemp = gstemp.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            ' Short lists are padded with "1|" up to 22 characters, so missing trailing settings
            ' count as allowed.
            If gstemp.Length <= 22 Then
                Do Until gstemp.Length = 22
                    gstemp = gstemp & "1|"
                Loop
            End If
            ' A leading pipe is dropped together with the last character, so each digit sits at an
            ' even offset.
            If Left(gstemp, 1) = "|" Then
                gstemp = Mid(gstemp, 2, gstemp.Length - 2)
            End If
            Dim j As Short
            Dim k As Short = 0
            ' Reads every second character into the next slot; a slot whose character is not a
            ' digit keeps its preset 1. For example, "1|0|1|" pads to "1|0|1|1|1|1|1|1|1|1|1|",
            ' and offsets 0, 2, …, 20 give "10111111111".
            For j = CType(0, Short) To CType(Len(Trim(gstemp)) - 1, Short) Step 2
                Try
                    kj(k) = CType("1", Byte)
                Catch
                End Try
                Try
                    kj(k) = CType(gstemp.Substring(j, 1), Byte)
                Catch
                End Try
                Try
                    Sec += CStr(kj(k))
                Catch
                End Try
                k += CType(1, Short)
            Next j
            Session("PaymentSecurity") = Sec
            '''set employee control local setting
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giPayment_SkipEmployeeControl") = True
            Else
                Session("giPayment_SkipEmployeeControl") = CType(Sec.Substring(10, 1), Boolean)
            End If
            ''''''''''if you cant view payment data then your useless 
            If Sec.Substring(0, 1) = "0" Then
                Response.Write("<center><font face=Arial><b>You don't have BillQuick Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Applies the security string to the controls on every render. It returns early when security
    ''' is off, for the supervisor, or when no string is in session.
    ''' </summary>
    Private Sub SetPaymentSecurity()
        If Session("gb_SecurityOn") = False Then
            Exit Sub
        End If
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            Exit Sub
        End If

        Dim Sec As String = DirectCast(Session("PaymentSecurity"), String)
       
        If Sec Is Nothing Then
            Exit Sub
        End If
        ''''it did this: '  Payment Journal w/ Expense Payment .......... 0    ( NO LONGER A OPTION ) CANT HIDE IT WITH 
        If Sec.Substring(0, 1) = "0" Then
            Response.Write("<left><font face=Arial><b>You don't have BillQuick Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        '  Payment Journal Control .................. 4    Hide Save button & textboxes 
        If Sec.Substring(1, 1) = "1" Then
            btnSave.Enabled = True
            lnkSave.Enabled = True
        Else
            btnSave.Enabled = False
            lnkSave.Enabled = False
        End If
        '  Delete ability ........................... 0     Disable Delete ability
        If Sec.Substring(2, 1) = "1" Then
            btnDelete.Enabled = True
            lnkDelete.Enabled = True
        Else
            btnDelete.Enabled = False
            lnkDelete.Enabled = False
        End If
        ' CHANGE ability Y/N
        If Sec.Substring(3, 1) = "1" Then
            txtAmount.Enabled = True
            btnSave.Enabled = True
            lnkSave.Enabled = True
        Else
            txtAmount.Enabled = False
            btnSave.Enabled = False
            lnkSave.Enabled = False
        End If
        'project or client lock down
        'Proj Manager Lockdown
        If Sec.Substring(4, 1) = "0" Then
            ddViewBy.SelectedIndex = 1
            ddViewBy.Enabled = False
            txtInv_ClientID.Enabled = False
            chkShowActiveClientOnly.Enabled = False
            chkShowActiveProjectIDonly.Enabled = True
            txtProjectID.Enabled = True
            lstclient.Enabled = False
        Else
            ddViewBy.Enabled = True
            txtInv_ClientID.Enabled = True
            chkShowActiveClientOnly.Enabled = True
            chkShowActiveProjectIDonly.Enabled = True
            txtProjectID.Enabled = True
            lstclient.Enabled = True
        End If
        ' See All Available Invoices - could disable which would only show the selected record
        If Sec.Substring(5, 1) = "1" Then
            gridPreviousPayments.Enabled = True
        Else
            gridPreviousPayments.Enabled = False
        End If
        '  Printing ................................. 0     Disable print button
        If Sec.Substring(6, 1) = "1" Then
            btnPrint.Enabled = True
            lnkPrint.Enabled = True
        Else
            btnPrint.Enabled = False
            lnkPrint.Enabled = False
        End If
        'Skip Employee control level
        If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
            Session("giPayment_SkipEmployeeControl") = True
        Else
            Session("giPayment_SkipEmployeeControl") = CType(Sec.Substring(10, 1), Boolean)
        End If
    End Sub

    ''' <summary>
    ''' Client-side wiring, done once on the first load. The pick lists are hidden by style and the
    ''' previous-payments grid starts hidden.
    ''' </summary>
    Private Sub AddAttributesToControls()
        lstbxmemo.Style("visibility") = "hidden"
        lstbxmemo.Style("display") = "none"
        lstbxmemo.Style("overflow") = "hidden"
        lstbxReference.Style("visibility") = "hidden"
        lstbxReference.Style("display") = "none"
        lstbxReference.Style("overflow") = "hidden"
        gridPreviousPayments.Style("visibility") = "hidden"
        lstbxmemo.Attributes.Add("onclick", "javascript:ListBoxSelect('lstbxmemo','txtMemo')")
        lstbxReference.Attributes.Add("onclick", "javascript:ListBoxSelect('lstbxReference','txtReference')")
        ' Delete and Save use "return", so a false result from the script cancels the postback.
        btnDelete.Attributes.Add("onclick", "javascript:return DeletePayment()")
        lnkDelete.Attributes.Add("onclick", "javascript:return DeletePayment()")
        txtAmount.Attributes.Add("onchange", "javascript:fillRemainder()")
        txtAmount.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtAmount')")
        lnkSave.Attributes.Add("onclick", "javascript:return SavePayment()")
        btnSave.Attributes.Add("onclick", "javascript:return SavePayment()")
        chkAutoApply.Attributes.Add("onclick", "javascript:AutoApply()")
        chkApplyRet.Attributes.Add("onclick", "javascript:UseRetainer()")
        ddPayMethod.Attributes.Add("onchange", "javascript:UseRetainer()")

        '''''help
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/payment.htm','false')")
        ' Typing in either ID box calls GetItems with the view dropdown, and leaving the box calls
        ' onclicklist2; browser autocomplete is off on both boxes.
        txtProjectID.Attributes.Add("onkeyup", "javascript:GetItems(this,'ddViewBy',event)")
        txtProjectID.Attributes.Add("autocomplete", "off")
        txtProjectID.Attributes.Add("onblur", "javascript:onclicklist2()")
        txtInv_ClientID.Attributes.Add("onkeyup", "javascript:GetItems(this,'ddViewBy',event)")
        txtInv_ClientID.Attributes.Add("autocomplete", "off")
        txtInv_ClientID.Attributes.Add("onblur", "javascript:onclicklist2()")
        btnClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        btnClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        btnNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        btnNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")
        btnSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        btnSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")
        btnDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        btnDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        btnPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        btnPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/refresh.gif')")
    End Sub

    ''' <summary>
    ''' Loads the invoice grid for one view. Client view uses both ID boxes; invoice view reads the
    ''' invoice number from the shared client/invoice box; project view uses only the project box.
    ''' Empty boxes leave whatever the object already held in this request.
    ''' </summary>
    Private Sub GridPLoad(ByVal ViewBy As BQENUMS.DORVEDOR_ViewBY)
        Dim dt As DataTable = Nothing
        Try
            Obj_BL_Payment.ViewBy = ViewBy

            If ViewBy = BQENUMS.DORVEDOR_ViewBY.Client Then
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
                End If
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Invoice Then
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim()
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Project Then
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
                End If
            End If
            ' The paid-invoice filter, the current page, the rows per page from ddRows and the
            ' session record cap are all handed to RetrievePaymentDetails.
            Obj_BL_Payment.HidePaidInvoices = chkHidePaidInvoices.Checked
            Obj_BL_Payment.CurrentPage = grdApplyPayments.CurrentPageIndex
            grdApplyPayments.PageSize = CInt(ddRows.SelectedValue)
            Obj_BL_Payment.PageSize = grdApplyPayments.PageSize
            Obj_BL_Payment.MaximumRecords = CInt(Session("MaximumRecords"))
            dt = Obj_BL_Payment.RetrievePaymentDetails()

            grdApplyPayments.DataSource = Nothing
            grdApplyPayments.DataSource = dt
            grdApplyPayments.DataBind()

            ' The filters are set again after binding and before the retainer and balance
            ' properties are read, and those values are formatted as currency with the session's
            ' decimal count.
            If ViewBy = BQENUMS.DORVEDOR_ViewBY.Client Then
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
                End If
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Invoice Then
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim()
                End If
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Project Then
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
                End If
            End If

            txtProjectRetainerAvailable.Text = FormatCurrency(Obj_BL_Payment.ProjectRetainerAvailable, CType(Session("No_Decimals"), Integer))
            txtClientRetainerAvailable.Text = FormatCurrency(Obj_BL_Payment.ClientRetainerAvailable, CType(Session("No_Decimals"), Integer))
            txtBalance.Text = FormatCurrency(Obj_BL_Payment.NetBalance, CType(Session("No_Decimals"), Integer))
        Catch ex As Exception
            Page.ClientScript.RegisterStartupScript(GetType(Payment), "Grid Load Error", "<script language=Javascript> alert('Unable to load invoices.'); </script>")
        Finally
            If Not dt Is Nothing Then dt = Nothing
        End Try
    End Sub

    
    ''' <summary>
    ''' Loads previous payments for one view, using the grid's own fixed PageSize rather than
    ''' ddRows. The retainer and balance boxes are overwritten with plain CStr values, and callers
    ''' run this after GridPLoad, so these are the figures rendered.
    ''' </summary>
    Private Sub GridPreviousPaymentsLoad(ByVal ViewBy As BQENUMS.DORVEDOR_ViewBY)
        Dim dt As DataTable = Nothing
        Try
            If ViewBy = BQENUMS.DORVEDOR_ViewBY.Client Then
                Obj_BL_Payment.ViewBy = BQENUMS.DORVEDOR_ViewBY.Client
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
                End If
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Invoice Then
                Obj_BL_Payment.ViewBy = BQENUMS.DORVEDOR_ViewBY.Invoice
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Project Then
                Obj_BL_Payment.ViewBy = BQENUMS.DORVEDOR_ViewBY.Project
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim()
                End If
            End If
            Obj_BL_Payment.CurrentPage = gridPreviousPayments.CurrentPageIndex
            Obj_BL_Payment.PageSize = gridPreviousPayments.PageSize
            Obj_BL_Payment.MaximumRecords = CInt(Session("MaximumRecords"))
            dt = Obj_BL_Payment.RetrievePreviousPayment()

            gridPreviousPayments.DataSource = Nothing
            gridPreviousPayments.DataSource = dt
            gridPreviousPayments.DataBind()
            txtProjectRetainerAvailable.Text = CStr(Obj_BL_Payment.ProjectRetainerAvailable)
            txtClientRetainerAvailable.Text = CStr(Obj_BL_Payment.ClientRetainerAvailable)
            txtBalance.Text = CStr(Obj_BL_Payment.NetBalance)
        Catch ex As Exception
            Page.ClientScript.RegisterStartupScript(GetType(Payment), "Previous Payments Load Error", "<script language=Javascript> alert('Unable to load previous payments.'); </script>")
        Finally
            If Not dt Is Nothing Then dt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 is left as designed; columns 1 to 6 get headers, with column 3 taken from the
    ''' client custom label.
    ''' </summary>
    Private Sub InitializeLayoutGridPayment()
        With gridPreviousPayments
            .Columns(1).HeaderText = "Invoice"
            .Columns(2).HeaderText = "Pay ID"
            .Columns(3).HeaderText = Session("Client_CustomLabel") & " ID"
            .Columns(4).HeaderText = "Date"
            .Columns(5).HeaderText = "Amount"
            .Columns(6).HeaderText = "Applied"
        End With
    End Sub

    ''' <summary>
    ''' This column order matches the cell indexes read elsewhere: 1 and 2 hold the amount and
    ''' late-fee boxes, 3 project, 4 invoice, 5 invoice date, 8 balance.
    ''' </summary>
    Private Sub InitializeLayoutGridInvoices()
        With grdApplyPayments
            .Columns(0).HeaderText = "Apply"
            .Columns(1).HeaderText = "Amount Applied"
            .Columns(2).HeaderText = "LateFee Applied"
            .Columns(3).HeaderText = Session("gs_Project_CusLabels_0") & " ID"
            .Columns(4).HeaderText = "Invoice #"
            .Columns(5).HeaderText = "Invoice Date"
            .Columns(6).HeaderText = "Net Bill"
            .Columns(7).HeaderText = "Paid"
            .Columns(8).HeaderText = "Balance"
            .Columns(9).HeaderText = "Late Fee"
            .Columns(10).HeaderText = "Foreign"

        End With
    End Sub
    ''' <summary>
    ''' Saves the entry and returns True only when something was recorded. After the ids are checked
    ''' for the view and a retainer check, one of three paths runs: a retainer deposit, invoice
    ''' payments plus the leftover as retainer, or invoice payments only. Journal links are then
    ''' renamed and the grids reloaded.
    ''' </summary>
    Private Function SavePayment() As Boolean
        Dim _rtnstatus As Boolean = False
        Select Case ddViewBy.SelectedIndex
            Case 0, 1
                Obj_DL_Payment.ProjectID = txtProjectID.Text.Trim()
                Obj_DL_Payment.ClientID = txtInv_ClientID.Text.Trim()
                ' Client and project views need a client id; the hint goes to window.status rather
                ' than an alert.
                If txtInv_ClientID.Text.Trim.Length <= 0 Then
                    Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert Message", "<script language=Javascript>window.status='Please specify " & Session("Client_CustomLabel") & " ID or Invoice ID'</script>")
                    Return False
                End If
            Case 2
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_DL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim()
                End If
        End Select
        Obj_DL_Payment.PayModifiedBy = CStr(Session("gs_UserID"))

        ' txtrem holds the part of the amount not applied to invoices, converted from US number
        ' format to the server's decimal form; blank counts as zero.
        Dim unusedAmount As Double = 0
        If txtrem.Text = "" Then
            unusedAmount = 0
        Else
            unusedAmount = Convert.ToDouble(gf_ConvertUSNumToGlobalDecimal(txtrem.Text))
        End If


        ' For Use Retainer, the amount is first checked against the available retainer. After a
        ' failed check, PayAmtApplied is read back as the available figure: it appears in the
        ' message and in txtAmount, obj_PM keeps it through PreRender, and the script ticks
        ' auto-apply to spread it again. For example, 300 available and 500 entered leaves 300 in
        ' the box and saves nothing.
        If PaymentMethod() = BQENUMS.DORVEDOR_PayMethod.USERETAINER Then
            Obj_DL_Payment.PayAmtApplied = CDbl(txtAmount.Text.Trim)
            If Not Obj_DL_Payment.CheckRetainer Then
                ' retainer payment problem
                obj_PM = True 'used to set mode as new to enter remainder payment
                Dim temp As String = "The retainer Amount available for this " & CStr(Session("gs_Project_CusLabels_0")) & " is " & Obj_DL_Payment.PayAmtApplied & " .You are trying to apply a retainer amount of " & txtAmount.Text & "."
                temp &= " This Amount is greater than the available retainer Amount. System will "
                temp &= "adjust your entry to match the available retainer Amount."
                txtAmount.Text = CType(Obj_DL_Payment.PayAmtApplied, String)
                btnCancel.Enabled = True
                lnkCancel.Enabled = True
                chkApplyRet.Checked = False
                Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert Message", "<script language=Javascript> alert('" & temp & "');document.getElementById('chkAutoApply').checked=true; AutoApply()</script>")
                Return False
            End If
        End If
        Try
            ' Retainer deposit: the whole amount goes to the retainer table through
            ' SaveRetainerTransactionTable(True).
            If chkApplyRet.Checked = True Then
                Obj_DL_Payment.PayAmtApplied = CDbl(gf_ConvertUSNumToGlobalDecimal(txtAmount.Text.Trim))
                Obj_DL_Payment.PayMethod = PaymentMethod()
                Obj_DL_Payment.PayRef = txtReference.Text
                Obj_DL_Payment.PayMemo = txtMemo.Text
                Obj_DL_Payment.PayDate = Payment_DateControl.PDate
                If Obj_DL_Payment.SaveRetainerTransactionTable(True) Then
                    Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('Retainer recorded successfully.');document.getElementById('chkApplyRet').checked=false; </script>")
                    _rtnstatus = True
                End If
            Else
                ' Invoice rows are saved first, then the remainder is stored through
                ' SaveRetainerTransactionTable(False). For example, 1000 with 700 applied leaves
                ' 300 in txtrem, which becomes both PayAmtApplied and PayRemainder. The status
                ' flag is passed by reference and can be set again by the second step.
                If unusedAmount > 0 Then
                    SavePmntTransactionTable(_rtnstatus)
                    Obj_DL_Payment.PayAmtApplied = CDbl(gf_ConvertUSNumToGlobalDecimal(txtrem.Text.Trim))
                    Obj_DL_Payment.PayRemainder = CDbl(gf_ConvertUSNumToGlobalDecimal(txtrem.Text.Trim))
                    Obj_DL_Payment.PayMethod = PaymentMethod()
                    Obj_DL_Payment.PayRef = txtReference.Text
                    Obj_DL_Payment.PayMemo = txtMemo.Text
                    Obj_DL_Payment.PayDate = Payment_DateControl.PDate
                    ' Invoice view stores the remainder without a project id.
                    If ddViewBy.SelectedIndex = 2 Then
                        Obj_DL_Payment.ProjectID = String.Empty
                    End If
                    If Obj_DL_Payment.SaveRetainerTransactionTable(False) Then
                        Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('Payment recorded successfully with unused amount as retainer payment.'); </script>")
                        _rtnstatus = True
                    End If
                Else
                    SavePmntTransactionTable(_rtnstatus)
                End If
            End If

        Catch ex As Exception
            Page.ClientScript.RegisterStartupScript(GetType(Payment), "Save Error", "<script language=Javascript> alert('Payment could not be saved completely.'); </script>")
            Return False
        End Try
        ' Runs whenever no exception was thrown, whatever _rtnstatus holds.
        fp_SaveJournal()
        RefreshGridP()
        If ddViewBy.SelectedIndex = 0 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        End If
        Return _rtnstatus
    End Function

    ''' <summary>
    ''' Saves one detail record per checked invoice row, all under one new PayID GUID, then the
    ''' header through UpdatePaymentTable. Cells 1 to 5 of each row supply the applied amount, late
    ''' fee, project, invoice and date, and TotalPaid accumulates the applied amounts. A failed row
    ''' save returns False at once, before the header is written.
    ''' </summary>
    Private Sub SavePmntTransactionTable(ByRef _rtnstatus As Boolean)
        Obj_DL_Payment.PayID = System.Guid.NewGuid()
        Obj_DL_Payment.PayMethod = PaymentMethod()
        Dim Cnt As Integer = grdApplyPayments.Items.Count
        Dim controlVal As String = String.Empty
        For i As Integer = 0 To CInt(Cnt - 1)
            If i + 3 < 10 Then
                controlVal = "0" + CStr(i + 3)
            Else
                controlVal = CStr(i + 3)
            End If

            Dim cntname As String
            cntname = "grdApplyPayments$ctl" & controlVal & "$chkSelInv"
            Dim SelChk As CheckBox
            SelChk = CType(grdApplyPayments.Items(i).FindControl("chkSelInv"), CheckBox)
            If SelChk IsNot Nothing Then
                If SelChk.Checked = True Then
                    ' Controls(1) of the template cell is taken as the textbox, and its text
                    ' passes through the US-to-local decimal conversion before CDbl.
                    Obj_DL_Payment.PayAmtApplied = CDbl(gf_ConvertUSNumToGlobalDecimal(CType(grdApplyPayments.Items(i).Cells(1).Controls(1), TextBox).Text))
                    Obj_DL_Payment.TotalPaid += Obj_DL_Payment.PayAmtApplied
                    Obj_DL_Payment.PayLateFee = CDbl(gf_ConvertUSNumToGlobalDecimal(CType(grdApplyPayments.Items(i).Cells(2).Controls(1), TextBox).Text))
                    Obj_DL_Payment.ProjectID = CStr(grdApplyPayments.Items(i).Cells(3).Text)
                    Obj_DL_Payment.InvoiceNo = CStr(grdApplyPayments.Items(i).Cells(4).Text)
                    Obj_DL_Payment.PayDate = CDate(grdApplyPayments.Items(i).Cells(5).Text)
                    If Not Obj_DL_Payment.Save Then
                        _rtnstatus = False
                        Return

                    End If
                    _rtnstatus = True
                End If
            End If
        Next i

        ' The row loop left PayDate, ProjectID and InvoiceNo from the last checked row, so the
        ' header fields are reset from the entry area.
        Obj_DL_Payment.PayDate = Payment_DateControl.PDate
        Obj_DL_Payment.PayMethod = PaymentMethod()
        Obj_DL_Payment.PayRef = txtReference.Text
        Obj_DL_Payment.PayMemo = txtMemo.Text

        Select Case ddViewBy.SelectedIndex
            Case 0, 1
                Obj_DL_Payment.ClientID = txtInv_ClientID.Text.Trim()
                Obj_DL_Payment.ProjectID = txtProjectID.Text.Trim()
            Case 2
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_DL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim()
                End If
                ' In invoice view the header carries no project.
                Obj_DL_Payment.ProjectID = String.Empty
        End Select

        ' A saved header sets True, so a header-only save with no rows checked also counts as
        ' success.
        If Obj_DL_Payment.UpdatePaymentTable() = True Then
            Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('Payment recorded successfully.'); </script>")
            _rtnstatus = True
        End If
    End Sub
    ''' <summary>
    ''' After a save, each checked invoice's journal entries move from the link id passed to the
    ''' journal popup ("invoice{}") to the bare invoice number.
    ''' </summary>
    Private Sub fp_SaveJournal()
        ' update Journal note first
        Dim strSQL As String = String.Empty
        Dim MyCmd As OleDb.OleDbCommand = Nothing
        Dim Cnt As Integer = grdApplyPayments.Items.Count
        Dim controlVal As String = String.Empty
        Dim Journalid As String
        For i As Integer = 0 To CInt(Cnt - 1)
            If i + 3 < 10 Then
                controlVal = "0" + CStr(i + 3)
            Else
                controlVal = CStr(i + 3)
            End If

            Dim cntname As String
            cntname = "grdApplyPayments$ctl" & controlVal & "$chkSelInv"
            Dim SelChk As CheckBox
            SelChk = CType(grdApplyPayments.Items(i).FindControl("chkSelInv"), CheckBox)
            If SelChk IsNot Nothing Then
                If SelChk.Checked = True Then
                    Journalid = CStr(grdApplyPayments.Items(i).Cells(4).Text) + "{}"
                    ' OleDb binds "?" placeholders by position, so the new id must be added before
                    ' the old one; the parameter names play no part.
                    strSQL = "UPDATE ProjectJournal Set LinkID=? WHERE LinkID=?"
                    ' Runs on the shared session connection, outside the two payment layer
                    ' objects.
                    MyCmd = New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
                    MyCmd.CommandText = strSQL
                    MyCmd.Parameters.AddWithValue("@NewLinkID", grdApplyPayments.Items(i).Cells(4).Text)
                    MyCmd.Parameters.AddWithValue("@OldLinkID", Journalid)
                    MyCmd.ExecuteNonQuery()
                End If
            End If
        Next
    End Sub

End Class
End Namespace
