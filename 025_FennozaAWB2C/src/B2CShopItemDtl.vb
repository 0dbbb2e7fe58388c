' Holds one row of the B2CShopItemDtl table in private fields and moves it to and from the
' database through the service passed to SetService. A status field drives the flow: ClearData
' starts an object as SysObjNew, loading marks it SysObjLoadFromDb, a real change through a data
' setter turns a loaded object into SysObjChanged, and SaveToDB picks INSERT or UPDATE from that
' status and then marks the object loaded again. SetService with a connected service has to come
' before any load, save or delete, since each of those calls G_objService. Failures return False
' and leave their text in ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Public Class B2CShopItemDtl
    Inherits SysBaseCargo


#Region "==对象内部变量定义(友元)=="
    ''' <summary>
    ''' Persistence state that SaveToDB reads to choose insert, update, no write, or error. It is
    ''' set by ClearData, the load and save methods, ChangeObjStatus and the public ObjStatus
    ''' setter.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Some paths assign a fixed message here, and the error handlers then append the runtime error
    ''' description to it. ClearData does not reset it, so it can still hold text from an earlier
    ''' call.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 after ClearData means no row. The lKey &lt; 0 checks in LoadFromDB, CopyFromDB
    ''' and Delete fall back to this field and stop when it is also negative.
    ''' </summary>
    Private lShopItemDtlID As Int32                        '定单商品ID
    Private lShopItemID As Int32                           '定单商品明细表ID
    Private lShopID As Int32                          'ShopID
    Private strShopItemCode As String                      '电商商品编码
    Private strShopSkuCode As String                       '电商SKU编码
    Private strMaterialNo As String                        '库存单位编号
    Private strProperty1 As String                         '电商商品属性
    Private strProperty2 As String                         '电商商品属性
    Private strProperties As String
    Private cUnitPrice As Decimal                       '电商商品明细单价
    Private cVolumn As Decimal
    Private cWeight As Decimal
    Private cQuantity As Decimal
    Private strSubBizCode As String

#End Region

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a connection. Otherwise the method returns False
    ''' and the service held before stays in place.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean              '设置数据库服务的联结
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#Region "==Property Region=="



    ''' <summary>
    ''' The setter writes the status directly, without ChangeObjStatus. A caller can, for example,
    ''' set SysObjChanged to make SaveToDB run an UPDATE.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other setters, this one neither skips equal values nor calls ChangeObjStatus, so
    ''' changing the key alone does not mark the object changed. It only decides which row a later
    ''' UPDATE, LoadFromDB() or Delete() targets.
    ''' </summary>
    Public Property ShopItemDtlID() As Int32
        Get
            ShopItemDtlID = lShopItemDtlID
        End Get
        Set(ByVal Value As Int32)
            lShopItemDtlID = Value
        End Set
    End Property


    Public Property ShopItemID() As Int32
        Get
            ShopItemID = lShopItemID
        End Get
        Set(ByVal lNewValue As Int32)
            ' Each data setter returns early on an equal value. Reassigning the same value
            ' therefore leaves a loaded object unchanged, and SaveToDB skips the write.
            If lShopItemID = lNewValue Then Exit Property
            lShopItemID = lNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property ShopID() As Int32
        Get
            ShopID = lShopID
        End Get
        Set(ByVal lNewValue As Int32)
            If lShopID = lNewValue Then Exit Property
            lShopID = lNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property ShopItemCode() As String
        Get
            ShopItemCode = strShopItemCode
        End Get
        Set(ByVal strNewValue As String)
            If strShopItemCode = strNewValue Then Exit Property
            strShopItemCode = strNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property ShopSkuCode() As String
        Get
            ShopSkuCode = strShopSkuCode
        End Get
        Set(ByVal strNewValue As String)
            If strShopSkuCode = strNewValue Then Exit Property
            strShopSkuCode = strNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property MaterialNo() As String
        Get
            MaterialNo = strMaterialNo
        End Get
        Set(ByVal strNewValue As String)
            If strMaterialNo = strNewValue Then Exit Property
            strMaterialNo = strNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property Property1() As String
        Get
            Property1 = strProperty1
        End Get
        Set(ByVal strNewValue As String)
            If strProperty1 = strNewValue Then Exit Property
            strProperty1 = strNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property Property2() As String
        Get
            Property2 = strProperty2
        End Get
        Set(ByVal strNewValue As String)
            If strProperty2 = strNewValue Then Exit Property
            strProperty2 = strNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property Properties() As String
        Get
            Properties = strProperties
        End Get
        Set(ByVal strNewValue As String)
            If strProperties = strNewValue Then Exit Property
            strProperties = strNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = CDec(cUnitPrice)
        End Get
        Set(ByVal cNewValue As Decimal)
            If cUnitPrice = cNewValue Then Exit Property
            cUnitPrice = cNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property Volumn() As Decimal
        Get
            Volumn = CDec(cVolumn)
        End Get
        Set(ByVal cNewValue As Decimal)
            If cVolumn = cNewValue Then Exit Property
            cVolumn = cNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property Weight() As Decimal
        Get
            Weight = CDec(cWeight)
        End Get
        Set(ByVal cNewValue As Decimal)
            If cWeight = cNewValue Then Exit Property
            cWeight = cNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property Quantity() As Decimal
        Get
            Quantity = CDec(cQuantity)
        End Get
        Set(ByVal cNewValue As Decimal)
            If cQuantity = cNewValue Then Exit Property
            cQuantity = cNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property SubBizCode() As String
        Get
            SubBizCode = strSubBizCode
        End Get
        Set(ByVal strNewValue As String)
            If strSubBizCode = strNewValue Then Exit Property
            strSubBizCode = strNewValue
            ChangeObjStatus()
        End Set
    End Property


#End Region


#Region "==类操作方法=="
    ''' <summary>
    ''' Loads by primary key, and a negative lKey means reload the object's own row. On success the
    ''' key is kept and the status becomes SysObjLoadFromDb. On a missing row or lost connection,
    ''' the handler clears every field through ClearData and the function returns False, so a failed
    ''' load never keeps values from an earlier row.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        'Comments : 载入一个数据节点
        'Parameter: lKey - 查询关键字值
        'Returns  : True - 成功, Flase - 失败
        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lShopItemDtlID
        ' When both the argument and the own key are negative, as after ClearData, there is
        ' nothing to load: the method returns False without setting ErrorMessage.
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB fills every column except the key, so the key is recorded here.
                lShopItemDtlID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        lObjStatus = SysObjStatusConstants.SysObjLoadFromDb
        Exit Function
