Imports System.Data.OleDb

Partial Class Wbfrm_result
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shows the results of a search whose SQL text and criteria were left in session state by
    ''' another page. On first load it joins them, runs the query over the session's OleDb
    ''' connection, binds the rows to the grid and keeps the view in session. Later page changes
    ''' rebind from that stored view without querying again. Both search buttons send the user back
    ''' to the find page.
    ''' </summary>
    Dim dv As DataView


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'get the search criteria from the session
        'append to the sSql and run it
        If Page.IsPostBack = False Then
            btnPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesbutton2007/printglow.gif')")
            btnPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesbutton2007/print.gif')")
            btnFind.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesbutton2007/findglow.gif')")
            btnFind.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesbutton2007/Find.gif')")
            cmdPrint.Attributes.Add("onclick", "javascript:PrintMe()")
            Dim dt_Find As New DataTable
            Dim sSQL As String = String.Empty

            sSQL = Session("sSQl")
            Dim ls_criteria As String = CStr(Session("ls_criteria"))
            ' The criteria are added after one space and a semicolon ends the statement, so the
            ' session SQL must be written to take the criteria directly after it.
            sSQL = sSQL & " " & ls_criteria & ";"

            dt_Find = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), sSQL, 0, 20, 300, True)


            If Not dt_Find Is Nothing Then
                ' Fewer than 20 rows shrink the page size to the row count, e.g. 7 rows gives one
                ' page of 7; 20 or more rows keep the grid's own page size.
                If dt_Find.Rows.Count > 0 AndAlso dt_Find.Rows.Count < 20 Then
                    gridResults.PageSize = dt_Find.Rows.Count
                End If
                dv = New DataView(dt_Find)
                gridResults.DataSource = dv
                gridResults.DataBind()
                ' Stored so gridResults_PageIndexChanged can rebind without rerunning the query.
                Session("dv_Find") = dv

                lblMessage.Text = ""
            Else
                gridResults.DataSource = Nothing
                gridResults.DataBind()
                Session("dv_Find") = Nothing
                lblMessage.Text = "No matching records were found."
            End If

        End If
    End Sub

    Private Sub cmdNewSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewSearch.Click
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("Wbfrm_Find.aspx")

    End Sub

    Private Sub gridResults_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridResults.PageIndexChanged

        gridResults.CurrentPageIndex = e.NewPageIndex

        ' The grid's data is not reloaded on postback, so it must be rebound from the view stored
        ' on first load.
        gridResults.DataSource = CType(Session("dv_Find"), DataView)
        gridResults.DataBind()
    End Sub


    Protected Sub btnFind_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnFind.Click
        MaintainScrollPositionOnPostBack = False
        Response.Redirect("Wbfrm_Find.aspx")

    End Sub
End Class
