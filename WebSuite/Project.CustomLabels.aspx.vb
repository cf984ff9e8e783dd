' Loads project field captions from the CustomLabel table into session keys and writes them, along
' with other session-held captions, into this page's labels and checkboxes; a second method sets
' the enabled state of command buttons and links from session permission flags. Keys
' gs_Project_CusLabels_1 to 14 are first given default text, then overwritten by any matching
' rows, and only then applied to controls, so that order must be kept. The prefix key
' gs_Project_CusLabels_0 and the employee, activity, EC and client caption keys are read here but
' never assigned in this file.
Imports Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the caption set in Session first and then applies it, so other code reading these
    ''' keys gets the same text as this page.
    ''' </summary>
    Private Sub fp_GetProjectCustomLabel()
        Dim drRate As OleDbDataReader = Nothing
        Dim cmdToExecute As OleDbCommand = Nothing
        Dim sSQL As String = String.Empty

        'INITIALIZE VARIABLES
        Session("gs_Project_CusLabels_1") = "Custom 1"
        ' Defaults are set before the query so that a missing row or a null caption leaves
        ' readable text in place.
        Session("gs_Project_CusLabels_2") = "Custom 2"
        Session("gs_Project_CusLabels_3") = "Custom 3"
        Session("gs_Project_CusLabels_4") = "Custom 4"
        Session("gs_Project_CusLabels_5") = "Custom 5"
        Session("gs_Project_CusLabels_6") = "Custom 6"
        Session("gs_Project_CusLabels_7") = "Custom 7"
        ' Keys 8 to 14 default to field names rather than "Custom n", matching the fixed fields
        ' they label.
        Session("gs_Project_CusLabels_8") = "State"
        Session("gs_Project_CusLabels_9") = "Zip"
        Session("gs_Project_CusLabels_10") = "Main Service Tax"
        Session("gs_Project_CusLabels_11") = "Main Expense Tax"
        Session("gs_Project_CusLabels_12") = "Code"
        Session("gs_Project_CusLabels_13") = "Phase"
        Session("gs_Project_CusLabels_14") = "Due Date"

        'GET THE CUSTOM LABELS FOR ITEM
        sSQL = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType FROM CustomLabel WHERE cTableName = 'Project'"
        ' The session-held connection is passed straight to the command; ExecuteReader needs it
        ' already open, and this method does not open it.
        cmdToExecute = New OleDbCommand(sSQL, Session("cnGlobal"))

        Try
            drRate = cmdToExecute.ExecuteReader()
            While drRate.Read()

                ' Field names are upper-cased, so "Other1" and "OTHER1" both map to key 1; rows
                ' with other names are ignored, and if two rows match the same name the later one
                ' wins.
                Select Case CType(drRate("cFieldName"), String).ToUpper()
                    Case "OTHER1"
                        ' Only null captions are skipped; an empty-string caption replaces the
                        ' default, and the blank checks further down then leave the control's
                        ' existing text.
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_1") = drRate("cFieldCaption")
                        End If
                    Case "OTHER2"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_2") = drRate("cFieldCaption")
                        End If
                    Case "OTHER3"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_3") = drRate("cFieldCaption")
                        End If
                    Case "OTHER4"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_4") = drRate("cFieldCaption")
                        End If
                    Case "OTHER5"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_5") = drRate("cFieldCaption")
                        End If
                    Case "OTHER6"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_6") = drRate("cFieldCaption")
                        End If
                    Case "OTHER7"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_7") = drRate("cFieldCaption")
                        End If
                    Case "STATE LABEL"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_8") = drRate("cFieldCaption")
                        End If
                    Case "ZIP LABEL"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_9") = drRate("cFieldCaption")
                        End If
                    ' The match needs the full text including the parenthesised abbreviation, for
                    ' example "Main Service Tax (MST)" in any letter case.
                    Case "MAIN SERVICE TAX (MST)"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_10") = drRate("cFieldCaption")
                        End If
                    Case "MAIN EXPENSE TAX (MET)"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_11") = drRate("cFieldCaption")
                        End If
                    Case "CODE"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_12") = drRate("cFieldCaption")
                        End If
                    Case "PHASE"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_13") = drRate("cFieldCaption")
                        End If
                    Case "DUE DATE"
                        If Not IsDBNull(drRate("cFieldCaption")) Then
                            Session("gs_Project_CusLabels_14") = drRate("cFieldCaption")
                        End If
                End Select

            End While

            ' These assignments sit inside the Try, so an error while querying or reading skips
            ' them and the controls keep their markup text.
            Label71.Text = Session("gs_Project_CusLabels_0") & " Retainer Paid:"
            Label64.Text = Session("gs_Project_CusLabels_0") & " Retainer Avail:"


            ' The employee, activity and EC captions come from session keys filled elsewhere; an
            ' unset key gives "Budgeted  Only".
            chkUseEmpfromBudg.Text = "Budgeted " & Session("gs_Employee_CusLabels_0") & " Only"
            chkUse_ACfromBudgetOnly.Text = "Budgeted " & Session("Activity_CustomLabel") & " Only"
            chkUse_ECfromBudgetOnly.Text = "Budgeted " & Session("EC_CustomLabel") & " Only"
        Catch Exception As Exception

        Finally
            ' The Finally block runs on both success and failure; the reader is closed before the
            ' command is disposed.
            If drRate IsNot Nothing Then
                drRate.Close()
            End If
            drRate = Nothing
            ' The command is created before the Try, so it is never Nothing here.
            cmdToExecute.Dispose()
            cmdToExecute = Nothing
            sSQL = Nothing
        End Try


        ' The Id, Code and Phase labels are prefixed only when the prefix caption is set;
        ' otherwise the markup text stays.
        If Session("gs_Project_CusLabels_0") <> "" Then
            lblProject.Text = Session("gs_Project_CusLabels_0") & " Id"
            lblProjCode.Text = Session("gs_Project_CusLabels_0") & " Code"
            lblProjPhase.Text = Session("gs_Project_CusLabels_0") & " Phase"
        End If
        ' This replaces the text set just above, joining the two captions with no space: with
        ' prefix "Job" and the default "Code", "Job Code" becomes "JobCode".
        If Session("gs_Project_CusLabels_12") <> "" And Session("gs_Project_CusLabels_0") <> "" Then
            lblProjCode.Text = Session("gs_Project_CusLabels_0") & Session("gs_Project_CusLabels_12")
        End If
        If Session("gs_Project_CusLabels_13") <> "" And Session("gs_Project_CusLabels_0") <> "" Then
            lblProjPhase.Text = Session("gs_Project_CusLabels_0") & Session("gs_Project_CusLabels_13")
        End If
        ' Zip is trimmed before the blank test but State is not, so a caption of only spaces still
        ' replaces the State label.
        If Trim(Session("gs_Project_CusLabels_9")) <> "" Then
            lblProjZip.Text = Session("gs_Project_CusLabels_9")
        End If
        If Session("gs_Project_CusLabels_8") <> "" Then
            lblProjState.Text = Session("gs_Project_CusLabels_8")
        End If
        lnklistClient.Text = Session("Client_CustomLabel") & " List..."
        ' These captions are set unconditionally; an empty prefix gives, for example, "
        ' Settlement % " and "Set this  as Phase of:".
        lblProjSettelement.Text = Session("gs_Project_CusLabels_0") & "  Settlement % "
        chkProjectIsPhase.Text = "Set this " & Session("gs_Project_CusLabels_0") & " as Phase of:"

        Label77.Text = "% of Total " & Session("gs_Project_CusLabels_0") & ":"
        chkProjectMemo.Text = "Use " & Session("gs_Project_CusLabels_0") & " Memo on Invoices"

        ' Appending "" turns a missing session value into an empty string before Trim, and a blank
        ' caption leaves the label's markup text; a set caption gets a trailing colon.
        If Trim(Session("gs_Project_CusLabels_1") & "") <> "" Then
            lblProjOther1.Text = Session("gs_Project_CusLabels_1") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_2") & "") <> "" Then
            lblProjOther2.Text = Session("gs_Project_CusLabels_2") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_3") & "") <> "" Then
            lblProjOther3.Text = Session("gs_Project_CusLabels_3") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_4") & "") <> "" Then
            lblProjOther4.Text = Session("gs_Project_CusLabels_4") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_5") & "") <> "" Then
            lblProjOther5.Text = Session("gs_Project_CusLabels_5") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_6") & "") <> "" Then
            lblProjOther6.Text = Session("gs_Project_CusLabels_6") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_7") & "") <> "" Then
            lblProjOther7.Text = Session("gs_Project_CusLabels_7") & ":"
        End If
        ' Keys 10 and 11 drive the MST and MET labels, and key 14 drives the due date label below.
        If Trim(Session("gs_Project_CusLabels_10") & "") <> "" Then
            lblProjMST.Text = Session("gs_Project_CusLabels_10") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_11") & "") <> "" Then
            lblProjMET.Text = Session("gs_Project_CusLabels_11") & ":"
        End If
        If Trim(Session("gs_Project_CusLabels_14") & "") <> "" Then
            lblProjDueDate.Text = Session("gs_Project_CusLabels_14") & ":"
        End If


    End Sub

    ''' <summary>
    ''' Delete and save are always disabled; update, group and clone follow the session permission
    ''' flags.
    ''' </summary>
    Private Sub fp_HideShowControls()
        'we cannot delete a project 
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        'there is no save button
        cmdSave.Enabled = False
        lnkSave.Enabled = False


        ' Each flag is converted implicitly from the session object; a missing flag converts to
        ' False and disables the control.
        cmdUpdate.Enabled = Session("AllowUpdate_Proj")
        lnkUpdate.Enabled = Session("AllowUpdate_Proj")

        ' Both branches register under the same type and key. The startup script runs after the
        ' form's controls, so cmdGroup exists when it is set.
        If Session("AllowGroupToUse_Proj") = True Then
            ' For Group
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Controls", "<script language=Javascript>document.getElementById('cmdGroup').disabled = false;</script>")
        Else
            ' For Group
            Me.Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Controls", "<script language=Javascript>document.getElementById('cmdGroup').disabled = true;</script>")
        End If

        ' The server-side Enabled state is set as well as the client script above, so both the
        ' rendered attribute and the script agree on the flag.
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")


        ' Cloning creates a new project, so it is gated by the add-new permission rather than the
        ' update permission.
        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")
    End Sub


End Class
