''' <summary>
''' Gets and posts pages as a browser does: keeps the session cookie, follows redirects, and posts a
''' form back with its hidden fields (__VIEWSTATE and the others) and current values.
''' </summary>
Public Class Browser
    Private ReadOnly _base As String
    Private ReadOnly _cookies As New CookieContainer()
    Public Url As String
    Public Html As String = ""

    Public Sub New(ByVal baseUrl As String)
        _base = baseUrl
    End Sub

    Public Function [Get](ByVal relativeUrl As String) As String
        Return Send(New Uri(New Uri(_base), relativeUrl).ToString(), Nothing)
    End Function

    ''' <summary>
    ''' Posts the current page's form with the given fields changed. A button is named by its field
    ''' name (its value is sent); a LinkButton or AutoPostBack control by eventTarget.
    ''' </summary>
    Public Function Post(ByVal fields As Dictionary(Of String, String), Optional ByVal eventTarget As String = "") As String
        Dim values As Dictionary(Of String, String) = FormFields()
        values("__EVENTTARGET") = eventTarget
        If Not values.ContainsKey("__EVENTARGUMENT") Then values("__EVENTARGUMENT") = ""
        If fields IsNot Nothing Then
            For Each kv As KeyValuePair(Of String, String) In fields
                values(kv.Key) = kv.Value
            Next
        End If
        Dim action As Match = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase)
        Dim target As String = Url
        If action.Success AndAlso action.Groups(1).Value <> "" Then target = New Uri(New Uri(Url), WebUtility.HtmlDecode(action.Groups(1).Value)).ToString()
        Dim body As String = String.Join("&", values.Select(Function(kv) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value)))
        Return Send(target, body)
    End Function

    ''' <summary>Clicks a submit button: posts the form with the button's name and value.</summary>
    Public Function Click(ByVal buttonName As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing) As String
        Dim all As New Dictionary(Of String, String)
        If fields IsNot Nothing Then all = New Dictionary(Of String, String)(fields)
        Dim m As Match = Regex.Match(Html, "<input[^>]*name=""" & Regex.Escape(buttonName) & """[^>]*>", RegexOptions.IgnoreCase)
        Dim v As Match = Regex.Match(m.Value, "value=""([^""]*)""", RegexOptions.IgnoreCase)
        all(buttonName) = If(v.Success, WebUtility.HtmlDecode(v.Groups(1).Value), buttonName)
        Return Post(all)
    End Function

    ''' <summary>Clicks an image button: posts the form with its x and y and the given fields changed.</summary>
    Public Function ClickImage(ByVal name As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing) As String
        Dim all As New Dictionary(Of String, String)
        If fields IsNot Nothing Then all = New Dictionary(Of String, String)(fields)
        all(name & ".x") = "1"
        all(name & ".y") = "1"
        Return Post(all)
    End Function

    ''' <summary>The messages of the page's alert() calls, joined by |.</summary>
    Public Function Alerts() As String
        Return String.Join("|", Regex.Matches(Html, "alert\s*\('([^']*)'").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>
    ''' The rows (tr) holding controls of the grid whose cells show the text (any such row when the
    ''' text is empty).
    ''' </summary>
    Private Function GridRows(ByVal grid As String, ByVal text As String) As IEnumerable(Of String)
        Return Regex.Matches(Html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(row) row.Value).
            Where(Function(row) row.Contains(grid & "$ctl") AndAlso (text = "" OrElse row.Contains(">" & text & "<")))
    End Function

    ''' <summary>The first row (tr) of the grid that shows the text, or Nothing.</summary>
    Public Function GridRow(ByVal grid As String, ByVal text As String) As String
        Return GridRows(grid, text).FirstOrDefault()
    End Function

    ''' <summary>The postback target of the link (Select unless named) in the grid row showing the text, or Nothing.</summary>
    Public Function SelectTarget(ByVal grid As String, Optional ByVal text As String = "", Optional ByVal linkText As String = "Select") As String
        For Each row As String In GridRows(grid, text)
            Dim m As Match = Regex.Match(row, "__doPostBack\((?:&#39;|')(" & grid & "\$ctl\d+\$ctl\d+)(?:&#39;|')[^>]*>" & linkText & "<")
            If m.Success Then Return m.Groups(1).Value
        Next
        Return Nothing
    End Function

    ''' <summary>Selects the grid row that shows the text (posts its Select link).</summary>
    Public Function SelectRow(ByVal grid As String, Optional ByVal text As String = "") As String
        Dim target As String = SelectTarget(grid, text)
        If target Is Nothing Then Throw New Xunit.Sdk.XunitException("no row showing " & text & " in " & grid)
        Return Post(Nothing, target)
    End Function

    ''' <summary>The field name of the check box (box is its id) in the grid row that shows the text, or Nothing.</summary>
    Public Function CheckBoxName(ByVal grid As String, ByVal box As String, ByVal text As String) As String
        For Each row As String In GridRows(grid, text)
            Dim m As Match = Regex.Match(row, "name=""(" & grid & "\$ctl\d+\$" & box & ")""")
            If m.Success Then Return m.Groups(1).Value
        Next
        Return Nothing
    End Function

    ''' <summary>The form's fields as the page now holds them: inputs (checked boxes only), selects, text areas.</summary>
    Public Function FormFields() As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim tag As String = m.Value
            Dim name As String = Attr(tag, "name")
            If name Is Nothing Then Continue For
            Dim type As String = If(Attr(tag, "type"), "text").ToLower()
            If type = "submit" OrElse type = "button" OrElse type = "image" OrElse type = "reset" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(tag, "\schecked", RegexOptions.IgnoreCase) Then Continue For
            result(name) = If(Attr(tag, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name As String = Attr(m.Groups(1).Value, "name")
            If name Is Nothing Then Continue For
            Dim opts As MatchCollection = Regex.Matches(m.Groups(2).Value, "<option([^>]*)>", RegexOptions.IgnoreCase)
            For Each o As Match In opts
                If Regex.IsMatch(o.Groups(1).Value, "selected", RegexOptions.IgnoreCase) Then result(name) = Attr(o.Groups(1).Value, "value")
            Next
            If Not result.ContainsKey(name) AndAlso opts.Count > 0 Then result(name) = Attr(opts(0).Groups(1).Value, "value")
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name As String = Attr(m.Groups(1).Value, "name")
            If name IsNot Nothing Then result(name) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ChrW(13), ChrW(10)))
        Next
        Return result
    End Function

    ''' <summary>The text of the element with this id (a label, span or text area), tags removed.</summary>
    Public Function Text(ByVal id As String) As String
        Dim m As Match = Regex.Match(Html, "<(\w+)[^>]*\sid=""" & Regex.Escape(id) & """[^>]*>(.*?)</\1>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Return Nothing
        Return WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]+>", "")).Trim()
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        If m.Success Then Return WebUtility.HtmlDecode(m.Groups(1).Value)
        Return Nothing
    End Function

    Private Function Send(ByVal absoluteUrl As String, ByVal body As String) As String
        Dim req As HttpWebRequest = CType(WebRequest.Create(absoluteUrl), HttpWebRequest)
        req.CookieContainer = _cookies
        req.AllowAutoRedirect = True
        req.Timeout = 120000
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            Using s As Stream = req.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using resp
            Url = resp.ResponseUri.ToString()
            Using r As New StreamReader(resp.GetResponseStream())
                Html = r.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function
End Class

''' <summary>Builds the fields to post: Fields("txtID", "supervisor", "txtPW", "secret") pairs each name with the value after it.</summary>
Public Module PostedFields
    Public Function Fields(ParamArray namesAndValues() As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For i As Integer = 0 To namesAndValues.Length - 2 Step 2
            result(namesAndValues(i)) = namesAndValues(i + 1)
        Next
        Return result
    End Function
End Module
