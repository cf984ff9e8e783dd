' Shared helpers for web pages: shaping phone numbers and masked text boxes, and pushing the
' regional number settings to the browser. They also convert numbers between that format and the
' US format, and turn raw values into SQL literals for hand-built INSERT and UPDATE statements.
' The gs_decChar, gs_decGroupSep and gs_decCurrSym values drive both the client script and the
' server-side conversions, so the two sides use the same characters. The update and insert
' builders route GUIDs and dates through private literal builders whose syntax depends on the
' provider, with JET as the default.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Module mdlGProc

#Region "### Input Phone Number Formating"
    Public Function gf_FormatPhoneNumber2(ByVal pStrPhoneNumber As String, ByVal formatpassed As String) As String
        On Error Resume Next
        Dim start As Double
        If (formatpassed = "") Then
            Return pStrPhoneNumber
        End If
        If (pStrPhoneNumber Is Nothing Or pStrPhoneNumber = "") Then
            Return pStrPhoneNumber
        End If


        Dim subStr As String = pStrPhoneNumber
        Dim sFormatStr As String
        sFormatStr = ""
        Dim j, i As Integer
        j = 0
        start = 0

        ' Walks the format one character at a time: '(', ')', '-' and '.' are copied as they are,
        ' and any other format character consumes the next input character. For example,
        ' 5551234567 with (999)999-9999 gives (555)123-4567, and input beyond the format is
        ' dropped.
        For i = start To formatpassed.Length - 1
            ' Stops as soon as the input runs out and closes an opened parenthesis, so 555 with
            ' the same format returns (555).
            If j = subStr.Length Then
                If sFormatStr.IndexOf("(") > -1 And sFormatStr.IndexOf(")") = -1 Then
                    sFormatStr = sFormatStr + ")"
                End If
                Return sFormatStr
            End If

            ' A space or any other character outside these four is a placeholder, not a literal,
            ' so it takes an input character.
            Select Case formatpassed.Chars(i)
                Case "("
                    sFormatStr = sFormatStr + "("
                Case ")"
                    sFormatStr = sFormatStr + ")"
                Case "-"
                    sFormatStr = sFormatStr + "-"
                Case "."
                    sFormatStr = sFormatStr + "."
                Case Else
                    sFormatStr = sFormatStr + subStr.Chars(j)
                    j = j + 1
            End Select

        Next
        Return sFormatStr
    End Function
#End Region

#Region "### Mask input"
    '// Mask input
    Public Function gf_SetMaskAttributes(ByVal Cntrl As TextBox, ByVal MskFormate As String) As Boolean
        Dim Invalid As String = ""
        If (MskFormate = "" Or IsNothing(MskFormate)) Then Return False
        ' These checks run in order and the last match wins, so a mask holding both 9 and & is
        ' treated as &, and 999-??? as ?.
        If (MskFormate.Contains("9")) Then Invalid = "9"
        If (MskFormate.Contains("?")) Then Invalid = "?"
        If (MskFormate.Contains("&")) Then Invalid = "&"
        '//'Sets the event listeler for the text box
        Select Case Invalid
            Case "9"
                Cntrl.Attributes.Add("onkeypress", "javascript:return NumericPhoneOnly(event);")
            Case "?"
                Cntrl.Attributes.Add("onkeypress", "javascript:return AphabetsOnly(event);")
            Case "&"
                Cntrl.Attributes.Add("onkeypress", "javascript:return AlphaNumericPhoneOnly(event);")
        End Select

        ' The blur handler gets the raw mask and its kind. With no 9, ? or & the kind is empty and
        ' no keypress handler is attached.
        Cntrl.Attributes.Add("onblur", "javascript:return dFilter (event, this, '" + MskFormate + "','" + Invalid + "');")
        '// Sets the max length for the text box
        Cntrl.MaxLength = MskFormate.Trim.ToString().Length
        Return True
    End Function

    Public Function gf_chkMask(ByVal ModName As String, ByVal MskFld As String) As String

        Dim retstr As String
        Dim dr As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim sqlstmt As String = ""
        ' OleDb binds ? placeholders by position, so the two AddWithValue calls must stay in
        ' table-then-field order.
        sqlstmt = "SELECT cFieldMask FROM CustomLabel WHERE cTableName = ?  and cFieldName=?"
        ' Uses the connection stored in session under cnGlobal; it is neither opened nor closed
        ' here.
        cmd = New OleDb.OleDbCommand(sqlstmt, HttpContext.Current.Session("cnGlobal"))
        cmd.Parameters.AddWithValue("?", ModName & "")
        cmd.Parameters.AddWithValue("?", MskFld & "")

        Try

            dr = cmd.ExecuteReader

            If dr.HasRows Then
                ' Only the first row is read, and & "" turns a DBNull mask into an empty string.
                While dr.Read
                    retstr = dr("cFieldMask") & ""
                    Exit While
                End While
            Else
                retstr = ""
            End If

        Catch ex As Exception

        Finally
            ' The reader is closed and the command disposed whether or not the query failed.
            If dr IsNot Nothing Then dr.Close()
            dr = Nothing
            cmd.Dispose()
            cmd = Nothing
            sqlstmt = Nothing
        End Try

        Return retstr
    End Function
