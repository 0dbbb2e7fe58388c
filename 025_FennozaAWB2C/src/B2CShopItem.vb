' Maps one row of the B2CShopItem table onto an object and keeps track of whether the object still
' matches the database. SetService must run first, because every database step reads G_objService.
' LoadFromDB, by key or by item code, fills the fields through LoadDataFromDB and marks the object
' unchanged. After that, each property setter that sees a new value calls ChangeObjStatus, which
' turns unchanged into changed. SaveToDB then picks an insert or an update from that status, and
' Delete removes the row and its B2CShopItemDtl rows before resetting the object through
' ClearData.
Option Strict Off
Option Explicit On

Imports ADODB

Imports CalvoBex.SysConst
Imports AWSysPrevlige.SysPrevligeMain

''' <summary>表 B2CShopItem(电子商务系统产品项目)对应的模型</summary>
''' <remarks>电子商务系统产品项目</remarks>
Public Class B2CShopItem
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle status that decides what SaveToDB does. New inserts, Changed updates, UnChanged
    ''' does nothing, and any other value is an error.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    Dim strErrorMsg As String
    ''' <summary>
    ''' Primary key. ClearData sets it to -1 to mean "no row yet", and the optional-key methods use
    ''' that value to return False early.
    ''' </summary>
    Dim lShopItemID As Integer
    Dim lShopID As Integer
    Dim strShopItemCode As String
    Dim strShopItemName As String
    Dim lItemType As Integer
    Dim strItemTypeName As String
    Dim lIsVirtual As Integer
    Dim lIsAgent As Integer
    Dim lIsViolative As Integer
    Dim strMaterialNo As String
    ''' <summary>
    ''' Decimal fields are written into SQL through CStr, so their text follows the current
    ''' culture's number format.
    ''' </summary>
    Dim cQuantity As Decimal
    Dim cUnitPrice As Decimal
    Dim cVolumn As Decimal
    Dim cWeight As Decimal
    Dim lItemStatus As Integer
    Dim strItemStatusName As String
    Dim strItemNote As String
    ''' <summary>
    ''' Date fields default to 1900-01-01 in ClearData, and GetInsertSQL and GetUpdateSQL write them
    ''' as 'yyyy-MM-dd HH:mm:ss' literals.
    ''' </summary>
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim dtLatestDate As Date
    Dim strLatestPersonNo As String
    Dim strBizCode As String
    Dim dtPreSaleDate As Date
    ''' <summary>
    ''' Reset to -1 by ClearData, so a fresh object carries -1 here rather than the 0 or 1 the
    ''' property remarks name.
    ''' </summary>
    Dim lCheckFlag As Integer

    ''' <summary>初始化对象</summary>
    ''' <remarks>初始化实体对象</remarks>
    Public Sub New()
        ' The base constructor runs first, then SetDefaultNew puts every field into the ClearData
        ' state, with status New and key -1.
        MyBase.New()
        '设置默认值
        SetDefaultNew()

    End Sub
    ''' <summary>设置服务对象</summary>
    ''' <param name="objSvc">业务服务类</param>
    ''' <returns>True/False 设置成功/设置失败</returns>
    ''' <remarks>每一个数据操作的对象都需要设置服务对象</remarks>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A service is stored only if it reports a live connection. On False, any service stored
        ' earlier is left in place.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>实体对象状态</summary>
    ''' <value>SysObjStatusConstants 实体对象状态</value>
    Public Property ObjStatus() As SysObjStatusConstants
        '获得对象状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            '设置对象状态
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>上一次的错误信息</summary>
    ''' <value>任何文本信息 String</value>
    ''' <remarks>字符串长度依赖原来设计的数据表的字段定义!!</remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Load, save and delete failures append to this text rather than replace it, so
            ' messages from several failed calls pile up until the object is discarded.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>产品项目编号</summary>
    ''' <value>数字型 Integer</value>
    Public Property ShopItemID() As Integer
        '获得产品项目编号
        Get
            ShopItemID = lShopItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, changing the key does not call ChangeObjStatus. A later
            ' update therefore targets whichever ID is set, without the object being marked dirty.
            lShopItemID = Value
        End Set
    End Property
    ''' <summary>所属店铺编号</summary>
    ''' <value>数字型 Integer</value>
    Public Property ShopID() As Integer
        '获得所属店铺编号
        Get
            ShopID = lShopID
        End Get
        Set(ByVal Value As Integer)
            '设置所属店铺编号
            If lShopID <> Value Then
                lShopID = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>产品项目编码</summary>
    ''' <value>固定长度字符串型 String(15)</value>
    Public Property ShopItemCode() As String
        '获得产品项目编码
        Get
            ShopItemCode = strShopItemCode
        End Get
        Set(ByVal Value As String)
            '设置产品项目编码
            If strShopItemCode <> Value Then
                strShopItemCode = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>产品项目名称</summary>
    ''' <value>固定长度字符串型 String(50)</value>
    Public Property ShopItemName() As String
        '获得产品项目名称
        Get
            ShopItemName = strShopItemName
        End Get
        Set(ByVal Value As String)
            '设置产品项目名称
            If strShopItemName <> Value Then
                strShopItemName = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>项目类型：1-主商品，2-辅商品，3-附赠品，4-组合商品，5-促销品，0-未定义</summary>
    ''' <value>数字型 Integer</value>
    ''' <remarks>1-主商品，2-辅商品，3-附赠品，4-组合商品，5-促销品，0-未定义</remarks>
    Public Property ItemType() As Integer
        '获得项目类型：1-主商品，2-辅商品，3-附赠品，4-组合商品，5-促销品，0-未定义
        Get
            ItemType = lItemType
        End Get
        Set(ByVal Value As Integer)
            '设置项目类型：1-主商品，2-辅商品，3-附赠品，4-组合商品，5-促销品，0-未定义
            If lItemType <> Value Then
                ' No range check is made here, so any integer is stored and later written as-is.
                lItemType = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>项目类型名称</summary>
    ''' <value>固定长度字符串型 String(20)</value>
    Public Property ItemTypeName() As String
        '获得项目类型名称
        Get
            ItemTypeName = strItemTypeName
        End Get
        Set(ByVal Value As String)
            '设置项目类型名称
            If strItemTypeName <> Value Then
                strItemTypeName = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>是否虚拟：1-虚拟商品，0-实物商品</summary>
    ''' <value>数字型 Integer</value>
    ''' <remarks>1-虚拟商品，0-实物商品</remarks>
    Public Property IsVirtual() As Integer
        '获得是否虚拟：1-虚拟商品，0-实物商品
        Get
            IsVirtual = lIsVirtual
        End Get
        Set(ByVal Value As Integer)
            '设置是否虚拟：1-虚拟商品，0-实物商品
            If lIsVirtual <> Value Then
                lIsVirtual = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>是否代销：1-代销商品，0-自营商品</summary>
    ''' <value>数字型 Integer</value>
    ''' <remarks>1-代销商品，0-自营商品</remarks>
    Public Property IsAgent() As Integer
        '获得是否代销：1-代销商品，0-自营商品
        Get
            IsAgent = lIsAgent
        End Get
        Set(ByVal Value As Integer)
            '设置是否代销：1-代销商品，0-自营商品
            If lIsAgent <> Value Then
                lIsAgent = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>是否违禁品：1-违禁品，0-非违禁品</summary>
    ''' <value>数字型 Integer</value>
    ''' <remarks>1-违禁品，0-非违禁品</remarks>
    Public Property IsViolative() As Integer
        '获得是否违禁品：1-违禁品，0-非违禁品
        Get
            IsViolative = lIsViolative
        End Get
        Set(ByVal Value As Integer)
            '设置是否违禁品：1-违禁品，0-非违禁品
            If lIsViolative <> Value Then
                lIsViolative = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>物料编号</summary>
    ''' <value>固定长度字符串型 String(20)</value>
    Public Property MaterialNo() As String
        '获得物料编号
        Get
            MaterialNo = strMaterialNo
        End Get
        Set(ByVal Value As String)
            '设置物料编号
            If strMaterialNo <> Value Then
                strMaterialNo = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>数量</summary>
    ''' <value>货币数字型 Decimal</value>
    Public Property Quantity() As Decimal
        '获得数量
        Get
            Quantity = cQuantity
        End Get
        Set(ByVal Value As Decimal)
            '设置数量
            If cQuantity <> Value Then
                cQuantity = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>单价</summary>
    ''' <value>货币数字型 Decimal</value>
    Public Property UnitPrice() As Decimal
        '获得单价
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            '设置单价
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>体积</summary>
    ''' <value>货币数字型 Decimal</value>
    Public Property Volumn() As Decimal
        '获得体积
        Get
            Volumn = cVolumn
        End Get
        Set(ByVal Value As Decimal)
            '设置体积
            If cVolumn <> Value Then
                cVolumn = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>重量</summary>
    ''' <value>货币数字型 Decimal</value>
    Public Property Weight() As Decimal
        '获得重量
        Get
            Weight = cWeight
        End Get
        Set(ByVal Value As Decimal)
            '设置重量
            If cWeight <> Value Then
                cWeight = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>商品状态：0-预上架，1-已上架（预售，现货，期货，限量，促销），2-已下架，3-已删除，4-缺货，5-已售完，20-库存告警，999-未定义，...</summary>
    ''' <value>数字型 Integer</value>
    ''' <remarks>0-预上架，1-已上架（预售，现货，期货，限量，促销），2-已下架，3-已删除，4-缺货，5-已售完，20-库存告警，999-未定义，...</remarks>
    Public Property ItemStatus() As Integer
        '获得商品状态：0-预上架，1-已上架（预售，现货，期货，限量，促销），2-已下架，3-已删除，4-缺货，5-已售完，20-库存告警，999-未定义，...
        Get
            ItemStatus = lItemStatus
        End Get
        Set(ByVal Value As Integer)
            '设置商品状态：0-预上架，1-已上架（预售，现货，期货，限量，促销），2-已下架，3-已删除，4-缺货，5-已售完，20-库存告警，999-未定义，...
            If lItemStatus <> Value Then
                ' Only the number is stored. ItemStatusName is a separate field that is not kept
                ' in step with it.
                lItemStatus = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>商品状态名称</summary>
    ''' <value>固定长度字符串型 String(20)</value>
    Public Property ItemStatusName() As String
        '获得商品状态名称
        Get
            ItemStatusName = strItemStatusName
        End Get
        Set(ByVal Value As String)
            '设置商品状态名称
            If strItemStatusName <> Value Then
                strItemStatusName = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>商品备注</summary>
    ''' <value>固定长度字符串型 String(500)</value>
    Public Property ItemNote() As String
        '获得商品备注
        Get
            ItemNote = strItemNote
        End Get
        Set(ByVal Value As String)
            '设置商品备注
            If strItemNote <> Value Then
                strItemNote = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>创建日期</summary>
    ''' <value>日期时间型 DateTime</value>
    Public Property MakingDate() As Date
        '获得创建日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            '设置创建日期
            If dtMakingDate <> Value Then
                ' Nothing in the shown code fills the creation and update stamps; callers must set
                ' them before SaveToDB if they are wanted.
                dtMakingDate = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>创建人员编号</summary>
    ''' <value>固定长度字符串型 String(20)</value>
    Public Property MakingPersonNo() As String
        '获得创建人员编号
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            '设置创建人员编号
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>最后更新日期</summary>
    ''' <value>日期时间型 DateTime</value>
    Public Property LatestDate() As Date
        '获得最后更新日期
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            '设置最后更新日期
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>最后更新人员编号</summary>
    ''' <value>固定长度字符串型 String(20)</value>
    Public Property LatestPersonNo() As String
        '获得最后更新人员编号
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            '设置最后更新人员编号
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>业务员编码</summary>
    ''' <value>固定长度字符串型 String(20)</value>
    Public Property BizCode() As String
        '获得业务员编码
        Get
            BizCode = strBizCode
        End Get
        Set(ByVal Value As String)
            '设置业务员编码
            If strBizCode <> Value Then
                strBizCode = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>预计上市时间</summary>
    ''' <value>日期时间型 DateTime</value>
    Public Property PreSaleDate() As Date
        '获得预计上市时间
        Get
            PreSaleDate = dtPreSaleDate
        End Get
        Set(ByVal Value As Date)
            '设置预计上市时间
            If dtPreSaleDate <> Value Then
                dtPreSaleDate = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>检查标记：0-未检查，1-已检查</summary>
    ''' <value>数字型 Integer</value>
    ''' <remarks>0-未检查，1-已检查</remarks>
    Public Property CheckFlag() As Integer
        '获得检查标记：0-未检查，1-已检查
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            '设置检查标记：0-未检查，1-已检查
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                '把状态设置为已更改
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>从数据库提出相应的数据</summary>
    ''' <param name="lKey">关键字-主键值</param>
    ''' <returns>True/False 成功/失败</returns>
    ''' <remarks>实体对象的全局唯一访问入口</remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LoadErr

        ' With no argument the current key is used. On a freshly cleared object that key is -1, so
        ' the next check returns False without touching the error text or the fields.
        If lKey < 0 Then
            lKey = lShopItemID
        End If

        If lKey < 0 Then
            Return False
        End If

        Dim bolRet As Boolean

        bolRet = False

        ''通过数据库服务提取或存盘数据
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB does not set the key itself, so it is set here only after a row
                ' was found. For example, LoadFromDB(5) ends with ShopItemID = 5 and status
                ' UnChanged.
                lShopItemID = lKey
                bolRet = True
            Else
                GoTo LoadErr
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadErr
        End If

        ' Loading resets the status even if properties had been set earlier, so pending edits are
        ' discarded without warning.
        lObjStatus = SysObjStatusConstants.SysObjStatus_UnChanged

        Return bolRet

