Partial Public Class frmList

    '''<summary>
    '''gridList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridList As Global.System.Web.UI.WebControls.DataGrid
End Class
