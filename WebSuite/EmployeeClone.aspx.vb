Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class EmployeeClone
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    
    Dim dr As OleDbDataReader

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        '11/1/2004. If Session["Id"] is not equal to session.sessionid page will be expired.
        '11/1/2004. If not equal to sessionid then page is expired. Once the page is expired it will set this to false. So that user can press search button
        '11/16/2004. Fixed the bug. SInce after the page is expired due to inactivity we don't have his details in global.asax he will get an error. So we are telling him to log in again
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        If Not Page.IsPostBack Then
            txtEmpClone.Style.Add("width", "266")
            txtCloneID.Style.Add("width", "266")
            fp_PopulateCloneCombo()
            If Session("txtEmpID") <> "" Then
                Dim cmChkForID As New OleDbCommand("SELECT Count(*) FROM Employee WHERE EmployeeID=?", Session("cnGlobal"))
                Try
                    cmChkForID.Parameters.AddWithValue("EmployeeID", Trim(Session("txtEmpID")))
                    If cmChkForID.ExecuteScalar > 0 Then
                        txtEmpClone.Text = Session("txtEmpID")
                    Else
                        txtEmpClone.Text = ""
                    End If
                Catch ex As Exception

                Finally
                    cmChkForID.Dispose()
                    cmChkForID = Nothing
                End Try
            End If
        End If
        txtCloneID.Focus()
        If Session("AllowReadUpdateDeleteAll_Emp") = False Then
            txtEmpClone.Text = Session("gs_UserID")
            txtEmpClone.Enabled = False
            listlink.Enabled = False
            imgList.Enabled = False
        End If
        '---- Attributes must be set for every post back --------
        control_Attributes()
    End Sub

    Private Sub fp_PopulateCloneCombo()

        Dim strSQL As String
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            strSQL = "SELECT EmployeeID, EmployeeID + ' || ' + coalesce(EmpLName,'') " & _
                            " + ' || ' + coalesce(EmpFName,'') as ID "
        Else
            strSQL = "SELECT EmployeeID, EmployeeID & ' || ' & EmpLName  & ' || ' & EmpFName as ID "
        End If
        strSQL = strSQL & " FROM Employee WHERE IsSub <>-1  "
        Session("EmpCloneData") = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 0, 10, 1000, True)
    End Sub

    Private Sub cmbSave_Click(ByVal sender As System.Object, _
      ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbSave.Click
        fp_CreateClone()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fp_CreateClone()

    End Sub

    Private Function ff_IsDuplicateEmpID(ByVal NewEmpID As String) As Boolean
        Dim cmChkForID As New OleDbCommand("SELECT Count(*) FROM Employee WHERE EmployeeID=?", Session("cnGlobal"))
        Try
            cmChkForID.Parameters.AddWithValue("EmployeeID", Trim(NewEmpID))
            If cmChkForID.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(EmployeeClone), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate Employee ID. Employee ID must be a unique value.'); </script>")
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        Finally
            cmChkForID.Dispose()
            cmChkForID = Nothing
            NewEmpID = Nothing
        End Try

    End Function

    Private Sub fp_CreateClone()
        Dim cstrVendIDClone As String
        Dim cstrSql As String
        Try
            If InStr(txtCloneID.Text, "'") > 0 Or InStr(txtCloneID.Text, ".") > 0 Or txtCloneID.Text.Trim = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(EmployeeClone), "Alert Message", "<script language=Javascript> alert('Status: Please enter valid EmployeeID.') </script>")
                Exit Sub
            End If

            If ff_IsDuplicateEmpID(txtCloneID.Text.Trim) Then
                Exit Sub
            End If

            cstrVendIDClone = txtEmpClone.Text
            cstrSql = "SELECT Employee.* FROM Employee WHERE EmployeeID=?;"

            Dim ocmdVendUpdate As New OleDbDataAdapter(cstrSql, CType(Session("cnGlobal"), OleDbConnection))
            ocmdVendUpdate.SelectCommand.Parameters.AddWithValue("EmployeeID", cstrVendIDClone)
            Dim dstVend As New DataTable
            Dim ocmdVendBuilder As New OleDbCommandBuilder(ocmdVendUpdate)

            ocmdVendUpdate.Fill(dstVend)
            Dim drVendor As DataRow = dstVend.NewRow
            'now assign all the column values to the data row
            drVendor.ItemArray = dstVend.Rows(0).ItemArray
            drVendor("EmployeeID") = txtCloneID.Text.Trim
            drVendor("BQUser") = False
            dstVend.Rows.Add(drVendor)
            'now update the database with the changes.
            ocmdVendUpdate.Update(dstVend)
            ocmdVendUpdate.Dispose()
            ocmdVendUpdate = Nothing
            dstVend = Nothing
            ocmdVendBuilder.Dispose()

            ocmdVendBuilder = Nothing
            drVendor = Nothing


            gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDbConnection), txtCloneID.Text.Trim, "Employee", Session("gs_DataProvider"), "")
            Page.ClientScript.RegisterClientScriptBlock(GetType(EmployeeClone), "MyWin", "<script language=Javascript>window.close(); try{window.opener.RefreshOpener()}catch(e){window.close();};</script>")
            Session("NewECloneID") = txtCloneID.Text.Trim
        Catch ex As Exception
            If TypeOf ex Is IndexOutOfRangeException Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(EmployeeClone), "Alert Message", "<script language=Javascript> alert('Status: Record used for Cloning is not available in the  Database. It may be deleted by another user.') </script>")
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(EmployeeClone), "Alert Message", "<script language=Javascript> alert('Status: Unable to create the clone. " & ex.Message.Replace("\", "\\").Replace("'", "\'").Replace("<", " ").Replace(vbCr, " ").Replace(vbLf, " ") & "') </script>")
            End If
           
        Finally
            txtCloneID.Text = ""

            cstrSql = Nothing
            cstrVendIDClone = Nothing
        End Try
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        '----On blur of ProjID textbox set the description of the ProjID-----
        txtEmpClone.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")
        txtEmpClone.Attributes.Add("autocomplete", "off")
        txtEmpClone.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'EmployeeClone.aspx','||')")
    End Sub
    
    
    Protected Sub lnkSave_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_CreateClone()
        
    End Sub
    
    Sub control_Attributes()
        '-------------------------------------------------------
        '----- Attributes which are set for controls ----------
        '-- This is done here because of controls lose attributes that are set after post back
        '-- So this method will be called in on page load so that whenever the page is posted these attributes will be set again.
        '----------------------------------------------------------------------------------------
        
        listlink.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&CRul=True&reqtextbxName=txtEmpClone&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        imgList.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&CRul=True&reqtextbxName=txtEmpClone&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        txtCloneID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCloneID.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")
        txtCloneID.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this);gf_HideListBox('lstMatch',this,'EmployeeClone.aspx','||')")
        cmbCancel.Attributes.Add("onclick", "javascript:window.close()")

        lnkCancel.Attributes.Add("onclick", "javascript:window.close()")
        imgList.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        '-------------------------------------------------------
    End Sub
End Class
