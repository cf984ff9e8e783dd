Imports System.Data.OleDb

''' <summary>
''' Serves a page that copies one employee's security settings to another. The settings go into the
''' second employee's SecurityTable rows, and the EmpNSS value is copied too.
''' </summary>
Public Class CopyTo
    Inherits System.Web.UI.Page

    Dim dr As OleDb.OleDbDataReader
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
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
        ' The page is also blocked when the session's security permission flag is False.
        If Session("MainSecurity_SECURITY") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have Websuite permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        ' Runs on every load, postbacks included, so Session("EmpCloneData") is rebuilt each time.
        ' The onkeyup handlers below read their lookup data from that session key.
        fp_PopulateCopyTo()
        txtEmpClone.Style.Add("width", "266")
        txtCloneID.Style.Add("width", "266")
        ' Both cancel controls only close the browser window on the client side.
        cmbCancel.Attributes.Add("onclick", "javascript:window.close()")
        lnkCancel.Attributes.Add("onclick", "javascript:window.close()")
        'Modified 20070807
        imgList1.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList1.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        ' Opens the employee list form in a popup, passing txtEmpClone in the query string as the
        ' box to fill. imgLst2 does the same for txtCloneID.
        imgList1.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtEmpClone&EmpMNGR=True&status=1&CRul=False&flts=True','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        imgLst2.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtCloneID&EmpMNGR=True&status=1&CRul=False&flts=True','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        txtEmpClone.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'EmpCloneData',true)")
        txtEmpClone.Attributes.Add("autocomplete", "off")
        txtEmpClone.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpClone')")
        txtCloneID.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'EmpCloneData',true)")
        txtCloneID.Attributes.Add("autocomplete", "off")
        txtCloneID.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtCloneID')")
    End Sub

    ''' <summary>
    ''' The image button and the link both lead to the same copy routine.
    ''' </summary>
    Private Sub cmbSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmbSave.Click
        fp_CreateClone()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_CreateClone()
    End Sub
    ''' <summary>
    ''' Source employee is txtEmpClone and target is txtCloneID. Source rows are read from
    ''' SecurityTable and merged into an in-memory copy of the whole table, then written back
    ''' through a command builder. The EmpNSS value is copied afterwards.
    ''' </summary>
    Private Sub fp_CreateClone()
        Dim lsSettingStr As String = String.Empty
        Dim t As String = String.Empty
        Dim cmdSelect As New OleDbCommand
        Dim str As String = String.Empty
        Dim lsNSS As String = String.Empty
        Dim drCopyToEmpID As OleDb.OleDbDataReader = Nothing
        ' Copying an employee onto itself is refused, and the target box is cleared.
        If txtEmpClone.Text.Trim = txtCloneID.Text.Trim Then
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.CopyTo), "Alert Message", "<script language=Javascript> alert('Status: Please enter valid EmployeeID.') </script>")
            txtCloneID.Text = ""
            Exit Sub
        End If
        Try
            ' Apostrophes are rejected because the target ID is placed inside a quoted literal in
            ' the DataTable filter below.
            If InStr(txtCloneID.Text, "'") > 0 Or InStr(txtCloneID.Text, ".") > 0 Or txtCloneID.Text.Trim = "" Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.CopyTo), "Alert Message", "<script language=Javascript> alert('Status: Please enter valid EmployeeID.') </script>")
                Exit Sub
            End If
            Dim cn As New OleDbConnection
            ' The shared session connection must already be open, because ExecuteReader is called
            ' on it without opening it here.
            cmdSelect.Connection = Session("cnGlobal")
            Dim ls_EmpID As String = txtEmpClone.Text
            Dim ls_sql As String = "SELECT SecurityTable.* FROM SecurityTable WHERE EmployeeID=?;"
            Dim lb_FoundRow As Boolean
            cmdSelect.CommandText = ls_sql
            cmdSelect.Parameters.AddWithValue("@EmployeeID", ls_EmpID)
            ls_sql = String.Empty

            drCopyToEmpID = cmdSelect.ExecuteReader

            ls_sql = "SELECT SecurityTable.* FROM SecurityTable"
            ' The adapter loads all of SecurityTable. The command builder gives it the insert and
            ' update commands that Update uses later.
            Dim da As New OleDbDataAdapter(ls_sql, CType(Session("CnGlobal"), OleDbConnection))
            Dim dt As New DataTable
            Dim StuCB As New OleDbCommandBuilder(da)
            da.Fill(dt)

            While drCopyToEmpID.Read
                ' Looks for the target employee's row with the same module as the current source
                ' row. ModuleId is left unquoted, so it is compared as a number.
                Dim row() As DataRow = (dt.Select("ModuleID=" & drCopyToEmpID.Item("ModuleId") & " and EmployeeID='" & txtCloneID.Text.Trim & "'"))

                If row.Length > 0 Then
                    ' Module 0 mixes both users' settings. The target keeps its text before the
                    ' first "|", and the source supplies the rest starting at that "|". For
                    ' example, target "A|x" and source "B|y" give "A|y".
                    If row(0)("ModuleID") = 0 Then
                        If row(0)("Settings") <> "" Then
                            lsSettingStr = row(0)("Settings").Substring(0, row(0)("Settings").IndexOf("|"))
                        End If
                        If drCopyToEmpID.Item("Settings") <> "" Then
                            t = drCopyToEmpID.Item("Settings")
                            t = t.Remove(0, t.IndexOf("|"))
                        End If
                        row(0)("Settings") = lsSettingStr & t
                    Else
                        ' For every other module, the target's Settings are replaced whole by the
                        ' source's.
                        row(0)("Settings") = drCopyToEmpID.Item("Settings")
                    End If
                Else
                    ' When the target has no row for this module, a new one is added. It relies on
                    ' the table's first three columns being ModuleID, EmployeeID and Settings, in
                    ' that order.
                    Dim tRow As DataRow = dt.NewRow
                    tRow(0) = drCopyToEmpID.Item("ModuleID")
                    tRow(1) = txtCloneID.Text.Trim
                    tRow(2) = drCopyToEmpID.Item("Settings")
                    dt.Rows.Add(tRow)
                End If
            End While
            ' The reader is closed before Update, so the connection is no longer busy with an open
            ' reader.
            drCopyToEmpID.Close()
            ' Pushes the new rows as inserts and the changed rows as updates.
            da.Update(dt)

            ' Reads the source employee's EmpNSS. Any failure here is swallowed, and lsNSS then
            ' stays empty.
            Dim query As String = "select  EmpNSS from Employee where EmployeeID=?;"
            Try
                If query <> "" Then
                    Dim empnsscmd As New OleDbCommand(query, CType(Session("cnGlobal"), OleDbConnection))
                    empnsscmd.Parameters.AddWithValue("@EmployeeID", txtEmpClone.Text.ToUpper())
                    lsNSS = empnsscmd.ExecuteScalar()
                End If
            Catch ex As Exception
            End Try
            query = "UPDATE Employee SET EmpNSS= ? where EmployeeID=?;"
            Try
                If query <> "" Then
                    Dim creatingcmd As New OleDbCommand(query, CType(Session("cnGlobal"), OleDbConnection))
                    ' A Nothing result from the lookup is written as an empty string.
                    creatingcmd.Parameters.AddWithValue("@EmpNSS", If(lsNSS, String.Empty))
                    creatingcmd.Parameters.AddWithValue("@EmployeeID", txtCloneID.Text.ToUpper())
                    ' Errors in this update are also swallowed, so the settings-copy alert below
                    ' does not report them.
                    creatingcmd.ExecuteNonQuery()
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any failure in the main copy shows a client alert instead of an error page.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.CopyTo), "Alert Message", "<script language=Javascript> alert('Status: Security settings could not be copied.') </script>")
        Finally
            ' Closes the reader when an exception came before the close inside the Try block.
            If drCopyToEmpID IsNot Nothing Then drCopyToEmpID.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Sets the list image and source-box client handlers again just before rendering.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        'Modified 20070807
        imgList1.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/ListGlow.gif')")
        imgList1.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/List.gif')")
        txtEmpClone.Attributes.Add("onkeyup", "javascript:GetItems(this,event,'EmpCloneData',true)")
        txtEmpClone.Attributes.Add("autocomplete", "off")
        txtEmpClone.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpClone')")
    End Sub

    Protected Sub lnkSave_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_CreateClone()
    End Sub
    Private Sub fp_PopulateCopyTo()
        Dim str As String
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            ' The SQL provider uses + with coalesce so a missing name does not empty the whole
            ' label. A row then reads like "E01 || Smith || Ann".
            str = "SELECT EmployeeID, EmployeeID + ' || ' + coalesce(EmpLName,'')  + ' || ' + coalesce(EmpFName,'') as ID "
        Else
            str = "SELECT EmployeeID, EmployeeID & ' || ' & EmpLName  & ' || ' & EmpFName as ID "
        End If
        ' Employees whose IsSub equals -1 are left out of the lookup list.
        str = str & " FROM Employee WHERE IsSub <>-1  "
        Session("EmpCloneData") = mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), str, 0, 10, 1000, True)
    End Sub
End Class
