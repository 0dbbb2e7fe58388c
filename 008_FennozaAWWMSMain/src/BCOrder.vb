' Maps one row of the BCOrder table to an object and generates barcoded detail rows for an order.
' Property setters flag edits through ChangeObjStatus. SaveToDB uses that status to choose an
' INSERT, an UPDATE or no write. LoadFromDB and CopyFromDB fill the fields straight from a
' recordset. SetService must succeed before any database method runs, because every query goes
' through G_objService. MakeBarCode loads the order, builds a 13-character prefix from its cargo's
' rule, adds three date characters, marks the order finished, then inserts MakeCount detail rows
' with four-digit serials.
Imports Fennoza.CalvoBex.SysConst
Imports ADODB


Public Class BCOrder
  Inherits CalvoBex.SysBaseCargo

  '#Region "1 设置和初始化(3)：构造，设置数据服务，设置新建对象"

  Private lObjStatus As SysObjStatusConstants
  ''' <summary>
  ''' ClearData leaves a new object with ID -1 and status UNDEFINED, so its first SaveToDB inserts a
  ''' row.
  ''' </summary>
  Public Sub New()
    '装载默认设置
    Call SetDefaultNew()
  End Sub


  ''' <summary>
  ''' Failure paths either set this text or append ErrorToString to it, and no method here resets it
  ''' first, so text from earlier failures can remain.
  ''' </summary>
  Private strErrorMsg As String
  ''' <summary>
  ''' The service is stored only when it is already connected. On False, any service set earlier
  ''' stays in place.
  ''' </summary>
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    If objSvc.DB_IsConnect() Then
      G_objService = objSvc
      Return True
    Else
      Return False
    End If
  End Function

  '#End Region

  '#Region "2 基本属性(2)+：状态属性，错误信息属性"
  ''' 实体状态
  ''' 仅删除或新增对象应改此属性,其他改变均获系统自动设置为修改,用户可检测
  Public Property ObjStatus() As SysObjStatusConstants
    Get
      ' Only the setter below changes this directly; field setters move it from FETCHED to UPDATED
      ' through ChangeObjStatus.
      Return lObjStatus
    End Get
    Set(ByVal value As SysObjStatusConstants)
      ' The setter bypasses ChangeObjStatus, so callers can force DELETED or UNDEFINED, for
      ' example to make SaveToDB insert again.
      If lObjStatus <> value Then
        lObjStatus = value
      End If
    End Set
  End Property

  ''' 错误信息属性方法
  Public ReadOnly Property ErrorMessage() As String
    Get
      Return strErrorMsg
    End Get
  End Property

  '#End Region

  '#Region "3 公共属性(n)：所有字段值的属性"
  ''' 标识ID的属性方法
  Private lBCOrderID As Integer
  ''' <summary>
  ''' Setting the ID does not mark the object changed; the ID is only the WHERE key of the UPDATE
  ''' and is never written as a column.
  ''' </summary>
  Public Property BCOrderID() As Integer
    Get
      Return lBCOrderID
    End Get
    Set(ByVal Value As Integer)
      lBCOrderID = Value
    End Set
  End Property
  '实体描述属性
  ' BCOrderFlowNo (Text)
  Private strBCOrderFlowNo As String
  Public Property BCOrderFlowNo() As String
    Get
      Return strBCOrderFlowNo
    End Get
    Set(ByVal Value As String)
      ' Only a real change marks the object. Assigning the same value to a fetched object keeps it
      ' FETCHED, and SaveToDB then skips the write.
      If strBCOrderFlowNo <> Value Then
        strBCOrderFlowNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderCode (Text)
  Private strBCOrderCode As String
  Public Property BCOrderCode() As String
    Get
      Return strBCOrderCode
    End Get
    Set(ByVal Value As String)
      If strBCOrderCode <> Value Then
        strBCOrderCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderDate (DateTime)
  Private dtBCOrderDate As DateTime
  Public Property BCOrderDate() As DateTime
    Get
      Return dtBCOrderDate
    End Get
    Set(ByVal Value As DateTime)
      If dtBCOrderDate <> Value Then
        dtBCOrderDate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderObjectNo (Text)
  Private strBCOrderObjectNo As String
  Public Property BCOrderObjectNo() As String
    Get
      Return strBCOrderObjectNo
    End Get
    Set(ByVal Value As String)
      If strBCOrderObjectNo <> Value Then
        strBCOrderObjectNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderCargoNo (Text)
  Private strBCOrderCargoNo As String
  Public Property BCOrderCargoNo() As String
    Get
      Return strBCOrderCargoNo
    End Get
    Set(ByVal Value As String)
      If strBCOrderCargoNo <> Value Then
        strBCOrderCargoNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderNote (Text)
  Private strBCOrderNote As String
  Public Property BCOrderNote() As String
    Get
      Return strBCOrderNote
    End Get
    Set(ByVal Value As String)
      If strBCOrderNote <> Value Then
        strBCOrderNote = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' MakeCount (Int)
  Private lMakeCount As Integer
  Public Property MakeCount() As Integer
    Get
      Return lMakeCount
    End Get
    Set(ByVal Value As Integer)
      If lMakeCount <> Value Then
        lMakeCount = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' MakingDate (DateTime)
  Private dtMakingDate As DateTime
  Public Property MakingDate() As DateTime
    Get
      Return dtMakingDate
    End Get
    Set(ByVal Value As DateTime)
      If dtMakingDate <> Value Then
        dtMakingDate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' MakingPersonNo (Text)
  Private strMakingPersonNo As String
  Public Property MakingPersonNo() As String
    Get
      Return strMakingPersonNo
    End Get
    Set(ByVal Value As String)
      If strMakingPersonNo <> Value Then
        strMakingPersonNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' DepartmentNo (Text)
  Private strDepartmentNo As String
  Public Property DepartmentNo() As String
    Get
      Return strDepartmentNo
    End Get
    Set(ByVal Value As String)
      If strDepartmentNo <> Value Then
        strDepartmentNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderOverFlag (Int)
  Private lBCOrderOverFlag As Integer
  ''' <summary>
  ''' MakeBarCode treats any value above 0 as finished and refuses to run again, and sets it to 1
  ''' itself.
  ''' </summary>
  Public Property BCOrderOverFlag() As Integer
    Get
      Return lBCOrderOverFlag
    End Get
    Set(ByVal Value As Integer)
      If lBCOrderOverFlag <> Value Then
        lBCOrderOverFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderOverDate (DateTime)
  Private dtBCOrderOverDate As DateTime
  Public Property BCOrderOverDate() As DateTime
    Get
      Return dtBCOrderOverDate
    End Get
    Set(ByVal Value As DateTime)
      If dtBCOrderOverDate <> Value Then
        dtBCOrderOverDate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  ' BCOrderOverPersonNo (Text)
  Private strBCOrderOverPersonNo As String
  Public Property BCOrderOverPersonNo() As String
    Get
      Return strBCOrderOverPersonNo
    End Get
    Set(ByVal Value As String)
      If strBCOrderOverPersonNo <> Value Then
        strBCOrderOverPersonNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '#End Region

  '#Region "4 实体方法(6)：装载实体，保存更新，删除实体，获取SQL，清空数据，设置默认新建"

  '#Region "实体方法"
  ''' 从数据库中装载实体
  ''' 装载实体,错误返回False
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    ' With no key, the current ID is used. A new object (ID -1) therefore returns False here
    ' before touching the database or the error text.
    On Error GoTo L1
    '如果未指定关键字，装载当前实体
    If lKey < 0 Then lKey = lBCOrderID
    If lKey < 0 Then Return False

    LoadFromDB = False
    If G_objService.DB_IsConnect() Then
      ' LoadDataFromDB writes the private fields directly, so the setters do not fire and the
      ' status is set once below.
      If LoadDataFromDB(lKey) Then
        lBCOrderID = lKey
        LoadFromDB = True
      Else
        '仅装载不成功时才撤消,成功而出错不用ClearData
        GoTo L1
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    '只有所有字段均装载成功，才执行此行
    lObjStatus = SysObjStatusConstants.STATUS_FETCHED
    Return LoadFromDB
