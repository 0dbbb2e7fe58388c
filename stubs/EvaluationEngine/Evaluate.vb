' Stand-in for EvaluationEngine.Evaluate (library not to be had): runs a parsed fee-rule script and writes the results back into its variables.
Imports System.Globalization
Imports EvaluationEngine.Parser

Namespace Evaluate

    ''' <summary>
    ''' Runs the statements of a Token. Values are numbers (Decimal), text or True/False; a variable's text is read as a
    ''' number when it is one. Functions: IIF/IF(c,a,b), MAX, MIN, ABS, ROUND(x[,n]), CEILING, FLOOR, INT, SQRT, LEN, LEFT,
    ''' RIGHT, MID(s,start[,len]), UPPER, LOWER, TRIM, INSTR(s,find), VAL, DATEDIFF(from,to) in days, ISNULL(a,b).
    ''' </summary>
    Public Class Evaluator
        Private ReadOnly m_oToken As Token

        Public Sub New(ByVal oToken As Token)
            m_oToken = oToken
        End Sub

        ''' <summary>Runs the script; strValue gets the value of the last statement. False with strMsg set on an error.</summary>
        Public Function Evaluate(ByRef strValue As String, ByRef strMsg As String) As Boolean
            strValue = ""
            strMsg = ""
            If m_oToken Is Nothing OrElse m_oToken.AnyErrors Then
                strMsg = If(m_oToken Is Nothing, "No token", m_oToken.LastErrorMessage)
                Return False
            End If
            Try
                Dim oLast As Object = Nothing
                RunBlock(m_oToken.Statements, oLast)
                strValue = ToText(oLast)
                Return True
            Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is ArithmeticException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException
                strMsg = ex.Message
                Return False
            End Try
        End Function

        Private Sub RunBlock(ByVal lstStmt As List(Of Node), ByRef oLast As Object)
            For Each oStmt As Node In lstStmt
                Select Case oStmt.Kind
                    Case "assign"
                        oLast = Eval(oStmt.Args(0))
                        m_oToken.GetVariable(oStmt.Text).VariableValue = ToText(oLast)
                    Case "if"
                        For i As Integer = 0 To oStmt.Blocks.Count - 1
                            If i >= oStmt.Args.Count Then RunBlock(oStmt.Blocks(i), oLast) : Exit For     ' ELSE
                            If IsTrue(Eval(oStmt.Args(i))) Then RunBlock(oStmt.Blocks(i), oLast) : Exit For
                        Next
                    Case Else
                        oLast = Eval(oStmt.Args(0))
                End Select
            Next
        End Sub

        Private Function Eval(ByVal n As Node) As Object
            Select Case n.Kind
                Case "num", "str", "bool"
                    Return n.Value
                Case "var"
                    Return FromText(m_oToken.GetVariable(n.Text).VariableValue)
                Case "unary"
                    Dim o As Object = Eval(n.Args(0))
                    If n.Text = "NOT" Then Return Not IsTrue(o)
                    If n.Text = "-" Then Return -ToNum(o)
                    Return ToNum(o)
                Case "binary"
                    If n.Text = "AND" OrElse n.Text = "&&" Then Return IsTrue(Eval(n.Args(0))) AndAlso IsTrue(Eval(n.Args(1)))
                    If n.Text = "OR" OrElse n.Text = "||" Then Return IsTrue(Eval(n.Args(0))) OrElse IsTrue(Eval(n.Args(1)))
                    Return Binary(n.Text, Eval(n.Args(0)), Eval(n.Args(1)))
                Case "call"
                    Return CallFunction(n)
            End Select
            Throw New InvalidOperationException("Unknown node " & n.Kind)
        End Function

        Private Function Binary(ByVal strOp As String, ByVal a As Object, ByVal b As Object) As Object
            Select Case strOp
                Case "&"
                    Return ToText(a) & ToText(b)
                Case "+"
                    If IsNum(a) AndAlso IsNum(b) Then Return ToNum(a) + ToNum(b)
                    Return ToText(a) & ToText(b)
                Case "-" : Return ToNum(a) - ToNum(b)
                Case "*" : Return ToNum(a) * ToNum(b)
                Case "/" : Return ToNum(a) / ToNum(b)
                Case "\" : Return Decimal.Truncate(ToNum(a) / ToNum(b))
                Case "%", "MOD" : Return ToNum(a) Mod ToNum(b)
                Case "^" : Return CDec(Math.Pow(CDbl(ToNum(a)), CDbl(ToNum(b))))
            End Select
            Dim lCmp As Integer
            If IsNum(a) AndAlso IsNum(b) Then
                lCmp = ToNum(a).CompareTo(ToNum(b))
            Else
                lCmp = String.Compare(ToText(a).Trim(), ToText(b).Trim(), StringComparison.OrdinalIgnoreCase)
            End If
            Select Case strOp
                Case "=", "==" : Return lCmp = 0
                Case "<>", "!=" : Return lCmp <> 0
                Case "<" : Return lCmp < 0
                Case ">" : Return lCmp > 0
                Case "<=" : Return lCmp <= 0
                Case ">=" : Return lCmp >= 0
            End Select
            Throw New InvalidOperationException("Unknown operator " & strOp)
        End Function

        Private Function CallFunction(ByVal n As Node) As Object
            Dim lst As New List(Of Object)
            If n.Text = "IIF" OrElse n.Text = "IF" Then            ' only the chosen branch is evaluated
                NeedArgs(n, 3)
                Return If(IsTrue(Eval(n.Args(0))), Eval(n.Args(1)), Eval(n.Args(2)))
            End If
            For Each oArg As Node In n.Args
                lst.Add(Eval(oArg))
            Next
            Select Case n.Text
                Case "MAX", "MIN"
                    If lst.Count = 0 Then NeedArgs(n, 1)
                    Dim d As Decimal = ToNum(lst(0))
                    For Each o As Object In lst
                        d = If(n.Text = "MAX", Math.Max(d, ToNum(o)), Math.Min(d, ToNum(o)))
                    Next
                    Return d
                Case "ABS" : NeedArgs(n, 1) : Return Math.Abs(ToNum(lst(0)))
                Case "ROUND"
                    NeedArgs(n, 1)
                    Return Math.Round(ToNum(lst(0)), If(lst.Count > 1, CInt(ToNum(lst(1))), 0), MidpointRounding.AwayFromZero)
                Case "CEILING", "CEIL" : NeedArgs(n, 1) : Return Math.Ceiling(ToNum(lst(0)))
                Case "FLOOR" : NeedArgs(n, 1) : Return Math.Floor(ToNum(lst(0)))
                Case "INT" : NeedArgs(n, 1) : Return Decimal.Truncate(ToNum(lst(0)))
                Case "SQRT" : NeedArgs(n, 1) : Return CDec(Math.Sqrt(CDbl(ToNum(lst(0)))))
                Case "VAL" : NeedArgs(n, 1) : Return If(IsNum(lst(0)), ToNum(lst(0)), 0D)
                Case "LEN" : NeedArgs(n, 1) : Return CDec(ToText(lst(0)).Length)
                Case "UPPER" : NeedArgs(n, 1) : Return ToText(lst(0)).ToUpperInvariant()
                Case "LOWER" : NeedArgs(n, 1) : Return ToText(lst(0)).ToLowerInvariant()
                Case "TRIM" : NeedArgs(n, 1) : Return ToText(lst(0)).Trim()
                Case "LEFT", "RIGHT"
                    NeedArgs(n, 2)
                    Dim s As String = ToText(lst(0))
                    Dim l As Integer = Math.Max(0, Math.Min(s.Length, CInt(ToNum(lst(1)))))
                    Return If(n.Text = "LEFT", s.Substring(0, l), s.Substring(s.Length - l))
                Case "MID", "SUBSTRING"
                    NeedArgs(n, 2)
                    Dim s As String = ToText(lst(0))
                    Dim lStart As Integer = Math.Max(1, CInt(ToNum(lst(1))))
                    If lStart > s.Length Then Return ""
                    Dim l As Integer = If(lst.Count > 2, CInt(ToNum(lst(2))), s.Length)
                    Return s.Substring(lStart - 1, Math.Max(0, Math.Min(l, s.Length - lStart + 1)))
                Case "INSTR"
                    NeedArgs(n, 2)
                    Return CDec(ToText(lst(0)).IndexOf(ToText(lst(1)), StringComparison.OrdinalIgnoreCase) + 1)
                Case "DATEDIFF"
                    NeedArgs(n, 2)
                    Return CDec((ToDate(lst(1)).Date - ToDate(lst(0)).Date).TotalDays)
                Case "ISNULL"
                    NeedArgs(n, 2)
                    Return If(ToText(lst(0)).Length = 0, lst(1), lst(0))
            End Select
            Throw New InvalidOperationException("Unknown function " & n.Text)
        End Function

        Private Shared Sub NeedArgs(ByVal n As Node, ByVal lCount As Integer)
            If n.Args.Count < lCount Then Throw New InvalidOperationException(n.Text & " needs " & lCount & " arguments")
        End Sub

        Private Shared Function TryNum(ByVal o As Object, ByRef d As Decimal) As Boolean
            If TypeOf o Is Decimal Then d = CDec(o) : Return True
            If TypeOf o Is Boolean Then d = If(CBool(o), 1D, 0D) : Return True
            Dim s As String = ToText(o).Trim()
            Return s.Length > 0 AndAlso (Decimal.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) OrElse
                                          Decimal.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, d))
        End Function

        Private Shared Function IsNum(ByVal o As Object) As Boolean
            Dim d As Decimal
            Return TryNum(o, d)
        End Function

        Private Shared Function ToNum(ByVal o As Object) As Decimal
            Dim d As Decimal
            If TryNum(o, d) Then Return d
            If ToText(o).Trim().Length = 0 Then Return 0D          ' an unset variable counts as 0
            Throw New FormatException("'" & ToText(o) & "' is not a number")
        End Function

        Private Shared Function ToDate(ByVal o As Object) As Date
            Dim dt As Date
            Dim s As String = ToText(o)
            If Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, dt) OrElse
               Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Return dt
            Throw New FormatException("'" & s & "' is not a date")
        End Function

        Private Shared Function IsTrue(ByVal o As Object) As Boolean
            If TypeOf o Is Boolean Then Return CBool(o)
            Dim d As Decimal
            If TryNum(o, d) Then Return d <> 0D
            Dim s As String = ToText(o).Trim()
            Return s.Length > 0 AndAlso Not s.Equals("false", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function FromText(ByVal s As String) As Object
            Dim d As Decimal
            If TryNum(s, d) Then Return d
            If s IsNot Nothing AndAlso (s.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse s.Equals("false", StringComparison.OrdinalIgnoreCase)) Then Return s.Equals("true", StringComparison.OrdinalIgnoreCase)
            Return If(s, "")
        End Function

        Private Shared Function ToText(ByVal o As Object) As String
            If o Is Nothing Then Return ""
            If TypeOf o Is Decimal Then Return CDec(o).ToString(CultureInfo.InvariantCulture)
            If TypeOf o Is Boolean Then Return If(CBool(o), "True", "False")
            Return CStr(o)
        End Function
    End Class

End Namespace
