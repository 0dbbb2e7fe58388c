' Maps one row of the MTPallet table to an object and keeps a status that decides whether SaveToDB
' inserts, updates or does nothing. The constructor clears every field and marks the object New.
' LoadFromDB fills it from the row matching a PalletNo and marks it Saved. Every property setter
' except PalletNo moves a Saved object to Modified through ChangeObjStatus. SaveToDB then builds
' an INSERT or UPDATE string from the fields and runs it through the shared G_objService, which
' SetService must first set to a connected server. The load, save and delete methods trap runtime
' errors, return False and append text to the error message rather than throwing.
Partial Public Class MTPallet
    Inherits CalvoBex.SysBaseCargo

    '////////////////////////成员变量////////////////////////////
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '当前对象的状态
    ''' <summary>
    ''' Failure paths mostly append to this text rather than replace it, and ClearData does not
    ''' reset it, so after several failed calls it holds their messages in sequence; read it right
    ''' after a False return.
    ''' </summary>
    Dim strErrorMsg As String                   '调用函数时发生错误的话, 记录发生错误的提示信息

    ''' <summary>
    ''' Primary key of the row: every SELECT, UPDATE, DELETE and existence check matches on it, and
    ''' an empty value makes SaveToDB generate a new number before an insert.
    ''' </summary>
    Dim strPalletNo As String                                   '托盘编号
    Dim strPalletNameC As String                                '中文名称
    Dim strPalletNameE As String                                '英文名称
    Dim strRemberCode As String                                 '助记符
    ''' <summary>
    ''' Both flags are stored and written as plain integers; ClearData resets them to 0, and nothing
    ''' in this class interprets their values.
    ''' </summary>
    Dim lValidFlag As Integer                                   '有效标志
    Dim lDeleteFlag As Integer                                  '删除标志
    Dim strNote As String                                       '备注
    Dim lSubLevel As Integer                                    '阶层
    Dim strFatherNo As String                                   '父节点
    Dim strStandarCode As String                                '标准编码
    Dim lPltStatus As Integer                                   '托盘状态
    Dim lPltType As Integer                                     '托盘类型
    ''' <summary>
    ''' The decimal fields, like the integer ones, are read through SB_MyVal and written into the
    ''' SQL text without quotes; ClearData resets them to 0.
    ''' </summary>
    Dim cPltLength As Decimal                                   '托盘长度
    Dim cPltWidth As Decimal                                    '托盘宽度
    Dim cPltWeight As Decimal                                   '托盘承重
    ''' <summary>
    ''' The four codes are always handled together: each is loaded, cleared and written in both SQL
    ''' statements, with RF4Code placed last in the column lists.
    ''' </summary>
    Dim strRF1Code As String                                    '播种墙编码1
    Dim strRF2Code As String                                    '播种墙编码2
    Dim strRF3Code As String                                    '播种墙编码3
    Dim strRF4Code As String                                    '播种墙编码4
    ''' <summary>
    ''' If this is left empty, SaveToDB's insert branch fills it from service parameter 106 just
    ''' before the INSERT; the update branch applies no such default.
    ''' </summary>
    Dim strClassNo As String                                    '分类编号

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:New
    '功能概要:构造函数, 将本对象设置为新增状态
    '/////////////////////////////////////////////////////////////////////////
    Public Sub New()
        ' Clearing on construction makes every string field "" rather than Nothing, which the
        ' Length checks in SaveToDB rely on, and sets the status to New so the first save inserts.
        SetDefaultNew()
    End Sub

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:SetService
    '功能概要:设置连接的数据库的服务器
    '参    数:1.objSvc:数据库的连接服务器对象
    '返 回 值:True  - 设置成功
    '         False - 设置失败(连接失败)
    '备    注:
    '/////////////////////////////////////////////////////////////////////////
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected server replaces G_objService; on False, any previously assigned service
        ' stays in use by all the database methods.
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:ObjStatus
    '功能概要:获取/设置对象状态
    '/////////////////////////////////////////////////////////////////////////
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get

        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force Saved
            ' to make SaveToDB a no-op, or New to make it insert; the guard only skips assigning
            ' an equal value.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:ErrorMessage
    '功能概要:获取当前对象的错误信息
    '/////////////////////////////////////////////////////////////////////////
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns Nothing until the first failure writes text, since the field has no
            ' initializer.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PalletNo
    '功能概要:获取/设置"托盘编号"值
    '/////////////////////////////////////////////////////////////////////////
    Public Property PalletNo() As String
        Get
            PalletNo = strPalletNo
        End Get

        Set(ByVal Value As String)
            ' Unlike the other setters this one does not call ChangeObjStatus, so changing only
            ' the key leaves a Saved object Saved and SaveToDB writes nothing; on a Modified
            ' object the UPDATE's WHERE clause uses the new key, not the one loaded.
            strPalletNo = Value
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PalletNameC
    '功能概要:获取/设置"中文名称"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property PalletNameC() As String
        Get
            PalletNameC = strPalletNameC
        End Get

        Set(ByVal Value As String)
            ' VB string comparison sees an equal value as no change, so setting the same name
            ' again leaves the status alone. Example: after LoadFromDB the status is Saved, and
            ' setting a different name makes it Modified, so the next SaveToDB runs an UPDATE.
            If strPalletNameC <> Value Then
                strPalletNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PalletNameE
    '功能概要:获取/设置"英文名称"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property PalletNameE() As String
        Get
            PalletNameE = strPalletNameE
        End Get

        Set(ByVal Value As String)
            If strPalletNameE <> Value Then
                strPalletNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:RemberCode
    '功能概要:获取/设置"助记符"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get

        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:ValidFlag
    '功能概要:获取/设置"有效标志"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get

        Set(ByVal Value As Integer)
            ' Same pattern as the string setters: assigning 1 over a loaded 0 marks a Saved object
            ' Modified, while assigning 0 again changes nothing.
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:DeleteFlag
    '功能概要:获取/设置"删除标志"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get

        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:Note
    '功能概要:获取/设置"备注"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property Note() As String
        Get
            Note = strNote
        End Get

        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:SubLevel
    '功能概要:获取/设置"阶层"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get

        Set(ByVal Value As Integer)
            ' Only a different level triggers the status change; the value is stored as given,
            ' with no range check.
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:FatherNo
    '功能概要:获取/设置"父节点"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get

        Set(ByVal Value As String)
            ' Stored as given; nothing here checks that the parent key exists in the table.
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:StandarCode
    '功能概要:获取/设置"标准编码"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get

        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PltStatus
    '功能概要:获取/设置"托盘状态"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property PltStatus() As Integer
        Get
            PltStatus = lPltStatus
        End Get

        Set(ByVal Value As Integer)
            If lPltStatus <> Value Then
                lPltStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PltType
    '功能概要:获取/设置"托盘类型"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property PltType() As Integer
        Get
            PltType = lPltType
        End Get

        Set(ByVal Value As Integer)
            If lPltType <> Value Then
                lPltType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PltLength
    '功能概要:获取/设置"托盘长度"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property PltLength() As Decimal
        Get
            PltLength = cPltLength
        End Get

        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so setting 1.20 over a loaded 1.2 counts as equal
            ' and does not mark the object Modified.
            If cPltLength <> Value Then
                cPltLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PltWidth
    '功能概要:获取/设置"托盘宽度"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property PltWidth() As Decimal
        Get
            PltWidth = cPltWidth
        End Get

        Set(ByVal Value As Decimal)
            If cPltWidth <> Value Then
                cPltWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:PltWeight
    '功能概要:获取/设置"托盘承重"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property PltWeight() As Decimal
        Get
            PltWeight = cPltWeight
        End Get

        Set(ByVal Value As Decimal)
            If cPltWeight <> Value Then
                cPltWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:RF1Code
    '功能概要:获取/设置"播种墙编码1"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property RF1Code() As String
        Get
            RF1Code = strRF1Code
        End Get

        Set(ByVal Value As String)
            ' Same change-detection pattern as the other string setters; RF2Code to RF4Code below
            ' behave identically.
            If strRF1Code <> Value Then
                strRF1Code = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:RF2Code
    '功能概要:获取/设置"播种墙编码2"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property RF2Code() As String
        Get
            RF2Code = strRF2Code
        End Get

        Set(ByVal Value As String)
            If strRF2Code <> Value Then
                strRF2Code = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:RF3Code
    '功能概要:获取/设置"播种墙编码3"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property RF3Code() As String
        Get
            RF3Code = strRF3Code
        End Get

        Set(ByVal Value As String)
            If strRF3Code <> Value Then
                strRF3Code = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:RF4Code
    '功能概要:获取/设置"播种墙编码4"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property RF4Code() As String
        Get
            RF4Code = strRF4Code
        End Get

        Set(ByVal Value As String)
            If strRF4Code <> Value Then
                strRF4Code = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:ClassNo
    '功能概要:获取/设置"分类编号"值
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get

        Set(ByVal Value As String)
            ' Setting an empty value on a New object lets SaveToDB fill the default class number
            ' at insert time.
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:LoadFromDB
    '功能概要:从数据库中取出数据
    '参    数:1.strKey - 当前对象的主键值
    '         如果strKey没有指定, 则使用当前对象的主键值
    '         如果strKey指定, 则使用strKey提取数据
    '返 回 值:True  - 提取成功
    '         False - 提取失败
    '备    注:1.提取成功时, 对象状态置为daoObjSaved
    '         2.提取失败, 调用ClearData()
    '/////////////////////////////////////////////////////////////////////////
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        Dim bReturn As Boolean

        ' Any runtime error from here on, including a call on a G_objService that was never set,
        ' jumps to L1, which clears the object and returns False.
        On Error GoTo L1
        '确定LoadFromDB的提取依据(strKey)
        If strKey = "" Then
            ' With no argument the object's current key is used, so LoadFromDB() reloads the row
            ' the object already names.
            strKey = strPalletNo
        End If
        ' With neither an argument nor a current key there is nothing to look up; Exit Function
        ' returns the Boolean default False without clearing data or setting a message.
        If strKey = "" Then Exit Function

        bReturn = False
        '依据strKey从数据库中取出数据
        If G_objService.DB_IsConnect() = True Then
            ' LoadDataFromDB writes the fields directly, bypassing the setters, so no status
            ' change happens during the load; a missing row sends control to L1.
            If LoadDataFromDB(strKey) = True Then
                strPalletNo = strKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Saved is set only after every field matches the row, so a later edit through a setter
        ' moves the object to Modified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjSaved
        Return bReturn

L1:
        ' A failed load wipes the object, key included, even when strKey named a different row
        ' from the one held before; the status becomes New.
        Call ClearData()            '清除当前的数据
        ' ErrorToString() adds the text of the current runtime error, if one was raised, after any
        ' message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:CopyFromDB
    '功能概要:从数据库中取出数据, 拷贝原来的数据到新的数据
    '参    数:1.strKey - 当前对象的原主键值
    '         如果strKey没有指定, 则使用当前对象的主键值
    '         如果strKey指定, 则使用strKey提取数据
    '返 回 值:True - 提取成功
    '         False - 提取失败
    '备    注:1.提取成功时, 对象状态置为daoObjNew
    '         2.提取失败, 不清除当前的数据
    '         3.主键保持不变
    '/////////////////////////////////////////////////////////////////////////
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '确定CopyFromDB的提取依据(strKey)
        If strKey = "" Then
            ' Same key fallback as LoadFromDB: with no argument the current PalletNo is used.
            strKey = strPalletNo
        End If
        ' Returns the Boolean default False with the object untouched.
        If strKey = "" Then Exit Function

        ' When the object already holds this row, unchanged since loading, no reload is needed:
        ' switching to New makes the next SaveToDB insert the current values. A Modified object
        ' with the same key is reloaded instead, which discards its unsaved edits.
        If strKey = strPalletNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjSaved Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjNew
            Return True
        End If

        '依据Key取出数据
        If LoadFromDB(strKey) = True Then
            ' The key keeps the source row's value, so before SaveToDB the caller must set a
            ' different PalletNo, or an empty one to get a generated number; otherwise the insert
            ' branch finds the key taken and returns False.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjNew         '置对象状态新增
            Return True
        End If

        Return False
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:SaveToDB
    '功能概要:写数据到数据库
    '参    数:无参数
    '返 回 值:True  - 写数据到数据库成功
    '         False - 写数据到数据库失败
    '备    注:1.保存成功时, 对象状态置为daoObjSaved
    '         2.保存失败时, 对象状态保持不变
    '/////////////////////////////////////////////////////////////////////////
    Public Function SaveToDB() As Boolean
        Dim bTempValue As Boolean
        Dim strSQLString As String

        ' Any runtime error, including one raised inside CheckKeyExist, SB_GetNextIndex or the SQL
        ' execution, jumps to L1 with the fields and status unchanged.
        On Error GoTo L1
        '单笔数据存储
        If G_objService.DB_IsConnect() = True Then
            ' The status chooses the action: New inserts, Modified updates, Saved is a successful
            ' no-op, and any other value such as Restored is an error.
            Select Case lObjStatus
                Case (CalvoBex.SysConst.SysObjStatusConstants.daoObjNew)
                    '新增且当前的数据在数据库中不存在
                    If strPalletNo.Length = 0 Then
                        ' An empty key gets the next number from SB_GetNextIndex, passed the two
                        ' maintain field names for TPalletNo (indexes 0 and 1), an empty string
                        ' and "001". The generated key stays on the object even if the insert
                        ' later fails.
                        strPalletNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.TPalletNo, 0), G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.TPalletNo, 1), "", "001")
                    End If
                    ' This check runs before the INSERT so that a duplicate key gives a clear
                    ' message; Exit Function returns False here, and the message replaces earlier
                    ' text instead of appending.
                    If CheckKeyExist(strPalletNo) = True Then
                        bTempValue = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    ' Relies on strClassNo being non-Nothing, which ClearData ensures; only an
                    ' empty value is replaced by the default.
                    If strClassNo.Length = 0 Then
                        '分类编号缺省值
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    strSQLString = GetInsertSQL()                           '得到SqL语句
                    If G_objService.DB_ExecUpdateSQL(strSQLString, False) = True Then       '保存数据
                        ' The status changes to Saved only after the database accepts the
                        ' statement, so a failed insert can be retried with the same object.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjSaved       '置对象状态已保存
                        bTempValue = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case (CalvoBex.SysConst.SysObjStatusConstants.daoObjModified)
                    '状态为:已修改
                    strSQLString = GetUpdateSQL()                           '得到SqL语句
                    If G_objService.DB_ExecUpdateSQL(strSQLString, False) = True Then       '保存数据
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjSaved       '置对象状态已保存
                        bTempValue = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.daoObjSaved
                    '当前数据是从数据库中取的, 数据没有改变, 不需要保存
                    bTempValue = True
                Case Else
                    ' A Restored status, or any value outside New, Modified and Saved, ends up
                    ' here.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '返回最后的结果
        SaveToDB = bTempValue
        Exit Function
L1:
        ' Exits with the function's default False; the fields and status stay as they were.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:Delete
    '功能概要:删除数据库中的当前行
    '参    数:1.strKey - 要删除的主键值
    '         如果strKey没有指定, 则使用当前对象的主键值
    '返 回 值:True  - 删除数据库中的当前行成功
    '         False - 删除数据库中的当前行失败
    '备    注:删除成功, 对象状态置为daoObjNew, 调用ClearData()
    '/////////////////////////////////////////////////////////////////////////
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim bReturn As Boolean
        Dim strSQLString As String = ""

        ' Errors, including a G_objService that was never set, go to L1 and return False without
        ' clearing the object.
        On Error GoTo L1
        '确定Delete的依据(strKey)
        If strKey = "" Then
            ' With no argument the object's own key is deleted.
            strKey = strPalletNo
        End If
        ' Unlike LoadFromDB and CopyFromDB, an empty key records a message before returning False.
        If strKey = "" Then
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bReturn = False

        '删除数据库中的当前行
        If G_objService.DB_IsConnect() = True Then
            ' Deletes by the given key, which need not be the row the object holds.
            strSQLString = "Delete From MTPallet Where PalletNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQLString, False) = True Then       '删除数据
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjNew         '置对象状态新增
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Runs only after a successful delete and clears this object even if strKey named another
        ' row; the status ends as New.
        ClearData()         '清除数据
        Delete = bReturn
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:LoadDataFromDB
    '功能概要:从数据库中取出数据
    '参    数:1.strKey - 主键值
    '返 回 值:True  - 取数据成功
    '         False - 取数据失败
    '备    注:1.该函数只被LoadFromDB函数调用
    '         2.取数据失败, 不会调用ClearData()
    '/////////////////////////////////////////////////////////////////////////
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean

        Dim rsData As ADODB.Recordset

        ' On any error, L0 closes the recordset if it was opened and returns False, leaving
        ' already-copied fields in place; LoadFromDB then clears them.
        On Error GoTo L0
        ' The key goes through SB_FormatSQLString before being placed between quotes, the same
        ' pattern every statement in this class uses for text values.
        rsData = G_objService.DB_ExecSelectSQL("Select * From MTPallet Where PalletNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' EOF right after the query means no row has this key.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        ' The result is set before the copies, but an error in any copy jumps to L0, which resets
        ' it to False.
        LoadDataFromDB = True
        strPalletNo = strKey
        ' Text columns pass through SB_MyTrim and numeric ones through SB_MyVal; fields are
        ' written directly, so no setter marks the object Modified.
        strPalletNameC = G_objService.SB_MyTrim(rsData.Fields("PalletNameC").Value)
        strPalletNameE = G_objService.SB_MyTrim(rsData.Fields("PalletNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsData.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsData.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsData.Fields("StandarCode").Value)
        lPltStatus = G_objService.SB_MyVal(rsData.Fields("PltStatus").Value)
        lPltType = G_objService.SB_MyVal(rsData.Fields("PltType").Value)
        cPltLength = G_objService.SB_MyVal(rsData.Fields("PltLength").Value)
        cPltWidth = G_objService.SB_MyVal(rsData.Fields("PltWidth").Value)
        cPltWeight = G_objService.SB_MyVal(rsData.Fields("PltWeight").Value)
        strRF1Code = G_objService.SB_MyTrim(rsData.Fields("RF1Code").Value)
        strRF2Code = G_objService.SB_MyTrim(rsData.Fields("RF2Code").Value)
        strRF3Code = G_objService.SB_MyTrim(rsData.Fields("RF3Code").Value)
        strRF4Code = G_objService.SB_MyTrim(rsData.Fields("RF4Code").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        ' ContainerTypeNo is loaded, cleared and written along with the other columns, so an
        ' update or a copy keeps its value.
        strContainerTypeNo = G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value)
        rsData.Close()

        Exit Function
L0:
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Exit Function
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:GetUpdateSQL
    '功能概要:得到UpdateSQL语句
    '参    数:无
    '返 回 值:UpdateSQL语句
    '备    注:该函数只被SaveToDB函数调用
    '/////////////////////////////////////////////////////////////////////////
    Private Function GetUpdateSQL() As String
        Dim strUpdateSQL As String

        ' A single UPDATE covers every column except PalletNo, which appears only in the WHERE
        ' clause, so the statement never renames a row.
        strUpdateSQL = "Update MTPallet Set "
        strUpdateSQL = strUpdateSQL & "PalletNameC='" & G_objService.SB_FormatSQLString(strPalletNameC) & "',"
        strUpdateSQL = strUpdateSQL & "PalletNameE='" & G_objService.SB_FormatSQLString(strPalletNameE) & "',"
        strUpdateSQL = strUpdateSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' Numeric fields are concatenated without quotes, while text fields are quoted and passed
        ' through SB_FormatSQLString.
        strUpdateSQL = strUpdateSQL & "ValidFlag=" & lValidFlag & ","
        strUpdateSQL = strUpdateSQL & "DeleteFlag=" & lDeleteFlag & ","
        strUpdateSQL = strUpdateSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strUpdateSQL = strUpdateSQL & "SubLevel=" & lSubLevel & ","
        strUpdateSQL = strUpdateSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strUpdateSQL = strUpdateSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strUpdateSQL = strUpdateSQL & "PltStatus=" & lPltStatus & ","
        strUpdateSQL = strUpdateSQL & "PltType=" & lPltType & ","
        strUpdateSQL = strUpdateSQL & "PltLength=" & cPltLength & ","
        strUpdateSQL = strUpdateSQL & "PltWidth=" & cPltWidth & ","
        strUpdateSQL = strUpdateSQL & "PltWeight=" & cPltWeight & ","
        strUpdateSQL = strUpdateSQL & "RF1Code='" & G_objService.SB_FormatSQLString(strRF1Code) & "',"
        strUpdateSQL = strUpdateSQL & "RF2Code='" & G_objService.SB_FormatSQLString(strRF2Code) & "',"
        strUpdateSQL = strUpdateSQL & "RF3Code='" & G_objService.SB_FormatSQLString(strRF3Code) & "',"
        strUpdateSQL = strUpdateSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strUpdateSQL = strUpdateSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        ' RF4Code comes last, with no trailing comma; a column added after it needs the comma
        ' moved.
        strUpdateSQL = strUpdateSQL & "RF4Code='" & G_objService.SB_FormatSQLString(strRF4Code) & "'"
        strUpdateSQL = strUpdateSQL & " Where PalletNo='" & G_objService.SB_FormatSQLString(strPalletNo) & "'"

        GetUpdateSQL = strUpdateSQL
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:GetInsertSQL
    '功能概要:得到InsertSQL语句
    '参    数:无
    '返 回 值:InsertSQL语句
    '备    注:1.该函数只被SaveToDB函数调用
    '         2.主键值和字符型需要打''符号
    '/////////////////////////////////////////////////////////////////////////
    Private Function GetInsertSQL() As String
        Dim strInsertSQL As String

        ' The column list and the value list are built in the same order, so a new column must be
        ' added at the same position in both halves.
        strInsertSQL = "Insert Into MTPallet ("
        strInsertSQL = strInsertSQL & "PalletNo,"
        strInsertSQL = strInsertSQL & "PalletNameC,"
        strInsertSQL = strInsertSQL & "PalletNameE,"
        strInsertSQL = strInsertSQL & "RemberCode,"
        strInsertSQL = strInsertSQL & "ValidFlag,"
        strInsertSQL = strInsertSQL & "DeleteFlag,"
        strInsertSQL = strInsertSQL & "Note,"
        strInsertSQL = strInsertSQL & "SubLevel,"
        strInsertSQL = strInsertSQL & "FatherNo,"
        strInsertSQL = strInsertSQL & "StandarCode,"
        strInsertSQL = strInsertSQL & "PltStatus,"
        strInsertSQL = strInsertSQL & "PltType,"
        strInsertSQL = strInsertSQL & "PltLength,"
        strInsertSQL = strInsertSQL & "PltWidth,"
        strInsertSQL = strInsertSQL & "PltWeight,"
        strInsertSQL = strInsertSQL & "RF1Code,"
        strInsertSQL = strInsertSQL & "RF2Code,"
        strInsertSQL = strInsertSQL & "RF3Code,"
        strInsertSQL = strInsertSQL & "ClassNo,"
        strInsertSQL = strInsertSQL & "ContainerTypeNo,"
        strInsertSQL = strInsertSQL & "RF4Code"
        strInsertSQL = strInsertSQL & ") Values("
        ' Values follow the column order above: quoted text for strings, bare numbers for flags,
        ' level, status, type and sizes.
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strPalletNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strPalletNameC) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strPalletNameE) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strInsertSQL = strInsertSQL & lValidFlag & ","
        strInsertSQL = strInsertSQL & lDeleteFlag & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strInsertSQL = strInsertSQL & lSubLevel & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strInsertSQL = strInsertSQL & lPltStatus & ","
        strInsertSQL = strInsertSQL & lPltType & ","
        strInsertSQL = strInsertSQL & cPltLength & ","
        strInsertSQL = strInsertSQL & cPltWidth & ","
        strInsertSQL = strInsertSQL & cPltWeight & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strRF1Code) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strRF2Code) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strRF3Code) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        ' Last value, matching RF4Code as the last column name.
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strRF4Code) & "'"
        strInsertSQL = strInsertSQL & ")"

        GetInsertSQL = strInsertSQL
    End Function

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:ClearData
    '功能概要:清除对象当前的数据
    '参    数:1.bCopy - 保留参数
    '返 回 值:无
    '备    注:清除当前值后, 对象状态置为daoObjNew
    '/////////////////////////////////////////////////////////////////////////
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status returns to New so the next SaveToDB inserts; strErrorMsg is left as it was.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjNew


        ' Strings reset to "" and numbers to 0, never Nothing, which the Length checks in SaveToDB
        ' depend on.
        strPalletNo = ""
        strPalletNameC = ""
        strPalletNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        lPltStatus = 0
        lPltType = 0
        cPltLength = 0
        cPltWidth = 0
        cPltWeight = 0
        strRF1Code = ""
        strRF2Code = ""
        strRF3Code = ""
        strRF4Code = ""
        strClassNo = ""
        ' Cleared with the rest so a copied or reloaded object never keeps a stale value.
        strContainerTypeNo = ""
    End Sub

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:SetDefaultNew
    '功能概要:将本对象设置为新增状态
    '参    数:无
    '返 回 值:无
    '/////////////////////////////////////////////////////////////////////////
    Private Sub SetDefaultNew()
        ' Called only from the constructor, so a new object starts empty with status New.
        ClearData()
    End Sub

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:ChangeObjStatus
    '功能概要:对象值发生改变时, 改变对象的状态
    '参    数:无
    '返 回 值:无
    '备    注:仅当前状态为daoObjSaved时, 状态改为daoObjModified
    '/////////////////////////////////////////////////////////////////////////
    Private Sub ChangeObjStatus()
        ' Only Saved changes, becoming Modified. New stays New so edits to an unsaved object still
        ' insert, Modified stays, and Restored is kept, which SaveToDB rejects. Example: load
        ' (Saved), set PltType to 2 (Modified), set PltWidth (still Modified), save (Saved).
        Select Case lObjStatus
            Case (CalvoBex.SysConst.SysObjStatusConstants.daoObjNew)
            Case (CalvoBex.SysConst.SysObjStatusConstants.daoObjModified)
            Case (CalvoBex.SysConst.SysObjStatusConstants.daoObjSaved)
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.daoObjModified    '置对象状态已修改
            Case (CalvoBex.SysConst.SysObjStatusConstants.daoObjRestored)
        End Select
    End Sub

    '/////////////////////////////////////////////////////////////////////////
    '函数名称:CheckKeyExist
    '功能概要:检查KEY是否存在于数据库中
    '参    数:1.strNo - 主键值
    '返 回 值:True       - 当前KEY已经存在于数据库中
    '         False      - 当前KEY还没有存在于数据库中
    '/////////////////////////////////////////////////////////////////////////
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsData As ADODB.Recordset

        ' Selects only the key column, so any row at all means the key is taken; there is no
        ' handler here, so errors propagate to SaveToDB's handler.
        rsData = G_objService.DB_ExecSelectSQL("Select PalletNo From MTPallet Where PalletNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        ' The recordset is closed on both branches before returning.
        If rsData.EOF = True Then     '当前记录在数据库中不存在
            rsData.Close()
            Return False
        Else
            rsData.Close()
            Return True
        End If
    End Function

End Class