' Reached both by runtime errors and by the explicit GoTo jumps. Either way, the object is cleared
' back to New with key -1 before False is returned.
LoadErr:

        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString
        Return False
    End Function
    ''' <summary>从数据库提出相应的数据</summary>
    ''' <param name="strShopItemCode">产品项目编码</param>
    ''' <returns>True/False 成功/失败</returns>
    ''' <remarks>实体对象的全局唯一访问入口</remarks>
    Public Function LoadFromDB(ByVal strShopItemCode As String) As Boolean
        On Error GoTo LoadErr
        Dim rsTemp As Recordset

        ' A Nothing argument raises an error on .Length, which On Error sends to LoadErr. An empty
        ' string returns False with a message and leaves the object untouched.
        If strShopItemCode.Length = 0 Then
            strErrorMsg = "ShopItemCode不能为空!"
            Return False
        End If

        ' Only the key is fetched by code. The full row is then read through LoadDataFromDB, so
        ' both overloads share one field mapping. The parameter shadows the field of the same
        ' name, so the field is only set by that later load.
        rsTemp = G_objService.DB_ExecSelectSQL("Select ShopItemID From B2CShopItem " & _
                "Where ShopItemCode='" & G_objService.SB_FormatSQLString(strShopItemCode) & "'", False)
        If Not rsTemp.EOF Then
            ' If the code matches but the full load fails, the If block ends without a Return.
            ' Control then falls into LoadErr, which clears the object.
            If LoadDataFromDB(G_objService.SB_MyVal(rsTemp.Fields("ShopItemID").Value)) Then
                lShopItemID = G_objService.SB_MyVal(rsTemp.Fields("ShopItemID").Value)
                lObjStatus = SysObjStatusConstants.SysObjStatus_UnChanged
                Return True
            End If
        Else
            ' No row with that code returns False without a message and without clearing, so the
            ' object keeps whatever it held before.
            Return False
        End If

