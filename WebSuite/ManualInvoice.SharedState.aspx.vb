Imports System.Resources

Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class ManualInvoice
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' CType throws InvalidCastException if the configured profile is not a DefaultProfile.
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ' The cast needs the application's global.asax type. CType throws if
            ' Context.ApplicationInstance is some other HttpApplication.
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' These lists are Shared, so one copy lives for the whole application domain and is seen by
    ''' every request and every session. They are not cleared when the page loads.
    ''' </summary>
    Shared fs_MIDescription As New ArrayList
    Shared fs_MIAmt As New ArrayList
    Shared fs_MITotalAmt As New ArrayList
    Shared fd_MITax As New ArrayList
    Shared fs_PercentComplete As New ArrayList
    Shared fd_MITaxAmt As New ArrayList
    Shared fd_MITot As New ArrayList
    Shared fd_MIPercentCompleteToTal As New ArrayList
    Shared fs_ItemID As New ArrayList
    Shared fs_ItemType As New ArrayList
    Shared fb_ExpFlag As New ArrayList
    Shared fb_Memo As New ArrayList
    ''' <summary>
    ''' Shared like the lists above. A value set by one request stays for all later requests until
    ''' code assigns it again.
    ''' </summary>
    Shared fi_CurrentPRA As Double = 0
    Shared fi_CurrentCRA As Double = 0
    ''' <summary>
    ''' Starts False only once, when the application domain loads. After code sets it, it stays set
    ''' for everyone and is not reset per page.
    ''' </summary>
    Shared fb_IsTEELEdited As Boolean = False


End Class
