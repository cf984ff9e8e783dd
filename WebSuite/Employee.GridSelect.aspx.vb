' Selecting a row in the employee grid switches the page to edit mode for that record. Buttons and
' links are enabled from permission flags held in session, the selected ID is read from the row
' and passed on, session state is filled, and the ID box is locked.
Imports System
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRARARA.DNN.Modules.BQWebSuite2008.HTML
Imports System.Web.Mail.SmtpMail
Imports System.Web.HttpServerUtility
Imports System.Drawing

Partial Public Class Employee_Employee
    Inherits System.Web.UI.Page


#Region "Event Handler"

    Private Sub gridEmp_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gridEmp.SelectedIndexChanged

        ' Session values are Objects converted implicitly to Boolean, so a missing flag (Nothing)
        ' disables the control.
        cmdDelete.Enabled = Session("AllowDelete_Emp")
        lnkDelete.Enabled = Session("AllowDelete_Emp")
        cmdClone.Enabled = Session("AllowAddNew_Emp")
        lnkClone.Enabled = Session("AllowAddNew_Emp")
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        cmdGroup.Enabled = Session("AllowGroupToUse_Emp")
        lnkGroup.Enabled = Session("AllowGroupToUse_Emp")
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = True
        lnkUpdate.Enabled = True
        ' This overrides the True set just above, so only the update permission decides.
        cmdUpdate.Enabled = Session("AllowUpdate_Emp")
        lnkUpdate.Enabled = Session("AllowUpdate_Emp")
        cmdNew.Enabled = Session("AllowAddNew_Emp")
        lnkNew.Enabled = Session("AllowAddNew_Emp")

        ' Cells(1) is the row's second column, holding the employee ID.
        Dim oValue As String = gridEmp.SelectedItem.Cells(1).Text
        fp_ProcessSessionVariables(True, True, oValue)
        Session("txtEmpID") = oValue
        ' Read after the call above, so these store whatever the text boxes hold once it returns.
        Session("txtEmpFName") = txtEmpFName.Text
        Session("txtEmpManager") = txtMangr.Text
        Session("EmpMode") = "Edit"
        ' Greyed and disabled so the ID of an existing record can't be edited.
        txtEmpID.Enabled = False
        txtEmpID.BackColor = Color.LightGray

    End Sub


#End Region

End Class 'Employee_Employee
