''' <summary>
''' Copies an existing employee record marked with IsSub = -1 into a new row under an ID the user
''' types, from a popup window. Page_Load checks the session, sets up client scripts on the first
''' request, and caches a list of IsSub = -1 employees in session for the lookup box. Either save
''' button runs fp_CreateClone. It validates the new ID, rejects duplicates, copies the source row,
''' overrides its key fields and inserts it. On success, script closes the window and refreshes the
''' opener; failures are reported with alert scripts.
''' </summary>
Public Class VendorClone
    Inherits System.Web.UI.Page
    Protected WithEvents txtEmpClone As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgList As System.Web.UI.WebControls.Image
    Protected WithEvents pnlMain As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtCloneID As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmbSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmbCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancel As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Dim dr As System.Data.OleDb.OleDbDataReader

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The ID stored in session must equal the current session ID; otherwise a message is
        ' written and Response.End stops the request, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Client-side attributes and the cached list are set only on the first request, not on
        ' postbacks.
        If Not Page.IsPostBack Then
            txtEmpClone.Style.Add("width", "266")
            txtCloneID.Style.Add("width", "266")
            ' The popup gets the target text box name txtEmpClone, so the chosen ID can be written
            ' into it.
            imgList.Attributes.Add("onClick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=2&CRul=True&reqtextbxName=txtEmpClone&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
            imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
            imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
            txtCloneID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
            txtCloneID.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")
            cmbCancel.Attributes.Add("onclick", "javascript:window.close()")
            lnkCancel.Attributes.Add("onclick", "javascript:window.close()")
            fp_PopulateCloneCombo()
            ' A source ID kept in session preselects the record to clone.
            If Session.Item("txtEmpID") <> "" Then txtEmpClone.Text = Session.Item("txtEmpID")
        End If
        txtCloneID.Focus()

    End Sub
    Private Sub fp_PopulateCloneCombo()
        Dim SQLStmt As String
        ' The SQL branch wraps names in coalesce so a null name does not null the whole label; the
        ' other branch concatenates with &.
        If UCase(Session.Item("gs_DataProvider")) = "SQL" Then
            SQLStmt = "SELECT EmployeeID, EmployeeID + ' || ' + coalesce(EmpLName,'')  + ' || ' + coalesce(EmpFName,'') as ID "
        Else
            SQLStmt = "SELECT EmployeeID, EmployeeID & ' || ' & EmpLName  & ' || ' & EmpFName as ID "
        End If
        ' Only rows with IsSub = -1 are offered as clone sources.
        SQLStmt = SQLStmt & " FROM Employee where IsSub=-1 "
        Session.Item("VendCloneData") = gf_GetDataTable(CType(Session.Item("cnGlobal"), System.Data.OleDb.OleDbConnection), SQLStmt, 0, 10, 1000, True)

    End Sub

    Private Sub cmbSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbSave.Click
        fp_CreateClone()
    End Sub
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fp_CreateClone()
    End Sub
    Private Function ff_IsDuplicateEmpID(ByVal NewEmpID As String) As Boolean
        ' Counts rows with the trimmed new ID, bound as a parameter.
        Dim myCmd As New System.Data.OleDb.OleDbCommand("SELECT Count(*) FROM Employee WHERE EmployeeID=?", Session.Item("cnGlobal"))
        Try
            myCmd.Parameters.AddWithValue("?", Trim(NewEmpID))
            ' Any count above zero registers an alert and returns True; errors are rethrown after
            ' the Finally block disposes the command.
            If myCmd.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(VendorClone), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate Vendor ID. Vendor ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch Excep As Exception
            Throw
        Finally
            myCmd.Dispose()
            myCmd = Nothing

        End Try
    End Function

    Private Sub fp_CreateClone()
        Try
            Dim SelID, varSQL As String

            ' Rejects IDs containing an apostrophe or a period, and blank IDs; "A.1" or "  " both
            ' show the alert.
            If InStr(txtCloneID.Text, "'") > 0 Or InStr(txtCloneID.Text, ".") > 0 Or txtCloneID.Text.Trim = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(VendorClone), "Alert Message", "<script language=Javascript> alert('Status: Please enter valid VendorID.') </script>")
                Exit Sub
            End If

            ' The uniqueness check runs before any data is loaded, so a duplicate never reaches
            ' the insert.
            If ff_IsDuplicateEmpID(txtCloneID.Text.Trim) Then Exit Sub

            SelID = txtEmpClone.Text
            varSQL = "SELECT Employee.* FROM Employee WHERE EmployeeID=?;"
            Dim daTemp1 As New System.Data.OleDb.OleDbDataAdapter(varSQL, CType(Session.Item("CnGlobal"), System.Data.OleDb.OleDbConnection))
            daTemp1.SelectCommand.Parameters.AddWithValue("?", SelID)
            Dim dtTemp1 As New System.Data.DataTable
            ' The command builder derives the INSERT command from the single-table select, which
            ' Update needs.
            Dim CBLD As New System.Data.OleDb.OleDbCommandBuilder(daTemp1)
            daTemp1.Fill(dtTemp1)
            Dim drCopy As DataRow = dtTemp1.NewRow
            ' If the source ID no longer exists, Rows.Item(0) throws IndexOutOfRangeException,
            ' handled in the Catch block.
            drCopy.ItemArray = dtTemp1.Rows.Item(0).ItemArray
            ' The copy keeps every source column except the new key, IsSub forced to -1 and BQUser
            ' cleared.
            drCopy.Item("EmployeeID") = txtCloneID.Text.Trim
            drCopy.Item("IsSub") = -1
            drCopy.Item("BQUser") = False
            dtTemp1.Rows.Add(drCopy)
            ' Only the added row is sent as an insert; the filled source row is unchanged and is
            ' not written.
            daTemp1.Update(dtTemp1)
            daTemp1.Dispose()
            daTemp1 = Nothing
            dtTemp1 = Nothing
            CBLD.Dispose()
            CBLD = Nothing
            drCopy = Nothing

            ' Closes the popup and asks the opener to refresh, ignoring a missing opener function.
            Page.ClientScript.RegisterClientScriptBlock(GetType(VendorClone), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            Session.Item("NewECloneID") = txtCloneID.Text.Trim
        Catch Excep As Exception
            ' A missing source row gets its own message; any other failure gets a generic one.
            If TypeOf Excep Is IndexOutOfRangeException Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(VendorClone), "Alert Message", "<script language=Javascript> alert('Status: Record used for Cloning is not available in the VelroVio Database. It may be deleted by another user.') </script>")
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(VendorClone), "Alert Message", "<script language=Javascript> alert('Status: The record could not be saved.') </script>")
            End If
        Finally
            ' Runs on every exit, including the validation exits, so the ID box is always emptied.
            txtCloneID.Text = ""
        End Try
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender
        ' Added on every request. Typing a '[' clears the box before the match list is fetched.
        txtEmpClone.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this)")
        txtEmpClone.Attributes.Add("autocomplete", "off")
        ' The "||" separator passed here matches the one used to build the cached labels.
        txtEmpClone.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'" & "VendorClone.aspx" & "','" & "||" & "')")
    End Sub


    ''' <summary>
    ''' The link button takes the same save path as the image button.
    ''' </summary>
    Protected Sub lnkSave_Click1(sender As Object, e As EventArgs) Handles lnkSave.Click
        fp_CreateClone()
    End Sub
End Class
