' Builds the vendor page's permissions for a user and applies them to its toolbar.
' fp_GetVendorSecurity starts every flag as allowed. When security is on, it turns a
' pipe-separated string of digits into a byte array and sets a session flag to False for each zero
' entry. It stops the response if read access is denied. fp_ImplementVendorSecurity reads those
' session flags, so it must run after them. fp_GetEmployeeSettings stores the employee grid sort
' clause and the record cap from saved settings.
Imports System.Data.OleDb
Imports System.Globalization.CultureInfo
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Class Vendor_Vendor
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These give typed access to the context's profile and application instance.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
    End Sub
#End Region

    Private Sub fp_GetVendorSecurity(ByVal UID As String)
        Dim a_Vendor_security(0 To 5) As Byte 'Read=0; update=1; delete=2; AddNew=3; employee access=4

        Dim s_Security As String
        Dim i_Pos, i_LoopLength As Short
        'figure out if security on user level is setup

        'set initial values to true.
        Session("AllowRead_Vendor") = True 'Read=0
        Session("AllowUpdate_Vendor") = True 'update=1
        Session("AllowDelete_Vendor") = True 'delete=2
        Session("AllowAddNew_Vendor") = True 'AddNew=3
        Session("AllowReadUpdateDel_For_Emp") = True 'employee access=4

        ' Every slot starts at 1, so any slot the security string doesn't reach stays allowed.
        For i_LoopLength = 0 To a_Vendor_security.Length - 1
            a_Vendor_security(i_LoopLength) = CType("1", Byte)
        Next

        If Session("gb_SecurityOn") = True Then
            'build permissions from user and their defined group
            s_Security = gf_GetSecuritySettings(ToolbarButtons.VENDOR, UID, Session("cnGlobal"), True)

            ' Empty segments count as allowed. Replace skips overlapping matches, so "|||" becomes
            ' "|1||" after one pass and "|1|1|" after two. The pass is repeated for that reason.
            s_Security = s_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

            ' Drops the leading and trailing pipes. For example, "|0|1|1|1|0|" becomes
            ' "0|1|1|1|0".
            If Left(s_Security, 1) = "|" Then
                s_Security = Mid(s_Security, 2, s_Security.Length - 2)
            End If

            Try
                ' Step 2 reads every other character, which assumes one-digit values with one
                ' separator between them. For "0|1|1|1|0", indexes 0, 2, 4, 6 and 8 fill slots 0
                ' to 4. A non-digit leaves its slot at 1, and the catch swallows positions past
                ' the array.
                For i_LoopLength = 0 To Len(Trim(s_Security)) - 1 Step 2
                    Try
                        a_Vendor_security(i_Pos) = CType("1", Byte)
                    Catch
                    End Try
                    Try
                        a_Vendor_security(i_Pos) = CType(s_Security.Substring(i_LoopLength, 1), Byte)
                    Catch
                    End Try
                    i_Pos += 1
                Next
            Catch ex As Exception
            End Try

            If a_Vendor_security(0) = 0 Then Session("AllowRead_Vendor") = False
            ' Denied read access writes the message and ends the response, so the lines below it
            ' do not run.
            If Session("AllowRead_Vendor") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
            If a_Vendor_security(1) = 0 Then Session("AllowUpdate_Vendor") = False
            If a_Vendor_security(2) = 0 Then Session("AllowDelete_Vendor") = False
            If a_Vendor_security(3) = 0 Then Session("AllowAddNew_Vendor") = False
            If a_Vendor_security(4) = 0 Then Session("AllowReadUpdateDel_For_Emp") = False
        End If

    End Sub

    ''' <summary>
    ''' Save follows the add-new flag, not the update flag.
    ''' </summary>
    Private Sub fp_ImplementVendorSecurity()
        cmdNew.Enabled = Session("AllowAddNew_Vendor")
        lnkNew.Enabled = Session("AllowAddNew_Vendor")
        cmdSave.Enabled = Session("AllowAddNew_Vendor")
        lnkSave.Enabled = Session("AllowAddNew_Vendor")
        cmdClone.Enabled = Session("AllowAddNew_Vendor")
        lnkClone.Enabled = Session("AllowAddNew_Vendor")
        cmdDelete.Enabled = Session("AllowDelete_Vendor")
        lnkDelete.Enabled = Session("AllowDelete_Vendor")
        cmdUpdate.Enabled = Session("AllowUpdate_Vendor")
        lnkUpdate.Enabled = Session("AllowUpdate_Vendor")
    End Sub
    Private Sub fp_GetEmployeeSettings()

        ' The sort field is looked up for the upper-cased user ID, with EmployeeID as the default.
        Session("fs_EmpOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "EMP_GRID_SORTFLD", "EmployeeID", True, Session("gs_UserID").ToUpper)
        fs_MaxRecords = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"))

    End Sub

End Class
