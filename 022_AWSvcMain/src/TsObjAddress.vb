' Holds one row of the TsObjAddress table in memory and moves it to and from the database through
' the server object in G_objService. Each private field mirrors one column, and every property
' setter except ObjStatus and ObjAddressID moves an Old object to Change when the value really
' differs. lObjStatus then decides what SaveToDB does: New inserts and adopts the key handed back,
' Change updates the row named by ObjAddressID, Old writes nothing. LoadFromDB fills the fields
' through LoadDataFromDB and marks the object Old; CopyFromDB does the same and then resets it to
' New with ID -1; Delete removes the row and clears the object. SetService has to store a
' connected server first, because every database method asks G_objService whether it is connected
' before building any SQL.
Option Explicit On 

Imports ADODB

Imports CalvoBex.SysConst

Public Class TsObjAddress
    Inherits CalvoBex.SysBaseCargo
    '** 对象状态
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure text is appended here and nothing in this class resets it, so after several failures
    ''' it holds the messages of all of them in order.
    ''' </summary>
    Private strErrorMsg As String
    '** 数据库字段
    Private lObjAddressID As Integer
    Private strObjectNo As String
    Private strDeliverAddress As String
    ''' <summary>
    ''' After ClearData both date fields hold 1900-01-01 as their empty value. That value is written
    ''' as-is into INSERT and UPDATE statements like any other date.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strLatestPersonNo As String
    Private dtLatestDate As Date
    Private lValidFlag As Integer
    Private strAddressNote As String
    Private strAddressTel As String
    Private strAddressMobile As String
    Private strAddressName As String
    Private strAddressContact As String
    Private strCityNo As String
    Private strProvinceNo As String
    Private strAreaNo As String
    Private strRemberCode As String
    Private strAddressDesc As String
    Private lAddressType As Integer
    Private lUseType As Integer
    Private lOrderIdx As Integer
    Private lShareType As Integer
    Private strCargoName As String
    Private strCargoNature As String
    Private lDangerDocIndex As Integer
    Private strUNCode As String
    Private strHandleNote As String
    Private strTimeNote As String
    Private strSafeNote As String
    Private strTruckNote As String
    Private strJobNote As String
    Private strWorkNote As String
    Private strCustomNote As String
    Private strCheckNote As String
    Private strLinerNote As String
    Private strWorkTime As String
    Private strOtherNote As String

    Private strCusServiceNo As String
    Private strCusServiceTel As String
    Private strArgPrnNo As String
    Private strArgTel As String

    Public Sub New()
        ' Routing through ClearData makes a fresh object start as New with ID -1, empty strings,
        ' zero integers and 1900-01-01 dates, so saving it straight away inserts a blank row.
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only if it reports an open connection. On False, G_objService keeps
    ''' whatever value it had before, and every later database call goes through that value.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        '!!! 获取服务器管理对象，不检查
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function


    '*** 属性定义
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)

            ' Assigns directly without calling ChangeObjStatus, so a caller can force any state.
            ' For example, setting sysOld on an edited object makes the next SaveToDB write
            ' nothing, and setting sysCopy makes SaveToDB fail.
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

    Public Property ObjAddressID() As Integer
        Get
            ObjAddressID = lObjAddressID
        End Get
        Set(ByVal Value As Integer)
            ' Neither compares nor marks the object changed. On an Old object a new ID alone saves
            ' nothing. On a Change object, setting 57 makes the next update target row 57. On a
            ' New object the value is overwritten by the insert.
            lObjAddressID = Value
        End Set
    End Property

    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            ' Every setter from here down follows this pattern. Example: on an Old object with
            ' ObjectNo "A", setting "A" leaves it Old and a later save writes nothing, while
            ' setting "B" stores it and ChangeObjStatus turns Old into Change.
            If strObjectNo <> Value Then
                strObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliverAddress() As String
        Get
            DeliverAddress = strDeliverAddress
        End Get
        Set(ByVal Value As String)

            If strDeliverAddress <> Value Then
                strDeliverAddress = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date setters compare the full Date value, so a value that differs only in its time
            ' part still counts as a change and marks an Old object Change.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)

            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property AddressNote() As String
        Get
            AddressNote = strAddressNote
        End Get
        Set(ByVal Value As String)

            If strAddressNote <> Value Then
                strAddressNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property AddressTel() As String
        Get
            AddressTel = strAddressTel
        End Get
        Set(ByVal Value As String)

            If strAddressTel <> Value Then
                strAddressTel = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property AddressMobile() As String
        Get
            AddressMobile = strAddressMobile
        End Get
        Set(ByVal Value As String)

            If strAddressMobile <> Value Then
                strAddressMobile = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property AddressName() As String
        Get
            AddressName = strAddressName
        End Get
        Set(ByVal Value As String)

            If strAddressName <> Value Then
                strAddressName = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property AddressContact() As String
        Get
            AddressContact = strAddressContact
        End Get
        Set(ByVal Value As String)

            If strAddressContact <> Value Then
                strAddressContact = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CityNo() As String
        Get
            CityNo = strCityNo
        End Get
        Set(ByVal Value As String)
            If strCityNo <> Value Then
                strCityNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProvinceNo() As String
        Get
            ProvinceNo = strProvinceNo
        End Get
        Set(ByVal Value As String)
            If strProvinceNo <> Value Then
                strProvinceNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AreaNo() As String
        Get
            AreaNo = strAreaNo
        End Get
        Set(ByVal Value As String)
            If strAreaNo <> Value Then
                strAreaNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AddressDesc() As String
        Get
            AddressDesc = strAddressDesc
        End Get
        Set(ByVal Value As String)
            If strAddressDesc <> Value Then
                strAddressDesc = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ShareType() As Integer
        Get
            ShareType = lShareType
        End Get
        Set(ByVal Value As Integer)

            If lShareType <> Value Then
                lShareType = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal Value As String)

            If strCargoName <> Value Then
                strCargoName = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CargoNature() As String
        Get
            CargoNature = strCargoNature
        End Get
        Set(ByVal Value As String)

            If strCargoNature <> Value Then
                strCargoNature = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property DangerDocIndex() As Integer
        Get
            DangerDocIndex = lDangerDocIndex
        End Get
        Set(ByVal Value As Integer)

            If lDangerDocIndex <> Value Then
                lDangerDocIndex = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property UNCode() As String
        Get
            UNCode = strUNCode
        End Get
        Set(ByVal Value As String)

            If strUNCode <> Value Then
                strUNCode = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HandleNote() As String
        Get
            HandleNote = strHandleNote
        End Get
        Set(ByVal Value As String)

            If strHandleNote <> Value Then
                strHandleNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TimeNote() As String
        Get
            TimeNote = strTimeNote
        End Get
        Set(ByVal Value As String)

            If strTimeNote <> Value Then
                strTimeNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property SafeNote() As String
        Get
            SafeNote = strSafeNote
        End Get
        Set(ByVal Value As String)

            If strSafeNote <> Value Then
                strSafeNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TruckNote() As String
        Get
            TruckNote = strTruckNote
        End Get
        Set(ByVal Value As String)

            If strTruckNote <> Value Then
                strTruckNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property


    Public Property JobNote() As String
        Get
            JobNote = strJobNote
        End Get
        Set(ByVal Value As String)

            If strJobNote <> Value Then
                strJobNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property


    Public Property WorkNote() As String
        Get
            WorkNote = strWorkNote
        End Get
        Set(ByVal Value As String)

            If strWorkNote <> Value Then
                strWorkNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property


    Public Property CustomNote() As String
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal Value As String)

            If strCustomNote <> Value Then
                strCustomNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property


    Public Property CheckNote() As String
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal Value As String)

            If strCheckNote <> Value Then
                strCheckNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property


    Public Property LinerNote() As String
        Get
            LinerNote = strLinerNote
        End Get
        Set(ByVal Value As String)

            If strLinerNote <> Value Then
                strLinerNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property


    Public Property WorkTime() As String
        Get
            WorkTime = strWorkTime
        End Get
        Set(ByVal Value As String)

            If strWorkTime <> Value Then
                strWorkTime = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OtherNote() As String
        Get
            OtherNote = strOtherNote
        End Get
        Set(ByVal Value As String)

            If strOtherNote <> Value Then
                strOtherNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CusServiceNo() As String
        Get
            CusServiceNo = strCusServiceNo
        End Get
        Set(ByVal Value As String)

            If strCusServiceNo <> Value Then
                strCusServiceNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CusServiceTel() As String
        Get
            CusServiceTel = strCusServiceTel
        End Get
        Set(ByVal Value As String)

            If strCusServiceTel <> Value Then
                strCusServiceTel = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ArgPrnNo() As String
        Get
            ArgPrnNo = strArgPrnNo
        End Get
        Set(ByVal Value As String)

            If strArgPrnNo <> Value Then
                strArgPrnNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ArgTel() As String
        Get
            ArgTel = strArgTel
        End Get
        Set(ByVal Value As String)

            If strArgTel <> Value Then
                strArgTel = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property AddressType() As Integer
        Get
            AddressType = lAddressType
        End Get
        Set(ByVal Value As Integer)
            If lAddressType <> Value Then
                lAddressType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseType() As Integer
        Get
            UseType = lUseType
        End Get
        Set(ByVal Value As Integer)
            If lUseType <> Value Then
                lUseType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '*** 主要函数
    '功能：从数据库读数据，确定对象状态为Old
    '参数：lKey -- 主键
    '返回：成功，返回TRUE; 失败，返回FALSE
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '支持直接用主健读取，可省略选择主健步骤 
        On Error GoTo Err_Rtn

        ' With the default argument of -1, the current ObjAddressID is used. If that is also
        ' negative (a New object), the function returns False below without touching the data or
        ' the error text.
        If lKey < 0 Then lKey = lObjAddressID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        '!!! 读取数据 
        LoadFromDB = False    '初始化函数状态
        ' Only a connected server is queried. The not-connected branch sets a message and falls
        ' into the same cleanup as a failed read.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills every column field but never the key. The key is copied in only
            ' after it succeeds, and the status becomes Old just after this block.
            If Me.LoadDataFromDB(lKey) Then
                lObjAddressID = lKey
                LoadFromDB = True
            Else
                ' A key with no matching row comes back False from LoadDataFromDB and is handled
                ' like an error. The object is then cleared, so a failed load does not leave the
                ' earlier data in place.
                GoTo Err_Rtn
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err_Rtn
        End If

        '!!! 设置对象状态，返回对象状态 
        lObjStatus = SysObjStatusConstants.sysOld

        Exit Function

