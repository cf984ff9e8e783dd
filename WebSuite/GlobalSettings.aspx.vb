' Declares the server controls of a settings page as Protected WithEvents fields and holds no
' logic of its own. Besides two panels, pnlTemplate and pnlMail, it holds a txtDSRetainer box with
' a cmdBrowseRetainer image, plus inputs for an outgoing mail server, logins, sender address,
' port, directory, authentication, delivery method and SSL. ASP.NET assigns each field from the
' page control whose ID matches its name when the control tree is built, so until then every field
' is Nothing.
Partial Public Class GlobalSettings : Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field's name must stay equal to its control's ID; a renamed field is not assigned and
    ''' stays Nothing.
    ''' </summary>
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDSRetainer As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBrowseRetainer As Global.System.Web.UI.WebControls.Image
    Protected WithEvents pnlTemplate As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblOutgoingserver As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtOutGoingMailServer As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoginID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOutGoingEmailAdd As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' WithEvents lets a method in this class attach to this checkbox's events through a Handles
    ''' clause.
    ''' </summary>
    Protected WithEvents chkUseSMTPServerAuth As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtUserName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUserPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPortNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDirName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddAuthenticate As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDeliveryMethod As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents chkUseSSL As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlMail As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' The constructor takes no arguments and does nothing, so no control field is set yet when it
    ''' runs.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
