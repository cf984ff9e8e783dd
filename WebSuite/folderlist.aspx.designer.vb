Partial Public Class folderlist

    '''<summary>
    '''lblPath control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPath As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''phList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents phList As Global.System.Web.UI.WebControls.PlaceHolder
End Class
