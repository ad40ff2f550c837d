' Stand-in for Xero.Api (older Xero OAuth 1.0 library): a tiny evaluator for the `where` strings the program sends, run against the stored JSON records.
Imports System.Globalization
Imports Newtonsoft.Json.Linq
Imports Xero.Api.Infrastructure.Exceptions

Namespace StandIn.XeroApi

    ''' <summary>
    ''' Evaluates forms such as <c>Name.ToUpper()=="X"</c>, <c>Code.ToUpper() == "X"</c>,
    ''' <c>EmployeeID == Guid.Parse("...")</c>, <c>StartDate &gt;= DateTime(y,m,d)</c>, joined by &amp;&amp; (and ||, !)
    ''' with parentheses. A field is a store property (ignoring case, dotted for nested objects);
    ''' a missing field matches only == null / !=.
    ''' </summary>
    Friend Class WhereFilter

        Private ReadOnly m_colTokens As List(Of String)
        Private ReadOnly m_strWhere As String
        Private m_intPos As Integer
        Private m_objRecord As JObject

        Private Sub New(strWhere As String)
            m_strWhere = strWhere
            m_colTokens = Tokenize(strWhere)
        End Sub

        ''' <summary>True when the record satisfies the where string (an empty string matches all).</summary>
        Friend Shared Function Matches(strWhere As String, objRecord As JObject) As Boolean
            If String.IsNullOrWhiteSpace(strWhere) Then Return True
            Dim objFilter As New WhereFilter(strWhere)
            objFilter.m_objRecord = objRecord
            Dim blnResult As Boolean = objFilter.ParseOr()
            If objFilter.m_intPos < objFilter.m_colTokens.Count Then objFilter.Fail("unexpected '" & objFilter.m_colTokens(objFilter.m_intPos) & "'")
            Return blnResult
        End Function

        Private Sub Fail(strWhat As String)
            Throw New XeroApiException("BadRequest", New ArgumentException("Invalid where clause (" & strWhat & "): " & m_strWhere))
        End Sub

        Private Function Tokenize(strWhere As String) As List(Of String)
            Dim colTokens As New List(Of String)
            Dim i As Integer = 0
            While i < strWhere.Length
                Dim c As Char = strWhere(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = """"c Then
                    Dim j As Integer = strWhere.IndexOf(""""c, i + 1)
                    If j < 0 Then Fail("unclosed string")
                    colTokens.Add(strWhere.Substring(i, j - i + 1))
                    i = j + 1
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "-"c Then
                    Dim j As Integer = i + 1
                    While j < strWhere.Length AndAlso (Char.IsLetterOrDigit(strWhere(j)) OrElse strWhere(j) = "_"c OrElse strWhere(j) = "."c)
                        j += 1
                    End While
                    colTokens.Add(strWhere.Substring(i, j - i))
                    i = j
                Else
                    Dim strTwo As String = If(i + 1 < strWhere.Length, strWhere.Substring(i, 2), "")
                    If strTwo = "==" OrElse strTwo = "!=" OrElse strTwo = ">=" OrElse strTwo = "<=" OrElse strTwo = "&&" OrElse strTwo = "||" Then
                        colTokens.Add(strTwo)
                        i += 2
                    ElseIf "()<>,!".IndexOf(c) >= 0 Then
                        colTokens.Add(c.ToString())
                        i += 1
                    Else
                        Fail("unexpected character '" & c & "'")
                    End If
                End If
            End While
            Return colTokens
        End Function

        Private Function Peek() As String
            If m_intPos < m_colTokens.Count Then Return m_colTokens(m_intPos)
            Return Nothing
        End Function

        Private Function NextToken() As String
            If m_intPos >= m_colTokens.Count Then Fail("unexpected end")
            m_intPos += 1
            Return m_colTokens(m_intPos - 1)
        End Function

        Private Sub Expect(strToken As String)
            If NextToken() <> strToken Then Fail("expected '" & strToken & "'")
        End Sub

        Private Function ParseOr() As Boolean
            Dim blnValue As Boolean = ParseAnd()
            While Peek() = "||"
                NextToken()
                Dim blnRight As Boolean = ParseAnd()
                blnValue = blnValue Or blnRight
            End While
            Return blnValue
        End Function

        Private Function ParseAnd() As Boolean
            Dim blnValue As Boolean = ParseUnary()
            While Peek() = "&&"
                NextToken()
                Dim blnRight As Boolean = ParseUnary()
                blnValue = blnValue And blnRight
            End While
            Return blnValue
        End Function

        Private Function ParseUnary() As Boolean
            If Peek() = "!" Then
                NextToken()
                Return Not ParseUnary()
            End If
            If Peek() = "(" Then
                NextToken()
                Dim blnValue As Boolean = ParseOr()
                Expect(")")
                Return blnValue
            End If
            Dim objLeft As Object = ParseOperand()
            Dim strOp As String = NextToken()
            If Array.IndexOf({"==", "!=", ">", ">=", "<", "<="}, strOp) < 0 Then Fail("expected a comparison, found '" & strOp & "'")
            Dim objRight As Object = ParseOperand()
            Return Compare(objLeft, strOp, objRight)
        End Function

        Private Function ParseOperand() As Object
            Dim strToken As String = NextToken()
            If strToken.StartsWith("""") Then Return strToken.Substring(1, strToken.Length - 2)
            If String.Equals(strToken, "Guid.Parse", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strToken, "Guid", StringComparison.OrdinalIgnoreCase) Then
                Expect("(")
                Dim strGuid As String = NextToken()
                Expect(")")
                Dim guiValue As Guid
                If Not Guid.TryParse(strGuid.Trim(""""c), guiValue) Then Fail("bad Guid " & strGuid)
                Return guiValue
            End If
            If String.Equals(strToken, "DateTime", StringComparison.OrdinalIgnoreCase) Then
                Expect("(")
                Dim colParts As New List(Of Integer)
                Do
                    colParts.Add(Integer.Parse(NextToken(), CultureInfo.InvariantCulture))
                    Dim strSep As String = NextToken()
                    If strSep = ")" Then Exit Do
                    If strSep <> "," Then Fail("bad DateTime")
                Loop
                While colParts.Count < 6
                    colParts.Add(0)
                End While
                Return New Date(colParts(0), colParts(1), colParts(2), colParts(3), colParts(4), colParts(5))
            End If
            If Char.IsDigit(strToken(0)) OrElse strToken(0) = "-"c Then
                Dim decValue As Decimal
                If Not Decimal.TryParse(strToken, NumberStyles.Float, CultureInfo.InvariantCulture, decValue) Then Fail("bad number " & strToken)
                Return decValue
            End If
            If String.Equals(strToken, "null", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            If String.Equals(strToken, "true", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(strToken, "false", StringComparison.OrdinalIgnoreCase) Then Return False

            ' A field, optionally followed by .ToUpper() / .ToLower().
            Dim strCase As String = Nothing
            For Each strMethod As String In {".ToUpper", ".ToLower"}
                If strToken.EndsWith(strMethod, StringComparison.OrdinalIgnoreCase) Then
                    strCase = strMethod
                    strToken = strToken.Substring(0, strToken.Length - strMethod.Length)
                    Expect("(")
                    Expect(")")
                    Exit For
                End If
            Next
            Dim objValue As Object = FieldValue(strToken)
            If strCase IsNot Nothing AndAlso objValue IsNot Nothing Then
                Dim strValue As String = Convert.ToString(objValue, CultureInfo.InvariantCulture)
                objValue = If(strCase = ".ToUpper", strValue.ToUpperInvariant(), strValue.ToLowerInvariant())
            End If
            Return objValue
        End Function

        Private Function FieldValue(strPath As String) As Object
            Dim objCurrent As JObject = m_objRecord
            Dim colNames As String() = strPath.Split("."c)
            For i As Integer = 0 To colNames.Length - 2
                objCurrent = JsonValue.ObjOf(objCurrent, colNames(i))
                If objCurrent Is Nothing Then Return Nothing
            Next
            Return JsonValue.Raw(JsonValue.Prop(objCurrent, colNames(colNames.Length - 1)))
        End Function

        Private Shared Function Compare(objLeft As Object, strOp As String, objRight As Object) As Boolean
            Dim intCompare As Integer
            If objLeft Is Nothing OrElse objRight Is Nothing Then
                Dim blnBothNull As Boolean = objLeft Is Nothing AndAlso objRight Is Nothing
                If strOp = "==" Then Return blnBothNull
                If strOp = "!=" Then Return Not blnBothNull
                Return False
            ElseIf TypeOf objLeft Is Date OrElse TypeOf objRight Is Date Then
                Dim dtLeft As Date? = JsonValue.ToDate(objLeft), dtRight As Date? = JsonValue.ToDate(objRight)
                If Not dtLeft.HasValue OrElse Not dtRight.HasValue Then Return strOp = "!="
                intCompare = Date.Compare(dtLeft.Value, dtRight.Value)
            ElseIf TypeOf objLeft Is Guid OrElse TypeOf objRight Is Guid Then
                Dim guiLeft As Guid? = JsonValue.ToGuid(objLeft), guiRight As Guid? = JsonValue.ToGuid(objRight)
                If Not guiLeft.HasValue OrElse Not guiRight.HasValue Then Return strOp = "!="
                intCompare = guiLeft.Value.CompareTo(guiRight.Value)
            ElseIf TypeOf objLeft Is Boolean OrElse TypeOf objRight Is Boolean Then
                intCompare = If(String.Equals(objLeft.ToString(), objRight.ToString(), StringComparison.OrdinalIgnoreCase), 0, 1)
            ElseIf TypeOf objLeft Is Decimal OrElse TypeOf objRight Is Decimal Then
                Dim decLeft As Decimal? = JsonValue.ToDec(objLeft), decRight As Decimal? = JsonValue.ToDec(objRight)
                If Not decLeft.HasValue OrElse Not decRight.HasValue Then Return strOp = "!="
                intCompare = Decimal.Compare(decLeft.Value, decRight.Value)
            Else
                intCompare = String.CompareOrdinal(Convert.ToString(objLeft, CultureInfo.InvariantCulture), Convert.ToString(objRight, CultureInfo.InvariantCulture))
            End If
            Select Case strOp
                Case "==" : Return intCompare = 0
                Case "!=" : Return intCompare <> 0
                Case ">" : Return intCompare > 0
                Case ">=" : Return intCompare >= 0
                Case "<" : Return intCompare < 0
                Case Else : Return intCompare <= 0
            End Select
        End Function

    End Class

End Namespace