#End Region

#Region "### Global Routine for AddGlobalClientVar"
    Public Sub gp_AddGlobalClientVar(ByVal objPage As Page)
        Dim str As New System.Text.StringBuilder
        str.Append("<script type='text/javascript'> " + vbCrLf)
        str.AppendFormat("var decChar = '{0}';" + vbCrLf, gs_decChar)
        str.AppendFormat("var decGroupSep = '{0}';" + vbCrLf, gs_decGroupSep)
        str.AppendFormat("var decCurrSym = '{0}';" + vbCrLf, gs_decCurrSym)
        str.Append("</script>" + vbCrLf)
        ' Because the key and page type are fixed, a second call on the same page does not add the
        ' block again.
        objPage.ClientScript.RegisterClientScriptBlock(objPage.GetType, "gf_ConvertNumToUSDecimal", str.ToString)
    End Sub
#End Region

#Region "### Function to convert a global number format to US number format - used in number validation"
    'This function converts a global number to the US number formate
    Public Function gf_ConvertNumToUSDecimal(ByVal objNumValue As String)
        If objNumValue = "" Then
            Return ""
        Else
            ' The currency symbol and group separator are removed before the decimal character
            ' becomes '.', so a '.' group separator is never taken for a decimal point. With €, .
            ' and , as the settings, €1.234,50 becomes 1234.50.
            Return objNumValue.Replace(gs_decCurrSym, "").Replace(gs_decGroupSep, "").Replace(gs_decChar, ".")
        End If
    End Function
#End Region

#Region "### Function used to convert the database value (US Format) to Global number format"
    Public Function gf_ConvertUSNumToGlobalDecimal(ByVal objNumValue As String)
        If objNumValue = "" Then
            Return ""
        Else
            ' Only the decimal point changes, so 1234.50 becomes 1234,50 with a comma setting, and
            ' no group separators are added.
            Return objNumValue.Replace(".", gs_decChar)
        End If
    End Function
#End Region

