' Handles the invoice review grid's late-fee, memo and column-chooser actions, and sets the page's
' permission flags. The late-fee handler edits the selected row of the DataTable cached in
' Session("dtIR"). It shows the new fee in grid column 9 and, when chkLateFee is checked, writes
' it to TransactionTable. ff_CalcLateFee computes that figure using the date picked in the day,
' month and year dropdowns. fp_GetIRSecurity stores one Session flag per action and ends the
' response when main or read access is denied.
Imports System.Data.OleDb
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource

Partial Public Class InvReview
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Recalculates the selected invoice's late fee as of the chosen apply date and can save it;
    ''' any failure rolls back the row edit and the grid cell, then alerts the user.
    ''' </summary>
    Private Sub lnkCalLateFee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles lnkCalLateFee.Click
        If gridIR.SelectedIndex < 0 Then Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Select at least one row'); </script>") : Exit Sub
        Dim dt As DataTable
        dt = Session("dtIR")
        Dim dr As DataRow()
        ' The grid's first cell holds the key matched against the cached table's Row column; if
        ' nothing matches, dr is empty and dr(0) below throws into the Catch.
        dr = dt.Select("Row=" & gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
        ' Kept so the Catch can put the displayed fee back.
        Dim sOldFeeText As String = gridIR.Items(gridIR.SelectedIndex).Cells(9).Text
        Try
            dr(0).BeginEdit()
            Dim ApplyDate As String
            ApplyDate = gf_ConvertDateToString(ddLFDay.SelectedValue, ddLFMonth.SelectedValue, ddLFYear.SelectedValue)
            ' Balances of 0.009 or less count as paid and get no fee.
            If CDbl(dr(0).Item("Balance")) > 0.009 Then
                If dr(0).Item("ProjectIRateDays") <> "" And dr(0).Item("ProjectIRate") <> "" Then
                    ' The fee is computed on the Amount column as of the apply date, then reduced
                    ' by LateFeeRecd, so the cell shows what is still owed; a fee of 100 with 30
                    ' received shows 70.
                    dr(0).Item("Late Fee") = ff_CalcLateFee(dr(0).Item("Amount"), dr(0).Item("ProjectIRateDays"), dr(0).Item("ProjectIRate"), dr(0).Item("Date"), True)
                    dr(0).Item("Late Fee") = CDec(dr(0).Item("Late Fee")) - CDec(dr(0).Item("LateFeeRecd"))
                    dr(0).Item("Late Fee") = FormatNumber(dr(0).Item("Late Fee"), Session("No_Decimals"))
                Else
                    dr(0).Item("Late Fee") = "0"
                End If
            Else
                dr(0).Item("Late Fee") = "0"
            End If
            gridIR.Items(gridIR.SelectedIndex).Cells(9).Text = FormatCurrency(dr(0).Item("Late Fee").ToString, Session("No_Decimals"))

            If chkLateFee.Checked = True Then
                Dim SqlStr As String
                If dr(0).Item("Project ID") <> "JOINT INV" Then
                    ' Only unpaid transaction rows of the invoice (PayID IS NULL) get the fee and
                    ' apply date.
                    SqlStr = "UPDATE TransactionTable SET LateFeeAmt=" & CDec(dr(0).Item("Late Fee")) & ", LateFeeDate='" & CDate(ApplyDate) & "' " & _
                    "WHERE ProjectID ='" & dr(0).Item("Project ID").ToString.Replace("'", "''") & "' AND TransactionInvNum = '" & dr(0).Item("Inv#").ToString.Replace("'", "''") & "' AND PayID IS NULL;"
                Else
                    ' For joint invoices the UPDATE matches on the first "|"-separated part of
                    ' ProjIDJoint instead of Project ID, and only touches rows with
                    ' TransactionJointInv = -1.
                    Dim sMainProj As String() = Split(dr(0).Item("ProjIDJoint"), "|")
                    SqlStr = "UPDATE TransactionTable SET LateFeeAmt=" & CDec(dr(0).Item("Late Fee")) & ", LateFeeDate='" & CDate(ApplyDate) & "' " & _
                    "WHERE ProjectID ='" & sMainProj(0).Replace("'", "''") & "' AND TransactionInvNum = '" & dr(0).Item("Inv#").ToString.Replace("'", "''") & "' AND PayID IS NULL AND TransactionJointInv = -1;"
                End If
                gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), SqlStr)
            End If

            dr(0).EndEdit()
            ' Writing the edited table back keeps the recalculated fee for later postbacks.
            Session("dtIR") = dt
        Catch
            If dr.Length > 0 Then dr(0).CancelEdit()
            gridIR.Items(gridIR.SelectedIndex).Cells(9).Text = sOldFeeText
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Late fee could not be calculated or saved'); </script>")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the late fee as text, or "0" when the invoice is not past the allowed number of
    ''' days.
    ''' </summary>
    Private Function ff_CalcLateFee(ByVal balance As String, ByVal iratedays As String, ByVal irate As String, _
    ByVal invdate As Date, Optional ByVal UseApplyDate As Boolean = False) As String
        Dim ApplyDate As String
        Dim LADays As Integer
        ' With UseApplyDate, lateness is measured up to the date picked in the dropdowns;
        ' otherwise it is measured up to today.
        If UseApplyDate = True Then
            ApplyDate = gf_ConvertDateToString(ddLFDay.SelectedValue, ddLFMonth.SelectedValue, ddLFYear.SelectedValue)
            LADays = DateDiff("d", invdate, CDate(ApplyDate))
        Else
            LADays = DateDiff("d", invdate, Now)
        End If
        ' The comparison is strict, so an invoice exactly iratedays old pays nothing; once past
        ' that, the fee covers every day since the invoice date, not only the days beyond the
        ' limit.
        If LADays > CDbl(iratedays) Then
            Dim Latefee As Double
            ' Example: an amount of 1000, 40 days late and an irate of 1.5 give 1000 * 60 / 3000 =
            ' 20.
            Latefee = CStr(balance * (LADays * CDbl(irate)) / 3000)
            Return Latefee
        Else
            Return "0"
        End If

    End Function

