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
    ''' These lists hold the lines of the invoice on this page. They are saved with the page's view
    ''' state (SaveViewState below) and read back on each postback, so each user's page keeps its
    ''' own lines, and a page opened anew starts with empty lists.
    ''' </summary>
    Dim fs_MIDescription As New ArrayList
    Dim fs_MIAmt As New ArrayList
    Dim fs_MITotalAmt As New ArrayList
    Dim fd_MITax As New ArrayList
    Dim fs_PercentComplete As New ArrayList
    Dim fd_MITaxAmt As New ArrayList
    Dim fd_MITot As New ArrayList
    Dim fd_MIPercentCompleteToTal As New ArrayList
    Dim fs_ItemID As New ArrayList
    Dim fs_ItemType As New ArrayList
    Dim fb_ExpFlag As New ArrayList
    Dim fb_Memo As New ArrayList
    ''' <summary>
    ''' Kept in the view state like the lists above. A value set on one postback stays for the
    ''' later postbacks of the same page until code assigns it again.
    ''' </summary>
    Dim fi_CurrentPRA As Double = 0
    Dim fi_CurrentCRA As Double = 0
    ''' <summary>
    ''' Starts False on each page opened anew and is kept in the view state across its postbacks,
    ''' so a value set on one user's page is not seen on any other.
    ''' </summary>
    Dim fb_IsTEELEdited As Boolean = False

    ''' <summary>
    ''' Saves the invoice state of this page (the fields above and the Private fields of
    ''' ManualInvoice.aspx.vb) with the page's own view state; LoadViewState reads it back in the
    ''' same order before Page_Load.
    ''' </summary>
    Protected Overrides Function SaveViewState() As Object
        Return New Object() {MyBase.SaveViewState(), fs_MIDescription, fs_MIAmt, fs_MITotalAmt, fd_MITax, fs_PercentComplete, _
            fd_MITaxAmt, fd_MITot, fd_MIPercentCompleteToTal, fs_ItemID, fs_ItemType, fb_ExpFlag, fb_Memo, fi_CurrentPRA, _
            fi_CurrentCRA, fb_IsTEELEdited, fg_TermID, fg_CurID, fg_CurrTransID, fi_RowNum, fi_LastRowNum, fs_CurrTaxAmt, _
            fs_CurrTotal, fi_CurrTEProcessed, fi_CurrExpProcessed, fs_CurrClientID, fs_CurrCliConID, fb_IsInvByEstimate, _
            fb_IsInvByBudget, fb_TEDetailsClicked, fb_ELDetailsClicked, li_RetAvail, fb_DeleteJournalEntries, fb_WarningDisplayed}
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        Dim lo_State() As Object = savedState
        MyBase.LoadViewState(lo_State(0))
        fs_MIDescription = lo_State(1)
        fs_MIAmt = lo_State(2)
        fs_MITotalAmt = lo_State(3)
        fd_MITax = lo_State(4)
        fs_PercentComplete = lo_State(5)
        fd_MITaxAmt = lo_State(6)
        fd_MITot = lo_State(7)
        fd_MIPercentCompleteToTal = lo_State(8)
        fs_ItemID = lo_State(9)
        fs_ItemType = lo_State(10)
        fb_ExpFlag = lo_State(11)
        fb_Memo = lo_State(12)
        fi_CurrentPRA = lo_State(13)
        fi_CurrentCRA = lo_State(14)
        fb_IsTEELEdited = lo_State(15)
        fg_TermID = lo_State(16)
        fg_CurID = lo_State(17)
        fg_CurrTransID = lo_State(18)
        fi_RowNum = lo_State(19)
        fi_LastRowNum = lo_State(20)
        fs_CurrTaxAmt = lo_State(21)
        fs_CurrTotal = lo_State(22)
        fi_CurrTEProcessed = lo_State(23)
        fi_CurrExpProcessed = lo_State(24)
        fs_CurrClientID = lo_State(25)
        fs_CurrCliConID = lo_State(26)
        fb_IsInvByEstimate = lo_State(27)
        fb_IsInvByBudget = lo_State(28)
        fb_TEDetailsClicked = lo_State(29)
        fb_ELDetailsClicked = lo_State(30)
        li_RetAvail = lo_State(31)
        fb_DeleteJournalEntries = lo_State(32)
        fb_WarningDisplayed = lo_State(33)
    End Sub

End Class
