Imports System.Text
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.HttpContext
Imports System.Web.Security
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Crystal = CrystalDecisions.CrystalReports.Engine
Imports System.Net
Imports System.IO
Partial Public Module mdlGProc
#Region " UpdatePage for Web Suite "

    ''' <summary>
    ''' Stores the report name in session and registers a script that opens Report_View.aspx in a
    ''' new browser window.
    ''' </summary>
    Public Sub gp_OpenReport(ByVal ReportName As String, ByVal Session As HttpSessionState, ByVal Page1 As System.Web.UI.Page, Optional ByVal ChangePath As Boolean = False, Optional ByVal FiltersEnabled As Boolean = False)
        Dim s_WindowName As String
        Dim s_NewPath As String
        Dim s_Guid As System.Guid
        HttpContext.Current.Session("currentReport") = Nothing
        Session("Report_Name") = ReportName
        s_Guid = Guid.NewGuid()
        s_WindowName = ReportName
        ' The GUID makes each window name unique, so window.open opens a new window instead of
        ' reusing one that shows an earlier report.
        s_WindowName = s_WindowName & s_Guid.ToString()

        If FiltersEnabled = True Then
            Session("ReportFromNavigator") = False
        Else
            Session("ReportFromNavigator") = True
        End If

        ' One pass of Replace removes every occurrence, so the body runs at most once; e.g. "Time
        ' (Summary)" plus a GUID becomes "TimeSummary" followed by the GUID's hex digits without
        ' hyphens.
        While InStr(s_WindowName, " ") Or InStr(s_WindowName, "(") Or InStr(s_WindowName, ")") Or InStr(s_WindowName, "-") Or InStr(s_WindowName, ",")
            s_WindowName = Replace(s_WindowName, " ", "")
            s_WindowName = Replace(s_WindowName, "(", "")
            s_WindowName = Replace(s_WindowName, ")", "")
            s_WindowName = Replace(s_WindowName, "-", "")
            s_WindowName = Replace(s_WindowName, ",", "")
            s_WindowName = Replace(s_WindowName, "-", "")
        End While

        'open report view
        If ChangePath Then
            s_NewPath = "../WebiReports/Report_View.aspx"
        Else
            s_NewPath = "WebiReports/Report_View.aspx"
        End If
        ' ASP.NET registers one script block per type and key on a page, so a second call in the
        ' same request does not open a second window.
        Page1.ClientScript.RegisterClientScriptBlock(GetType(UI.Page), "MyWin", "<script language=Javascript> var RptWnd=window.open('" & s_NewPath & "','" & s_WindowName & "','status=0,top=20,left=70,toolbar=0,height=800,scrollbars=1,resizable=1, width=900');RptWnd.focus();</script>")
    End Sub

    Public Sub gp_OpenReportSelection(ByVal ModuleName As String, ByVal Session As HttpSessionState, ByVal Page1 As System.Web.UI.Page)
        Session("CurrentModule") = ModuleName
        Session("FromNavigator") = True
        ' window.opener serves as a marker: the first call opens RptsWindow at a fixed size and
        ' sets it, later calls reuse the named window and reload it with history.go().
        Page1.ClientScript.RegisterClientScriptBlock(GetType(mdlGProc), "MyWebIRpts", "<script language=Javascript>if( window.opener=='Opener'){ var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1');NWnd.history.go();NWnd.focus();} else { var NWnd=window.open('WebiReports/MoreReports.aspx','RptsWindow','toolbar=0,scrollbars=1,resizable=1,status=1,width=925px,height=600px');window.opener='Opener';NWnd.focus();}</script>")
    End Sub

    Public Function gf_AutoIncrement(ByVal Session As HttpSessionState, ByVal passedValue As String, ByVal ParamName As String, ByVal ReducebyOne As Boolean, ByVal moduleName As String) As String
        ' With On Error Resume Next a failed step does not raise; execution carries on at the next
        ' statement. Non-digit text between the braces returns the passed value unchanged.
        On Error Resume Next
        'The passed value as a string might have zero or more occurances of a number increment designator such as {b99}. 
        'An occurance of the designator within a pair of { } indicates the presence of a numeric string whose value
        'is to be incremented by one. The number of possible characters following the designator letter is based on
        'the actual number of characters. {b99} = up to 2 characters, {a9999999} = up to 7 characters.
        'Example: if passed value = J:\Trans\{b999}\Files\{a999}jack11{x99}.txt then the returned value might be something like
        'J:\Trans\b24\Files\a23jack11x27.txt if the designated numeric strings have the respective original values of 
        'b23, a22, x26.

        'The automatic increment feature is designed primarily for Invoice Numbers and Project IDs and File Name & Path.

        'rules - 1) if parameter name (e.g. one of the const in modDefaults.bas) is present in table DEFAULTS, then get the 
        'value of parameter (possibly a comma delimited multiple values) and see if one of the value is the same as
        ' the passed value. You need the prefix from this value - part before the {numeric string}. Then you find
        'highest value of the numeric string for the multiple value rows that begin with the same prefix. If there are 
        'multiple designators in the passed value, you may want to increment them at this time (from the result of a previous
        ' option run). If not, see next step.
        '2) See if the default table contains a row with a value that consists of {numeric string} and nothing else. 
        'If so the current (max) value of the numeric string is in the parameter default or the Setting1 value. This 
        'incremented value goes with the passed value.
        'This covers the situation where there is no value that begins with the passed-in prefix.

        'Steps to do general incrementing - find each {numeric string} and increment by 1 and replace in the passed string.


        If moduleName = "DRAFT" Then
            Dim LastDraftInvNum As String = "1000" 'Sub FinishInvoice will always check for duplicates before using.
            LastDraftInvNum = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "LASTDRAFTINVNUM", "", False, "")
            If LastDraftInvNum = "" Then LastDraftInvNum = "1000"
            ' For a stored value of "1057" the first candidate is 1058; a blank setting starts the
            ' search at 1001.
            LastDraftInvNum = CInt(LastDraftInvNum) + 1
            'Check if it exists in the transaction table. If it does, try again.
            While 1 = 1
                ' The lookup matches the draft number wrapped in angle brackets, so 1058 is
                ' searched for as '<1058>'.
                Dim query As String = "SELECT Count(TransactionInvNum) FROM TransactionTable WHERE TransactionInvNum = '<" & LastDraftInvNum & ">';"
                Dim cntRslt As String = gf_ExecuteQueryScalar(query, Session("cnGlobal"))
                ' Any non-zero count means the number is taken, so the candidate steps by one
                ' until an unused one is found; the loop has no upper bound.
                If cntRslt <> "" And cntRslt <> "0" Then
                    LastDraftInvNum = CInt(LastDraftInvNum) + 1
                    Continue While
                Else
                    Exit While
                End If
            End While
            ' The chosen number is saved before it is returned, so the next draft starts after it
            ' even if this one is never used.
            gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "LASTDRAFTINVNUM", LastDraftInvNum, False, "")
            Return LastDraftInvNum
        End If

        ' Unless a brace pair is found and replaced below, the passed value is returned unchanged;
        ' the DRAFT branch above ignores passedValue entirely.
        gf_AutoIncrement = passedValue

        'first prefix = characters up to and including the last backslash. The rest could be any number of directories and a file name.
        'find all {design characters} and determing their location in the string
        'has value of a legal bracketted numeric string. Bracket characters must be unique (appear only once).
        'ignore {} that appear between other bracket characters

        'need to work from left to right, find the prefix, then see if columns exist in Defaults

        'get default params list and see if there is an entry that is part of the passed value.

        'what table has to be in as a param? ans Defaults
        'if there are many entries in the transaction table beginning with FDS-00001, 
        'should the sub return the next avail invoice number? Ans Yes.

        If passedValue.Trim = "" Then Exit Function

        While 1 = 1
            Dim pos1 As Integer = -1
            Dim pos2 As Integer = -1
            Dim numlength As Integer = 0

            'code to increment the designated letter(s)
            pos1 = passedValue.IndexOf("{")
            ' A field code such as {CLIENTNAME} may come first, so the first pair holding only digits is
            ' the number when there is one.
            If Regex.IsMatch(passedValue, "\{\d+\}") Then pos1 = Regex.Match(passedValue, "\{\d+\}").Index
            If pos1 >= 0 Then
                ' The closing brace is searched for after the opening one, so a "}" earlier in the
                ' string is ignored; with no closing brace the value is returned unchanged.
                pos2 = passedValue.IndexOf("}", pos1)
                If pos2 > 0 And pos2 > pos1 Then
                    'found a good prefix and numeric string. 
                    Dim prefix As String = passedValue.Substring(0, pos1)
                    ' For "FDS-{0099}-A" this gives prefix "FDS-", numberStr "0099" and overflow
                    ' "-A". Only that brace pair is changed; later pairs pass through in
                    ' overflow.
                    Dim numberStr As String = passedValue.Substring(pos1 + 1, pos2 - pos1 - 1)
                    Dim overflow As String = passedValue.Substring(pos2 + 1)
                    numlength = numberStr.Length
                    Dim incrmdNum As Integer
                    Dim incrmdStr As String
                    Err.Clear()
                    If ReducebyOne Then
                        incrmdNum = CInt(numberStr) - 1
                    Else
                        incrmdNum = CInt(numberStr) + 1
                    End If
                    If Err.Number <> 0 Then Exit Function
                    ' Pads with zeros back to the width between the braces, e.g. {0099} becomes
                    ' {0100} and, with ReducebyOne, {0100} becomes {0099}. A wider result, such as
                    ' {99} to {100}, is kept at full width.
                    incrmdStr = incrmdNum
                    If incrmdStr.Length < numlength Then
                        incrmdStr = Space(numlength - incrmdStr.Length) & incrmdStr
                        incrmdStr = incrmdStr.Replace(" ", "0")
                    End If

                    ' The return value keeps the braces so it can be passed back in as the next
                    ' template, while newStr is the plain form looked up in TransactionTable.
                    gf_AutoIncrement = prefix & "{" & incrmdStr & "}" & overflow

                    Dim newStr As String = prefix & incrmdStr & overflow

                    'Check if Invoice Number should increment by 1, then it should match against TransactionTable 
                    'and increment again until required invoice number was found.
                    If (moduleName = "INV" Or moduleName = "INV_NEXT") And ReducebyOne = False Then
                        Dim cnt As String = String.Empty
                        cnt = gf_ExecuteQueryScalar("SELECT TransactionInvNum FROM TransactionTable WHERE TransactionInvNum ='" & newStr.Replace("'", "''") & "';", Session("cnGlobal"))
                        If cnt = "" Then
                            Exit While
                        Else
                            passedValue = gf_AutoIncrement
                        End If
                    Else
                        Exit While
                    End If

                Else
                    'should probably just return the passed value when you come across a problem
                    Exit While
                End If
            Else
                Exit While
            End If
        End While

        'check if need to update LastInvNum
        If moduleName = "INV" Or moduleName = "PROJ" Then
            ' Only INV and PROJ persist the result; INV_NEXT computes the next number without
            ' storing it, and INV stores it even when ReducebyOne stepped down.
            gp_UpdateInvoiceNum(Session, moduleName, gf_AutoIncrement)
        End If
    End Function

    ''' <summary>
    ''' Rewrites a stored last invoice number so its number sits in braces and saves it to
    ''' Miscellaneous.LastInvNum. Blank input gives "{1000}"; any error returns Nothing.
    ''' </summary>
    Friend Function gp_AddCurlyBrackets(ByVal Session As HttpSessionState, ByVal pLastInvNum As String)
        'look for the first number in the last invoice number
        'add all the curly brackets
        'make sure there are brackets around the number. Not: ABC4444 But: ABCDE{4444}

        Try
            If Trim(pLastInvNum) = "" Then
                gp_AddCurlyBrackets = "{1000}"
            Else
                Dim MyLastInvNum, MyStr1, MyStr2 As String
                Dim nPos, nPosFirstNum, nHoldLen As Short
                Dim nLastNumPos As Short
                MyLastInvNum = Trim(pLastInvNum)
                ' 9999 means no digit was found; otherwise nHoldLen ends as the 1-based position
                ' of the first digit.
                nHoldLen = 9999
                'look for a number char first
                For nPosFirstNum = 0 To 9
                    nPos = InStr(1, MyLastInvNum, nPosFirstNum, CompareMethod.Binary)
                    If (nPos < nHoldLen And nPos <> 0) Then nHoldLen = nPos
                Next
                'now look for the first "special" character
                nLastNumPos = 9999
                'first check for a punctuation character
                For nPosFirstNum = 33 To 47
                    nPos = InStr(1, MyLastInvNum, Chr(nPosFirstNum), CompareMethod.Binary)
                    If (nPos < nLastNumPos And nPos <> 0) Then nLastNumPos = nPos
                Next
                'check for a Caps Letter
                For nPosFirstNum = 65 To 90
                    nPos = InStr(1, MyLastInvNum, Chr(nPosFirstNum), CompareMethod.Binary)
                    If (nPos < nLastNumPos And nPos <> 0) Then nLastNumPos = nPos
                Next
                'check for a small Letter
                For nPosFirstNum = 97 To 126
                    nPos = InStr(1, MyLastInvNum, Chr(nPosFirstNum), CompareMethod.Binary)
                    If (nPos < nLastNumPos And nPos <> 0) Then nLastNumPos = nPos
                Next

                'if there were only numbers in the string ("1000"), just return it in brackets
                If nLastNumPos = 9999 Then
                    pLastInvNum = "{" & Val(pLastInvNum) & "}"
                Else
                    Select Case nHoldLen
                        ' A leading number is braced and the rest kept, e.g. "1234-A" gives
                        ' "{1234}-A".
                        Case 1
                            MyStr1 = Microsoft.VisualBasic.Right(MyLastInvNum, Microsoft.VisualBasic.Len(Trim(pLastInvNum)) - nLastNumPos + 1)
                            MyStr2 = Microsoft.VisualBasic.Left(MyLastInvNum, nLastNumPos - 1)
                            MyStr2 = Val(MyStr2)
                            pLastInvNum = "{" & MyStr2 & "}" & MyStr1
                        Case Else
                            ' With no digits a "0" is appended first, so "INV" becomes "INV{0}".
                            If nHoldLen = 9999 Then
                                MyLastInvNum = MyLastInvNum & "0"
                                pLastInvNum = MyLastInvNum
                                nHoldLen = Microsoft.VisualBasic.Len(MyLastInvNum)
                            End If
                            ' Text before the first digit is the prefix and Val of the rest is
                            ' braced, e.g. "FDS-00123" gives "FDS-{123}", losing the leading
                            ' zeros.
                            MyStr1 = Microsoft.VisualBasic.Left(MyLastInvNum, nHoldLen - 1)
                            MyStr2 = Microsoft.VisualBasic.Right(MyLastInvNum, Microsoft.VisualBasic.Len(Trim(pLastInvNum)) - nHoldLen + 1)
                            MyStr2 = Val(MyStr2)
                            pLastInvNum = MyStr1 & "{" & MyStr2 & "}"
                    End Select
                End If

                'get rid of leading and trailing spaces
                pLastInvNum = Trim(pLastInvNum)
                gp_AddCurlyBrackets = pLastInvNum
            End If

            ' The UPDATE has no WHERE clause, so every row of Miscellaneous receives the
            ' normalised number, matching gp_UpdateInvoiceNum, which also updates all rows.
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDbConnection), "UPDATE Miscellaneous SET LastInvNum = '" & Replace(CStr(gp_AddCurlyBrackets), "'", "''") & "';")
        Catch ex As Exception
            gp_AddCurlyBrackets = Nothing
        End Try
    End Function

    ''' <summary>
    ''' PROJ stores the ID in the LAST_PROJECTID setting and returns; every other UpdateType writes
    ''' the invoice number to Miscellaneous.
    ''' </summary>
    Public Sub gp_UpdateInvoiceNum(ByVal session As HttpSessionState, Optional ByVal UpdateType As String = "INV", Optional ByVal InvNum As String = "")
        If UpdateType = "PROJ" Then
            'Add or Update the Project ID
            session("LastProjectID") = InvNum
            gf_WriteSettings(CType(session("cnGlobal"), OleDbConnection), "LAST_PROJECTID", session("LastProjectID"), False, "")
            Exit Sub
        End If
        'update or insert the new Invoice Number.
        Dim sqlVerCmd As String = "SELECT Count(VersionNum) FROM Miscellaneous;"
        Dim statement As OleDbCommand = New OleDbCommand(sqlVerCmd, session("cnGlobal"))
        ' Updates every existing row, or inserts the first row when the table is empty.
        If statement.ExecuteScalar <> 0 Then
            sqlVerCmd = "UPDATE Miscellaneous SET LastInvNum = ?"
        Else
            sqlVerCmd = "INSERT INTO Miscellaneous (LastInvNum) VALUES (?)"
        End If
        statement.CommandText = sqlVerCmd
        statement.Parameters.AddWithValue("LastInvNum", If(InvNum, ""))
        statement.ExecuteNonQuery()
        gs_LastInvNum = InvNum
        statement = Nothing
        session("LastInvNum") = InvNum
    End Sub

    Public Sub gp_GetLastInvNum(ByVal session As HttpSessionState, ByVal ReadMiscTable As Integer)
        Dim statement As OleDbCommand = New OleDbCommand("SELECT Miscellaneous.LastInvNum from Miscellaneous", session("cnGlobal"))
        Dim rdr As OleDbDataReader = statement.ExecuteReader
        Dim SqlStr1 As String
        If rdr.Read() Then
            ' ReadMiscTable is an Integer compared with True, which VB converts to -1, so only -1
            ' reads the stored column; any other value leaves SqlStr1 empty and the result falls
            ' back to "1000".
            If ReadMiscTable = True Then
                SqlStr1 = rdr("LastInvNum") & ""
            End If
        Else 'No records were found in the miscellaneous table.
            gs_LastInvNum = "1000" 'invoice sub will always check for duplicates before using.
        End If
        If Trim(SqlStr1) = "" Then
            SqlStr1 = "1000" 'Sub FinishInvoice will always check for duplicates before using.
        End If

        gs_LastInvNum = SqlStr1

        rdr.Close()
        statement = Nothing
        rdr = Nothing

        'check for a { and a } to see if it is in the alphanumeric format
        If gs_LastInvNum.IndexOf("}") <= 0 Then
            'it is only a string
            gs_LastInvNum = gp_AddCurlyBrackets(session, gs_LastInvNum)
        End If
        session("LastInvNum") = gs_LastInvNum


        Dim sRes As String = "1000"
        ' This reads GENERAL_LASTDRAFTINVNUM, a different key from the LASTDRAFTINVNUM that
        ' gf_AutoIncrement uses for draft numbers.
        sRes = gf_GetSettings(CType(session("cnGlobal"), OleDbConnection), "GENERAL_LASTDRAFTINVNUM", "1000", False, "")
        gf_WriteSettings(CType(session("cnGlobal"), OleDbConnection), "GENERAL_LASTDRAFTINVNUM", sRes, False, "")
        session("LastDraftInvNum") = sRes

    End Sub

    ''' <summary>
    ''' Returns True when time and expense entries must be blocked, with the reason in rtnMessage. A
    ''' project that is not found returns False and leaves opCurrProjFS as passed.
    ''' </summary>
    Public Function gp_CheckLockContractAmount(ByVal Session As HttpSessionState, ByVal pProjectID As String, ByRef Conn As OleDbConnection, Optional ByRef IsBillable As Short = -1, Optional ByRef rtnMessage As String = "", Optional ByRef opCurrProjFS As String = "") As Boolean
        Dim SqlStr1 As String
        Dim upFeeLamt As Double
        Dim upFeeEamt As Double
        Dim ProjConAmt As Double
        Dim lbLock As Boolean
        lbLock = False

        SqlStr1 = "SELECT * FROM PROJECT WHERE ProjectID = ?"
        Dim Statement1 As New OleDbCommand(SqlStr1, Conn)
        Statement1.Parameters.AddWithValue("ProjectID", If(pProjectID, ""))
        Dim rsProject As OleDbDataReader = Statement1.ExecuteReader

        Try
            If rsProject.Read Then
                If Not IsDBNull(rsProject.Item("calc_TotalLaborBillAmtWOExtra")) Then
                    upFeeLamt = rsProject.Item("calc_TotalLaborBillAmtWOExtra")
                Else
                    upFeeLamt = 0
                End If

                If Not IsDBNull(rsProject.Item("calc_TotNonReimbExpCost")) Then
                    upFeeEamt = rsProject.Item("calc_TotNonReimbExpCost")
                Else
                    upFeeEamt = 0
                End If

                If Not IsDBNull(rsProject.Item("ProjectConAmt")) Then
                    ProjConAmt = rsProject.Item("ProjectConAmt")
                Else
                    ProjConAmt = 0
                End If

                If Not IsDBNull(rsProject.Item("FSExpID")) Then
                    opCurrProjFS = rsProject.Item("FSExpID")
                Else
                    opCurrProjFS = ""
                End If
            End If

            If rsProject.HasRows Then
                If ProjConAmt <> 0 Then
                    ' Over budget when labour bill amount plus non-reimbursable expense cost
                    ' reaches the contract amount, e.g. 8000 + 2500 against 10000. A zero contract
                    ' amount skips this check.
                    If ProjConAmt <= (upFeeLamt + upFeeEamt) Then
                        ' -1 is the value of a VB True. StopatLimit locks; otherwise SkipTEEVal =
                        ' 0 only sets a session flag and entries stay allowed.
                        If rsProject.Item("StopatLimit") = -1 Then
                            ' These session flags are only set to True here, never cleared.
                            Session("ELStopAtLimit") = True
                            lbLock = True
                            rtnMessage = "Settings for this project prevent non-billable entries when over-budget."
                        Else
                            If rsProject.Item("SkipTEEVal") = 0 Then
                                Session("SkipTEEVal") = True
                            End If
                        End If
                    End If
                End If

                ' PreventTEEL locks regardless of budget, and its message replaces the over-budget
                ' one.
                If rsProject.Item("PreventTEEL") = -1 Then
                    rtnMessage = "You cannot record entries, because Prevent TE/EL rule is set ON for the selected project."
                    lbLock = True
                End If
            End If
        Catch ex As Exception
        Finally
            ' Exceptions are swallowed; the result is whatever lock state was reached before the
            ' error.
            rsProject.Close()
        End Try

        Return lbLock

    End Function