#Region " Security Procedures "

    ''' <summary>
    ''' Sets each _IR permission flag in Session, starting all at True and clearing them from the
    ''' user's security string when security is on.
    ''' </summary>
    Private Sub fp_GetIRSecurity(ByVal UID As String)
        If Session("MainSecurity_IR") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>" & _
            "You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            ' Response.End stops the request here, so the rest of the page never runs for a user
            ' without access.
            Response.End()
        End If

        Dim strSecurity(12) As Byte
        Session("AllowRead_IR") = True
        Session("AllowUpdate_IR") = True
        Session("AllowtoReverseInvs_IR") = True
        Session("AllowtoPrintPrevInvs_IR") = True
        Session("AllowEditMemo_IR") = True
        Session("AllowRUDAllEmpData_IR") = True
        Session("AllowEmailInvoices_IR") = True
        Session("AllowPrintStatements_IR") = True
        Session("AllowChangeInvNum_IR") = True
        Session("giIR_SkipEmployeeControl") = True

        ' Assigning "1" stores byte 1, so all 13 slots start as allowed.
        For i As Int16 = 0 To 12
            strSecurity(i) = "1"
        Next

        If Session("gb_SecurityOn") = True Then
            Dim strEmpSecurity As String
            strEmpSecurity = gf_GetSecuritySettings(13, UID, Session("cnGlobal"), True)
            ' Empty fields between pipes become "1" (allowed); the replace is repeated because a
            ' single pass leaves every second empty field in a run unfilled.
            strEmpSecurity = strEmpSecurity.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")
            If Left(strEmpSecurity, 1) = "|" Then
                ' A leading pipe means both the first and last characters are dropped; "|1|0||1|"
                ' becomes "|1|0|1|1|" and then "1|0|1|1".
                strEmpSecurity = Mid(strEmpSecurity, 2, strEmpSecurity.Length - 2)
            End If

            Dim iIndex1, iIndex2, iIndex3 As Int16
            iIndex1 = 0
            iIndex2 = Len(Trim(strEmpSecurity)) - 1
            ' Reads every second character, so each field must be one digit; the example above
            ' gives slots 0 to 3 as 1, 0, 1, 1.
            For iIndex1 = 0 To iIndex2 Step 2
                Try
                    ' Presetting the slot means a character that can't convert to a byte leaves it
                    ' allowed; both Try blocks also swallow the index error once more than 13
                    ' fields are read.
                    strSecurity(iIndex3) = "1"
                Catch
                End Try
                Try
                    strSecurity(iIndex3) = strEmpSecurity.Substring(iIndex1, 1)
                Catch
                End Try
                iIndex3 += 1
            Next

            If strSecurity(0) = 0 Then
                Session("AllowRead_IR") = False
            End If

            If Session("AllowRead_IR") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>" & _
                "You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If

            If strSecurity(1) = 0 Then
                Session("AllowUpdate_IR") = False
            End If
            If strSecurity(2) = 0 Then
                Session("AllowtoReverseInvs_IR") = False
            End If
            If strSecurity(3) = 0 Then
                Session("AllowtoPrintPrevInvs_IR") = False
            End If
            If strSecurity(4) = 0 Then
                Session("AllowEditMemo_IR") = False
            End If
            If strSecurity(5) = 0 Then
                Session("AllowRUDAllEmpData_IR") = False
            End If
            If strSecurity(6) = 0 Then
                Session("AllowEmailInvoices_IR") = False
            End If
            If strSecurity(7) = 0 Then
                Session("AllowPrintStatements_IR") = False
            End If
            If strSecurity(8) = 0 Then
                Session("AllowChangeInvNum_IR") = False
            End If
            ' With fewer than 5 paid users, employee control is always skipped; otherwise slot 11
            ' decides, with 0 giving False and any other digit True.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giIR_SkipEmployeeControl") = True
            Else
                Session("giIR_SkipEmployeeControl") = CBool(strSecurity(11))
            End If
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Opens the memo only when an invoice is selected, by registering a script block that calls
    ''' ShowMemo in the browser.
    ''' </summary>
    Protected Sub cmdMemo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) _
    Handles cmdMemo.Click
        If gridIR.SelectedIndex < 0 Then Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('No invoice selected'); </script>") : Exit Sub
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript>ShowMemo(); </script>")
    End Sub

    ''' <summary>
    ''' Same behaviour as cmdMemo_Click, for the link control.
    ''' </summary>
    Protected Sub lnkMemo_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles lnkMemo.Click
        If gridIR.SelectedIndex < 0 Then Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('No invoice selected'); </script>") : Exit Sub
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript>ShowMemo(); </script>")
    End Sub

    Protected Sub lnkColChooser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles lnkColChooser.Click
        ' Saved first so the present layout is stored before the chooser opens.
        fp_SaveDisplaySettings()
        ' The header texts of columns 0, 2 and 17 are passed as one "|"-joined string.
        gp_OpenColumnChooser(gridIR, Session, Page, "IR", gridIR.Columns(0).HeaderText & "|" & _
        gridIR.Columns(2).HeaderText & "|" & gridIR.Columns(17).HeaderText)
    End Sub

End Class
