' Works out the next unused invoice number, lets the user rename the invoice selected in the
' review grid, and saves or restores the page's filter settings for the current user.
' ff_funGetNextInvNo takes the last number from session, steps the digits between braces and asks
' TransactionTable until a free value turns up. fp_UpdateInvNo reads the cached grid table from
' session and runs blank, unchanged, bill-flag, payment and duplicate checks before it updates the
' database and that cached row. Every outcome is reported through an alert script, with dynamic
' text passed through ff_JsStringEncode. Filter state is packed into one comma string by
' fp_SaveDisplaySettings and ff_GetSettingsPattern, and list selections are restored by
' gp_SetFilterSettings through fp_GridSelectSavedRows.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI.WebControls

#End Region

Partial Public Class InvReview
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region " Global Variables "
#End Region

    ''' <summary>
    ''' Returns the next free number in the same template as Session("LastInvNum"), or an empty
    ''' string when there is no "{...}" pair, the digits are not numeric or anything throws. For
    ''' example, "A{0099}B" first tries 100: it looks up both "A100B" and "A0100B" and, if neither
    ''' exists, returns "A{0100}B" with the braces kept.
    ''' </summary>
    Private Function ff_funGetNextInvNo() As String
        Dim sLastInv As String = String.Empty
        Dim strNextInvNo As String = String.Empty
        Dim blnExist As Boolean

        sLastInv = Session("LastInvNum")
        Dim tmpLast As String = sLastInv
        Dim pStart As Int32
        Dim pEnd As Int32
        Dim sPrefix As String
        Dim sMiddle As String
        Dim sSuffix As String

        Try
            ' A closing brace is searched for only after the first opening brace, and text before
            ' and after the pair is kept as prefix and suffix.
            pStart = tmpLast.IndexOf("{")
            If pStart >= 0 Then
                pEnd = tmpLast.IndexOf("}", pStart)
                If pEnd > 0 And (pEnd > pStart) Then
                    sPrefix = tmpLast.Substring(0, pStart)
                    sMiddle = tmpLast.Substring(pStart + 1, pEnd - pStart - 1)
                    ' Braces left inside the captured part are stripped so that Convert.ToInt64
                    ' sees only the digits.
                    sMiddle = Replace(sMiddle, "{", "")
                    sMiddle = Replace(sMiddle, "}", "")
                    sSuffix = tmpLast.Substring(pEnd + 1)
                    Dim nLength As Integer
                    Dim nInvoiceNumber As Long
                    Dim sNewInv As String
                    Dim sPadding As String
                    Dim sIndex As Integer
                    Dim i As Int16
                    Dim x As String
                    Dim y As String

                    ' The original digit count is fixed here, so every candidate in the loop is
                    ' padded back to this width.
                    nLength = sMiddle.Length
                    'START VALIDATION
                    Do
                        'Get the invoice number without any padding
                        nInvoiceNumber = System.Convert.ToInt64(sMiddle) + 1
                        'Convert to string for counting up the length
                        sMiddle = nInvoiceNumber.ToString
                        ' sMiddle now holds the unpadded number, so the next pass adds one to the
                        ' last candidate tried.
                        sPadding = ""
                        'Replace the ommited zero's
                        sIndex = nLength - sMiddle.Length
                        ' When the number has outgrown the width, sIndex is zero or negative and
                        ' no padding is added, so "{99}" becomes "{100}".
                        For i = 0 To sIndex - 1
                            sPadding = sPadding & "0"
                        Next
                        x = sPrefix & sMiddle & sSuffix
                        y = sPrefix & sPadding & sMiddle & sSuffix
                        'Check if the invoice number exist in the TransactionTable
                        Dim MySQL As String
                        ' Both the unpadded and the zero-padded forms are checked, so a number
                        ' stored either way counts as taken.
                        MySQL = "SELECT TransactionInvNum FROM TransactionTable WHERE TransactionInvNum ='" & Replace(x, "'", "''") & "' OR TransactionInvNum ='" & Replace(y, "'", "''") & "';"
                        sNewInv = mdlGProc.gf_ExecuteQueryScalar(MySQL, Session("cnGlobal"))
                        ' An empty scalar result is taken to mean that neither form exists, which
                        ' ends the loop.
                        If sNewInv = "" Then
                            blnExist = False
                            strNextInvNo = sPrefix & "{" & sPadding & sMiddle & "}" & sSuffix
                        Else
                            blnExist = True
                        End If
                    Loop While blnExist
                End If
            End If
            'Return the invoice number to the calling code
        Catch ex As Exception
        End Try

        Return (strNextInvNo.Trim())
    End Function

    ''' <summary>
    ''' Renames the invoice on the selected grid row. Each rejection shows an alert and puts the old
    ''' number back into the row's textbox.
    ''' </summary>
    Private Sub fp_UpdateInvNo()
        Dim dtIR As DataTable = Session("dtIR")
        Dim myrow As DataRow()

        Try
            If gridIR.SelectedIndex >= 0 Then
                ' The cached row is found through the grid's first cell matched against the
                ' table's "Row" column. myrow(0) is then used as though exactly one row matched.
                myrow = dtIR.Select("Row=" & gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)

                Dim sNewInvNo As String
                sNewInvNo = ff_GetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo").Trim

                If sNewInvNo = "" Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Invoice number cannot be blank.'); </script>")
                    fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", myrow(0).Item("Inv#"))
                    Exit Sub
                End If

                ' An unchanged number ends the method without any database work or message.
                If myrow(0).Item("Inv#") = sNewInvNo Then
                    myrow = Nothing
                    dtIR.Dispose()
                    Exit Sub
                End If

                ''CHECK IF THE INVOICE HAS BEEN PRINTED OR NOT
                ''Do not allow to change the invoice number on a printed invoice
                If myrow(0).Item("TransactionInvSendBill").ToString <> "Y" Then
                    ' The change is refused unless the row's TransactionInvSendBill value is "Y".
                    Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('You can not change invoice number on a printed invoice.'); </script>")
                    fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", myrow(0).Item("Inv#"))
                    Exit Sub
                End If
                ''ENDS

                'CHECK IF THE INVOICE HAS BEEN PAID OR NOT
                Dim sPayID As String
                Dim MySqlStr As String
                Dim sMsg As String
                Dim sTransID As String

                sTransID = myrow(0).Item("TransactionID")

                ' Any transaction that still carries the old number and has a non-null PayID
                ' blocks the rename.
                MySqlStr = "SELECT TransactionTable.TransactionID FROM TransactionTable "
                MySqlStr = MySqlStr & " WHERE ((TransactionTable.PayID Is Not Null) "
                MySqlStr = MySqlStr & " AND (TransactionTable.TransactionInvNum = '" & Replace(myrow(0).Item("Inv#").ToString, "'", "''") & "'));"

                sPayID = mdlGProc.gf_ExecuteQueryScalar(MySqlStr, Session("cnGlobal"))
                If sPayID <> "" Then
                    sMsg = "Invoice #:" & myrow(0).Item("Inv#") & " can not be changed because there are payment(s) "
                    sMsg = sMsg & "associated with this invoice."

                    Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & ff_JsStringEncode(sMsg) & "'); </script>")
                    fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", myrow(0).Item("Inv#"))
                    Exit Sub
                End If 'checking for payment(s)
                ''ENDS

                ''CHECK TO MAKE SURE THE NEW INVOICE NO. DOES NOT EXIST IN THE TRANSACTION TABLE
                If chkDraftInv.Checked Then
                    'First need to check to see if <> has been added to the invoice no. If not it needs to be added
                    If Left(sNewInvNo, 1) <> "<" Then
                        ' In draft mode the new number is wrapped in "<" and ">" unless the user
                        ' already typed them, so "123" becomes "<123>".
                        sNewInvNo = "<" & sNewInvNo
                    End If
                    If Right(sNewInvNo, 1) <> ">" Then
                        sNewInvNo = sNewInvNo & ">"
                    End If
                End If

                ' COUNT(*) is compared as text against "0". Any other result means the number is
                ' already in use.
                MySqlStr = "SELECT COUNT(*) FROM TransactionTable "
                MySqlStr = MySqlStr & " WHERE (TransactionTable.TransactionInvNum = '" & Replace(sNewInvNo, "'", "''") & "');"

                sPayID = mdlGProc.gf_ExecuteQueryScalar(MySqlStr, Session("cnGlobal"))
                If sPayID <> "0" Then
                    sMsg = "Invoice #:" & myrow(0).Item("Inv#") & " can not be changed because the new invoice number " & Trim(sNewInvNo)
                    sMsg = sMsg & " you are trying to assign is already in use."

                    Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & ff_JsStringEncode(sMsg) & "'); </script>")
                    fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", myrow(0).Item("Inv#"))
                    Exit Sub
                End If
                ''ENDS

                MySqlStr = "UPDATE TransactionTable "
                ' The WHERE clause matches on the old invoice number and not on TransactionID, so
                ' every transaction row that shares that number is renamed together.
                MySqlStr = MySqlStr & " SET TransactionTable.TransactionInvNum = '" & Replace(Trim(sNewInvNo), "'", "''") & "' "
                MySqlStr = MySqlStr & " WHERE TransactionTable.TransactionInvNum = '" & Replace(myrow(0).Item("Inv#").ToString, "'", "''") & "';"
                mdlGProc.gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), MySqlStr)

                ' The cached row is updated and the table is stored back in session, so the grid
                ' shows the new number without reloading from the database.
                myrow(0).BeginEdit()
                myrow(0).Item("Inv#") = Trim(sNewInvNo)
                myrow(0).EndEdit()

                Session("dtIR") = dtIR

                'Show the success msg
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Invoice number was changed successfully!'); </script>")
            Else
                ' Exceptions thrown inside this Try are reported to the user in an alert message.
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Nothing Selected.'); </script>")
            End If 'end of valid grid index
        Catch ex As Exception
            ' ex.Message is encoded so that quotes or markup in it cannot break the alert script.
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & ff_JsStringEncode("Invoice number could not be changed: " & ex.Message) & "'); </script>")
        Finally
            dtIR.Dispose()
            myrow = Nothing
        End Try
    End Sub

    Private Shared Function ff_JsStringEncode(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        If value Is Nothing Then Return String.Empty
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Finds the control with the given ID inside the grid row's template and returns its trimmed
    ''' text, or an empty string when the row has no control with that ID.
    ''' </summary>
    Private Function ff_GetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String) As String
        Dim objTextbox As TextBox

        'First find the control in the template column.
        If rowID < 7 Then
            objTextbox = CType(gridIR.Items(rowID).FindControl(controlName), TextBox)
        Else
            objTextbox = CType(gridIR.Items(rowID).FindControl(controlName), TextBox)
        End If

        'Now find value of the cell.
        If objTextbox IsNot Nothing Then
            Return objTextbox.Text.Trim
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Restores a checkbox, a list's selection and its summary textbox from saved values. The
    ''' summary is a count when more than one item is selected, one item's text when exactly one is
    ''' selected, and empty when none are.
    ''' </summary>
    Public Sub gp_SetFilterSettings(ByRef chk As CheckBox, ByRef lstBox As ListBox, ByRef txtBox As TextBox, ByVal chkVal As Boolean, ByVal lBoxSel As String, Optional ByVal SingleCol As Boolean = False)
        Dim nCount As Integer = 0
        Dim Idx As Int32
        Dim i As Int16

        chk.Checked = chkVal
        fp_GridSelectSavedRows(lstBox, lBoxSel)
        'First set text box values
        For i = 0 To lstBox.Items.Count - 1
            If lstBox.Items(i).Selected Then
                nCount += 1
                ' Idx ends up as the last selected index, and it is only used when exactly one
                ' item is selected.
                Idx = i
            End If
        Next
        If nCount > 1 Then
            txtBox.Text = nCount & " Items Selected"
        ElseIf nCount = 1 And SingleCol = False Then
            ' In multi-column mode the item text must contain ";. " because only the text before
            ' it is shown. Without that separator, IndexOf returns -1 and Substring throws.
            txtBox.Text = lstBox.Items(Idx).Text.Substring(0, lstBox.Items(Idx).Text.IndexOf(";. "))
        ElseIf nCount = 1 And SingleCol = True Then
            txtBox.Text = lstBox.Items(Idx).Text
        Else
            txtBox.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' MyList holds item indexes separated by pipes, such as "0|3|5", and each listed item is
    ''' selected. Selections that are already set are not cleared.
    ''' </summary>
    Friend Sub fp_GridSelectSavedRows(ByRef lstBox As ListBox, ByVal MyList As String)
        Dim MainStr() As String
        Dim j As Int16

        If MyList = "" Then
            Exit Sub
        End If
        ' A non-numeric or out-of-range index is skipped, and the remaining indexes are still
        ' applied.
        On Error Resume Next
        MainStr = Split(MyList, "|")
        For j = 0 To MainStr.Length - 1
            lstBox.Items(CInt(MainStr(j))).Selected = True
        Next

    End Sub

    ''' <summary>
    ''' Saves one comma-separated string under "IR_DisplaySettings" for the upper-cased user ID. It
    ''' holds six list patterns, each of which takes two comma fields, then the date dropdown
    ''' indexes and checkbox flags in a fixed order. The reader must use the same order. Any error
    ''' is ignored, and nothing is saved.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Dim sEmployeeID As String = Session("gs_UserID").ToUpper
        Dim sMainStr As String
        Dim sStr As String

        Try
            'Set the print invoice filter values
            sMainStr = ff_GetSettingsPattern(chkInv, lbInvNo)
            sStr = sMainStr
            sMainStr = ff_GetSettingsPattern(chkProj, lstMatch)
            sStr = sStr & "," & sMainStr
            sMainStr = ff_GetSettingsPattern(chkClient, lbClient)
            sStr = sStr & "," & sMainStr
            sMainStr = ff_GetSettingsPattern(chkCG, lbCG)
            sStr = sStr & "," & sMainStr
            sMainStr = ff_GetSettingsPattern(chkPG, lbPG)
            sStr = sStr & "," & sMainStr
            sMainStr = ff_GetSettingsPattern(chkPM, lbPM)
            sStr = sStr & "," & sMainStr

            sStr = sStr & "," & ddFromDay.SelectedIndex
            sStr = sStr & "," & ddFromMonth.SelectedIndex
            sStr = sStr & "," & ddFromYear.SelectedIndex
            sStr = sStr & "," & ddToDay.SelectedIndex
            sStr = sStr & "," & ddToMonth.SelectedIndex
            sStr = sStr & "," & ddToYear.SelectedIndex
            ' Converting a Boolean to Integer in VB gives -1 for True and 0 for False, so a
            ' checked box is stored as -1.
            sStr = sStr & "," & CType(chkISC.Checked, Integer)
            sStr = sStr & "," & CType(chkISO.Checked, Integer)
            sStr = sStr & "," & CType(chkUnprinted.Checked, Integer)
            sStr = sStr & "," & CType(chkPrinted.Checked, Integer)
            sStr = sStr & "," & CType(chkDraftInv.Checked, Integer)

            'Set the other filter values
            sStr = sStr & "," & ddRows.SelectedIndex
            sStr = sStr & "," & CType(chkFilters.Checked, Integer)

            sStr = sStr & "," & ddLFDay.SelectedIndex
            sStr = sStr & "," & ddLFMonth.SelectedIndex
            sStr = sStr & "," & ddLFYear.SelectedIndex
            sStr = sStr & "," & CType(chkLateFee.Checked, Integer)

            mdlGProc.gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_DisplaySettings", sStr, True, sEmployeeID)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Gives the checkbox flag, a comma, then the selected indexes separated by pipes. A checked
    ''' box with items 1 and 4 selected gives "-1,1|4". When nothing is selected, the result is
    ''' "0,N" whatever the checkbox state.
    ''' </summary>
    Private Function ff_GetSettingsPattern(ByRef chk As CheckBox, ByRef lstBox As ListBox) As String
        Dim nFlag As Boolean = False
        Dim sStr As String
        Dim j As Int16

        sStr = CType(chk.Checked, Integer)

        For j = 0 To lstBox.Items.Count - 1
            If lstBox.Items(j).Selected Then
                If nFlag = False Then sStr = sStr & ","
                sStr = sStr & j.ToString & "|"
                nFlag = True
            End If
        Next

        If nFlag Then
            ' This drops the trailing pipe left after the last index.
            ff_GetSettingsPattern = sStr.Substring(0, sStr.Length - 1)
        Else
            ff_GetSettingsPattern = "0,N"
        End If

    End Function

    ''' <summary>
    ''' Loads the user's saved sort fields for the employee, project and client lists into session
    ''' keys.
    ''' </summary>
    Private Sub fp_GetOtherSettings()
        Dim sEmployeeID As String = UCase(Session("gs_UserID"))

        Session("IR_EmployeeListSortField") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_EMP_SORTFLD", "EmployeeID", True, sEmployeeID)
        Session("IR_ProjectListSortField") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_PROJ_SORTFLD", "ProjectID", True, sEmployeeID)
        Session("IR_ClientListSortField") = mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_CLIENT_SORTFLD", "ClientID", True, sEmployeeID)
    End Sub

    ''' <summary>
    ''' Enables the action buttons and links from the session permission flags.
    ''' </summary>
    Private Sub fp_ImplementSecurity()
        cmdUpdateInvNo.Enabled = CType(Session("AllowUpdate_IR"), Boolean)
        lnkUpdateInvNo.Enabled = CType(Session("AllowUpdate_IR"), Boolean)
        cmdReverse.Enabled = CType(Session("AllowtoReverseInvs_IR"), Boolean)
        lnkReverse.Enabled = CType(Session("AllowtoReverseInvs_IR"), Boolean)
        cmdPrint.Enabled = CType(Session("AllowtoPrintPrevInvs_IR"), Boolean)
        lnkPrint.Enabled = CType(Session("AllowtoPrintPrevInvs_IR"), Boolean)
        cmdMemo.Enabled = CType(Session("AllowEditMemo_IR"), Boolean)
        lnkMemo.Enabled = CType(Session("AllowEditMemo_IR"), Boolean)
        ' This check runs after the AllowUpdate_IR assignments, so a false AllowChangeInvNum_IR
        ' disables invoice-number updates even when general updates are allowed.
        If Session("AllowChangeInvNum_IR") = False Then
            cmdUpdateInvNo.Enabled = CType(Session("AllowChangeInvNum_IR"), Boolean)
            lnkUpdateInvNo.Enabled = CType(Session("AllowChangeInvNum_IR"), Boolean)
        End If

    End Sub

End Class
