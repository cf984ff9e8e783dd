''' <summary>
''' The column chooser window that gp_OpenColumnChooser opens (../ColumnChooser.aspx from the billing
''' review grids): one box per column of Session("ColumnChooserColumns") ("vis,...,|,header,...,"),
''' those named in Session("DontChangeVisibilityStatus") (headers joined by "|") locked. Save writes the
''' user setting "CC" + Session("gridName") as "vis,...,|,header,...,$gridName", the form that
''' gp_SetColumnChooserSettings reads, then reloads the opener and closes.
''' </summary>
Partial Public Class ColumnChooser
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsPostBack Or Session("ColumnChooserColumns") Is Nothing Then Exit Sub
        Dim ls_Columns As String = Session("ColumnChooserColumns")
        Dim ls_Visible() As String = ls_Columns.Split("|")(0).Split(",")
        Dim ls_Names() As String = ls_Columns.Split("|")(1).Split(",")
        Dim ls_Locked() As String = (Session("DontChangeVisibilityStatus") & "").Split("|")
        For i As Integer = 0 To ls_Visible.Length - 2
            Dim lo_Item As New ListItem(ls_Names(i + 1), i.ToString)
            lo_Item.Selected = CBool(ls_Visible(i))
            lo_Item.Enabled = Array.IndexOf(ls_Locked, ls_Names(i + 1)) < 0
            chkColumns.Items.Add(lo_Item)
        Next
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim ls_Columns As String = Session("ColumnChooserColumns")
        Dim ls_Visible() As String = ls_Columns.Split("|")(0).Split(",")
        Dim ls_Value As New Text.StringBuilder
        For Each lo_Item As ListItem In chkColumns.Items
            'a locked column keeps the state the grid had; the ticks are read from the form (Mono's CheckBoxList keeps none)
            ls_Value.Append(IIf(lo_Item.Enabled, (Request.Form(chkColumns.UniqueID & "$" & lo_Item.Value) <> "").ToString, ls_Visible(CInt(lo_Item.Value)))).Append(",")
        Next
        ls_Value.Append(ls_Columns.Substring(ls_Columns.IndexOf("|"))).Append("$").Append(Session("gridName"))
        gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "CC" & Session("gridName"), ls_Value.ToString, True, UCase(Session("gs_UserID")))
        ClientScript.RegisterStartupScript(Me.GetType(), "close", "if(window.opener)window.opener.location.href=window.opener.location.href;window.close();", True)
    End Sub
End Class
