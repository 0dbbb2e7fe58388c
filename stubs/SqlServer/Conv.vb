' SQL Server stand-in: SQL Server types, value conversions and the T-SQL functions registered in SQLite.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>A declared SQL Server type: base name (lower case), length (-1 = max), precision, scale.</summary>
Public Class SqlType
    Public Name As String, Len As Integer, Prec As Integer, Scale As Integer

    Sub New(n As String, Optional l As Integer = 0, Optional p As Integer = 0, Optional s As Integer = 0)
        Name = n.ToLowerInvariant() : Len = l : Prec = p : Scale = s
        Select Case Name
            Case "integer" : Name = "int"
            Case "sysname" : Name = "nvarchar" : Len = 128
            Case "double" : Name = "float"
            Case "decimal", "numeric" : If Prec = 0 Then Prec = 18
            Case "money" : Prec = 19 : Scale = 4
            Case "smallmoney" : Prec = 10 : Scale = 4
        End Select
    End Sub

    Public Shared ReadOnly Int As New SqlType("int"), BigInt As New SqlType("bigint"), Float As New SqlType("float"),
        DateTime As New SqlType("datetime"), NVarChar As New SqlType("nvarchar", 4000), VarChar As New SqlType("varchar", 8000),
        Bit As New SqlType("bit"), Ident As New SqlType("numeric", 0, 38, 0), NVarMax As New SqlType("nvarchar", -1)

    ''' <summary>int, bit, dec, float, date, str, bin, guid or other.</summary>
    Public ReadOnly Property Family As String
        Get
            Select Case Name
                Case "tinyint", "smallint", "int", "bigint" : Return "int"
                Case "bit" : Return "bit"
                Case "decimal", "numeric", "money", "smallmoney" : Return "dec"
                Case "float", "real" : Return "float"
                Case "datetime", "smalldatetime", "date", "datetime2", "time", "datetimeoffset" : Return "date"
                Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "xml", "sql_variant" : Return "str"
                Case "binary", "varbinary", "image", "timestamp", "rowversion" : Return "bin"
                Case "uniqueidentifier" : Return "guid"
            End Select
            Return "other"
        End Get
    End Property

    Public ReadOnly Property IsNumeric As Boolean
        Get
            Dim f = Family : Return f = "int" OrElse f = "bit" OrElse f = "dec" OrElse f = "float"
        End Get
    End Property

    ''' <summary>Data type precedence (higher wins), as SQL Server orders it.</summary>
    Public ReadOnly Property Rank As Integer
        Get
            ' Names not in this list, such as datetimeoffset, xml, sql_variant and rowversion, get
            ' -1 and lose to every listed type, whereas SQL Server ranks the first three highest;
            ' here time also outranks date, and date outranks smalldatetime, the reverse of SQL
            ' Server, and numeric outranks decimal, which SQL Server treats as equals.
            Dim a = Array.IndexOf({"binary", "varbinary", "char", "varchar", "nchar", "nvarchar", "uniqueidentifier", "timestamp", "image", "text", "ntext",
                "bit", "tinyint", "smallint", "int", "bigint", "smallmoney", "money", "decimal", "numeric", "real", "float", "smalldatetime", "date", "time", "datetime", "datetime2"}, Name)
            Return a
        End Get
    End Property

    Public Function Decl() As String
        Select Case Name
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                Return Name & If(Len = -1, "(max)", If(Len > 0, "(" & Len & ")", ""))
            Case "decimal", "numeric" : Return Name & "(" & Prec & "," & Scale & ")"
        End Select
        Return Name
    End Function

    Public Shared Function Parse(text As String) As SqlType
        If String.IsNullOrWhiteSpace(text) Then Return Nothing
        Dim m = Regex.Match(text.Trim(), "^([A-Za-z_0-9 ]+?)\s*(?:\(\s*(max|-1|\d+)\s*(?:,\s*(\d+))?\s*\))?$", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Dim n = m.Groups(1).Value.ToLowerInvariant()
        Dim a = m.Groups(2).Value, b = m.Groups(3).Value
        Select Case n
            Case "decimal", "numeric" : Return New SqlType(n, 0, If(a = "", 18, CInt(a)), If(b = "", 0, CInt(b)))
            Case "float", "real", "int", "integer", "bigint", "smallint", "tinyint", "bit", "money", "smallmoney", "datetime", "smalldatetime", "date", "time",
                 "datetime2", "datetimeoffset", "text", "ntext", "image", "uniqueidentifier", "xml", "timestamp", "rowversion", "sysname", "sql_variant", "double"
                ' A length given to float is dropped, so "float(24)" stays float, whereas SQL
                ' Server stores float(1) to float(24) as real.
                Return New SqlType(n)
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                Return New SqlType(n, If(a = "", 0, If(a.ToLower() = "max", -1, CInt(a))))
            Case "real_", "numeric_" : Return Nothing
        End Select
        ' SQLite's own type names (expression columns)
        If n.Contains("int") Then Return New SqlType("int")
        If n.Contains("char") OrElse n.Contains("text") OrElse n.Contains("clob") Then Return New SqlType("nvarchar", 4000)
        If n.Contains("real") OrElse n.Contains("floa") OrElse n.Contains("doub") Then Return New SqlType("float")
        Return Nothing
    End Function

    Public Shared Function FromRef(d As DataTypeReference) As SqlType
        If d Is Nothing Then Return Nothing
        Dim sd = TryCast(d, SqlDataTypeReference)
        If sd Is Nothing Then
            Return If(Parse(d.Name.BaseIdentifier.Value), New SqlType("nvarchar", 4000))
        End If
        Dim n = sd.SqlDataTypeOption.ToString().ToLowerInvariant()
        Dim ps = sd.Parameters.Select(Function(p) If(TypeOf p Is MaxLiteral, -1, CInt(Val(p.Value)))).ToList()
        Select Case n
            Case "decimal", "numeric" : Return New SqlType(n, 0, If(ps.Count > 0, ps(0), 18), If(ps.Count > 1, ps(1), 0))
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary" : Return New SqlType(n, If(ps.Count > 0, ps(0), 0))
        End Select
        Return New SqlType(n)
    End Function
End Class

''' <summary>A column of a table or of a result set.</summary>
Public Class ColDef
    Public Name As String, Type As SqlType, Identity As Boolean, NotNull As Boolean
    ''' <summary>Browse-mode information: the base table and column, primary key membership, hidden key column.</summary>
    Public BaseTable As String, BaseCol As String, IsKey As Boolean, Hidden As Boolean
    Sub New(n As String, t As SqlType, Optional ident As Boolean = False)
        Name = n : Type = t : Identity = ident
    End Sub
    Public Function Derive(n As String) As ColDef
        Return New ColDef(n, Type, Identity) With {.BaseTable = BaseTable, .BaseCol = BaseCol, .IsKey = IsKey}
    End Function
End Class

''' <summary>An error as SQL Server reports it (number, severity, text).</summary>
Public Class SqlError
    Inherits Exception
    Public Number As Integer, Severity As Integer, State As Integer, Proc As String = "", Line As Integer = 1
    Sub New(num As Integer, msg As String, Optional sev As Integer = 16, Optional st As Integer = 1)
        MyBase.New(msg) : Number = num : Severity = sev : State = st
    End Sub
End Class

Public Module Conv
    Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public Const DtFmt As String = "yyyy-MM-dd HH:mm:ss.fff"
    Public ReadOnly Base1900 As New Date(1900, 1, 1)

    Public Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    ''' <summary>A .NET value as SQLite stores it: Long, Double, String, Byte() or Nothing.</summary>
    Public Function ToStore(v As Object) As Object
        If IsNull(v) Then Return Nothing
        Select Case True
            Case TypeOf v Is Long, TypeOf v Is Double, TypeOf v Is String, TypeOf v Is Byte() : Return v
            Case TypeOf v Is Integer, TypeOf v Is Short, TypeOf v Is Byte, TypeOf v Is SByte, TypeOf v Is UShort, TypeOf v Is UInteger : Return CLng(v)
            Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
            ' A decimal with a fraction, or of magnitude 1E18 or more, is kept as a Double, so a
            ' value needing more than about 15 significant digits loses its last digits, where SQL
            ' Server's decimal keeps up to 38 exactly.
            Case TypeOf v Is Decimal : Dim d = CDec(v) : Return If(d = Math.Truncate(d) AndAlso Math.Abs(d) < 1.0E+18D, CLng(d), CObj(CDbl(d)))
            Case TypeOf v Is Single : Return CDbl(CSng(v))
            ' Every millisecond is kept, while SQL Server's datetime rounds to steps of .000, .003
            ' and .007 seconds, so 12:00:00.001 stays .001 here but reads .000 there.
            Case TypeOf v Is Date : Return CDate(v).ToString(DtFmt, Inv)
            Case TypeOf v Is DateTimeOffset : Return CType(v, DateTimeOffset).DateTime.ToString(DtFmt, Inv)
            Case TypeOf v Is TimeSpan : Return (Base1900 + CType(v, TimeSpan)).ToString(DtFmt, Inv)
            Case TypeOf v Is Guid : Return v.ToString().ToUpperInvariant()
            Case TypeOf v Is Char : Return CStr(v)
        End Select
        Return v.ToString()
    End Function

    Public Function TryNum(v As Object, ByRef d As Double) As Boolean
        If IsNull(v) Then Return False
        If TypeOf v Is Long Then d = CLng(v) : Return True
        If TypeOf v Is Double Then d = CDbl(v) : Return True
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            ' An empty or blank string counts as 0 for every numeric target; SQL Server does the
            ' same for int and float but fails when converting '' to decimal or numeric.
            If s = "" Then d = 0 : Return True
            If s.StartsWith("$") OrElse s.StartsWith("¥") Then s = s.Substring(1)
            ' A leading $ or ¥, thousands separators and, through NumberStyles.Float, exponents
            ' are accepted for every numeric target, so '$1,000' and '1e3' convert to int here,
            ' where SQL Server takes currency signs and commas only for money and rejects both for
            ' int.
            Return Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, Inv, d)
        End If
        Return False
    End Function

    Private ReadOnly DateFormats As String() = {"yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-M-d H:m:s.FFFFFFF", "yyyy-M-d H:m:s", "yyyy-M-d H:m", "yyyy-M-d",
        "yyyy/M/d H:m:s.FFFFFFF", "yyyy/M/d H:m:s", "yyyy/M/d H:m", "yyyy/M/d", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy.M.d", "yyyy.M.d H:m:s",
        "M/d/yyyy", "M/d/yyyy H:m:s", "M/d/yyyy h:m:s tt", "M/d/yyyy H:m", "HH:mm:ss", "HH:mm", "yyyy年M月d日", "yyyy年M月d日 H:m:s", "MMM d yyyy h:mmtt", "MMM d yyyy", "d MMM yyyy"}

    Public Function TryDate(v As Object, ByRef dt As Date) As Boolean
        If IsNull(v) Then Return False
        If TypeOf v Is Date Then dt = CDate(v) : Return True
        If TypeOf v Is Long OrElse TypeOf v Is Double Then dt = Base1900.AddDays(CDbl(v)) : Return True
        If TypeOf v Is String Then
            Dim s = Regex.Replace(CStr(v).Trim(), "\s+", " ")
            If s = "" Then dt = Base1900 : Return True
            If Date.TryParseExact(s, DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces, dt) Then Return True
            Return Date.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, dt)
        End If
        Return False
    End Function

    Public Function DateStr(d As Date) As String
        Return d.ToString(DtFmt, Inv)
    End Function

    Private Function TypeWord(t As SqlType) As String
        Return If(t.Family = "dec", "numeric", t.Name)
    End Function

    ''' <summary>Converts v (a SQLite value) to type t as CONVERT/CAST would; returns a SQLite value.</summary>
    Public Function ConvertTo(t As SqlType, v As Object, Optional style As Integer = -1, Optional src As SqlType = Nothing) As Object
        v = ToStore(v)
        If v Is Nothing OrElse t Is Nothing Then Return v
        Dim d As Double
        Select Case t.Family
            Case "int", "bit"
                If TypeOf v Is Long Then
                    If t.Name = "bit" Then Return If(CLng(v) <> 0, 1L, 0L)
                    ' No range check is made for the target type: 3000000000 converted to int, or
                    ' 300 to tinyint, comes back unchanged, where SQL Server raises an arithmetic
                    ' overflow error.
                    Return v
                End If
                If TypeOf v Is String Then
                    Dim s = CStr(v).Trim()
                    If t.Name = "bit" AndAlso s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return 1L
                    If t.Name = "bit" AndAlso s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return 0L
                    If Not TryNum(s, d) OrElse (s.Contains(".") AndAlso src IsNot Nothing AndAlso src.Family = "str" AndAlso t.Name <> "bit") Then
                        Throw New SqlError(245, "Conversion failed when converting the " & If(src IsNot Nothing AndAlso src.Family = "str", src.Name, "varchar") & " value '" & s & "' to data type " & t.Name & ".")
                    End If
                ElseIf Not TryNum(v, d) Then
                    Throw New SqlError(529, "Explicit conversion from data type varbinary to " & t.Name & " is not allowed.")
                End If
                If t.Name = "bit" Then Return If(d <> 0, 1L, 0L)
                Return CLng(Math.Truncate(d))
            Case "dec"
                If TypeOf v Is Long AndAlso t.Scale = 0 Then Return v
                If Not TryNum(v, d) Then Throw New SqlError(8114, "Error converting data type " & If(src IsNot Nothing, src.Name, "varchar") & " to " & TypeWord(t) & ".")
                ' Precision is never checked, so 12345 converted to decimal(3,1) comes back as
                ' 12345 instead of SQL Server's overflow error, and scales above 15 are rounded at
                ' 15 places.
                d = Math.Round(d, Math.Min(t.Scale, 15), MidpointRounding.AwayFromZero)
                If t.Scale = 0 Then Return CLng(d)
                Return d
            Case "float"
                If Not TryNum(v, d) Then Throw New SqlError(8114, "Error converting data type varchar to float.")
                Return d
            Case "date"
                Dim dt As Date
                If TypeOf v Is String AndAlso style > 0 Then
                    Dim f = StyleFormat(style)
                    If f IsNot Nothing AndAlso Date.TryParseExact(CStr(v).Trim(), f, Inv, DateTimeStyles.AllowWhiteSpaces, dt) Then GoTo ok
                End If
                If Not TryDate(v, dt) Then Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
ok:
                ' Only date and smalldatetime are cut down; time and datetime2 get the same full
                ' "yyyy-MM-dd HH:mm:ss.fff" text as datetime, while SQL Server's time holds no
                ' date part and datetime2 keeps up to seven fraction digits.
                Select Case t.Name
                    Case "date" : dt = dt.Date
                    ' Only whole seconds decide the rounding, so 12:00:29.999 rounds down here,
                    ' while SQL Server rounds smalldatetime up from 29.999 seconds.
                    Case "smalldatetime" : dt = New Date(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, 0).AddMinutes(If(dt.Second >= 30, 1, 0))
                End Select
                Return DateStr(dt)
            Case "str"
                Dim s As String
                Dim dt As Date
                Dim isDate = src IsNot Nothing AndAlso src.Family = "date"
                If Not isDate AndAlso src Is Nothing AndAlso TypeOf v Is String AndAlso style >= 0 AndAlso StyleFormat(style) IsNot Nothing AndAlso Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d") Then isDate = True
                If isDate AndAlso TryDate(v, dt) Then
                    s = FormatDate(dt, If(style < 0, 0, style))
                ElseIf TypeOf v Is Double Then
                    If src IsNot Nothing AndAlso src.Family = "dec" Then
                        s = CDbl(v).ToString("F" & Math.Min(src.Scale, 15), Inv)
                    ElseIf src IsNot Nothing AndAlso src.Family = "float" AndAlso style <= 0 Then
                        s = FloatStr(CDbl(v))
                    Else
                        s = CDbl(v).ToString("R", Inv)
                    End If
                ElseIf TypeOf v Is Long AndAlso src IsNot Nothing AndAlso src.Family = "dec" AndAlso src.Scale > 0 Then
                    s = CLng(v).ToString(Inv) & "." & New String("0"c, src.Scale)
                ElseIf TypeOf v Is Byte() Then
                    s = If(t.Name.StartsWith("n"), Encoding.Unicode.GetString(CType(v, Byte())), Encoding.UTF8.GetString(CType(v, Byte())))
                Else
                    s = Convert.ToString(v, Inv)
                End If
                Dim l = t.Len
                ' A length of 0, as Parse gives for a bare varchar or nvarchar, means no
                ' truncation here, while SQL Server's CAST to varchar without a length keeps only
                ' 30 characters.
                If l > 0 AndAlso s.Length > l Then s = s.Substring(0, l)
                If (t.Name = "char" OrElse t.Name = "nchar") AndAlso t.Len > 0 AndAlso s.Length < t.Len Then s = s.PadRight(t.Len)
                Return s
            Case "bin"
                If TypeOf v Is Byte() Then Return v
                If TypeOf v Is String Then Return If(src IsNot Nothing AndAlso (src.Name = "varchar" OrElse src.Name = "char" OrElse src.Name = "text"), Tds.Ansi.GetBytes(CStr(v)), Encoding.Unicode.GetBytes(CStr(v)))
                If TypeOf v Is Long Then Dim b = BitConverter.GetBytes(CInt(v)) : Array.Reverse(b) : Return b
                Return v
            Case "guid"
                Dim g As Guid
                If TypeOf v Is Byte() AndAlso CType(v, Byte()).Length = 16 Then Return New Guid(CType(v, Byte())).ToString().ToUpperInvariant()
                If Not Guid.TryParse(CStr(v), g) Then Throw New SqlError(8169, "Conversion failed when converting from a character string to uniqueidentifier.")
                Return g.ToString().ToUpperInvariant()
        End Select
        Return v
    End Function

    Private Function FloatStr(d As Double) As String
        If d = 0 Then Return "0"
        Dim a = Math.Abs(d)
        If a >= 0.0001 AndAlso a < 1000000.0 Then Return Math.Round(d, 6 - CInt(Math.Floor(Math.Log10(a))) - 1).ToString("0.######", Inv).TrimEnd("."c)
        Return d.ToString("0.#####e+000", Inv)
    End Function

    Public Function StyleFormat(style As Integer) As String
        Select Case style
            Case 1 : Return "MM/dd/yy"
            Case 101 : Return "MM/dd/yyyy"
            Case 2 : Return "yy.MM.dd"
            Case 102 : Return "yyyy.MM.dd"
            Case 3 : Return "dd/MM/yy"
            Case 103 : Return "dd/MM/yyyy"
            Case 4 : Return "dd.MM.yy"
            Case 104 : Return "dd.MM.yyyy"
            Case 5 : Return "dd-MM-yy"
            Case 105 : Return "dd-MM-yyyy"
            Case 6 : Return "dd MMM yy"
            Case 106 : Return "dd MMM yyyy"
            Case 7 : Return "MMM dd, yy"
            Case 107 : Return "MMM dd, yyyy"
            Case 8, 108, 24 : Return "HH:mm:ss"
            Case 10 : Return "MM-dd-yy"
            Case 110 : Return "MM-dd-yyyy"
            Case 11 : Return "yy/MM/dd"
            Case 111 : Return "yyyy/MM/dd"
            Case 12 : Return "yyMMdd"
            Case 112 : Return "yyyyMMdd"
            Case 14, 114 : Return "HH:mm:ss:fff"
            Case 20, 120 : Return "yyyy-MM-dd HH:mm:ss"
            Case 21, 121, 25 : Return "yyyy-MM-dd HH:mm:ss.fff"
            Case 23 : Return "yyyy-MM-dd"
            Case 126 : Return "yyyy-MM-ddTHH:mm:ss.fff"
            Case 0, 100, 9, 109, 13, 113 : Return "MMM d yyyy h:mmtt"
        End Select
        Return Nothing
    End Function

    Public Function FormatDate(d As Date, style As Integer) As String
        Select Case style
            Case 0, 100
                Return d.ToString("MMM", Inv) & " " & d.Day.ToString().PadLeft(2) & " " & d.Year & " " & (If(d.Hour Mod 12 = 0, 12, d.Hour Mod 12)).ToString().PadLeft(2) & ":" & d.ToString("mm", Inv) & d.ToString("tt", Inv)
            Case 9, 109
                Return d.ToString("MMM", Inv) & " " & d.Day.ToString().PadLeft(2) & " " & d.Year & " " & (If(d.Hour Mod 12 = 0, 12, d.Hour Mod 12)).ToString().PadLeft(2) & ":" & d.ToString("mm:ss:fff", Inv) & d.ToString("tt", Inv)
            Case 13, 113 : Return d.ToString("dd MMM yyyy HH:mm:ss:fff", Inv)
        End Select
        Dim f = StyleFormat(style)
        ' A style with no entry falls back to "yyyy-MM-dd HH:mm:ss" instead of raising SQL
        ' Server's invalid-style error; style 126 always writes milliseconds, which SQL Server
        ' leaves out when they are zero.
        Return d.ToString(If(f, "yyyy-MM-dd HH:mm:ss"), Inv)
    End Function

    ' ---- date parts ----
    Public Function Unit(u As String) As String
        Select Case u.ToLowerInvariant().Trim("'"c)
            Case "year", "yy", "yyyy" : Return "year"
            Case "quarter", "qq", "q" : Return "quarter"
            Case "month", "mm", "m" : Return "month"
            Case "dayofyear", "dy", "y" : Return "dayofyear"
            Case "day", "dd", "d" : Return "day"
            Case "week", "wk", "ww" : Return "week"
            Case "weekday", "dw", "w" : Return "weekday"
            Case "hour", "hh" : Return "hour"
            Case "minute", "mi", "n" : Return "minute"
            Case "second", "ss", "s" : Return "second"
            Case "millisecond", "ms" : Return "millisecond"
        End Select
        Throw New SqlError(155, "'" & u & "' is not a recognized datepart option.")
    End Function

    Public Function DateAdd(u As String, n As Object, v As Object) As Object
        Dim d As Date, x As Double
        If IsNull(n) OrElse IsNull(v) Then Return Nothing
        If Not TryDate(v, d) Then Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        ' A non-numeric count leaves x at 0, so the date comes back unchanged, where SQL Server
        ' fails the conversion.
        TryNum(n, x)
        Dim k = CInt(Math.Truncate(x))
        Select Case Unit(u)
            Case "year" : d = d.AddYears(k)
            Case "quarter" : d = d.AddMonths(3 * k)
            Case "month" : d = d.AddMonths(k)
            Case "day", "dayofyear", "weekday" : d = d.AddDays(k)
            Case "week" : d = d.AddDays(7 * k)
            Case "hour" : d = d.AddHours(k)
            Case "minute" : d = d.AddMinutes(k)
            Case "second" : d = d.AddSeconds(k)
            Case "millisecond" : d = d.AddMilliseconds(k)
        End Select
        Return DateStr(d)
    End Function

    Public Function DateDiff(u As String, a As Object, b As Object) As Object
        Dim d1, d2 As Date
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        If Not TryDate(a, d1) OrElse Not TryDate(b, d2) Then Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        Select Case Unit(u)
            Case "year" : Return CLng(d2.Year - d1.Year)
            Case "quarter" : Return CLng((d2.Year * 4 + (d2.Month - 1) \ 3) - (d1.Year * 4 + (d1.Month - 1) \ 3))
            Case "month" : Return CLng((d2.Year * 12 + d2.Month) - (d1.Year * 12 + d1.Month))
            Case "day", "dayofyear", "weekday" : Return CLng((d2.Date - d1.Date).TotalDays)
            Case "week" : Return CLng((d2.Date.AddDays(-CInt(d2.DayOfWeek)) - d1.Date.AddDays(-CInt(d1.DayOfWeek))).TotalDays / 7)
            Case "hour" : Return CLng(Math.Floor((Trunc(d2, TimeSpan.TicksPerHour) - Trunc(d1, TimeSpan.TicksPerHour)) / TimeSpan.TicksPerHour))
            Case "minute" : Return CLng((Trunc(d2, TimeSpan.TicksPerMinute) - Trunc(d1, TimeSpan.TicksPerMinute)) / TimeSpan.TicksPerMinute)
            Case "second" : Return CLng((Trunc(d2, TimeSpan.TicksPerSecond) - Trunc(d1, TimeSpan.TicksPerSecond)) / TimeSpan.TicksPerSecond)
            Case "millisecond" : Return CLng((d2 - d1).TotalMilliseconds)
        End Select
        Return Nothing
    End Function

    Private Function Trunc(d As Date, t As Long) As Long
        Return d.Ticks - d.Ticks Mod t
    End Function

    Public Function DatePart(u As String, v As Object, Optional name As Boolean = False) As Object
        Dim d As Date
        If IsNull(v) Then Return Nothing
        If Not TryDate(v, d) Then Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        Dim un = Unit(u)
        If name AndAlso un = "month" Then Return d.ToString("MMMM", Inv)
        If name AndAlso un = "weekday" Then Return d.DayOfWeek.ToString()
        Dim r As Long
        Select Case un
            Case "year" : r = d.Year
            Case "quarter" : r = (d.Month - 1) \ 3 + 1
            Case "month" : r = d.Month
            Case "dayofyear" : r = d.DayOfYear
            Case "day" : r = d.Day
            ' Week and weekday count from Sunday, as SQL Server does under its default DATEFIRST
            ' of 7, but SET DATEFIRST has no effect here, and month and weekday names are always
            ' English rather than in the session language.
            Case "week" : r = Inv.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday)
            Case "weekday" : r = CInt(d.DayOfWeek) + 1
            Case "hour" : r = d.Hour
            Case "minute" : r = d.Minute
            Case "second" : r = d.Second
            Case "millisecond" : r = d.Millisecond
        End Select
        If name Then Return r.ToString()
        Return r
    End Function

    ''' <summary>SQL Server's LIKE (with [ ] classes) as a regular expression.</summary>
    Public Function LikeRegex(p As String, esc As String) As Regex
        Dim sb As New StringBuilder("^")
        Dim i = 0
        While i < p.Length
            Dim c = p(i)
            If esc <> "" AndAlso c = esc(0) AndAlso i + 1 < p.Length Then
                sb.Append(Regex.Escape(p(i + 1).ToString())) : i += 2 : Continue While
            End If
            Select Case c
                Case "%"c : sb.Append(".*")
                Case "_"c : sb.Append(".")
                Case "["c
                    Dim j = p.IndexOf("]"c, i + 1)
                    If j < 0 Then
                        sb.Append("\[")
                    Else
                        Dim cls = p.Substring(i + 1, j - i - 1)
                        If cls.StartsWith("^") Then cls = "^" & cls.Substring(1).Replace("\", "\\") Else cls = cls.Replace("\", "\\")
                        sb.Append("[" & cls & "]") : i = j
                    End If
                Case Else : sb.Append(Regex.Escape(c.ToString()))
            End Select
            i += 1
        End While
        sb.Append("$")
        ' Matching always ignores case, as do CHARINDEX and REPLACE below, while SQL Server
        ' follows the collation, so under a case-sensitive collation 'A' LIKE 'a' fails there but
        ' succeeds here.
        Return New Regex(sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
    End Function

    Private ReadOnly LikeCache As New Dictionary(Of String, Regex)

    ' ---- functions registered in SQLite ----
    Private Function A(x As Object()) As Object()
        For i = 0 To x.Length - 1
            If TypeOf x(i) Is DBNull Then x(i) = Nothing
        Next
        Return x
    End Function

    Private Function S(v As Object) As String
        If IsNull(v) Then Return Nothing
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, Inv)
    End Function

    Private Function N(v As Object) As Double
        Dim d As Double
        If Not TryNum(v, d) Then Throw New SqlError(8114, "Error converting data type varchar to numeric.")
        Return d
    End Function

    Private Function NumOut(d As Double, lk As Object) As Object
        If TypeOf lk Is Long AndAlso d = Math.Truncate(d) AndAlso Math.Abs(d) < 9.0E+18 Then Return CLng(d)
        Return d
    End Function

    Public Sub Register(db As Microsoft.Data.Sqlite.SqliteConnection)
        Dim reg = Sub(name As String, f As Func(Of Object(), Object))
                      db.CreateFunction(Of Object)(name, Function(args As Object()) Engine.Guard(Function() ToStore(f(A(args)))), False)
                  End Sub
        reg("tsql_conv", Function(x) ConvertTo(SqlType.Parse(CStr(x(0))), x(1), If(x.Length < 3 OrElse IsNull(x(2)), -1, CInt(N(x(2)))), SqlType.Parse(If(x.Length > 3, CStr(x(3)), Nothing))))
        reg("tsql_now", Function(x) DateStr(Date.Now))
        reg("tsql_utcnow", Function(x) DateStr(Date.UtcNow))
        reg("tsql_dt", Function(x) ConvertTo(SqlType.DateTime, x(0)))
        reg("tsql_dateadd", Function(x) DateAdd(CStr(x(0)), x(1), x(2)))
        reg("tsql_datediff", Function(x) DateDiff(CStr(x(0)), x(1), x(2)))
        reg("tsql_datepart", Function(x) DatePart(CStr(x(0)), x(1)))
        reg("tsql_datename", Function(x) DatePart(CStr(x(0)), x(1), True))
        reg("tsql_add", Function(x)
                            If IsNull(x(0)) OrElse IsNull(x(1)) Then Return Nothing
                            If TypeOf x(0) Is String AndAlso TypeOf x(1) Is String Then Return CStr(x(0)) & CStr(x(1))
                            Dim a, b As Double
                            If TryNum(x(0), a) AndAlso TryNum(x(1), b) Then Return NumOut(a + b, If(TypeOf x(0) Is Double OrElse TypeOf x(1) Is Double, CObj(0.0), 0L))
                            ' A non-numeric string plus a number is read as a date moved by the
                            ' whole days of the number (1.5 counts as 1), so a varchar holding a
                            ' date is shifted here, where SQL Server tries to convert it to int
                            ' and fails with error 245, and datetime + 1.5 adds 36 hours.
                            If TypeOf x(0) Is String AndAlso Not TypeOf x(1) Is String Then Return DateAdd("day", x(1), x(0))
                            If TypeOf x(1) Is String AndAlso Not TypeOf x(0) Is String Then Return DateAdd("day", x(0), x(1))
                            Throw New SqlError(245, "Conversion failed when converting the varchar value '" & S(x(0)) & "' to data type int.")
                        End Function)
        reg("tsql_stuff", Function(x)
                              Dim s0 = S(x(0)) : If s0 Is Nothing OrElse IsNull(x(1)) OrElse IsNull(x(2)) Then Return Nothing
                              Dim st = CInt(N(x(1))), ln = CInt(N(x(2)))
                              If st < 1 OrElse st > s0.Length OrElse ln < 0 Then Return Nothing
                              Return s0.Substring(0, st - 1) & If(S(x(3)), "") & s0.Substring(Math.Min(s0.Length, st - 1 + ln))
                          End Function)
        reg("tsql_charindex", Function(x)
                                  Dim a0 = S(x(0)), b0 = S(x(1)) : If a0 Is Nothing OrElse b0 Is Nothing Then Return Nothing
                                  Dim st = If(x.Length > 2 AndAlso Not IsNull(x(2)), Math.Max(1, CInt(N(x(2)))), 1)
                                  If st > b0.Length Then Return 0L
                                  ' An empty search string returns the start position, 1 by
                                  ' default, where SQL Server's CHARINDEX returns 0.
                                  Return CLng(b0.IndexOf(a0, st - 1, StringComparison.OrdinalIgnoreCase) + 1)
                              End Function)
        reg("tsql_patindex", Function(x)
                                 Dim p = S(x(0)), s0 = S(x(1)) : If p Is Nothing OrElse s0 Is Nothing Then Return Nothing
                                 ' The outer % signs are stripped and the rest is searched for
                                 ' anywhere, so PATINDEX('b', 'abc') gives 2 here, whereas SQL
                                 ' Server matches the whole string and gives 0.
                                 Dim r = LikeRegex(p.TrimStart("%"c).TrimEnd("%"c), "")
                                 Dim m = New Regex(r.ToString().Trim("^"c, "$"c), RegexOptions.IgnoreCase).Match(s0)
                                 Return If(m.Success, CLng(m.Index + 1), 0L)
                             End Function)
        reg("tsql_len", Function(x) If(IsNull(x(0)), Nothing, CObj(CLng(S(x(0)).TrimEnd(" "c).Length))))
        ' Any non-binary value is counted as UTF-16, two bytes per character, so a varchar 'abc'
        ' gives 6 and an int 5 gives 2, where SQL Server gives 3 and 4.
        reg("tsql_datalength", Function(x) If(IsNull(x(0)), Nothing, CObj(CLng(If(TypeOf x(0) Is Byte(), CType(x(0), Byte()).Length, Encoding.Unicode.GetByteCount(S(x(0))))))))
        reg("tsql_right", Function(x)
                              Dim s0 = S(x(0)) : If s0 Is Nothing OrElse IsNull(x(1)) Then Return Nothing
                              ' A negative length is clamped to 0 and yields an empty string, here
                              ' and in tsql_left, where SQL Server's RIGHT and LEFT raise an
                              ' invalid length error.
                              Dim n0 = Math.Max(0, CInt(N(x(1)))) : Return If(n0 >= s0.Length, s0, s0.Substring(s0.Length - n0))
                          End Function)
        reg("tsql_left", Function(x)
                             Dim s0 = S(x(0)) : If s0 Is Nothing OrElse IsNull(x(1)) Then Return Nothing
                             Dim n0 = Math.Max(0, CInt(N(x(1)))) : Return If(n0 >= s0.Length, s0, s0.Substring(0, n0))
                         End Function)
        reg("tsql_substring", Function(x)
                                  Dim s0 = S(x(0)) : If s0 Is Nothing OrElse IsNull(x(1)) OrElse IsNull(x(2)) Then Return Nothing
                                  Dim st = CLng(N(x(1))), ln = CLng(N(x(2)))
                                  If ln < 0 Then Throw New SqlError(537, "Invalid length parameter passed to the LEFT or SUBSTRING function.")
                                  Dim e0 = Math.Min(s0.Length + 1L, st + ln) : st = Math.Max(1L, st)
                                  Return If(e0 <= st, "", s0.Substring(CInt(st - 1), CInt(e0 - st)))
                              End Function)
        reg("tsql_replace", Function(x)
                                Dim s0 = S(x(0)), f = S(x(1)), r = S(x(2)) : If s0 Is Nothing OrElse f Is Nothing OrElse r Is Nothing Then Return Nothing
                                If f = "" Then Return s0
                                Return Regex.Replace(s0, Regex.Escape(f), r.Replace("$", "$$"), RegexOptions.IgnoreCase)
                            End Function)
        reg("tsql_replicate", Function(x) If(IsNull(x(0)) OrElse IsNull(x(1)), Nothing, CObj(String.Concat(Enumerable.Repeat(S(x(0)), Math.Max(0, CInt(N(x(1)))))))))
        reg("tsql_space", Function(x) If(IsNull(x(0)), Nothing, CObj(New String(" "c, Math.Max(0, CInt(N(x(0))))))))
        reg("tsql_reverse", Function(x) If(IsNull(x(0)), Nothing, CObj(New String(S(x(0)).Reverse().ToArray()))))
        reg("tsql_str", Function(x)
                            If IsNull(x(0)) Then Return Nothing
                            Dim l = If(x.Length > 1, CInt(N(x(1))), 10), dc = If(x.Length > 2, CInt(N(x(2))), 0)
                            Dim r = Math.Round(N(x(0)), dc, MidpointRounding.AwayFromZero).ToString("F" & dc, Inv)
                            Return If(r.Length > l, New String("*"c, l), r.PadLeft(l))
                        End Function)
        reg("tsql_round", Function(x)
                              If IsNull(x(0)) OrElse IsNull(x(1)) Then Return Nothing
                              Dim v = N(x(0)), p = CInt(N(x(1))), trunc = x.Length > 2 AndAlso Not IsNull(x(2)) AndAlso N(x(2)) <> 0
                              Dim m = Math.Pow(10, p)
                              Dim r = If(trunc, Math.Truncate(v * m) / m, If(p >= 0, Math.Round(v, Math.Min(p, 15), MidpointRounding.AwayFromZero), Math.Round(v * m, MidpointRounding.AwayFromZero) / m))
                              Return NumOut(r, x(0))
                          End Function)
        ' The result stays a Long only when it comes out whole, so POWER(2, -1) gives 0.5 here,
        ' while SQL Server keeps the int type of the first argument and returns 0.
        reg("tsql_power", Function(x) If(IsNull(x(0)) OrElse IsNull(x(1)), Nothing, NumOut(Math.Pow(N(x(0)), N(x(1))), x(0))))
        reg("tsql_ceiling", Function(x) If(IsNull(x(0)), Nothing, NumOut(Math.Ceiling(N(x(0))), x(0))))
        reg("tsql_floor", Function(x) If(IsNull(x(0)), Nothing, NumOut(Math.Floor(N(x(0))), x(0))))
        reg("tsql_sign", Function(x) If(IsNull(x(0)), Nothing, NumOut(Math.Sign(N(x(0))), x(0))))
        reg("tsql_math", Function(x)
                             If IsNull(x(1)) Then Return Nothing
                             Dim v = N(x(1))
                             Select Case CStr(x(0))
                                 Case "sqrt" : Return Math.Sqrt(v)
                                 Case "log" : Return Math.Log(v)
                                 Case "log10" : Return Math.Log10(v)
                                 Case "exp" : Return Math.Exp(v)
                                 Case "square" : Return v * v
                                 Case "pi" : Return Math.PI
                             End Select
                             Return Nothing
                         End Function)
        reg("tsql_div", Function(x)
                            If IsNull(x(0)) OrElse IsNull(x(1)) Then Return Nothing
                            Dim b = N(x(1)) : If b = 0 Then Throw New SqlError(8134, "Divide by zero error encountered.")
                            Return N(x(0)) / b
                        End Function)
        reg("tsql_idiv", Function(x)
                             If IsNull(x(0)) OrElse IsNull(x(1)) Then Return Nothing
                             Dim b = CLng(N(x(1))) : If b = 0 Then Throw New SqlError(8134, "Divide by zero error encountered.")
                             Return CLng(Math.Truncate(N(x(0)))) \ b
                         End Function)
        reg("tsql_bxor", Function(x) If(IsNull(x(0)) OrElse IsNull(x(1)), Nothing, CObj(CLng(N(x(0))) Xor CLng(N(x(1))))))
        reg("tsql_isnumeric", Function(x)
                                  Dim d As Double, s0 = S(x(0))
                                  Return If(s0 IsNot Nothing AndAlso s0.Trim() <> "" AndAlso TryNum(s0, d), 1L, 0L)
                              End Function)
        reg("tsql_isdate", Function(x)
                               Dim d As Date
                               Return If(TypeOf x(0) Is String AndAlso CStr(x(0)).Trim() <> "" AndAlso TryDate(x(0), d), 1L, 0L)
                           End Function)
        reg("tsql_newid", Function(x) Guid.NewGuid().ToString().ToUpperInvariant())
        reg("tsql_like", Function(x)
                             If IsNull(x(0)) OrElse IsNull(x(1)) Then Return Nothing
                             Dim key = S(x(1)) & ChrW(1) & If(x.Length > 2, S(x(2)), "")
                             Dim r As Regex = Nothing
                             SyncLock LikeCache
                                 If Not LikeCache.TryGetValue(key, r) Then r = LikeRegex(S(x(1)), If(x.Length > 2, If(S(x(2)), ""), "")) : LikeCache(key) = r
                             End SyncLock
                             Return If(r.IsMatch(S(x(0))), 1L, 0L)
                         End Function)
        reg("tsql_xml", Function(x)
                            Dim s0 = S(x(0)) : If s0 Is Nothing Then Return Nothing
                            s0 = s0.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbCr, "&#x0D;")
                            Return If(x.Length > 1 AndAlso Not IsNull(x(1)), "<" & CStr(x(1)) & ">" & s0 & "</" & CStr(x(1)) & ">", s0)
                        End Function)
        reg("tsql_ascii", Function(x) If(IsNull(x(0)) OrElse S(x(0)) = "", Nothing, CObj(CLng(AscW(S(x(0))(0))))))
        reg("tsql_char", Function(x) If(IsNull(x(0)), Nothing, CObj(ChrW(CInt(N(x(0)))).ToString())))
        reg("tsql_objid", Function(x) Engine.ObjectId(S(x(0))))
        reg("tsql_udf", Function(x) Engine.CallUdf(CStr(x(0)), x.Skip(1).ToArray()))
        reg("tsql_raise", Function(x)
                              Throw New SqlError(CInt(N(x(0))), S(x(1)))
                          End Function)
    End Sub
End Module
