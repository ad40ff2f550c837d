' Stand-in helper shared by both Xero stand-ins (Xero.NetStandard.OAuth2 and, linked in, Xero.Api): a tiny evaluator for the API's "where" filter forms the program sends, run against each stored record.

Imports System.Globalization
Imports Newtonsoft.Json.Linq

Namespace StandIn.XeroStore

    ''' <summary>
    ''' Parses a where text such as Name.ToUpper()=="X" or
    ''' EmployeeID == Guid.Parse("...") &amp;&amp; (StartDate >= DateTime(2024,1,1) &amp;&amp; EndDate &lt;= DateTime(2024,1,7))
    ''' and tests records against it. Supports ==, !=, &lt;, &lt;=, >, >=, &amp;&amp;, ||, parentheses, field paths with
    ''' .ToUpper()/.ToLower()/.Trim(), string and number literals, Guid.Parse("..."), DateTime(y,m,d[,h,m,s]), true, false, null.
    ''' A missing field matches only == null / !=. Each library gives its own error (WhereError, in its own part of this class).
    ''' </summary>
    Partial Friend Class clsWhere

        Private Class Token
            Public Kind As String      ' "id", "str", "num", "op", "(", ")", ",", ".", "end"
            Public Text As String
        End Class

        ' Parsed tree: Node kinds "or", "and", "cmp", "field", "lit"
        Private Class Node
            Public Kind As String
            Public Op As String
            Public Left As Node
            Public Right As Node
            Public Path As List(Of String)
            Public Calls As List(Of String)
            Public Value As Object
        End Class

        Private ReadOnly m_strWhere As String
        Private ReadOnly m_lstTokens As New List(Of Token)
        Private m_intPos As Integer
        Private ReadOnly m_objRoot As Node

        Public Sub New(strWhere As String)
            m_strWhere = strWhere
            Tokenise(strWhere)
            m_objRoot = ParseOr()
            If Peek().Kind <> "end" Then Fail("unexpected '" & Peek().Text & "'")
        End Sub

        Private Sub Fail(strWhy As String)
            Throw WhereError(m_strWhere, strWhy)
        End Sub

        Private Sub Tokenise(strText As String)
            Dim i As Integer = 0
            Do While i < strText.Length
                Dim c As Char = strText(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j = i
                    Do While j < strText.Length AndAlso (Char.IsLetterOrDigit(strText(j)) OrElse strText(j) = "_"c)
                        j += 1
                    Loop
                    m_lstTokens.Add(New Token With {.Kind = "id", .Text = strText.Substring(i, j - i)})
                    i = j
                ElseIf Char.IsDigit(c) OrElse (c = "-"c AndAlso i + 1 < strText.Length AndAlso Char.IsDigit(strText(i + 1))) Then
                    Dim j = i + 1
                    Do While j < strText.Length AndAlso (Char.IsDigit(strText(j)) OrElse strText(j) = "."c)
                        j += 1
                    Loop
                    m_lstTokens.Add(New Token With {.Kind = "num", .Text = strText.Substring(i, j - i)})
                    i = j
                ElseIf c = """"c Then
                    Dim objSb As New Text.StringBuilder
                    Dim j = i + 1
                    Do While j < strText.Length AndAlso strText(j) <> """"c
                        If strText(j) = "\"c AndAlso j + 1 < strText.Length Then j += 1
                        objSb.Append(strText(j))
                        j += 1
                    Loop
                    If j >= strText.Length Then Fail("a string is not closed")
                    m_lstTokens.Add(New Token With {.Kind = "str", .Text = objSb.ToString()})
                    i = j + 1
                ElseIf "(),.".IndexOf(c) >= 0 Then
                    m_lstTokens.Add(New Token With {.Kind = If(c = "."c, ".", c.ToString()), .Text = c.ToString()})
                    i += 1
                Else
                    Dim strTwo As String = If(i + 1 < strText.Length, strText.Substring(i, 2), "")
                    If {"==", "!=", ">=", "<=", "&&", "||"}.Contains(strTwo) Then
                        m_lstTokens.Add(New Token With {.Kind = "op", .Text = strTwo})
                        i += 2
                    ElseIf c = ">"c OrElse c = "<"c Then
                        m_lstTokens.Add(New Token With {.Kind = "op", .Text = c.ToString()})
                        i += 1
                    Else
                        Fail("unexpected character '" & c & "'")
                    End If
                End If
            Loop
            m_lstTokens.Add(New Token With {.Kind = "end", .Text = "end of text"})
        End Sub

        Private Function Peek() As Token
            Return m_lstTokens(m_intPos)
        End Function

        Private Function Take(strKind As String, Optional strText As String = Nothing) As Token
            Dim objTok = Peek()
            If objTok.Kind <> strKind OrElse (strText IsNot Nothing AndAlso objTok.Text <> strText) Then
                Fail("expected " & If(strText, strKind) & " but found '" & objTok.Text & "'")
            End If
            m_intPos += 1
            Return objTok
        End Function

        Private Function IsOp(strOp As String) As Boolean
            Return Peek().Kind = "op" AndAlso Peek().Text = strOp
        End Function

        Private Function ParseOr() As Node
            Dim objLeft = ParseAnd()
            Do While IsOp("||")
                m_intPos += 1
                objLeft = New Node With {.Kind = "or", .Left = objLeft, .Right = ParseAnd()}
            Loop
            Return objLeft
        End Function

        Private Function ParseAnd() As Node
            Dim objLeft = ParseUnit()
            Do While IsOp("&&")
                m_intPos += 1
                objLeft = New Node With {.Kind = "and", .Left = objLeft, .Right = ParseUnit()}
            Loop
            Return objLeft
        End Function

        Private Function ParseUnit() As Node
            If Peek().Kind = "(" Then
                m_intPos += 1
                Dim objInner = ParseOr()
                Take(")")
                Return objInner
            End If
            Dim objLeft = ParseValue()
            Dim objOp = Peek()
            If objOp.Kind <> "op" OrElse objOp.Text = "&&" OrElse objOp.Text = "||" Then Fail("expected a comparison after '" & DescribeValue(objLeft) & "'")
            m_intPos += 1
            Return New Node With {.Kind = "cmp", .Op = objOp.Text, .Left = objLeft, .Right = ParseValue()}
        End Function

        Private Function DescribeValue(objNode As Node) As String
            If objNode.Kind = "field" Then Return String.Join(".", objNode.Path)
            Return Convert.ToString(objNode.Value, CultureInfo.InvariantCulture)
        End Function

        Private Function ParseValue() As Node
            Dim objTok = Peek()
            Select Case objTok.Kind
                Case "str"
                    m_intPos += 1
                    Return New Node With {.Kind = "lit", .Value = objTok.Text}
                Case "num"
                    m_intPos += 1
                    Return New Node With {.Kind = "lit", .Value = Decimal.Parse(objTok.Text, CultureInfo.InvariantCulture)}
                Case "id"
                    Select Case objTok.Text
                        Case "true", "false"
                            m_intPos += 1
                            Return New Node With {.Kind = "lit", .Value = (objTok.Text = "true")}
                        Case "null"
                            m_intPos += 1
                            Return New Node With {.Kind = "lit", .Value = Nothing}
                        Case "Guid"
                            m_intPos += 1
                            Take(".")
                            Take("id", "Parse")
                            Take("(")
                            Dim strGuid = Take("str").Text
                            Take(")")
                            Dim guidVal As Guid
                            If Not Guid.TryParse(strGuid, guidVal) Then Fail("'" & strGuid & "' is not a Guid")
                            Return New Node With {.Kind = "lit", .Value = guidVal}
                        Case "DateTime"
                            If m_intPos + 1 < m_lstTokens.Count AndAlso m_lstTokens(m_intPos + 1).Kind = "(" Then
                                m_intPos += 2
                                Dim lstParts As New List(Of Integer)
                                lstParts.Add(Integer.Parse(Take("num").Text, CultureInfo.InvariantCulture))
                                Do While Peek().Kind = ","
                                    m_intPos += 1
                                    lstParts.Add(Integer.Parse(Take("num").Text, CultureInfo.InvariantCulture))
                                Loop
                                Take(")")
                                If lstParts.Count <> 3 AndAlso lstParts.Count <> 6 Then Fail("DateTime needs 3 or 6 numbers")
                                Dim dtVal As DateTime
                                Try
                                    If lstParts.Count = 3 Then
                                        dtVal = New DateTime(lstParts(0), lstParts(1), lstParts(2))
                                    Else
                                        dtVal = New DateTime(lstParts(0), lstParts(1), lstParts(2), lstParts(3), lstParts(4), lstParts(5))
                                    End If
                                Catch ex As ArgumentOutOfRangeException
                                    Fail("DateTime(" & String.Join(",", lstParts) & ") is not a date")
                                End Try
                                Return New Node With {.Kind = "lit", .Value = dtVal}
                            End If
                    End Select
                    ' A field path, optionally ending in string method calls.
                    Dim objNode As New Node With {.Kind = "field", .Path = New List(Of String), .Calls = New List(Of String)}
                    objNode.Path.Add(Take("id").Text)
                    Do While Peek().Kind = "."
                        m_intPos += 1
                        Dim strName = Take("id").Text
                        If Peek().Kind = "(" Then
                            Take("(")
                            Take(")")
                            ' Only these string methods are accepted. Xero's where filter also
                            ' takes Contains, StartsWith and EndsWith on text fields, and here
                            ' those fail as an unknown method.
                            If Not {"ToUpper", "ToLower", "Trim", "ToUpperInvariant", "ToLowerInvariant"}.Contains(strName) Then Fail("method " & strName & "() is not known")
                            objNode.Calls.Add(strName)
                        ElseIf objNode.Calls.Count > 0 Then
                            Fail("a property cannot follow a method call")
                        Else
                            objNode.Path.Add(strName)
                        End If
                    Loop
                    Return objNode
            End Select
            Fail("unexpected '" & objTok.Text & "'")
            Return Nothing
        End Function

        ''' <summary>True when the record passes the filter.</summary>
        Public Function Matches(objRecord As JObject) As Boolean
            Return Eval(m_objRoot, objRecord)
        End Function

        Private Function Eval(objNode As Node, objRecord As JObject) As Boolean
            Select Case objNode.Kind
                Case "or"
                    Return Eval(objNode.Left, objRecord) OrElse Eval(objNode.Right, objRecord)
                Case "and"
                    Return Eval(objNode.Left, objRecord) AndAlso Eval(objNode.Right, objRecord)
                Case Else
                    Return Compare(objNode.Op, ValueOf(objNode.Left, objRecord), ValueOf(objNode.Right, objRecord))
            End Select
        End Function


        Private Function ValueOf(objNode As Node, objRecord As JObject) As Object
            If objNode.Kind = "lit" Then Return objNode.Value
            Dim objObj As JObject = objRecord
            For i = 0 To objNode.Path.Count - 2
                objObj = ObjOf(objObj, objNode.Path(i))
            Next
            Dim objVal As Object = Raw(Prop(objObj, objNode.Path(objNode.Path.Count - 1)))
            If objVal Is Nothing Then Return Nothing
            For Each strCall In objNode.Calls
                Dim strVal As String = Convert.ToString(objVal, CultureInfo.InvariantCulture)
                Select Case strCall
                    Case "ToUpper" : objVal = strVal.ToUpper()
                    Case "ToLower" : objVal = strVal.ToLower()
                    Case "ToUpperInvariant" : objVal = strVal.ToUpperInvariant()
                    Case "ToLowerInvariant" : objVal = strVal.ToLowerInvariant()
                    Case "Trim" : objVal = strVal.Trim()
                End Select
            Next
            Return objVal
        End Function

        Private Shared Function Compare(strOp As String, objLeft As Object, objRight As Object) As Boolean
            If objLeft Is Nothing OrElse objRight Is Nothing Then
                Dim blnBothNull As Boolean = objLeft Is Nothing AndAlso objRight Is Nothing
                If strOp = "==" Then Return blnBothNull
                If strOp = "!=" Then Return Not blnBothNull
                Return False
            End If
            Dim intCmp As Integer
            If TypeOf objLeft Is Guid OrElse TypeOf objRight Is Guid Then
                Dim guidL As Guid? = ToGuid(objLeft), guidR As Guid? = ToGuid(objRight)
                If Not guidL.HasValue OrElse Not guidR.HasValue Then Return strOp = "!="
                intCmp = guidL.Value.CompareTo(guidR.Value)
            ElseIf TypeOf objLeft Is DateTime OrElse TypeOf objRight Is DateTime Then
                Dim dtL As Date? = ToDate(objLeft), dtR As Date? = ToDate(objRight)
                If Not dtL.HasValue OrElse Not dtR.HasValue Then Return strOp = "!="
                intCmp = dtL.Value.CompareTo(dtR.Value)
            ElseIf TypeOf objLeft Is Decimal OrElse TypeOf objRight Is Decimal Then
                Dim decL As Decimal? = ToDec(objLeft), decR As Decimal? = ToDec(objRight)
                If Not decL.HasValue OrElse Not decR.HasValue Then Return strOp = "!="
                intCmp = decL.Value.CompareTo(decR.Value)
            ElseIf TypeOf objLeft Is Boolean OrElse TypeOf objRight Is Boolean Then
                intCmp = If(String.Equals(objLeft.ToString(), objRight.ToString(), StringComparison.OrdinalIgnoreCase), 0, 1)
            Else
                intCmp = String.CompareOrdinal(Convert.ToString(objLeft, CultureInfo.InvariantCulture), Convert.ToString(objRight, CultureInfo.InvariantCulture))
            End If
            Select Case strOp
                Case "==" : Return intCmp = 0
                Case "!=" : Return intCmp <> 0
                Case ">=" : Return intCmp >= 0
                Case "<=" : Return intCmp <= 0
                Case ">" : Return intCmp > 0
                Case "<" : Return intCmp < 0
            End Select
            Return False
        End Function

    End Class

End Namespace
