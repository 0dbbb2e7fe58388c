' SQL Server stand-in: rewrites T-SQL (ScriptDom syntax tree) into SQLite SQL and works out SQL Server's result types.
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Class STable
    Public Exposed As String, Cols As List(Of ColDef)
End Class

Public Class SScope
    Public Tables As New List(Of STable), Aliases As List(Of ColDef), Parent As SScope
End Class

''' <summary>A variable assigned by SELECT @v = expr.</summary>
Public Class Assign
    Public Var As String, Kind As AssignmentKind
End Class

Public Class Translator
    Public ReadOnly Params As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Assigns As New List(Of Assign)
    Public StarUnknown As Boolean, Browse As Boolean
    ''' <summary>Row-by-row assignment: select these instead of the select list; column references read from row parameters.</summary>
    Public OverrideSelect As List(Of ScalarExpression), ColParams As Dictionary(Of ColumnReferenceExpression, Integer), ColTypes As New List(Of SqlType)
    Private ReadOnly Ses As Session, Fr As Frame
    Private Sc As SScope
    Private ReadOnly Ctes As New Dictionary(Of String, List(Of ColDef))(StringComparer.OrdinalIgnoreCase)

    Sub New(s As Session, f As Frame)
        Ses = s : Fr = f
    End Sub

    Public Shared Function Q(n As String) As String
        Return """" & n.Replace("""", """""") & """"
    End Function

    Public Shared Function Lit(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    Private Shared Function Unsupported(what As String) As SqlError
        Return New SqlError(40000, "The SQL Server stand-in does not support " & what & ".")
    End Function

    ' ================= tables =================
    ''' <summary>SQLite name of a table (temp tables per session) and its catalogue entry.</summary>
    Public Function TableName(son As SchemaObjectName, ByRef def As TableDef) As String
        Dim n = son.BaseIdentifier.Value
        If n.StartsWith("#") Then
            Dim key = Ses.TempKey(n)
            def = Engine.FindTable(key)
            Return "temp." & Q(key)
        End If
        def = Engine.FindTable(n)
        Return Q(If(def IsNot Nothing, def.Name, n))
    End Function

    Private Function FindTable(name As String) As STable
        Dim s = Sc
        While s IsNot Nothing
            For Each t In s.Tables
                If String.Equals(t.Exposed, name, StringComparison.OrdinalIgnoreCase) Then Return t
            Next
            s = s.Parent
        End While
        Return Nothing
    End Function

    Private Function TableRef(tr As TableReference) As String
        Select Case True
            Case TypeOf tr Is NamedTableReference
                Dim nt = CType(tr, NamedTableReference)
                Dim n = nt.SchemaObject.BaseIdentifier.Value
                Dim st As New STable With {.Exposed = If(nt.Alias?.Value, n)}
                Dim sql As String
                If nt.SchemaObject.SchemaIdentifier Is Nothing AndAlso Ctes.ContainsKey(n) Then
                    st.Cols = Ctes(n) : sql = Q(n)
                Else
                    Dim def As TableDef = Nothing
                    sql = TableName(nt.SchemaObject, def)
                    If def IsNot Nothing Then st.Cols = def.Cols
                End If
                Sc.Tables.Add(st)
                Return sql & " AS " & Q(st.Exposed)
            Case TypeOf tr Is QualifiedJoin
                Dim j = CType(tr, QualifiedJoin)
                Dim a = TableRef(j.FirstTableReference), b = TableRef(j.SecondTableReference)
                Dim jt = Select1(j.QualifiedJoinType, QualifiedJoinType.Inner, "INNER JOIN", QualifiedJoinType.LeftOuter, "LEFT JOIN", QualifiedJoinType.RightOuter, "RIGHT JOIN", QualifiedJoinType.FullOuter, "FULL JOIN")
                Return a & " " & jt & " " & b & " ON " & Pred(j.SearchCondition)
            Case TypeOf tr Is UnqualifiedJoin
                Dim j = CType(tr, UnqualifiedJoin)
                ' CROSS APPLY and OUTER APPLY raise an error here, whereas SQL Server evaluates
                ' the right-hand table expression once for each row of the left side.
                If j.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Throw Unsupported("CROSS/OUTER APPLY")
                Return TableRef(j.FirstTableReference) & " CROSS JOIN " & TableRef(j.SecondTableReference)
            Case TypeOf tr Is JoinParenthesisTableReference
                Return "(" & TableRef(CType(tr, JoinParenthesisTableReference).Join) & ")"
            Case TypeOf tr Is QueryDerivedTable
                Dim d = CType(tr, QueryDerivedTable)
                Dim cols As New List(Of ColDef)
                Dim names = If(d.Columns.Count > 0, d.Columns.Select(Function(c) c.Value).ToList(), Nothing)
                Dim sql = Query(d.QueryExpression, cols, names)
                Sc.Tables.Add(New STable With {.Exposed = d.Alias.Value, .Cols = If(StarUnknown, Nothing, cols)})
                Return "(" & sql & ") AS " & Q(d.Alias.Value)
            Case TypeOf tr Is VariableTableReference
                Dim v = CType(tr, VariableTableReference)
                Dim key = Fr.TableVar(v.Variable.Name)
                Dim st As New STable With {.Exposed = If(v.Alias?.Value, v.Variable.Name), .Cols = Engine.FindTable(key)?.Cols}
                Sc.Tables.Add(st)
                Return "temp." & Q(key) & " AS " & Q(st.Exposed)
        End Select
        Throw Unsupported(tr.GetType().Name)
    End Function

    Private Shared Function Select1(Of T)(v As T, ParamArray pairs As Object()) As String
        For i = 0 To pairs.Length - 1 Step 2
            If pairs(i).Equals(v) Then Return CStr(pairs(i + 1))
        Next
        Throw Unsupported(v.ToString())
    End Function

    ' ================= queries =================
    Public Function With_(w As WithCtesAndXmlNamespaces) As String
        Return Ctes_(w)
    End Function

    Public Function SelectSql(ss As SelectStatement, cols As List(Of ColDef)) As String
        Return Ctes_(ss.WithCtesAndXmlNamespaces) & Query(ss.QueryExpression, cols)
    End Function

    Private Function Ctes_(w As WithCtesAndXmlNamespaces) As String
        If w Is Nothing OrElse w.CommonTableExpressions.Count = 0 Then Return ""
        Dim parts As New List(Of String)
        For Each c In w.CommonTableExpressions
            Dim n = c.ExpressionName.Value
            Dim names = If(c.Columns.Count > 0, c.Columns.Select(Function(x) x.Value).ToList(), Nothing)
            Ctes(n) = If(names Is Nothing, Nothing, names.Select(Function(x) New ColDef(x, Nothing)).ToList())
            Dim cols As New List(Of ColDef)
            Dim sql = Query(c.QueryExpression, cols, names)
            Ctes(n) = If(StarUnknown, Nothing, cols)
            parts.Add(Q(n) & " AS (" & sql & ")")
        Next
        Return "WITH RECURSIVE " & String.Join(", ", parts) & " "
    End Function

    ''' <summary>Translates a query; cols receives the output columns (name "" when unnamed).</summary>
    Public Function Query(q As QueryExpression, cols As List(Of ColDef), Optional names As IList(Of String) = Nothing) As String
        Select Case True
            Case TypeOf q Is QuerySpecification
                Return Spec(CType(q, QuerySpecification), cols, names)
            Case TypeOf q Is QueryParenthesisExpression
                Dim p = CType(q, QueryParenthesisExpression)
                Dim sql = Query(p.QueryExpression, cols, names)
                If p.OrderByClause IsNot Nothing Then sql = "SELECT * FROM (" & sql & ")" & OrderBy(p.OrderByClause, cols)
                Return sql
            Case TypeOf q Is BinaryQueryExpression
                Dim bq = CType(q, BinaryQueryExpression)
                Dim c2 As New List(Of ColDef)
                Dim a = Member(bq.FirstQueryExpression, cols, names, True)
                Dim b2 = Member(bq.SecondQueryExpression, c2, Nothing, False)
                For i = 0 To Math.Min(cols.Count, c2.Count) - 1
                    If cols(i).Type Is Nothing OrElse (c2(i).Type IsNot Nothing AndAlso c2(i).Type.Rank > cols(i).Type.Rank) Then cols(i) = New ColDef(cols(i).Name, c2(i).Type)
                Next
                Dim op = Select1(bq.BinaryQueryExpressionType, BinaryQueryExpressionType.Union, "UNION", BinaryQueryExpressionType.Except, "EXCEPT", BinaryQueryExpressionType.Intersect, "INTERSECT")
                Return a & " " & op & If(bq.All, " ALL ", " ") & b2 & OrderBy(bq.OrderByClause, cols)
        End Select
        Throw Unsupported(q.GetType().Name)
    End Function

    Private Function Member(q As QueryExpression, cols As List(Of ColDef), names As IList(Of String), first As Boolean) As String
        Dim sql = Query(q, cols, names)
        Dim qs = TryCast(q, QuerySpecification)
        Dim plain = (qs IsNot Nothing AndAlso qs.OrderByClause Is Nothing AndAlso qs.TopRowFilter Is Nothing) OrElse
                    (first AndAlso TypeOf q Is BinaryQueryExpression AndAlso q.OrderByClause Is Nothing)
        Return If(plain, sql, "SELECT * FROM (" & sql & ")")
    End Function

    Private Function OrderBy(ob As OrderByClause, cols As List(Of ColDef)) As String
        If ob Is Nothing Then Return ""
        Dim saved = Sc
        If Sc Is Nothing Then Sc = New SScope With {.Aliases = cols}
        Dim r = " ORDER BY " & String.Join(", ", ob.OrderByElements.Select(Function(o)
                                                                                Dim t As SqlType = Nothing
                                                                                Dim x = Xp(o.Expression, t)
                                                                                If t IsNot Nothing AndAlso t.Family = "str" AndAlso Not TypeOf o.Expression Is IntegerLiteral Then x &= " COLLATE CI"
                                                                                Return x & If(o.SortOrder = SortOrder.Descending, " DESC", "")
                                                                            End Function))
        Sc = saved
        Return r
    End Function

    Private Shared Function Conjuncts(b As BooleanExpression, list As List(Of BooleanExpression)) As List(Of BooleanExpression)
        Dim bb = TryCast(b, BooleanBinaryExpression)
        Dim bp = TryCast(b, BooleanParenthesisExpression)
        If bb IsNot Nothing AndAlso bb.BinaryExpressionType = BooleanBinaryExpressionType.And Then
            Conjuncts(bb.FirstExpression, list) : Conjuncts(bb.SecondExpression, list)
        ElseIf bp IsNot Nothing AndAlso TypeOf bp.Expression Is BooleanBinaryExpression AndAlso CType(bp.Expression, BooleanBinaryExpression).BinaryExpressionType = BooleanBinaryExpressionType.And Then
            Conjuncts(bp.Expression, list)
        ElseIf b IsNot Nothing Then
            list.Add(b)
        End If
        Return list
    End Function

    Public Class ColFinder
        Inherits TSqlFragmentVisitor
        Public Cols As New List(Of ColumnReferenceExpression)
        Public Overrides Sub ExplicitVisit(node As ColumnReferenceExpression)
            Cols.Add(node)
        End Sub
    End Class

    ''' <summary>The exposed table name a column reference belongs to (current scope only).</summary>
    Private Function OwnerOf(c As ColumnReferenceExpression) As String
        Dim ids = c.MultiPartIdentifier?.Identifiers
        If ids Is Nothing OrElse ids.Count = 0 Then Return Nothing
        If ids.Count >= 2 Then Return ids(ids.Count - 2).Value
        For Each t In Sc.Tables
            If t.Cols IsNot Nothing AndAlso t.Cols.Any(Function(cd) String.Equals(cd.Name, ids(0).Value, StringComparison.OrdinalIgnoreCase)) Then Return t.Exposed
        Next
        Return Nothing
    End Function

    Private Function Spec(qs As QuerySpecification, cols As List(Of ColDef), names As IList(Of String)) As String
        Dim br = Browse
        Browse = False
        Dim saved = Sc
        Sc = New SScope With {.Parent = saved}
        Try
            Dim sb As New StringBuilder()
            Dim where As New List(Of BooleanExpression)
            Dim fromSql = ""
            If qs.FromClause IsNot Nothing Then
                Dim conj = Conjuncts(qs.WhereClause?.SearchCondition, New List(Of BooleanExpression))
                Dim oj = conj.OfType(Of BooleanComparisonExpression).Where(Function(c) c.ComparisonType = BooleanComparisonType.LeftOuterJoin OrElse c.ComparisonType = BooleanComparisonType.RightOuterJoin).ToList()
                Dim texts = qs.FromClause.TableReferences.Select(Function(t) TableRef(t)).ToList()
                If oj.Count = 0 Then
                    fromSql = " FROM " & String.Join(", ", texts)
                    where = conj
                Else
                    ' old outer joins: the inner side of *= / =* becomes a LEFT JOIN with its conditions in ON
                    Dim inner As New Dictionary(Of String, List(Of BooleanExpression))(StringComparer.OrdinalIgnoreCase)
                    For Each c In oj
                        Dim side = If(c.ComparisonType = BooleanComparisonType.LeftOuterJoin, c.SecondExpression, c.FirstExpression)
                        Dim f As New ColFinder : side.Accept(f)
                        Dim o = If(f.Cols.Count > 0, OwnerOf(f.Cols(0)), Nothing)
                        If o Is Nothing Then Throw Unsupported("an outer join (*=) whose inner column names no table")
                        If Not inner.ContainsKey(o) Then inner(o) = New List(Of BooleanExpression)
                        inner(o).Add(c)
                    Next
                    For Each c In conj
                        If TypeOf c Is BooleanComparisonExpression AndAlso oj.Contains(CType(c, BooleanComparisonExpression)) Then Continue For
                        Dim f As New ColFinder : c.Accept(f)
                        Dim owners = f.Cols.Select(Function(x) OwnerOf(x)).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
                        If owners.Count = 1 AndAlso owners(0) IsNot Nothing AndAlso inner.ContainsKey(owners(0)) Then inner(owners(0)).Add(c) Else where.Add(c)
                    Next
                    Dim outerT As New List(Of String), innerT As New List(Of String)
                    For i = 0 To texts.Count - 1
                        Dim nt = TryCast(qs.FromClause.TableReferences(i), NamedTableReference)
                        Dim ex = If(nt Is Nothing, Nothing, If(nt.Alias?.Value, nt.SchemaObject.BaseIdentifier.Value))
                        If ex IsNot Nothing AndAlso inner.ContainsKey(ex) Then
                            innerT.Add(" LEFT JOIN " & texts(i) & " ON " & String.Join(" AND ", inner(ex).Select(Function(c) Pred(c))))
                        Else
                            outerT.Add(texts(i))
                        End If
                    Next
                    fromSql = " FROM " & String.Join(", ", outerT) & String.Join("", innerT)
                End If
            ElseIf qs.WhereClause IsNot Nothing Then
                where.Add(qs.WhereClause.SearchCondition)
            End If
            ' select list
            Dim items As New List(Of String)
            Dim els As IEnumerable(Of SelectElement) = qs.SelectElements
            If OverrideSelect IsNot Nothing Then
                els = OverrideSelect.Select(Function(e) New SelectScalarExpression With {.Expression = e}).ToList()
                OverrideSelect = Nothing
            End If
            For Each el In els
                Select Case True
                    Case TypeOf el Is SelectStarExpression
                        Dim qual = CType(el, SelectStarExpression).Qualifier
                        Dim qn = If(qual Is Nothing, Nothing, qual.Identifiers.Last().Value)
                        For Each t In Sc.Tables
                            If qn IsNot Nothing AndAlso Not String.Equals(t.Exposed, qn, StringComparison.OrdinalIgnoreCase) Then Continue For
                            If t.Cols Is Nothing OrElse t.Cols.Any(Function(c) c.Name = "") Then
                                items.Add(Q(t.Exposed) & ".*") : StarUnknown = True
                            Else
                                For Each c In t.Cols
                                    items.Add(Q(t.Exposed) & "." & Q(c.Name) & " AS " & Q(OutName(names, cols.Count, c.Name)))
                                    cols.Add(c.Derive(OutName(names, cols.Count, c.Name)))
                                Next
                            End If
                        Next
                    Case TypeOf el Is SelectScalarExpression
                        Dim se = CType(el, SelectScalarExpression)
                        Dim t As SqlType = Nothing
                        Dim x0 = Xp(se.Expression, t)
                        Dim n = If(se.ColumnName?.Value, "")
                        Dim src As ColDef = Nothing
                        Dim cr = TryCast(se.Expression, ColumnReferenceExpression)
                        If cr IsNot Nothing AndAlso cr.MultiPartIdentifier IsNot Nothing AndAlso (ColParams Is Nothing OrElse Not ColParams.ContainsKey(cr)) Then
                            If n = "" Then n = cr.MultiPartIdentifier.Identifiers.Last().Value
                            src = ColOf(cr)
                        End If
                        n = OutName(names, cols.Count, n)
                        items.Add(x0 & " AS " & Q(If(n = "", "__c" & cols.Count, n)))
                        cols.Add(If(src Is Nothing, New ColDef(n, t), src.Derive(n)))
                    Case TypeOf el Is SelectSetVariable
                        Dim sv = CType(el, SelectSetVariable)
                        items.Add(Xp(sv.Expression) & " AS " & Q("__c" & cols.Count))
                        Assigns.Add(New Assign With {.Var = sv.Variable.Name, .Kind = sv.AssignmentKind})
                        cols.Add(New ColDef("", Nothing))
                End Select
            Next
            If br Then
                ' browse mode (KeyInfo): the key columns of each base table come along, hidden when not selected
                For Each t In Sc.Tables.Where(Function(x) x.Cols IsNot Nothing)
                    For Each c In t.Cols.Where(Function(x) x.IsKey AndAlso x.BaseTable IsNot Nothing)
                        If cols.Any(Function(o) o.BaseTable = c.BaseTable AndAlso String.Equals(o.BaseCol, c.BaseCol, StringComparison.OrdinalIgnoreCase)) Then Continue For
                        items.Add(Q(t.Exposed) & "." & Q(c.Name) & " AS " & Q("__k" & cols.Count))
                        Dim h = c.Derive(c.Name) : h.Hidden = True : cols.Add(h)
                    Next
                Next
            End If
            sb.Append("SELECT ")
            If qs.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
            sb.Append(String.Join(", ", items))
            sb.Append(fromSql)
            If where.Count > 0 Then sb.Append(" WHERE " & String.Join(" AND ", where.Select(Function(w) "(" & Pred(w) & ")")))
            If qs.GroupByClause IsNot Nothing Then
                sb.Append(" GROUP BY " & String.Join(", ", qs.GroupByClause.GroupingSpecifications.Select(Function(g)
                                                                                                       Dim eg = TryCast(g, ExpressionGroupingSpecification)
                                                                                                       If eg Is Nothing Then Throw Unsupported("GROUP BY " & g.GetType().Name)
                                                                                                       Return Xp(eg.Expression)
                                                                                                   End Function)))
            End If
            If qs.HavingClause IsNot Nothing Then sb.Append(" HAVING " & Pred(qs.HavingClause.SearchCondition))
            Sc.Aliases = cols
            sb.Append(OrderBy(qs.OrderByClause, cols))
            ' TOP n PERCENT appends no LIMIT in this stub, so every row comes back, whereas SQL
            ' Server returns only that percentage of the rows.
            If qs.TopRowFilter IsNot Nothing AndAlso Not qs.TopRowFilter.Percent Then sb.Append(" LIMIT " & Xp(qs.TopRowFilter.Expression))
            If qs.OffsetClause IsNot Nothing Then
                If qs.TopRowFilter Is Nothing Then sb.Append(" LIMIT " & Xp(qs.OffsetClause.FetchExpression))
                sb.Append(" OFFSET " & Xp(qs.OffsetClause.OffsetExpression))
            End If
            Dim sql = sb.ToString()
            Dim xf = TryCast(qs.ForClause, XmlForClause)
            If xf IsNot Nothing Then
                ' FOR XML PATH('x'): each row's columns as <col>value</col> (unnamed columns bare), joined
                Dim path = xf.Options.FirstOrDefault(Function(o) o.OptionKind = XmlForClauseOptions.Path)
                ' Only FOR XML PATH is translated here, and RAW, AUTO and EXPLICIT raise an error,
                ' although SQL Server supports all of them.
                If path Is Nothing Then Throw Unsupported("FOR XML other than PATH")
                Dim rowTag = If(path.Value Is Nothing, "row", path.Value.Value)
                Dim pieces = cols.Select(Function(c, k) "tsql_xml(" & Q(If(c.Name = "", "__c" & k, c.Name)) & ", " & If(c.Name = "" OrElse c.Name.StartsWith("__c"), "NULL", Lit(c.Name)) & ")")
                Dim rowExpr = String.Join(" || ", pieces.Select(Function(p) "ifnull(" & p & ",'')"))
                If rowTag <> "" Then rowExpr = "'<" & rowTag & ">' || " & rowExpr & " || '</" & rowTag & ">'"
                sql = "SELECT group_concat(" & rowExpr & ", '') FROM (" & sql & ")"
                cols.Clear() : cols.Add(New ColDef("", SqlType.NVarMax))
            End If
            Return sql
        Finally
            Sc = saved
        End Try
    End Function

    Private Shared Function OutName(names As IList(Of String), i As Integer, n As String) As String
        If names IsNot Nothing AndAlso i < names.Count Then Return names(i)
        Return n
    End Function

    ' ================= expressions =================
    Public Function Xp(e As ScalarExpression) As String
        Dim t As SqlType = Nothing
        Return Xp(e, t)
    End Function

    Private Function ColOf(cr As ColumnReferenceExpression) As ColDef
        Dim ids = cr.MultiPartIdentifier?.Identifiers
        If ids Is Nothing Then Return Nothing
        Dim cn = ids.Last().Value
        If ids.Count >= 2 Then
            Dim st = FindTable(ids(ids.Count - 2).Value)
            Return st?.Cols?.FirstOrDefault(Function(c) String.Equals(c.Name, cn, StringComparison.OrdinalIgnoreCase))
        End If
        Dim s = Sc
        While s IsNot Nothing
            For Each t In s.Tables
                Dim c = t.Cols?.FirstOrDefault(Function(cd) String.Equals(cd.Name, cn, StringComparison.OrdinalIgnoreCase))
                If c IsNot Nothing Then Return c
            Next
            Dim a = s.Aliases?.FirstOrDefault(Function(cd) String.Equals(cd.Name, cn, StringComparison.OrdinalIgnoreCase))
            If a IsNot Nothing Then Return a
            s = s.Parent
        End While
        Return Nothing
    End Function

    Private Function Var(name As String, ByRef t As SqlType) As String
        If Not Fr.HasVar(name) Then Throw New SqlError(137, "Must declare the scalar variable """ & name & """.", 15)
        t = Fr.VarType(name)
        Dim p = "@v_" & New String(name.Substring(1).Select(Function(c) If(Char.IsLetterOrDigit(c) OrElse c = "_"c, Char.ToLowerInvariant(c), "_"c)).ToArray())
        Params.Add(p & "|" & name)
        Return p
    End Function

    Private Function G(name As String) As String
        Params.Add("@__" & name & "|@@" & name)
        Return "@__" & name
    End Function

    Public Function Xp(e As ScalarExpression, ByRef t As SqlType) As String
        t = Nothing
        Select Case True
            Case e Is Nothing : Return "NULL"
            Case TypeOf e Is IntegerLiteral
                Dim v = CType(e, IntegerLiteral).Value
                Dim l As Long
                ' An integer literal outside the int range is typed bigint here when it has at
                ' most 18 digits, whereas SQL Server types such a constant as decimal (numeric),
                ' for example 2147483648 becomes numeric(10,0).
                t = If(Long.TryParse(v, l) AndAlso Math.Abs(l) <= Integer.MaxValue, New SqlType("int", 0, v.TrimStart("-"c).Length), If(v.Length > 18, New SqlType("numeric", 0, 38, 0), SqlType.BigInt))
                Return v
            Case TypeOf e Is NumericLiteral
                Dim v = CType(e, NumericLiteral).Value
                Dim dot = v.IndexOf("."c)
                t = New SqlType("numeric", 0, Math.Max(1, v.Replace(".", "").TrimStart("-"c).Length), If(dot < 0, 0, v.Length - dot - 1))
                Return v
            Case TypeOf e Is RealLiteral : t = SqlType.Float : Return CType(e, RealLiteral).Value
            Case TypeOf e Is MoneyLiteral : t = New SqlType("money") : Return CType(e, MoneyLiteral).Value.TrimStart("$"c, "¥"c)
            Case TypeOf e Is StringLiteral
                Dim sl = CType(e, StringLiteral)
                t = New SqlType(If(sl.IsNational, "nvarchar", "varchar"), Math.Max(1, sl.Value.Length))
                Return Lit(sl.Value)
            Case TypeOf e Is NullLiteral : Return "NULL"
            Case TypeOf e Is BinaryLiteral
                Dim v = CType(e, BinaryLiteral).Value
                t = New SqlType("varbinary", Math.Max(1, (v.Length - 2) \ 2))
                Return "X'" & If(v.Length Mod 2 = 1, "0", "") & v.Substring(2) & "'"
            ' DEFAULT becomes NULL in this stub, whereas SQL Server puts the column's default
            ' value in that place.
            Case TypeOf e Is DefaultLiteral : Return "NULL"
            Case TypeOf e Is VariableReference : Return Var(CType(e, VariableReference).Name, t)
            Case TypeOf e Is GlobalVariableExpression
                Dim n = CType(e, GlobalVariableExpression).Name.ToLowerInvariant()
                Select Case n
                    Case "@@identity" : t = SqlType.Ident : Return G("identity")
                    Case "@@rowcount", "@@error", "@@trancount", "@@fetch_status", "@@nestlevel" : t = SqlType.Int : Return G(n.Substring(2))
                    Case "@@spid" : t = New SqlType("smallint") : Return Ses.Id.ToString()
                    ' @@VERSION is a fixed string here, whereas SQL Server reports its actual
                    ' build and platform.
                    Case "@@version" : t = New SqlType("nvarchar", 300) : Return Lit("Microsoft SQL Server 2008 R2 (SQL Server stand-in on SQLite)")
                    ' @@SERVERNAME and @@SERVICENAME give one fixed name here, whereas SQL Server
                    ' reports the real server and service names.
                    Case "@@servername", "@@servicename" : t = New SqlType("nvarchar", 128) : Return Lit("SQLSTANDIN")
                    ' @@LANGUAGE is fixed here, so SET LANGUAGE has no effect on it, whereas SQL
                    ' Server reports the session's current language.
                    Case "@@language" : t = New SqlType("nvarchar", 128) : Return Lit("us_english")
                    ' @@DATEFIRST is always 7 here, so SET DATEFIRST has no effect on it, whereas
                    ' SQL Server reports the session's current setting.
                    Case "@@datefirst" : t = New SqlType("tinyint") : Return "7"
                    ' @@PROCID is always 0 here, whereas SQL Server gives the object id of the
                    ' module that is running.
                    Case "@@procid" : t = SqlType.Int : Return "0"
                End Select
                Throw Unsupported(n)
            Case TypeOf e Is ColumnReferenceExpression AndAlso ColParams IsNot Nothing AndAlso ColParams.ContainsKey(CType(e, ColumnReferenceExpression))
                Dim k = ColParams(CType(e, ColumnReferenceExpression))
                t = ColTypes(k) : Params.Add("@__r" & k & "|#" & k)
                Return "@__r" & k
            Case TypeOf e Is ColumnReferenceExpression
                Dim cr = CType(e, ColumnReferenceExpression)
                If cr.ColumnType = ColumnType.Wildcard Then Return "*"
                If cr.MultiPartIdentifier Is Nothing Then Throw Unsupported(cr.ColumnType.ToString())
                Dim ids = cr.MultiPartIdentifier.Identifiers
                Dim c = ColOf(cr)
                If c IsNot Nothing Then t = c.Type
                If ids.Count >= 2 Then Return Q(ids(ids.Count - 2).Value) & "." & Q(ids.Last().Value)
                Return Q(ids(0).Value)
            Case TypeOf e Is ParenthesisExpression : Return "(" & Xp(CType(e, ParenthesisExpression).Expression, t) & ")"
            Case TypeOf e Is UnaryExpression
                Dim u = CType(e, UnaryExpression)
                Dim x0 = Xp(u.Expression, t)
                If TypeOf u.Expression Is IntegerLiteral OrElse TypeOf u.Expression Is NumericLiteral Then Return If(u.UnaryExpressionType = UnaryExpressionType.Negative, "-", "") & x0
                Return Select1(u.UnaryExpressionType, UnaryExpressionType.Positive, "(", UnaryExpressionType.Negative, "(-", UnaryExpressionType.BitwiseNot, "(~") & x0 & ")"
            Case TypeOf e Is BinaryExpression : Return Bin(CType(e, BinaryExpression), t)
            Case TypeOf e Is FunctionCall : Return Func(CType(e, FunctionCall), t)
            Case TypeOf e Is LeftFunctionCall
                Dim p = CType(e, LeftFunctionCall).Parameters
                Return "tsql_left(" & Xp(p(0), t) & ", " & Xp(p(1)) & ")"
            Case TypeOf e Is RightFunctionCall
                Dim p = CType(e, RightFunctionCall).Parameters
                Return "tsql_right(" & Xp(p(0), t) & ", " & Xp(p(1)) & ")"
            Case TypeOf e Is CastCall
                Dim cc = CType(e, CastCall)
                Return Cast(cc.DataType, cc.Parameter, Nothing, t)
            Case TypeOf e Is ConvertCall
                Dim cc = CType(e, ConvertCall)
                Return Cast(cc.DataType, cc.Parameter, cc.Style, t)
            Case TypeOf e Is TryConvertCall
                Dim cc = CType(e, TryConvertCall)
                Return Cast(cc.DataType, cc.Parameter, cc.Style, t)
            Case TypeOf e Is TryCastCall
                Dim cc = CType(e, TryCastCall)
                Return Cast(cc.DataType, cc.Parameter, Nothing, t)
            Case TypeOf e Is SearchedCaseExpression
                Dim ce = CType(e, SearchedCaseExpression)
                Dim sb As New StringBuilder("CASE")
                For Each w In ce.WhenClauses
                    sb.Append(" WHEN " & Pred(w.WhenExpression) & " THEN " & Xp(w.ThenExpression, t, t))
                Next
                If ce.ElseExpression IsNot Nothing Then sb.Append(" ELSE " & Xp(ce.ElseExpression, t, t))
                Return sb.Append(" END").ToString()
            Case TypeOf e Is SimpleCaseExpression
                Dim ce = CType(e, SimpleCaseExpression)
                Dim it As SqlType = Nothing
                Dim sb As New StringBuilder("CASE " & Xp(ce.InputExpression, it) & If(it IsNot Nothing AndAlso it.Family = "str", " COLLATE CI", ""))
                For Each w In ce.WhenClauses
                    sb.Append(" WHEN " & Norm(it, w.WhenExpression) & " THEN " & Xp(w.ThenExpression, t, t))
                Next
                If ce.ElseExpression IsNot Nothing Then sb.Append(" ELSE " & Xp(ce.ElseExpression, t, t))
                Return sb.Append(" END").ToString()
            Case TypeOf e Is IIfCall
                Dim ic = CType(e, IIfCall)
                Return "CASE WHEN " & Pred(ic.Predicate) & " THEN " & Xp(ic.ThenExpression, t, t) & " ELSE " & Xp(ic.ElseExpression, t, t) & " END"
            Case TypeOf e Is CoalesceExpression
                Dim ce = CType(e, CoalesceExpression)
                Dim parts As New List(Of String)
                For Each p In ce.Expressions
                    parts.Add(Xp(p, t, t))
                Next
                Return "coalesce(" & String.Join(", ", parts) & ")"
            Case TypeOf e Is NullIfExpression
                Dim ne = CType(e, NullIfExpression)
                Return "nullif(" & Xp(ne.FirstExpression, t) & ", " & Norm(t, ne.SecondExpression) & ")"
            Case TypeOf e Is ScalarSubquery
                Dim cols As New List(Of ColDef)
                Dim sql = Query(CType(e, ScalarSubquery).QueryExpression, cols)
                If cols.Count > 0 Then t = cols(0).Type
                Return "(" & sql & ")"
            Case TypeOf e Is ParameterlessCall
                Dim pc = CType(e, ParameterlessCall)
                If pc.ParameterlessCallType = ParameterlessCallType.CurrentTimestamp Then t = SqlType.DateTime : Return "tsql_now()"
                ' Every parameterless call other than CURRENT_TIMESTAMP (for example USER,
                ' SESSION_USER, SYSTEM_USER and CURRENT_USER) yields 'dbo' here, whereas SQL
                ' Server returns the actual user or login name.
                t = New SqlType("nvarchar", 128) : Return "'dbo'"
        End Select
        Throw Unsupported(e.GetType().Name)
    End Function

    ''' <summary>Translates e and widens acc to the higher-precedence type.</summary>
    Private Function Xp(e As ScalarExpression, ByRef t As SqlType, acc As SqlType) As String
        Dim t1 As SqlType = Nothing
        Dim r = Xp(e, t1)
        t = Wider(acc, t1)
        Return r
    End Function

    Private Shared Function Wider(a As SqlType, b As SqlType) As SqlType
        If a Is Nothing Then Return b
        If b Is Nothing Then Return a
        If a.Family = "str" AndAlso b.Family = "str" AndAlso a.Rank = b.Rank Then Return New SqlType(a.Name, If(a.Len = -1 OrElse b.Len = -1, -1, Math.Max(a.Len, b.Len)))
        Return If(b.Rank > a.Rank, b, a)
    End Function

    Private Shared Function IsInt(t As SqlType) As Boolean
        Return t IsNot Nothing AndAlso (t.Family = "int" OrElse t.Family = "bit")
    End Function

    Private Shared Function DecOf(t As SqlType) As SqlType
        If t Is Nothing Then Return New SqlType("decimal", 0, 18, 4)
        Select Case t.Name
            Case "bigint" : Return New SqlType("decimal", 0, 19, 0)
            Case "int" : Return New SqlType("decimal", 0, If(t.Prec > 0, t.Prec, 10), 0)
            Case "smallint", "tinyint", "bit" : Return New SqlType("decimal", 0, 5, 0)
        End Select
        Return t
    End Function

    Private Function Bin(be As BinaryExpression, ByRef t As SqlType) As String
        Dim ta As SqlType = Nothing, tb As SqlType = Nothing
        Dim a = Xp(be.FirstExpression, ta), b2 = Xp(be.SecondExpression, tb)
        Dim fa = ta?.Family, fb = tb?.Family
        Select Case be.BinaryExpressionType
            Case BinaryExpressionType.Add
                If fa = "str" AndAlso fb = "str" Then t = Wider(ta, tb) : t = New SqlType(t.Name, If(ta.Len = -1 OrElse tb.Len = -1 OrElse ta.Len + tb.Len > 8000, -1, ta.Len + tb.Len)) : Return "(" & a & " || " & b2 & ")"
                If fa = "date" AndAlso tb IsNot Nothing AndAlso tb.IsNumeric Then t = ta : Return "tsql_dateadd('day', " & b2 & ", " & a & ")"
                If fb = "date" AndAlso ta IsNot Nothing AndAlso ta.IsNumeric Then t = tb : Return "tsql_dateadd('day', " & a & ", " & b2 & ")"
                t = NumType(ta, tb, "+")
                If ta IsNot Nothing AndAlso tb IsNot Nothing AndAlso ta.IsNumeric AndAlso tb.IsNumeric Then Return "(" & a & " + " & b2 & ")"
                If t Is Nothing Then t = Wider(ta, tb)
                Return "tsql_add(" & a & ", " & b2 & ")"
            Case BinaryExpressionType.Subtract
                If fa = "date" AndAlso tb IsNot Nothing AndAlso tb.IsNumeric Then t = ta : Return "tsql_dateadd('day', -(" & b2 & "), " & a & ")"
                t = NumType(ta, tb, "-") : Return "(" & a & " - " & b2 & ")"
            Case BinaryExpressionType.Multiply : t = NumType(ta, tb, "*") : Return "(" & a & " * " & b2 & ")"
            Case BinaryExpressionType.Divide
                t = NumType(ta, tb, "/")
                If IsInt(ta) AndAlso IsInt(tb) Then Return "tsql_idiv(" & a & ", " & b2 & ")"
                Return "tsql_div(" & a & ", " & b2 & ")"
            Case BinaryExpressionType.Modulo : t = NumType(ta, tb, "%") : Return "(" & a & " % " & b2 & ")"
            Case BinaryExpressionType.BitwiseAnd : t = Wider(ta, tb) : Return "(" & a & " & " & b2 & ")"
            Case BinaryExpressionType.BitwiseOr : t = Wider(ta, tb) : Return "(" & a & " | " & b2 & ")"
            Case BinaryExpressionType.BitwiseXor : t = Wider(ta, tb) : Return "tsql_bxor(" & a & ", " & b2 & ")"
        End Select
        Throw Unsupported(be.BinaryExpressionType.ToString())
    End Function

    ''' <summary>Result type of arithmetic, with SQL Server's decimal precision/scale rules (roughly).</summary>
    Private Shared Function NumType(ta As SqlType, tb As SqlType, op As String) As SqlType
        If ta Is Nothing OrElse tb Is Nothing Then Return If(ta, tb)
        If ta.Family = "str" AndAlso tb.IsNumeric Then Return tb
        If tb.Family = "str" AndAlso ta.IsNumeric Then Return ta
        Dim w = Wider(ta, tb)
        If w.Family <> "dec" OrElse w.Name = "money" Then
            If w.Name = "money" AndAlso op = "/" AndAlso ta.Name = "money" AndAlso tb.Name = "money" Then Return New SqlType("decimal", 0, 38, 6)
            If w.Family = "bit" Then Return SqlType.Int
            Return w
        End If
        Dim a = DecOf(ta), b = DecOf(tb)
        Dim s As Integer
        Select Case op
            Case "*" : s = a.Scale + b.Scale
            Case "/" : s = Math.Max(6, a.Scale + b.Prec + 1)
            Case Else : s = Math.Max(a.Scale, b.Scale)
        End Select
        ' Precision here is always 38 and scale is capped at 18, whereas SQL Server derives the
        ' precision from the operands. For example, decimal(5,2) + decimal(5,2) gives decimal(6,2)
        ' in SQL Server but decimal(38,2) here.
        Return New SqlType("decimal", 0, 38, Math.Min(s, 18))
    End Function

    Private Function Cast(dt As DataTypeReference, p As ScalarExpression, style As ScalarExpression, ByRef t As SqlType) As String
        t = SqlType.FromRef(dt)
        If t.Family = "str" AndAlso t.Len = 0 Then t = New SqlType(t.Name, 30)
        If t.Family = "bin" AndAlso t.Len = 0 Then t = New SqlType(t.Name, 30)
        Dim st As SqlType = Nothing
        Dim v = Xp(p, st)
        If style Is Nothing AndAlso st IsNot Nothing AndAlso st.Family = t.Family AndAlso (t.Family = "int" OrElse t.Family = "float") Then Return v
        Return "tsql_conv(" & Lit(t.Decl()) & ", " & v & ", " & If(style Is Nothing, "NULL", Xp(style)) & ", " & If(st Is Nothing, "NULL", Lit(st.Decl())) & ")"
    End Function

    ''' <summary>Wraps a value going into a column of type target so that it is stored as SQL Server would convert it.</summary>
    Public Function Conform(target As SqlType, e As ScalarExpression) As String
        Dim vt As SqlType = Nothing
        Dim v = Xp(e, vt)
        Return Conform(target, v, vt, TypeOf e Is NullLiteral)
    End Function

    Public Shared Function Conform(target As SqlType, v As String, vt As SqlType, Optional isNull As Boolean = False) As String
        If target Is Nothing OrElse isNull Then Return v
        Dim tf = target.Family, vf = vt?.Family
        Dim need As Boolean
        Select Case tf
            Case "date" : need = vf <> "date" OrElse target.Name = "date"
            Case "int" : need = vf <> "int" AndAlso vf <> "bit"
            Case "bit" : need = vf <> "bit"
            Case "dec" : need = Not (vf = "int" OrElse vf = "bit" OrElse (vf = "dec" AndAlso vt.Scale <= target.Scale))
            Case "float" : need = vt Is Nothing OrElse Not vt.IsNumeric
            Case "guid" : need = vf = "bin"
            Case Else : need = False
        End Select
        If Not need Then Return v
        Return "tsql_conv(" & Lit(target.Decl()) & ", " & v & ", NULL, " & If(vt Is Nothing, "NULL", Lit(vt.Decl())) & ")"
    End Function

    ''' <summary>Translates e for comparison with a value of type other (dates and numbers written as strings are converted).</summary>
    Private Function Norm(other As SqlType, e As ScalarExpression) As String
        Dim t As SqlType = Nothing
        Return Norm(other, e, Xp(e, t), t)
    End Function

    Private Function Norm(other As SqlType, e As ScalarExpression, v As String, t As SqlType) As String
        If other Is Nothing OrElse t Is Nothing Then Return v
        Dim sl = TryCast(e, StringLiteral)
        If other.Family = "date" AndAlso t.Family = "str" Then
            Dim d As Date
            If sl IsNot Nothing AndAlso TryDate(sl.Value, d) Then Return Lit(DateStr(d))
            Return "tsql_dt(" & v & ")"
        End If
        If other.IsNumeric AndAlso t.Family = "str" Then
            If sl IsNot Nothing Then
                Dim dv As Double
                If other.Family = "bit" AndAlso sl.Value.Trim().Equals("true", StringComparison.OrdinalIgnoreCase) Then Return "1"
                If other.Family = "bit" AndAlso sl.Value.Trim().Equals("false", StringComparison.OrdinalIgnoreCase) Then Return "0"
                If TryNum(sl.Value, dv) Then Return dv.ToString("R", Inv)
                Return v
            End If
            Return "tsql_conv(" & Lit(If(other.Family = "bit", "int", other.Decl())) & ", " & v & ", NULL, " & Lit(t.Decl()) & ")"
        End If
        Return v
    End Function

    Private Function Func(fc As FunctionCall, ByRef t As SqlType) As String
        Dim n = fc.FunctionName.Value.ToLowerInvariant()
        Dim ps = fc.Parameters
        Dim tgt = TryCast(fc.CallTarget, MultiPartIdentifierCallTarget)
        If tgt IsNot Nothing OrElse Engine.FindFunction(n) IsNot Nothing Then
            Dim fn = Engine.FindFunction(n)
            If fn Is Nothing Then Throw New SqlError(4121, "Cannot find either column """ & If(tgt?.MultiPartIdentifier.Identifiers.Last().Value, "dbo") & """ or the user-defined function or aggregate """ & String.Join(".", If(tgt?.MultiPartIdentifier.Identifiers.Select(Function(i) i.Value), {})) & "." & fc.FunctionName.Value & """, or the name is ambiguous.")
            t = SqlType.FromRef(TryCast(fn.ReturnType, ScalarFunctionReturnType)?.DataType)
            Return "tsql_udf(" & Lit(n) & String.Concat(ps.Select(Function(p) ", " & Xp(p))) & ")"
        End If
        Dim a = Function(i As Integer) Xp(ps(i))
        Dim unitArg = Function(i As Integer) As String
                          Dim cr = TryCast(ps(i), ColumnReferenceExpression)
                          If cr IsNot Nothing Then Return Lit(Unit(cr.MultiPartIdentifier.Identifiers.Last().Value))
                          Dim sl = TryCast(ps(i), Literal)
                          If sl IsNot Nothing Then Return Lit(Unit(sl.Value))
                          Return Xp(ps(i))
                      End Function
        Dim t0 As SqlType = Nothing
        Select Case n
            Case "count", "count_big", "sum", "avg", "min", "max", "row_number", "rank", "dense_rank", "ntile", "lag", "lead", "first_value", "last_value", "stdev", "stdevp", "var", "varp"
                Dim args = String.Join(", ", ps.Select(Function(p, i) If(i = 0, Xp(p, t0), Xp(p))))
                If fc.UniqueRowFilter = UniqueRowFilter.Distinct Then args = "DISTINCT " & args
                Dim fnm = n
                Select Case n
                    Case "count", "ntile" : t = SqlType.Int
                    Case "count_big" : t = SqlType.BigInt : fnm = "count"
                    Case "row_number", "rank", "dense_rank" : t = SqlType.BigInt
                    Case "sum"
                        t = If(t0 Is Nothing, Nothing, If(t0.Family = "dec" AndAlso t0.Name <> "money", New SqlType("decimal", 0, 38, t0.Scale), If(t0.Family = "bit" OrElse t0.Name = "tinyint" OrElse t0.Name = "smallint", SqlType.Int, t0)))
                    Case "avg"
                        t = If(t0 Is Nothing, Nothing, If(t0.Family = "dec" AndAlso t0.Name <> "money", New SqlType("decimal", 0, 38, Math.Max(6, t0.Scale)), If(t0.Family = "bit" OrElse t0.Name = "tinyint" OrElse t0.Name = "smallint", SqlType.Int, t0)))
                    ' STDEV, STDEVP, VAR and VARP raise an error here, although SQL Server
                    ' supports them as aggregates.
                    Case "stdev", "stdevp", "var", "varp" : Throw Unsupported(n.ToUpper())
                    Case Else : t = t0
                End Select
                Dim r = fnm & "(" & If(ps.Count = 0, "", args) & ")"
                If fc.OverClause IsNot Nothing Then
                    Dim o = fc.OverClause
                    Dim parts As New List(Of String)
                    If o.Partitions.Count > 0 Then parts.Add("PARTITION BY " & String.Join(", ", o.Partitions.Select(Function(p) Xp(p))))
                    If o.OrderByClause IsNot Nothing Then parts.Add(OrderBy(o.OrderByClause, Nothing).Trim())
                    r &= " OVER (" & String.Join(" ", parts) & ")"
                End If
                If n = "avg" AndAlso IsInt(t0) Then r = "CAST(" & r & " AS INTEGER)"
                Return r
            Case "isnull"
                Dim x0 = Xp(ps(0), t)
                Dim t1 As SqlType = Nothing
                Dim x1 = Xp(ps(1), t1)
                If t Is Nothing Then t = t1 Else x1 = Conform(t, x1, t1, TypeOf ps(1) Is NullLiteral)
                Return "ifnull(" & x0 & ", " & x1 & ")"
            ' SYSDATETIME returns datetime2 and SYSDATETIMEOFFSET returns datetimeoffset in SQL
            ' Server. Here both are typed datetime and produce the same value as GETDATE.
            Case "getdate", "sysdatetime", "current_timestamp", "sysdatetimeoffset" : t = SqlType.DateTime : Return "tsql_now()"
            ' SYSUTCDATETIME is typed datetime here, whereas SQL Server returns datetime2.
            Case "getutcdate", "sysutcdatetime" : t = SqlType.DateTime : Return "tsql_utcnow()"
            Case "dateadd" : t = SqlType.DateTime : Return "tsql_dateadd(" & unitArg(0) & ", " & a(1) & ", " & a(2) & ")"
            ' DATEDIFF_BIG is typed int here, whereas SQL Server returns bigint for it.
            Case "datediff", "datediff_big" : t = SqlType.Int : Return "tsql_datediff(" & unitArg(0) & ", " & a(1) & ", " & a(2) & ")"
            Case "datepart" : t = SqlType.Int : Return "tsql_datepart(" & unitArg(0) & ", " & a(1) & ")"
            Case "datename" : t = New SqlType("nvarchar", 30) : Return "tsql_datename(" & unitArg(0) & ", " & a(1) & ")"
            Case "year", "month", "day" : t = SqlType.Int : Return "tsql_datepart('" & n & "', " & a(0) & ")"
            Case "len" : t = SqlType.Int : Return "tsql_len(" & a(0) & ")"
            Case "datalength" : t = SqlType.Int : Return "tsql_datalength(" & a(0) & ")"
            Case "substring" : Return "tsql_substring(" & Xp(ps(0), t) & ", " & a(1) & ", " & a(2) & ")"
            Case "ltrim", "rtrim", "trim", "upper", "lower" : Return n & "(" & Xp(ps(0), t) & ")"
            Case "replace" : Return "tsql_replace(" & Xp(ps(0), t) & ", " & a(1) & ", " & a(2) & ")"
            Case "stuff" : Return "tsql_stuff(" & Xp(ps(0), t) & ", " & a(1) & ", " & a(2) & ", " & a(3) & ")"
            Case "charindex" : t = SqlType.Int : Return "tsql_charindex(" & String.Join(", ", ps.Select(Function(p) Xp(p))) & ")"
            Case "patindex" : t = SqlType.Int : Return "tsql_patindex(" & a(0) & ", " & a(1) & ")"
            Case "replicate" : Return "tsql_replicate(" & Xp(ps(0), t) & ", " & a(1) & ")"
            Case "space" : t = SqlType.VarChar : Return "tsql_space(" & a(0) & ")"
            Case "reverse" : Return "tsql_reverse(" & Xp(ps(0), t) & ")"
            Case "str" : t = New SqlType("varchar", 10) : Return "tsql_str(" & String.Join(", ", ps.Select(Function(p) Xp(p))) & ")"
            Case "char", "nchar" : t = New SqlType(If(n = "char", "char", "nchar"), 1) : Return "tsql_char(" & a(0) & ")"
            Case "ascii", "unicode" : t = SqlType.Int : Return "tsql_ascii(" & a(0) & ")"
            Case "round" : Return "tsql_round(" & Xp(ps(0), t) & String.Concat(ps.Skip(1).Select(Function(p) ", " & Xp(p))) & ")"
            Case "power" : Dim r = "tsql_power(" & Xp(ps(0), t) & ", " & a(1) & ")" : If t IsNot Nothing AndAlso t.Family = "bit" Then t = SqlType.Int
                Return r
            Case "ceiling", "floor"
                Dim r = "tsql_" & n & "(" & Xp(ps(0), t) & ")"
                If t IsNot Nothing AndAlso t.Family = "dec" AndAlso t.Name <> "money" Then t = New SqlType(t.Name, 0, t.Prec, 0)
                Return r
            Case "abs" : Return "abs(" & Xp(ps(0), t) & ")"
            Case "sign" : Return "tsql_sign(" & Xp(ps(0), t) & ")"
            Case "sqrt", "log", "log10", "exp", "square" : t = SqlType.Float : Return "tsql_math('" & n & "', " & a(0) & ")"
            Case "pi" : t = SqlType.Float : Return "tsql_math('pi', 0)"
            Case "isnumeric" : t = SqlType.Int : Return "tsql_isnumeric(" & a(0) & ")"
            Case "isdate" : t = SqlType.Int : Return "tsql_isdate(" & a(0) & ")"
            Case "newid" : t = New SqlType("uniqueidentifier") : Return "tsql_newid()"
            Case "object_id"
                t = SqlType.Int
                Dim sl = TryCast(ps(0), StringLiteral)
                If sl Is Nothing Then Return "tsql_objid(" & a(0) & ")"
                Dim nm = sl.Value.Split("."c).Last().Trim("["c, "]"c)
                Return "tsql_objid(" & Lit(If(nm.StartsWith("#"), Ses.TempKey(nm), nm)) & ")"
            ' The argument of DB_NAME is ignored here, so the current database name always comes
            ' back, whereas SQL Server returns the name of the database whose id is given.
            Case "db_name" : t = New SqlType("nvarchar", 128) : Return Lit(Engine.DbName)
            ' All of these give 'dbo' here, whereas SQL Server returns the actual database user or
            ' login name.
            Case "user_name", "suser_sname", "suser_name", "system_user", "current_user", "session_user" : t = New SqlType("nvarchar", 128) : Return "'dbo'"
            ' HOST_NAME and APP_NAME give an empty string here, whereas SQL Server reports the
            ' client's workstation name and application name.
            Case "host_name", "app_name" : t = New SqlType("nvarchar", 128) : Return "''"
            ' SCOPE_IDENTITY and IDENT_CURRENT return the same session value as @@IDENTITY here,
            ' and the table argument of IDENT_CURRENT is ignored. In SQL Server, SCOPE_IDENTITY
            ' leaves out identities generated by triggers, and IDENT_CURRENT gives the last
            ' identity of the named table from any session.
            Case "scope_identity", "ident_current" : t = SqlType.Ident : Return G("identity")
            Case "error_message" : t = New SqlType("nvarchar", 4000) : Return G("error_message")
            Case "error_number", "error_severity", "error_state", "error_line" : t = SqlType.Int : Return G(n)
            Case "error_procedure" : t = New SqlType("nvarchar", 128) : Return G(n)
            Case "concat"
                t = New SqlType("nvarchar", 4000)
                Return "(" & String.Join(" || ", ps.Select(Function(p) "ifnull(" & Xp(p) & ", '')")) & ")"
            Case "coalesce"
                Dim parts As New List(Of String)
                For Each p In ps : parts.Add(Xp(p, t, t)) : Next
                Return "coalesce(" & String.Join(", ", parts) & ")"
        End Select
        Throw New SqlError(195, "'" & fc.FunctionName.Value & "' is not a recognized built-in function name.", 15)
    End Function

    ' ================= predicates =================
    Public Function Pred(be As BooleanExpression) As String
        Select Case True
            Case TypeOf be Is BooleanBinaryExpression
                Dim bb = CType(be, BooleanBinaryExpression)
                Return "(" & Pred(bb.FirstExpression) & If(bb.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & Pred(bb.SecondExpression) & ")"
            Case TypeOf be Is BooleanNotExpression : Return "NOT (" & Pred(CType(be, BooleanNotExpression).Expression) & ")"
            Case TypeOf be Is BooleanParenthesisExpression : Return "(" & Pred(CType(be, BooleanParenthesisExpression).Expression) & ")"
            Case TypeOf be Is BooleanIsNullExpression
                Dim bn = CType(be, BooleanIsNullExpression)
                Return Xp(bn.Expression) & If(bn.IsNot, " IS NOT NULL", " IS NULL")
            Case TypeOf be Is BooleanComparisonExpression
                Dim c = CType(be, BooleanComparisonExpression)
                Dim op = Select1(c.ComparisonType, BooleanComparisonType.Equals, "=", BooleanComparisonType.LeftOuterJoin, "=", BooleanComparisonType.RightOuterJoin, "=",
                                 BooleanComparisonType.NotEqualToBrackets, "<>", BooleanComparisonType.NotEqualToExclamation, "<>", BooleanComparisonType.GreaterThan, ">",
                                 BooleanComparisonType.LessThan, "<", BooleanComparisonType.GreaterThanOrEqualTo, ">=", BooleanComparisonType.LessThanOrEqualTo, "<=",
                                 BooleanComparisonType.NotLessThan, ">=", BooleanComparisonType.NotGreaterThan, "<=")
                Return Cmp(c.FirstExpression, op, c.SecondExpression)
            Case TypeOf be Is LikePredicate
                Dim lp = CType(be, LikePredicate)
                Dim v = Xp(lp.FirstExpression), p = Xp(lp.SecondExpression)
                Dim sl = TryCast(lp.SecondExpression, StringLiteral)
                If sl IsNot Nothing AndAlso Not sl.Value.Contains("[") Then
                    Return v & If(lp.NotDefined, " NOT LIKE ", " LIKE ") & p & If(lp.EscapeExpression Is Nothing, "", " ESCAPE " & Xp(lp.EscapeExpression))
                End If
                Return If(lp.NotDefined, "NOT ", "") & "tsql_like(" & v & ", " & p & If(lp.EscapeExpression Is Nothing, "", ", " & Xp(lp.EscapeExpression)) & ")"
            Case TypeOf be Is InPredicate
                Dim ip = CType(be, InPredicate)
                Dim t As SqlType = Nothing
                Dim v = Xp(ip.Expression, t)
                If ip.Subquery IsNot Nothing Then Return v & If(ip.NotDefined, " NOT IN (", " IN (") & Query(ip.Subquery.QueryExpression, New List(Of ColDef)) & ")"
                Dim vals = ip.Values.Select(Function(x0) Norm(t, x0)).ToList()
                Return v & If(t IsNot Nothing AndAlso t.Family = "str", " COLLATE CI", "") & If(ip.NotDefined, " NOT IN (", " IN (") & String.Join(", ", vals) & ")"
            Case TypeOf be Is ExistsPredicate
                Return "EXISTS (" & Query(CType(be, ExistsPredicate).Subquery.QueryExpression, New List(Of ColDef)) & ")"
            Case TypeOf be Is BooleanTernaryExpression
                Dim bt = CType(be, BooleanTernaryExpression)
                Dim t As SqlType = Nothing
                Dim v = Xp(bt.FirstExpression, t)
                Return v & If(t IsNot Nothing AndAlso t.Family = "str", " COLLATE CI", "") & If(bt.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") & Norm(t, bt.SecondExpression) & " AND " & Norm(t, bt.ThirdExpression)
            Case TypeOf be Is SubqueryComparisonPredicate
                Dim sp = CType(be, SubqueryComparisonPredicate)
                Dim op = Select1(sp.ComparisonType, BooleanComparisonType.Equals, "=", BooleanComparisonType.NotEqualToBrackets, "<>", BooleanComparisonType.NotEqualToExclamation, "<>",
                                 BooleanComparisonType.GreaterThan, ">", BooleanComparisonType.LessThan, "<", BooleanComparisonType.GreaterThanOrEqualTo, ">=", BooleanComparisonType.LessThanOrEqualTo, "<=")
                Dim v = Xp(sp.Expression)
                Dim sq = Query(sp.Subquery.QueryExpression, New List(Of ColDef), {"__s"})
                If sp.SubqueryComparisonPredicateType = SubqueryComparisonPredicateType.All Then Return "NOT EXISTS (SELECT 1 FROM (" & sq & ") WHERE NOT (" & v & " " & op & " ""__s""))"
                Return "EXISTS (SELECT 1 FROM (" & sq & ") WHERE " & v & " " & op & " ""__s"")"
        End Select
        Throw Unsupported(be.GetType().Name)
    End Function

    Private Function Cmp(l As ScalarExpression, op As String, r As ScalarExpression) As String
        Dim tl As SqlType = Nothing, tr As SqlType = Nothing
        Dim a0 = Xp(l, tl), b0 = Xp(r, tr)
        Dim a = Norm(tr, l, a0, tl), b2 = Norm(tl, r, b0, tr)
        Dim ci = (tl IsNot Nothing AndAlso tl.Family = "str") OrElse (tr IsNot Nothing AndAlso tr.Family = "str")
        If ci AndAlso ((tl IsNot Nothing AndAlso tl.Family = "date") OrElse (tr IsNot Nothing AndAlso tr.Family = "date") OrElse (tl IsNot Nothing AndAlso tl.IsNumeric) OrElse (tr IsNot Nothing AndAlso tr.IsNumeric)) Then ci = False
        Return a & " " & op & " " & b2 & If(ci, " COLLATE CI", "")
    End Function

    ' ================= data modification =================
    Public Function InsertSql(ins As InsertSpecification, ByRef def As TableDef, Optional selectCols As List(Of ColDef) = Nothing) As String
        Dim tn = TargetName(ins.Target, def)
        If def Is Nothing Then Throw New SqlError(208, "Invalid object name '" & TargetWord(ins.Target) & "'.")
        Dim d = def
        Dim cols As List(Of ColDef)
        If ins.Columns.Count > 0 Then
            cols = ins.Columns.Select(Function(c)
                                          Dim cn = c.MultiPartIdentifier.Identifiers.Last().Value
                                          Dim cd = d.Col(cn)
                                          If cd Is Nothing Then Throw New SqlError(207, "Invalid column name '" & cn & "'.")
                                          Return cd
                                      End Function).ToList()
        Else
            cols = def.Cols.Where(Function(c) Not c.Identity).ToList()
        End If
        Dim head = "INSERT INTO " & tn & " (" & String.Join(", ", cols.Select(Function(c) Q(c.Name))) & ") "
        Sc = New SScope
        Select Case True
            Case TypeOf ins.InsertSource Is ValuesInsertSource
                Dim vs = CType(ins.InsertSource, ValuesInsertSource)
                If vs.IsDefaultValues Then Return "INSERT INTO " & tn & " DEFAULT VALUES"
                Return head & "VALUES " & String.Join(", ", vs.RowValues.Select(Function(rv)
                                                                                     If rv.ColumnValues.Count <> cols.Count Then Throw New SqlError(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15)
                                                                                     Return "(" & String.Join(", ", rv.ColumnValues.Select(Function(v, i) Conform(cols(i).Type, v))) & ")"
                                                                                 End Function))
            Case TypeOf ins.InsertSource Is SelectInsertSource
                Dim sc0 As New List(Of ColDef)
                Dim names = cols.Select(Function(c, i) "__c" & i).ToList()
                Dim sel = Query(CType(ins.InsertSource, SelectInsertSource).Select, sc0, names)
                If StarUnknown OrElse sc0.Count <> cols.Count Then Return head & sel
                Return head & "SELECT " & String.Join(", ", cols.Select(Function(c, i) Conform(c.Type, Q("__c" & i), sc0(i).Type))) & " FROM (" & sel & ")"
        End Select
        Throw Unsupported(ins.InsertSource.GetType().Name)
    End Function

    ''' <summary>VALUES for INSERT ... EXEC: one parameterised row.</summary>
    Public Function InsertColumns(ins As InsertSpecification, ByRef def As TableDef) As String
        Dim tn = TargetName(ins.Target, def)
        If def Is Nothing Then Throw New SqlError(208, "Invalid object name '" & TargetWord(ins.Target) & "'.")
        Dim d = def
        Dim cols = If(ins.Columns.Count > 0, ins.Columns.Select(Function(c) d.Col(c.MultiPartIdentifier.Identifiers.Last().Value)).ToList(), def.Cols.Where(Function(c) Not c.Identity).ToList())
        Return "INSERT INTO " & tn & " (" & String.Join(", ", cols.Select(Function(c) Q(c.Name))) & ") VALUES (" & String.Join(", ", cols.Select(Function(c, i) Conform(c.Type, "@p" & i, Nothing))) & ")"
    End Function

    Private Shared Function TargetWord(tr As TableReference) As String
        Dim nt = TryCast(tr, NamedTableReference)
        Return If(nt Is Nothing, "?", nt.SchemaObject.BaseIdentifier.Value)
    End Function

    Private Function TargetName(tr As TableReference, ByRef def As TableDef) As String
        Dim nt = TryCast(tr, NamedTableReference)
        If nt IsNot Nothing Then Return TableName(nt.SchemaObject, def)
        Dim vt = TryCast(tr, VariableTableReference)
        If vt IsNot Nothing Then
            Dim key = Fr.TableVar(vt.Variable.Name)
            def = Engine.FindTable(key)
            Return "temp." & Q(key)
        End If
        Throw Unsupported("this target")
    End Function

    ''' <summary>Finds the FROM item that an UPDATE/DELETE target names (by alias or by table name).</summary>
    Private Shared Function FindTarget(refs As IEnumerable(Of TableReference), name As String) As TableReference
        For Each r In refs
            Dim nt = TryCast(r, NamedTableReference)
            If nt IsNot Nothing AndAlso (String.Equals(nt.Alias?.Value, name, StringComparison.OrdinalIgnoreCase) OrElse (nt.Alias Is Nothing AndAlso String.Equals(nt.SchemaObject.BaseIdentifier.Value, name, StringComparison.OrdinalIgnoreCase))) Then Return nt
            Dim vt = TryCast(r, VariableTableReference)
            If vt IsNot Nothing AndAlso (String.Equals(vt.Alias?.Value, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(vt.Variable.Name, name, StringComparison.OrdinalIgnoreCase)) Then Return vt
            Dim j = TryCast(r, JoinTableReference)
            If j IsNot Nothing Then
                Dim f = FindTarget({j.FirstTableReference, j.SecondTableReference}, name)
                If f IsNot Nothing Then Return f
            End If
            Dim jp = TryCast(r, JoinParenthesisTableReference)
            If jp IsNot Nothing Then
                Dim f = FindTarget({jp.Join}, name)
                If f IsNot Nothing Then Return f
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function TargetText(tr As TableReference) As String
        Dim nt = TryCast(tr, NamedTableReference)
        If nt IsNot Nothing Then Return nt.SchemaObject.BaseIdentifier.Value
        Return CType(tr, VariableTableReference).Variable.Name
    End Function

    ''' <summary>FROM/WHERE of an UPDATE or DELETE as a subquery yielding the target's rowids (plus extra columns).</summary>
    Private Function RowSource(spec As UpdateDeleteSpecificationBase, ByRef def As TableDef, ByRef tn As String, ByRef exposed As String) As String
        Dim tname = TargetText(spec.Target)
        Dim ft = FindTarget(spec.FromClause.TableReferences, tname)
        If ft Is Nothing Then
            tn = TargetName(spec.Target, def)
            exposed = If(TryCast(spec.Target, NamedTableReference)?.Alias?.Value, tname)
            Sc = New SScope
            Dim own = tn & " AS " & Q(exposed)
            Sc.Tables.Add(New STable With {.Exposed = exposed, .Cols = def?.Cols})
            Return " FROM " & own & ", " & String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) TableRef(t))) & If(spec.WhereClause Is Nothing, "", " WHERE " & Pred(spec.WhereClause.SearchCondition))
        End If
        tn = TargetName(ft, def)
        exposed = If(TryCast(ft, TableReferenceWithAlias)?.Alias?.Value, TargetText(ft))
        Sc = New SScope
        Dim from = String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) TableRef(t)))
        Return " FROM " & from & If(spec.WhereClause Is Nothing, "", " WHERE " & Pred(spec.WhereClause.SearchCondition))
    End Function

    Public Function UpdateSql(u As UpdateSpecification, ByRef def As TableDef) As String
        Dim sets = u.SetClauses.Select(Function(s0)
                                           Dim a = TryCast(s0, AssignmentSetClause)
                                           If a Is Nothing OrElse a.Column Is Nothing OrElse a.Variable IsNot Nothing Then Throw Unsupported("this SET clause")
                                           Return a
                                       End Function).ToList()
        If u.FromClause Is Nothing Then
            Dim tn = TargetName(u.Target, def)
            If def Is Nothing Then Throw New SqlError(208, "Invalid object name '" & TargetWord(u.Target) & "'.")
            Sc = New SScope
            Dim exposed = TargetText(u.Target)
            Sc.Tables.Add(New STable With {.Exposed = exposed, .Cols = def.Cols})
            Dim d = def
            Dim setSql = String.Join(", ", sets.Select(Function(a) SetItem(d, a, Function(e) Conform(d.Col(ColName(a))?.Type, e))))
            Return "UPDATE " & tn & " AS " & Q(exposed) & " SET " & setSql & If(u.WhereClause Is Nothing, "", " WHERE " & Pred(u.WhereClause.SearchCondition)) & Limit(u.TopRowFilter)
        Else
            Dim tn = "", exposed = ""
            Dim src = RowSource(u, def, tn, exposed)
            If def Is Nothing Then Throw New SqlError(208, "Invalid object name '" & TargetText(u.Target) & "'.")
            Dim d = def
            Dim vals As New List(Of String)
            Dim setSql = String.Join(", ", sets.Select(Function(a, i)
                                                           vals.Add(Conform(d.Col(ColName(a))?.Type, a.NewValue) & " AS " & Q("__v" & i))
                                                           Return Q(ColName(a)) & " = ""__s""." & Q("__v" & i)
                                                       End Function))
            Return "UPDATE " & tn & " SET " & setSql & " FROM (SELECT " & Q(exposed) & ".rowid AS ""__rid"", " & String.Join(", ", vals) & src & ") AS ""__s"" WHERE " & tn & ".rowid = ""__s"".""__rid"""
        End If
    End Function

    Private Function SetItem(d As TableDef, a As AssignmentSetClause, conv As Func(Of ScalarExpression, String)) As String
        Dim cn = ColName(a)
        If d.Col(cn) Is Nothing Then Throw New SqlError(207, "Invalid column name '" & cn & "'.")
        Dim v As String
        Select Case a.AssignmentKind
            Case AssignmentKind.Equals : v = conv(a.NewValue)
            Case AssignmentKind.AddEquals
                Dim tt As SqlType = Nothing
                Dim rv = Xp(a.NewValue, tt)
                v = If(d.Col(cn).Type?.Family = "str", Q(cn) & " || " & rv, Q(cn) & " + " & rv)
            Case AssignmentKind.SubtractEquals : v = Q(cn) & " - " & Xp(a.NewValue)
            Case Else : Throw Unsupported(a.AssignmentKind.ToString())
        End Select
        Return Q(cn) & " = " & v
    End Function

    Private Shared Function ColName(a As AssignmentSetClause) As String
        Return a.Column.MultiPartIdentifier.Identifiers.Last().Value
    End Function

    Private Function Limit(t As TopRowFilter) As String
        Return If(t Is Nothing, "", " LIMIT " & Xp(t.Expression))
    End Function

    Public Function DeleteSql(d As DeleteSpecification, ByRef def As TableDef) As String
        If d.FromClause Is Nothing Then
            Dim tn = TargetName(d.Target, def)
            If def Is Nothing Then Throw New SqlError(208, "Invalid object name '" & TargetWord(d.Target) & "'.")
            Sc = New SScope
            Dim exposed = TargetText(d.Target)
            Sc.Tables.Add(New STable With {.Exposed = exposed, .Cols = def.Cols})
            Dim w = If(d.WhereClause Is Nothing, "", " WHERE " & Pred(d.WhereClause.SearchCondition))
            If d.TopRowFilter IsNot Nothing Then Return "DELETE FROM " & tn & " WHERE rowid IN (SELECT rowid FROM " & tn & " AS " & Q(exposed) & w & Limit(d.TopRowFilter) & ")"
            Return "DELETE FROM " & tn & " AS " & Q(exposed) & w
        End If
        Dim tn2 = "", ex = ""
        Dim src = RowSource(d, def, tn2, ex)
        If def Is Nothing Then Throw New SqlError(208, "Invalid object name '" & TargetText(d.Target) & "'.")
        Return "DELETE FROM " & tn2 & " WHERE rowid IN (SELECT " & Q(ex) & ".rowid" & src & ")"
    End Function
End Class
