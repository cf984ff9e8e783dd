' Finishes the time-entry page's controls just before rendering. For a signed-in user who is not
' SUPERVISOR and lacks both giTERUDNUrTEs and gi_TEAllow_RUD_EmpMNGR, the employee box is pinned
' to the user's own ID and made read-only. The view-by index then decides which of the two text
' boxes holds the employee and which holds the project. Those two values are escaped and written
' into onclick scripts that open frmList.aspx in a popup, together with session flags. Session
' settings then show or hide the time and hour fields, and a cancel-all request clears the entry
' fields.
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.data.OleDb
Imports System.Drawing.Color
Imports Crystaldecisions.Shared
Imports Crystaldecisions.CrystalReports.Engine

Partial Public Class TC1_AJAX
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

        Dim theEmp = String.Empty
        Dim theProj = String.Empty


        ' An unset user ID compares equal to an empty string under VB's late-bound comparison, so
        ' the block is skipped. AndAlso keeps ToString from running on a missing value.
        If Session("gs_UserID") <> "" AndAlso Not Session("gs_UserID").ToString.ToUpper = "SUPERVISOR" Then

            If Session("giTERUDNUrTEs") = False Then
                If Not Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                    ' Views 0 and 2 put the employee or vendor in txtEmpProj and the project in
                    ' txtEmpProj2. View 1 swaps them, so the pinned ID must go into whichever box
                    ' holds the employee.
                    If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                        txtEmpProj.Text = Session("gs_UserID") : txtEmpProj.ReadOnly = True
                        txtEmpProj2.ReadOnly = False
                    Else
                        txtEmpProj2.Text = Session("gs_UserID") : txtEmpProj2.ReadOnly = True
                        txtEmpProj.ReadOnly = False
                    End If
                End If


            End If

            ' The flag is compared as the string "True". When it is set, the change handler runs
            ' again on every render, not only when the text really changes.
            If Not Session("UseProjectCtrl") Is Nothing Then
                If Session("UseProjectCtrl") = "True" Then
                    txtEmpProj_TextChanged(txtEmpProj, Nothing)

                End If
            End If
        End If


        ' This uses the same index-to-box mapping as above, so the lookup popups always receive
        ' the employee as cEID and the project as cPID, whichever side each is shown on.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then

            theEmp = txtEmpProj.Text : theProj = txtEmpProj2.Text


        Else

            theEmp = txtEmpProj2.Text : theProj = txtEmpProj.Text

        End If

        ' The value is percent-encoded first so it stays a single query value. It is then
        ' JavaScript-escaped so it cannot close the quoted script literal. Example: "A&B 1"
        ' becomes "A%26B%201".
        theEmp = HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(theEmp))
        theProj = HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(theProj))


        ' ReqObj in each popup URL equals the view-by index. txtBx and reqtextbxName tell the list
        ' page which box, 1 or 2, should receive the picked value.
        If (cmbViewBy.SelectedIndex = 0) Then
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0")
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"

            ' In every view, only the lookup beside the project box adds SkipEmployeeControl. Here
            ' that is lstcmbEmp2, in view 1 it is lstcmbEmp1, and in view 2 it is lstcmbEmp2.
            ' chkFilters.Checked is concatenated as True or False.
            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc1&txtBx=1&ReqObj=0&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & theEmp & "&CRul=True" & "&cPID=" & theProj & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc1&txtBx=2&ReqObj=0&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & theEmp & "&CRul=True" & "&cPID=" & theProj & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        ElseIf (cmbViewBy.SelectedIndex = 1) Then
            lblEmpProj.Text = Session("gs_Project_CusLabels_0")
            ' In view 1 the second box can hold either an employee or a vendor, so its label joins
            ' both captions.
            lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"


            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc1&txtBx=1&ReqObj=1&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & theEmp & "&CRul=True" & "&cPID=" & theProj & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc1&txtBx=2&ReqObj=1&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & theEmp & "&CRul=True" & "&cPID=" & theProj & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")


        ElseIf (cmbViewBy.SelectedIndex = 2) Then

            lblEmpProj.Text = Session("VNDRCustonLabel")
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"


            lstcmbEmp1.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc1&txtBx=1&ReqObj=2&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & theEmp & "&CRul=True" & "&cPID=" & theProj & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "' ,'List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")

            lstcmbEmp2.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc1&txtBx=2&ReqObj=2&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & theEmp & "&CRul=True" & "&cPID=" & theProj & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        End If


        ' The activity lookup is built the same way for any view, with txtBx=3 and ReqObj taken
        ' straight from the selected index.
        lstActivity.Attributes.Add("onclick", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc1&txtBx=3&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & theEmp & "&CRul=True" & "&cPID=" & theProj & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtActivity&flts=" & chkFilters.Checked & "&SkipEmployeeControl=" & Session("giTE_SkipEmployeeControl") & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=580,scrollbars=1,resizable=0')")

        If Session("SHOW_START_STOP") = True Then
            ddStartTime.Visible = True
            ddStopTime.Visible = True
            Label1.Visible = True
            Label2.Visible = True
        Else
            ddStartTime.Visible = False
            ddStopTime.Visible = False
            Label1.Visible = False
            Label2.Visible = False
        End If

        If Session("ShowAHrs") = False Then
            txtaHours.Visible = False
            lblaHours.Visible = False
        Else
            txtaHours.Visible = True
            lblaHours.Visible = True
        End If
        If Session("ShowBHrs") = False Then
            txtTEHours.Visible = False
            lblTEHours.Visible = False
        Else
            txtTEHours.Visible = True
            lblTEHours.Visible = True
        End If

        ' This runs after the start/stop block so that a visible ImgCover hides the time labels
        ' even when SHOW_START_STOP turned them on.
        If ImgCover.Visible = True Then
            Label1.Visible = False
            Label2.Visible = False
        End If


        ' Nothing happens here unless _RequestingControl is set.
        If Not _RequestingControl Is Nothing Then

            ' IDs are upper-cased, so cmdCancelAll and lnkCancelAll match whatever their casing.
            If _RequestingControl.ID.ToString.ToUpper = "CMDCANCELALL" Or _RequestingControl.ID.ToString.ToUpper = "LNKCANCELALL" Then
                Label1.Visible = False
                Label2.Visible = False
                Session("NewEntry") = False
                ' In views 0 and 2 the project name is cleared along with the project box. In view
                ' 1 only txtEmpProj2, the employee side, is cleared, and the project box keeps its
                ' value.
                If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                    txtProjectName.Text = String.Empty
                    txtEmpProj2.Text = String.Empty
                Else
                    txtEmpProj2.Text = String.Empty
                End If
                txtTEBillRate.Text = String.Empty
                txtTECostRate.Text = String.Empty
                txtTEDescription.Text = String.Empty
                txtTEMemo.Text = String.Empty
                txtTETax1.Text = String.Empty
                txtTETax2.Text = String.Empty
                txtTETax3.Text = String.Empty
                txtActivity.Text = String.Empty

            End If
        End If

    End Sub

End Class
