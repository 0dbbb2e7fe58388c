''' <summary>
''' 表物件（补写，页面所用的 MT/Sys/Ts 物件之基类）：物件即表 strTable 的一行，主键列 strKeyCol；
''' 子类声明的公共属性即表的列（属性名 = 列名）。自增主键由 SaveToDB 插入后取回；编号主键（字符串）随行插入。
''' ClearData 后为新建：SaveToDB 插入；LoadFromDB 后（或 ObjStatus 设为修改）SaveToDB 更新该行。
''' </summary>
Public MustInherit Class SysTableObj
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Caches the column properties for each row type and is shared by all instances. Cols fills it
    ''' under SyncLock, so concurrent first uses store one array per type.
    ''' </summary>
    Private Shared ReadOnly m_Cols As New Dictionary(Of Type, System.Reflection.PropertyInfo())
    Private ReadOnly strTable As String
    Private ReadOnly strKeyCol As String
    Private ReadOnly bIdentity As Boolean
    ''' <summary>
    ''' SaveToDB inserts while this is New and updates for any other value. ClearData sets it to
    ''' New; LoadFromDB and a successful SaveToDB set it to FromLoad.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Private strErrorMsg As String = ""

    Protected Sub New(ByVal strMyTable As String, ByVal strMyKeyCol As String, ByVal bMyIdentity As Boolean)
        strTable = strMyTable
        strKeyCol = strMyKeyCol
        bIdentity = bMyIdentity
        ' The constructor runs ClearData, so every object starts in New state with default column
        ' values.
        ClearData()
    End Sub

    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The server is stored only when its database is connected. On False, G_objService keeps
        ' its earlier value, and SubExec goes on using it.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            lObjStatus = Value
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    '表的列：SysTableObj 的直接子类声明的属性
    Private Function Cols() As System.Reflection.PropertyInfo()
        Dim t As Type = Me.GetType()
        ' Walks up to the class that directly inherits SysTableObj. A further subclass therefore
        ' shares its parent's column set, and the properties it declares itself are not columns.
        ' DeclaredOnly also keeps ObjStatus and ErrorMessage out of the set.
        Do While t.BaseType IsNot GetType(SysTableObj)
            t = t.BaseType
        Loop
        SyncLock m_Cols
            If Not m_Cols.ContainsKey(t) Then m_Cols(t) = t.GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.DeclaredOnly)
            Return m_Cols(t)
        End SyncLock
    End Function

    Private Function KeyCol() As System.Reflection.PropertyInfo
        ' Returns Nothing when no property has the key column's name. The callers' GetValue and
        ' SetValue then throw.
        Return Array.Find(Cols(), Function(p) p.Name = strKeyCol)
    End Function

    ''' <summary>
    ''' Runs SQL with positional ? markers, so oValues must be in the same order as the markers.
    ''' Strings are sized Len+1 (an empty string gets size 1), Decimal and Double are sent as
    ''' adDecimal, and every other type, such as Integer or Boolean, is sent as adInteger.
    ''' </summary>
    Private Function SubExec(ByVal strSQL As String, ByVal oValues As List(Of Object)) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = G_objService.DBConnection
        cmd.CommandText = strSQL
        For Each v As Object In oValues
            If TypeOf v Is String Then
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(v) + 1, v))
            ElseIf TypeOf v Is Date Then
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, 0, v))
            ElseIf TypeOf v Is Decimal OrElse TypeOf v Is Double Then
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDecimal, ADODB.ParameterDirectionEnum.adParamInput, 0, CDec(v)))
            Else
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, v))
            End If
        Next
        Return cmd.Execute()
    End Function

    '无键（自增为 -1，编号为空）时取当前主键
    Public Function LoadFromDB(Optional ByVal oKey As Object = Nothing) As Boolean
        ' An omitted key, or a negative identity key, falls back to the object's own key. For
        ' example, LoadFromDB(-1) on an object whose key is 15 loads row 15.
        If oKey Is Nothing OrElse (bIdentity AndAlso Val(CStr(oKey)) < 0) Then oKey = KeyCol.GetValue(Me)
        ' Identity keys go through Val, so "12abc" becomes 12. Coded keys become strings.
        If bIdentity Then oKey = CInt(Val(CStr(oKey))) Else oKey = CStr(oKey)
        ' A key that is still unusable, such as the -1 of a fresh object or an empty code, fails
        ' without running a query.
        If (bIdentity AndAlso oKey < 0) OrElse (Not bIdentity AndAlso oKey = "") Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        Dim rs As ADODB.Recordset = Nothing
        Try
            ' Only the key value travels as a parameter; the table and key-column names come from
            ' the constructor.
            rs = SubExec("Select * From " & strTable & " Where " & strKeyCol & "=?", New List(Of Object) From {oKey})
            If rs.EOF Then
                rs.Close()
                strErrorMsg = "未找到数据!"
                Return False
            End If
            For Each p As System.Reflection.PropertyInfo In Cols()
                ' Every column property must exist as a field in the Select * result. A missing
                ' field throws into the Catch and leaves the object partly filled.
                Dim v As Object = rs.Fields(p.Name).Value
                If p.PropertyType Is GetType(String) Then
                    p.SetValue(Me, G_objService.SB_MyTrim(v))
                ElseIf p.PropertyType Is GetType(Date) Then
                    ' Non-date values load as 1900-01-01, the same default that ClearData uses.
                    p.SetValue(Me, If(IsDate(v), CDate(v), CDate("1900-01-01")))
                Else
                    p.SetValue(Me, Convert.ChangeType(G_objService.SB_MyVal(v), p.PropertyType))
                End If
            Next
            rs.Close()
            ' Marks the object as loaded, so the next SaveToDB updates this row.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad
            Return True
        Catch ex As Exception
            strErrorMsg = ex.Message
            If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            Return False
        End Try
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String = ""
        Dim oValues As New List(Of Object)
        Dim pKey As System.Reflection.PropertyInfo = KeyCol()
        Dim bNew As Boolean = (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew)
        Try
            For Each p As System.Reflection.PropertyInfo In Cols()
                ' The key column is skipped except when inserting a coded key. An insert collects
                ' bare column names; an update collects "Col=?" pairs. For example, a new
                ' SysPrvStatusItem gives four columns and four ? markers.
                If p IsNot pKey OrElse (bNew AndAlso Not bIdentity) Then
                    strSQL = strSQL & If(oValues.Count = 0, "", ",") & p.Name & If(bNew, "", "=?")
                    oValues.Add(p.GetValue(Me))
                End If
            Next
            If bNew Then
                strSQL = "Insert Into " & strTable & " (" & strSQL & ") Values (" & String.Join(",", Enumerable.Repeat("?", oValues.Count)) & ")"
                If bIdentity Then
                    ' SET NOCOUNT ON keeps the insert's row count from being returned as the first
                    ' result, so Fields(0) reads the SCOPE_IDENTITY value, which becomes the
                    ' object's key.
                    pKey.SetValue(Me, CInt(SubExec("SET NOCOUNT ON;" & strSQL & ";Select SCOPE_IDENTITY()", oValues).Fields(0).Value))
                Else
                    SubExec(strSQL, oValues)
                End If
            Else
                ' The key value goes last so that it matches the Where ? that follows all the Set
                ' markers.
                oValues.Add(pKey.GetValue(Me))
                SubExec("Update " & strTable & " Set " & strSQL & " Where " & strKeyCol & "=?", oValues)
            End If
            ' After an insert the object counts as loaded, so calling SaveToDB again updates the
            ' same row instead of adding a second one.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad
            Return True
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '新建：字符串为空，数值为 0，日期为 1900-01-01，自增 ID 为 -1
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        For Each p As System.Reflection.PropertyInfo In Cols()
            If p.PropertyType Is GetType(String) Then
                p.SetValue(Me, "")
            ElseIf p.PropertyType Is GetType(Date) Then
                p.SetValue(Me, CDate("1900-01-01"))
            Else
                ' Gives a zero of the property's own type. A property type that cannot be
                ' converted from Integer throws here.
                p.SetValue(Me, Convert.ChangeType(0, p.PropertyType))
            End If
        Next
        ' An identity key of -1 means no row yet; LoadFromDB treats any negative identity key as
        ' missing.
        If bIdentity Then KeyCol.SetValue(Me, -1)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
    End Sub

End Class
