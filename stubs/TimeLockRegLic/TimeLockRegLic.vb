' Stand-in for the outside licence module TimeLockRegLic (not available here), written from its callers.
' ff_GetSettings / ff_WriteSettings read and write the INI settings file for real.
' The licence checks always refuse: no key is accepted and no licence or time lock is ever reported.
Public Module TimeLockRegLic
    Public gvi_NumOfPaidUsers As Integer
    Public gs_ProdCode As String = ""
    Public gs_ProdFlavor As String = ""
    Public gs_ProdName As String = ""

    ' 0 would mean a valid licence to every caller; the stand-in always answers 1 (refused).
    Public Function gf_CheckLicensing(ByVal pCN As Object, ByVal pCoName As String, ByVal pProdCode As String, ByVal pProdName As String, ByVal pVersion As String, Optional ByVal pLicKey As String = "") As Integer
        Return 1
    End Function

    Public Function gf_IsRegKeyOK(ByVal pRegKey As String, ByVal pCoName As String, ByVal pProdCode As String, ByVal pVersion As String) As Boolean
        Return False
    End Function

    ' Callers read 0 as "not expired", 999 as evaluation and 1000 as "path unreadable" (both let the
    ' user on); any other value is an expired evaluation. The stand-in has no time lock, so it reports -1.
    Public Function gf_CheckTimeLock(ByVal pCoName As String, ByVal pProdCode As String, ByVal pProdName As String, ByVal pVersion As String) As Integer
        Return -1
    End Function

    Private Function IniPath(ByVal pPath As String) As String
        Return pPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    Private Function IsSection(ByVal pLine As String) As Boolean
        Dim t As String = pLine.Trim()
        Return t.StartsWith("[") AndAlso t.EndsWith("]")
    End Function

    ' Index of the key's line inside [pSection] (-1 if absent); pEnd gets the index after the section's last line (-1 if no section).
    Private Function FindKey(ByVal pLines As List(Of String), ByVal pSection As String, ByVal pKey As String, ByRef pEnd As Integer) As Integer
        Dim inSection As Boolean = False
        Dim found As Integer = -1
        pEnd = -1
        For i As Integer = 0 To pLines.Count - 1
            Dim t As String = pLines(i).Trim()
            If IsSection(t) Then
                inSection = String.Equals(t.Substring(1, t.Length - 2).Trim(), pSection, StringComparison.OrdinalIgnoreCase)
                If inSection Then pEnd = i + 1
            ElseIf inSection Then
                If t <> "" Then pEnd = i + 1
                Dim eq As Integer = t.IndexOf("="c)
                If found < 0 AndAlso eq > 0 AndAlso String.Equals(t.Substring(0, eq).Trim(), pKey, StringComparison.OrdinalIgnoreCase) Then found = i
            End If
        Next
        Return found
    End Function

    Public Function ff_GetSettings(ByVal pSection As String, ByVal pKey As String, ByVal pPath As String) As String
        Dim path As String = IniPath(pPath & "")
        If Not IO.File.Exists(path) Then Return ""
        Dim lines As New List(Of String)(IO.File.ReadAllLines(path))
        Dim lastLine As Integer
        Dim i As Integer = FindKey(lines, pSection, pKey, lastLine)
        If i < 0 Then Return ""
        Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
    End Function

    Public Function ff_WriteSettings(ByVal pSection As String, ByVal pKey As String, ByVal pValue As String, ByVal pPath As String) As Boolean
        Dim path As String = IniPath(pPath & "")
        Dim lines As New List(Of String)
        If IO.File.Exists(path) Then lines.AddRange(IO.File.ReadAllLines(path))
        Dim lastLine As Integer
        Dim i As Integer = FindKey(lines, pSection, pKey, lastLine)
        Dim entry As String = pKey & "=" & pValue
        If i >= 0 Then
            lines(i) = entry
        ElseIf lastLine >= 0 Then
            lines.Insert(lastLine, entry)
        Else
            lines.Add("[" & pSection & "]")
            lines.Add(entry)
        End If
        IO.File.WriteAllLines(path, lines.ToArray())
        Return True
    End Function
End Module
