' Turns stored permission strings into Boolean session flags, uses those flags to enable or
' disable the employee page's buttons and links, and loads the employee grid's sort order and
' record limit from settings. fp_GetEmployeeSecurity and fp_GetVendorSecurity each fetch a
' pipe-delimited string and read one character per field into a 14-slot array seeded with 1. Any
' slot that holds 0 then clears its session flag. fp_ImplementEmployeeSecurity reads the employee
' flags back from session state, so it reflects them only after fp_GetEmployeeSecurity has run.
' When the session security switch is not True, every flag stays True.
Imports CrystalDecisions.ReportAppServer
Imports CrystalDecisions.Shared
Partial Public Class Employee_Employee
    Inherits System.Web.UI.Page

    '=========================================================================================
    '   User Control Name:  Employee
    '       Generated On:   12/22/2009 11:13:48
    '                       
    '       Created Using"  CodeWriter Pro v6.1 , Project Wizard
    ' 
    '=========================================================================================

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region " SECURITY ASSIGNED TO EACH CONTROL ON FORM & SUBFORM "
    '            Allow ToUse         = .1.......... Read Only permission
    '            Allow Update        = ..1......... Change/Add permission
    '            Allow Delete        = ...1........ Delete Permission
    '            Allow AddNew        = ....1....... Add New permission
    '            Allow All           = .....1...... Read All, Update All and Delete All Records Permission
    '            Allow GroupUpd      = ......1..... Allow Group Update Permission
    '                                              Can only access Actions menu for Group Actions
    '            Allow GroupDel      = .......1.... Allow Group Delete Permission
    '                                              Cannot access Actions menu for Group Actions
    '            .                   = ........1... 
    '            .                   = ...........1 
    '=========================================================================================
#End Region

#Region "  CONTROL VARIABLES  "

#End Region

#Region "  PAGE EVENTS ROUTINES  "

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

    End Sub  ' PAGE_INIT
#End Region