' Any failure, including a missing row, wipes every field through ClearData. The object is left
' with ID -1 and status UNDEFINED rather than half loaded.
L1:
    ClearData()
    strErrorMsg &= ErrorToString()
    Return False
  End Function
  ''' 从数据库中拷贝实体
  ''' 拷贝数据库中记录到实体，错误返回False。
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    ' A copy is a loaded row whose ID is reset to -1 and whose status is UNDEFINED, so the next
    ' SaveToDB inserts a new row with the same field values.
    If lKey < 0 Then lKey = lBCOrderID
    If lKey < 0 Then
      '未指定关键字，不处理
      Return False
    End If
    ' Only a fetched object takes this shortcut. An object with unsaved edits is reloaded from the
    ' database, and those edits are lost. On this path the ID is cleared to -1 too, and SaveToDB's
    ' insert path sets the new ID.
    If lKey = lBCOrderID And lObjStatus = SysObjStatusConstants.STATUS_FETCHED Then
      '当前实体为所指定装载实体，直接清空标识ID并设为增加
      lBCOrderID = -1
      lObjStatus = SysObjStatusConstants.STATUS_UNDEFINED
      Return True
    End If
    ' A failed load has already cleared this object through LoadFromDB's error path.
    If LoadFromDB(lKey) Then
      '标识ID清空，设置为增加标志
      lBCOrderID = -1
      lObjStatus = SysObjStatusConstants.STATUS_UNDEFINED
      Return True
    Else
      Return False
    End If
  End Function
  ''' 保存实体
  '''     成功返回True,新增对象记录新ID到标识ID
  '''     失败返回False，原有数据不作更改
  Public Function SaveToDB() As Boolean
    ' The status decides the work: UNDEFINED inserts, UPDATED updates, FETCHED writes nothing, and
    ' anything else is an error.
    On Error GoTo L1
    SaveToDB = False
    If G_objService.DB_IsConnect() Then
      Dim strSQL As String
      Select Case lObjStatus
        Case SysObjStatusConstants.STATUS_UNDEFINED
          '增加情况,定义并赋值标识ID
          If strBCOrderFlowNo.Length = 0 Then strBCOrderFlowNo = G_objService.FL_GenerateFlowNo(510, "")
          strSQL = GetInsertSQL()
          ' The new ID is taken from the service. Only a value above 0 counts as success, and the
          ' object then becomes FETCHED and can be updated later.
          lBCOrderID = G_objService.DB_GetInsertID(strSQL, False)
          If lBCOrderID > 0 Then
            lObjStatus = SysObjStatusConstants.STATUS_FETCHED
            SaveToDB = True
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L1
          End If
        Case SysObjStatusConstants.STATUS_UPDATED
          ' The UPDATE rewrites every column for the current ID, not only the edited ones.
          strSQL = GetUpdateSQL()
          '修改另行更新
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = SysObjStatusConstants.STATUS_FETCHED
            SaveToDB = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo L1
          End If
        Case SysObjStatusConstants.STATUS_FETCHED
          '未作修改
          SaveToDB = True
        Case Else
          '其他状态对象
          strErrorMsg = "当前对象状态错误!"
          GoTo L1
      End Select
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    Return SaveToDB
' Fields stay as they were, so a caller can correct the cause and call SaveToDB again.
L1: '为保存外键对象，不清空
    strErrorMsg &= ErrorToString()
    Return False
  End Function
  ''' 删除实体
  ''' 删除实体,有错返回False,删除当前对象或指定编号
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    ' With no key, the current object's ID is used; an unsaved object (ID -1) fails with a message
    ' and no query.
    If lKey < 0 Then lKey = lBCOrderID
    If lKey < 0 Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Return Delete
    End If

    Delete = False

    If G_objService.DB_IsConnect() Then
      Dim strSQL As String = "Delete From BCOrder Where BCOrderID= " & lKey
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        lObjStatus = SysObjStatusConstants.STATUS_UNDEFINED
        Delete = True
      Else
        strErrorMsg = "删除数据错误!"
        GoTo L1
      End If
      Delete = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If

    ' Fields are cleared even when another key was given. For example, an object holding ID 5 that
    ' calls Delete(7) removes row 7 and is then reset to ID -1.
    Call ClearData()
    Return Delete
L1:
    strErrorMsg &= ErrorToString()
    Return False
  End Function

  '#End Region

  '#Region "内部方法 - 需要更新时改之"
  ''' 过程名称：LoadDataFromDB()
  ''' 从数据库中装载数据,成功返回TRUE
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    ' On a runtime error, L0 appends the error text and closes the recordset if it is still open.
    On Error GoTo L0

    Dim rsData As Recordset '数据存储对象
    '创建记录集,如果错误，直接返回
    rsData = G_objService.DB_ExecSelectSQL("Select * From BCOrder Where BCOrderID = " & lKey, False)
    ' A missing row is not an error here. The method returns False, and LoadFromDB turns that into
    ' a cleared object.
    If rsData.EOF Then
      LoadDataFromDB = False
      rsData.Close()
      Return LoadDataFromDB
    End If
    LoadDataFromDB = True
    '逐一赋实体属性值
    lBCOrderID = G_objService.SB_MyVal(rsData.Fields("BCOrderID").Value)
    strBCOrderFlowNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderFlowNo").Value)
    strBCOrderCode = G_objService.SB_MyTrim(rsData.Fields("BCOrderCode").Value)
    dtBCOrderDate = G_objService.DB_MyDate(rsData.Fields("BCOrderDate").Value)
    strBCOrderObjectNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderObjectNo").Value)
    strBCOrderCargoNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderCargoNo").Value)
    strBCOrderNote = G_objService.SB_MyTrim(rsData.Fields("BCOrderNote").Value)
    lMakeCount = G_objService.SB_MyVal(rsData.Fields("MakeCount").Value)
    dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
    strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
    strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
    lBCOrderOverFlag = G_objService.SB_MyVal(rsData.Fields("BCOrderOverFlag").Value)
    dtBCOrderOverDate = G_objService.DB_MyDate(rsData.Fields("BCOrderOverDate").Value)
    strBCOrderOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("BCOrderOverPersonNo").Value)

    rsData.Close()
    Return LoadDataFromDB

L0:
    strErrorMsg &= ErrorToString()
    If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
    Return False
  End Function

  '更新SQL内部函数
  Friend Function GetUpdateSQL() As String
    ' Strings are escaped through SB_FormatSQLString and quoted, dates are written as yyyy-MM-dd
    ' HH:mm:ss text, and integers go in unquoted. Adding a column means editing this method,
    ' GetInsertSQL, LoadDataFromDB and ClearData together.
    Dim strSQL As String = "Update BCOrder Set "
    strSQL &= "BCOrderFlowNo='" & G_objService.SB_FormatSQLString(strBCOrderFlowNo) & "',"
    strSQL &= "BCOrderCode='" & G_objService.SB_FormatSQLString(strBCOrderCode) & "',"
    strSQL &= "BCOrderDate='" & Format(dtBCOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL &= "BCOrderObjectNo='" & G_objService.SB_FormatSQLString(strBCOrderObjectNo) & "',"
    strSQL &= "BCOrderCargoNo='" & G_objService.SB_FormatSQLString(strBCOrderCargoNo) & "',"
    strSQL &= "BCOrderNote='" & G_objService.SB_FormatSQLString(strBCOrderNote) & "',"
    strSQL &= "MakeCount=" & lMakeCount & ","
    strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
    strSQL &= "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
    strSQL &= "BCOrderOverFlag=" & lBCOrderOverFlag & ","
    strSQL &= "BCOrderOverDate='" & Format(dtBCOrderOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL &= "BCOrderOverPersonNo='" & G_objService.SB_FormatSQLString(strBCOrderOverPersonNo) & "'"

    strSQL &= " Where BCOrderID=" & lBCOrderID
    Return strSQL
  End Function

  '插入SQL内部函数
  Friend Function GetInsertSQL() As String
    ' BCOrderID is left out so the database assigns it, and SaveToDB reads it back through
    ' DB_GetInsertID. The column list and the value list below must stay in the same order.
    Dim strSQL As String = "Insert Into BCOrder ("
    strSQL &= "BCOrderFlowNo,"
    strSQL &= "BCOrderCode,"
    strSQL &= "BCOrderDate,"
    strSQL &= "BCOrderObjectNo,"
    strSQL &= "BCOrderCargoNo,"
    strSQL &= "BCOrderNote,"
    strSQL &= "MakeCount,"
    strSQL &= "MakingDate,"
    strSQL &= "MakingPersonNo,"
    strSQL &= "DepartmentNo,"
    strSQL &= "BCOrderOverFlag,"
    strSQL &= "BCOrderOverDate,"
    strSQL &= "BCOrderOverPersonNo"
    strSQL &= ") Values("
    strSQL &= "'" & G_objService.SB_FormatSQLString(strBCOrderFlowNo) & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strBCOrderCode) & "',"
    strSQL &= "'" & Format(dtBCOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strBCOrderObjectNo) & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strBCOrderCargoNo) & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strBCOrderNote) & "',"
    strSQL &= lMakeCount & ","
    strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
    strSQL &= lBCOrderOverFlag & ","
    strSQL &= "'" & Format(dtBCOrderOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strBCOrderOverPersonNo) & "'"
    strSQL &= ")"
    Return strSQL
  End Function

  ''' 将各字段属性值清空
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    ' Resets to the state of a new, unsaved object, so a later SaveToDB inserts.
    lObjStatus = SysObjStatusConstants.STATUS_UNDEFINED
    lBCOrderID = -1
    strBCOrderFlowNo = ""
    strBCOrderCode = ""
    ' The order date defaults to the current time, while the other dates default to 1900-01-01
    ' through implicit string conversion.
    dtBCOrderDate = Now()
    strBCOrderObjectNo = ""
    strBCOrderCargoNo = ""
    strBCOrderNote = ""
    lMakeCount = 0
    dtMakingDate = "1900-01-01"
    strMakingPersonNo = ""
    strDepartmentNo = ""
    lBCOrderOverFlag = 0
    dtBCOrderOverDate = "1900-01-01"
    strBCOrderOverPersonNo = ""
  End Sub
  '设置默认新建对象
  Private Sub SetDefaultNew()
    Call ClearData()
  End Sub

  '#End Region

  '#Region "内部方法 - 勿需更新"
  Private Sub ChangeObjStatus()
    '改变对象状态
    Select Case lObjStatus
      ' Only FETCHED moves to UPDATED. A new object that is edited stays UNDEFINED, so it is still
      ' inserted and not updated.
      Case SysObjStatusConstants.STATUS_UNDEFINED
        '新增对象，不变
      Case SysObjStatusConstants.STATUS_UPDATED
        '已修改未更新对象,不变
      Case SysObjStatusConstants.STATUS_FETCHED
        '已保存对象状态,设置为修改
        lObjStatus = SysObjStatusConstants.STATUS_UPDATED
      Case SysObjStatusConstants.STATUS_DELETED
        '已删除对象,不变
    End Select
  End Sub

  '#End Region

  '#End Region

  '#Region "5 共用方法(n):"

  ''' 生成订单条码
  Public Function MakeBarCode(ByVal lMyBCOrderID As Integer) As Boolean
    ' Works on a separate instance loaded by the given ID, not on this object's fields. Errors are
    ' reported through this object's ErrorMessage.
    Dim lp As Integer
    Dim lBCMakeRuleID As Integer
    Dim lNewFlag As Integer

    Dim objBCOrder As New BCOrder
    objBCOrder.SetService(G_objService)

    If Not objBCOrder.LoadFromDB(lMyBCOrderID) Then
      strErrorMsg = "装载数据错误!"
      Return False
    End If
    '检测合法性
    If objBCOrder.BCOrderOverFlag > 0 Then
      strErrorMsg = "已完成，不可重复操作!"
      Return False
    End If
    If objBCOrder.BCOrderOverFlag > 0 Then
      strErrorMsg = "已完成，不可重复操作!"
      Return False
    End If
    ' An order needs at least one item to make, a date on or after 1910-01-01, and non-empty
    ' object and cargo numbers.
    If objBCOrder.MakeCount < 1 Or objBCOrder.BCOrderDate < "1910-01-01" _
    Or objBCOrder.BCOrderObjectNo.Length = 0 Or objBCOrder.BCOrderCargoNo.Length = 0 Then
      strErrorMsg = "请检查订单数据的有效性!"
      Return False
    End If
    '获取入库条码规则ID
    lBCMakeRuleID = -1
    ' The rule is chosen by the order's cargo number, and the first returned row is used.
    Dim strSQL As String = "Select BCMakeRuleID From BCMakeRule"
    strSQL &= " Where BCMakeRule.MakeCargoNo='" & G_objService.SB_FormatSQLString(objBCOrder.BCOrderCargoNo) & "'"
    Dim rsBCMakeRule As Recordset
    rsBCMakeRule = G_objService.DB_ExecSelectSQL(strSQL, False)
    If Not rsBCMakeRule.EOF Then
      lBCMakeRuleID = G_objService.SB_MyVal(rsBCMakeRule.Fields("BCMakeRuleID").Value)
    End If
    If lBCMakeRuleID < 1 Then
      strErrorMsg = "未找到此商品的条码规则!"
      Return False
    End If
    Dim strBarCode As String
    Dim strRuleBarCode As String
    strBarCode = ""
    Dim objBCMakeRule As New BCMakeRule
    objBCMakeRule.SetService(G_objService)
    Call objBCMakeRule.LoadFromDB(lBCMakeRuleID)
    Dim objBCMTCodeType As New BCMTCodeType
    objBCMTCodeType.SetService(G_objService)
    '顺序标志
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType1No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType2No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType3No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType4No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType5No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType6No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType7No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType8No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue
    If objBCMTCodeType.LoadFromDB(G_objService.SB_MyVal(objBCMakeRule.MakeType9No)) Then strBarCode = strBarCode & objBCMTCodeType.CodeValue

    If strBarCode.Length <> 13 Then
      strErrorMsg = "条码格式错误!"
      Return False
    End If
    ' Each date part becomes one character. For 2023-11-25: 2023-2010=13 gives D, month 11 gives
    ' B, day 25 gives R, so the prefix gains DBR.
    strBarCode = strBarCode & SubCvtValue(objBCOrder.BCOrderDate.Year - 2010)
    strBarCode = strBarCode & SubCvtValue(objBCOrder.BCOrderDate.Month)
    strBarCode = strBarCode & SubCvtValue(objBCOrder.BCOrderDate.Day)

    ' This catches date parts SubCvtValue cannot write as one character. A year before 2010 gives
    ' a minus sign and digits, and a year from 2044 on gives an empty string, so the length is not
    ' 16.
    If strBarCode.Length <> 16 Then
      strErrorMsg = "日期格式错误!"
      Return False
    End If
    ' The order is marked finished and saved before any detail row is written. A second call on
    ' the same order then stops at the finished check.
    objBCOrder.BCOrderOverFlag = 1
    objBCOrder.BCOrderOverDate = Now()
    objBCOrder.BCOrderOverPersonNo = G_objService.LG_GetParaStr(101)
    If Not objBCOrder.SaveToDB() Then
      strErrorMsg = objBCOrder.ErrorMessage
      Return False
    End If

    ' With no earlier detail rows, serials start at 0001.
    lNewFlag = 0
    ' Numbering continues across every order with the same barcode prefix, cargo and order day, so
    ' orders on that day do not reuse serials. MAX compares the barcodes as text.
    strSQL = "Select MAX(DtlBarCode) AS MyDtlBarCode From WMSInItemDtl,BCOrder Where WMSInItemDtl.ConBillID=BCOrder.BCOrderID"
    strSQL &= " And WMSInItemDtl.DtlBarCode Like '" & G_objService.SB_FormatSQLString(strBarCode) & "%'"
    strSQL &= " And BCOrder.BCOrderCargoNo='" & G_objService.SB_FormatSQLString(objBCOrder.BCOrderCargoNo) & "'"
    ' The day window is half-open: from midnight of the order date up to, but not including,
    ' midnight of the next day.
    strSQL &= " And (BCOrder.BCOrderDate>='" & Format(objBCOrder.BCOrderDate, "yyyy-MM-dd") & "'"
    strSQL &= " And BCOrder.BCOrderDate<'" & Format(objBCOrder.BCOrderDate.Date.AddDays(1), "yyyy-MM-dd") & "')"
    Dim rsMyData As Recordset
    rsMyData = G_objService.DB_ExecSelectSQL(strSQL, False)
    If Not rsMyData.EOF Then
      strRuleBarCode = G_objService.SB_MyTrim(rsMyData.Fields("MyDtlBarCode").Value)
      If strRuleBarCode.Length > 0 Then
        ' The last four characters of the highest barcode give the last serial used. For example,
        ' a highest value ending 0012 makes the new rows start at 0013.
        lNewFlag = G_objService.SB_MyVal(Right(strRuleBarCode, 4))
      End If
    End If
    Dim objWMSInItemDtl As New WMSInItemDtl
    objWMSInItemDtl.SetService(G_objService)
    Call objWMSInItemDtl.LoadFromDB(lBCMakeRuleID)
    ' ClearData resets the reused detail object before each row, and only ConBillID, MakingDate
    ' and DtlBarCode are set.
    For lp = 1 To objBCOrder.MakeCount
      objWMSInItemDtl.ClearData()
      objWMSInItemDtl.ConBillID = objBCOrder.BCOrderID
      objWMSInItemDtl.MakingDate = Now()
      ' Serials are padded to four digits. For example, lNewFlag 12 and lp 3 give 0015; a total
      ' above 9999 gives five digits.
      objWMSInItemDtl.DtlBarCode = strBarCode & Format(lNewFlag + lp, "0000")
      ' The first failed insert stops the loop. Rows already inserted stay, and the order stays
      ' marked finished.
      If Not objWMSInItemDtl.SaveToDB() Then
        strErrorMsg = "新增数据错误!"
        Return False
      End If
    Next
    Return True
  End Function

  Private Function SubCvtValue(ByVal lValue As Integer) As String
    If (lValue < 10) Then
      SubCvtValue = CStr(lValue)
      Exit Function
    End If
    Select Case lValue - 10
      Case 0
        SubCvtValue = "A"
      Case 1
        SubCvtValue = "B"
      Case 2
        SubCvtValue = "C"
      Case 3
        SubCvtValue = "D"
      Case 4
        SubCvtValue = "E"
      Case 5
        SubCvtValue = "F"
      Case 6
        SubCvtValue = "G"
      Case 7
        SubCvtValue = "H"
      Case 8
        SubCvtValue = "J"
      Case 9
        SubCvtValue = "K"
      Case 10
        SubCvtValue = "L"
      Case 11
        SubCvtValue = "M"
      Case 12
        SubCvtValue = "N"
      Case 13
        SubCvtValue = "P"
      Case 14
        SubCvtValue = "Q"
      Case 15
        SubCvtValue = "R"
      Case 16
        SubCvtValue = "S"
      Case 17
        SubCvtValue = "T"
      Case 18
        SubCvtValue = "U"
      Case 19
        SubCvtValue = "V"
      Case 20
        SubCvtValue = "W"
      Case 21
        SubCvtValue = "X"
      Case 22
        SubCvtValue = "Y"
      Case 23
        SubCvtValue = "Z"
    End Select
  End Function

  '#End Region

End Class
