' Holds one SvcOrderPort row in memory as twenty string fields and an integer key, and reads,
' inserts, updates or deletes it through the G_objService connection. A caller creates the object,
' passes a connected server to SetService, then calls LoadFromDB, CopyFromDB, SaveToDB or Delete,
' which return False on failure and usually leave text in ErrorMessage. lObjStatus links these
' calls: loading sets Normal, a real change through a property turns Normal into Changed, clearing
' and copying set New, and SaveToDB chooses INSERT, UPDATE or no write from it. GetInsertSQL and
' GetUpdateSQL build the SQL by concatenating quoted, formatted values.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderPort
	Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Changed updates, Normal writes nothing, and any other value is
    ''' refused. Only ChangeObjStatus, the ObjStatus setter and the load, save, copy, delete and
    ''' clear paths change it.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    '上一次的错误信息
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of the row this object stands for, with -1 meaning no row yet. LoadFromDB sets it on
    ''' success, an insert in SaveToDB replaces it with the returned key, and ClearData and
    ''' CopyFromDB put it back to -1. It is also the WHERE value of the UPDATE.
    ''' </summary>
    Dim lOrderPortID As Integer
    ''' <summary>
    ''' These string fields map one-to-one to table columns of the same name. Each is read in
    ''' LoadDataFromDB, written in GetInsertSQL and GetUpdateSQL, and blanked in ClearData, so a new
    ''' column has to be added in all four places and given a property.
    ''' </summary>
    Dim strLoadingPortNo As String
    Dim strDeliveryPortNo As String
    Dim strCargoSource As String
    Dim strDestination As String
    Dim strPortRegion As String
    Dim strPreCarriage As String
    Dim strLoadingPortName As String
    Dim strDeliveryPortName As String
    Dim strMiddlePortNo As String
    Dim strMiddlePortName As String
    Dim strPortRegionNo As String
    Dim strLoadProvinceNo As String
    Dim strLoadCityNo As String
    Dim strLoadAreaNo As String
    Dim strDestProvinceNo As String
    Dim strDestCityNo As String
    Dim strDestAreaNo As String
    Dim strOrderLoadingPortNo As String
    Dim strOrderDeliveryPortNo As String
    Dim strOrderMiddlePortNo As String

    ''' <summary>
    '''     '由于COM合同的限制，构造函数不能带有参数,故初始化方式为，调用完构造函数后
    '''     '用SetService来初始化G_objService，Dim A as new SvcOrderPort
    '''     'A.SetService(Ser)；再用A.LoadFromDB(id)得到对象
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        '默认的对象新建时的值
        SetDefaultNew()
    End Sub

    '服务器函数,设置用的SysServer
    '在调用[New]后必须用[SetService]设置[G_objService]
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The server is kept only when DB_IsConnect is True. Otherwise False is returned and
        ' G_objService keeps whatever it held before, so a caller that ignores the result can be
        ' left without a usable connection for the database methods.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning here skips ChangeObjStatus, so it can force a state. For example, setting
            ' New on a loaded object makes the next SaveToDB insert a second row instead of
            ' updating the loaded one.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '上一次的错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '口岸标识
    Public Property OrderPortID() As Integer
        Get
            Return lOrderPortID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the string properties, this setter leaves lObjStatus alone. On a Changed
            ' object the next UPDATE targets whatever ID was set here, and on a Normal object
            ' nothing is written.
            lOrderPortID = Value
        End Set
    End Property

    '起运口岸
    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            ' Each string setter returns early when the value is equal, so re-assigning the loaded
            ' value keeps a Normal object Normal and SaveToDB skips the write. Only a real change
            ' reaches ChangeObjStatus.
            If strLoadingPortNo = Value Then Exit Property
            strLoadingPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '到达口岸
    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo = Value Then Exit Property
            strDeliveryPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '货源地
    Public Property CargoSource() As String
        Get
            Return strCargoSource
        End Get
        Set(ByVal Value As String)
            If strCargoSource = Value Then Exit Property
            strCargoSource = Value
            ChangeObjStatus()
        End Set
    End Property

    '目的地
    Public Property Destination() As String
        Get
            Return strDestination
        End Get
        Set(ByVal Value As String)
            If strDestination = Value Then Exit Property
            strDestination = Value
            ChangeObjStatus()
        End Set
    End Property

    '所属地区
    Public Property PortRegion() As String
        Get
            Return strPortRegion
        End Get
        Set(ByVal Value As String)
            If strPortRegion = Value Then Exit Property
            strPortRegion = Value
            ChangeObjStatus()
        End Set
    End Property

    '前段运输
    Public Property PreCarriage() As String
        Get
            Return strPreCarriage
        End Get
        Set(ByVal Value As String)
            If strPreCarriage = Value Then Exit Property
            strPreCarriage = Value
            ChangeObjStatus()
        End Set
    End Property

    '起运口岸名称
    Public Property LoadingPortName() As String
        Get
            Return strLoadingPortName
        End Get
        Set(ByVal Value As String)
            If strLoadingPortName = Value Then Exit Property
            strLoadingPortName = Value
            ChangeObjStatus()
        End Set
    End Property

    '到达口岸名称
    Public Property DeliveryPortName() As String
        Get
            Return strDeliveryPortName
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortName = Value Then Exit Property
            strDeliveryPortName = Value
            ChangeObjStatus()
        End Set
    End Property

    '中转口岸
    Public Property MiddlePortNo() As String
        Get
            Return strMiddlePortNo
        End Get
        Set(ByVal Value As String)
            If strMiddlePortNo = Value Then Exit Property
            strMiddlePortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '中转口岸名称
    Public Property MiddlePortName() As String
        Get
            Return strMiddlePortName
        End Get
        Set(ByVal Value As String)
            If strMiddlePortName = Value Then Exit Property
            strMiddlePortName = Value
            ChangeObjStatus()
        End Set
    End Property

    '所属地区编号
    Public Property PortRegionNo() As String
        Get
            Return strPortRegionNo
        End Get
        Set(ByVal Value As String)
            If strPortRegionNo = Value Then Exit Property
            strPortRegionNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '货源省份编号
    Public Property LoadProvinceNo() As String
        Get
            Return strLoadProvinceNo
        End Get
        Set(ByVal Value As String)
            If strLoadProvinceNo = Value Then Exit Property
            strLoadProvinceNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '货源城市编号
    Public Property LoadCityNo() As String
        Get
            Return strLoadCityNo
        End Get
        Set(ByVal Value As String)
            If strLoadCityNo = Value Then Exit Property
            strLoadCityNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '货源县区编号
    Public Property LoadAreaNo() As String
        Get
            Return strLoadAreaNo
        End Get
        Set(ByVal Value As String)
            If strLoadAreaNo = Value Then Exit Property
            strLoadAreaNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '目的地省份编号
    Public Property DestProvinceNo() As String
        Get
            Return strDestProvinceNo
        End Get
        Set(ByVal Value As String)
            If strDestProvinceNo = Value Then Exit Property
            strDestProvinceNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '目的地城市编号
    Public Property DestCityNo() As String
        Get
            Return strDestCityNo
        End Get
        Set(ByVal Value As String)
            If strDestCityNo = Value Then Exit Property
            strDestCityNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '目的地县区编号
    Public Property DestAreaNo() As String
        Get
            Return strDestAreaNo
        End Get
        Set(ByVal Value As String)
            If strDestAreaNo = Value Then Exit Property
            strDestAreaNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '起始口岸编号
    Public Property OrderLoadingPortNo() As String
        Get
            Return strOrderLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strOrderLoadingPortNo = Value Then Exit Property
            strOrderLoadingPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '结束口岸编号
    Public Property OrderDeliveryPortNo() As String
        Get
            Return strOrderDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strOrderDeliveryPortNo = Value Then Exit Property
            strOrderDeliveryPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '中转口岸编号
    Public Property OrderMiddlePortNo() As String
        Get
            Return strOrderMiddlePortNo
        End Get
        Set(ByVal Value As String)
            If strOrderMiddlePortNo = Value Then Exit Property
            strOrderMiddlePortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '从数据库调入
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LoadERR
        ' A negative argument, including the default -1, means the current key is reloaded, and
        ' zero is accepted as a key. After ClearData that key is also -1, so LoadFromDB() on a
        ' fresh object returns False at the next check without touching strErrorMsg or the fields.
        If lKey < 0 Then
            lKey = lOrderPortID
        End If
        If lKey < 0 Then Return False
        Dim bResult As Boolean = False
        ' If the row is missing or the read fails, LoadDataFromDB returns False and control joins
        ' the error path below.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lOrderPortID = lKey
                bResult = True
            Else
                GoTo LoadERR
            End If
        Else
            '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo LoadERR
        End If
        ' Status is set only after a successful read. LoadDataFromDB writes the fields directly
        ' and never changes lObjStatus, so this line is what marks the data as matching the row.
        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
        Return bResult
