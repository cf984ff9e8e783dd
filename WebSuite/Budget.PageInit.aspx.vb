Imports System.Web.UI
Partial Public Class Budget
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            ' The profile is read from the current request's context on every access rather than
            ' kept in a field, so a page instance never holds one request's profile for another.
            ' CType throws an InvalidCastException if the configured profile is not a
            ' DefaultProfile, and passes Nothing through when the context has no profile.
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            ' The cast requires the running application object to be the class compiled from
            ' Global.asax. CType throws an InvalidCastException if it is any other type, so this
            ' property only works where that file defines the application class. The value is read
            ' from the current request's context on each access and is not stored on the page.
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' The Handles clause, not the method name, ties this handler to the page's Init event.
    ''' Removing that clause stops the call, even if the name stays the same. Init runs on every
    ''' request, including postbacks, before view state and posted form values are restored to the
    ''' controls. Work added here therefore cannot rely on those values yet.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

End Class