' Every failure path ends here. ClearData wipes all fields, sets the ID to -1 and the status to
' New, and the return value stays False.
Err_Rtn:

        '!!! 清除对象数据并设置默认对象状态
        Call ClearData()
        ' ErrorToString() with no argument describes the current Err state. When the jump came
        ' from a GoTo rather than a raised error, that state may still hold an earlier error or
        ' none.
        strErrorMsg = strErrorMsg & ErrorToString()

        Exit Function
    End Function

    '*** 主要函数
    '功能：从数据库读数据，确定对象状态为Copy 
    '参数：lKey -- 主键
    '返回：成功，返回TRUE; 失败，返回FALSE
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '支持直接用主健读取，可省略选择主健步骤 
        If lKey < 0 Then lKey = lObjAddressID
        ' No database access happens here when there is no usable key. The return is False, and
        ' the fields and error text stay as they were.
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' Shortcut: the data already held is that row unchanged, so it is not read again. Flipping
        ' to New makes the next save insert a copy. The old ID is dropped to -1 until SaveToDB
        ' sets the new one.
        If lKey = lObjAddressID And lObjStatus = SysObjStatusConstants.sysOld Then
            lObjAddressID = -1
            lObjStatus = SysObjStatusConstants.sysNew
            CopyFromDB = True
        Else
            '!!! 读取数据 
            CopyFromDB = False    '初始化函数状态

            ' Reached when the key differs from the one held or the object is not Old. For
            ' example, a Change object with ID 57 is reloaded from row 57, which discards its
            ' unsaved edits before it becomes a New copy. If the load fails, LoadFromDB has
            ' already cleared the object and False is returned.
            If LoadFromDB(lKey) Then
                lObjAddressID = -1
                lObjStatus = SysObjStatusConstants.sysNew
                CopyFromDB = True
            End If
        End If

    End Function

    '*** 主要函数 
    '功能：保存对象到数据库，含插入（New/Copy）和更新（Old）两种方式,或修复

    '参数：无
    '返回：成功，返回TRUE; 失败，返回FALSE
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Public Function SaveToDB() As Boolean
        On Error GoTo Err_Rtn
        Dim strSql As String

        '检查对象状态 
        If G_objService.DB_IsConnect() Then

            ' Each state produces at most one statement. Copy, and any other value besides New,
            ' Change and Old, falls to Case Else and fails.
            Select Case lObjStatus

                Case SysObjStatusConstants.sysNew
                    strSql = GetInsertSQL()
                    ' The key comes only from DB_GetInsertID, because the INSERT column list
                    ' leaves out ObjAddressID. lObjAddressID takes the returned value even when it
                    ' is not positive.
                    lObjAddressID = G_objService.DB_GetInsertID(strSql, False)
                    ' Only a positive key counts as a successful insert. Only then does the object
                    ' become Old, so an immediate second SaveToDB writes nothing.
                    If lObjAddressID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysOld
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo Err_Rtn
                    End If

                Case SysObjStatusConstants.sysChange
                    ' The UPDATE rewrites every column, not just the edited ones, and identifies
                    ' the row by the current lObjAddressID.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        ' Back to Old so repeated saves without further edits do not issue the
                        ' UPDATE again.
                        lObjStatus = SysObjStatusConstants.sysOld
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Err_Rtn
                    End If

                ' An unedited loaded object needs no statement. True is returned without any
                ' database call, but only after the connection check above has passed.
                Case SysObjStatusConstants.sysOld
                    SaveToDB = True
                    Exit Function

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Err_Rtn

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err_Rtn
        End If

        Exit Function
