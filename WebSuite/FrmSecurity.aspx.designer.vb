Option Strict On
Option Explicit On

Partial Public Class FrmSecurity

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents ddlEmployee As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents rptModules As Global.System.Web.UI.WebControls.Repeater

    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.Button
End Class
