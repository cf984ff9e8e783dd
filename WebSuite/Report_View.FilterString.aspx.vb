' Two page helpers live here. One builds a small styled HTML error panel showing request details
' and a message. The other turns a report selection formula such as "({Invoice.Total} >= 10 AND
' {Invoice.Total} <= 50)" into readable "name: from to to" lines joined by "^". The formula is
' processed as one string in stages: keyword casing and spacing are normalized, clauses are
' rebracketed, parenthesized clauses are extracted and filtered, then each clause's bounds are
' parsed by operator. Each stage depends on the spacing and brackets left by the one before, so
' their order matters.
Imports System.Drawing.Printing
Imports System.Net.Dns
Imports System.Net.Mail
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports System.Web.UI.Page
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class Report_View
    Inherits System.Web.UI.Page

#Region " Functions "

#Region " Global Functions:    (Applies To All Reports) "

#Region " gf_BuildHTMLErrMsg  : This Function Is Used To Build A Custom Error Message Screen In HTML Format "

    ''' <summary>
    ''' Returns a fragment made of a style block and a centered table of label/value rows: client
    ''' address, user agent, full request URL, current time and the supplied message. The table's
    ''' dark background shows through the 1-pixel cellspacing as borders between the grey label
    ''' cells and white value cells.
    ''' </summary>
    Function gf_BuildHTMLErrMsg(ByVal pErrMessage As String) As String

        Dim vHTMLStr As New System.Text.StringBuilder

        ' The three CSS classes defined here (basix, header1, tlbbkground1) are the ones the table
        ' rows below refer to, so renaming one means changing both places.
        vHTMLStr.Append("<style type=""text/css"">")
        vHTMLStr.Append("<!--")
        vHTMLStr.Append(".basix {")
        vHTMLStr.Append("font-family: Verdana, Arial, Helvetica, sans-serif;")
        vHTMLStr.Append("font-size: 12px;")
        vHTMLStr.Append("}")
        vHTMLStr.Append(".header1 {")
        vHTMLStr.Append("font-family: Verdana, Arial, Helvetica, sans-serif;")
        vHTMLStr.Append("font-size: 12px;")
        vHTMLStr.Append("font-weight: bold;")
        vHTMLStr.Append("color: #000099;")
        vHTMLStr.Append("}")
        vHTMLStr.Append(".tlbbkground1 {")
        vHTMLStr.Append("background-color: #000099;")
        vHTMLStr.Append("}")
        vHTMLStr.Append("-->")
        vHTMLStr.Append("</style>")
        vHTMLStr.Append("<table width=""85%"" border=""0"" align=""center"" cellpadding=""5"" cellspacing=""1"" class=""tlbbkground1"">")
        vHTMLStr.Append("<tr bgcolor=""#eeeeee"">")
        vHTMLStr.Append("<td colspan=""2"" class=""header1"">Page Error</td>")
        vHTMLStr.Append("</tr>")
        vHTMLStr.Append("<tr>")
        vHTMLStr.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>IP Address</td>")
        ' The request-supplied values and the message are passed through HtmlEncode so characters
        ' such as "<" or "&" in them are shown as text instead of being read as markup.
        vHTMLStr.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Request.ServerVariables("REMOTE_ADDR")) & "</td>")
        vHTMLStr.Append("</tr>")
        vHTMLStr.Append("<tr>")
        vHTMLStr.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>User Agent</td>")
        vHTMLStr.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Request.ServerVariables("HTTP_USER_AGENT")) & "</td>")
        vHTMLStr.Append("</tr>")
        vHTMLStr.Append("<tr>")
        vHTMLStr.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Page</td>")
        vHTMLStr.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(Request.Url.AbsoluteUri) & "</td>")
        vHTMLStr.Append("</tr>")
        vHTMLStr.Append("<tr>")
        vHTMLStr.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Time</td>")
        ' DateTime.Now is turned into text by the default Date-to-String conversion, so its format
        ' follows the server's current culture.
        vHTMLStr.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & DateTime.Now & " EST</td>")
        vHTMLStr.Append("</tr>")
        vHTMLStr.Append("<tr>")
        vHTMLStr.Append("<td width=""100"" align=""right"" bgcolor=""#eeeeee"" class=""header1"" nowrap>Details</td>")
        vHTMLStr.Append("<td bgcolor=""#FFFFFF"" class=""basix"">" & HttpUtility.HtmlEncode(pErrMessage) & "</td>")
        vHTMLStr.Append("</tr>")
        vHTMLStr.Append("</table>")

        Dim vFuncReturnVal As String
        vFuncReturnVal = vHTMLStr.ToString

        Return vFuncReturnVal

    End Function