Err_Rtn:
        ' Failures keep the function's default return of False. The status is not changed, so a
        ' failed New or Change object can be saved again.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function


    '*** 主要函数 
    '功能：删除数据库记录，置对象为New状态
    '参数：lKey -- 主键
    '返回：成功，返回TRUE; 失败，返回FALSE
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Err_Rtn
        Dim strSql As String

        '有效参数检查
        If lKey < 0 Then lKey = lObjAddressID
        ' A negative key, whether passed in or taken from a New object, gives False with a prompt
        ' message and no database call.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        '检查对象状态, 支持从Old对象删除记录，置New对象
        Delete = False
        If G_objService.DB_IsConnect() Then

            ' The key is placed into the statement as a number. When an explicit key is given, it
            ' can name a row other than the one this object holds.
            strSql = "Delete From TsObjAddress Where ObjAddressID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' The row is gone, so the object can only be written back as a new row. ClearData
                ' below also resets the status to New.
                lObjStatus = SysObjStatusConstants.sysNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Err_Rtn
            End If
            Delete = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err_Rtn
        End If

        ' Runs after any successful delete. The fields are wiped and the ID set to -1 even when
        ' the deleted key named a different row from the one loaded here.
        Call ClearData()

        Exit Function
Err_Rtn:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    '*** 私有函数
    '功能：从数据库读数据，填入数据域
    '参数：lKey -- 主键
    '返回：成功，返回TRUE; 失败，返回FALSE
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Runtime errors in the query, a missing column or a failed conversion all jump to
        ' Err_Rtn. Fields assigned before the error keep their new values, but LoadFromDB then
        ' clears them.
        On Error GoTo Err_Rtn

        Dim rs As ADODB.Recordset

        LoadDataFromDB = False    '初始化函数状态

        ' Select * is used, so every column named below must exist in the table. A missing name
        ' raises an error while reading the Fields collection.
        rs = G_objService.DB_ExecSelectSQL("Select * From TsObjAddress Where ObjAddressID = " & lKey, False)
        ' EOF straight after opening means no row has this key. The recordset is closed here
        ' because the normal close further down is skipped.
        If rs.EOF = True Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '!!! 读取各数据域(Old对象同时也作为Copy对象!)
        strObjectNo = G_objService.SB_MyTrim(rs.Fields("ObjectNo").Value)
        strDeliverAddress = G_objService.SB_MyTrim(rs.Fields("DeliverAddress").Value)
        ' Both date columns go through DB_MyDate before they are stored. Strings go through
        ' SB_MyTrim and integers through SB_MyVal.
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rs.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rs.Fields("LatestDate").Value)
        ' CInt rounds to the nearest even integer, so 2.5 becomes 2 and 3.5 becomes 4. A value
        ' outside the Integer range raises an overflow that lands in Err_Rtn.
        lValidFlag = CInt(G_objService.SB_MyVal(rs.Fields("ValidFlag").Value))
        strAddressNote = G_objService.SB_MyTrim(rs.Fields("AddressNote").Value)
        strAddressTel = G_objService.SB_MyTrim(rs.Fields("AddressTel").Value)
        strAddressMobile = G_objService.SB_MyTrim(rs.Fields("AddressMobile").Value)
        strAddressName = G_objService.SB_MyTrim(rs.Fields("AddressName").Value)
        strAddressContact = G_objService.SB_MyTrim(rs.Fields("AddressContact").Value)
        strCityNo = G_objService.SB_MyTrim(rs.Fields("CityNo").Value)
        strProvinceNo = G_objService.SB_MyTrim(rs.Fields("ProvinceNo").Value)
        strAreaNo = G_objService.SB_MyTrim(rs.Fields("AreaNo").Value)
        strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)
        strAddressDesc = G_objService.SB_MyTrim(rs.Fields("AddressDesc").Value)
        lAddressType = CInt(G_objService.SB_MyVal(rs.Fields("AddressType").Value))
        lUseType = CInt(G_objService.SB_MyVal(rs.Fields("UseType").Value))
        lOrderIdx = CInt(G_objService.SB_MyVal(rs.Fields("OrderIdx").Value))
        lShareType = CInt(G_objService.SB_MyVal(rs.Fields("ShareType").Value))
        strCargoName = G_objService.SB_MyTrim(rs.Fields("CargoName").Value)
        strCargoNature = G_objService.SB_MyTrim(rs.Fields("CargoNature").Value)
        lDangerDocIndex = CInt(G_objService.SB_MyVal(rs.Fields("DangerDocIndex").Value))
        strUNCode = G_objService.SB_MyTrim(rs.Fields("UNCode").Value)
        strHandleNote = G_objService.SB_MyTrim(rs.Fields("HandleNote").Value)
        strTimeNote = G_objService.SB_MyTrim(rs.Fields("TimeNote").Value)
        strSafeNote = G_objService.SB_MyTrim(rs.Fields("SafeNote").Value)
        strTruckNote = G_objService.SB_MyTrim(rs.Fields("TruckNote").Value)
        strJobNote = G_objService.SB_MyTrim(rs.Fields("JobNote").Value)
        strWorkNote = G_objService.SB_MyTrim(rs.Fields("WorkNote").Value)
        strCustomNote = G_objService.SB_MyTrim(rs.Fields("CustomNote").Value)
        strCheckNote = G_objService.SB_MyTrim(rs.Fields("CheckNote").Value)
        strLinerNote = G_objService.SB_MyTrim(rs.Fields("LinerNote").Value)
        strWorkTime = G_objService.SB_MyTrim(rs.Fields("WorkTime").Value)
        strOtherNote = G_objService.SB_MyTrim(rs.Fields("OtherNote").Value)

        strCusServiceNo = G_objService.SB_MyTrim(rs.Fields("CusServiceNo").Value)
        strCusServiceTel = G_objService.SB_MyTrim(rs.Fields("CusServiceTel").Value)
        strArgPrnNo = G_objService.SB_MyTrim(rs.Fields("ArgPrnNo").Value)
        strArgTel = G_objService.SB_MyTrim(rs.Fields("ArgTel").Value)
        ' Closed only on the success path. The EOF and error paths close it themselves.
        rs.Close()

        Exit Function
