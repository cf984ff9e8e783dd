' Lets a user enter a company name, a license key and a registration key, check them, and store
' them. On the first load the page opens the shared connection held in the session, adds
' client-side button effects and help links, and fills in the company name from the Company table.
' The Validate and Save buttons, in both image and link form, go through ff_ValidateKeys, which
' returns "OK" or an error message. Save then writes session values, the Company row, the
' BQLicense row and the registration setting, and redirects to Session("ReturnURL"). Close goes
' back to that URL without saving.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web

Partial Public Class frmLicense
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup runs only on the first request, and the connection has to be opened before
        ' fp_GetData reads from it.
        If Page.IsPostBack = False Then
            mdlGProc.gp_cnGlobal(True)
            fp_ControlAttributes()
            fp_GetData()
        End If
    End Sub
    Protected Sub cmdValidate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdValidate.Click
        fp_ValidateClick()
    End Sub
    Protected Sub lnkValidate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkValidate.Click
        fp_ValidateClick()
    End Sub
    Protected Sub fp_ValidateClick()
        Dim ls_Msg As String

        ' Any result other than the exact string "OK" is shown to the user as the error text.
        ls_Msg = ff_ValidateKeys(txtCompName.Text.Trim, txtLicKey.Text.Trim, txtRegKey.Text.Trim)
        If ls_Msg <> "OK" Then
            lblMessage.Text = ls_Msg
        Else
            ' The license count and product type are read from the globals as they stand after the
            ' checks in ff_ValidateKeys.
            lblMessage.Text = "License and Registration Keys are Valid." & _
                "<BR>Total Licenses = " & gvi_NumOfPaidUsers & _
                "<BR> Product Type = " & gs_ProdFlavor
        End If

    End Sub
    Protected Function ff_ValidateKeys(ByVal pCompanyName As String, _
                                       ByVal pLicKey As String, _
                                       ByVal pRegKey As String) As String

        Dim li_Result As Integer = 1
        Dim lb_IsRegOK As Boolean

        ' The blank check returns before any licensing call is made. Because this uses Or rather
        ' than OrElse, all three trims are evaluated anyway.
        If pCompanyName.Trim = "" Or pLicKey.Trim = "" Or pRegKey.Trim = "" Then
            ff_ValidateKeys = "Company Name, License and Registration Keys cannot be blank"
            Exit Function
        End If
        ' A result of 0 means the license key passed, and any other value is reported as invalid.
        ' The registration key is checked only after the license key passes, so the message names
        ' the first key that failed.
        li_Result = gf_CheckLicensing(Session("CnGlobal"), pCompanyName, "WS08", _
        "BillQuick Web Suite 2008", "2008V900", pLicKey)
        If li_Result <> 0 Then
            ff_ValidateKeys = "Invalid License Key"
            Exit Function
        Else
            lb_IsRegOK = gf_IsRegKeyOK(pRegKey, pCompanyName, "WS08E", "2008V900")
            If Not lb_IsRegOK Then
                ff_ValidateKeys = "Invalid Registration Key"
                Exit Function
            End If
        End If
        ff_ValidateKeys = "OK"

    End Function
    Protected Sub fp_Save()
        Dim ls_Sql As String
        Dim ls_Msg As String

        ls_Msg = ff_ValidateKeys(txtCompName.Text.Trim, txtLicKey.Text.Trim, txtRegKey.Text.Trim)
        If ls_Msg <> "OK" Then
            lblMessage.Text = ls_Msg
        Else
            ' Copies product details into session keys before the database writes begin.
            Session("gvi_NumOfPaidWebUsers") = gvi_NumOfPaidUsers
            Session("gs_ProdFlavor") = gs_ProdFlavor
            Session("ProdCode") = gs_ProdCode
            Session("gs_ProdName") = gs_ProdName

            ls_Sql = "SELECT Count(*) FROM Company;"
            ' When Company has any rows, the UPDATE has no WHERE, so it sets CoName on every row.
            ' When the table is empty, one row is inserted instead.
            If CInt(gf_ExecuteQueryScalar(ls_Sql, Session("cnGlobal"))) > 0 Then
                ls_Sql = "UPDATE Company "
                ls_Sql = ls_Sql & "SET CoName = '" & gf_CleanString(txtCompName.Text.Trim) & "';"
            Else
                ls_Sql = "INSERT INTO Company(CoName) VALUES ('" & gf_CleanString(txtCompName.Text.Trim) & "');"
            End If

            ' If writing the company name fails, the error is ignored and the license and
            ' registration steps still run.
            Try
                gf_ExecuteQuery(Session("cnGlobal"), ls_Sql)

            Catch ex As Exception

            End Try

            ' Deleting and then inserting keeps one BQLicense row per product code. The delete
            ' uses Session("ProdCode"), which was just set from gs_ProdCode, so both statements
            ' target the same code.
            ls_Sql = "DELETE FROM BQLicense "
            ls_Sql = ls_Sql & "WHERE ProductCode = '" & Session("ProdCode") & "';"
            gf_ExecuteQuery(Session("cnGlobal"), ls_Sql)

            ls_Sql = "INSERT INTO BQLicense ("
            ls_Sql = ls_Sql & "ProductCode, LicKey, NumofUsers) VALUES("
            ' Doubling single quotes stops a quote inside the key from ending the SQL literal.
            ls_Sql = ls_Sql & "'" & gs_ProdCode & "','" & txtLicKey.Text.Trim.Replace("'", "''") & _
             "','" & gvi_NumOfPaidUsers & "');"
            gf_ExecuteQuery(Session("cnGlobal"), ls_Sql)

            ' The old registration row is removed before gf_WriteSettings stores the new key under
            ' the same parameter name.
            ls_Sql = "DELETE FROM BQSTable "
            ls_Sql = ls_Sql & "WHERE ParamName = 'WS2008_REGKEY';"
            gf_ExecuteQuery(Session("cnGlobal"), ls_Sql)

            gf_WriteSettings(Session("cnGlobal"), "WS2008_REGKEY", txtRegKey.Text.Trim, False, "")

            ' The redirect is reached only after every write has been issued.
            Response.Redirect(Session("ReturnURL"))
        End If
    End Sub
    Protected Sub fp_GetData()
        Dim lo_Command As OleDbCommand = Nothing
        Dim lo_DR As OleDbDataReader = Nothing
        Dim ls_Sql As String

        ls_Sql = "SELECT * FROM Company ;"
        Try
            lo_Command = New OleDb.OleDbCommand(ls_Sql, Session("cnGlobal"))
            lo_DR = lo_Command.ExecuteReader
            ' Exit While stops after the first record, and an empty table leaves the text box
            ' unchanged. Appending "" turns a DBNull into an empty string.
            While lo_DR.Read
                Session("CurrentDBCompanyName") = lo_DR.Item("CoName") & ""
                txtCompName.Text = lo_DR.Item("CoName") & ""
                Exit While
            End While

        Catch ex As Exception

        Finally
            ' The reader is closed whether or not the read succeeded, and the shared session
            ' connection is left open.
            If Not lo_DR Is Nothing AndAlso Not lo_DR.IsClosed Then
                lo_DR.Close()
            End If
        End Try

    End Sub
    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_Save()
    End Sub
    Protected Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_Save()
    End Sub
    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        ' Passing True ends the response right after the redirect.
        Response.Redirect(Session("ReturnURL"), True)
    End Sub
    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Response.Redirect(Session("ReturnURL"), True)

    End Sub
    Private Sub fp_ControlAttributes()

        ' Each image button switches to its "Glow" image on hover and back to the normal image
        ' when the mouse leaves, through client-side script functions.
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/HelpGlow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/Help.gif')")
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/CloseGlow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/Close.gif')")
        cmdValidate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/GroupsGlow.gif')")
        cmdValidate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/Groups.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'ImagesButton2007/SaveGlow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'ImagesButton2007/Save.gif')")

        ' Returning false stops the image button from posting back, so help opens on the client
        ' only.
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('../webihelp/licensing_and_registration.htm',true);return false;")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('../webihelp/licensing_and_registration.htm',true)")
    End Sub
End Class
