' Stand-in for EvaluationEngine.Parser (library not to be had): reads a fee-rule script into statements and its @variables.
Imports System.Globalization

Namespace Parser

    ''' <summary>One @variable of a script: its name as written and its value as text.</summary>
    Public Class Variable
        Public Property VariableName As String
        Public Property VariableValue As String = ""
    End Class

    ''' <summary>A node of the parsed script: Kind names what it is, the rest its parts.</summary>
    Public Class Node
        Public Kind As String       ' num, str, var, bool, call, unary, binary, assign, expr, if
        Public Text As String       ' operator, function or variable name, literal text
        Public Value As Object
        Public Args As New List(Of Node)
        Public Blocks As New List(Of List(Of Node))   ' if: statements of each branch, the last one the Else when Else is given
    End Class

    ''' <summary>
    ''' Parses a script of statements, one a line (or separated by ;):
    '''   [SET|LET] @var = expr  |  expr  |  IF cond THEN stmt [ELSE stmt]  |  IF cond THEN / ELSEIF cond THEN / ELSE / END IF
    ''' Expressions: numbers, "text" or 'text', @variables, TRUE/FALSE, + - * / \ % MOD ^ &amp;, = == &lt;&gt; != &lt; &gt; &lt;= &gt;=,
    ''' AND OR NOT (&amp;&amp; || !), (…) and the functions of the Evaluator. Every @variable named in the script is in Variables.
    ''' </summary>
    Public Class Token
        Private ReadOnly m_lstVar As New List(Of Variable)
        Private ReadOnly m_lstTok As New List(Of String)
        Private m_lPos As Integer
        Private m_strError As String = ""
        Public ReadOnly Statements As New List(Of Node)

        Public Sub New(ByVal strRule As String)
            Try
                Tokenize(If(strRule, ""))
                Statements.AddRange(ParseBlock(Nothing))
                If m_lPos < m_lstTok.Count Then Throw New FormatException("Unexpected '" & m_lstTok(m_lPos) & "'")
            Catch ex As FormatException
                m_strError = ex.Message
            End Try
        End Sub

        Public ReadOnly Property AnyErrors As Boolean
            Get
                Return m_strError.Length > 0
            End Get
        End Property

        Public ReadOnly Property LastErrorMessage As String
            Get
                Return m_strError
            End Get
        End Property

        Public ReadOnly Property Variables As List(Of Variable)
            Get
                Return m_lstVar
            End Get
        End Property

        ''' <summary>The variable of that name (case-insensitive), added when the script names it first.</summary>
        Public Function GetVariable(ByVal strName As String) As Variable
            For Each oVar As Variable In m_lstVar
                If String.Equals(oVar.VariableName, strName, StringComparison.OrdinalIgnoreCase) Then Return oVar
            Next
            Dim oNew As New Variable With {.VariableName = strName}
            m_lstVar.Add(oNew)
            Return oNew
        End Function

        Private Sub Tokenize(ByVal s As String)
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                If c = vbLf OrElse c = vbCr OrElse c = ";"c Then
                    If m_lstTok.Count > 0 AndAlso m_lstTok(m_lstTok.Count - 1) <> vbLf Then m_lstTok.Add(vbLf)
                    i += 1
                ElseIf Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = """"c OrElse c = "'"c Then
                    Dim j As Integer = i + 1
                    Dim sb As New System.Text.StringBuilder
                    Do
                        If j >= s.Length Then Throw New FormatException("Unterminated string")
                        If s(j) = c Then
                            If j + 1 < s.Length AndAlso s(j + 1) = c Then sb.Append(c) : j += 2 : Continue Do
                            Exit Do
                        End If
                        sb.Append(s(j)) : j += 1
                    Loop
                    m_lstTok.Add(ChrW(1) & sb.ToString())   ' marks a string literal
                    i = j + 1
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < s.Length AndAlso Char.IsDigit(s(i + 1))) Then
                    Dim j As Integer = i
                    While j < s.Length AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c)
                        j += 1
                    End While
                    m_lstTok.Add(s.Substring(i, j - i)) : i = j
                ElseIf c = "@"c OrElse Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j As Integer = i + 1
                    While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "@"c)
                        j += 1
                    End While
                    m_lstTok.Add(s.Substring(i, j - i)) : i = j
                ElseIf c = "-"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "-"c Then
                    While i < s.Length AndAlso s(i) <> vbLf   ' -- comment to the end of the line
                        i += 1
                    End While
                Else
                    Dim str2 As String = If(i + 1 < s.Length, s.Substring(i, 2), "")
                    If Array.IndexOf(New String() {"<=", ">=", "<>", "!=", "==", ":=", "&&", "||"}, str2) >= 0 Then
                        m_lstTok.Add(str2) : i += 2
                    ElseIf "+-*/\%^&=<>(),!".IndexOf(c) >= 0 Then
                        m_lstTok.Add(c.ToString()) : i += 1
                    Else
                        Throw New FormatException("Unexpected character '" & c & "'")
                    End If
                End If
            End While
        End Sub

        Private Function Peek(Optional ByVal lAhead As Integer = 0) As String
            If m_lPos + lAhead < m_lstTok.Count Then Return m_lstTok(m_lPos + lAhead)
            Return ""
        End Function

        Private Function IsWord(ByVal strTok As String, ParamArray strWords() As String) As Boolean
            For Each w As String In strWords
                If String.Equals(strTok, w, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Private Sub Expect(ByVal strTok As String)
            If Not IsWord(Peek(), strTok) Then Throw New FormatException("Expected '" & strTok & "' but found '" & Peek() & "'")
            m_lPos += 1
        End Sub

        Private Sub SkipLines()
            While Peek() = vbLf
                m_lPos += 1
            End While
        End Sub

        ' Statements up to the end or up to one of the closing words (ELSE, ELSEIF, END).
        Private Function ParseBlock(ByVal strEnds() As String) As List(Of Node)
            Dim lst As New List(Of Node)
            SkipLines()
            While m_lPos < m_lstTok.Count
                If strEnds IsNot Nothing AndAlso IsWord(Peek(), strEnds) Then Exit While
                lst.Add(ParseStatement())
                If m_lPos < m_lstTok.Count AndAlso Peek() <> vbLf AndAlso Not IsWord(Peek(), "ELSE") Then
                    Throw New FormatException("Unexpected '" & Peek() & "'")
                End If
                SkipLines()
            End While
            Return lst
        End Function

        Private Function ParseStatement() As Node
            If IsWord(Peek(), "IF") Then
                m_lPos += 1
                Dim oIf As New Node With {.Kind = "if"}
                oIf.Args.Add(ParseExpr())
                Expect("THEN")
                If Peek() <> vbLf AndAlso Peek() <> "" Then          ' one-line IF
                    oIf.Blocks.Add(New List(Of Node) From {ParseStatement()})
                    If IsWord(Peek(), "ELSE") Then
                        m_lPos += 1
                        oIf.Blocks.Add(New List(Of Node) From {ParseStatement()})
                    End If
                    Return oIf
                End If
                oIf.Blocks.Add(ParseBlock({"ELSE", "ELSEIF", "END", "ENDIF"}))
                Do
                    If IsWord(Peek(), "ELSEIF") Then
                        m_lPos += 1
                        oIf.Args.Add(ParseExpr())
                        Expect("THEN")
                        oIf.Blocks.Add(ParseBlock({"ELSE", "ELSEIF", "END", "ENDIF"}))
                    ElseIf IsWord(Peek(), "ELSE") Then
                        m_lPos += 1
                        oIf.Blocks.Add(ParseBlock({"END", "ENDIF"}))
                    ElseIf IsWord(Peek(), "ENDIF") Then
                        m_lPos += 1 : Exit Do
                    Else
                        Expect("END")
                        Expect("IF")
                        Exit Do
                    End If
                Loop
                Return oIf
            End If
            If IsWord(Peek(), "SET", "LET") AndAlso Peek(1).StartsWith("@") Then m_lPos += 1
            If Peek().StartsWith("@") AndAlso (Peek(1) = "=" OrElse Peek(1) = ":=") Then
                Dim oSet As New Node With {.Kind = "assign", .Text = GetVariable(Peek()).VariableName}
                m_lPos += 2
                oSet.Args.Add(ParseExpr())
                Return oSet
            End If
            Dim oExpr As New Node With {.Kind = "expr"}
            oExpr.Args.Add(ParseExpr())
            Return oExpr
        End Function

        Private Function ParseExpr() As Node
            Return ParseBinary(0)
        End Function

        Private Shared ReadOnly s_Levels()() As String = {
            New String() {"OR", "||"},
            New String() {"AND", "&&"},
            New String() {"=", "==", "<>", "!=", "<", ">", "<=", ">="},
            New String() {"&"},
            New String() {"+", "-"},
            New String() {"*", "/", "\", "%", "MOD"}}

        Private Function ParseBinary(ByVal lLevel As Integer) As Node
            If lLevel = 2 AndAlso (IsWord(Peek(), "NOT") OrElse Peek() = "!") Then
                m_lPos += 1
                Dim oNot As New Node With {.Kind = "unary", .Text = "NOT"}
                oNot.Args.Add(ParseBinary(2))
                Return oNot
            End If
            If lLevel >= s_Levels.Length Then Return ParsePower()
            Dim oLeft As Node = ParseBinary(lLevel + 1)
            While IsWord(Peek(), s_Levels(lLevel))
                Dim oBin As New Node With {.Kind = "binary", .Text = Peek().ToUpperInvariant()}
                m_lPos += 1
                oBin.Args.Add(oLeft)
                oBin.Args.Add(ParseBinary(lLevel + 1))
                oLeft = oBin
            End While
            Return oLeft
        End Function

        Private Function ParsePower() As Node
            Dim oBase As Node = ParseUnary()
            If Peek() = "^" Then
                m_lPos += 1
                Dim oPow As New Node With {.Kind = "binary", .Text = "^"}
                oPow.Args.Add(oBase)
                oPow.Args.Add(ParsePower())
                Return oPow
            End If
            Return oBase
        End Function

        Private Function ParseUnary() As Node
            If Peek() = "-" OrElse Peek() = "+" Then
                Dim oNeg As New Node With {.Kind = "unary", .Text = Peek()}
                m_lPos += 1
                oNeg.Args.Add(ParsePower())
                Return oNeg
            End If
            Return ParsePrimary()
        End Function

        Private Function ParsePrimary() As Node
            Dim t As String = Peek()
            If t = "" OrElse t = vbLf Then Throw New FormatException("Unexpected end of expression")
            m_lPos += 1
            If t(0) = ChrW(1) Then Return New Node With {.Kind = "str", .Value = t.Substring(1)}
            If Char.IsDigit(t(0)) OrElse t(0) = "."c Then
                Dim d As Decimal
                If Not Decimal.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Throw New FormatException("Bad number '" & t & "'")
                Return New Node With {.Kind = "num", .Value = d}
            End If
            If t.StartsWith("@") Then Return New Node With {.Kind = "var", .Text = GetVariable(t).VariableName}
            If IsWord(t, "TRUE", "FALSE") Then Return New Node With {.Kind = "bool", .Value = IsWord(t, "TRUE")}
            If t = "(" Then
                Dim oInner As Node = ParseExpr()
                Expect(")")
                Return oInner
            End If
            If Char.IsLetter(t(0)) OrElse t(0) = "_"c Then
                Expect("(")
                Dim oCall As New Node With {.Kind = "call", .Text = t.ToUpperInvariant()}
                If Peek() <> ")" Then
                    Do
                        oCall.Args.Add(ParseExpr())
                        If Peek() <> "," Then Exit Do
                        m_lPos += 1
                    Loop
                End If
                Expect(")")
                Return oCall
            End If
            Throw New FormatException("Unexpected '" & t & "'")
        End Function
    End Class

End Namespace