LoadERR:
        '恢复初始化的OBJECT
        Call ClearData(False)
        ' The runtime error text, if any, is appended rather than assigned, so messages from
        ' earlier failures stay at the front of ErrorMessage.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '对象复制,先CopyFrom,再设定Key,最后SavaToDB
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Key defaulting works as in LoadFromDB: a negative key falls back to lOrderPortID, and
        ' False is returned if that is negative too.
        If lKey < 0 Then lKey = lOrderPortID
        If lKey < 0 Then Return False
        ' Shortcut: when the key is the record already loaded and nothing is pending, the fields
        ' in memory are reused without another read. As on the reload path, the ID is dropped and
        ' the status flips to New, so the next SaveToDB inserts a copy.
        If lKey = lOrderPortID And lObjStatus = SysObjStatusConstants.SysObjStatusNormal Then
            lOrderPortID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        ' Reached when the key differs from the loaded one or the object is not Normal. A Changed
        ' object is reloaded from the table: with row 7 loaded and DestCityNo edited,
        ' CopyFromDB(7) reads row 7 again and the edit is gone. A failed load also leaves the
        ' object cleared.
        Dim bOK As Boolean
        bOK = LoadFromDB(lKey)
        If bOK = False Then
            Return False
        End If
        ' Dropping the key and setting New turns the loaded data into an unsaved copy, which
        ' SaveToDB will insert before storing the new key.
        lOrderPortID = -1
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        Return True
    End Function

    '保存到数据库
    Public Function SaveToDB() As Boolean
        On Error GoTo SaveERR
        Dim bResult As Boolean
        ' The branch is chosen by lObjStatus. The status returns to Normal only after the database
        ' reports success, so after a failed save the state is unchanged and the same save can be
        ' tried again.
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            Select Case lObjStatus
                    '新增状态
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' OrderPortID is not among the INSERT columns, and the new key comes back from
                    ' DB_GetInsertID. The returned value is stored even when it is zero or
                    ' negative, and in that case the save is reported as failed.
                    lOrderPortID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderPortID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveERR
                    End If
                    '更新状态
                Case SysObjStatusConstants.SysObjStatusChanged
                    ' The UPDATE writes all twenty columns, not only the changed ones, to the row
                    ' named by lOrderPortID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveERR
                    End If
                    '数据正常状态,不用保存
                Case SysObjStatusConstants.SysObjStatusNormal
                    ' Normal means memory matches the row as last loaded or saved, so True is
                    ' returned and no SQL is sent.
                    bResult = True
                ' Any other status, such as NoData, is rejected with a message.
                Case Else
                    '其他状态为错误
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveERR
            End Select
        Else
            '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo SaveERR
        End If
        Return bResult
