' Holds one goods record from the TsGoods table in memory and moves it to and from the database
' through the service in G_objService, which SetService must set before any load, save or delete.
' A status field drives saving: the constructor and ClearData start it at NEW_BLANK, a successful
' LoadFromDB sets RESTORED, and the setters of the seven data properties move RESTORED to CHANGED.
' SaveToDB reads that status to pick an INSERT, an UPDATE or no statement, and then marks the
' object RESTORED. Failures do not raise errors; methods return False and append text to the
' message exposed by ErrorMessage.
Option Strict Off
Option Explicit On
Public Class TsGoods
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB and ChangeObjStatus; it starts at NEW_BLANK because the
    ''' constructor runs ClearData.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Messages are appended rather than replaced, and no code here resets this field, so text from
    ''' earlier failures stays in front of later text.
    ''' </summary>
    Private strErrorMsg As String '错误消息

    Private strGoodsIndex As String '货物编号
    Private strGoodsNameC As String '货物中文名称
    Private strGoodsNameE As String '货物英文名称
    Private cTaxRateNor As Decimal '普惠税率
    Private cTaxRateSpe As Decimal '优惠税率
    Private cTaxRateAdd As Decimal '附加税率
    Private strChkCondition As String '检疫条件
    Private strGoodsNote As String '注释

    ''' <summary>
    ''' After construction the object is blank with status NEW_BLANK, so saving it straight away
    ''' inserts a new row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when its database is connected; otherwise this returns False and
    ''' leaves any earlier service in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            '通常无需检查数据库联结，运行时调用过来
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The setter writes the status directly with no checks, so callers can force an insert or
    ''' update path.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other data setters, this one never calls ChangeObjStatus, so changing only the
    ''' key leaves the status as it was.
    ''' </summary>
    Public Property GoodsIndex() As String
        Get
            GoodsIndex = strGoodsIndex
        End Get
        Set(ByVal Value As String)
            strGoodsIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' The setters below compare before assigning, so writing an equal value does not mark a
    ''' RESTORED object as CHANGED.
    ''' </summary>
    Public Property GoodsNameC() As String
        Get
            GoodsNameC = strGoodsNameC
        End Get
        Set(ByVal Value As String)
            If strGoodsNameC <> Value Then
                strGoodsNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GoodsNameE() As String
        Get
            GoodsNameE = strGoodsNameE
        End Get
        Set(ByVal Value As String)
            If strGoodsNameE <> Value Then
                strGoodsNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxRateNor() As Decimal
        Get
            TaxRateNor = cTaxRateNor
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRateNor <> Value Then
                cTaxRateNor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxRateSpe() As Decimal
        Get
            TaxRateSpe = cTaxRateSpe
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRateSpe <> Value Then
                cTaxRateSpe = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxRateAdd() As Decimal
        Get
            TaxRateAdd = cTaxRateAdd
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRateAdd <> Value Then
                cTaxRateAdd = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ChkCondition() As String
        Get
            ChkCondition = strChkCondition
        End Get
        Set(ByVal Value As String)
            If strChkCondition <> Value Then
                strChkCondition = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GoodsNote() As String
        Get
            GoodsNote = strGoodsNote
        End Get
        Set(ByVal Value As String)
            If strGoodsNote <> Value Then
                strGoodsNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On success the object takes the key and becomes RESTORED; on any failure, including a key
    ''' with no row, ClearData wipes every field and resets the status to NEW_BLANK.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        If strKey = "" Then
            '参数中没有指定编号时，使用对象默认编号
            strKey = strGoodsIndex
        End If
        ' An empty argument falls back to the object's own key; if that is empty too, this returns
        ' False without touching the data or the message.
        If strKey = "" Then
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            '检查数据库是否在线
            If LoadDataFromDB(strKey) Then
                '从数据库装载数据
                strGoodsIndex = strKey
                '取得编号
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful load, because every failure path jumps to L1 first.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.RESTORED
        '象数据库象征同步，置状态
        Exit Function
' A missing row sets no message in LoadDataFromDB, so the text added here is only whatever
' ErrorToString reports for the current error state.
L1:
        ClearData()
        '错误处理时，清空数据，设置编号无效
        strErrorMsg = strErrorMsg & ErrorToString()
        '记录错误原因
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Reuses data already in memory when possible, then marks it NEW_BLANK so the next SaveToDB
    ''' inserts a copy. For example, after loading "A01", calling CopyFromDB("A01") and then setting
    ''' GoodsIndex to "A02" makes SaveToDB insert a new row keyed "A02".
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strGoodsIndex
        If strKey = "" Then
            CopyFromDB = False
        Else
            ' The same key with status RESTORED means memory already matches the row, so the
            ' database read is skipped.
            If (strKey = strGoodsIndex And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.RESTORED) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_BLANK '复制后，永远返回新的数据状态
                CopyFromDB = True
            Else
                ' A failed LoadFromDB has already cleared the object, so a failed copy leaves it
                ' blank rather than holding its old values.
                If LoadFromDB(strKey) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_BLANK
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        '将数据保存到数据库
        '返回  False 保存不成功
        '      True  成功
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' NEW_BLANK inserts, CHANGED updates, RESTORED writes nothing, and any other status,
            ' such as DELETED, is treated as an error. Both write paths set RESTORED only after
            ' the statement succeeds.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NEW_BLANK
                    '新增
                    ' 执行新增动作，添加一个新的记录
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.RESTORED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.CHANGED
                    ' 执行更新动作，更新当前的记录
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.RESTORED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A RESTORED object already matches its row, so this returns True without running
                ' SQL.
                Case CalvoBex.SysConst.SysObjStatusConstants.RESTORED
                    'Nothing need to modify the database ,but need to updated the memory
                    SaveToDB = True
                Case Else
                    '无效状态，不保存数据
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' The key passed in may differ from the loaded one, but on success this object is cleared
    ''' anyway and ends blank with status NEW_BLANK.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        '将数据从数据库中删除
        '返回  False 删除不成功
        '      True  成功
        On Error GoTo L1
        If strKey = "" Then
            '参数中没有指定编号时，使用对象默认编号
            strKey = strGoodsIndex
        End If
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The key goes through SB_FormatSQLString before it is placed between the quotes, the
            ' same as in the other statements built here.
            strSQL = "Delete TsGoods Where GoodsIndex='" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '恢复对象状态为"新建状态"
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_BLANK
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            ' After this, ClearData empties every field, including the key, so a later SaveToDB
            ' would insert a blank record.
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '清除旧数据
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills every data field except the key, which LoadFromDB sets only when this returns True. It
    ''' returns False when no row matches.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim rstData As ADODB.Recordset
        rstData = G_objService.DB_ExecSelectSQL("Select * From TsGoods Where GoodsIndex = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' Only the first row is read, so if several rows share a GoodsIndex, the others are
        ' ignored.
        If rstData.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True
            '读取数据
            strGoodsNameC = G_objService.SB_MyTrim(rstData.Fields("GoodsNameC").Value)
            strGoodsNameE = G_objService.SB_MyTrim(rstData.Fields("GoodsNameE").Value)
            cTaxRateNor = G_objService.SB_MyVal((rstData.Fields("TaxRateNor").Value))
            cTaxRateSpe = G_objService.SB_MyVal((rstData.Fields("TaxRateSpe").Value))
            cTaxRateAdd = G_objService.SB_MyVal((rstData.Fields("TaxRateAdd").Value))
            strChkCondition = G_objService.SB_MyTrim(rstData.Fields("ChkCondition").Value)
            strGoodsNote = G_objService.SB_MyTrim(rstData.Fields("GoodsNote").Value)
        End If
        rstData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rstData may be Nothing if the select itself failed, so it is checked before the State
        ' test, and the recordset is closed only if it is still open.
        If Not rstData Is Nothing AndAlso rstData.State <> ADODB.ObjectStateEnum.adStateClosed Then rstData.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Rewrites every column, whether it changed or not, for the row matching the current
    ''' strGoodsIndex. This is why the key must not be changed between loading and updating an
    ''' existing row.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        GetUpdateSQL = "Update TsGoods Set "
        GetUpdateSQL = GetUpdateSQL & "GoodsNameC='" & G_objService.SB_FormatSQLString(strGoodsNameC) & "',"
        GetUpdateSQL = GetUpdateSQL & "GoodsNameE='" & G_objService.SB_FormatSQLString(strGoodsNameE) & "',"
        GetUpdateSQL = GetUpdateSQL & "TaxRateNor=" & cTaxRateNor & ","
        GetUpdateSQL = GetUpdateSQL & "TaxRateSpe=" & cTaxRateSpe & ","
        GetUpdateSQL = GetUpdateSQL & "TaxRateAdd=" & cTaxRateAdd & ","
        GetUpdateSQL = GetUpdateSQL & "ChkCondition='" & G_objService.SB_FormatSQLString(strChkCondition) & "',"
        GetUpdateSQL = GetUpdateSQL & "GoodsNote='" & G_objService.SB_FormatSQLString(strGoodsNote) & "'"
        ' The WHERE clause uses the key held in memory, so changing GoodsIndex after a load points
        ' the update at a different row.
        GetUpdateSQL = GetUpdateSQL & " Where GoodsIndex='" & G_objService.SB_FormatSQLString(strGoodsIndex) & "'"
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. Text values are formatted
    ''' and quoted, while the three rates are joined without quotes.
    ''' </summary>
    Private Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into TsGoods ("
        GetInsertSQL = GetInsertSQL & "GoodsIndex,"
        GetInsertSQL = GetInsertSQL & "GoodsNameC,"
        GetInsertSQL = GetInsertSQL & "GoodsNameE,"
        GetInsertSQL = GetInsertSQL & "TaxRateNor,"
        GetInsertSQL = GetInsertSQL & "TaxRateSpe,"
        GetInsertSQL = GetInsertSQL & "TaxRateAdd,"
        GetInsertSQL = GetInsertSQL & "ChkCondition,"
        GetInsertSQL = GetInsertSQL & "GoodsNote"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strGoodsIndex) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strGoodsNameC) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strGoodsNameE) & "',"
        GetInsertSQL = GetInsertSQL & cTaxRateNor & ","
        GetInsertSQL = GetInsertSQL & cTaxRateSpe & ","
        GetInsertSQL = GetInsertSQL & cTaxRateAdd & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strChkCondition) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strGoodsNote) & "'"
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' This is also the shared reset used by the constructor, a failed load and a successful
    ''' delete. It leaves strErrorMsg untouched.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_BLANK
        strGoodsIndex = ""
        strGoodsNameC = ""
        strGoodsNameE = ""
        cTaxRateNor = 0
        cTaxRateSpe = 0
        cTaxRateAdd = 0
        strChkCondition = ""
        strGoodsNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only RESTORED moves to CHANGED. NEW_BLANK stays as it is, so editing a new object still
    ''' leads to an insert, and CHANGED and DELETED are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '设置对象状态
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NEW_BLANK
            Case CalvoBex.SysConst.SysObjStatusConstants.CHANGED
                'nothing to do
            Case CalvoBex.SysConst.SysObjStatusConstants.RESTORED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.DELETED
                'nothing to do
        End Select
    End Sub

End Class