ErrorHandler:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Finds the row by item code and SKU code, then loads it by its ShopItemDtlID through
    ''' LoadDataFromDB. Inside this method the parameters hide the fields of the same names, so the
    ''' query uses the arguments, not the object's current codes.
    ''' </summary>
    Public Function LoadFromDB(ByVal strShopItemCode As String, ByVal strShopSkuCode As String) As Boolean

        On Error GoTo ErrorHandler

        If strShopItemCode.Length = 0 Then
            strErrorMsg = "ShopItemCode不能为空!"
            Return False
        End If

        Dim RS As ADODB.Recordset
        ' Both values pass through SB_FormatSQLString and are placed between single quotes. If
        ' several rows match, only the first one returned is used.
        RS = G_objService.DB_ExecSelectSQL("Select ShopItemDtlID From B2CShopItemDtl Where ShopItemCode='" & G_objService.SB_FormatSQLString(strShopItemCode) & "' And ShopSkuCode='" & G_objService.SB_FormatSQLString(strShopSkuCode) & "'", False)
        If Not RS.EOF Then
            If LoadDataFromDB(G_objService.SB_MyVal(RS.Fields("ShopItemDtlID").Value)) Then
                lShopItemDtlID = G_objService.SB_MyVal(RS.Fields("ShopItemDtlID").Value)
                lObjStatus = SysObjStatusConstants.SysObjLoadFromDb
                Return True
            End If
        Else
            ' When no row matches, the method returns False without clearing the object or setting
            ' ErrorMessage, unlike the key overload.
            Return False
        End If
' Reached when the row was found but LoadDataFromDB failed, or on a runtime error. The object is
' cleared and the function returns its default False.
ErrorHandler:   '错误处理
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function


    ''' <summary>
    ''' Prepares the object to be saved as a new row copied from an existing one. With row 42 loaded
    ''' and unchanged, CopyFromDB() only sets the status to SysObjNew and runs no query.
    ''' CopyFromDB(7) loads row 7, sets the key to -1 and the status to SysObjNew. Either way, the
    ''' next SaveToDB runs an INSERT and replaces the key with the new ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean      '复制数据对象
        'Comments : Create Date - 2009-05-07
        '增对同一个数据对象进行修改的情况, 避免连续更改两次以上的时候每次需要关闭以前的RecordSet
        'Parameter: lKey - 查询关键字值
        'Returns  : True - 成功, Flase - 失败

        Dim bRtn As Boolean

        '先如果是复制自己, 则将自己清除, 然后继续新增
        bRtn = (lKey < 0)
        If bRtn Then lKey = lShopItemDtlID

        bRtn = (lKey < 0)
        If bRtn Then
            Return False
        End If

        ' The shortcut needs the status SysObjLoadFromDb. A changed object with the same key falls
        ' through and is reloaded, so its unsaved edits are replaced by the stored values before
        ' copying.
        bRtn = (lKey = lShopItemDtlID And lObjStatus = SysObjStatusConstants.SysObjLoadFromDb)
        If bRtn Then
            lObjStatus = SysObjStatusConstants.SysObjNew
            Return True
        End If

        ' A failed load has already cleared the object through LoadFromDB's handler.
        bRtn = Me.LoadFromDB(lKey)
        If bRtn Then
            lShopItemDtlID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' SysObjNew inserts, SysObjChanged updates the row matching the current key, and
    ''' SysObjLoadFromDb returns True without touching the database. Any other status, such as
    ''' SysObjinvalid, is an error. After a successful write the status is SysObjLoadFromDb, so a
    ''' second call with no changes does nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        'Comments : 向数据库中存入数据
        'Parameter: None
        'Returns  : True - 成功, Flase - 失败
        Dim strSQL As String

        On Error GoTo ErrorHandler

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjNew
                    strSQL = GetInsertSQL() '生成Insert语句SQL
                    lShopItemDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A key of 0 or less counts as a failed insert. The status stays SysObjNew and
                    ' the key keeps the value that was returned.
                    If lShopItemDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjLoadFromDb
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.SysObjChanged
                    strSQL = GetUpdateSQL()      '生成Update语句SQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjLoadFromDb
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysObjLoadFromDb        '未改变的对象
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select


        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' On the failure paths below, SaveToDB keeps its default False and the status is left
        ' unchanged, so the same save can be tried again.
        Exit Function
ErrorHandler:   '错误处理
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function


    ''' <summary>
    ''' Deletes the row named by lKey, or the object's own row when lKey is negative, and on success
    ''' clears this object with ClearData. The clearing happens even when lKey names another row: an
    ''' object holding row 5 that calls Delete(9) removes row 9 and also loses its own values and
    ''' key.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        'Comments : 从数据库中删除一个节点的数据        20031030
        'Parameter: lKey - 需要删除的节点的关键字值
        'Returns  : True - 成功, Flase - 失败
        Dim strSQL As String

        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lShopItemDtlID

        ' With no usable key, the method returns False with a message and runs no SQL.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From B2CShopItemDtl Where ShopItemDtlID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '删除节点数据
                lObjStatus = SysObjStatusConstants.SysObjNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' On failure the object's fields and status are left as they were.
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ClearData()
        Exit Function

