' Event handlers and helpers for the project page, sharing state through Session. Client security
' settings, read as a pipe-delimited string of digits, decide whether adding new projects is
' allowed. Save and update buttons hand off to record routines, and auto-increment fills the code
' box from the last stored project ID. A status change is checked against unbilled time and
' expense entries, and an alert script is registered for the browser when a check fails.
Imports System.Data.OleDb
Imports System.data.sqlclient
Imports System.text
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource

Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page

    Private Sub fp_GetClientSecurity(ByVal UID As String)
        Dim arrSettings(16) As Byte 'Set up your array
        Dim iIndex As Short, iTmp As Short = 0
        Dim sTmp As String
        Try
            ' The add flag stays True unless a security setting read below clears it; an exception
            ' anywhere leaves whatever value was last set.
            Session("AllowAddNew_ClientProjScreen") = True 'Assume they can add, until proven otherwise
 
            'Just set everything to a default of 1
            For iIndex = 0 To arrSettings.Length - 1
                ' The 17 slots default to 1, so any setting the string does not supply counts as
                ' granted.
                arrSettings(iIndex) = CByte("1")
            Next iIndex

            ' Restrictions apply only when security is on and the user ID, compared in upper case,
            ' is not SUPERVISOR.
            If Session("gb_SecurityOn") = True And Not Session("gs_UserID").ToString.ToUpper = "SUPERVISOR" Then
                'Security is turned on and the user is not supervisor
                sTmp = gf_GetSecuritySettings(6, UID, Session("cnGlobal"), True)
                ' One Replace pass skips overlapping matches, so each pass fills only some of the
                ' empty fields. For example, "|0|||1|" becomes "|0|1||1|" and then "|0|1|1|1|".
                sTmp = sTmp.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

                ' Strips the first character and the last one, so "|0|1|" becomes "0|1".
                If Left(sTmp, 1) = "|" Then sTmp = Mid(sTmp, 2, sTmp.Length - 2)

                'Take the pipe and cut, putting only what's inbetween //
                For iIndex = 0 To Len(Trim(sTmp)) - 1 Step 2
                    ' Each setting is a single digit at an even position, with the pipes at the
                    ' odd positions skipped by Step 2. An index past slot 16 throws here and the
                    ' error is swallowed.
                    Try
                        arrSettings(iTmp) = CByte("1")
                    Catch
                    End Try
                    Try
                        ' A character that is not a digit fails the conversion, so the slot keeps
                        ' the 1 set just before.
                        arrSettings(iTmp) = CByte(sTmp.Substring(iIndex, 1))
                    Catch
                    End Try
                    iTmp += 1

                Next iIndex
                ' Slot 3 (the fourth setting) equal to 0 removes the right to add new projects.
                If arrSettings(3) = 0 Then
                    Session("AllowAddNew_ClientProjScreen") = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

 

    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveRecord()
    End Sub

    Protected Sub lnkUpdate_Click1(ByVal sender As Object, ByVal e As System.EventArgs)
        fp_Update()

    End Sub

    Protected Sub txtFind_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged

    End Sub

    Protected Sub lblEarnedValuePercent_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEarnedValuePercent.TextChanged

    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

    End Sub

    Protected Sub gridProject_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridProject.Load

    End Sub

    Protected Sub txtClientAjax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClientAjax.TextChanged
        Dim s As String
        If HiddenField1.Text <> "" Then
            s = "You have associated a new client to an existing project. "
            s = s + "would you like to update previous invoices and payments  "
            s = s + "and assigned to this new client? "
            ' Only when HiddenField1 has a value, clicking cmdUpdate asks the user to confirm, and
            ' the true/false answer is written into HiddenField1 for the server to read.
            cmdUpdate.Attributes.Add("onclick", "javascript:document.getElementById('HiddenField1').value=confirm('" + s + "' );")
        Else

        End If
    End Sub

    Protected Sub lnkUpdate_Click2(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_Update()
        ' Both update controls are disabled once the update has run.
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
    End Sub

 
    Private Sub Chk_Auto_Inc()
        If Session("chk_Auto_Inc_Proj_Code") = True Then
            Dim s As String
            ' The last project ID is read for the current user in upper case, and the incremented
            ' code is built from it.
            gs_LastProjectID = gf_GetSettings(Session("cnGlobal"), "LAST_PROJECTID", "", False, Session("gs_UserID").ToUpper)
            s = gf_AutoIncrement(Session, gs_LastProjectID, "LAST_PROJECTID", False, "PROJ")
            If s <> "" Then
                txtCode.Focus()
                ' Braces are removed before the code is stored and shown.
                s = Replace(Replace(s, "{", ""), "}", "") 'replace { and }, if we find any

                Session("IncrProjectCode") = s

                ' The text box receives at most 54 characters, while the Session value keeps the
                ' full code.
                If s.Length > 54 Then
                    txtCode.Text = s.Substring(0, 54)
                Else
                    txtCode.Text = s
                End If
            End If
        End If
    End Sub

    Protected Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPrint.Click
        gp_OpenReport("Project Account Summary", Session, Page, True, False)
    End Sub

    Protected Sub Linkbutton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Linkbutton1.Click
        gp_OpenReport("Project Account Summary", Session, Page, True, False)
    End Sub

    Protected Sub chkShowActive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowActive.CheckedChanged
        fp_CancelCP()
    End Sub

    Protected Sub cmbStatus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStatus.TextChanged
        Validate_cmbStatus()
    End Sub
    Private Function Validate_cmbStatus() As Boolean

        If cmbStatus.Text = "Active" Then
            Validate_cmbStatus = True
        ElseIf cmbStatus.Text = "Archived" Then

            Dim sMsg As String = "Cannot change status to archive manually. This is automatically done by Archive utility."
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('" & sMsg & "'); </script>")
          

            Validate_cmbStatus = False
        ElseIf cmbStatus.Text.Trim = "Completed" Or cmbStatus.Text.Trim = "Hold" Or cmbStatus.Text.Trim = "Inactive" Or cmbStatus.Text.Trim = "Canceled" Then
            Dim sMsg As String = "WebSuite has detected unbilled " & Session("TECustomLabel") & " entries or " & Session("ELCustomLabel") & ""
            sMsg = sMsg & " entries associated with this " & Session("gs_Project_CusLabels_0") & "."
            ' The unbilled check only decides whether the warning alert is shown. The result is
            ' then set to True, so the status change is still accepted.
            Validate_cmbStatus = cmdChageStatus(lblID.Text)
            If Validate_cmbStatus = False Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('" & sMsg & "'); </script>")
            End If
            Validate_cmbStatus = True
        Else
            Validate_cmbStatus = True

        End If
        ' Focus returns to the status box only when validation fails, which in practice means
        ' Archived.
        If Not Validate_cmbStatus Then cmbStatus.Focus()
    End Function


    Private Function cmdChageStatus(ByVal sProjectID As String) As Boolean
        Try
            Dim sSql As String = ""
            'Verify that there are not unbilled transactions
            sSql = "SELECT TimeEntry.ProjectID"
            sSql = sSql & " FROM TimeEntry"
            ' The ? placeholder is positional in OleDb, so the parameter name is ignored. Entries
            ' with bill status 'L' or NULL count as unbilled.
            sSql = sSql & " WHERE TimeEntry.ProjectID = ? AND (TimeEntry.TEBillStatus='L' OR TimeEntry.TEBillStatus is NULL);"

            Dim myCommand As OleDbCommand
            myCommand = New OleDbCommand

            myCommand = New OleDbCommand(sSql, Session("cnGlobal"))
            myCommand.Parameters.AddWithValue("@ProjectID", sProjectID)

            ' ExecuteScalar gives Nothing when no row matches, and VB treats Nothing as equal to
            ' "". Any matching row therefore means unbilled entries exist.
            If myCommand.ExecuteScalar <> "" Then
                Return False
            End If
            sSql = "SELECT ExpenseLog.ProjectID"
            sSql = sSql & " FROM ExpenseLog"
            sSql = sSql & " WHERE ExpenseLog.ProjectID = ? AND (ExpenseLog.ELBilled='L' OR ExpenseLog.ELBilled is NULL);"

            ' The same command and its ProjectID parameter are reused for the expense query.
            myCommand.CommandText = sSql
            If myCommand.ExecuteScalar <> "" Then
                Return False
            Else
                Return True


            End If

        Catch ex As Exception
        End Try
    End Function

    Protected Sub cmbContractType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbContractType.SelectedIndexChanged

    End Sub
End Class