#End Region

    ''' <summary>
    ''' With MessageOnly True, returns an HTML message with links when an update applies, otherwise
    ''' empty; with MessageOnly False, returns empty when an update applies and a latest-version
    ''' sentence when none does.
    ''' </summary>
    Public Function gp_GetUpdates(Optional ByVal MessageOnly As Boolean = False) As String
        Try
            Dim MyUpdateTxt As String = ""
            Dim MyUpdateMsg As String = ""
            Dim TryAgain As Boolean = False

            ' gf_GetWebDoc returns Nothing on failure, so the Replace below throws and the outer
            ' Catch returns an empty string.
            MyUpdateTxt = gf_GetWebDoc("http://updates.example/UserService/WebSuiteUpdates.txt")
            Do
                MyUpdateTxt = MyUpdateTxt.Replace(Chr(10), "")
                Dim sLatestVersion As String = String.Empty '== LATEST VERSION, MAJOR PART
                Dim nLatestVersion_Minor As String = String.Empty
                Dim nLatestVersion_BuildRevision As String = String.Empty

                Dim sLatestDownloadURL As String = String.Empty '== LATEST DOWNLOAD URL
                Dim sLatestDownloadDefault As String = String.Empty
                Dim sLatestDownloadType As String = String.Empty
                Dim sLatestDownloadSize As String = String.Empty
                Dim sLatestDownloadOptional As String = String.Empty
                Dim sLatestDownloadTabLogURL As String = String.Empty
                Dim sLatestDownloadTabLogSize As String = String.Empty
                Dim sLatestDownloadVersion As String = String.Empty
                Dim sLatestDownloadWarning As String = String.Empty

                Dim nCurrentVersion_Major As String = String.Empty '=== DOWNLOADED VERSION====
                Dim nCurrentVersion_Minor As String = String.Empty
                Dim nCurrentVersion_BuildRevision As String = String.Empty

                ' Lines are split on CR after LF is removed; values come from the odd indexes 1 to
                ' 23, so the file needs at least 24 lines or the outer Catch returns an empty
                ' string.
                Dim sLine() As String = MyUpdateTxt.Split(Chr(13))
                If UBound(sLine) > 0 Then
                    sLatestVersion = sLine(1)
                    nLatestVersion_Minor = sLine(3)
                    nLatestVersion_BuildRevision = sLine(5)
                    sLatestDownloadURL = sLine(7)
                    sLatestDownloadDefault = sLine(9)
                    sLatestDownloadType = sLine(11)
                    sLatestDownloadSize = sLine(13)
                    sLatestDownloadOptional = sLine(15)
                    sLatestDownloadTabLogURL = sLine(17)
                    sLatestDownloadTabLogSize = sLine(19)
                    sLatestDownloadVersion = sLine(21)
                    sLatestDownloadWarning = sLine(23)
                End If
                Dim sCurrentVersion As String
                Try
                    ' Get major/minor/build numbers of the current assembly.
                    sCurrentVersion = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion()
                    ' Falls back to the AppVer setting, which must have at least three
                    ' dot-separated parts.
                    If sCurrentVersion Is Nothing Or sCurrentVersion = "" Or sCurrentVersion = "0.0.0.0" Then 'trying for the web.config or app config version file
                        sCurrentVersion = TimeLockRegLic.ff_GetSettings("APPSETTINGS", "AppVer", HttpContext.Current.Session("gs_SettingPath"))
                        Dim VersionArray() As String = sCurrentVersion.Split(".")

                        If VersionArray.Length > 0 Then
                            nCurrentVersion_Major = VersionArray(0)
                            nCurrentVersion_Minor = VersionArray(1)
                            nCurrentVersion_BuildRevision = VersionArray(2)
                        Else
                            Return ""
                        End If

                    Else 'got the assemblys version
                        nCurrentVersion_Major = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart()
                        nCurrentVersion_Minor = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart()
                        nCurrentVersion_BuildRevision = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart()

                    End If
                Catch ex As Exception
                    Return String.Empty
                End Try

                'compare versions and return the result
                If CInt(sLatestVersion) > CInt(nCurrentVersion_Major) OrElse (CInt(sLatestVersion) = CInt(nCurrentVersion_Major) AndAlso (CInt(nLatestVersion_Minor) > CInt(nCurrentVersion_Minor) OrElse (CInt(nLatestVersion_Minor) = CInt(nCurrentVersion_Minor) AndAlso CInt(nLatestVersion_BuildRevision) > CInt(nCurrentVersion_BuildRevision)))) Then
                    ' "1" in the download-default line suppresses the message.
                    If sLatestDownloadDefault <> "1" Then
                        MyUpdateTxt = ""
                        If MessageOnly = False Then Return String.Empty

                        MyUpdateMsg = "Free update is available for Web Suite 2008.You can click here to "
                        MyUpdateMsg = MyUpdateMsg + "<a href=" & Chr(34) & gf_UpdateLinkHref(sLatestDownloadURL) & Chr(34) & ">download</a> this update"
                        MyUpdateMsg = MyUpdateMsg & "(<a href=" & Chr(34) & gf_UpdateLinkHref(sLatestDownloadTabLogURL) & Chr(34) & ">View log file</a>).<BR>"
                        MyUpdateMsg = MyUpdateMsg + "Important: Downloaded patch must be installed on the web server."
                        Return MyUpdateMsg
                    Else
                        ' don't show an option to the user. They will download it in out-of-office hours
                        Return ""
                    End If
                Else
                    If TryAgain = False Then Exit Do
                    MyUpdateTxt = gf_GetWebDoc("http://updates.example/UserService/WebSuiteUpdates.txt")
                    TryAgain = False
                End If
            Loop While 1

            If MessageOnly = False Then
                MyUpdateMsg = "You are using the latest version of VelroVio Web Suite 2008."
            End If

            Return MyUpdateMsg
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns "#" unless the value parses as an absolute http or https URI, and attribute-encodes
    ''' the rest, so text from the downloaded file reaches the href only as a parsed web address.
    ''' </summary>
    Private Function gf_UpdateLinkHref(ByVal sUrl As String) As String
        Dim oUri As Uri = Nothing
        If sUrl Is Nothing OrElse Not Uri.TryCreate(sUrl.Trim(), UriKind.Absolute, oUri) Then Return "#"
        If oUri.Scheme <> Uri.UriSchemeHttp AndAlso oUri.Scheme <> Uri.UriSchemeHttps Then Return "#"
        Return HttpUtility.HtmlAttributeEncode(oUri.AbsoluteUri)
    End Function
    Public Function gf_GetWebDoc(ByVal URL As String, Optional ByVal UseProxy As Boolean = False, _
    Optional ByVal ProxyAddress As String = "", Optional ByVal ProxyPort As Integer = 0, Optional ByVal UserName As String = "", _
    Optional ByVal PassWord As String = "", Optional ByVal Domain As String = "", Optional ByVal ShowProgress As Boolean = False) As String
        Try
            Dim s_Value As String = String.Empty
            Dim vRequest As WebRequest = HttpWebRequest.Create(URL)
            If UseProxy = True Then
                Dim ProxyObj As WebProxy = New WebProxy(ProxyAddress, ProxyPort)
                If Domain <> "" Then
                    ProxyObj.Credentials = New NetworkCredential(UserName, PassWord, Domain)
                Else
                    ProxyObj.Credentials = New NetworkCredential(UserName, PassWord)
                End If
                vRequest.Proxy = ProxyObj
            End If
            vRequest.Method = "GET"
            ' 5000 ms bounds the wait for GetResponse; any failure returns Nothing, and
            ' ShowProgress True returns an empty string.
            vRequest.Timeout = 5000

            Dim vResponse As WebResponse = vRequest.GetResponse()
            If ShowProgress Then
                'dummy code - nor progress bar use the code that shows progress. Let's just get the webdoc.
            Else
                Dim SRead As StreamReader
                SRead = New StreamReader(vResponse.GetResponseStream, System.Text.Encoding.UTF8)
                s_Value = SRead.ReadToEnd()
                SRead.Close()
            End If
            gf_GetWebDoc = s_Value
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function gf_TimeSlotValue(ByVal TTime As String, ByVal mintimeincr As String) As Integer
        On Error Resume Next
        Dim nYear, nDay, nHour, nMinute As Integer
        Dim CurArrayValue As Integer
        Dim CurArrayValue_Date As Integer
        Dim DayIncrement As Integer
        Dim ampm As Integer

        ampm = 1 'PM
        'Year and time handling.
        nYear = 0
        Dim nNewTime = Split(TTime, ":")
        If nNewTime(2).ToString.Contains("AM") Then ampm = 0
        nHour = nNewTime(0)
        nMinute = nNewTime(1)
        CurArrayValue = 0
        DayIncrement = 25
        For nYear = 0 To 1

            For nDay = 1 To 12
                'find the beginning of the array for this day
                For nHour = 0 To DayIncrement * 2 Step DayIncrement

                    If (nHour = 0) Then 'hours
                        If (nDay = nHour And ampm = nYear And (nMinute >= nHour) And (nMinute <= (nHour + DayIncrement))) Then 'within 1 hour (not minute) from 0AM
                            If (nMinute >= ((nHour + (nHour + DayIncrement)) / 2)) Then
                                gf_TimeSlotValue = CurArrayValue + DayIncrement
                            Else
                                gf_TimeSlotValue = CurArrayValue
                            End If
                            Exit Function 'day/Time was found. Break out of all loops
                        End If
                        CurArrayValue = CurArrayValue + DayIncrement
                    Else
                        If (nHour = 15) Then 'Minutes
                            If (nDay = nHour And ampm = nYear And (nMinute >= nHour) And (nMinute <= (nHour + DayIncrement))) Then 'within 1 hour (not minute) from 0AM
                                If (nMinute >= ((nHour + (nHour + DayIncrement)) / 2)) Then
                                    gf_TimeSlotValue = CurArrayValue + DayIncrement
                                Else
                                    gf_TimeSlotValue = CurArrayValue
                                End If
                                Exit Function 'day/Time was found. Break out of all loops
                            End If
                            CurArrayValue = CurArrayValue + DayIncrement
                        End If
                    End If
                Next
            Next

            For CurArrayValue_Date = 1 To 11
                'find the beginning of the array for this day
                For nMinute = 0 To DayIncrement * 2 Step DayIncrement
                    If (nHour = 0) Then 'hours
                        If (CurArrayValue_Date = nDay And ampm = nYear And (nMinute >= nHour) And (nMinute <= (nHour + DayIncrement))) Then 'within 1 hour (not minute) from 0AM
                            If (nMinute >= ((nHour + (nHour + DayIncrement)) / 2)) Then
                                gf_TimeSlotValue = CurArrayValue + DayIncrement
                            Else
                                gf_TimeSlotValue = CurArrayValue
                            End If
                            Exit Function 'day/Time was found. Break out of all loops
                        End If
                        CurArrayValue = CurArrayValue + DayIncrement
                    Else
                        If (nHour = 15) Then 'Minutes
                            If (CurArrayValue_Date = nDay And ampm = nYear And (nMinute >= nHour) And (nMinute <= (nHour + DayIncrement))) Then 'within 1 hour (not minute) from 0AM
                                If (nMinute >= ((nHour + (nHour + DayIncrement)) / 2)) Then
                                    gf_TimeSlotValue = CurArrayValue + DayIncrement
                                Else
                                    gf_TimeSlotValue = CurArrayValue
                                End If
                                Exit Function 'day/Time was found. Break out of all loops
                            End If
                            CurArrayValue = CurArrayValue + DayIncrement
                        End If
                    End If
                Next
            Next
        Next
    End Function
End Module
