Imports System.Data.OleDb

' The list picker the site's list buttons open (TimeExpense/frmList.aspx). txtBx and ReqObj say what
' to list, as the callers use them: txtBx=3 activities, 4 expenses, 5 clients, 12 client contacts,
' 17 projects (txtProjPhase); txtBx=1 with ReqObj 0 employees, 1 projects, 2 vendors; txtBx=2 with
' ReqObj 1 employees and vendors, else projects (the timecards' second box). Choosing a row fills the
' opener's reqtextbxName box. Of the extra filters only SkipEmployeeControl (the engine's own property)
' and ShowActiveClientsOnly are honoured; flts, CRul, EmpMNGR, TERUDNUrTEs, cEID, cPID, PC, status and
' frm are ignored: the callers do not make their meaning certain.
Partial Public Class frmList
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsPostBack Then Exit Sub
        Dim cn As OleDbConnection = Session("cnGlobal")
        Dim engine As New AJAXEngine.GetDataTables(cn, IIf(Session("gs_DataProvider").ToString.ToUpper = "JET", BQENUMS.DORVEDOR_DataBaseType.MSAccess, BQENUMS.DORVEDOR_DataBaseType.SQL))
        Dim skip As Boolean
        If Boolean.TryParse(Request.QueryString("SkipEmployeeControl"), skip) Then engine.SkipEmployeeControl = skip
        engine.CurrentUserLoggedIn = Session("gs_UserID")
        engine.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
        Dim txtBx As String = Request.QueryString("txtBx"), reqObj As String = Request.QueryString("ReqObj")
        Dim dt As DataTable, sql As String = ""
        Select Case txtBx
            Case "3" : dt = engine.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, BQENUMS.DORVEDOR_Status.Active)
            Case "4" : dt = engine.GetDataTable(BQENUMS.DORVEDOR_TableName.Expenses, BQENUMS.DORVEDOR_Status.Active)
            Case "5" : sql = "SELECT ClientID, ClientCompany FROM Client" & IIf(Request.QueryString("ShowActiveClientsOnly") = "yes", " WHERE Status = 'Active'", "") & " ORDER BY ClientID"
            Case "12" : sql = "SELECT CliConID, CliConCompany FROM ClientContact ORDER BY CliConID"
            Case Else
                If txtBx = "1" And reqObj = "0" Then
                    sql = "SELECT EmployeeID, EmpFName & ' ' & EmpLName FROM Employee WHERE Status = 'Active' AND IsSub <> -1 ORDER BY EmployeeID"
                ElseIf txtBx = "1" And reqObj = "2" Then
                    dt = engine.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active)
                ElseIf txtBx = "2" And reqObj = "1" Then
                    dt = engine.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active)
                Else
                    dt = engine.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active)
                End If
        End Select
        Dim list As New DataTable
        list.Columns.Add("ID") : list.Columns.Add("Description")
        If sql <> "" Then
            dt = New DataTable
            Dim da As New OleDbDataAdapter(sql, cn)
            da.Fill(dt)
            For Each r As DataRow In dt.Rows
                list.Rows.Add(r(0).ToString, r(1).ToString)
            Next
        ElseIf dt IsNot Nothing Then
            ' The engine gives one column ID: "ID;. description;. ..."
            For Each r As DataRow In dt.Rows
                Dim parts() As String = Split(r("ID").ToString, ";.")
                list.Rows.Add(parts(0).Trim, IIf(parts.Length > 1, parts(1).Trim, ""))
            Next
        End If
        gridList.DataSource = list
        gridList.DataBind()
    End Sub
End Class
