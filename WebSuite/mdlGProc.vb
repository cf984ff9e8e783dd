Imports System.Data.OleDb
Imports System.Web
Imports System.Security.Cryptography
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports

Partial Public Module mdlGProc

    Public gb_CheckEmpty As Boolean = False

    Public gs_lastDraftInvNum, gs_LastInvNum As String
    Public gs_LastProjectID As String = ""
    Public gi_AutoProjectID As Int16 = 0
    ''' <summary>
    ''' Module fields are Shared, so every request and session in the process sees one copy.
    ''' gp_SetDecFormat overwrites gs_DecimalPlaces, gs_NumberFormat, gs_CurrencyFormat and
    ''' gs_BQNumberFormatInfo from the database setting and the current culture.
    ''' </summary>
    Public gs_DecimalPlaces As Integer
    Public gs_NumberFormat, gs_CurrencyFormat As String
    Public gs_BQNumberFormatInfo As System.Globalization.NumberFormatInfo

    Public gs_decChar, gs_decGroupSep, gs_decCurrSym As String
    ''' <summary>
    ''' gs_DecimalSeperator is written by both gs_InitializeGlobilization and gp_SetDecFormat from
    ''' different culture properties, so its value depends on which of them ran last.
    ''' </summary>
    Public QBIncomeAccount, QBExpenseAccount, gs_DecimalSeperator, gs_DateSeparator As String

    Public AutoProjectID As Boolean = False

    ''' <summary>
    ''' Copies the current thread culture's date separator and currency symbols into the shared
    ''' fields. A later call from a thread with another culture replaces the values for everyone.
    ''' </summary>
    Sub gs_InitializeGlobilization()

        gs_DateSeparator = System.Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator

        gs_DecimalSeperator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator

        gs_decChar = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        gs_decGroupSep = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        gs_decCurrSym = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

    End Sub

    ''' <summary>
    ''' Joins the three parts in the culture's day/month order without padding or checking them.
    ''' With separator "/" and pattern "d/MM/yyyy", the parts 5, 3 and the year give "5/3/year". For
    ''' any other pattern, such as "M/d/yyyy", they give "3/5/year".
    ''' </summary>
    Public Function gf_ConvertDateToString(ByVal pddDay As String, ByVal pddMonth As String, ByVal pddYear As String) As String


        Dim strSep As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator

        Dim lstr_dtFormat As String = "d" & strSep & "MM" & strSep & "yyyy"

        Dim lstr_dtFormat2 As String = "dd" & strSep & "MM" & strSep & "yyyy"
        Dim lstr_dtFormat3 As String = "d" & strSep & "M" & strSep & "yyyy"

        ' Only these three day-first patterns are recognised. Any other pattern, including
        ' "yyyy/MM/dd" or "dd/MM/yy", takes the month-first branch.
        If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = lstr_dtFormat Or System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = lstr_dtFormat2 Or System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = lstr_dtFormat3 Then

            Return pddDay & strSep & pddMonth & strSep & pddYear
        Else

            Return pddMonth & strSep & pddDay & strSep & pddYear
        End If

    End Function

    ''' <summary>
    ''' Returns True only when a "{" is followed later by a "}" and the text between them parses as
    ''' a Long. "INV-{00042}" gives True. "INV-{A1}", "INV-{}" and "INV-42" give False.
    ''' </summary>
    Public Function gp_IsInvoiceNumValid(ByVal strText As String) As Boolean

        ' An empty string, or Nothing (which VB compares equal to ""), runs no Return and so
        ' yields the Boolean default, False.
        If strText = "" Then

        Else
            Dim bl As Boolean = True

            Try
                If strText.IndexOf("{") < 0 Then
                    bl = False
                    GoTo m1
                End If
                ' The search for "}" starts after the first "{", so a brace that comes earlier is
                ' ignored. For "}{5}" the text between the braces is "5", which gives True.
                If strText.IndexOf("}", strText.IndexOf("{") + 1) = -1 Then
                    bl = False
                    GoTo m1
                End If

                ' Takes the characters strictly between the first "{" and the next "}". For "{}"
                ' this is an empty string, which Long.Parse rejects.
                strText = strText.Substring(strText.IndexOf("{") + 1, strText.IndexOf("}", strText.IndexOf("{") + 1) - strText.IndexOf("{") - 1)

                ' The parsed value is not kept. Only the exception matters: text that is not a
                ' number, or a number beyond the Long range, lands in the Catch and gives False.
                Dim l As Long = Long.Parse(strText)


            Catch ex As Exception
                bl = False
            End Try

