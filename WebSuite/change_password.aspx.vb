Imports System.Data.OleDb
Imports WebSuite.mdlGProc
Imports System.Web.UI



Partial Public Class changePwd
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Ends the response with a message when the session's stored ID differs from the current
    ''' session ID. On the first load only, it fills the user ID box from session and attaches the
    ''' button hover images and the help link.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Page.IsPostBack = False Then
            txtID.Text = Session("gs_UserID")
            cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/saveglow.gif')")
            cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/save.gif')")

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/settings/change_password.htm',true)")
        End If

    End Sub

    Private Function fp_validatePassword() As Boolean
        ' Compares the typed current password with the one held in session after uppercasing both,
        ' so letter case is ignored. A mismatch sets a red status and returns False.
        If txtPW.Text.ToUpper <> Session("gs_UserPassword").ToString.ToUpper Then
            lblStatus.Text = "You have entered invalid password. Please try again"
            lblStatus.ForeColor = Drawing.Color.Red
            txtPW.Focus()
            Return False
        Else
            Return True
        End If
    End Function
    Private Function fp_ValidateNewPassword() As Boolean
        ' The new and confirm fields must match, ignoring case. On a mismatch both fields are
        ' cleared and focus returns to the new-password box.
        If txtNewPwd.Text.ToUpper <> txtConfirmPwd.Text.ToUpper Then
            lblStatus.Text = "New password did not match. Please try again"
            lblStatus.ForeColor = Drawing.Color.Red
            txtNewPwd.Text = ""
            txtConfirmPwd.Text = ""
            txtNewPwd.Focus()
            Return False
        Else
            Return True
        End If
    End Function



    ''' <summary>
    ''' Rebuilds the module 0 settings string so the new encrypted password replaces everything
    ''' before the first "|" and the rest is kept. For example, stored "abc|X|Y" with new encrypted
    ''' value "qqq" becomes "qqq|X|Y". With no "|" or an empty string, the result is just the
    ''' encrypted password.
    ''' </summary>
    Private Sub lp_ChangePassword()
        Dim ls_settings As String = ""
        Dim ls_empid As String
        ls_empid = Convert.ToString(Session("gs_UserID"))
        Try
            ls_settings = gf_GetSecuritySettings(0, ls_empid, Session("cnGlobal"), False)
            Dim ln_startIndex As Integer
            Dim ln_len As Integer
            Dim ls_OtherSettings As String
            If ls_settings.Trim <> "" Then
                ln_startIndex = ls_settings.IndexOf("|")
                If ln_startIndex <> -1 Then
                    ' Length minus the index of "|" keeps the separator itself, so the
                    ' concatenation below needs no extra "|".
                    ln_len = ls_settings.Length - ln_startIndex
                    ls_OtherSettings = ls_settings.Substring(ln_startIndex, ln_len)
                Else
                    ls_OtherSettings = ""
                End If
            Else
                ls_OtherSettings = ""
            End If

            Dim ls_EncSettings As String
            Dim ls_concatEncSettings As String
            ls_EncSettings = mdlGProc.DoEncrypt(txtNewPwd.Text)
            ls_concatEncSettings = ls_EncSettings + ls_OtherSettings
            Dim strsql3 As String
            ' Single quotes are doubled in both values so they stay inside the SQL string
            ' literals.
            strsql3 = "UPDATE SecurityTable SET Settings='" & ls_concatEncSettings.Replace("'", "''") & "' WHERE ModuleID=0 AND EmployeeID=" & "'" & ls_empid.Replace("'", "''") & "';"
            ' gf_ExecuteQuery returns -1 when the update fails.
            If gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), strsql3) < 0 Then Throw New ApplicationException("The password could not be changed.")
            lblStatus.Text = "Password changed successfully."
            lblStatus.ForeColor = Drawing.Color.Blue
        Catch ex As Exception
            lblStatus.Text = "Password could not be changed. Please try again"
            lblStatus.ForeColor = Drawing.Color.Red
        End Try
    End Sub
    ''' <summary>
    ''' The current-password check runs first, and the match check runs only if it passes, so only
    ''' one status message is shown. A blue status after the change means success, and only then is
    ''' a script registered to close the window.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        If fp_validatePassword() Then
            If fp_ValidateNewPassword() Then
                'Code to change password of employee here'
                lp_ChangePassword()
                If lblStatus.ForeColor = Drawing.Color.Blue Then Page.ClientScript.RegisterClientScriptBlock(GetType(changePwd), "MyWin", "<script language=Javascript>window.close();</script>")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Follows the same sequence as the image button, for the link control.
    ''' </summary>
    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        If fp_validatePassword() Then
            If fp_ValidateNewPassword() Then
                'Code to change password of employee here'
                lp_ChangePassword()
                If lblStatus.ForeColor = Drawing.Color.Blue Then Page.ClientScript.RegisterClientScriptBlock(GetType(changePwd), "MyWin", "<script language=Javascript>window.close();</script>")
            End If
        End If
    End Sub

End Class