#Region " SECURITY FOR OTHER LISTS NOT ON THE FORM "

    ''' <summary>
    ''' Uses permission set 29, and of its fields only the fourth (slot 3) is acted on.
    ''' </summary>
    Private Sub fp_GetVendorSecurity(ByVal UID As String)
        Dim lis_UserSec(13) As Byte
        Dim ls_Security As String
        Dim li_Cnt As Short
        Dim li_RecordMax As Short
        Dim li_Down As Short

        Session("AllowAddNew_Vend") = True   ' this is not allow to update all, just allow add new option d/n access. 

        ' Assigning the string "1" to a Byte stores 1, so a slot the stored string does not fill
        ' counts as granted.
        For li_Cnt = 0 To 13
            lis_UserSec(li_Cnt) = "1"
        Next

        If Session("gb_SecurityOn") = True Then
            ls_Security = gf_GetSecuritySettings(29, UID, Session("cnGlobal"), True)
            ' Each pass turns an empty field into 1, but String.Replace skips overlaps, so "|||"
            ' becomes "|1||" after one pass and "|1|1|" after two.
            ls_Security = ls_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            ' Drops the first and last characters, e.g. "|1|0|1|0|" (length 9) becomes "1|0|1|0".
            If Left(ls_Security, 1) = "|" Then ls_Security = Mid(ls_Security, 2, ls_Security.Length - 2)
            li_Down = 0
            ' Steps over the pipes, so "1|0|1|0" yields the characters at 0, 2, 4 and 6: 1, 0, 1,
            ' 0, with slot 3 getting 0.
            For li_Cnt = li_Down To CShort(Len(Trim(ls_Security)) - 1) Step 2
                ' The reset to 1 keeps a slot granted when the second assignment fails because its
                ' character is not a digit. Past slot 13 both assignments throw and are swallowed,
                ' so extra fields are ignored.
                Try
                    lis_UserSec(li_RecordMax) = "1"
                Catch
                End Try
                Try
                    lis_UserSec(li_RecordMax) = ls_Security.Substring(li_Cnt, 1)
                Catch
                End Try
                li_RecordMax = li_RecordMax + 1
            Next

            If lis_UserSec(3) = 0 Then
                'AllowAddNew = 4th char
                Session("AllowAddNew_Vend") = False
            End If

        End If

    End Sub   'fp_GetVendorSecurity

#End Region

#Region " SECURITY FOR TABLES ON EASIER "
    Private Sub fp_GetEmployeeSecurity(ByVal UID As String)
        Dim lis_UserSec(13) As Byte
        Dim ls_Security As String
        Dim li_Cnt As Short
        Dim li_RecordMax As Short
        Dim li_Down As Short

        ' All flags start granted and are only ever cleared below, so an absent or short string
        ' grants the rest.
        Session("AllowToUse_Emp") = True
        Session("AllowUpdate_Emp") = True
        Session("AllowDelete_Emp") = True
        Session("AllowAddNew_Emp") = True
        Session("AllowReadUpdateDeleteAll_Emp") = True
        Session("AllowGroupToUse_Emp") = True
        Session("AllowGroupUpdate_Emp") = True
        Session("AllowGroupDelete_Emp") = True
        Session("AllowReminders_Emp") = True
        Session("AllowReadRate_Emp") = True
        Session("AllowReadUpdate_Emp_whomIManage") = True

        For li_Cnt = 0 To 13
            lis_UserSec(li_Cnt) = "1"
        Next

        If Session("gb_SecurityOn") = True Then
            ls_Security = gf_GetSecuritySettings(9, UID, Session("cnGlobal"), True)
            ls_Security = ls_Security.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            If Left(ls_Security, 1) = "|" Then ls_Security = Mid(ls_Security, 2, ls_Security.Length - 2)
            li_Down = 0
            For li_Cnt = li_Down To CShort(Len(Trim(ls_Security)) - 1) Step 2
                Try
                    lis_UserSec(li_RecordMax) = "1"
                Catch
                End Try
                Try
                    lis_UserSec(li_RecordMax) = ls_Security.Substring(li_Cnt, 1)
                Catch
                End Try
                li_RecordMax = li_RecordMax + 1
            Next

            ' This check runs before the remaining flags are read. On a denial, Response.End stops
            ' the request after writing the message, and the later flags keep their True defaults
            ' in session.
            If lis_UserSec(0) = 0 Then
                Session("AllowToUse_Emp") = False

            End If
            If Session("AllowToUse_Emp") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            Else
                If Session("AllowToUse_Emp") = False And Session("AllowReadUpdate_Emp_whomIManage") = True Then

                End If
            End If


            If lis_UserSec(1) = 0 Then
                'AllowUpdate = 2nd char
                Session("AllowUpdate_Emp") = False

            End If
            If lis_UserSec(2) = 0 Then
                'AllowDelete = 3rd char
                Session("AllowDelete_Emp") = False

            End If

            If lis_UserSec(3) = 0 Then
                'AllowAddNew = 4th char
                Session("AllowAddNew_Emp") = False
            End If

            If lis_UserSec(4) = 0 Then
                Session("AllowReadUpdateDeleteAll_Emp") = False
            End If

            If lis_UserSec(5) = 0 Then
                Session("AllowGroupToUse_Emp") = False
            End If

            If lis_UserSec(6) = 0 Then
                Session("AllowGroupUpdate_Emp") = False
            End If

            If lis_UserSec(7) = 0 Then
                Session("AllowGroupDelete_Emp") = False
            End If

            ' Slots 8, 9 and 13 are parsed but never consulted.
            If lis_UserSec(10) = 0 Then
                Session("AllowReminders_Emp") = False
            End If


            If lis_UserSec(11) = 0 Then
                Session("AllowReadRate_Emp") = False
            End If

            If lis_UserSec(12) = 0 Then ' this is 13 field
                Session("AllowReadUpdate_Emp_whomIManage") = False
            End If

        End If

    End Sub   'fp_GetEmployeeSecurity

    ''' <summary>
    ''' A flag that was never set reads as Nothing, which converts to False and disables its
    ''' control.
    ''' </summary>
    Private Sub fp_ImplementEmployeeSecurity()
        ' Save is tied to the add-new right, not the update right.
        cmdNew.Enabled = Session("AllowAddNew_Emp")
        lnkNew.Enabled = Session("AllowAddNew_Emp")
        lnkSave.Enabled = Session("AllowAddNew_Emp")
        cmdSave.Enabled = Session("AllowAddNew_Emp")

        cmdClone.Enabled = Session("AllowAddNew_Emp")
        lnkClone.Enabled = Session("AllowAddNew_Emp")

        ' These assignments override the two above, so Clone needs both the add-new and the
        ' read/update/delete-all rights.
        cmdClone.Enabled = CBool(Session("AllowAddNew_Emp")) AndAlso CBool(Session("AllowReadUpdateDeleteAll_Emp"))
        lnkClone.Enabled = CBool(Session("AllowAddNew_Emp")) AndAlso CBool(Session("AllowReadUpdateDeleteAll_Emp"))

        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")

        cmdDelete.Enabled = Session("AllowDelete_Emp")
        lnkDelete.Enabled = Session("AllowDelete_Emp")
        cmdUpdate.Enabled = Session("AllowUpdate_Emp")
        lnkUpdate.Enabled = Session("AllowUpdate_Emp")
        btnEmpRate.Enabled = Session("AllowReadRate_Emp")

    End Sub    'fp_ImplementEmployeeSecurity

#End Region

#Region " SETTINGS "
    Private Sub fp_GetEmployeeSettings()
        ' Builds the sort clause from the per-user EMP_GRID_SORTFLD setting, passing the
        ' upper-cased user ID, with EmployeeID as the default, e.g. "ORDER BY EmployeeID".
        Session("fs_EmpOrderBy") = "ORDER BY " & gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "EMP_GRID_SORTFLD", "EmployeeID", True, Session("gs_UserID").ToUpper)
        ' The session's MaximumRecords value is the default. CInt throws if the returned setting
        ' is not numeric.
        fs_MaxRecords = CInt(gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, ""))
    End Sub

#End Region

End Class