#Region "*** SQL Update and Insert String Builders"
    Public Function gf_AppendSQLUpdateString(ByVal pFieldName As String, ByVal pValue As String, Optional ByVal pDataType As String = "String", Optional ByVal pDataProvider As String = "JET")
        Dim pstrvalue As String
        pstrvalue = ""
        pstrvalue = pValue

        ' pDataType is matched case-insensitively, and unknown types fall to the quoted-string
        ' branch.
        Select Case pDataType.ToLower
            Case "guid"
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    pstrvalue = gf_SqlGuidLiteral(pstrvalue, pDataProvider)
                End If

            Case "number"
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    Dim s As String
                    s = ""
                    ' The US text is rewritten with the regional decimal character, parsed by CDec
                    ' and converted back to US form. With a comma setting, 1234.5 becomes 1234,5,
                    ' then a Decimal, and comes out as 1234.5.
                    s = CDec(gf_ConvertUSNumToGlobalDecimal(pstrvalue))
                    If IsNumeric(s) Then
                        s = gf_ConvertNumToUSDecimal(s)
                        pstrvalue = "" & s & ""
                    Else
                        pstrvalue = ""
                        ' A non-numeric result returns an empty string without the field name.
                        Return pstrvalue
                    End If
                End If

            Case "currency"
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    ' Currency is parsed with the invariant culture and written with two decimals.
                    ' '#.00' drops a leading zero, so 0.5 becomes .50 and 1234.5 becomes 1234.50.
                    pstrvalue = Decimal.Parse(pstrvalue, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture).ToString("#.00", System.Globalization.CultureInfo.InvariantCulture)
                End If

            Case "date"
                ' A field named LastUpdated, in any letter case, gets the current UTC time from
                ' MakeUSDATE, whatever value was passed.
                If pFieldName.ToLower = "lastupdated" Then
                    pstrvalue = MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now), True)
                End If
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    pstrvalue = gf_SqlDateLiteral(pstrvalue, pDataProvider)
                End If

            Case Else
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    pstrvalue = gf_CleanString(pstrvalue)
                    pstrvalue = "'" & pstrvalue & "'"
                End If
        End Select

        ' The result has the form Field = literal, such as Name = 'Smith', or Amount = NULL for an
        ' empty value.
        pstrvalue = pFieldName & " = " & pstrvalue
        Return pstrvalue
    End Function


    Public Function gf_AppendSQLInsertString(ByVal pValue As String, Optional ByVal pDataType As String = "String", Optional ByVal pDataProvider As String = "JET")
        Dim pstrvalue As String
        pstrvalue = ""
        pstrvalue = pValue

        Select Case pDataType.ToLower
            Case "guid"
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    pstrvalue = gf_SqlGuidLiteral(pstrvalue, pDataProvider)
                End If
            Case "number"
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    Dim s As String
                    s = ""
                    s = CDec(gf_ConvertUSNumToGlobalDecimal(pstrvalue))
                    If IsNumeric(s) Then
                        s = gf_ConvertNumToUSDecimal(s)
                        pstrvalue = "" & s & ""
                    Else
                        ' Unlike the update builder, a non-numeric value does not return early,
                        ' but the result is still an empty string.
                        pstrvalue = ""
                    End If
                End If
            Case "currency"
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    pstrvalue = Decimal.Parse(pstrvalue, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture).ToString("#.00", System.Globalization.CultureInfo.InvariantCulture)
                End If
            Case "date", "date2"
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    If pDataType.ToLower = "date2" Then
                        ' date2 values are shifted from local time to UTC before quoting, while
                        ' plain date values are used as given.
                        pstrvalue = TimeZone.CurrentTimeZone.ToUniversalTime(pstrvalue)
                    End If
                    pstrvalue = gf_SqlDateLiteral(pstrvalue, pDataProvider)
                End If
            Case Else
                If pstrvalue = "" Then
                    pstrvalue = "NULL"
                Else
                    pstrvalue = gf_CleanString(pstrvalue)
                    pstrvalue = "'" & pstrvalue & "'"
                End If
        End Select

        Return pstrvalue
    End Function

    Private Function gf_SqlGuidLiteral(ByVal pValue As String, ByVal pDataProvider As String) As String
        ' The Guid constructor throws on malformed text, and the value is always written in the
        ' hyphenated 8-4-4-4-12 form.
        Dim g As New Guid(pValue.Trim())
        If pDataProvider = "JET" Then
            ' JET receives the ODBC guid escape, and other providers receive a quoted braced
            ' string.
            Return "{guid {" & g.ToString("D") & "}}"
        End If
        Return "'{" & g.ToString("D") & "}'"
    End Function

    Private Function gf_SqlDateLiteral(ByVal pValue As String, ByVal pDataProvider As String) As String
        If pDataProvider = "JET" Then
            ' A # inside the value would end the JET date literal early, so such a value is
            ' rejected with an ArgumentException.
            If pValue.IndexOf("#"c) >= 0 Then
                Throw New ArgumentException("Invalid date value.")
            End If
            Return "#" & pValue & "#"
        End If
        ' Other providers get a single-quoted string with embedded quotes doubled.
        Return "'" & pValue.Replace("'", "''") & "'"
    End Function
#End Region
End Module
