' Stand-in for the MYOB AccountRight API's OData $filter handling: decodes the query string and turns "field eq literal" terms joined by and/or (with parentheses) into a test on a stored JSON record.
Imports System.Globalization
Imports System.Text
Imports Newtonsoft.Json.Linq

Namespace StandIn.MyobSdk

    ''' <summary>
    ''' Parses "$filter=IsActive eq true and (CompanyName eq 'A' or LastName eq 'A')" style queries.
    ''' Literals: 'text' ('' is a quote), guid'...', true, false, numbers. Strings compare ignoring case.
    ''' A record without IsActive counts as active. Throws FormatException on anything else.
    ''' </summary>
    Friend Class ODataFilter

        Private Enum TokenKind
            Word
            Text
            GuidText
            OpenParen
            CloseParen
            EndOfText
        End Enum

        Private Class Token
            Public Kind As TokenKind
            Public Value As String
        End Class

        Private m_lstTokens As List(Of Token)
        Private m_intPos As Integer

        ''' <summary>The test for a query string; every record matches when it holds no $filter.</summary>
        Public Shared Function Parse(strQuery As String) As Func(Of JObject, Boolean)
            Dim strFilter As String = Nothing
            If Not String.IsNullOrEmpty(strQuery) Then
                ' Only $filter is read from the query; $top, $skip and $orderby are passed over
                ' here, whereas the AccountRight API applies them to the result.
                For Each strPart As String In strQuery.TrimStart("?"c).Split("&"c)
                    If strPart.StartsWith("$filter=", StringComparison.OrdinalIgnoreCase) Then strFilter = strPart.Substring(8)
                Next
            End If
            If strFilter Is Nothing Then Return Function(objRow) True

            ' Form-style URL decoding, as HttpUtility.UrlEncode produced the values.
            strFilter = Uri.UnescapeDataString(strFilter.Replace("+", " "))
            If strFilter.Trim().Length = 0 Then Return Function(objRow) True

            Dim objParser As New ODataFilter With {.m_lstTokens = Tokenise(strFilter), .m_intPos = 0}
            Dim fnTest As Func(Of JObject, Boolean) = objParser.ParseOr()
            If objParser.Peek().Kind <> TokenKind.EndOfText Then Throw New FormatException("Unexpected text in $filter: " & objParser.Peek().Value)
            Return fnTest
        End Function

        Private Shared Function Tokenise(strText As String) As List(Of Token)
            Dim lstTokens As New List(Of Token)
            Dim i As Integer = 0
            While i < strText.Length
                Dim c As Char = strText(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "("c Then
                    lstTokens.Add(New Token With {.Kind = TokenKind.OpenParen, .Value = "("})
                    i += 1
                ElseIf c = ")"c Then
                    lstTokens.Add(New Token With {.Kind = TokenKind.CloseParen, .Value = ")"})
                    i += 1
                ElseIf c = "'"c Then
                    lstTokens.Add(New Token With {.Kind = TokenKind.Text, .Value = ReadQuoted(strText, i)})
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "-"c OrElse c = "."c OrElse c = "$"c Then
                    Dim intStart As Integer = i
                    While i < strText.Length AndAlso (Char.IsLetterOrDigit(strText(i)) OrElse "_-./$".IndexOf(strText(i)) >= 0)
                        i += 1
                    End While
                    Dim strWord As String = strText.Substring(intStart, i - intStart)
                    If strWord.Equals("guid", StringComparison.OrdinalIgnoreCase) AndAlso i < strText.Length AndAlso strText(i) = "'"c Then
                        lstTokens.Add(New Token With {.Kind = TokenKind.GuidText, .Value = ReadQuoted(strText, i)})
                    Else
                        lstTokens.Add(New Token With {.Kind = TokenKind.Word, .Value = strWord})
                    End If
                Else
                    Throw New FormatException("Unexpected character in $filter: " & c)
                End If
            End While
            lstTokens.Add(New Token With {.Kind = TokenKind.EndOfText, .Value = ""})
            Return lstTokens
        End Function

        ''' <summary>Reads 'text' starting at the opening quote; '' inside stands for one quote.</summary>
        Private Shared Function ReadQuoted(strText As String, ByRef i As Integer) As String
            Dim sb As New StringBuilder
            i += 1
            While i < strText.Length
                If strText(i) = "'"c Then
                    If i + 1 < strText.Length AndAlso strText(i + 1) = "'"c Then
                        sb.Append("'"c)
                        i += 2
                    Else
                        i += 1
                        Return sb.ToString()
                    End If
                Else
                    sb.Append(strText(i))
                    i += 1
                End If
            End While
            Throw New FormatException("Unterminated string in $filter.")
        End Function

        Private Function Peek() As Token
            Return m_lstTokens(m_intPos)
        End Function

        Private Function NextToken() As Token
            Dim objToken As Token = m_lstTokens(m_intPos)
            If objToken.Kind <> TokenKind.EndOfText Then m_intPos += 1
            Return objToken
        End Function

        Private Function IsWord(strWord As String) As Boolean
            Return Peek().Kind = TokenKind.Word AndAlso Peek().Value.Equals(strWord, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function ParseOr() As Func(Of JObject, Boolean)
            Dim fnLeft As Func(Of JObject, Boolean) = ParseAnd()
            While IsWord("or")
                NextToken()
                Dim fnA = fnLeft
                Dim fnB = ParseAnd()
                fnLeft = Function(objRow) fnA(objRow) OrElse fnB(objRow)
            End While
            Return fnLeft
        End Function

        Private Function ParseAnd() As Func(Of JObject, Boolean)
            Dim fnLeft As Func(Of JObject, Boolean) = ParseTerm()
            While IsWord("and")
                NextToken()
                Dim fnA = fnLeft
                Dim fnB = ParseTerm()
                fnLeft = Function(objRow) fnA(objRow) AndAlso fnB(objRow)
            End While
            Return fnLeft
        End Function

        ''' <summary>term := '(' expression ')' | field 'eq' literal</summary>
        Private Function ParseTerm() As Func(Of JObject, Boolean)
            If Peek().Kind = TokenKind.OpenParen Then
                NextToken()
                Dim fnInner = ParseOr()
                If NextToken().Kind <> TokenKind.CloseParen Then Throw New FormatException("Missing ) in $filter.")
                Return fnInner
            End If
            Dim objField As Token = NextToken()
            If objField.Kind <> TokenKind.Word Then Throw New FormatException("Field name expected in $filter.")
            ' Only eq joined by and/or, with parentheses, is parsed in this stub; the API's OData
            ' filters also take operators such as ne, gt, lt and not and functions such as
            ' substringof, which throw FormatException here.
            If Not IsWord("eq") Then Throw New FormatException("Only 'eq' is understood in $filter.")
            NextToken()
            Dim objLiteral As Token = NextToken()
            Dim strField As String = objField.Value
            Select Case objLiteral.Kind
                Case TokenKind.Text
                    Dim strValue As String = objLiteral.Value
                    Return Function(objRow) String.Equals(FieldText(objRow, strField), strValue, StringComparison.OrdinalIgnoreCase)
                Case TokenKind.GuidText
                    Dim guidValue As Guid
                    If Not Guid.TryParse(objLiteral.Value, guidValue) Then Throw New FormatException("Bad guid literal in $filter.")
                    Return Function(objRow)
                               Dim guidField As Guid
                               Return Guid.TryParse(FieldText(objRow, strField), guidField) AndAlso guidField = guidValue
                           End Function
                Case TokenKind.Word
                    Dim blnValue As Boolean
                    Dim decValue As Decimal
                    If Boolean.TryParse(objLiteral.Value, blnValue) Then
                        Return Function(objRow)
                                   Dim blnField As Boolean
                                   Return Boolean.TryParse(FieldText(objRow, strField), blnField) AndAlso blnField = blnValue
                               End Function
                    ElseIf Decimal.TryParse(objLiteral.Value, NumberStyles.Number, CultureInfo.InvariantCulture, decValue) Then
                        Return Function(objRow)
                                   Dim decField As Decimal
                                   Return Decimal.TryParse(FieldText(objRow, strField), NumberStyles.Number, CultureInfo.InvariantCulture, decField) AndAlso decField = decValue
                               End Function
                    End If
            End Select
            Throw New FormatException("Literal expected in $filter.")
        End Function

        ''' <summary>A field of the record as invariant text (Nothing when absent or null); a missing IsActive reads "true".</summary>
        Private Shared Function FieldText(objRow As JObject, strField As String) As String
            Dim objToken As JToken = objRow.GetValue(strField, StringComparison.OrdinalIgnoreCase)
            If objToken Is Nothing Then
                Return If(strField.Equals("IsActive", StringComparison.OrdinalIgnoreCase), "true", Nothing)
            End If
            Dim objValue As JValue = TryCast(objToken, JValue)
            If objValue Is Nothing OrElse objValue.Value Is Nothing Then Return Nothing
            Return Convert.ToString(objValue.Value, CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