SaveERR:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '删除数据库的数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo DeleteERR
        If lKey < 0 Then
            lKey = lOrderPortID
        End If
        Dim bResult As Boolean
        ' Unlike the other failure paths, this one assigns the message instead of appending to it
        ' and returns without passing through the error handler.
        If lKey < 0 Then
            bResult = False
            strErrorMsg = "请输入编号!"
            Return bResult
        End If
        ' The row is read into this object's fields before deleting, which confirms it exists but
        ' overwrites what the object held. An object holding row 7 that calls Delete(5) loads row
        ' 5 over its fields, deletes row 5 and then clears itself, so row 7's data is gone. A
        ' failed read replaces strErrorMsg, discarding any text LoadDataFromDB appended.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' lKey is an Integer that has already passed the negative check, so the concatenated
            ' SQL contains only digits after the equals sign.
            strSQL = "Delete From SvcOrderPort Where OrderPortID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteERR
            End If
            ' After a successful DELETE, control falls through to ClearData, which resets the key
            ' to -1 and the status to New. On failure the handler returns False without clearing,
            ' so the fields from the pre-delete read remain.
            bResult = True
        Else
            '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteERR
        End If

        '清空数据
        Call ClearData(False)
        Return bResult
DeleteERR:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '从数据库调入
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LoadERR
        Dim bResult As Boolean
        Dim rsTmp As Recordset
        ' The select uses the integer key directly. An empty result closes the recordset and
        ' returns False with no message set, which callers treat as a failure.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderPort Where OrderPortID= " & lKey, False)
        '找到没有?
        If rsTmp.EOF = True Then
            bResult = False
            rsTmp.Close()
            Return bResult
        Else
            bResult = True
        End If
        ' Fields are assigned directly rather than through the properties, so loading never
        ' triggers ChangeObjStatus, and each value passes through SB_MyTrim first. lOrderPortID is
        ' left for the caller to set. If a read fails part-way, the fields already assigned keep
        ' their new values.
        strLoadingPortNo = G_objService.SB_MyTrim(rsTmp.Fields("LoadingPortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DeliveryPortNo").Value)
        strCargoSource = G_objService.SB_MyTrim(rsTmp.Fields("CargoSource").Value)
        strDestination = G_objService.SB_MyTrim(rsTmp.Fields("Destination").Value)
        strPortRegion = G_objService.SB_MyTrim(rsTmp.Fields("PortRegion").Value)
        strPreCarriage = G_objService.SB_MyTrim(rsTmp.Fields("PreCarriage").Value)
        strLoadingPortName = G_objService.SB_MyTrim(rsTmp.Fields("LoadingPortName").Value)
        strDeliveryPortName = G_objService.SB_MyTrim(rsTmp.Fields("DeliveryPortName").Value)
        strMiddlePortNo = G_objService.SB_MyTrim(rsTmp.Fields("MiddlePortNo").Value)
        strMiddlePortName = G_objService.SB_MyTrim(rsTmp.Fields("MiddlePortName").Value)
        strPortRegionNo = G_objService.SB_MyTrim(rsTmp.Fields("PortRegionNo").Value)
        strLoadProvinceNo = G_objService.SB_MyTrim(rsTmp.Fields("LoadProvinceNo").Value)
        strLoadCityNo = G_objService.SB_MyTrim(rsTmp.Fields("LoadCityNo").Value)
        strLoadAreaNo = G_objService.SB_MyTrim(rsTmp.Fields("LoadAreaNo").Value)
        strDestProvinceNo = G_objService.SB_MyTrim(rsTmp.Fields("DestProvinceNo").Value)
        strDestCityNo = G_objService.SB_MyTrim(rsTmp.Fields("DestCityNo").Value)
        strDestAreaNo = G_objService.SB_MyTrim(rsTmp.Fields("DestAreaNo").Value)
        strOrderLoadingPortNo = G_objService.SB_MyTrim(rsTmp.Fields("OrderLoadingPortNo").Value)
        strOrderDeliveryPortNo = G_objService.SB_MyTrim(rsTmp.Fields("OrderDeliveryPortNo").Value)
        strOrderMiddlePortNo = G_objService.SB_MyTrim(rsTmp.Fields("OrderMiddlePortNo").Value)
        rsTmp.Close()
        Return bResult
