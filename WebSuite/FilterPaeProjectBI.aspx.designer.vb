Partial Public Class FilterPaeProjectBI
    
    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Panel4 control.
    '''</summary>
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''LinkReturn control.
    '''</summary>
    Protected WithEvents LinkReturn As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''cmdReturn control.
    '''</summary>
    Protected WithEvents cmdReturn As Global.System.Web.UI.WebControls.ImageButton
    
    '''<summary>
    '''lnkSaveProjFilters control.
    '''</summary>
    Protected WithEvents lnkSaveProjFilters As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''cmdSaveProjFilters control.
    '''</summary>
    Protected WithEvents cmdSaveProjFilters As Global.System.Web.UI.WebControls.ImageButton
    
    '''<summary>
    '''Panel1 control.
    '''</summary>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''gridProject control.
    '''</summary>
    Protected WithEvents gridProject As Global.System.Web.UI.WebControls.DataGrid
    
    '''<summary>
    '''Form1 control.
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
