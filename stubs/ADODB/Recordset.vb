' Stand-in for the ADODB COM library: ADO Recordset, read in full (client-side static) through System.Data.SqlClient.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class Recordset
    Friend Class Row
        Public Vals() As Object
        Public Orig() As Object
        Public Dirty() As Boolean
    End Class

    Friend Cols As New List(Of Field)      ' every column read, hidden key columns (KeyInfo) included
    Friend Rows As New List(Of Row)
    Friend Gen As Integer                  ' changes on every move or write: GetChunk/AppendChunk start again
    Friend RecordsAffected As Integer
    Private m_lPos As Integer
    Private m_bOpen As Boolean
    Private m_conn As Connection
    Private m_oSource As Object
    Private m_strTable As String = ""
    Private m_strWhere As String = ""
    Private m_oLock As SemaphoreSlim
    Private m_Fields As Fields
    Private Shared s_Locks As New Dictionary(Of String, SemaphoreSlim)(StringComparer.OrdinalIgnoreCase)

    Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
    Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
    Friend LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly

    Public Sub New()
        m_Fields = New Fields(Me)
    End Sub


    Public ReadOnly Property Fields As Fields
        Get
            Return m_Fields
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            Return m_Fields(Index)
        End Get
    End Property

    Public ReadOnly Property State As Integer
        Get
            Return If(m_bOpen, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            ' A closed recordset reports EOF as True here, and BOF below does the same, whereas
            ' ADO raises an error when either is read on a closed object. A Do While Not rs.EOF
            ' loop over a closed recordset therefore ends at once instead of failing.
            Return Not m_bOpen OrElse m_lPos >= Rows.Count
        End Get
    End Property

    Public ReadOnly Property BOF As Boolean
        Get
            Return Not m_bOpen OrElse m_lPos < 0 OrElse Rows.Count = 0
        End Get
    End Property

    ' A server-side forward-only or dynamic cursor cannot count its rows: ADO answers -1.
    Public ReadOnly Property RecordCount As Integer
        Get
            If CursorLocation = CursorLocationEnum.adUseServer AndAlso (CursorType = CursorTypeEnum.adOpenForwardOnly OrElse CursorType = CursorTypeEnum.adOpenDynamic) Then Return -1
            Return Rows.Count
        End Get
    End Property

    Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
        If Source IsNot Nothing Then m_oSource = Source
        If TypeOf ActiveConnection Is String Then
            m_conn = New Connection()
            m_conn.Open(CStr(ActiveConnection))
        ElseIf ActiveConnection IsNot Nothing Then
            m_conn = CType(ActiveConnection, Connection)
        End If
        If CursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = CursorType
        If LockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = LockType
        Close()
        m_strTable = ""
        m_strWhere = ""
        Dim strSQL As String = CStr(m_oSource)
        If Options <> -1 AndAlso (Options And (CommandTypeEnum.adCmdTable Or CommandTypeEnum.adCmdTableDirect)) <> 0 Then strSQL = "SELECT * FROM " & strSQL
        If Regex.IsMatch(strSQL, "^\s*SHAPE\b", RegexOptions.IgnoreCase) Then
            OpenShape(strSQL)
            Return
        End If
        Dim cmd As SqlCommand = m_conn.NewCommand(strSQL)
        If Options <> -1 AndAlso (Options And CommandTypeEnum.adCmdStoredProc) <> 0 Then cmd.CommandType = CommandType.StoredProcedure
        Dim bWrite As Boolean = Me.LockType <> LockTypeEnum.adLockReadOnly AndAlso cmd.CommandType = CommandType.Text
        If bWrite Then
            Dim m As Match = Regex.Match(strSQL, "^\s*SELECT\s.*?\sFROM\s+([\w\.\[\]]+)(?:\s+WHERE\s+(.*?))?(?:\s+ORDER\s+BY\s.*)?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then
                m_strTable = m.Groups(1).Value
                m_strWhere = m.Groups(2).Value
            End If
            ' Pessimistic: one writer of the table at a time, from Open to Update or Close.
            If Me.LockType = LockTypeEnum.adLockPessimistic AndAlso m_strTable <> "" Then
                ' Unlike ADO's pessimistic locking, which locks records at the data source, this
                ' only makes recordsets in this process wait for one another by table name. When
                ' the wait times out, m_oLock is cleared and the rows are read without holding the
                ' lock.
                SyncLock s_Locks
                    If Not s_Locks.TryGetValue(m_strTable, m_oLock) Then
                        m_oLock = New SemaphoreSlim(1)
                        s_Locks.Add(m_strTable, m_oLock)
                    End If
                End SyncLock
                If Not m_oLock.Wait(If(m_conn.CommandTimeout = 0, -1, m_conn.CommandTimeout * 1000)) Then m_oLock = Nothing
            End If
        End If
        Try
            Load(cmd, bWrite)
        Catch
            ReleaseLock()
            Throw
        End Try
    End Sub

    ' The first result that has columns becomes the rows; a batch without one leaves the recordset closed.
    Friend Sub Load(ByVal cmd As SqlCommand, ByVal bKeyInfo As Boolean)
        Using rd As SqlDataReader = cmd.ExecuteReader(If(bKeyInfo, CommandBehavior.KeyInfo, CommandBehavior.Default))
            Do
                If rd.FieldCount > 0 Then
                    ReadRows(rd)
                    Exit Do
                End If
            Loop While rd.NextResult()
            ' Results after the first one with columns are read through and dropped, so none of
            ' them can be fetched later as ADO's NextRecordset would.
            Do While rd.NextResult()
            Loop
            RecordsAffected = rd.RecordsAffected
        End Using
    End Sub

    Private Shared Function SV(ByVal r As DataRow, ByVal strCol As String) As Object
        If Not r.Table.Columns.Contains(strCol) OrElse IsDBNull(r(strCol)) Then Return Nothing
        Return r(strCol)
    End Function

    Private Sub ReadRows(ByVal rd As SqlDataReader)
        Dim sch As DataTable = rd.GetSchemaTable()
        For i As Integer = 0 To rd.FieldCount - 1
            Dim r As DataRow = sch.Rows(i)
            Dim f As New Field(Me, i)
            f.Name = rd.GetName(i)
            f.SqlType = rd.GetDataTypeName(i).ToLowerInvariant()
            f.DefinedSize = CInt(If(SV(r, "ColumnSize"), 0))
            f.Precision = CByte(Math.Min(255, CInt(If(SV(r, "NumericPrecision"), 0))))
            f.NumericScale = CByte(Math.Min(255, CInt(If(SV(r, "NumericScale"), 0))))
            f.IsKey = CBool(If(SV(r, "IsKey"), False))
            f.IsIdentity = CBool(If(SV(r, "IsAutoIncrement"), False)) OrElse CBool(If(SV(r, "IsIdentity"), False))
            f.Hidden = CBool(If(SV(r, "IsHidden"), False))
            f.BaseTable = CStr(If(SV(r, "BaseTableName"), ""))
            f.BaseColumn = CStr(If(SV(r, "BaseColumnName"), f.Name))
            f.Type = AdoType(f.SqlType, rd.GetFieldType(i), f.DefinedSize)
            Cols.Add(f)
        Next
        While rd.Read()
            Dim v(rd.FieldCount - 1) As Object
            For i As Integer = 0 To v.Length - 1
                v(i) = rd.GetValue(i)
                If TypeOf v(i) Is Guid Then v(i) = "{" & v(i).ToString().ToUpperInvariant() & "}"
            Next
            AddRow(v)
        End While
        m_bOpen = True
        m_lPos = 0
    End Sub

    Private Sub AddRow(ByVal v() As Object)
        Rows.Add(New Row With {.Vals = v, .Orig = CType(v.Clone(), Object()), .Dirty = New Boolean(v.Length - 1) {}})
    End Sub

    ' The types as SQL Server's OLE DB provider reports them (datetime is adDBTimeStamp).
    Private Shared ReadOnly s_Types As String = " int:3 bigint:20 smallint:2 tinyint:17 bit:11 decimal:131 numeric:131 money:6 smallmoney:6 float:5 real:4 datetime:135 smalldatetime:135 datetime2:135 date:133 time:134 char:129 nchar:130 varchar:200 nvarchar:202 text:201 ntext:203 xml:203 binary:128 timestamp:128 varbinary:204 image:205 uniqueidentifier:72 sql_variant:12 "

    Private Shared Function AdoType(ByVal strType As String, ByVal t As Type, ByVal lSize As Integer) As DataTypeEnum
        Dim k As Integer = s_Types.IndexOf(" " & strType & ":")
        If k >= 0 Then
            Dim lType As Integer = CInt(s_Types.Substring(k + strType.Length + 2).Split(" "c)(0))
            ' varchar(max), nvarchar(max), varbinary(max) are long fields
            If (lType = 200 OrElse lType = 202 OrElse lType = 204) AndAlso (lSize <= 0 OrElse lSize >= &H3FFFFFFF) Then lType += 1
            Return CType(lType, DataTypeEnum)
        End If
        Select Case System.Type.GetTypeCode(t)
            Case TypeCode.Int32 : Return DataTypeEnum.adInteger
            Case TypeCode.Int64 : Return DataTypeEnum.adBigInt
            Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
            Case TypeCode.Byte : Return DataTypeEnum.adUnsignedTinyInt
            Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
            Case TypeCode.Decimal : Return DataTypeEnum.adNumeric
            Case TypeCode.Double : Return DataTypeEnum.adDouble
            Case TypeCode.Single : Return DataTypeEnum.adSingle
            Case TypeCode.DateTime : Return DataTypeEnum.adDBTimeStamp
        End Select
        If t Is GetType(Byte()) Then Return DataTypeEnum.adVarBinary
        If t Is GetType(Guid) Then Return DataTypeEnum.adGUID
        Return DataTypeEnum.adVarWChar
    End Function

    Friend Function Cur() As Row
        If EOF OrElse BOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
        Return Rows(m_lPos)
    End Function

    ' Moving off an edited record writes it first, as ADO does.
    Private Sub MoveTo(ByVal lPos As Integer)
        If EditMode = EditModeEnum.adEditInProgress Then Update()
        m_lPos = lPos
        Gen += 1
    End Sub

    Public Sub MoveNext()
        If EOF Then Cur()
        MoveTo(m_lPos + 1)
    End Sub

    Public Sub MoveFirst()
        ' On an empty recordset, MoveFirst and MoveLast leave BOF and EOF both True without error;
        ' MoveLast sets the position to -1. ADO raises an error for either move on an empty
        ' recordset.
        MoveTo(0)
    End Sub

    Public Sub MoveLast()
        MoveTo(Rows.Count - 1)
    End Sub

    ' Writes the changed fields of the current record back to its table, keyed on its primary key
    ' or identity (KeyInfo), else on the WHERE of a one-row SELECT.
    Public Sub Update()
        ' Update takes no Fields and Values arguments, unlike ADO's, so new values must be set
        ' through Field.Value first. It also ends the pessimistic lock taken in Open.
        Dim r As Row = Cur()
        Dim lst As New List(Of Field)
        For Each f As Field In Cols
            If r.Dirty(f.Ordinal) Then lst.Add(f)
        Next
        If lst.Count > 0 Then
            Dim cmd As SqlCommand = m_conn.NewCommand("")
            Dim strTable As String = If(m_strTable <> "", m_strTable, lst(0).BaseTable)
            Dim sb As New StringBuilder("UPDATE " & strTable & " SET ")
            For Each f As Field In lst
                sb.Append(If(f Is lst(0), "", ", ") & "[" & f.BaseColumn & "]=" & AddPar(cmd, f, r.Vals(f.Ordinal)))
            Next
            Dim keys As List(Of Field) = Cols.FindAll(Function(f) f.IsKey)
            If keys.Count = 0 Then keys = Cols.FindAll(Function(f) f.IsIdentity)
            If keys.Count > 0 Then
                sb.Append(" WHERE ")
                For Each f As Field In keys
                    sb.Append(If(f Is keys(0), "", " AND ") & "[" & f.BaseColumn & "]=" & AddPar(cmd, f, r.Orig(f.Ordinal)))
                Next
            ElseIf m_strWhere <> "" AndAlso Rows.Count = 1 Then
                sb.Append(" WHERE " & m_strWhere)
            Else
                Throw New InvalidOperationException("Insufficient key column information for updating or refreshing.")
            End If
            cmd.CommandText = sb.ToString()
            cmd.ExecuteNonQuery()
            r.Orig = CType(r.Vals.Clone(), Object())
            Array.Clear(r.Dirty, 0, r.Dirty.Length)
        End If
        Gen += 1
        ReleaseLock()
    End Sub

    ' adEditInProgress while the current record holds changes not yet written.
    Public ReadOnly Property EditMode As EditModeEnum
        Get
            Return If(m_bOpen AndAlso Not EOF AndAlso Not BOF AndAlso Rows(m_lPos).Dirty.Contains(True), EditModeEnum.adEditInProgress, EditModeEnum.adEditNone)
        End Get
    End Property

    ' Drops the current record's changes that are not yet written.
    Public Sub CancelUpdate()
        Dim r As Row = Cur()
        r.Vals = CType(r.Orig.Clone(), Object())
        Array.Clear(r.Dirty, 0, r.Dirty.Length)
        Gen += 1
    End Sub

    Private Shared Function AddPar(ByVal cmd As SqlCommand, ByVal f As Field, ByVal v As Object) As String
        Dim p As SqlParameter = cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, If(v, DBNull.Value))
        Dim t As SqlDbType
        If [Enum].TryParse(f.SqlType.Replace("numeric", "decimal"), True, t) AndAlso Not IsNumeric(f.SqlType) Then
            p.SqlDbType = t
            If t = SqlDbType.UniqueIdentifier AndAlso TypeOf v Is String Then p.Value = New Guid(CStr(v))
        End If
        Return p.ParameterName
    End Function

    Private Sub ReleaseLock()
        If m_oLock IsNot Nothing Then m_oLock.Release()
        m_oLock = Nothing
    End Sub

    Public Sub Close()
        ' Pending edits are dropped without error, whereas ADO raises an error when Close is
        ' called during an edit in immediate update mode.
        m_bOpen = False
        Cols.Clear()
        Rows.Clear()
        Gen += 1
        ReleaseLock()
    End Sub

    Protected Overrides Sub Finalize()
        ReleaseLock()
        MyBase.Finalize()
    End Sub

    Public Function GetString(Optional ByVal StringFormat As StringFormatEnum = StringFormatEnum.adClipString, Optional ByVal NumRows As Integer = -1, Optional ByVal ColumnDelimeter As String = vbTab, Optional ByVal RowDelimeter As String = vbCr, Optional ByVal NullExpr As String = "") As String
        Dim sb As New StringBuilder
        Dim n As Integer = 0
        Do While Not EOF AndAlso (NumRows < 0 OrElse n < NumRows)
            For i As Integer = 0 To m_Fields.Count - 1
                If i > 0 Then sb.Append(ColumnDelimeter)
                Dim v As Object = m_Fields(i).Value
                sb.Append(If(IsDBNull(v), NullExpr, CStr(v)))
            Next
            sb.Append(RowDelimeter)
            MoveTo(m_lPos + 1)
            n += 1
        Loop
        Return sb.ToString()
    End Function

    ' SHAPE {parent} APPEND ({child} AS chapter RELATE a TO b): the chapter field holds the child rows of each parent row.
    Private Sub OpenShape(ByVal strSQL As String)
        ' Only one SHAPE form is understood: a parent query with a single APPEND child and RELATE
        ' pairs. Anything else throws ArgumentException, whereas the data shaping provider also
        ' accepts other forms such as COMPUTE. The child query runs once, and its rows are matched
        ' to each parent in memory by comparing values as strings.
        Dim m As Match = Regex.Match(strSQL, "^\s*SHAPE\s*\{(.*?)\}\s*APPEND\s*\(\s*\{(.*)\}\s*AS\s+([\w\[\]]+)\s+RELATE\s+(.+?)\s*\)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Throw New ArgumentException("Data shape command not understood: " & strSQL)
        Load(m_conn.NewCommand(m.Groups(1).Value), False)
        Dim oChild As New Recordset
        oChild.CursorLocation = CursorLocationEnum.adUseClient
        oChild.Open(m.Groups(2).Value, m_conn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Dim lstRel As New List(Of Integer())
        For Each strRel As String In m.Groups(4).Value.Split(","c)
            Dim ab() As String = Regex.Split(strRel.Trim(), "\s+TO\s+", RegexOptions.IgnoreCase)
            lstRel.Add(New Integer() {Fields.Find(ab(0)).Ordinal, oChild.Fields.Find(ab(1)).Ordinal})
        Next
        Dim fc As New Field(Me, Cols.Count) With {.Name = m.Groups(3).Value.Trim("["c, "]"c), .SqlType = "chapter", .Type = DataTypeEnum.adChapter}
        Cols.Add(fc)
        For Each r As Row In Rows
            Dim oSub As New Recordset With {.CursorLocation = CursorLocationEnum.adUseClient, .CursorType = CursorTypeEnum.adOpenStatic}
            oSub.Cols.AddRange(oChild.Cols.Select(Function(f) New Field(oSub, f)))
            For Each cr As Row In oChild.Rows
                If lstRel.TrueForAll(Function(ab) Not IsDBNull(r.Vals(ab(0))) AndAlso Not IsDBNull(cr.Vals(ab(1))) AndAlso r.Vals(ab(0)).ToString() = cr.Vals(ab(1)).ToString()) Then oSub.AddRow(cr.Vals)
            Next
            oSub.m_bOpen = True
            ReDim Preserve r.Vals(Cols.Count - 1)
            r.Vals(fc.Ordinal) = oSub
            r.Orig = CType(r.Vals.Clone(), Object())
            r.Dirty = New Boolean(Cols.Count - 1) {}
        Next
    End Sub

    ' Persists the rows in ADO's XML rowset form (adPersistXML) to a Stream.
    Public Sub Save(ByVal Destination As Object, Optional ByVal PersistFormat As PersistFormatEnum = PersistFormatEnum.adPersistADTG)
        ' PersistFormat is ignored and XML is always written, even for the default adPersistADTG.
        ' Destination must be a Stream, whereas ADO's Save also takes a file name.
        Dim sb As New StringBuilder
        sb.Append("<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882'" & vbCrLf & vbTab & "xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882'" & vbCrLf & vbTab & "xmlns:rs='urn:schemas-microsoft-com:rowset'" & vbCrLf & vbTab & "xmlns:z='#RowsetSchema'>" & vbCrLf)
        sb.Append("<s:Schema id='RowsetSchema'>" & vbCrLf & vbTab & "<s:ElementType name='row' content='eltOnly'>" & vbCrLf)
        Dim names As New List(Of String)
        For i As Integer = 0 To m_Fields.Count - 1
            Dim f As Field = m_Fields(i)
            Dim strName As String = f.Name
            Dim strAtt As String = ""
            Try
                Xml.XmlConvert.VerifyNCName(strName)
            Catch ex As Exception
                strName = "c" & i
                strAtt = " rs:name='" & Esc(f.Name) & "'"
            End Try
            names.Add(strName)
            sb.Append(vbTab & vbTab & "<s:AttributeType name='" & Esc(strName) & "'" & strAtt & " rs:number='" & (i + 1) & "' rs:nullable='true' rs:writeunknown='true'>" & vbCrLf)
            sb.Append(vbTab & vbTab & vbTab & "<s:datatype " & XmlType(f) & "/>" & vbCrLf & vbTab & vbTab & "</s:AttributeType>" & vbCrLf)
        Next
        sb.Append(vbTab & vbTab & "<s:extends type='rs:rowbase'/>" & vbCrLf & vbTab & "</s:ElementType>" & vbCrLf & "</s:Schema>" & vbCrLf & "<rs:data>" & vbCrLf)
        For Each r As Row In Rows
            sb.Append(vbTab & "<z:row")
            For i As Integer = 0 To m_Fields.Count - 1
                Dim v As Object = r.Vals(m_Fields(i).Ordinal)
                If IsDBNull(v) OrElse v Is Nothing Then Continue For
                Dim s As String
                If TypeOf v Is Date Then
                    s = CDate(v).ToString(If(CDate(v).Millisecond = 0, "yyyy-MM-dd\THH:mm:ss", "yyyy-MM-dd\THH:mm:ss.fff"))
                ElseIf TypeOf v Is Byte() Then
                    s = BitConverter.ToString(CType(v, Byte())).Replace("-", "")
                Else
                    s = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
                End If
                sb.Append(" " & names(i) & "='" & Esc(s) & "'")
            Next
            sb.Append("/>" & vbCrLf)
        Next
        sb.Append("</rs:data>" & vbCrLf & "</xml>")
        Dim stm As Stream = CType(Destination, Stream)
        stm.WriteText(sb.ToString())
        stm.Position = 0
    End Sub

    Private Shared Function Esc(ByVal s As String) As String
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("'", "&#x27;").Replace(vbCr, "&#x0D;").Replace(vbLf, "&#x0A;").Replace(vbTab, "&#x09;")
    End Function

    Private Shared Function XmlType(ByVal f As Field) As String
        Dim strFixed As String = " rs:fixedlength='true'"
        Select Case f.Type
            Case DataTypeEnum.adInteger : Return "dt:type='int' dt:maxLength='4' rs:precision='10'" & strFixed
            Case DataTypeEnum.adSmallInt : Return "dt:type='i2' dt:maxLength='2' rs:precision='5'" & strFixed
            Case DataTypeEnum.adUnsignedTinyInt : Return "dt:type='ui1' dt:maxLength='1' rs:precision='3'" & strFixed
            Case DataTypeEnum.adBigInt : Return "dt:type='i8' dt:maxLength='8' rs:precision='19'" & strFixed
            Case DataTypeEnum.adBoolean : Return "dt:type='boolean' dt:maxLength='2'" & strFixed
            Case DataTypeEnum.adNumeric : Return "dt:type='number' rs:dbtype='numeric' dt:maxLength='19' rs:scale='" & f.NumericScale & "' rs:precision='" & f.Precision & "'" & strFixed
            Case DataTypeEnum.adCurrency : Return "dt:type='i8' rs:dbtype='currency' dt:maxLength='8' rs:precision='19'" & strFixed
            Case DataTypeEnum.adDouble : Return "dt:type='float' dt:maxLength='8' rs:precision='15'" & strFixed
            Case DataTypeEnum.adSingle : Return "dt:type='r4' dt:maxLength='4' rs:precision='7'" & strFixed
            Case DataTypeEnum.adDBTimeStamp : Return "dt:type='dateTime' rs:dbtype='timestamp' dt:maxLength='16' rs:scale='3' rs:precision='23'" & strFixed
            Case DataTypeEnum.adGUID : Return "dt:type='uuid' dt:maxLength='16'" & strFixed
            Case DataTypeEnum.adBinary, DataTypeEnum.adVarBinary : Return "dt:type='bin.hex' dt:maxLength='" & f.DefinedSize & "'"
            Case DataTypeEnum.adLongVarBinary : Return "dt:type='bin.hex' dt:maxLength='2147483647' rs:long='true'"
            Case DataTypeEnum.adChar : Return "dt:type='string' rs:dbtype='str' dt:maxLength='" & f.DefinedSize & "'" & strFixed
            Case DataTypeEnum.adVarChar : Return "dt:type='string' rs:dbtype='str' dt:maxLength='" & f.DefinedSize & "'"
            Case DataTypeEnum.adLongVarChar : Return "dt:type='string' rs:dbtype='str' dt:maxLength='2147483647' rs:long='true'"
            Case DataTypeEnum.adWChar : Return "dt:type='string' dt:maxLength='" & f.DefinedSize & "'" & strFixed
            Case DataTypeEnum.adLongVarWChar : Return "dt:type='string' dt:maxLength='1073741823' rs:long='true'"
        End Select
        Return "dt:type='string' dt:maxLength='" & f.DefinedSize & "'"
    End Function
End Class

Public Class RecordsetClass
    Inherits Recordset
End Class
