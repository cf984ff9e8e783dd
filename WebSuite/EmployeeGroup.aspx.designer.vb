Option Strict On
Option Explicit On


Partial Public Class EmployeeGroup

    '''<summary>
    '''gridGroup control.
    '''</summary>
    Protected WithEvents gridGroup As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''HiddenField1 control.
    '''</summary>
    Protected WithEvents HiddenField1 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hiddenTest control.
    '''</summary>
    Protected WithEvents hiddenTest As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lblNoGroup control.
    '''</summary>
    Protected WithEvents lblNoGroup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTitle control.
    '''</summary>
    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Panel1 control.
    '''</summary>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''cmdNewHelp control.
    '''</summary>
    Protected WithEvents cmdNewHelp As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lnkNewHelp control.
    '''</summary>
    Protected WithEvents lnkNewHelp As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkClearAll control.
    '''</summary>
    Protected WithEvents lnkClearAll As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''cmdClearAll control.
    '''</summary>
    Protected WithEvents cmdClearAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''LnkReturn control.
    '''</summary>
    Protected WithEvents LnkReturn As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''cmdReturn control.
    '''</summary>
    Protected WithEvents cmdReturn As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''cmdSave control.
    '''</summary>
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lnkSave control.
    '''</summary>
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkNew control.
    '''</summary>
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''cmdNew control.
    '''</summary>
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Panel3 control.
    '''</summary>
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtEmpManager control.
    '''</summary>
    Protected WithEvents txtEmpManager As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEmpGrp control.
    '''</summary>
    Protected WithEvents txtEmpGrp As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''listlink control.
    '''</summary>
    Protected WithEvents listlink As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtEmpName control.
    '''</summary>
    Protected WithEvents txtEmpName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblEmpId control.
    '''</summary>
    Protected WithEvents lblEmpId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblEmpName control.
    '''</summary>
    Protected WithEvents lblEmpName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNewGroupID control.
    '''</summary>
    Protected WithEvents lblNewGroupID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''imgList control.
    '''</summary>
    Protected WithEvents imgList As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''pnlEmpGroup control.
    '''</summary>
    Protected WithEvents pnlEmpGroup As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Form1 control.
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
