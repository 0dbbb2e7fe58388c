''' <summary>
''' 权限项的查询定义（SysPrvQryItemRec 所编辑）：判断用的表名、字段名、字段类型，缺省运算符、缺省值与取值 SQL。
''' </summary>
Partial Public Class SysPreviligeItem

    ''' <summary>
    ''' The string fields are Nothing until they are loaded or cleared.
    ''' </summary>
    Private strPrvTableName As String     '表名
    Private strPrvFieldName As String     '字段名
    Private lPrvFieldType As Integer     '字段类型
    Private lDefOperator As Integer     '缺省运算符
    Private strDefValue As String     '缺省值
    Private strDefSQL As String     '取值 SQL

    Public Property PrvTableName() As String
        Get
            Return strPrvTableName
        End Get
        Set(ByVal Value As String)
            ' VB's string <> treats Nothing and "" as equal, so setting "" on a field that is
            ' still Nothing does not call ChangeObjStatus; the other setters follow the same
            ' change-only rule.
            If strPrvTableName <> Value Then strPrvTableName = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property PrvFieldName() As String
        Get
            Return strPrvFieldName
        End Get
        Set(ByVal Value As String)
            If strPrvFieldName <> Value Then strPrvFieldName = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property PrvFieldType() As Integer
        Get
            Return lPrvFieldType
        End Get
        Set(ByVal Value As Integer)
            If lPrvFieldType <> Value Then lPrvFieldType = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property DefOperator() As Integer
        Get
            Return lDefOperator
        End Get
        Set(ByVal Value As Integer)
            If lDefOperator <> Value Then lDefOperator = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property DefValue() As String
        Get
            Return strDefValue
        End Get
        Set(ByVal Value As String)
            If strDefValue <> Value Then strDefValue = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property DefSQL() As String
        Get
            Return strDefSQL
        End Get
        Set(ByVal Value As String)
            If strDefSQL <> Value Then strDefSQL = Value : ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' All six columns are assigned directly to the fields, so loading a record does not mark the
    ''' object as changed.
    ''' </summary>
    Private Sub LoadQryFromDB(ByVal adoTemp As ADODB.Recordset)
        strPrvTableName = G_objService.SB_MyTrim(adoTemp("PrvTableName").Value)
        strPrvFieldName = G_objService.SB_MyTrim(adoTemp("PrvFieldName").Value)
        lPrvFieldType = G_objService.SB_MyVal(adoTemp("PrvFieldType").Value)
        lDefOperator = G_objService.SB_MyVal(adoTemp("DefOperator").Value)
        strDefValue = G_objService.SB_MyTrim(adoTemp("DefValue").Value)
        strDefSQL = G_objService.SB_MyTrim(adoTemp("DefSQL").Value)
    End Sub

    Private Function GetQryUpdateSQL() As String
        ' A fragment for an UPDATE SET list ending in a comma: each text value goes through
        ' SB_FormatSQLString inside single quotes, while PrvFieldType and DefOperator are
        ' concatenated as bare numbers, giving for example
        ' "...PrvFieldType=1,DefOperator=0,DefValue='...',DefSQL='...',".
        Return "PrvTableName='" & G_objService.SB_FormatSQLString(strPrvTableName) & "'," & "PrvFieldName='" & G_objService.SB_FormatSQLString(strPrvFieldName) & "'," & "PrvFieldType=" & lPrvFieldType & "," & "DefOperator=" & lDefOperator & "," & "DefValue='" & G_objService.SB_FormatSQLString(strDefValue) & "'," & "DefSQL='" & G_objService.SB_FormatSQLString(strDefSQL) & "',"
    End Function

    Private Function GetQryInsertValues() As String
        ' The values follow the order of the six fields, with the same quoting as the update
        ' fragment and a trailing comma, so the INSERT column list must list the columns in this
        ' order.
        Return "'" & G_objService.SB_FormatSQLString(strPrvTableName) & "'," & "'" & G_objService.SB_FormatSQLString(strPrvFieldName) & "'," & lPrvFieldType & "," & lDefOperator & "," & "'" & G_objService.SB_FormatSQLString(strDefValue) & "'," & "'" & G_objService.SB_FormatSQLString(strDefSQL) & "',"
    End Function

    Private Sub ClearQryData()
        ' The strings are reset to "" rather than Nothing; since <> treats the two as equal, a
        ' later "" assignment still counts as no change.
        strPrvTableName = ""
        strPrvFieldName = ""
        lPrvFieldType = 0
        lDefOperator = 0
        strDefValue = ""
        strDefSQL = ""
    End Sub

End Class
