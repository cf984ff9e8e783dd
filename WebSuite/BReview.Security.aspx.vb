Imports System.Data.OleDb
Imports System.Collections.Generic
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.[Shared]
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Web.UI
Imports System.Web
Imports Jayrock.Json
Imports Jayrock.Json.Conversion
Imports System.Math

Partial Class BReview
    Inherits System.Web.UI.Page
#Region " DataLayer Implementation "

    '************************************************************************************************
    'Procedure:             Private fp_GetBRSecurity (DataLayer Version)
    'Description:           This routines assigns the BillQuick permission based on the users DARS permissions
    'Created:               11/20/08
    'Parameter List:        -(String) UID 
    'Return:                Nothing
    '************************************************************************************************
    Private Sub fp_GetBRSecurity(ByVal UID As String)
        ' Response.End stops the request here, so nothing after it runs for a user without access.
        If Session("MainSecurity_BR") = False Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        Dim mySecurity As Byte()
        Dim sSecurity As String
        Dim i As Short
        Dim j As Short
        ' Fourteen slots, 0 to 13; slot 13 is never read.
        ReDim mySecurity(13)

        'Set all the Permissions to True
        Session("AllowToUse_BR") = True
        ' Every permission starts allowed and is only cleared below when security is on and its
        ' flag is 0.
        Session("AllowUpdate_BR") = True
        Session("AllowToBill_BR") = True
        Session("ViewTD_BR") = True
        Session("AllowBillOtherMgrs_BR") = True
        Session("ViewExpDetails_BR") = True
        Session("UpdateMemo_BR") = True
        Session("AllowPrintProc_BR") = True
        Session("AllowPrint_BR") = True
        Session("ApplyRetainer_BR") = True
        Session("ApplyDiscount_BR") = True
        Session("AllowCreateDraftInv_BR") = True

        Session("giBR_SkipEmployeeControl") = True

        'Force Permissions to 1
        For i = 0 To 13
            ' Slots the settings string does not reach stay at 1, meaning allowed.
            mySecurity(i) = "1"
        Next

        If Session("gb_SecurityOn") = True Then
            'Get Users Security
            sSecurity = gf_GetSecuritySettings(4, UID, Session("cnGlobal"), True)

            'CHANGE INTO FRIENDLY LOOKING NAME
            ' 1 ALLOW TO USE
            ' 2 ALLOW TO UPDATE
            ' 3 ALLOW TO BILL
            ' 4 ALLOW UPDATING TIME AND DISBURSEMENTS
            ' 5 ALLOW TO BILL OTHERS MANAGERS WORK
            ' 6 VIEW EXP. DETAILS
            ' 7 UPDATE MEMOS
            ' 8 PRINT PROCESS
            ' 9 PRINT BILL
            '10 APPLY RETAINER
            '11 APPLY DISCOUNT
            '12 ALLOW TO CREATE DRAFT INVOICE

            sSecurity = sSecurity.Replace("||", "|1|")
            ' One Replace pass skips runs of empty fields; "0|||1" becomes "0|1||1" and the next
            ' pass makes "0|1|1|1". Empty fields count as allowed.
            sSecurity = sSecurity.Replace("||", "|1|")
            sSecurity = sSecurity.Replace("||", "|1|")
            If Left(sSecurity, 1) = "|" Then
                ' Drops both the first and the last character of the string.
                sSecurity = Mid(sSecurity, 2, sSecurity.Length - 2)
            End If

            ' Each flag is one character followed by a separator, so every second character is
            ' read; "1|0|1" gives slots 1, 0, 1.
            For i = 0 To Len(Trim(sSecurity)) - 1 Step 2
                Try
                    ' Reset to allowed first, so a character that cannot convert to Byte (the
                    ' catch below) leaves the slot at 1.
                    mySecurity(j) = "1"
                Catch
                End Try
                ' Flags beyond the 14 slots raise an index error that is swallowed, so extra flags
                ' are ignored.
                Try
                    mySecurity(j) = sSecurity.Substring(i, 1)
                Catch
                End Try
                j = j + 1
            Next

            If (mySecurity(0) = 0) Then Session("AllowToUse_BR") = False

            ' Ends the request before the remaining flags are applied.
            If Session("AllowToUse_BR") = False Then
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If


            ' Slot n holds item n+1 of the numbered list above.
            If (mySecurity(1) = 0) Then Session("AllowUpdate_BR") = False
            If (mySecurity(2) = 0) Then Session("AllowToBill_BR") = False
            If (mySecurity(3) = 0) Then Session("ViewTD_BR") = False
            If (mySecurity(4) = 0) Then Session("AllowBillOtherMgrs_BR") = False
            If (mySecurity(5) = 0) Then Session("ViewExpDetails_BR") = False
            If (mySecurity(6) = 0) Then Session("UpdateMemo_BR") = False
            If (mySecurity(7) = 0) Then Session("AllowPrintProc_BR") = False
            If (mySecurity(8) = 0) Then Session("AllowPrint_BR") = False
            If (mySecurity(9) = 0) Then Session("ApplyRetainer_BR") = False
            If (mySecurity(10) = 0) Then Session("ApplyDiscount_BR") = False
            If (mySecurity(11) = 0) Then Session("AllowCreateDraftInv_BR") = False

            ' Below 5 paid users, slot 12 is ignored and employee control is always skipped.
            If TimeLockRegLic.gvi_NumOfPaidUsers < 5 Then
                Session("giBR_SkipEmployeeControl") = True
            Else
                ' Any nonzero flag gives True.
                Session("giBR_SkipEmployeeControl") = CBool(mySecurity(12))
            End If
        End If
    End Sub

    '************************************************************************************************
    'Procedure:             Private fp_subGetCurMF (DataLayer Version)
    'Description:           This subroutine will return the multiplication factor needed to convert
    '                       an amount value to another amount value with a different currency unit.
    'Created:               11/20/08
    'Parameter List:
    '       ByVal guidCurID As String - this parameter will receive the ID value of the currency from the
    '                       DRP_Currency object.
    '       ByRef sngCurMultiplier - this byref parameter will receive the value of the multiplier needed
    '                       to convert amount values based on the guidCurID value.
    '       ByRef strCurFormat - this parameter will receive the formatting symbols needed to put them
    '                       into <span></span> elements.
    'Return:                None but byRef sngCurMultiplier and strDisplay
    '************************************************************************************************
    Private Sub fp_subGetCurMF(ByVal guidCurID As String, ByRef sngCurMultiplier As Single, ByRef strCurFormat As String)
        'Initialize variables
        Dim cmdGetCurMF As OleDbCommand
        Dim rdoGetCurMF As OleDbDataReader
        '------------------------------------------------------------------------------------
        'If the guidCurID is nothing then the default option of Entity is being selected
        '------------------------------------------------------------------------------------

        If guidCurID.ToString.Trim <> "" Then

            ' Parsing into a Guid puts only its hex-and-hyphen form into the SQL; a string that is
            ' not a GUID throws here.
            Dim guidCur As New Guid(guidCurID.ToString)
            ' With the SQL provider the braced GUID is quoted as a string; otherwise it is passed
            ' in bare braces.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                cmdGetCurMF = New OleDbCommand("SELECT CurrentMultiplier, CurrencySymbol, SeparatorChar, DecimalChar FROM CurrencyMultiplier WHERE CurrencyID = '{" & guidCur.ToString & "}'", Session("cnGlobal"))
            Else
                cmdGetCurMF = New OleDbCommand("SELECT CurrentMultiplier, CurrencySymbol, SeparatorChar, DecimalChar FROM CurrencyMultiplier WHERE CurrencyID = {" & guidCur.ToString & "}", Session("cnGlobal"))
            End If
            rdoGetCurMF = cmdGetCurMF.ExecuteReader()

            If rdoGetCurMF.HasRows = True Then

                Dim strDisplay As String = ""
                ' If several rows match, the last row read wins.
                While rdoGetCurMF.Read()
                    sngCurMultiplier = IIf(IsDBNull(rdoGetCurMF("CurrentMultiplier")), 1, rdoGetCurMF("CurrentMultiplier"))
                    ' Appending "" turns DBNull into "", so null and empty both fall back; a
                    ' symbol of "£" with null separator and decimal gives "£|,|.".
                    strDisplay = IIf(rdoGetCurMF("CurrencySymbol") & "" = "", "$", rdoGetCurMF("CurrencySymbol")) & "|"
                    strDisplay = strDisplay & IIf(rdoGetCurMF("SeparatorChar") & "" = "", ",", rdoGetCurMF("SeparatorChar")) & "|"
                    strDisplay = strDisplay & IIf(rdoGetCurMF("DecimalChar") & "" = "", ".", rdoGetCurMF("DecimalChar"))
                    strCurFormat = strDisplay
                End While

            Else
                sngCurMultiplier = 1
                strCurFormat = "$|,|."

            End If
            ' The shared session connection cannot run another command while this reader is open.
            rdoGetCurMF.Close()
        Else
            sngCurMultiplier = 1
            strCurFormat = "$|,|."
        End If

    End Sub

#End Region
End Class