ErrorHandler:   '错误处理
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Runs SELECT * for the key and copies every column except ShopItemDtlID into the fields,
    ''' converting each one through SB_MyVal or SB_MyTrim. It changes neither the key nor the
    ''' status; both LoadFromDB overloads set those after it returns True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean   '从数据库中提取数据
        'Comments : 把数据表中的数据缓冲到节点的变量中
        'Parameter: lKey - 查询关键字
        'Returns  : True - 成功
        Dim ADOR As ADODB.Recordset
        On Error GoTo ErrorHandler

        ADOR = G_objService.DB_ExecSelectSQL("Select * From B2CShopItemDtl Where ShopItemDtlID = " & CStr(lKey), False)
        If ADOR.EOF Then          '根据关键字没有对象存在, 属于逻辑错误
            LoadDataFromDB = False
            ADOR.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lShopItemID = G_objService.SB_MyVal(ADOR.Fields("ShopItemID").Value)
        lShopID = G_objService.SB_MyVal(ADOR.Fields("ShopID").Value)
        strShopItemCode = G_objService.SB_MyTrim(ADOR.Fields("ShopItemCode").Value)   '电商商品编码
        strShopSkuCode = G_objService.SB_MyTrim(ADOR.Fields("ShopSkuCode").Value)   '电商SKU编码
        strMaterialNo = G_objService.SB_MyTrim(ADOR.Fields("MaterialNo").Value)
        strProperty1 = G_objService.SB_MyTrim(ADOR.Fields("Property1").Value)
        strProperty2 = G_objService.SB_MyTrim(ADOR.Fields("Property2").Value)
        strProperties = G_objService.SB_MyTrim(ADOR.Fields("Properties").Value)
        cUnitPrice = G_objService.SB_MyVal(ADOR.Fields("UnitPrice").Value)
        cVolumn = G_objService.SB_MyVal(ADOR.Fields("Volumn").Value)
        cWeight = G_objService.SB_MyVal(ADOR.Fields("Weight").Value)
        cQuantity = G_objService.SB_MyVal(ADOR.Fields("Quantity").Value)
        strSubBizCode = G_objService.SB_MyTrim(ADOR.Fields("SubBizCode").Value)
        ADOR.Close()
        Exit Function

