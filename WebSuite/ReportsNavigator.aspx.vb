' Serves the reports menu page: it checks that the session matches the login, labels the report
' links from session values, and enables or disables them from session security flags. On the
' first request only, Page_Load sets the link captions and calls fp_MoreReportSecurity, which
' stores four "MoreReport" rights in session. After that, fp_ImplementMainSecurity runs on every
' request and reads one of those rights, so on first load it must follow that call. Group links
' register a script that opens or refocuses a shared window named RptsWindow. Single-report links
' go through fp_OpenReport, which either shows an error alert or opens the viewer page in a window
' named after the report file.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Web.Security
Imports Microsoft.VisualBasic
Imports System.Web.UI.HtmlControls
Imports WebSuite.mdlGProc
Imports WebSuite.mdlReports

Public Class ReportsNavigator
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A new or foreign session fails this test because the stored ID will not equal the
        ' current SessionID; a key that was never set counts as an empty string here. The page
        ' then writes the expiry notice and Response.End stops all further processing.
        If Session("ID") <> Session.SessionID Then
            'Check whether is already assign?
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        ' Captions and the MoreReport rights are computed once per page visit; on postbacks the
        ' link texts come back from view state and the rights from session.
        If Page.IsPostBack = False Then
            LinkCompany.Text = Session("CompanyCustomLabel").ToString & " Reports"

            LinkPMBilling.Text = Session("gs_Project_CusLabels_0") & " Manager Billing Analysis"
            LinkWUD.Text = "Write-Up,Write-Down Report by " & Session("gs_Project_CusLabels_0") & "(Summary)"
            LinkProject.Text = Session("gs_Project_CusLabels_0") & " Reports"
            LinkPMFull.Text = Session("gs_Project_CusLabels_0") & " Management Report"
            LinkWIP.Text = Session("gs_Project_CusLabels_0") & " Summary by Activity"

            ' This must run before fp_ImplementMainSecurity on the first load, because that method
            ' reads AllowToUse_MoreReport from session.
            fp_MoreReportSecurity(Session("gs_UserID"))
        End If
        ' Runs on postbacks too, so every request reapplies the disabled states from the current
        ' session flags.
        fp_ImplementMainSecurity()
    End Sub

    Private Sub LinkCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkCompany.Click
        ' The script uses window.opener set to the string 'Opener' as a marker that RptsWindow was
        ' already opened from this page. If the marker is set, it reopens the named window without
        ' a size and refreshes it through history.go. Otherwise it opens the window at 925x600 and
        ' sets the marker. Every group handler registers under the key "MyWebIRpts", so one
        ' postback emits only one such block. Unlike the other group handlers, this variant does
        ' not call location.reload on first open.
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.mdlGProc), "MyWebIRpts", "<script language=Javascript>if( window.opener=='Opener'){ var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1');NWnd.history.go();NWnd.focus();} else { var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1,width=925px,height=600px');window.opener='Opener';NWnd.focus()}</script>")

    End Sub
    ''' <summary>
    ''' Grants all four MoreReport rights, then narrows them from a pipe-delimited code string when
    ''' security is on and the user is not SUPERVISOR. Only codes 0 to 3 are read, in the order use,
    ''' update, delete, add new. If anything throws while security is on, the catch revokes all four
    ''' rights.
    ''' </summary>
    Private Sub fp_MoreReportSecurity(ByVal UID As String)
        ' Sixteen slots (0 to 15). Each starts as 1, and only the first four are checked
        ' afterwards.
        Dim byCode(15) As Byte 'security string
        Dim i As Short 'loop variable
        Dim sSecurity As String 'report's security string
        Dim bCode1 As Short
        Try
            'set all access to the user 

            System.Web.HttpContext.Current.Session("AllowToUse_MoreReport") = True
            System.Web.HttpContext.Current.Session("AllowUpdate_MoreReport") = True
            System.Web.HttpContext.Current.Session("AllowDelete_MoreReport") = True
            System.Web.HttpContext.Current.Session("AllowAddNew_MoreReport") = True
            For i = 0 To byCode.Length - 1
                byCode(i) = "1"
            Next
            If System.Web.HttpContext.Current.Session("gb_SecurityOn") = True And System.Web.HttpContext.Current.Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
                'get String of security codes
                sSecurity = gf_GetSecuritySettings(19, UID, CType(System.Web.HttpContext.Current.Session("cnGlobal"), System.Data.OleDb.OleDbConnection), True)
                ' Empty fields default to 1. Replace matches without overlap, so one pass turns
                ' "|||0|" into "|1||0|" and a second pass turns it into "|1|1|0|". Repeating the
                ' pass fills runs of up to four adjacent empty fields.
                sSecurity = sSecurity.Replace("||", "|1|")
                sSecurity = sSecurity.Replace("||", "|1|")
                sSecurity = sSecurity.Replace("||", "|1|")
                If Left(sSecurity, 1) = "|" Then
                    ' Drops the first and the last character, on the assumption that a leading
                    ' pipe comes with a trailing one. For example, "|1|1|0|" (length 7) becomes
                    ' Mid(s, 2, 5), which is "1|1|0".
                    sSecurity = Mid(sSecurity, 2, sSecurity.Length - 2)
                End If
                'extract necessary codes
                For i = 0 To Len(Trim(sSecurity)) - 1 Step 2
                    'if one of 1 or -1 -> select defualt value to give 1
                    Try
                        ' Resets the slot to 1 first. If the next conversion fails, for example on
                        ' a non-digit character, the slot keeps 1. If bCode1 passes 15, both Try
                        ' blocks swallow the index error and the extra codes are ignored.
                        byCode(bCode1) = "1"
                    Catch
                    End Try
                    'get the codes
                    Try
                        ' The one-character string is converted implicitly to a Byte, so "0"
                        ' becomes 0 and "1" becomes 1.
                        byCode(bCode1) = sSecurity.Substring(i, 1)
                    Catch
                    End Try
                    bCode1 = bCode1 + 1
                Next
                'set access rights according to our codes
                If byCode(0) = 0 Then
                    System.Web.HttpContext.Current.Session("AllowToUse_MoreReport") = False
                End If
                If byCode(1) = 0 Then
                    System.Web.HttpContext.Current.Session("AllowUpdate_MoreReport") = False
                End If
                If byCode(2) = 0 Then
                    System.Web.HttpContext.Current.Session("AllowDelete_MoreReport") = False
                End If
                If byCode(3) = 0 Then
                    System.Web.HttpContext.Current.Session("AllowAddNew_MoreReport") = False
                End If
            End If
        Catch ex As Exception
            'security settings could not be read -> no access
            If System.Web.HttpContext.Current.Session("gb_SecurityOn") = True Then
                System.Web.HttpContext.Current.Session("AllowToUse_MoreReport") = False
                System.Web.HttpContext.Current.Session("AllowUpdate_MoreReport") = False
                System.Web.HttpContext.Current.Session("AllowDelete_MoreReport") = False
                System.Web.HttpContext.Current.Session("AllowAddNew_MoreReport") = False
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing when security is off. Otherwise, each report group is disabled if its group
    ''' flag, MainSecurity_REPORTS or giAllowRead is False. A session key that was never set also
    ''' compares equal to False here and disables the group. Apart from LinkAllReports, this method
    ''' only disables links and never re-enables them.
    ''' </summary>
    Private Sub fp_ImplementMainSecurity()
        If Session("gb_SecurityOn") = False Then Exit Sub

        If Session("giCompanyReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkCompany.Enabled = False
            LinkStaffPerf.Enabled = False
            LinkWorkInHand.Enabled = False
        End If
        If Session("giAgingReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkAging.Enabled = False
            LinkAgingSummary.Enabled = False
            LinkAgingNormal.Enabled = False
        End If
        If Session("giBillingReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkBilling.Enabled = False
            LinkPMBilling.Enabled = False
            LinkWUD.Enabled = False
            LinkAgingCredits.Enabled = False
        End If
        If Session("giProjectReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkProject.Enabled = False
            LinkPMFull.Enabled = False
            LinkWIP.Enabled = False
        End If
        If Session("giPaymentReports") = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
            LinkPayment.Enabled = False
            LinkCashReceipt.Enabled = False
            LinkCashReceiptMonthly.Enabled = False

        End If
        ' Unlike the groups above, this link ignores giAllowRead and depends on the right computed
        ' in fp_MoreReportSecurity together with MainSecurity_MOREREPORTS. It is set both ways on
        ' each call.
        If Session("AllowToUse_MoreReport") = False Or Session("MainSecurity_MOREREPORTS") = False Then
            LinkAllReports.Enabled = False
        Else
            LinkAllReports.Enabled = True
        End If

    End Sub

    Private Sub LinkProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkProject.Click
        ' Same script as the company link, plus a reload of the freshly opened window.
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.mdlGProc), "MyWebIRpts", "<script language=Javascript>if( window.opener=='Opener'){ var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1');NWnd.history.go();NWnd.focus();} else { var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1,width=925px,height=600px');window.opener='Opener';NWnd.focus();NWnd.location.reload();}</script>")


    End Sub

    Private Sub LinkAging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkAging.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.mdlGProc), "MyWebIRpts", "<script language=Javascript>if( window.opener=='Opener'){ var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1');NWnd.history.go();NWnd.focus();} else { var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1,width=925px,height=600px');window.opener='Opener';NWnd.focus();NWnd.location.reload();}</script>")


    End Sub

    Private Sub LinkBilling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkBilling.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.mdlGProc), "MyWebIRpts", "<script language=Javascript>if( window.opener=='Opener'){ var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1');NWnd.history.go();NWnd.focus();} else { var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1,width=925px,height=600px');window.opener='Opener';NWnd.focus();NWnd.location.reload();}</script>")


    End Sub

    Private Sub LinkPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkPayment.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.mdlGProc), "MyWebIRpts", "<script language=Javascript>if( window.opener=='Opener'){ var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1');NWnd.history.go();NWnd.focus();} else { var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1,width=925px,height=600px');window.opener='Opener';NWnd.focus();NWnd.location.reload();}</script>")

    End Sub

    Private Sub LinkAllReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkAllReports.Click
        Page.ClientScript.RegisterClientScriptBlock(GetType(WebSuite.mdlGProc), "MyWebIRpts", "<script language=Javascript>if( window.opener=='Opener'){ var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1');NWnd.history.go();NWnd.focus();} else { var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1,width=925px,height=600px');window.opener='Opener';NWnd.focus();NWnd.location.reload();}</script>")

    End Sub

    ''' <summary>
    ''' Which link fires a handler is set by its Handles clause, not by the handler's name. The path
    ''' given is relative to the Reports folder that fp_OpenReport maps.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkStaffPerf.Click
        fp_OpenReport("Company\Staff Performance Report(dd).rpt")

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkWorkInHand.Click
        fp_OpenReport("Billing\Work In Hand(dd).rpt")
    End Sub

    Private Sub Linkbutton28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkAgingSummary.Click
        fp_OpenReport("Aging\Aging Report(Summary)(dd).rpt")

    End Sub

    Private Sub Linkbutton30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkAgingNormal.Click
        fp_OpenReport("Aging\Aging Report.rpt")
    End Sub

    Private Sub Linkbutton20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkPMBilling.Click
        fp_OpenReport("Project\Project Manager Billing Analysis.rpt")
    End Sub

    Private Sub Linkbutton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkAgingCredits.Click
        fp_OpenReport("Aging\Aging Summary with Credits.rpt")
    End Sub

    Private Sub Linkbutton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkWUD.Click
        fp_OpenReport("Billing\WriteUpWriteDown by Project (Summary).rpt")


    End Sub

    Private Sub Linkbutton49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkPMFull.Click
        fp_OpenReport("Project\Project Management(active).rpt")

    End Sub


    Private Sub Linkbutton43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkWIP.Click
        fp_OpenReport("Billing\Work In Progress(dd).rpt")
    End Sub

    Private Sub Linkbutton57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkCashReceipt.Click
        fp_OpenReport("Payment\Cash Receipt Journal.rpt")

    End Sub

    Private Sub Linkbutton58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkCashReceiptMonthly.Click
        fp_OpenReport("Payment\Cash Receipt Journal by Client.rpt")
    End Sub
    ''' <summary>
    ''' Maps the relative report path under the Reports folder and passes it to gp_PrintReportNET
    ''' with print target "PV". An empty return value means success and opens Report_View.aspx. Any
    ''' other return value is shown as an alert. Only ReportName is required; an empty pFilterString
    ''' leaves the filter string empty.
    ''' </summary>
    Public Sub fp_OpenReport(ByVal ReportName As String, Optional ByVal pFilterString As String = "")
        ' *  DESCRIPTION : Open RDC Reports  
        ' *  MODIFIED    : 1/8/2004  
        ' ********************************************************************************
        Dim mFullString As String = ""

        Dim mshowSelect As Boolean = True
        Dim SRptFullName As String = Server.MapPath("Reports\" + ReportName).Replace("/", "\") ' Mono maps to "/" paths; gp_PrintReportNET takes a path without "\" for a bare file name
        'Get the filter String
        If pFilterString <> "" Then mFullString = pFilterString

        ' Takes the file name between the last backslash and the first dot. For "Aging\Aging
        ' Report(Summary)(dd).rpt", the last backslash is at index 5 and the dot at index 31, so
        ' Substring(6, 25) gives "Aging Report(Summary)(dd)". The three Replace calls below turn
        ' that into "AgingReportSummarydd". The result is used as the window name, so each report
        ' opens in its own window and a repeat click reuses that window.
        Dim sWindow As String = ReportName.Substring(ReportName.LastIndexOf("\") + 1, ReportName.IndexOf(".") - ReportName.LastIndexOf("\") - 1)
        sWindow = sWindow.Replace(" ", "")
        sWindow = sWindow.Replace("(", "")
        sWindow = sWindow.Replace(")", "")
        Dim mDataName(0) As String
        Dim mTableName(0) As String
        Dim mOpenRpt As String = "WebiReports/Report_View.aspx"
        Dim mPrintTo As String = "PV"
        Dim mCopy As Short = 0
        Dim mRPTFile As String = ""
        ' The string returned is the only result used here: empty means the viewer page is opened,
        ' and anything else is treated as a message for the user.
        Dim sValue As String = gp_PrintReportNET(mPrintTo, SRptFullName, mFullString, mCopy, mDataName, mTableName, mRPTFile, mshowSelect, "", False)
        If sValue <> "" Then
            ' Backslashes are doubled before quotes are escaped. If the order were reversed, the
            ' backslash added before each quote would itself be doubled and end the JavaScript
            ' string early. Line feeds become \n so that the literal stays on one line.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ReportsNavigator), "Alert Message", "<script language=Javascript> alert('" & sValue.Replace("\", "\\").Replace("'", "\'").Replace(vbLf, "\n") & "' ); </script>")
        Else
            ' Registered under a different key from the group script, so it is not suppressed by a
            ' "MyWebIRpts" block registered in the same request.
            Page.ClientScript.RegisterClientScriptBlock(GetType(ReportsNavigator), "MyWin", "<script language=Javascript> var RptWnd=window.open('" & mOpenRpt & "','" & sWindow & "','status=0,top=20,left=70,toolbar=0,height=800,scrollbars=1,resizable=1, width=900');RptWnd.focus();</script>")
        End If
    End Sub

End Class
