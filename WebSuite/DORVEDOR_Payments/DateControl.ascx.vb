' Date entry user control that Payments/Payment.aspx registers as Payment_DateControl.
Namespace Global
    Public Class DateControl
        Inherits System.Web.UI.UserControl
        Protected WithEvents txtDate As Global.System.Web.UI.WebControls.TextBox

        ' A new form starts at today's date.
        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            If Not IsPostBack AndAlso txtDate.Text = "" Then txtDate.Text = Today.ToShortDateString
        End Sub

        Public Property PDate() As Date
            Get
                Return CDate(txtDate.Text)
            End Get
            Set(ByVal value As Date)
                txtDate.Text = value.ToShortDateString
            End Set
        End Property
    End Class
End Namespace