LoadERR:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsTmp is still Nothing if DB_ExecSelectSQL itself failed, and it may already be closed,
        ' so both cases are checked before Close is called.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        Return False
    End Function

    '生成更新记录的SQL语句
    Private Function GetUpdateSQL() As String
        Dim strResult As String
        ' Every value goes through SB_FormatSQLString and is then wrapped in the quote constant,
        ' so even an empty result is written as '' rather than NULL. Only the last SET clause has
        ' no trailing comma, so a column added after it needs a comma added here.
        Const Q = "'"
        strResult = "Update SvcOrderPort Set "
        strResult = strResult & "LoadingPortNo =" & Q & G_objService.SB_FormatSQLString(strLoadingPortNo) & Q & ","
        strResult = strResult & "DeliveryPortNo =" & Q & G_objService.SB_FormatSQLString(strDeliveryPortNo) & Q & ","
        strResult = strResult & "CargoSource =" & Q & G_objService.SB_FormatSQLString(strCargoSource) & Q & ","
        strResult = strResult & "Destination =" & Q & G_objService.SB_FormatSQLString(strDestination) & Q & ","
        strResult = strResult & "PortRegion =" & Q & G_objService.SB_FormatSQLString(strPortRegion) & Q & ","
        strResult = strResult & "PreCarriage =" & Q & G_objService.SB_FormatSQLString(strPreCarriage) & Q & ","
        strResult = strResult & "LoadingPortName =" & Q & G_objService.SB_FormatSQLString(strLoadingPortName) & Q & ","
        strResult = strResult & "DeliveryPortName =" & Q & G_objService.SB_FormatSQLString(strDeliveryPortName) & Q & ","
        strResult = strResult & "MiddlePortNo =" & Q & G_objService.SB_FormatSQLString(strMiddlePortNo) & Q & ","
        strResult = strResult & "MiddlePortName =" & Q & G_objService.SB_FormatSQLString(strMiddlePortName) & Q & ","
        strResult = strResult & "PortRegionNo =" & Q & G_objService.SB_FormatSQLString(strPortRegionNo) & Q & ","
        strResult = strResult & "LoadProvinceNo =" & Q & G_objService.SB_FormatSQLString(strLoadProvinceNo) & Q & ","
        strResult = strResult & "LoadCityNo =" & Q & G_objService.SB_FormatSQLString(strLoadCityNo) & Q & ","
        strResult = strResult & "LoadAreaNo =" & Q & G_objService.SB_FormatSQLString(strLoadAreaNo) & Q & ","
        strResult = strResult & "DestProvinceNo =" & Q & G_objService.SB_FormatSQLString(strDestProvinceNo) & Q & ","
        strResult = strResult & "DestCityNo =" & Q & G_objService.SB_FormatSQLString(strDestCityNo) & Q & ","
        strResult = strResult & "DestAreaNo =" & Q & G_objService.SB_FormatSQLString(strDestAreaNo) & Q & ","
        strResult = strResult & "OrderLoadingPortNo =" & Q & G_objService.SB_FormatSQLString(strOrderLoadingPortNo) & Q & ","
        strResult = strResult & "OrderDeliveryPortNo =" & Q & G_objService.SB_FormatSQLString(strOrderDeliveryPortNo) & Q & ","
        strResult = strResult & "OrderMiddlePortNo =" & Q & G_objService.SB_FormatSQLString(strOrderMiddlePortNo) & Q
        ' The WHERE clause uses lOrderPortID as held in memory, so whatever the OrderPortID
        ' property last set decides which row is updated.
        strResult = strResult & " Where OrderPortID =" & lOrderPortID
        Return strResult
    End Function

    '生成插入记录的SQL语句
    Private Function GetInsertSQL() As String
        Dim strResult As String
        Const Q = "'"
        ' The column list and the value list must stay in the same order, twenty entries each, or
        ' values are stored in the wrong columns. OrderPortID is left out of both.
        strResult = "Insert Into SvcOrderPort ("
        strResult = strResult & "LoadingPortNo,"
        strResult = strResult & "DeliveryPortNo,"
        strResult = strResult & "CargoSource,"
        strResult = strResult & "Destination,"
        strResult = strResult & "PortRegion,"
        strResult = strResult & "PreCarriage,"
        strResult = strResult & "LoadingPortName,"
        strResult = strResult & "DeliveryPortName,"
        strResult = strResult & "MiddlePortNo,"
        strResult = strResult & "MiddlePortName,"
        strResult = strResult & "PortRegionNo,"
        strResult = strResult & "LoadProvinceNo,"
        strResult = strResult & "LoadCityNo,"
        strResult = strResult & "LoadAreaNo,"
        strResult = strResult & "DestProvinceNo,"
        strResult = strResult & "DestCityNo,"
        strResult = strResult & "DestAreaNo,"
        strResult = strResult & "OrderLoadingPortNo,"
        strResult = strResult & "OrderDeliveryPortNo,"
        strResult = strResult & "OrderMiddlePortNo"
        ' Values follow in exactly the column order above, each formatted and quoted the same way
        ' as in GetUpdateSQL.
        strResult = strResult & ") Values("
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strLoadingPortNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strDeliveryPortNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strCargoSource) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strDestination) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strPortRegion) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strPreCarriage) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strLoadingPortName) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strDeliveryPortName) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strMiddlePortNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strMiddlePortName) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strPortRegionNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strLoadProvinceNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strLoadCityNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strLoadAreaNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strDestProvinceNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strDestCityNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strDestAreaNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strOrderLoadingPortNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strOrderDeliveryPortNo) & Q & ","
        strResult = strResult & Q & G_objService.SB_FormatSQLString(strOrderMiddlePortNo) & Q
        strResult = strResult & ")"
        Return strResult
    End Function

    '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Because this is public, any caller can discard the object's data. Afterwards the key is
        ' -1 and the status is New, so calls that default their key fail and SaveToDB would insert
        ' empty strings in every column.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lOrderPortID = -1
        strLoadingPortNo = ""
        strDeliveryPortNo = ""
        strCargoSource = ""
        strDestination = ""
        strPortRegion = ""
        strPreCarriage = ""
        strLoadingPortName = ""
        strDeliveryPortName = ""
        strMiddlePortNo = ""
        strMiddlePortName = ""
        strPortRegionNo = ""
        strLoadProvinceNo = ""
        strLoadCityNo = ""
        strLoadAreaNo = ""
        strDestProvinceNo = ""
        strDestCityNo = ""
        strDestAreaNo = ""
        strOrderLoadingPortNo = ""
        strOrderDeliveryPortNo = ""
        strOrderMiddlePortNo = ""
    End Sub

    '设定默认的NEW对象数据
    Private Sub SetDefaultNew()
        ' The constructor calls this, so a fresh object starts as New with key -1 and empty
        ' strings, ready for SetService and then LoadFromDB.
        ClearData(False)
    End Sub

    '进行对象状态转换
    Private Sub ChangeObjStatus()
        ' Called by every string setter after a real change. Only Normal moves, to Changed. New
        ' stays New so the first save still inserts, and NoData stays NoData so SaveToDB keeps
        ' refusing it.
        Select Case lObjStatus
            '新建状态数据变化状态不变
            Case SysObjStatusConstants.SysObjStatusNew
            '变化状态数据变化状态不变
            Case SysObjStatusConstants.SysObjStatusChanged
            '正常状态,作状态变换
            Case SysObjStatusConstants.SysObjStatusNormal
                ' For example, LoadFromDB leaves the object Normal. Setting LoadCityNo to a new
                ' value lands here and marks it Changed, so SaveToDB sends an UPDATE and then sets
                ' Normal again.
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            '空对象不应该有数据变化
            Case SysObjStatusConstants.SysObjStatusNoData
        End Select

    End Sub

End Class
