' Part of the stand-in for System.Data.OleDb over SQLite (Mono has no OleDb; see OleDbConnection.vb).
' Translates the Jet and SQL Server text the code writes into SQLite, only where they differ:
'   True/False -> -1/0; #date# -> 'yyyy-MM-dd HH:mm:ss' (the text Mono.Data.Sqlite stores for a date);
'   "text" -> 'text'; SELECT TOP n -> LIMIT n; DISTINCTROW -> DISTINCT; @name -> ? (bound by position);
'   a + b -> jetadd(a, b) (adds numbers, joins strings); a & b -> jetcat(a, b) (Null joins as '');
'   ISNULL(x) / ISNULL(x, y) -> jetisnull(...); CONVERT(type, x) -> CAST(x AS type);
'   {guid {...}} and GUID text -> lowercase GUID text; UPDATE .. SET T.c = -> SET c =; UNION (SELECT ..) ->
'   UNION SELECT ..; IN((SELECT ..)) -> IN(SELECT ..); DELETE T.c FROM -> DELETE FROM.
' IIf, Coalesce, Abs, CASE, CAST and the aggregates are SQLite's own.

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Turns Jet and SQL Server statement text into SQLite text in three passes. Parse splits the
    ''' text into tokens, with each parenthesised part as a nested group. Rewrite then changes the
    ''' token list in place, level by level, and counts the ? placeholders. Emit joins the tokens
    ''' back into text. Results are cached by the exact input text, and the whole cache is emptied
    ''' once it holds more than 5000 entries.
    ''' </summary>
    Friend Module JetSql

        Private Class Item
            Public Text As String          ' token text (Nothing for a group)
            Public Kind As Char            ' W word, S string, N number, P parameter, O operator, ' ' space, G group
            Public Children As List(Of Item)
        End Class

        Private ReadOnly Cache As New Concurrent.ConcurrentDictionary(Of String, Tuple(Of String, Integer))

        ''' <summary>The SQLite text for a Jet/SQL Server statement, and its number of ? placeholders.</summary>
        Public Function Translate(ByVal sql As String, ByRef placeholders As Integer) As String
            Dim hit As Tuple(Of String, Integer) = Nothing
            If Not Cache.TryGetValue(sql, hit) Then
                Dim pos As Integer = 0
                Dim items As List(Of Item) = Parse(sql, pos)
                Dim count As Integer = 0
                Rewrite(items, count)
                hit = Tuple.Create(Emit(items), count)
                If Cache.Count > 5000 Then Cache.Clear()
                Cache(sql) = hit
            End If
            placeholders = hit.Item2
            Return hit.Item1
        End Function

        Private ReadOnly GuidPattern As New Regex("^\{?[0-9a-fA-F]{8}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{12}\}?$")

        ''' <summary>GUIDs are kept as lowercase text without braces; other text passes unchanged.</summary>
        Public Function GuidText(ByVal text As String) As String
            If text.Length < 36 OrElse text.Length > 38 OrElse Not GuidPattern.IsMatch(text) Then Return text
            Return New Guid(text).ToString("D")
        End Function

        Private Function Tok(ByVal kind As Char, ByVal text As String) As Item
            Return New Item With {.Kind = kind, .Text = text}
        End Function

        ' Splits the text into tokens, nesting parenthesised parts as groups; a dotted name is one word.
        Private Function Parse(ByVal s As String, ByRef i As Integer) As List(Of Item)
            Dim list As New List(Of Item)
            Dim d As Date
            While i < s.Length
                Dim c As Char = s(i)
                Dim start As Integer = i
                If c = ")"c Then
                    i += 1
                    Return list
                ElseIf c = "("c Then
                    i += 1
                    list.Add(New Item With {.Kind = "G"c, .Children = Parse(s, i)})
                ElseIf Char.IsWhiteSpace(c) Then
                    While i < s.Length AndAlso Char.IsWhiteSpace(s(i))
                        i += 1
                    End While
                    list.Add(Tok(" "c, " "))
                ElseIf c = "'"c OrElse c = """"c Then
                    Dim sb As New StringBuilder()
                    i += 1
                    While i < s.Length
                        If s(i) = c Then
                            If i + 1 < s.Length AndAlso s(i + 1) = c Then
                                sb.Append(c)
                                i += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        sb.Append(s(i))
                        i += 1
                    End While
                    i += 1
                    list.Add(Tok("S"c, "'" & GuidText(sb.ToString()).Replace("'", "''") & "'"))
                ElseIf c = "{"c AndAlso s.IndexOf("}"c, i) > i Then
                    Dim e As Integer = s.IndexOf("}"c, i)
                    Dim inner As String = s.Substring(i + 1, e - i - 1)
                    If inner.StartsWith("guid", StringComparison.OrdinalIgnoreCase) Then
                        inner = inner.Substring(4).Trim().TrimStart("{"c)
                        e = s.IndexOf("}"c, e + 1)
                    End If
                    i = e + 1
                    list.Add(Tok("S"c, "'" & GuidText(inner) & "'"))
                ElseIf c = "#"c AndAlso s.IndexOf("#"c, i + 1) > i AndAlso
                       Date.TryParse(s.Substring(i + 1, s.IndexOf("#"c, i + 1) - i - 1), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                    i = s.IndexOf("#"c, i + 1) + 1
                    list.Add(Tok("S"c, "'" & d.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"))
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < s.Length AndAlso Char.IsDigit(s(i + 1))) Then
                    While i < s.Length AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "."c)
                        i += 1
                    End While
                    list.Add(Tok("N"c, s.Substring(start, i - start)))
                ElseIf c = "?"c Then
                    i += 1
                    list.Add(Tok("P"c, "?"))
                ElseIf c = "@"c AndAlso i + 1 < s.Length AndAlso s(i + 1) <> "@"c Then
                    i += 1
                    While i < s.Length AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c)
                        i += 1
                    End While
                    list.Add(Tok("P"c, "?"))
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "["c OrElse c = "@"c Then
                    Do
                        If i < s.Length AndAlso s(i) = "["c Then
                            Dim e As Integer = s.IndexOf("]"c, i)
                            i = If(e < 0, s.Length, e + 1)
                        ElseIf i < s.Length AndAlso s(i) = "*"c Then
                            i += 1
                        Else
                            While i < s.Length AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "@"c OrElse s(i) = "$"c)
                                i += 1
                            End While
                        End If
                        If i + 1 < s.Length AndAlso s(i) = "."c AndAlso (Char.IsLetter(s(i + 1)) OrElse s(i + 1) = "["c OrElse s(i + 1) = "*"c OrElse s(i + 1) = "_"c) Then
                            i += 1
                        Else
                            Exit Do
                        End If
                    Loop
                    list.Add(Tok("W"c, s.Substring(start, i - start)))
                Else
                    Dim two As String = If(i + 1 < s.Length, s.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "||" Then
                        i += 2
                        list.Add(Tok("O"c, two))
                    Else
                        i += 1
                        list.Add(Tok("O"c, c.ToString()))
                    End If
                End If
            End While
            Return list
        End Function

        Private Function IsWord(ByVal it As Item, ByVal word As String) As Boolean
            Return it IsNot Nothing AndAlso it.Kind = "W"c AndAlso String.Equals(it.Text, word, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function NextSolid(ByVal items As List(Of Item), ByVal k As Integer) As Integer
            k += 1
            While k < items.Count AndAlso items(k).Kind = " "c
                k += 1
            End While
            Return k
        End Function

        Private ReadOnly Boundaries As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "ON", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER",
            "ORDER", "GROUP", "BY", "HAVING", "UNION", "ALL", "SET", "VALUES", "INTO", "INSERT", "UPDATE", "DELETE",
            "CASE", "WHEN", "THEN", "ELSE", "END", "BETWEEN", "LIKE", "IN", "IS", "DISTINCT", "LIMIT", "ASC", "DESC", "EXISTS"}

        Private Function IsBoundary(ByVal it As Item) As Boolean
            If it.Kind = "W"c Then Return Boundaries.Contains(it.Text)
            If it.Kind = "O"c Then Return Not (it.Text = "+" OrElse it.Text = "-" OrElse it.Text = "*" OrElse it.Text = "/" OrElse it.Text = "&" OrElse it.Text = "||" OrElse it.Text = "%")
            Return False
        End Function

        ' Rewrites one level (and the groups inside it) in place; counts the placeholders.
        Private Sub Rewrite(ByVal items As List(Of Item), ByRef count As Integer)
            Dim limit As String = Nothing
            Dim inSet As Boolean = False
            Dim k As Integer = 0
            While k < items.Count
                Dim it As Item = items(k)
                If it.Kind = "P"c Then count += 1
                If it.Kind = "W"c Then
                    Dim nx As Integer = NextSolid(items, k)
                    Dim nextIsGroup As Boolean = nx < items.Count AndAlso items(nx).Kind = "G"c
                    If IsWord(it, "SET") Then inSet = True
                    If IsWord(it, "WHERE") OrElse IsWord(it, "FROM") Then inSet = False
                    If inSet AndAlso it.Text.Contains(".") AndAlso nx < items.Count AndAlso items(nx).Text = "=" Then
                        it.Text = it.Text.Substring(it.Text.LastIndexOf("."c) + 1)     ' Jet: SET Table.Column = ...
                    End If
                    If (IsWord(it, "UNION") OrElse IsWord(it, "ALL")) AndAlso nextIsGroup Then
                        Dim g As List(Of Item) = items(nx).Children
                        Dim first As Item = g.FirstOrDefault(Function(x) x.Kind <> " "c)
                        If IsWord(first, "SELECT") Then                                      ' Jet: UNION (SELECT ...)
                            items.RemoveAt(nx)
                            items.InsertRange(nx, g)
                            items.Insert(nx + g.Count, Tok(" "c, " "))
                        End If
                    End If
                    If IsWord(it, "IN") AndAlso nextIsGroup Then
                        Dim g As List(Of Item) = items(nx).Children.Where(Function(x) x.Kind <> " "c).ToList()
                        If g.Count = 1 AndAlso g(0).Kind = "G"c AndAlso IsWord(g(0).Children.FirstOrDefault(Function(x) x.Kind <> " "c), "SELECT") Then
                            items(nx).Children = g(0).Children                                   ' Jet: IN((SELECT ...))
                        End If
                    End If
                    If IsWord(it, "DELETE") AndAlso nx < items.Count AndAlso Not IsWord(items(nx), "FROM") Then
                        Dim f As Integer = items.FindIndex(nx, Function(x) IsWord(x, "FROM"))
                        If f > nx Then items.RemoveRange(nx, f - nx)                         ' Jet: DELETE Table.* FROM ...
                    End If
                    If IsWord(it, "True") Then
                        it.Kind = "N"c : it.Text = "-1"
                    ElseIf IsWord(it, "False") Then
                        it.Kind = "N"c : it.Text = "0"
                    ElseIf IsWord(it, "DISTINCTROW") Then
                        it.Text = "DISTINCT"
                    ElseIf IsWord(it, "TOP") AndAlso nx < items.Count AndAlso items(nx).Kind = "N"c Then
                        limit = items(nx).Text
                        items.RemoveRange(k, nx - k + 1)
                        Continue While
                    ElseIf IsWord(it, "ISNULL") AndAlso nextIsGroup Then
                        it.Text = "jetisnull"
                    ElseIf IsWord(it, "CONVERT") AndAlso nextIsGroup Then
                        Dim g As List(Of Item) = items(nx).Children
                        Dim comma As Integer = g.FindIndex(Function(x) x.Kind = "O"c AndAlso x.Text = ",")
                        If comma > 0 Then
                            Dim typeName As String = g.First(Function(x) x.Kind = "W"c).Text.ToUpperInvariant()
                            Dim rest As List(Of Item) = g.Skip(comma + 1).ToList()
                            Dim comma2 As Integer = rest.FindIndex(Function(x) x.Kind = "O"c AndAlso x.Text = ",")
                            ' A third CONVERT argument, SQL Server's style code, is dropped here.
                            ' A styled date or number conversion therefore gives SQLite's plain
                            ' CAST result instead of the styled format.
                            If comma2 >= 0 Then rest.RemoveRange(comma2, rest.Count - comma2)
                            rest.AddRange({Tok(" "c, " "), Tok("W"c, "AS"), Tok(" "c, " "),
                                Tok("W"c, If(typeName.Contains("CHAR") OrElse typeName.Contains("TEXT") OrElse typeName.Contains("DATE"), "TEXT", If(typeName.Contains("INT"), "INTEGER", "REAL")))})
                            items(nx).Children = rest
                            it.Text = "CAST"
                        End If
                    End If
                ElseIf it.Kind = "G"c Then
                    Rewrite(it.Children, count)
                End If
                k += 1
            End While
            JoinOperators(items)
            If limit IsNot Nothing Then
                Dim tail As Integer = items.Count
                While tail > 0 AndAlso (items(tail - 1).Kind = " "c OrElse (items(tail - 1).Kind = "O"c AndAlso items(tail - 1).Text = ";"))
                    tail -= 1
                End While
                items.Insert(tail, Tok("W"c, " LIMIT " & limit))
            End If
        End Sub

        ' Within each run of tokens between boundaries, turns + and & into jetadd / jetcat calls.
        Private Sub JoinOperators(ByVal items As List(Of Item))
            Dim k As Integer = 0
            While k < items.Count
                If IsBoundary(items(k)) Then
                    k += 1
                    Continue While
                End If
                Dim e As Integer = k
                While e < items.Count AndAlso Not IsBoundary(items(e))
                    e += 1
                End While
                Dim seg As List(Of Item) = items.GetRange(k, e - k).Where(Function(x) x.Kind <> " "c).ToList()
                If seg.Any(Function(x) x.Kind = "O"c AndAlso (x.Text = "+" OrElse x.Text = "&")) Then
                    Dim text As String = Concatenation(seg)
                    items.RemoveRange(k, e - k)
                    items.Insert(k, Tok("W"c, " " & text & " "))
                    e = k + 1
                End If
                k = e
            End While
        End Sub

        ' & binds looser than + and -, which bind looser than everything else in a run.
        Private Function Concatenation(ByVal seg As List(Of Item)) As String
            Dim parts As New List(Of String)
            Dim current As New List(Of Item)
            For Each it As Item In seg
                If it.Kind = "O"c AndAlso it.Text = "&" Then
                    parts.Add(Addition(current))
                    current = New List(Of Item)
                Else
                    current.Add(it)
                End If
            Next
            parts.Add(Addition(current))
            If parts.Count = 1 Then Return parts(0)
            Return "jetcat(" & String.Join(", ", parts) & ")"
        End Function

        Private Function Addition(ByVal seg As List(Of Item)) As String
            Dim acc As String = Nothing
            Dim op As String = Nothing
            Dim term As New List(Of Item)
            For n As Integer = 0 To seg.Count
                Dim it As Item = If(n < seg.Count, seg(n), Nothing)
                Dim binary As Boolean = it IsNot Nothing AndAlso it.Kind = "O"c AndAlso (it.Text = "+" OrElse it.Text = "-") AndAlso
                    term.Count > 0 AndAlso term(term.Count - 1).Kind <> "O"c
                If it Is Nothing OrElse binary Then
                    Dim t As String = Emit(term)
                    If acc Is Nothing Then
                        acc = t
                    ElseIf op = "+" Then
                        acc = "jetadd(" & acc & ", " & t & ")"
                    Else
                        acc = "(" & acc & " - " & t & ")"
                    End If
                    If it IsNot Nothing Then op = it.Text
                    term = New List(Of Item)
                Else
                    term.Add(it)
                End If
            Next
            Return acc
        End Function

        Private Function Emit(ByVal items As List(Of Item)) As String
            Dim sb As New StringBuilder()
            For Each it As Item In items
                If it.Kind = "G"c Then
                    sb.Append("(").Append(Emit(it.Children)).Append(")")
                Else
                    sb.Append(it.Text)
                End If
            Next
            Return sb.ToString()
        End Function

    End Module

    ''' <summary>Jet IsNull(x) (-1 when Null) and SQL Server ISNULL(x, y) (y when x is Null).</summary>
    <SqliteFunction(Name:="jetisnull", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetIsNull
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args.Length = 1 Then Return If(IsDBNull(args(0)) OrElse args(0) Is Nothing, -1, 0)
            Return If(IsDBNull(args(0)) OrElse args(0) Is Nothing, args(1), args(0))
        End Function
    End Class

    ''' <summary>The + of Jet and SQL Server: adds numbers, joins strings, adds days to a date; Null gives Null.</summary>
    <SqliteFunction(Name:="jetadd", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetAdd
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim a As Object = args(0), b As Object = args(1)
            If a Is Nothing OrElse b Is Nothing OrElse IsDBNull(a) OrElse IsDBNull(b) Then Return DBNull.Value
            Dim sa As Boolean = TypeOf a Is String, sb As Boolean = TypeOf b Is String
            If sa AndAlso sb Then Return CStr(a) & CStr(b)
            If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
            Dim da, db As Double
            If (sa AndAlso Not Double.TryParse(CStr(a), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, da)) OrElse
               (sb AndAlso Not Double.TryParse(CStr(b), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, db)) Then
                Dim d As Date
                Dim text As String = If(sa, CStr(a), CStr(b))
                If Date.TryParse(text, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                    ' Date plus number returns the shifted date as text in the stored 'yyyy-MM-dd
                    ' HH:mm:ss' form, where Jet and SQL Server return a date value.
                    Return d.AddDays(Convert.ToDouble(If(sa, b, a), Globalization.CultureInfo.InvariantCulture)).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                End If
                ' A string that is neither a number nor a date is joined with the other value as
                ' text; for example, 'abc' + 1 gives 'abc1'. Jet and SQL Server raise a type
                ' mismatch or conversion error for such an addition.
                Return Convert.ToString(a, Globalization.CultureInfo.InvariantCulture) & Convert.ToString(b, Globalization.CultureInfo.InvariantCulture)
            End If
            If Not sa Then da = Convert.ToDouble(a, Globalization.CultureInfo.InvariantCulture)
            If Not sb Then db = Convert.ToDouble(b, Globalization.CultureInfo.InvariantCulture)
            Return da + db
        End Function
    End Class

    ''' <summary>Jet's &amp;: joins the values as text, a Null counting as empty; all Null gives Null.</summary>
    <SqliteFunction(Name:="jetcat", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCat
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim sb As New StringBuilder()
            Dim any As Boolean = False
            For Each a As Object In args
                If a IsNot Nothing AndAlso Not IsDBNull(a) Then
                    any = True
                    sb.Append(Convert.ToString(a, Globalization.CultureInfo.InvariantCulture))
                End If
            Next
            Return If(any, CObj(sb.ToString()), DBNull.Value)
        End Function
    End Class

End Namespace