#End Region

#End Region

#Region " Custom Report Functions "
    ''' <summary>
    ''' The whole body sits in one Try, so an out-of-range Substring, an unparseable date or a
    ''' missing clause all end in the Catch. A successful result always has at least one entry
    ''' containing ": ", so an empty return means the parse failed or no usable clause was found.
    ''' </summary>
    Function fp_MakeFilterString(ByVal Sel_Formula As String) As String


        Try


            Dim count As Integer = 0
            Dim length As Integer
            Dim param_str() As String
            Dim temp_fname_bef() As String
            Dim temp_fname_af() As String
            Dim temp_fvalue_bef() As String
            Dim temp_fvalue_af() As String
            Dim Field_name_arr() As String
            Dim u As Integer
            Dim tempDateVal_g As Date
            Dim tempDateVal_l As Date
            Dim filterstring As String = ""


            count = 0
            u = 0
            ' Wrapping the formula in parentheses makes the whole formula a clause that the "("
            ' scan further down can pick up, e.g. "{T.F} = 5" becomes "({T.F} = 5)". A Nothing
            ' formula skips this block and then fails on the next Replace.
            If Not Sel_Formula = "" Then
                Sel_Formula = Sel_Formula.Trim()

                If Not Sel_Formula.StartsWith("(") Then
                    Sel_Formula = "(" & Sel_Formula & ")"
                End If

            End If

            ' Quotes are stripped so that quoted literals such as 'Paid' come through as bare
            ' values in the output.
            Sel_Formula = Sel_Formula.Replace("'", "")

            ' Only the lower-case and capitalized spellings listed here are uppercased. Later
            ' steps search for the exact tokens " AND ", " OR ", " IN ", " DATE " and " TO ", so
            ' any other spelling is not recognized.
            Sel_Formula = Sel_Formula.Replace(" and ", " AND ")
            Sel_Formula = Sel_Formula.Replace(" And ", " AND ")
            Sel_Formula = Sel_Formula.Replace(")and ", ") AND ")
            Sel_Formula = Sel_Formula.Replace(")And ", ") AND ")

            Sel_Formula = Sel_Formula.Replace(" or ", " OR ")
            Sel_Formula = Sel_Formula.Replace(" Or ", " OR ")
            Sel_Formula = Sel_Formula.Replace(")or ", ") OR ")
            Sel_Formula = Sel_Formula.Replace(")Or ", ") OR ")

            Sel_Formula = Sel_Formula.Replace(" in ", " IN ")
            Sel_Formula = Sel_Formula.Replace(" In ", " IN ")
            Sel_Formula = Sel_Formula.Replace(")in ", " IN ")
            Sel_Formula = Sel_Formula.Replace(")In ", " IN ")
            Sel_Formula = Sel_Formula.Replace("}in ", "} IN ")

            Sel_Formula = Sel_Formula.Replace(" date ", " DATE ")
            Sel_Formula = Sel_Formula.Replace(" Date ", " DATE ")
            Sel_Formula = Sel_Formula.Replace("Date(", " DATE(")

            Sel_Formula = Sel_Formula.Replace(" to ", " TO ")
            Sel_Formula = Sel_Formula.Replace(" To ", " TO ")
            Sel_Formula = Sel_Formula.Replace(")to ", ") TO ")
            Sel_Formula = Sel_Formula.Replace(")To ", ") TO ")

            ' The three-space variant is replaced before the two-space ones, so each run of extra
            ' spaces around AND collapses to a single " AND ".
            Sel_Formula = Sel_Formula.Replace("   AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND ", " AND ")
            Sel_Formula = Sel_Formula.Replace(" AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace(")AND ", ") AND ")

            Dim fld_bef As String = ""
            Dim fld_af As String = ""

            'BEGIN change the brackets of the selectionformula

            If Sel_Formula.Contains(" AND ") Then
                ' Each " AND " that is not already ") AND (" is checked. The code walks back to
                ' the nearest "{" to get the field before it and forward to the next "{" to get
                ' the field after it. When the two differ, the AND is rewritten as " ) AND (",
                ' which splits the clause in two. When they match, the clause is a range on one
                ' field and stays whole. Example: "({A.x} = 1 AND {B.y} = 2)" becomes "({A.x} = 1
                ' ) AND ({B.y} = 2)".
                For count = 0 To Sel_Formula.Length - 1
                    If count + 7 <= Sel_Formula.Length - 1 Then
                        If Sel_Formula.Substring(count + 1, 5) = " AND " Then
                            If Not Sel_Formula.Substring(count, 7) = ") AND (" Then
                                length = count
                                While Not Sel_Formula.Substring(length, 1) = "{"
                                    length = length - 1
                                End While

                                ' The scan stops with length on "{", so the Substring length works
                                ' out to the brace-to-brace span. fld_bef is therefore the full
                                ' "{Table.Field}" text including both braces.
                                fld_bef = Sel_Formula.Substring(length, Sel_Formula.IndexOf("}", length) - Sel_Formula.IndexOf("{", length) + 1)

                                length = count
                                While Not Sel_Formula.Substring(length, 1) = "{"
                                    length = length + 1
                                End While


                                fld_af = Sel_Formula.Substring(length, Sel_Formula.IndexOf("}", length) - Sel_Formula.IndexOf("{", length) + 1)

                                If Not fld_bef = fld_af Then
                                    Sel_Formula = Sel_Formula.Remove(count + 1, 5)
                                    Sel_Formula = Sel_Formula.Insert(count + 1, " ) AND (")
                                End If
                            End If
                        End If
                    End If
                Next
            End If


            fld_bef = ""
            fld_af = ""

            count = 0
            length = 0


            ' Unlike AND, every OR not already written as ") OR (" is split into its own clause
            ' without comparing fields, so both operands of an OR are listed separately.
            If Sel_Formula.Contains(" OR ") Then
                For count = 0 To Sel_Formula.Length - 1
                    If count + 6 <= Sel_Formula.Length - 1 Then
                        If Sel_Formula.Substring(count + 1, 4) = " OR " Then
                            If Not Sel_Formula.Substring(count, 6) = ") OR (" Then
                                Sel_Formula = Sel_Formula.Remove(count + 1, 4)
                                Sel_Formula = Sel_Formula.Insert(count + 1, " ) OR (")
                            End If
                        End If
                    End If
                Next
            End If

            'change the brackets of the selectionformula


            For count = 0 To Sel_Formula.Length - 1
                ' A "(" that is not the first character and not preceded by a space is replaced by
                ' a space. This turns call parentheses such as " DATE(2020,1,1)" into " DATE
                ' 2020,1,1)", so the only "(" characters left are clause openers.
                If Sel_Formula.Substring(count, 1) = "(" And count <> 0 Then

                    If Not Sel_Formula.Substring(count - 1, 1) = " " Then
                        Sel_Formula = Sel_Formula.Remove(count, 1)
                        Sel_Formula = Sel_Formula.Insert(count, " ")
                    End If

                End If
                ' A ")" is kept only when it closes a clause: it is the last character, lies in
                ' the final six characters, or is followed by " AND (" or " OR (". Any other ")",
                ' including one before " AND {" or " OR {", becomes a space so the clause
                ' extraction below does not stop early.
                If Sel_Formula.Substring(count, 1) = ")" And Not count = Sel_Formula.Length - 1 Then
                    If count + 6 <= Sel_Formula.Length - 1 Then
                        If Not (Sel_Formula.Substring(count + 1, 5) = " AND ") And Not (Sel_Formula.Substring(count + 1, 4) = " OR ") Then
                            Sel_Formula = Sel_Formula.Remove(count, 1)
                            Sel_Formula = Sel_Formula.Insert(count, " ")
                        Else
                            If Sel_Formula.Substring(count + 1, 6) = " AND {" Or Sel_Formula.Substring(count + 1, 5) = " OR {" Then
                                Sel_Formula = Sel_Formula.Remove(count, 1)
                                Sel_Formula = Sel_Formula.Insert(count, " ")
                            End If
                        End If
                    End If
                End If
            Next


            ' Swapping parentheses for spaces leaves doubled spaces around keywords and operators,
            ' so these passes restore the single-space forms that the parsing step searches for.
            Sel_Formula = Sel_Formula.Replace("   AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND  ", " AND ")
            Sel_Formula = Sel_Formula.Replace("  AND ", " AND ")
            Sel_Formula = Sel_Formula.Replace(" AND  ", " AND ")

            Sel_Formula = Sel_Formula.Replace("   OR  ", " OR ")
            Sel_Formula = Sel_Formula.Replace("  OR  ", " OR ")
            Sel_Formula = Sel_Formula.Replace("  OR ", " OR ")
            Sel_Formula = Sel_Formula.Replace(" OR  ", " OR ")

            Sel_Formula = Sel_Formula.Replace("   IN  ", " IN ")
            Sel_Formula = Sel_Formula.Replace("  IN  ", " IN ")
            Sel_Formula = Sel_Formula.Replace("  IN ", " IN ")
            Sel_Formula = Sel_Formula.Replace(" IN  ", " IN ")
            Sel_Formula = Sel_Formula.Replace("}IN ", "} IN ")

            Sel_Formula = Sel_Formula.Replace("   DATE ", " DATE ")
            Sel_Formula = Sel_Formula.Replace("  DATE  ", " DATE ")
            Sel_Formula = Sel_Formula.Replace("  DATE ", " DATE ")
            Sel_Formula = Sel_Formula.Replace(" DATE  ", " DATE ")

            Sel_Formula = Sel_Formula.Replace("   TO ", " TO ")
            Sel_Formula = Sel_Formula.Replace("  TO  ", " TO ")
            Sel_Formula = Sel_Formula.Replace("  TO ", " TO ")
            Sel_Formula = Sel_Formula.Replace(" TO  ", " TO ")

            Sel_Formula = Sel_Formula.Replace("   >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >=  ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace(" >=  ", " >= ")

            Sel_Formula = Sel_Formula.Replace("   >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >=  ", " >= ")
            Sel_Formula = Sel_Formula.Replace("  >= ", " >= ")
            Sel_Formula = Sel_Formula.Replace(" >=  ", " >= ")

            Sel_Formula = Sel_Formula.Replace("   <= ", " <= ")
            Sel_Formula = Sel_Formula.Replace("  <=  ", " <= ")
            Sel_Formula = Sel_Formula.Replace("  <= ", " <= ")
            Sel_Formula = Sel_Formula.Replace(" <=  ", " <= ")

            count = 0
            ' Pads every ">=" and "<=" with one space on each side, e.g. "{T.F}>=5" becomes "{T.F}
            ' >= 5". When a space is inserted before the operator, count moves forward one so it
            ' stays on the operator. The leading "(" keeps count - 1 in range at the start.
            While count < Sel_Formula.Length - 1
                If Sel_Formula.Substring(count, 2) = ">=" Or Sel_Formula.Substring(count, 2) = "<=" Then
                    If Not Sel_Formula.Substring(count - 1, 1) = " " Then
                        Sel_Formula = Sel_Formula.Insert(count, " ")
                        count = count + 1
                    End If
                    If Not Sel_Formula.Substring(count + 2, 1) = " " Then
                        Sel_Formula = Sel_Formula.Insert(count + 2, " ")
                    End If
                End If
                count = count + 1
            End While

            count = 0

            For count = 0 To Sel_Formula.Length - 1

                ' Each "(" begins a clause, and the clause text runs up to the next ")". A ")"
                ' that is missing makes IndexOf return -1, the Substring length goes negative, and
                ' the method returns empty.
                If Sel_Formula.Substring(count, 1) = "(" Then

                    ReDim Preserve Field_name_arr(u)
                    Field_name_arr(u) = Sel_Formula.Substring(count + 1, Sel_Formula.IndexOf(")", count) - 1 - count)

                    ' Clauses on "{@" formula fields, "<>", ISNULL, LIKE or the three named ID
                    ' fields are dropped. The array shrinks back by one, or becomes Nothing when
                    ' it held only this clause, and u is not advanced. If every clause is dropped,
                    ' the loop below fails on Nothing and the result is empty.
                    If Field_name_arr(u).Contains("{@") Or Field_name_arr(u).Contains("<>") Or Field_name_arr(u).ToUpper.Contains("ISNULL") Or Field_name_arr(u).ToUpper.Contains(" LIKE ") Or Field_name_arr(u).ToUpper.Contains("PAYMENT.PAYID") Or Field_name_arr(u).ToUpper.Contains("TRANSACTIONTABLE.TRANSACTIONID") Or Field_name_arr(u).ToUpper.Contains("VENDORBILL.VENDORBILLID") Then
                        If Not u = 0 Then
                            ReDim Preserve Field_name_arr(u - 1)
                        Else
                            Field_name_arr = Nothing
                        End If
                    Else
                        u = u + 1
                    End If

                End If


            Next




            count = 0
            ' Assigning Nothing to an Integer sets it to 0. Since u then rises once per iteration
            ' below, it always equals count in that loop.
            u = Nothing

            ' For each kept clause, the five working arrays are grown together so that index u
            ' refers to the same clause in all of them.
            For count = 0 To Field_name_arr.Length - 1

                ReDim Preserve param_str(u)
                ReDim Preserve temp_fvalue_bef(u)
                ReDim Preserve temp_fvalue_af(u)
                ReDim Preserve temp_fname_bef(u)
                ReDim Preserve temp_fname_af(u)

                ' Three spaces is the fallback shown for any bound the operator branches below do
                ' not fill in. A clause whose only operator is a strict ">" matches no branch and
                ' shows this fallback for both bounds.
                temp_fvalue_af(u) = "   "
                temp_fvalue_bef(u) = "   "

                ' The clause's first "{Table.Field}" is split at its first ".". temp_fname_af
                ' receives the part before the dot and temp_fname_bef the part after it, e.g.
                ' "{Invoice.Total} >= 10" gives "Invoice" and "Total".
                temp_fname_af(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf("{") + 1, Field_name_arr(count).IndexOf(".") - Field_name_arr(count).IndexOf("{") - 1)
                temp_fname_bef(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(".") + 1, Field_name_arr(count).IndexOf("}") - Field_name_arr(count).IndexOf(".") - 1)

                ' A ">=" clause is read as a range. Example: in "{Invoice.Total} >= 10 AND
                ' {Invoice.Total} <= 50", the lower bound is the text from ">=" plus 3 up to " AND
                ' " ("10"), and the upper bound is the text from "<=" plus 3 to the end ("50").
                If Field_name_arr(count).Contains(">=") Then
                    If Field_name_arr(count).Contains(" DATE ") Then
                        If Field_name_arr(count).IndexOf(" AND ") - Field_name_arr(count).IndexOf(" DATE ") - 6 > 0 Then
                            ' Assigning the substring to a Date uses VB's implicit string-to-date
                            ' conversion, and text that does not convert throws. tempDateVal_g and
                            ' tempDateVal_l are declared once for the whole method, so a bound not
                            ' found here keeps whatever they last held.
                            tempDateVal_g = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(" DATE ") + 6, Field_name_arr(count).IndexOf(" AND ") - Field_name_arr(count).IndexOf(" DATE ") - 6)
                        End If


                        If Field_name_arr(count).IndexOf(" <= DATE ") >= 0 AndAlso Not Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" <= DATE ") - 9 = 0 Then
                            tempDateVal_l = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(" <= DATE ") + 9, Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" <= DATE ") - 9)
                        End If

                        temp_fvalue_bef(u) = tempDateVal_g
                        temp_fvalue_af(u) = tempDateVal_l
                    Else
                        If Field_name_arr(count).IndexOf(" AND ") - Field_name_arr(count).IndexOf(">=") - 3 > 0 Then
                            temp_fvalue_bef(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(">=") + 3, Field_name_arr(count).IndexOf(" AND ") - Field_name_arr(count).IndexOf(">=") - 3)
                        End If

                        If Field_name_arr(count).Length - Field_name_arr(count).IndexOf("<=") - 3 > 0 Then
                            temp_fvalue_af(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf("<=") + 3, Field_name_arr(count).Length - Field_name_arr(count).IndexOf("<=") - 3)
                        End If
                    End If

                ElseIf Field_name_arr(count).Contains("<") Then
                    If Field_name_arr(count).Contains(" DATE ") Then
                        If Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" DATE ") - 6 > 0 Then
                            tempDateVal_g = #1/1/1900#
                            tempDateVal_l = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(" DATE ") + 6, Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" DATE ") - 6)
                        End If
                        temp_fvalue_bef(u) = tempDateVal_g
                        temp_fvalue_af(u) = tempDateVal_l
                    Else
                        If Field_name_arr(count).Length - Field_name_arr(count).IndexOf("<") - 3 > 0 Then
                            temp_fvalue_bef(u) = " --- "
                            temp_fvalue_af(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf("<") + 3, Field_name_arr(count).Length - Field_name_arr(count).IndexOf("<") - 3)
                        End If
                    End If
                ElseIf Field_name_arr(count).Contains("=") Then

                    param_str(u) = Field_name_arr(count).Replace("= ", "=")
                    param_str(u) = Field_name_arr(count).Replace(" =", "=")

                    ' For equality, the text after "=" becomes both the from and the to value, so
                    ' "{Invoice.Status} = Paid" shows " Paid  to   Paid", keeping the leading
                    ' space.
                    If Field_name_arr(count).Length - Field_name_arr(count).IndexOf("=") - 1 > 0 Then
                        temp_fvalue_bef(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf("=") + 1, Field_name_arr(count).Length - Field_name_arr(count).IndexOf("=") - 1)
                        temp_fvalue_af(u) = temp_fvalue_bef(u)
                    End If
                ElseIf Field_name_arr(count).Contains(" IN ") Then

                    ' Handles "IN x TO y" ranges, with or without DATE on each end. For example,
                    ' "{T.Qty} IN 1 TO 9" gives "1" as the lower bound and "9" as the upper bound.
                    If Field_name_arr(count).Contains(" IN DATE ") Then

                        If Field_name_arr(count).IndexOf(" TO ") - Field_name_arr(count).IndexOf(" DATE ") - 6 > 0 Then
                            tempDateVal_g = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(" DATE ") + 6, Field_name_arr(count).IndexOf(" TO ") - Field_name_arr(count).IndexOf(" DATE ") - 6)
                        End If

                        If Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" TO DATE ") - 9 > 0 Then
                            tempDateVal_l = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(" TO DATE ") + 9, Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" TO DATE ") - 9)
                        End If

                        temp_fvalue_bef(u) = tempDateVal_g
                        temp_fvalue_af(u) = tempDateVal_l
                    Else
                        If Field_name_arr(count).IndexOf(" TO ") - Field_name_arr(count).IndexOf(" IN ") - 4 > 0 Then
                            temp_fvalue_bef(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(" IN ") + 4, Field_name_arr(count).IndexOf(" TO ") - Field_name_arr(count).IndexOf(" IN ") - 4)
                        End If

                        If Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" TO ") - 4 > 0 Then
                            temp_fvalue_af(u) = Field_name_arr(count).Substring(Field_name_arr(count).IndexOf(" TO ") + 4, Field_name_arr(count).Length - Field_name_arr(count).IndexOf(" TO ") - 4)
                        End If
                    End If

                End If

                ' The indexes with count and with u refer to the same entry, because u equals
                ' count in this loop. Both bounds are passed through fp_MakeEasyFieldValue with
                ' the field part, and the display name comes from fp_MakeEasyFieldName with the
                ' field and table parts. Date bounds reach these calls as text through the default
                ' Date-to-String conversion.
                temp_fvalue_bef(u) = fp_MakeEasyFieldValue(temp_fname_bef(count), temp_fvalue_bef(u))
                temp_fvalue_af(u) = fp_MakeEasyFieldValue(temp_fname_bef(count), temp_fvalue_af(u))
                temp_fname_bef(u) = fp_MakeEasyFieldName(temp_fname_bef(count), temp_fname_af(count))

                If Not temp_fname_bef(u).Length <= 14 Then
                    param_str(u) = temp_fname_bef(u) & ": " & vbTab & temp_fvalue_bef(u) & "  to  " & temp_fvalue_af(u)
                Else
                    param_str(u) = temp_fname_bef(u) & ": " & vbTab & vbTab & temp_fvalue_bef(u) & "  to  " & temp_fvalue_af(u)
                End If
                temp_fname_bef(u) = temp_fname_bef(u) & ": "
                ' Each entry ends up in the form "<name>: " followed by three spaces, the from
                ' value, "  to  " and the to value.
                param_str(u) = temp_fname_bef(u) & "   " & temp_fvalue_bef(u) & "  to  " & temp_fvalue_af(u)
                u = u + 1
            Next
            count = 0

            ' The entries are joined with "^" and no trailing separator, so three entries A, B and
            ' C give "A^B^C".
            For count = 0 To param_str.Length - 1
                If count <> param_str.Length - 1 Then
                    filterstring = filterstring & param_str(count) & "^"
                Else
                    filterstring = filterstring & param_str(count)
                End If
            Next


            Return filterstring

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

#End Region

#End Region

End Class