Err_Rtn:
        ' An error after the EOF check has already set True, so the result is forced back to False
        ' here.
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rs stays Nothing if DB_ExecSelectSQL itself failed, and it may already be closed. Both
        ' checks stop Close from raising a second error inside the handler.
        If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        Exit Function
    End Function

    '*** 私有函数
    '功能：获取更新SQL文
    '参数：无
    '返回：返回SQL文
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE statement by concatenation. Text columns are quoted after passing
        ' through SB_FormatSQLString, dates are quoted in a fixed format, and integers are written
        ' bare.
        Dim strSql As String = "Update TsObjAddress Set "

        ' Every text value goes through SB_FormatSQLString before it is wrapped in single quotes.
        ' The same is done in GetInsertSQL.
        strSql = strSql & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSql = strSql & "DeliverAddress='" & G_objService.SB_FormatSQLString(strDeliverAddress) & "',"
        ' "yyyy-MM-dd HH:mm:ss" uses a 24-hour clock, so 3 pm on 2 March 2021 is written as
        ' '2021-03-02 15:00:00', and the cleared value as '1900-01-01 00:00:00'.
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSql = strSql & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Integer fields are appended without quotes through implicit string conversion, for
        ' example ValidFlag=1.
        strSql = strSql & "ValidFlag=" & lValidFlag & ","
        strSql = strSql & "AddressNote='" & G_objService.SB_FormatSQLString(strAddressNote) & "',"
        strSql = strSql & "AddressTel='" & G_objService.SB_FormatSQLString(strAddressTel) & "',"
        strSql = strSql & "AddressMobile='" & G_objService.SB_FormatSQLString(strAddressMobile) & "',"
        strSql = strSql & "AddressName='" & G_objService.SB_FormatSQLString(strAddressName) & "',"
        strSql = strSql & "AddressContact='" & G_objService.SB_FormatSQLString(strAddressContact) & "',"
        strSql = strSql & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strSql = strSql & "ProvinceNo='" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        strSql = strSql & "AreaNo='" & G_objService.SB_FormatSQLString(strAreaNo) & "',"
        strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "AddressDesc='" & G_objService.SB_FormatSQLString(strAddressDesc) & "',"
        strSql = strSql & "AddressType=" & lAddressType & ","
        strSql = strSql & "UseType=" & lUseType & ","
        strSql = strSql & "OrderIdx=" & lOrderIdx & ","
        strSql = strSql & "ShareType=" & lShareType & ","
        strSql = strSql & "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSql = strSql & "CargoNature='" & G_objService.SB_FormatSQLString(strCargoNature) & "',"
        strSql = strSql & "DangerDocIndex=" & lDangerDocIndex & ","
        strSql = strSql & "UNCode='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSql = strSql & "HandleNote='" & G_objService.SB_FormatSQLString(strHandleNote) & "',"
        strSql = strSql & "TimeNote='" & G_objService.SB_FormatSQLString(strTimeNote) & "',"
        strSql = strSql & "SafeNote='" & G_objService.SB_FormatSQLString(strSafeNote) & "',"
        strSql = strSql & "TruckNote='" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSql = strSql & "JobNote='" & G_objService.SB_FormatSQLString(strJobNote) & "',"
        strSql = strSql & "WorkNote='" & G_objService.SB_FormatSQLString(strWorkNote) & "',"
        strSql = strSql & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSql = strSql & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSql = strSql & "LinerNote='" & G_objService.SB_FormatSQLString(strLinerNote) & "',"
        strSql = strSql & "WorkTime='" & G_objService.SB_FormatSQLString(strWorkTime) & "',"
        strSql = strSql & "OtherNote='" & G_objService.SB_FormatSQLString(strOtherNote) & "',"
        strSql = strSql & "CusServiceNo='" & G_objService.SB_FormatSQLString(strCusServiceNo) & "',"
        strSql = strSql & "CusServiceTel='" & G_objService.SB_FormatSQLString(strCusServiceTel) & "',"
        strSql = strSql & "ArgPrnNo='" & G_objService.SB_FormatSQLString(strArgPrnNo) & "',"
        ' The last SET item has no trailing comma. A new column added at the end must move that
        ' comma, and the same holds for both lists in GetInsertSQL.
        strSql = strSql & "ArgTel='" & G_objService.SB_FormatSQLString(strArgTel) & "'"

        '*** 固定的主键检索条件
        strSql = strSql & " Where ObjAddressID=" & lObjAddressID

        ' The WHERE clause added above uses lObjAddressID as it stands at save time, which the
        ' ObjAddressID setter can change without marking the object.
        GetUpdateSQL = strSql
    End Function

    '*** 私有函数
    '功能：获取插入SQL文
    '参数：无
    '返回：返回SQL文
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Private Function GetInsertSQL() As String
        ' The column list and the value list below must stay in the same order and have the same
        ' count: 40 entries each, with ObjAddressID left out.
        Dim strSql As String = "Insert Into TsObjAddress ("

        '*** 列名 （包括状态为FALSE的域也要列入，自动生成字段用缺省值代替)
        strSql = strSql & "ObjectNo,"
        ' Columns follow the SELECT read order: address and audit fields, then the type and order
        ' integers, cargo fields, notes, and the four service and Arg fields.
        strSql = strSql & "DeliverAddress,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "LatestPersonNo,"
        strSql = strSql & "LatestDate,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "AddressNote,"
        strSql = strSql & "AddressTel,"
        strSql = strSql & "AddressMobile,"
        strSql = strSql & "AddressName,"
        strSql = strSql & "AddressContact,"
        strSql = strSql & "CityNo,"
        strSql = strSql & "ProvinceNo,"
        strSql = strSql & "AreaNo,"
        strSql = strSql & "RemberCode,"
        strSql = strSql & "AddressDesc,"
        strSql = strSql & "AddressType,"
        strSql = strSql & "UseType,"
        strSql = strSql & "OrderIdx,"
        strSql = strSql & "ShareType,"
        strSql = strSql & "CargoName,"
        strSql = strSql & "CargoNature,"
        strSql = strSql & "DangerDocIndex,"
        strSql = strSql & "UNCode,"
        strSql = strSql & "HandleNote,"
        strSql = strSql & "TimeNote,"
        strSql = strSql & "SafeNote,"
        strSql = strSql & "TruckNote,"
        strSql = strSql & "JobNote,"
        strSql = strSql & "WorkNote,"
        strSql = strSql & "CustomNote,"
        strSql = strSql & "CheckNote,"
        strSql = strSql & "LinerNote,"
        strSql = strSql & "WorkTime,"
        strSql = strSql & "OtherNote,"
        strSql = strSql & "CusServiceNo,"
        strSql = strSql & "CusServiceTel,"
        strSql = strSql & "ArgPrnNo,"
        ' Last column, with no trailing comma. Adding a column needs a comma here and a matching
        ' value appended in the same position.
        strSql = strSql & "ArgTel"

        ' From here the values are emitted in exactly the column order above, so swapping two
        ' lines in either list writes data into the wrong columns.
        strSql = strSql & ") Values("

        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDeliverAddress) & "',"
        ' Same fixed date format as the UPDATE. A never-set date is inserted as '1900-01-01
        ' 00:00:00'.
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSql = strSql & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' ValidFlag is the first bare integer. A zero from ClearData is inserted as 0.
        strSql = strSql & lValidFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddressNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddressTel) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddressMobile) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddressName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddressContact) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAreaNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddressDesc) & "',"
        strSql = strSql & lAddressType & ","
        strSql = strSql & lUseType & ","
        strSql = strSql & lOrderIdx & ","
        strSql = strSql & lShareType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCargoNature) & "',"
        strSql = strSql & lDangerDocIndex & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strHandleNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTimeNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSafeNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strJobNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTime) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOtherNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCusServiceNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCusServiceTel) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strArgPrnNo) & "',"
        ' Final value, with no trailing comma, paired with ArgTel in the column list.
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strArgTel) & "'"

        ' Closes the Values( list.
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function


    '*** 过程函数
    '功能：清除数据域,设置对象状态和错误消息
    '参数：状态, True- 适用于Copy,Change,False-缺省
    '返回: 无
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting the status to New together with the key means a later SaveToDB inserts rather
        ' than updates.
        lObjStatus = SysObjStatusConstants.sysNew
        '!!! 主键和业务编号清除（标题编号不一定清除）
        lObjAddressID = -1
        ' The key and ObjectNo are cleared first. Every other column field follows, and all of
        ' them are reset.
        strObjectNo = ""
        ' 清除属性数据
        strDeliverAddress = ""
        ' CDate parses this literal as 1 January 1900. This is the date the INSERT writes for an
        ' unset date.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strLatestPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        ' Integer columns reset to 0, not -1. Only the key uses -1 as its empty marker.
        lValidFlag = 0
        strAddressNote = ""
        strAddressTel = ""
        strAddressMobile = ""
        strAddressName = ""
        strAddressContact = ""
        strCityNo = ""
        strProvinceNo = ""
        strAreaNo = ""
        strRemberCode = ""
        strAddressDesc = ""
        lShareType = 0
        strCargoName = ""
        strCargoNature = ""
        lDangerDocIndex = 0
        strUNCode = ""
        strHandleNote = ""
        strTimeNote = ""
        strSafeNote = ""
        strTruckNote = ""
        strJobNote = ""
        strWorkNote = ""
        strCustomNote = ""
        strCheckNote = ""
        strLinerNote = ""
        strWorkTime = ""
        strOtherNote = ""

        strCusServiceNo = ""
        strCusServiceTel = ""
        strArgPrnNo = ""
        strArgTel = ""

        ' These three are reset last, but they are cleared like the other integer columns.
        lAddressType = 0
        lUseType = 0
        lOrderIdx = 0
    End Sub

    ''' <summary>
    ''' Called only from the constructor. It runs ClearData with its default argument.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '*** 私有函数
    '功能：修改对象和属性同时加入的新属性(for ObjStatus as New)状态为change
    '      改变对象状态为Change
    '参数：无
    '返回：无
    '      若有需要返回错误信息戒代码，可增加ByRet型参数返回
    Private Sub ChangeObjStatus()

        '??不同对象状态是否更改当前状态不同 
        Select Case lObjStatus
            ' A New object stays New so SaveToDB still inserts it. Marking it Change would make
            ' the save issue an UPDATE for key -1.
            Case SysObjStatusConstants.sysNew
                '??保留New状态不在这里改变,而在存盘时改变 
            Case SysObjStatusConstants.sysChange
                '??保留change的状态不改
            Case SysObjStatusConstants.sysOld
                ' This is the only transition made here. Once changed, an edited object stays
                ' Change until a save or load sets it back to Old.
                lObjStatus = SysObjStatusConstants.sysChange
            ' Copy is left as is, and SaveToDB rejects that state, so a Copy object has to be
            ' switched to New through ObjStatus before it can be saved.
            Case SysObjStatusConstants.sysCopy
                '??保留copy的状态不改 
        End Select

    End Sub

End Class