ErrorHandler:   '错误处理
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites all thirteen data columns from the fields, not only the ones
    ''' changed, keyed by the current lShopItemDtlID. Text values go through SB_FormatSQLString
    ''' inside single quotes, and numbers are written with CStr.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        'Comments : 生成更新数据表的语句SQL
        'Parameter: 无
        'Returns  : String 返回SQL语句

        Dim strSQL As String
        strSQL = "Update B2CShopItemDtl Set "

        strSQL = strSQL & "ShopItemID=" & CStr(lShopItemID) & ","
        strSQL = strSQL & "ShopID=" & CStr(lShopID) & ","
        strSQL = strSQL & "ShopItemCode='" & G_objService.SB_FormatSQLString(strShopItemCode) & "',"
        strSQL = strSQL & "ShopSkuCode='" & G_objService.SB_FormatSQLString(strShopSkuCode) & "',"
        strSQL = strSQL & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "Property1='" & G_objService.SB_FormatSQLString(strProperty1) & "',"
        strSQL = strSQL & "Property2='" & G_objService.SB_FormatSQLString(strProperty2) & "',"
        strSQL = strSQL & "Properties='" & G_objService.SB_FormatSQLString(strProperties) & "',"
        strSQL = strSQL & "UnitPrice=" & CStr(cUnitPrice) & ","
        strSQL = strSQL & "Volumn=" & CStr(cVolumn) & ","
        strSQL = strSQL & "Weight=" & CStr(cWeight) & ","
        strSQL = strSQL & "Quantity=" & CStr(cQuantity) & ","
        strSQL = strSQL & "SubBizCode='" & G_objService.SB_FormatSQLString(strSubBizCode) & "'"
        strSQL = strSQL & " Where ShopItemDtlID=" & CStr(lShopItemDtlID)


        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' ShopItemDtlID is not listed here; SaveToDB takes it from DB_GetInsertID. The value list must
    ''' follow the column list's order, so a column added to one list has to be added at the same
    ''' position in the other.
    ''' </summary>
    Private Function GetInsertSQL() As String
        'Comments : 生成新增数据的语句SQL
        'Parameter: 无
        'Returns  : String 返回SQL语句

        Dim strSQL As String
        strSQL = "Insert Into B2CShopItemDtl ("

        strSQL = strSQL & "ShopItemID,"
        strSQL = strSQL & "ShopID,"
        strSQL = strSQL & "ShopItemCode,"
        strSQL = strSQL & "ShopSkuCode,"
        strSQL = strSQL & "MaterialNo,"
        strSQL = strSQL & "Property1,"
        strSQL = strSQL & "Property2,"
        strSQL = strSQL & "Properties,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "Volumn,"
        strSQL = strSQL & "Weight,"
        strSQL = strSQL & "Quantity,"
        strSQL = strSQL & "SubBizCode"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & CStr(lShopItemID) & ","
        strSQL = strSQL & CStr(lShopID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopSkuCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperty1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperty2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperties) & "',"
        strSQL = strSQL & CStr(cUnitPrice) & ","
        strSQL = strSQL & CStr(cVolumn) & ","
        strSQL = strSQL & CStr(cWeight) & ","
        strSQL = strSQL & CStr(cQuantity) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubBizCode) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' Resets every field to its empty value and the status to SysObjNew, so the next SaveToDB
    ''' inserts. The -1 keys are the no-row marker that the lKey &lt; 0 checks rely on. ErrorMessage
    ''' is not touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        'Purpose  : 清除BO中的所有字段数据
        'Inputs   : None
        'Outputs  : None
        lObjStatus = SysObjStatusConstants.SysObjNew

        lShopItemDtlID = -1
        lShopItemID = -1 '定单商品明细表ID
        lShopID = -1
        strShopItemCode = ""
        strShopSkuCode = ""
        strMaterialNo = ""
        strProperty1 = ""
        strProperty2 = ""
        strProperties = ""
        cUnitPrice = 0
        cVolumn = 0
        cWeight = 0
        cQuantity = 0
        strSubBizCode = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()  '设置一个新节点
    End Sub

    ''' <summary>
    ''' Only a loaded object moves to SysObjChanged. A new object stays SysObjNew so it is still
    ''' inserted, and SysObjinvalid stays as it is, so SaveToDB keeps refusing it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNew
            Case SysObjStatusConstants.SysObjChanged
            Case SysObjStatusConstants.SysObjLoadFromDb
                lObjStatus = SysObjStatusConstants.SysObjChanged
            Case SysObjStatusConstants.SysObjinvalid
        End Select
    End Sub


#End Region


End Class