' Errors from the lookup query or from reading ShopItemID end here.
LoadErr:

        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString
        Return False
    End Function
    ''' <summary>从数据库中拷贝一份产品项目</summary>
    ''' <param name="lKey">关键字-主键值</param>
    ''' <returns>True/False 成功/失败</returns>
    ''' <remarks>不改变原有具有主键值的对象，而是拷贝一个新的对象</remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' With no argument the current key is used. A cleared object, with key -1, returns False.
        If lKey < 0 Then lKey = lShopItemID

        If lKey < 0 Then
            Return False
        End If

        ' A loaded, unedited object already holds this row's data, so it is only re-flagged as
        ' New. Its old key stays until SaveToDB replaces it with the inserted row's ID.
        If lKey = lShopItemID And lObjStatus = SysObjStatusConstants.SysObjStatus_UnChanged Then
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            Return True
        End If

        ' Otherwise the row is loaded fresh and the key is dropped to -1. The next SaveToDB then
        ' inserts a copy instead of updating the source row. If the load fails, LoadFromDB has
        ' already cleared the object.
        If LoadFromDB(lKey) Then
            lShopItemID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            Return True
        End If

        Return False
    End Function
    ''' <summary>把数据保存到数据库</summary>
    ''' <returns>True/False 成功/失败</returns>
    ''' <remarks>根据对象状态新增或更新数据</remarks>
    Public Function SaveToDB() As Boolean
        On Error GoTo SaveErr
        Dim bolRet As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            ' The status alone picks the SQL. For example, a loaded object whose Quantity was set
            ' to a new value is Changed and gets an update, while a constructed or copied object
            ' is New and gets an insert.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' GetInsertSQL leaves out ShopItemID, so the database assigns the key and
                    ' DB_GetInsertID hands it back. Any value of 0 or less is treated as a failed
                    ' insert.
                    lShopItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lShopItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_UnChanged
                        bolRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveErr
                    End If
                Case SysObjStatusConstants.SysObjStatus_Changed
                    strSQL = GetUpdateSQL()
                    ' The update rewrites every column, not only the edited ones, and targets the
                    ' row by the current ShopItemID.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_UnChanged
                        bolRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveErr
                    End If
                ' Saving an unedited object succeeds without sending any SQL.
                Case SysObjStatusConstants.SysObjStatus_UnChanged
                    bolRet = True
                ' Covers Deleted and any other value, none of which can be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveErr
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveErr
        End If

        Return bolRet

SaveErr:
        strErrorMsg = strErrorMsg & ErrorToString
        Return False
    End Function
    ''' <summary>删除数据</summary>
    ''' <param name="lKey">关键字-主键值</param>
    ''' <returns>True/False 成功/失败</returns>
    ''' <remarks>删除数据库中相应的数据</remarks>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo DeleteErr
        Dim bolRet As Boolean
        Dim strSQL As String

        ' Without an argument the object's own key is deleted. A cleared object (key -1) gets a
        ' message and False.
        If lKey < 0 Then
            lKey = lShopItemID
        End If

        If lKey < 0 Then
            bolRet = False
            strErrorMsg = "请输入编号!"
            Return bolRet
        End If

        bolRet = False

        If G_objService.DB_IsConnect() Then

            ' Both statements go in one DB_ExecUpdateSQL call, separated by a newline. For
            ' example, Delete(12) sends "Delete From B2CShopItem Where ShopItemID= 12" and then
            ' "Delete From B2CShopItemDtl Where ShopItemID= 12", removing the item and its detail
            ' rows by the same key.
            strSQL = "Delete From B2CShopItem Where ShopItemID= " & CStr(lKey) & vbNewLine

            strSQL = strSQL & "Delete From B2CShopItemDtl Where ShopItemID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Deleting by an explicit key that is not this object's own key still ends in
                ' ClearData below, so this object is reset either way.
                lObjStatus = SysObjStatusConstants.SysObjStatus_New
                bolRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteErr
            End If

            bolRet = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteErr
        End If

        ' After a successful delete the fields go back to defaults and the key to -1, so a later
        ' SaveToDB would insert a new row.
        ClearData()
        Return bolRet

DeleteErr:
        strErrorMsg = strErrorMsg & ErrorToString
        Return False
    End Function
    ''' <summary>从数据库提出相应的数据</summary>
    ''' <param name="lKey">关键字-主键值</param>
    ''' <returns>True/False 成功/失败</returns>
    ''' <remarks>对象唯一的全局访问入口</remarks>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LoadDataErr
        Dim rsTemp As Recordset

        ' The key is an Integer turned into text with CStr, so no quoting is needed. At most one
        ' row is expected and only the first is read.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From B2CShopItem Where ShopItemID = " & _
                CStr(lKey), False)

        ' A missing row returns False without adding an error message. The caller decides whether
        ' to clear the object.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        ' The result is set to True before the fields are copied. A runtime error while reading a
        ' column jumps to LoadDataErr, which turns the result back to False and appends the error.
        LoadDataFromDB = True
        ' SB_MyVal and SB_MyTrim turn each raw column value into the field's type, and DB_MyDate
        ' does so for dates. The status is not touched here; both LoadFromDB overloads set
        ' UnChanged afterwards.
        lShopID = G_objService.SB_MyVal(rsTemp.Fields("ShopID").Value)
        strShopItemCode = G_objService.SB_MyTrim(rsTemp.Fields("ShopItemCode").Value)
        strShopItemName = G_objService.SB_MyTrim(rsTemp.Fields("ShopItemName").Value)
        lItemType = G_objService.SB_MyVal(rsTemp.Fields("ItemType").Value)
        strItemTypeName = G_objService.SB_MyTrim(rsTemp.Fields("ItemTypeName").Value)
        lIsVirtual = G_objService.SB_MyVal(rsTemp.Fields("IsVirtual").Value)
        lIsAgent = G_objService.SB_MyVal(rsTemp.Fields("IsAgent").Value)
        lIsViolative = G_objService.SB_MyVal(rsTemp.Fields("IsViolative").Value)
        strMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
        cQuantity = G_objService.SB_MyVal(rsTemp.Fields("Quantity").Value)
        cUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice").Value)
        cVolumn = G_objService.SB_MyVal(rsTemp.Fields("Volumn").Value)
        cWeight = G_objService.SB_MyVal(rsTemp.Fields("Weight").Value)
        lItemStatus = G_objService.SB_MyVal(rsTemp.Fields("ItemStatus").Value)
        strItemStatusName = G_objService.SB_MyTrim(rsTemp.Fields("ItemStatusName").Value)
        strItemNote = G_objService.SB_MyTrim(rsTemp.Fields("ItemNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTemp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("LatestPersonNo").Value)
        strBizCode = G_objService.SB_MyTrim(rsTemp.Fields("BizCode").Value)
        dtPreSaleDate = G_objService.DB_MyDate(rsTemp.Fields("PreSaleDate").Value)
        lCheckFlag = G_objService.SB_MyVal(rsTemp.Fields("CheckFlag").Value)

        rsTemp.Close()
        Exit Function
LoadDataErr:
        strErrorMsg = strErrorMsg & ErrorToString
        Return False
    End Function
    ''' <summary>获得更新SQL语句</summary>
    ''' <returns>String 更新SQL语句</returns>
    ''' <remarks>设计期程序</remarks>
    Private Function GetUpdateSQL() As String
        Dim strMySQL As String

        ' The statement is built by concatenating column=value pairs. String fields pass through
        ' SB_FormatSQLString before being wrapped in single quotes, and numbers are written bare
        ' with CStr.
        strMySQL = "Update B2CShopItem Set "
        strMySQL = strMySQL & "ShopID=" & CStr(lShopID) & ","
        strMySQL = strMySQL & "ShopItemCode='" & G_objService.SB_FormatSQLString(strShopItemCode) & "',"
        strMySQL = strMySQL & "ShopItemName='" & G_objService.SB_FormatSQLString(strShopItemName) & "',"
        strMySQL = strMySQL & "ItemType=" & CStr(lItemType) & ","
        strMySQL = strMySQL & "ItemTypeName='" & G_objService.SB_FormatSQLString(strItemTypeName) & "',"
        strMySQL = strMySQL & "IsVirtual=" & CStr(lIsVirtual) & ","
        strMySQL = strMySQL & "IsAgent=" & CStr(lIsAgent) & ","
        strMySQL = strMySQL & "IsViolative=" & CStr(lIsViolative) & ","
        strMySQL = strMySQL & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strMySQL = strMySQL & "Quantity=" & CStr(cQuantity) & ","
        strMySQL = strMySQL & "UnitPrice=" & CStr(cUnitPrice) & ","
        strMySQL = strMySQL & "Volumn=" & CStr(cVolumn) & ","
        strMySQL = strMySQL & "Weight=" & CStr(cWeight) & ","
        strMySQL = strMySQL & "ItemStatus=" & CStr(lItemStatus) & ","
        strMySQL = strMySQL & "ItemStatusName='" & G_objService.SB_FormatSQLString(strItemStatusName) & "',"
        strMySQL = strMySQL & "ItemNote='" & G_objService.SB_FormatSQLString(strItemNote) & "',"
        ' Dates are written as quoted text in a fixed pattern, so a cleared date goes out as
        ' '1900-01-01 00:00:00'.
        strMySQL = strMySQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strMySQL = strMySQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strMySQL = strMySQL & "BizCode='" & G_objService.SB_FormatSQLString(strBizCode) & "',"
        strMySQL = strMySQL & "PreSaleDate='" & Format(dtPreSaleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "CheckFlag=" & CStr(lCheckFlag) & ""

        ' The WHERE clause uses the current lShopItemID. With a key of -1 the update matches no
        ' row.
        strMySQL = strMySQL & " Where ShopItemID=" & CStr(lShopItemID)

        Return strMySQL
    End Function
    ''' <summary>获得插入SQL语句</summary>
    ''' <returns>String 插入SQL语句</returns>
    ''' <remarks>设计期程序</remarks>
    Private Function GetInsertSQL() As String
        Dim strMySQL As String

        ' The column list and the value list must stay in the same order and have the same count.
        ' Adding a column means editing both, plus GetUpdateSQL, LoadDataFromDB and ClearData.
        strMySQL = "Insert Into B2CShopItem ("
        strMySQL = strMySQL & "ShopID,"
        strMySQL = strMySQL & "ShopItemCode,"
        strMySQL = strMySQL & "ShopItemName,"
        strMySQL = strMySQL & "ItemType,"
        strMySQL = strMySQL & "ItemTypeName,"
        strMySQL = strMySQL & "IsVirtual,"
        strMySQL = strMySQL & "IsAgent,"
        strMySQL = strMySQL & "IsViolative,"
        strMySQL = strMySQL & "MaterialNo,"
        strMySQL = strMySQL & "Quantity,"
        strMySQL = strMySQL & "UnitPrice,"
        strMySQL = strMySQL & "Volumn,"
        strMySQL = strMySQL & "Weight,"
        strMySQL = strMySQL & "ItemStatus,"
        strMySQL = strMySQL & "ItemStatusName,"
        strMySQL = strMySQL & "ItemNote,"
        strMySQL = strMySQL & "MakingDate,"
        strMySQL = strMySQL & "MakingPersonNo,"
        strMySQL = strMySQL & "LatestDate,"
        strMySQL = strMySQL & "LatestPersonNo,"
        strMySQL = strMySQL & "BizCode,"
        strMySQL = strMySQL & "PreSaleDate,"
        strMySQL = strMySQL & "CheckFlag"
        strMySQL = strMySQL & ") Values("
        ' The values follow the column order above one for one. The key is left to the database.
        strMySQL = strMySQL & CStr(lShopID) & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strShopItemCode) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strShopItemName) & "',"
        strMySQL = strMySQL & CStr(lItemType) & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strItemTypeName) & "',"
        strMySQL = strMySQL & CStr(lIsVirtual) & ","
        strMySQL = strMySQL & CStr(lIsAgent) & ","
        strMySQL = strMySQL & CStr(lIsViolative) & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strMySQL = strMySQL & CStr(cQuantity) & ","
        strMySQL = strMySQL & CStr(cUnitPrice) & ","
        strMySQL = strMySQL & CStr(cVolumn) & ","
        strMySQL = strMySQL & CStr(cWeight) & ","
        strMySQL = strMySQL & CStr(lItemStatus) & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strItemStatusName) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strItemNote) & "',"
        strMySQL = strMySQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strMySQL = strMySQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strBizCode) & "',"
        strMySQL = strMySQL & "'" & Format(dtPreSaleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & CStr(lCheckFlag) & ""

        strMySQL = strMySQL & ")"

        Return strMySQL
    End Function
    ''' <summary>清除数据并恢复成设计时状态</summary>
    ''' <param name="bCopy">True/False 是否拷贝默认</param>
    ''' <remarks>丢弃所有更新，并恢复成原始状态</remarks>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to an unsaved blank. LoadFromDB and Delete also call this on failure
        ' or after deletion, so a failed load never leaves half-read fields.
        lObjStatus = SysObjStatusConstants.SysObjStatus_New
        ' Both keys use -1 as "not set". The optional-key methods rely on this to refuse work on a
        ' blank object.
        lShopItemID = -1
        lShopID = -1
        strShopItemCode = ""
        strShopItemName = ""
        lItemType = 0
        strItemTypeName = ""
        lIsVirtual = 0
        lIsAgent = 0
        lIsViolative = 0
        strMaterialNo = ""
        cQuantity = 0.00
        cUnitPrice = 0.00
        cVolumn = 0.00
        cWeight = 0.00
        lItemStatus = 0
        strItemStatusName = ""
        strItemNote = ""
        ' 1900-01-01 is the empty date. It is what gets stored if a new object is saved without
        ' setting its dates.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        strBizCode = ""
        dtPreSaleDate = CDate("1900-01-01")
        ' The check flag starts at -1, not 0, so a saved blank object stores -1 in CheckFlag.
        lCheckFlag = -1
    End Sub
    ''' <summary>创建一个新的空白产品项目</summary>
    ''' <remarks>设置设计期时空数据</remarks>
    Private Sub SetDefaultNew()
        ' Construction and ClearData produce the same blank state.
        ClearData()

    End Sub
    ''' <summary>改变实体状态到已修改</summary>
    ''' <remarks>设置设计期实体状态信息</remarks>
    Private Sub ChangeObjStatus()
        ' Only the UnChanged-to-Changed step is a real transition. New stays New so the first save
        ' still inserts, Changed stays Changed, and Deleted is left alone.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New

            Case SysObjStatusConstants.SysObjStatus_Changed

            ' This is the single place where a setter turns a loaded or saved object dirty, which
            ' later makes SaveToDB choose GetUpdateSQL.
            Case SysObjStatusConstants.SysObjStatus_UnChanged
                lObjStatus = SysObjStatusConstants.SysObjStatus_Changed
            Case SysObjStatusConstants.SysObjStatus_Deleted

        End Select
    End Sub

End Class
