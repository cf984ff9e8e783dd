' Sets the captions and button states of an employee page from per-session values.
' fp_GetEmployeeCustomLabel writes twelve default captions into session keys and overwrites them
' from CustomLabel rows for the Employee table. It then copies each non-empty session caption onto
' its label control. fp_HideShowControls disables the delete, save and cancel pairs and enables
' the clone and group pairs from session permission flags. Both methods rely on values other code
' places in the session, including the OleDb connection under "cnGlobal".
Partial Public Class Employee_Employee
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub fp_GetEmployeeCustomLabel()

        Dim llRs As OleDb.OleDbDataReader = Nothing

        ' Defaults are written before the query, so a slot with no matching row, a null caption or
        ' a failed query still shows these. The values stay in the session for later requests.
        Session("gs_Employee_CusLabels_1") = "Custom 1"
        Session("gs_Employee_CusLabels_2") = "Custom 2"
        Session("gs_Employee_CusLabels_3") = "Custom 3"
        Session("gs_Employee_CusLabels_4") = "Custom 4"
        Session("gs_Employee_CusLabels_5") = "Custom 5"

        Session("gs_Employee_CusLabels_6") = "Ded Amt 1"
        Session("gs_Employee_CusLabels_7") = "Ded Amt 2"

        Session("gs_Employee_CusLabels_8") = "Other Hours 1"
        Session("gs_Employee_CusLabels_9") = "Other Hours 2"

        Session("gs_Employee_CusLabels_10") = "State"
        Session("gs_Employee_CusLabels_11") = "Zip"

        Session("gs_Employee_CusLabels_12") = "Pension"

        ' The command uses the shared session connection as it is, so that connection must already
        ' be open. Only cFieldName and cFieldCaption are read below.
        Dim sSQL As String = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType FROM CustomLabel WHERE cTableName = 'Employee'"
        Dim loCommand As New OleDb.OleDbCommand(sSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))

        Try
            llRs = loCommand.ExecuteReader

            Do While llRs.Read()
                ' Names are upper-cased before matching, so "other1" and "Other1" both fill slot
                ' 1. Names not listed here are ignored, and if two rows share a name, the last one
                ' read wins. Any exception, such as CStr failing on a null cFieldName, ends the
                ' loop silently. Captions already read are kept and the rest keep their defaults.
                Select Case CStr(llRs("cFieldName")).ToUpper()
                    Case "OTHER1"
                        ' A null caption keeps the default. An empty-string caption does overwrite
                        ' it, and the label check further down then leaves that label's markup
                        ' text unchanged.
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_1") = llRs("cFieldCaption")
                        End If
                    Case "OTHER2"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_2") = llRs("cFieldCaption")
                        End If
                    Case "OTHER3"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_3") = llRs("cFieldCaption")
                        End If
                    Case "OTHER4"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_4") = llRs("cFieldCaption")
                        End If
                    Case "OTHER5"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_5") = llRs("cFieldCaption")
                        End If
                    Case "DEDUCT1AMT"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_6") = llRs("cFieldCaption")
                        End If
                    Case "DEDUCT2AMT"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_7") = llRs("cFieldCaption")
                        End If
                    Case "OTHERHRS1"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_8") = llRs("cFieldCaption")
                        End If
                    Case "OTHERHRS2"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_9") = llRs("cFieldCaption")
                        End If
                    Case "STATE LABEL"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_10") = llRs("cFieldCaption")
                        End If
                    Case "ZIP LABEL"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_11") = llRs("cFieldCaption")
                        End If
                    Case "PENSIONPERC"
                        If (Not IsDBNull(llRs("cFieldCaption"))) Then
                            Session("gs_Employee_CusLabels_12") = llRs("cFieldCaption")
                        End If
                End Select
            Loop
        Catch ex As Exception

        Finally
            ' The reader is closed before the command is disposed. The session connection itself
            ' stays open for other code.
            If llRs IsNot Nothing Then llRs.Close()
            llRs = Nothing
            loCommand.Dispose()
            loCommand = Nothing
            sSQL = Nothing
        End Try

        ' Slot 0 is never set in this method, so this applies only when other code has stored it.
        ' For example, "Staff" gives "Staff ID:". Appending "" turns a missing key into "", so the
        ' label is skipped.
        If Session("gs_Employee_CusLabels_0") & "" <> "" Then
            lblEmpID.Text = Session("gs_Employee_CusLabels_0") & " ID:"
        End If

        ' Each label changes only when its slot is non-empty. Otherwise it keeps the text it
        ' already had.
        If Session("gs_Employee_CusLabels_1") & "" <> "" Then
            lblEmpOther1.Text = Session("gs_Employee_CusLabels_1")
        End If
        If Session("gs_Employee_CusLabels_2") & "" <> "" Then
            lblEmpOther2.Text = Session("gs_Employee_CusLabels_2")
        End If
        If Session("gs_Employee_CusLabels_3") & "" <> "" Then
            lblEmpOther3.Text = Session("gs_Employee_CusLabels_3")
        End If
        If Session("gs_Employee_CusLabels_4") & "" <> "" Then
            lblEmpOther4.Text = Session("gs_Employee_CusLabels_4")
        End If
        If Session("gs_Employee_CusLabels_5") & "" <> "" Then
            lblEmpOther5.Text = Session("gs_Employee_CusLabels_5")
        End If
        If Session("gs_Employee_CusLabels_6") & "" <> "" Then
            lblEmpDedAmt1.Text = Session("gs_Employee_CusLabels_6")
        End If
        If Session("gs_Employee_CusLabels_7") & "" <> "" Then
            lblEmpDedAmt2.Text = Session("gs_Employee_CusLabels_7")
        End If
        If Session("gs_Employee_CusLabels_8") & "" <> "" Then
            lblEmpOtherHour1.Text = Session("gs_Employee_CusLabels_8")
        End If
        If Session("gs_Employee_CusLabels_9") & "" <> "" Then
            lblEmpOtherHour2.Text = Session("gs_Employee_CusLabels_9")
        End If
        If Session("gs_Employee_CusLabels_10") & "" <> "" Then
            lblEmpState.Text = Session("gs_Employee_CusLabels_10")
        End If
        If Session("gs_Employee_CusLabels_11") & "" <> "" Then
            lblEmpZip.Text = Session("gs_Employee_CusLabels_11")
        End If
        If Session("gs_Employee_CusLabels_12") & "" <> "" Then
            lblEmpPension.Text = Session("gs_Employee_CusLabels_12")
        End If
    End Sub

    ''' <summary>
    ''' Sets which buttons and links are usable, with each button paired with a link of the same
    ''' action.
    ''' </summary>
    Private Sub fp_HideShowControls()

        ' Delete, save and cancel always start disabled here, whatever the user's permissions.
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False

        cmdSave.Enabled = False
        lnkSave.Enabled = False

        cmdCancel.Enabled = False
        lnkCancel.Enabled = False

        ' The session flag is converted to Boolean, so a missing key converts from Nothing to
        ' False and disables the pair.
        cmdClone.Enabled = Session("AllowAddNew_Emp")
        lnkClone.Enabled = Session("AllowAddNew_Emp")

        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")

        ' The user-ID check ignores case. Any other user leaves chkWebUser as it was, because
        ' nothing here disables it.
        If UCase(Session("gs_UserID")) = "SUPERVISOR" Then chkWebUser.Enabled = True

    End Sub
End Class
