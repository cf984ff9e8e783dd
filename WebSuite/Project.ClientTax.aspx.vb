' Copies the looked-up client's tax-exempt, joint-invoice and email-invoice flags into the page's
' checkboxes, or shows a browser alert when the client ID is not found.
Imports System
Imports System.Web
Imports System.Web.Mail
Imports Microsoft.VisualBasic
Imports WebSuite.mdlGlobals
Imports WebSuite.mdlGProc
Imports System.Data
Imports System.Data.OleDb
Imports WebSuite.clsUserRights
Imports WebSuite.clsUserInfo

Partial Public Class Project
    Inherits System.Web.UI.Page

    Private Sub fp_UseClientTaxExp()
        Dim sSQL As String
        sSQL = "SELECT NoTax,Joint_Invoice,Email_Invoice "
        ' The ID is trimmed and its single quotes doubled so it can sit inside the quoted SQL
        ' literal.
        sSQL = sSQL & "FROM Client WHERE ClientID = '" & Replace(Trim(txtClientAjax.Text), "'", "''") & "';"

        Dim odrGetRec As DataTable
        odrGetRec = New DataTable
        odrGetRec = gf_GetDataTable(CType(Session.Item("cnGlobal"), OleDbConnection), sSQL, 1, 10, 10, True)

        If odrGetRec.Rows.Count > 0 Then

            ' A checked box is left as it is, so these three blocks can only switch flags on,
            ' never clear them; for example, a checked Tax Exempt box stays checked when NoTax is
            ' false.
            If chkTaxExempted.Checked = True Then
                'do nothing
            Else
                chkTaxExempted.Checked = odrGetRec.Rows(0).Item("NoTax")
            End If

            If chkJoint_Invoice.Checked = True Then
                'do nothing
            Else
                chkJoint_Invoice.Checked = odrGetRec.Rows(0).Item("Joint_Invoice")
            End If

            If chkEmail_Invoice.Checked = True Then
                'do nothing
            Else
                chkEmail_Invoice.Checked = odrGetRec.Rows(0).Item("Email_Invoice")
            End If
        Else
            ' The script is keyed by the Project type and "Alert Message", so the alert is
            ' registered only once per request.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", _
            "<script language=Javascript> alert('" & "Client ID does not Exist in database." & "' ); </script>")
        End If


    End Sub


End Class
