' A test page that writes fixed strings into the session key Test, shows that value in a label,
' and redirects to mTE2.aspx. Each button stores a different string before redirecting.
Imports System.Web.UI

Public Class mTimeEntry
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Runs on every request, postbacks included, so the label always shows the value just written
    ''' here, not one a button set earlier.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Session("Test") = "Jordan"
        Me.Label1.Text = Session("Test")

    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Session("Test") = "Jordan"
        ' Passing True ends the current response right after the redirect.
        Response.Redirect("mTE2.aspx", True)

    End Sub

    ''' <summary>
    ''' Matches Button1 except for the string stored, so the page at mTE2.aspx can tell which button
    ''' was pressed.
    ''' </summary>
    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Session("Test") = "Morgan"
        Response.Redirect("mTE2.aspx", True)
    End Sub
End Class