m1:
            Return bl

        End If


    End Function

    ''' <summary>
    ''' Returns, through its ByRef arguments, the currency multiplier and a "symbol|group|decimal"
    ''' format string. It reads them from the session's "cnGlobal" connection. That connection must
    ''' already be open, because nothing here opens it before ExecuteReader.
    ''' </summary>
    Sub gp_subGetCurMF(ByVal strCurID As String, ByRef sngCurMultiplier As Single, ByRef strCurFormat As String)

        Dim lcmdGeneral As OleDbCommand

        ' Concatenating with "" turns Nothing into "", so a null or empty ID gets multiplier 1 and
        ' the culture's own currency characters.
        If String.Concat(strCurID, "") = "" Then
            sngCurMultiplier = 1
            strCurFormat = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol & "|" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator & "|" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
            Exit Sub
        End If

        ' CurrencyID is matched in its braced text form, and quotes in the ID are doubled inside
        ' the literal.
        lcmdGeneral = New OleDbCommand("SELECT CurrentMultiplier, CurrencySymbol, SeparatorChar, DecimalChar FROM CurrencyMultiplier WHERE CurrencyID = '{" & Replace(strCurID, "'", "''") & "}'", HttpContext.Current.Session("cnGlobal"))

        Dim lrstGetMF As OleDbDataReader = lcmdGeneral.ExecuteReader()

        If lrstGetMF.HasRows Then

            Dim strTmp As String = ""
            ' When several rows match, each one overwrites both outputs, so the last row read
            ' wins.
            While lrstGetMF.Read
                sngCurMultiplier = IIf(IsDBNull(lrstGetMF("CurrentMultiplier")), 1, lrstGetMF("CurrentMultiplier"))
                ' Each part falls back to the culture when the column is null or empty, because
                ' DBNull & "" gives "". Under en-US, a row with symbol "kr", a null separator and
                ' decimal "," gives "kr|,|,".
                strTmp = IIf(lrstGetMF("CurrencySymbol") & "" = "", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, lrstGetMF("CurrencySymbol")) & "|"
                strTmp = strTmp & IIf(lrstGetMF("SeparatorChar") & "" = "", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator, lrstGetMF("SeparatorChar")) & "|"
                strTmp = strTmp & IIf(lrstGetMF("DecimalChar") & "" = "", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator, lrstGetMF("DecimalChar"))

                strCurFormat = strTmp
            End While
        Else
            sngCurMultiplier = 1
            strCurFormat = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol & "|" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator & "|" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        End If

        lrstGetMF.Close()

    End Sub

    ''' <summary>
    ''' Trims the input, maps the list placeholder "_Add New ..." to "", and removes single quotes
    ''' rather than doubling them as gf_CleanString does. " O'Neil " becomes "ONeil", and Nothing
    ''' becomes "".
    ''' </summary>
    Function gf_CleanString2(ByVal strInput As String) As String

        If strInput Is Nothing Then strInput = ""

        If strInput.Trim() = "" Then Return ""

        Try
            strInput = strInput.Trim()
            If strInput = "_Add New ..." Then
                strInput = ""
            Else
                strInput = strInput.Replace("'", "")
            End If
            Return strInput
        Catch ex As Exception
            Return strInput
        End Try

    End Function

    Sub gp_SetDecFormat()
        Dim sDecPlaces As String

        ' gf_ExecuteQueryScalar returns "" for a missing row, a null value or a failed query. All
        ' of these fall back to the culture's currency digits.
        sDecPlaces = gf_ExecuteQueryScalar("SELECT ParamValue from BQSTable where ParamName = 'MISC_DECIMAL_PLACES'", HttpContext.Current.Session("cnGlobal"))

        If sDecPlaces = "" Then
            gs_DecimalPlaces = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalDigits
        Else
            ' A non-numeric setting makes Convert.ToInt16 throw FormatException, which is not
            ' caught here.
            gs_DecimalPlaces = Convert.ToInt16(sDecPlaces)
        End If

        Dim sDecChar As String
        sDecChar = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        gs_DecimalSeperator = sDecChar

        ' The format is "0" plus the decimal separator plus one "0" per decimal place. With "."
        ' and 2 places it is "0.00", and gs_CurrencyFormat under en-US becomes "$0.00". With 0
        ' places the loop does not run and the format is "0.".
        Dim sNumFmt As String = "0" & sDecChar


        For ncount As Int16 = 0 To gs_DecimalPlaces - 1
            sNumFmt = sNumFmt & "0"
        Next

        gs_NumberFormat = sNumFmt
        gs_CurrencyFormat = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol & sNumFmt
        ' Clone gives a writable copy, so the digit counts can be changed without touching the
        ' culture's own NumberFormatInfo.
        Dim oNumFmtInfo As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.Clone

        oNumFmtInfo.NumberDecimalDigits = gs_DecimalPlaces
        oNumFmtInfo.CurrencyDecimalDigits = gs_DecimalPlaces
        gs_BQNumberFormatInfo = oNumFmtInfo

    End Sub

    ''' <summary>
    ''' Extracts plain text from RTF by keeping only characters at brace depth 1. Control words are
    ''' skipped up to their delimiter, "\par" becomes a carriage return, "\'hh" becomes the
    ''' character with that hex code, and "\\", "\{" and "\}" give the literal character. "{\rtf1
    ''' Hello\par World}" yields "Hello", CR, "World".
    ''' </summary>
    Function CRTF2Text(ByVal sRTF As String) As String
        '
        Dim i As Integer
        Dim iChar As Integer
        Dim iBracketCount As Int16
        Dim C As String = String.Empty
        Dim s As String = String.Empty
        ' sRTF must not be Nothing; reading .Length on it throws.
        Dim iLen As Integer = sRTF.Length
        '
        Dim bDoAdd As Boolean
        '
        ' Move through RTF string one character at a time. Watch for opening
        ' and closing braces and backslashes. Determine RTF codewords by alpha
        ' character followed by delimiter (space or carraige return).
        '
        For i = 1 To iLen
            '
            C = Mid(sRTF, i, 1)
            '
            ' Closing brace
            '
            If C = "}" Then
                ' Nested groups such as a font table sit at depth 2 or more, and their text is
                ' skipped entirely.
                iBracketCount -= 1
                '
                ' Opening brace
                '
            ElseIf C = "{" Then
                iBracketCount += 1
                '
            ElseIf iBracketCount = 1 Then
                '
                ' To control first round brace must be ignored
                '
                bDoAdd = C Like "[" & vbCr & vbLf & "]" = False
                If C = "\" Then
                    '
                    ' Handle backslashes
                    '
                    If Mid(sRTF, i, 5) Like "\par[\ " & vbCr & "]" Then
                        '
                        ' This backslash is a carraige return
                        '
                        C = vbCr
                        ' With the backslash at position p, i moves to the "r" of "par", which is
                        ' never "\", so i always becomes p+4, the delimiter. The For step then
                        ' moves past that delimiter.
                        i += 3
                        If Mid(sRTF, i, 1) <> "\" Then
                            i = i + 1
                        End If
                    ElseIf Mid(sRTF, i, 2) Like "\'" Then
                        ' c and C are the same variable, because VB names are case-insensitive.
                        ' "\'41" gives code 65, which is "A". i ends on the second hex digit, so
                        ' the loop step moves past it.
                        c = Mid(sRTF, i + 2, 2)
                        iChar = Convert.ToInt32(c, 16)
                        C = Convert.ToChar(iChar)
                        i = i + 3
                    Else
                        '
                        ' This codeword is not a hard carraige return - skip next chr
                        '
                        i = i + 1
                        C = Mid(sRTF, i, 1)
                        ' After a backslash, a "\", "{" or "}" is an escaped literal and is added.
                        ' Any other character starts a control word, which is skipped up to a
                        ' space, CR, brace, backslash or the end of the string.
                        bDoAdd = C Like "[" & "\{}" & "]"
                        '
                        If Not bDoAdd Then
                            '
                            ' Delimiter is a space (or alpha letter (error in string?).
                            '
                            Do Until i = iLen Or C Like "[\{} " & vbCr & "]"
                                i = i + 1
                                C = Mid(sRTF, i, 1)
                            Loop
                        End If
                    End If
                End If
                If bDoAdd Then
                    '
                    ' If looped through alpha characters we need to reposition the
                    ' index back to just before the terminating delimiter (space).
                    '
                    s = s & C
                ElseIf C Like "[" & "\{}" & "]" Then
                    ' When the control word ended on "\", "{" or "}", i steps back one so that the
                    ' next pass handles that character. In "\b}" the "}" must still lower the
                    ' depth.
                    i = i - 1
                End If
            End If
        Next i

        ' Input that yields no text at depth 1, such as plain "Hello" with no braces, is returned
        ' unchanged.
        If s = "" Then
            Return sRTF
        Else
            Return s
        End If
    End Function

