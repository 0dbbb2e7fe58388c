' SQL Server stand-in: the TDS 7.x protocol for one client connection (prelogin, login7, SQL batch, RPC, transactions, attention).
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Public Class Tds
    Implements ISink
    ''' <summary>varchar data travels in the collation's code page (Chinese_PRC_CI_AS: 936).</summary>
    Public Shared Ansi As Encoding = Encoding.UTF8
    Private Shared ReadOnly Collation As Byte() = {&H4, &H8, &HD0, &H0, &H0}
    Private ReadOnly Cli As TcpClient, Ns As NetworkStream
    Private PacketSize As Integer = 4096, PacketId As Byte
    Private ReadOnly Buf As New MemoryStream()
    Private ReadOnly W As BinaryWriter
    Private Ses As Session
    Private HadError As Boolean
    Private ReadOnly Prepared As New Dictionary(Of Integer, (String, String))

    Sub New(c As TcpClient)
        Cli = c : Ns = c.GetStream() : W = New BinaryWriter(Buf)
        Cli.NoDelay = True
    End Sub

    Public Sub Run()
        SyncLock Engine.Lock
            Ses = Engine.NewSession(Me)
        End SyncLock
        Try
            Do
                Dim type As Byte, status As Byte
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If (status And &H18) <> 0 Then
                    SyncLock Engine.Lock : Engine.Current = Ses : Ses.Reset() : End SyncLock
                End If
                Select Case type
                    Case &H12 : Prelogin()
                    Case &H10 : Login(msg)
                    Case &H1 : Batch(msg)
                    Case &H3 : Rpc(msg)
                    Case &HE : TranMgr(msg)
                    Case &H6
                        W.Write(CByte(&HFD)) : W.Write(CUShort(&H20)) : W.Write(CUShort(0)) : W.Write(0L)
                        Flush()
                    Case Else : Exit Do
                End Select
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("connection " & Ses.Id & ": " & ex.ToString())
        Finally
            SyncLock Engine.Lock
                Engine.Current = Ses
                Try : Ses.Close() : Catch : End Try
            End SyncLock
            Cli.Close()
        End Try
    End Sub

    ' ---- packets ----
    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim r = Ns.Read(b, got, n - got)
            If r = 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream()
        Dim first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            Dim len = (CInt(h(2)) << 8) Or h(3)
            If first Then type = h(0) : status = h(1) : first = False
            Dim body = ReadExact(len - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Sub Flush()
        Dim data = Buf.ToArray()
        Buf.SetLength(0)
        Dim max = PacketSize - 8, pos = 0
        Do
            Dim n = Math.Min(max, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim h As Byte() = {4, If(last, CByte(1), CByte(0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), CByte(Ses.Id >> 8), CByte(Ses.Id And 255), PacketId, 0}
            PacketId = CByte((PacketId + 1) And 255)
            Ns.Write(h, 0, 8) : Ns.Write(data, pos, n)
            pos += n
        Loop While pos < data.Length
    End Sub

    ' ---- writing helpers ----
    Private Sub BVarchar(s As String)
        s = If(s, "")
        W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub UsVarchar(s As String)
        s = If(s, "")
        W.Write(CUShort(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub EnvChange(type As Byte, newV As String, oldV As String)
        Dim nb = Encoding.Unicode.GetBytes(newV), ob = Encoding.Unicode.GetBytes(oldV)
        W.Write(CByte(&HE3)) : W.Write(CUShort(3 + nb.Length + ob.Length)) : W.Write(type)
        W.Write(CByte(newV.Length)) : W.Write(nb) : W.Write(CByte(oldV.Length)) : W.Write(ob)
    End Sub

    ' ---- prelogin / login ----
    Private Sub Prelogin()
        ' The client's PRELOGIN payload is never read, so the same fixed reply is sent whatever
        ' options the client asked for. SQL Server bases its PRELOGIN response on the options the
        ' client sent.
        Dim data As Byte() = {10, 50, &H6, &H40, 0, 0, 2, 0, 0, 0, 0, 0, 0}
        Dim opts As (Byte, Integer, Integer)() = {(0, 0, 6), (1, 6, 1), (2, 7, 1), (3, 8, 4), (4, 12, 1)}
        Dim hdr = opts.Length * 5 + 1
        For Each o In opts
            W.Write(o.Item1) : W.Write(CByte((hdr + o.Item2) >> 8)) : W.Write(CByte((hdr + o.Item2) And 255)) : W.Write(CByte(0)) : W.Write(CByte(o.Item3))
        Next
        W.Write(CByte(&HFF)) : W.Write(data)
        Flush()
    End Sub

    Private Shared Function LoginStr(m As Byte(), at As Integer) As String
        Dim off = BitConverter.ToUInt16(m, at), cch = BitConverter.ToUInt16(m, at + 2)
        Return Encoding.Unicode.GetString(m, off, cch * 2)
    End Function

    ''' <summary>
    ''' Only the requested packet size and the database name are read from LOGIN7. The user name and
    ''' password are ignored, and a LOGINACK is always sent. SQL Server checks the credentials and
    ''' refuses the login when they are wrong.
    ''' </summary>
    Private Sub Login(m As Byte())
        Dim reqSize = BitConverter.ToInt32(m, 8)
        Dim db = LoginStr(m, 68)
        If db <> "" Then Engine.DbName = db
        If reqSize >= 512 AndAlso reqSize <= 32767 Then PacketSize = reqSize
        EnvChange(1, Engine.DbName, "master")
        W.Write(CByte(&HE3)) : W.Write(CUShort(3 + Collation.Length)) : W.Write(CByte(7)) : W.Write(CByte(Collation.Length)) : W.Write(Collation) : W.Write(CByte(0))
        EnvChange(2, "us_english", "")
        EnvChange(4, PacketSize.ToString(), "4096")
        Dim prog = Encoding.Unicode.GetBytes("Microsoft SQL Server")
        W.Write(CByte(&HAD)) : W.Write(CUShort(1 + 4 + 1 + prog.Length + 4))
        W.Write(CByte(1)) : W.Write(New Byte() {&H74, 0, 0, 4})
        W.Write(CByte(prog.Length \ 2)) : W.Write(prog) : W.Write(New Byte() {10, 50, &H6, &H40})
        W.Write(CByte(&HFD)) : W.Write(CUShort(0)) : W.Write(CUShort(0)) : W.Write(0L)
        Flush()
    End Sub

    Private Shared Function SkipHeaders(m As Byte()) As Integer
        If m.Length >= 4 Then
            Dim l = BitConverter.ToInt32(m, 0)
            If l >= 4 AndAlso l <= m.Length AndAlso l < 1000 Then Return l
        End If
        Return 0
    End Function

    ' ---- requests ----
    Private Sub Batch(m As Byte())
        Dim p = SkipHeaders(m)
        Dim sql = Encoding.Unicode.GetString(m, p, m.Length - p)
        HadError = False
        SyncLock Engine.Lock
            Ses.RunBatch(sql, New Frame())
        End SyncLock
        W.Write(CByte(&HFD)) : W.Write(CUShort(If(HadError, 2, 0))) : W.Write(CUShort(0)) : W.Write(0L)
        Flush()
    End Sub

    Private Class TypeInfo
        Public Tds As Byte, Len As Integer, Prec As Byte, Scale As Byte, Plp As Boolean
    End Class

    Private Shared Function ReadTypeInfo(m As Byte(), ByRef p As Integer) As TypeInfo
        Dim ti As New TypeInfo With {.Tds = m(p)}
        p += 1
        Select Case ti.Tds
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : ti.Len = m(p) : p += 1
            Case &H6A, &H6C, &H37, &H3F : ti.Len = m(p) : ti.Prec = m(p + 1) : ti.Scale = m(p + 2) : p += 3
            Case &H29, &H2A, &H2B : ti.Scale = m(p) : p += 1
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF
                ti.Len = BitConverter.ToUInt16(m, p) : p += 2
                ti.Plp = ti.Len = &HFFFF
                If ti.Tds = &HA7 OrElse ti.Tds = &HAF OrElse ti.Tds = &HE7 OrElse ti.Tds = &HEF Then p += 5
            Case &H22, &H23, &H63
                ti.Len = BitConverter.ToInt32(m, p) : p += 4
                If ti.Tds <> &H22 Then p += 5
            Case &HF1
                Dim schema = m(p) : p += 1
                If schema <> 0 Then Throw New SqlError(40000, "xml schema collections are not supported")
                ti.Plp = True
        End Select
        Return ti
    End Function

    Private Shared Function ToSqlType(ti As TypeInfo) As SqlType
        Select Case ti.Tds
            Case &H30 : Return New SqlType("tinyint")
            Case &H34 : Return New SqlType("smallint")
            Case &H38 : Return SqlType.Int
            Case &H7F : Return SqlType.BigInt
            Case &H26 : Return New SqlType(If(ti.Len = 1, "tinyint", If(ti.Len = 2, "smallint", If(ti.Len = 4, "int", "bigint"))))
            Case &H32, &H68 : Return SqlType.Bit
            Case &H3B : Return New SqlType("real")
            Case &H3E : Return SqlType.Float
            Case &H6D : Return New SqlType(If(ti.Len = 4, "real", "float"))
            Case &H3C : Return New SqlType("money")
            Case &H7A : Return New SqlType("smallmoney")
            Case &H6E : Return New SqlType(If(ti.Len = 4, "smallmoney", "money"))
            Case &H3D, &H6F, &H28, &H29, &H2A, &H2B : Return SqlType.DateTime
            Case &H3A : Return New SqlType("smalldatetime")
            Case &H6A, &H6C, &H37, &H3F : Return New SqlType("decimal", 0, ti.Prec, ti.Scale)
            Case &HE7, &HEF, &HF1, &H63 : Return New SqlType("nvarchar", If(ti.Plp OrElse ti.Tds = &H63, -1, ti.Len \ 2))
            Case &HA7, &HAF, &H23 : Return New SqlType("varchar", If(ti.Plp OrElse ti.Tds = &H23, -1, ti.Len))
            Case &HA5, &HAD, &H22 : Return New SqlType("varbinary", If(ti.Plp OrElse ti.Tds = &H22, -1, ti.Len))
            Case &H24 : Return New SqlType("uniqueidentifier")
        End Select
        Return SqlType.NVarChar
    End Function

    Private Shared Function ReadPlp(m As Byte(), ByRef p As Integer) As Byte()
        Dim total = BitConverter.ToUInt64(m, p) : p += 8
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = BitConverter.ToInt32(m, p) : p += 4
            If n = 0 Then Exit Do
            ms.Write(m, p, n) : p += n
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function Fixed(tds As Byte) As Integer
        Select Case tds
            Case &H30 : Return 1
            Case &H32 : Return 1
            Case &H34 : Return 2
            Case &H38, &H3B, &H3A, &H7A : Return 4
            Case &H3C, &H3D, &H3E, &H7F : Return 8
            Case &H1F : Return 0
        End Select
        Return -1
    End Function

    Private Shared Function ReadValue(m As Byte(), ByRef p As Integer, ti As TypeInfo) As Object
        Dim raw As Byte()
        Dim f = Fixed(ti.Tds)
        If f >= 0 Then
            raw = m.Skip(p).Take(f).ToArray() : p += f
            If f = 0 Then Return Nothing
        ElseIf ti.Plp Then
            raw = ReadPlp(m, p)
        Else
            Select Case ti.Tds
                Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF
                    Dim n = BitConverter.ToUInt16(m, p) : p += 2
                    If n = &HFFFF Then Return Nothing
                    raw = m.Skip(p).Take(n).ToArray() : p += n
                Case &H22, &H23, &H63
                    Dim n = BitConverter.ToInt32(m, p) : p += 4
                    If n = -1 Then Return Nothing
                    raw = m.Skip(p).Take(n).ToArray() : p += n
                Case &H28
                    Dim n = m(p) : p += 1
                    raw = m.Skip(p).Take(n).ToArray() : p += n
                Case Else
                    Dim n = m(p) : p += 1
                    raw = m.Skip(p).Take(n).ToArray() : p += n
            End Select
            If raw.Length = 0 AndAlso ti.Tds <> &HA5 AndAlso ti.Tds <> &HAD AndAlso ti.Tds <> &HA7 AndAlso ti.Tds <> &HAF AndAlso ti.Tds <> &HE7 AndAlso ti.Tds <> &HEF AndAlso ti.Tds <> &H22 AndAlso ti.Tds <> &H23 AndAlso ti.Tds <> &H63 Then Return Nothing
        End If
        If raw Is Nothing Then Return Nothing
        Select Case ti.Tds
            Case &H30 : Return CLng(raw(0))
            Case &H34 : Return CLng(BitConverter.ToInt16(raw, 0))
            Case &H38 : Return CLng(BitConverter.ToInt32(raw, 0))
            Case &H7F : Return BitConverter.ToInt64(raw, 0)
            Case &H26
                Select Case raw.Length
                    Case 1 : Return CLng(raw(0))
                    Case 2 : Return CLng(BitConverter.ToInt16(raw, 0))
                    Case 4 : Return CLng(BitConverter.ToInt32(raw, 0))
                    Case Else : Return BitConverter.ToInt64(raw, 0)
                End Select
            Case &H32, &H68 : Return CLng(If(raw(0) <> 0, 1, 0))
            Case &H3B : Return CDbl(BitConverter.ToSingle(raw, 0))
            Case &H3E : Return BitConverter.ToDouble(raw, 0)
            Case &H6D : Return If(raw.Length = 4, CDbl(BitConverter.ToSingle(raw, 0)), BitConverter.ToDouble(raw, 0))
            Case &H3C, &H7A, &H6E
                If raw.Length = 4 Then Return BitConverter.ToInt32(raw, 0) / 10000.0
                Return ((CLng(BitConverter.ToInt32(raw, 0)) << 32) Or BitConverter.ToUInt32(raw, 4)) / 10000.0
            Case &H3D, &H3A, &H6F
                If raw.Length = 4 Then Return DateStr(Base1900.AddDays(BitConverter.ToUInt16(raw, 0)).AddMinutes(BitConverter.ToUInt16(raw, 2)))
                Return DateStr(Base1900.AddDays(BitConverter.ToInt32(raw, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(raw, 4) * 10 / 3.0)))
            Case &H28 : Return DateStr(New Date(1, 1, 1).AddDays(raw(0) Or (CInt(raw(1)) << 8) Or (CInt(raw(2)) << 16)))
            Case &H29, &H2A, &H2B
                Dim tl = If(ti.Scale <= 2, 3, If(ti.Scale <= 4, 4, 5))
                Dim ticks As Long = 0
                For i = tl - 1 To 0 Step -1 : ticks = (ticks << 8) Or raw(i) : Next
                ticks = CLng(ticks * Math.Pow(10, 7 - ti.Scale))
                If ti.Tds = &H29 Then Return DateStr(Base1900.AddTicks(ticks))
                Dim days = raw(tl) Or (CInt(raw(tl + 1)) << 8) Or (CInt(raw(tl + 2)) << 16)
                Return DateStr(New Date(1, 1, 1).AddDays(days).AddTicks(ticks))
            Case &H6A, &H6C, &H37, &H3F
                Dim mag As Decimal = 0
                For i = raw.Length - 1 To 1 Step -1 : mag = mag * 256D + raw(i) : Next
                mag /= CDec(Math.Pow(10, ti.Scale))
                Return ToStore(If(raw(0) = 0, -mag, mag))
            Case &HE7, &HEF, &HF1, &H63 : Return Encoding.Unicode.GetString(raw)
            Case &HA7, &HAF, &H23 : Return Ansi.GetString(raw)
            Case &H24 : Return New Guid(raw).ToString().ToUpperInvariant()
        End Select
        Return raw
    End Function

    Private Class RpcParam
        Public Name As String, Output As Boolean, Ti As TypeInfo, Value As Object
    End Class

    Private Sub Rpc(m As Byte())
        Dim p = SkipHeaders(m)
        While p < m.Length
            Dim nl = BitConverter.ToUInt16(m, p) : p += 2
            Dim name As String
            If nl = &HFFFF Then
                Dim id = BitConverter.ToUInt16(m, p) : p += 2
                name = If(id = 10, "sp_executesql", If(id = 11, "sp_prepare", If(id = 12, "sp_execute", If(id = 13, "sp_prepexec", If(id = 15, "sp_unprepare", "proc#" & id)))))
            Else
                name = Encoding.Unicode.GetString(m, p, nl * 2) : p += nl * 2
            End If
            p += 2
            Dim ps As New List(Of RpcParam)
            While p < m.Length AndAlso m(p) <> &H80 AndAlso m(p) <> &HFF AndAlso m(p) <> &HFE
                Dim pn = m(p) : p += 1
                Dim rp As New RpcParam With {.Name = If(pn = 0, Nothing, Encoding.Unicode.GetString(m, p, pn * 2))}
                p += pn * 2
                rp.Output = (m(p) And 1) <> 0 : p += 1
                rp.Ti = ReadTypeInfo(m, p)
                rp.Value = ReadValue(m, p, rp.Ti)
                ps.Add(rp)
            End While
            If p < m.Length Then p += 1
            RunRpc(name, ps, p >= m.Length)
        End While
        Flush()
    End Sub

    Private Sub RunRpc(name As String, ps As List(Of RpcParam), last As Boolean)
        HadError = False
        Dim args = ps.Select(Function(x) New Session.Arg With {.Name = x.Name, .Value = x.Value, .Type = ToSqlType(x.Ti), .Output = x.Output}).ToList()
        Dim rv = 0
        SyncLock Engine.Lock
            Engine.Current = Ses
            Try
                Select Case name
                    Case "sp_prepexec", "sp_prepare"
                        ' @handle OUTPUT, @params, @stmt [, values]: remember the statement, run it for prepexec
                        Dim h = Prepared.Count + 1
                        Prepared(h) = (Convert.ToString(args(2).Value), Convert.ToString(args(1).Value))
                        args(0).Value = CLng(h)
                        If name = "sp_prepexec" Then
                            Dim a2 = {New Session.Arg With {.Value = Prepared(h).Item1}, New Session.Arg With {.Value = Prepared(h).Item2}}.Concat(args.Skip(3)).ToList()
                            rv = Ses.CallProc("sp_executesql", a2, Nothing, True)
                        End If
                    Case "sp_execute"
                        Dim pr = Prepared(CInt(CLng(args(0).Value)))
                        Dim a2 = {New Session.Arg With {.Value = pr.Item1}, New Session.Arg With {.Value = pr.Item2}}.Concat(args.Skip(1)).ToList()
                        rv = Ses.CallProc("sp_executesql", a2, Nothing, True)
                        args = args.Take(1).ToList()
                    Case "sp_unprepare"
                        Prepared.Remove(CInt(CLng(args(0).Value)))
                    Case Else
                        rv = Ses.CallProc(name, args, Nothing, True)
                End Select
            Catch ex As Exception
                Ses.Report(If(TryCast(ex, SqlError), New SqlError(50000, ex.Message)))
            End Try
        End SyncLock
        W.Write(CByte(&H79)) : W.Write(rv)
        For i = 0 To args.Count - 1
            Dim a = args(i)
            If Not a.Output Then Continue For
            Dim t = If(ToSqlType(ps(i).Ti), a.Type)
            If t.Name = "text" OrElse t.Name = "ntext" OrElse t.Name = "image" Then t = New SqlType(If(t.Name = "image", "varbinary", "nvarchar"), -1)
            Dim v = ToNetOrNull(t, a.Value)
            W.Write(CByte(&HAC)) : W.Write(CUShort(i)) : BVarchar(ps(i).Name) : W.Write(CByte(1)) : W.Write(0) : W.Write(CUShort(0))
            WriteTypeInfo(t, False)
            WriteValue(t, v)
        Next
        W.Write(CByte(&HFE)) : W.Write(CUShort(If(HadError, 2, 0) Or If(last, 0, 1))) : W.Write(CUShort(&HE0)) : W.Write(0L)
    End Sub

    Private Sub TranMgr(m As Byte())
        Dim p = SkipHeaders(m)
        Dim req = BitConverter.ToUInt16(m, p) : p += 2
        HadError = False
        SyncLock Engine.Lock
            Engine.Current = Ses
            Try
                Select Case req
                    Case 5 : Engine.BeginTx(Ses)
                    Case 7 : Engine.CommitTx(Ses) : If (m.Length > p + 1 + m(p) * 2) AndAlso (m(p + 1 + m(p) * 2) And 1) <> 0 Then Engine.BeginTx(Ses)
                    Case 8 : Dim nm = If(m(p) = 0, Nothing, Encoding.Unicode.GetString(m, p + 1, m(p) * 2))
                        Engine.RollbackTx(Ses, nm)
                        If (m.Length > p + 1 + m(p) * 2) AndAlso (m(p + 1 + m(p) * 2) And 1) <> 0 Then Engine.BeginTx(Ses)
                    Case 9
                        Dim nm = Encoding.Unicode.GetString(m, p + 1, m(p) * 2)
                        Engine.Sql("SAVEPOINT " & Translator.Q("sp_" & nm)) : Ses.Savepoints.Add(nm)
                End Select
            Catch ex As SqlError
                Ses.Report(ex)
            End Try
        End SyncLock
        W.Write(CByte(&HFD)) : W.Write(CUShort(If(HadError, 2, 0))) : W.Write(CUShort(0)) : W.Write(0L)
        Flush()
    End Sub

    ' ---- ISink: tokens of results ----
    Public Sub TranChange(kind As Byte, desc As Long) Implements ISink.TranChange
        W.Write(CByte(&HE3)) : W.Write(CUShort(1 + 1 + If(kind = 8, 8, 0) + 1 + If(kind = 8, 0, 8))) : W.Write(kind)
        If kind = 8 Then
            W.Write(CByte(8)) : W.Write(desc) : W.Write(CByte(0))
        Else
            W.Write(CByte(0)) : W.Write(CByte(8)) : W.Write(desc)
        End If
    End Sub

    Public Sub Done(token As Byte, status As Integer, cmd As Integer, count As Long) Implements ISink.Done
        W.Write(token) : W.Write(CUShort(status)) : W.Write(CUShort(cmd)) : W.Write(count)
    End Sub

    Public Sub ReturnStatus(v As Integer) Implements ISink.ReturnStatus
        W.Write(CByte(&H79)) : W.Write(v)
    End Sub

    Public Sub Message(e As SqlError, isError As Boolean) Implements ISink.Message
        If isError Then HadError = True
        ' Every INFO and ERROR token carries the same fixed server name. SQL Server puts its own
        ' instance name in that field.
        Dim ms = Encoding.Unicode.GetBytes(e.Message), srv = Encoding.Unicode.GetBytes("SQLSTANDIN"), pr = Encoding.Unicode.GetBytes(If(e.Proc, ""))
        W.Write(If(isError, CByte(&HAA), CByte(&HAB)))
        W.Write(CUShort(4 + 1 + 1 + 2 + ms.Length + 1 + srv.Length + 1 + pr.Length + 4))
        W.Write(e.Number) : W.Write(CByte(e.State)) : W.Write(CByte(If(isError, Math.Max(11, e.Severity), Math.Min(10, e.Severity))))
        W.Write(CUShort(e.Message.Length)) : W.Write(ms)
        W.Write(CByte(srv.Length \ 2)) : W.Write(srv) : W.Write(CByte(pr.Length \ 2)) : W.Write(pr) : W.Write(e.Line)
        If isError Then Done(&HFD, 3, 0, 0)
    End Sub

    Public Sub Rows(cols As List(Of ColDef), rows As List(Of Object())) Implements ISink.Rows
        Dim types(cols.Count - 1) As SqlType
        For i = 0 To cols.Count - 1
            Dim t = Session.InferType(cols(i), rows, i)
            ' xml and sql_variant result columns are sent as nvarchar(max) here. SQL Server
            ' describes them in COLMETADATA with their own xml and sql_variant type codes.
            If t.Name = "xml" OrElse t.Name = "sql_variant" OrElse t.Family = "other" Then t = SqlType.NVarMax
            ' convert every value; a value that does not fit makes the column nvarchar
            Dim ok = True
            For Each r In rows
                Try
                    r(i) = ToNetOrNull(t, r(i))
                Catch ex As Exception
                    ok = False : Exit For
                End Try
            Next
            If Not ok Then
                t = SqlType.NVarChar
                For Each r In rows
                    r(i) = If(IsNull(r(i)), Nothing, If(TypeOf r(i) Is Date, DateStr(CDate(r(i))), Convert.ToString(r(i), Inv)))
                Next
            End If
            Dim k = i
            If t.Family = "int" AndAlso t.Name <> "bigint" AndAlso rows.Any(Function(r) r(k) IsNot Nothing AndAlso Math.Abs(CLng(r(k))) > Integer.MaxValue) Then t = SqlType.BigInt
            If t.Family = "str" AndAlso t.Len <> -1 AndAlso t.Name <> "text" AndAlso t.Name <> "ntext" Then
                Dim lim = If(t.Name.StartsWith("n"), 4000, 8000)
                Dim tt = t
                If rows.Any(Function(r) r(k) IsNot Nothing AndAlso If(tt.Name.StartsWith("n"), CStr(r(k)).Length, Ansi.GetByteCount(CStr(r(k)))) > lim) Then t = New SqlType(t.Name, -1)
            End If
            If t.Family = "bin" AndAlso t.Len <> -1 AndAlso t.Name <> "image" AndAlso rows.Any(Function(r) r(k) IsNot Nothing AndAlso CType(r(k), Byte()).Length > 8000) Then t = New SqlType("varbinary", -1)
            types(i) = t
        Next
        W.Write(CByte(&H81)) : W.Write(CUShort(cols.Count))
        For i = 0 To cols.Count - 1
            W.Write(0) : W.Write(CUShort(&H9 Or If(cols(i).Identity, &H10, 0) Or If(cols(i).Hidden, &H2000, 0) Or If(cols(i).IsKey AndAlso Ses.NoBrowse, &H4000, 0)))
            WriteTypeInfo(types(i), True)
            BVarchar(cols(i).Name)
        Next
        If Ses.NoBrowse Then
            ' TABNAME and COLINFO: which base table and column each result column comes from
            Dim tabs = cols.Where(Function(c) c.BaseTable IsNot Nothing).Select(Function(c) c.BaseTable).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
            Dim ms As New MemoryStream(), bw As New BinaryWriter(ms)
            For Each t In tabs
                bw.Write(CByte(1)) : bw.Write(CUShort(t.Length)) : bw.Write(Encoding.Unicode.GetBytes(t))
            Next
            W.Write(CByte(&HA4)) : W.Write(CUShort(ms.Length)) : W.Write(ms.ToArray())
            ms.SetLength(0)
            For i = 0 To cols.Count - 1
                Dim c = cols(i)
                Dim tn = If(c.BaseTable Is Nothing, 0, tabs.FindIndex(Function(x) String.Equals(x, c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1)
                Dim diff = c.BaseCol IsNot Nothing AndAlso c.BaseCol <> c.Name
                bw.Write(CByte(i + 1)) : bw.Write(CByte(tn))
                bw.Write(CByte(If(tn = 0, 4, 0) Or If(c.IsKey AndAlso tn > 0, 8, 0) Or If(c.Hidden, &H10, 0) Or If(diff, &H20, 0)))
                If diff Then bw.Write(CByte(c.BaseCol.Length)) : bw.Write(Encoding.Unicode.GetBytes(c.BaseCol))
            Next
            W.Write(CByte(&HA5)) : W.Write(CUShort(ms.Length)) : W.Write(ms.ToArray())
        End If
        For Each r In rows
            W.Write(CByte(&HD1))
            For i = 0 To cols.Count - 1
                WriteValue(types(i), r(i))
            Next
        Next
    End Sub

    ' ---- values on the wire ----
    Private Shared Function DecLen(p As Integer) As Integer
        Return If(p <= 9, 5, If(p <= 19, 9, If(p <= 28, 13, 17)))
    End Function

    Private Sub WriteTypeInfo(t As SqlType, meta As Boolean)
        Select Case t.Name
            Case "tinyint" : W.Write(New Byte() {&H26, 1})
            Case "smallint" : W.Write(New Byte() {&H26, 2})
            Case "int" : W.Write(New Byte() {&H26, 4})
            Case "bigint" : W.Write(New Byte() {&H26, 8})
            Case "bit" : W.Write(New Byte() {&H68, 1})
            Case "float" : W.Write(New Byte() {&H6D, 8})
            Case "real" : W.Write(New Byte() {&H6D, 4})
            Case "money" : W.Write(New Byte() {&H6E, 8})
            Case "smallmoney" : W.Write(New Byte() {&H6E, 4})
            Case "smalldatetime" : W.Write(New Byte() {&H6F, 4})
            ' date, time, datetime2 and datetimeoffset are all described and sent as 8-byte
            ' datetime. For TDS 7.3 and later clients, SQL Server sends each of these with its own
            ' type code. That type keeps the full range and precision and, for datetimeoffset, the
            ' offset.
            Case "datetime", "date", "time", "datetime2", "datetimeoffset" : W.Write(New Byte() {&H6F, 8})
            Case "decimal", "numeric" : W.Write(New Byte() {If(t.Name = "decimal", CByte(&H6A), CByte(&H6C)), CByte(DecLen(t.Prec)), CByte(Math.Min(38, t.Prec)), CByte(t.Scale)})
            Case "uniqueidentifier" : W.Write(New Byte() {&H24, 16})
            Case "text", "ntext", "image"
                W.Write(If(t.Name = "text", CByte(&H23), If(t.Name = "ntext", CByte(&H63), CByte(&H22))))
                W.Write(If(t.Name = "ntext", &H7FFFFFFE, &H7FFFFFFF))
                If t.Name <> "image" Then W.Write(Collation)
                ' The table name for text, ntext and image columns is always one part, "t". SQL
                ' Server sends the actual name parts of the base table.
                If meta Then W.Write(CByte(1)) : UsVarchar("t")
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary", "timestamp", "rowversion"
                Dim code = Select2(t.Name, "char", &HAF, "varchar", &HA7, "nchar", &HEF, "nvarchar", &HE7, "binary", &HAD, "timestamp", &HAD, "rowversion", &HAD, "varbinary", &HA5)
                W.Write(CByte(code))
                Dim n = If(t.Name = "timestamp" OrElse t.Name = "rowversion", 8, If(t.Len = 0, 1, t.Len))
                If t.Name.StartsWith("n") AndAlso n > 0 Then n *= 2
                W.Write(CUShort(If(t.Len = -1, &HFFFF, Math.Min(8000, n))))
                If t.Family = "str" Then W.Write(Collation)
            Case Else : W.Write(New Byte() {&HE7, &HFF, &HFF}) : W.Write(Collation)
        End Select
    End Sub

    Private Shared Function Select2(n As String, ParamArray pairs As Object()) As Integer
        For i = 0 To pairs.Length - 1 Step 2
            If CStr(pairs(i)) = n Then Return CInt(pairs(i + 1))
        Next
        Return 0
    End Function

    ''' <summary>A SQLite value as the .NET value of SQL type t (throws when it does not convert).</summary>
    Private Shared Function ToNetOrNull(t As SqlType, v As Object) As Object
        If IsNull(v) Then Return Nothing
        If TypeOf v Is Date OrElse TypeOf v Is Decimal OrElse TypeOf v Is Boolean OrElse TypeOf v Is Guid Then Return v
        Dim d As Double
        Select Case t.Family
            Case "int"
                If TypeOf v Is Long Then Return v
                If Not TryNum(v, d) Then Throw New FormatException()
                Return CLng(Math.Truncate(d))
            Case "bit"
                If TypeOf v Is String AndAlso CStr(v).Trim().ToLowerInvariant() = "true" Then Return True
                If TypeOf v Is String AndAlso CStr(v).Trim().ToLowerInvariant() = "false" Then Return False
                If Not TryNum(v, d) Then Throw New FormatException()
                Return d <> 0
            Case "dec"
                If Not TryNum(v, d) Then Throw New FormatException()
                Return Math.Round(CDec(d), Math.Min(t.Scale, 28), MidpointRounding.AwayFromZero)
            Case "float"
                If Not TryNum(v, d) Then Throw New FormatException()
                Return d
            Case "date"
                Dim dt As Date
                If Not TryDate(v, dt) Then Throw New FormatException()
                Return dt
            Case "str"
                Dim s = If(TypeOf v Is Double, CDbl(v).ToString("R", Inv), If(TypeOf v Is Byte(), Encoding.UTF8.GetString(CType(v, Byte())), Convert.ToString(v, Inv)))
                If (t.Name = "char" OrElse t.Name = "nchar") AndAlso t.Len > 0 AndAlso s.Length < t.Len Then s = s.PadRight(t.Len)
                Return s
            Case "bin"
                If TypeOf v Is Byte() Then Return v
                Return Encoding.UTF8.GetBytes(Convert.ToString(v, Inv))
            Case "guid"
                If TypeOf v Is Byte() Then Return New Guid(CType(v, Byte()))
                Return Guid.Parse(CStr(v))
        End Select
        Return v
    End Function

    Private Sub WriteValue(t As SqlType, v As Object)
        Select Case t.Name
            Case "tinyint", "smallint", "int", "bigint"
                If v Is Nothing Then W.Write(CByte(0)) : Return
                Dim l = CLng(v)
                Select Case t.Name
                    Case "tinyint" : W.Write(CByte(1)) : W.Write(CByte(l And 255))
                    Case "smallint" : W.Write(CByte(2)) : W.Write(CShort(l))
                    Case "int" : W.Write(CByte(4)) : W.Write(CInt(l))
                    Case Else : W.Write(CByte(8)) : W.Write(l)
                End Select
            Case "bit" : If v Is Nothing Then W.Write(CByte(0)) Else W.Write(CByte(1)) : W.Write(If(CBool(v), CByte(1), CByte(0)))
            Case "float" : If v Is Nothing Then W.Write(CByte(0)) Else W.Write(CByte(8)) : W.Write(CDbl(v))
            Case "real" : If v Is Nothing Then W.Write(CByte(0)) Else W.Write(CByte(4)) : W.Write(CSng(v))
            Case "money", "smallmoney"
                If v Is Nothing Then W.Write(CByte(0)) : Return
                Dim l = CLng(Math.Round(CDec(v) * 10000D))
                If t.Name = "smallmoney" Then
                    W.Write(CByte(4)) : W.Write(CInt(l))
                Else
                    W.Write(CByte(8)) : W.Write(CInt(l >> 32)) : W.Write(CUInt(l And &HFFFFFFFFL))
                End If
            Case "smalldatetime"
                If v Is Nothing Then W.Write(CByte(0)) : Return
                Dim d = CDate(v)
                W.Write(CByte(4)) : W.Write(CUShort((d.Date - Base1900).Days)) : W.Write(CUShort(d.TimeOfDay.TotalMinutes))
            Case "datetime", "date", "time", "datetime2", "datetimeoffset"
                If v Is Nothing Then W.Write(CByte(0)) : Return
                Dim d = CDate(v)
                Dim days = (d.Date - Base1900).Days
                Dim ticks = CLng(Math.Round(d.TimeOfDay.Ticks / 10000.0 * 0.3))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                W.Write(CByte(8)) : W.Write(days) : W.Write(CUInt(ticks))
            Case "decimal", "numeric"
                If v Is Nothing Then W.Write(CByte(0)) : Return
                Dim d = CDec(v)
                Dim len = DecLen(t.Prec)
                Dim mag = Decimal.Truncate(Math.Abs(Math.Round(d, Math.Min(t.Scale, 28), MidpointRounding.AwayFromZero)) * CDec(Math.Pow(10, t.Scale)))
                Dim bits = Decimal.GetBits(mag)
                W.Write(CByte(len)) : W.Write(If(d < 0, CByte(0), CByte(1)))
                Dim all(15) As Byte
                Buffer.BlockCopy(bits, 0, all, 0, 12)
                W.Write(all, 0, len - 1)
            Case "uniqueidentifier"
                If v Is Nothing Then W.Write(CByte(0)) : Return
                W.Write(CByte(16)) : W.Write(CType(v, Guid).ToByteArray())
            Case "text", "ntext", "image"
                If v Is Nothing Then W.Write(CByte(0)) : Return
                Dim b = If(t.Name = "image", CType(v, Byte()), If(t.Name = "ntext", Encoding.Unicode.GetBytes(CStr(v)), Ansi.GetBytes(CStr(v))))
                ' The text pointer and its timestamp are sent as all zeros. SQL Server sends the
                ' real text pointer and timestamp for the row's value.
                W.Write(CByte(16)) : W.Write(New Byte(15) {}) : W.Write(New Byte(7) {}) : W.Write(b.Length) : W.Write(b)
            Case Else
                Dim b As Byte() = Nothing
                If v IsNot Nothing Then
                    If t.Family = "str" OrElse t.Family = "other" Then
                        b = If(t.Name = "char" OrElse t.Name = "varchar", Ansi.GetBytes(CStr(v)), Encoding.Unicode.GetBytes(CStr(v)))
                    Else
                        b = CType(v, Byte())
                    End If
                End If
                If t.Len = -1 OrElse t.Family = "other" Then
                    If b Is Nothing Then W.Write(&HFFFFFFFFFFFFFFFFUL) : Return
                    W.Write(CULng(b.Length))
                    If b.Length > 0 Then W.Write(b.Length) : W.Write(b)
                    W.Write(0)
                Else
                    If b Is Nothing Then W.Write(CUShort(&HFFFF)) : Return
                    W.Write(CUShort(b.Length)) : W.Write(b)
                End If
        End Select
    End Sub
End Class