#Region "Modules Security Functions"


    ''' <summary>
    ''' Returns the pipe-separated rights string for one module and employee. For module 0 the first
    ''' field holds the encrypted password: it is removed when RemovePWDField is True, otherwise it
    ''' is decrypted and kept. Without a stored row, defaults are used: "S" level for an employee ID
    ''' of "SUPERVISOR" (trimmed, any case), "H" level for everyone else. Any exception gives "".
    ''' </summary>
    Function gf_GetSecuritySettings(ByVal moduleID As Integer, ByVal empID As String, ByVal Conn As OleDbConnection, Optional ByVal RemovePWDField As Boolean = True) As String
        Dim strSettings As String = ""
        Dim strSQL As String = "SELECT Settings FROM SecurityTable WHERE ModuleID=" & moduleID & " AND EmployeeID='" & Replace(empID, "'", "''") & "';"

        Dim sPwd, sRightsFields As String

        Try

            If Conn.State = ConnectionState.Closed Then Conn.Open()
            strSettings = Convert.ToString(New OleDbCommand(strSQL, Conn).ExecuteScalar())
            If strSettings Is Nothing Then
                strSettings = ""
            End If
            If strSettings <> "" Then

                If moduleID = 0 Then
                    If RemovePWDField Then
                        ' A stored "X|1|0|" becomes "1|0|".
                        strSettings = strSettings.Remove(0, strSettings.IndexOf("|") + 1)
                    Else
                        sPwd = strSettings.Substring(0, strSettings.IndexOf("|"))
                        ' Removing only up to the "|" keeps that separator at the start of
                        ' sRightsFields. A stored "ENC|1|0|" whose first field decrypts to "pw"
                        ' therefore gives "pw|1|0|". A value with no "|" makes Substring throw,
                        ' and the function returns "".
                        sRightsFields = strSettings.Remove(0, strSettings.IndexOf("|"))

                        sPwd = DoDecrypt(sPwd)
                        strSettings = sPwd.Trim & sRightsFields.Trim
                    End If
                End If
            Else
                If empID.Trim.ToUpper = "SUPERVISOR" Then
                    strSettings = gf_getDefaultSecuritySettings(empID, "S", moduleID)
                Else
                    strSettings = gf_getDefaultSecuritySettings(empID, "H", moduleID)
                End If

                If RemovePWDField Then
                    ' The leading field is dropped here for every module, not only module 0.
                    ' Module 7's default "1|1|" becomes "1|". A module with no default stays "",
                    ' since IndexOf gives -1 and Remove(0, 0) removes nothing.
                    strSettings = strSettings.Remove(0, strSettings.IndexOf("|") + 1)
                End If
            End If

            Return strSettings

        Catch ex As Exception
            Return ""
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Decryption is deterministic, so every pass gives the same NUL-free Decrypted. The re-encrypt
    ''' check uses a fresh random seed each time. Whether or not any round trip matches, the
    ''' function returns the decryption of StringPassed with NULs removed.
    ''' </summary>
    Public Function DoDecrypt(ByVal StringPassed As String) As String
        'Encrypt then check for comparision
        ' Returns a decrypted string.

        Dim TempString As String = ""
        Dim Decrypted As String = ""
        Dim i As Integer = 0

        If StringPassed Is Nothing Then StringPassed = ""

        Do
            'doencrypt string then decrypt for vb6 ping then check without null 
            Decrypted = gf_crypt("D", "<encryption-key>", StringPassed)
            Decrypted = Decrypted.Replace(Chr(0), "")

            TempString = gf_crypt("E", "<encryption-key>", Decrypted)
            TempString = TempString.Replace(Chr(0), "")

            If Decrypted = gf_crypt("D", "<encryption-key>", TempString) Then
                Return Decrypted
            End If

            i = i + 1
        Loop While i <= 100

        Return Decrypted
    End Function


    ''' <summary>
    ''' Each pass encrypts with a new random seed and returns the first ciphertext that decrypts
    ''' back to the input. Hex writes values below 16 as a single digit, which misaligns the
    ''' two-digit reads of the decrypt branch, so the round trip catches such outputs. After 101
    ''' failed passes the last ciphertext is returned anyway.
    ''' </summary>
    Public Function DoEncrypt(ByVal StringPassed As String) As String
        'encrypt and decrypt value to compare with vb6 ping
        ' Returns an encrypted string.

        Dim TempString As String = ""
        Dim Decrypted As String = ""


        Dim i As Integer = 0
        If StringPassed Is Nothing Then StringPassed = ""

        Do


            TempString = gf_crypt("E", "<encryption-key>", StringPassed)
            TempString = TempString.Replace(Chr(0), "")


            Decrypted = gf_crypt("D", "<encryption-key>", TempString)
            Decrypted = Decrypted.Replace(Chr(0), "")
            If Decrypted = StringPassed Then
                Return TempString
            End If

            i = i + 1
        Loop While i <= 100
        Return TempString


    End Function


    ''' <summary>
    ''' Builds the default rights string for a level and module. "S" and "H" differ only in modules
    ''' 0, 8, 10 and 28, where "H" has some zeros. Levels "M" and "L", any other level, and any
    ''' module outside 0 to 46 give "". For module 0 the empID takes the password position ahead of
    ''' the rights.
    ''' </summary>
    Function gf_getDefaultSecuritySettings(ByVal empID As String, ByVal level As String, ByVal moduleID As Integer) As String
        Dim strSettings As String = String.Empty

        Select Case level.Trim.ToUpper

            Case "S" ' SUPERVISOR - ALL ald possible rights

                Select Case moduleID
                    Case 0 ' Password change (if level is supervisor this right is assigned by default)
                        strSettings = empID & "|0|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 1 ' Code 1000 (if level is supervisor this right is assigned by default)
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 2 ' orders - Order (if level is supervisor this right is assigned by default)
                        strSettings = "1|1|1|1|1|1|"
                    Case 3 ' customers - price comparision report
                        strSettings = "1|1|1|"
                    Case 4 ' customers - Emailing
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 5 ' orders - shipping config
                        strSettings = "1|1|1|1|1|1|1|1|1|"
                    Case 6 ' orders - shipping
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 7 ' Constituents - Add New Code
                        strSettings = "1|1|"
                    Case 8 ' Constituents - Edit Code
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 9 ' Constituents - VIew Codes
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 10 ' Constituents - Export Database
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 11 ' reports - Constituent
                        strSettings = "1|1|1|1|1|1|1|"
                    Case 12 ' reports - Payments
                        strSettings = "1|1|1|1|1|1|1|"
                    Case 13 ' reports - items
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 14 ' reports - AR Aged
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|"
                    Case 15 ' reports - Attribute
                        strSettings = "1|1|"
                    Case 16 ' reports - Tax Settings
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 17 ' reports - Project reports
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 18 ' searching - Constituent search 
                        strSettings = "1|1|1|1|"
                    Case 19 ' searching - Contacts search 
                        strSettings = "1|1|1|1|"
                    Case 20 ' searching - ito search 
                        strSettings = "1|1|1|1|"
                    Case 21 ' searching - Custom Search
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 22 'setup - backup settings
                        strSettings = "1|1|1|1|1|1|1|1|"
                    Case 23 ' setup - import transactions
                        strSettings = "1|1|1|1|1|1|1|1|1|"
                    Case 24 ' setup - document archiving
                        strSettings = "1|1|"
                    Case 25 ' setup - credit cards setting
                        strSettings = "1|1|"
                    Case 26 ' option  - exit
                        strSettings = "1|1|"
                    Case 27 ' option  - Tax Settings
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 28 ' bills
                        strSettings = "1|1|1|1|1|1|"
                    Case 29 ' POs - Add New PO
                        strSettings = "1|1|1|1|1|"
                    Case 30 ' POs - Import PO
                        strSettings = "1|1|"
                    Case 31 ' POs - View open PO
                        strSettings = "1|1|1|1|1|"
                    Case 32 ' invoices - invoices
                        strSettings = "1|1|1|1|1|1|"
                    Case 33 ' invoices - Credit Memo.
                        strSettings = "1|1|1|1|1|1|1|1|1|"
                    Case 34 ' Refunds&Receipts - Refunds
                        strSettings = "1|1|1|1|1|"
                    Case 35 ' Refunds&Receipts - Receipts
                        strSettings = "1|1|1|"
                    Case 36 ' Refunds&Receipts - Multi. Receipts
                        strSettings = "1|1|1|1|1|"
                    Case 37 ' Bank Trans.  - Cheques
                        ' This value has no trailing "|", unlike the others, so splitting on "|"
                        ' gives two fields here instead of two plus an empty one.
                        strSettings = "1|1"
                    Case 38 ' Bank Trans.  - Bank Deposit
                        strSettings = "1|1|1|1|1|"
                    Case 39 ' Bank Trans.  - Reconcile Bank Statement
                        strSettings = "1|1|"
                    Case 40 ' Dept Trans.  - Officer
                        strSettings = "1|"
                    Case 41 ' Dept Trans.  - Grant
                        strSettings = "1|1|1|1|1|1|"
                    Case 42 ' Dept Trans.  - Campaign
                        strSettings = "1|1|1|1|1|"
                    Case 43 ' Dept Trans.  - Appeal
                        strSettings = "1|1|1|1|1|1|1|1|"
                    Case 44 ' Dept Trans.  - Ticket Flow
                        strSettings = "1|1|1|1|1|1|1|"
                    Case 45 ' Dept Trans.  - FAPackages
                        strSettings = "1|1|1|1|1|"
                    Case 46 ' Dept Trans.  - NSFDB
                        strSettings = "1|1|1|1|1|1|"
                End Select


            Case "H" ' HALF - all rights and some not rights

                Select Case moduleID

                    Case 0 ' Password change (if level is half this right is assigned by default)
                        strSettings = empID & "|1|1|1|0|1|1|1|0|1|1|1|1|1|1|1|1|1|1|0|0|0|1|0|1|0|0|0|1|1|1|0|0|0|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 1 ' Code 1000 (if level is half this right is assigned by default)
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 2 ' orders - Order (if level is half this right is assigned by default)
                        strSettings = "1|1|1|1|1|1|"
                    Case 3 ' customers - price comparision report
                        strSettings = "1|1|1|"
                    Case 4 ' customers - Emailing
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 5 ' orders - shipping config
                        strSettings = "1|1|1|1|1|1|1|1|1|"
                    Case 6 ' orders - shipping
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 7 ' Constituents - Add New Code
                        strSettings = "1|1|"
                    Case 8 ' Constituents - Edit Code
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|0|1|1|1|1|1|1|1|1|1|"
                    Case 9 ' Constituents - VIew Codes
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 10 ' Constituents - Export Database
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|0|1|1|1|1|1|1|1|1|"
                    Case 11 ' reports - Constituent
                        strSettings = "1|1|1|1|1|1|1|"
                    Case 12 ' reports - Payments
                        strSettings = "1|1|1|1|1|1|1|"
                    Case 13 ' reports - items
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 14 ' reports - AR Aged
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|"
                    Case 15 ' reports - Attribute
                        strSettings = "1|1|"
                    Case 16 ' reports - Tax Settings
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 17 ' reports - Project reports
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 18 ' searching - Constituent search 
                        strSettings = "1|1|1|1|"
                    Case 19 ' searching - Contacts search 
                        strSettings = "1|1|1|1|"
                    Case 20 ' searching - ito search 
                        strSettings = "1|1|1|1|"
                    Case 21 ' searching - Custom Search
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 22 'setup - backup settings 
                        strSettings = "1|1|1|1|1|1|1|1|"
                    Case 23 ' setup - import transactions
                        strSettings = "1|1|1|1|1|1|1|1|1|"
                    Case 24 ' setup - document archiving
                        strSettings = "1|1|"
                    Case 25 ' setup - credit cards setting
                        strSettings = "1|1|"
                    Case 26 ' option  - exit
                        strSettings = "1|1|"
                    Case 27 ' option  - Tax Settings
                        strSettings = "1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|"
                    Case 28 ' bills
                        strSettings = "0|1|1|1|1|1|"
                    Case 29 ' POs - Add New PO
                        strSettings = "1|1|1|1|1|"
                    Case 30 ' POs - Import PO
                        strSettings = "1|1|"
                    Case 31 ' POs - View open PO
                        strSettings = "1|1|1|1|1|"
                    Case 32 ' invoices - invoices
                        strSettings = "1|1|1|1|1|1|"
                    Case 33 ' invoices - Credit Memo.
                        strSettings = "1|1|1|1|1|1|1|1|1|"
                    Case 34 ' Refunds&Receipts - Refunds
                        strSettings = "1|1|1|1|1|"
                    Case 35 ' Refunds&Receipts - Receipts
                        strSettings = "1|1|1|"
                    Case 36 ' Refunds&Receipts - Multi. Receipts
                        strSettings = "1|1|1|1|1|"
                    Case 37 ' Bank Trans.  - Cheques
                        strSettings = "1|1"
                    Case 38 ' Bank Trans.  - Bank Deposit
                        strSettings = "1|1|1|1|1|"
                    Case 39 ' Bank Trans.  - Reconcile Bank Statement
                        strSettings = "1|1|"
                    Case 40 ' Dept Trans.  - Officer
                        strSettings = "1|"
                    Case 41 ' Dept Trans.  - Grant
                        strSettings = "1|1|1|1|1|1|"
                    Case 42 ' Dept Trans.  - Campaign
                        strSettings = "1|1|1|1|1|"
                    Case 43 ' Dept Trans.  - Appeal
                        strSettings = "1|1|1|1|1|1|1|1|"
                    Case 44 ' Dept Trans.  - Ticket Flow
                        strSettings = "1|1|1|1|1|1|1|"
                    Case 45 ' Dept Trans.  - FAPackages
                        strSettings = "1|1|1|1|1|"
                    Case 46 ' Dept Trans.  - NSFDB
                        strSettings = "1|1|1|1|1|1|"

                End Select


            Case "M" ' Minimum - Top Module read only other module no rights

                Select Case moduleID

                End Select


            Case "L" ' LITTLE - just top module no sub module allowed

                Select Case moduleID


                End Select

        End Select

        Return strSettings

    End Function

    ''' <summary>
    ''' Action "E" outputs a random seed byte in hex, then each character as (code + previous output
    ''' value) mod 255, XORed with the next key character; the key is reused cyclically. Any other
    ''' Action reverses this, reading two hex digits per character. The key must be non-empty when
    ''' Src is, because Asc of an empty Mid$ throws.
    ''' </summary>
    Public Function gf_crypt(ByVal Action As String, ByVal Key As String, ByVal Src As String, Optional ByVal doReverseCheck As Boolean = True) As Object
        Dim RetStr As String = "", RetAsc As Int16, KeyAsc As Int16, SrcPos As Int16, SrcAsc As Int16
        Dim TmpSrc As String = Src
        Dim TmpKey As Int16 = 0, KeyLen As Int16 = Key.Length


        If Action = "E" Then
            Dim rngBytes(0) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(rngBytes)
            End Using
            ' A byte from 0 to 255 mod 255 gives 0 to 254, so the seed lies between 1 and 255. A
            ' byte of 255 maps to seed 1.
            RetAsc = CShort(rngBytes(0) Mod 255 + 1)

            RetStr = Hex(RetAsc)

            For SrcPos = 1 To Len(Src)
                ' Each output value feeds the next character, so one byte changed in the
                ' ciphertext affects the character after it. With seed 16 and "A" (65), the value
                ' is 81 before the key XOR.
                SrcAsc = (Asc(Mid$(Src, SrcPos, 1)) + RetAsc) Mod 255
                If TmpKey < KeyLen Then
                    TmpKey = TmpKey + 1
                Else
                    TmpKey = 1
                End If
                SrcAsc = SrcAsc Xor Asc(Mid$(Key, TmpKey, 1))

                RetStr = RetStr + Hex(SrcAsc)
                RetAsc = SrcAsc
            Next
        Else
            RetAsc = Val("&H" + Left$(Src, 2))
            For SrcPos = 3 To Len(Src) Step 2
                SrcAsc = Val("&H" + Trim$(Mid$(Src, SrcPos, 2)))

                If TmpKey < KeyLen Then
                    TmpKey = TmpKey + 1
                Else
                    TmpKey = 1
                End If
                KeyAsc = SrcAsc Xor Asc(Mid$(Key, TmpKey, 1))

                ' This undoes the mod 255 addition. With previous value 200 and original code 65,
                ' encryption stored (65 + 200) mod 255 = 10. Here 10 <= 200 gives 255 + 10 - 200 =
                ' 65.
                If KeyAsc <= RetAsc Then
                    KeyAsc = 255 + KeyAsc - RetAsc
                Else
                    KeyAsc = KeyAsc - RetAsc
                End If


                RetStr = RetStr + Chr(KeyAsc)
                RetAsc = SrcAsc
            Next
        End If

        Return RetStr
    End Function

    ''' <summary>
    ''' Trims the input and doubles single quotes for use inside a SQL literal: " O'Neil " becomes
    ''' "O''Neil". Nothing skips the trim but then fails on Replace, so callers must pass a string.
    ''' </summary>
    Public Function gf_CleanString(ByVal sInput As String) As String
        If sInput <> "" Then
            sInput = sInput.Trim
        End If


        Dim str As String = sInput.Replace("'", "''")


        Return str
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a string. It gives "" for a blank query, no
    ''' row, DBNull or a failure during execution. It opens a closed connection and leaves it open.
    ''' An exception from Open itself is outside the Try and reaches the caller.
    ''' </summary>
    Public Function gf_ExecuteQueryScalar(ByVal pString As String, ByVal pCN As OleDbConnection) As String

        If pString.Trim = String.Empty Then
            Return String.Empty
        End If

        If pCN.State = ConnectionState.Closed Then pCN.Open()
        Dim lcomGeneral As OleDbCommand = New OleDbCommand(pString, pCN)

        Try
            Dim ls_result As Object = lcomGeneral.ExecuteScalar
            If IsDBNull(ls_result) Or ls_result Is Nothing Then ls_result = ""
            Return ls_result.ToString
        Catch ex As Exception
            Return String.Empty
        Finally
            lcomGeneral = Nothing
        End Try

    End Function

#End Region

End Module
