' Keeps one storage-fee billing header, a WMSOPStkFeeMake row, in memory and drives the two later
' billing stages from it. Load, save and delete go through the shared G_objService. lObjStatus
' decides whether the object is inserted, updated or left alone, and the data property setters,
' apart from StkFeeMakeID, feed ChangeObjStatus. MakeAllCustomer saves one header per customer and
' warehouse pair found in the stock analysis, MakeInItem rebuilds that header's day-by-day item
' rows through SubMakeItemByQty and SubSetFeeMakeItemData, and MakeToOrderFee turns the saved
' items into fee lines through SubMakeFeeFM or SubMakeFeeFMCredit. SetService must succeed first,
' items must exist before export, and the OverFlag of 1 written by export locks the header against
' regeneration, re-export and deletion.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Partial Public Class WMSOPStkFeeMake
    Inherits SysBaseCargo

    '本类的对象状态
    Private lObjStatus As SysObjStatusConstants = 0
    '返回最后一次错误的文本描述
    Private strErrorMsg As String = ""

    '此行数据唯一标识值
    Private lStkFeeMakeID As Integer
    '仓储操作单ID
    Private lOrderBillID As Integer
    '仓储费计费单号
    Private strStkFeeCode As String
    '生成计费单时间
    Private dtMakingDate As Date
    '生成计费人编号
    Private strMakingPersonNo As String
    '仓库编号
    Private strWarehouseNo As String
    '委托计费客户编号
    Private strFeeCustomerNo As String
    '计费对象编号
    Private strFeeObjectNo As String
    '计费目录明细组编号
    Private strStkFeeGrpNo As String
    '计费开始日期
    Private dtFeeFromDate As DateTime
    '计费结束日期
    Private dtFeeToDate As DateTime
    '计费说明
    Private strFeeMakeNote As String

    '费用导出标志
    Private lOverFlag As Integer
    '费用导出时间
    Private dtOverDate As Date
    '费用导出人编号
    Private strOverPersonNo As String

    '费用生成类型
    Private lFeeMakeType As Integer
    '费用生成子类型
    Private lFeeMakeSubType As Integer
    '计费系数
    Private cMultiCount As Decimal
    '计费对象类型
    Private lFeeObjectType As Integer
    '计费规则1类型
    Private lFeeRule1Type As Integer
    '计费规则2类型
    Private lFeeRule2Type As Integer
    '计费规则3类型
    Private lFeeRule3Type As Integer
    '记帐标志  0，应收帐（发给客户的帐单）   1，应付帐（收供应商的帐单）
    Private lRecvPayFlag As Integer

    ''' <summary>
    ''' ClearData leaves the ID at -1 and the status at SOS_NEW, so the first SaveToDB on a fresh
    ''' object inserts a row.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()

    End Sub

    '提供设置数据库服务的方法.
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' The service is stored only when it reports a live connection. On False the previous
        ' G_objService stays in place, and every database call in this class goes through that
        ' field.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc

            Return True
        Else
            Return False
        End If

    End Function

    '提供用户查询对象状态的属性
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Writing the status directly bypasses ChangeObjStatus. A caller can set SOS_CHANGEED
            ' to make SaveToDB issue an update, or SOS_SAVED to make it skip the write.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '提供用户查询出错信息的属性
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '计费单ID属性
    Public Property StkFeeMakeID() As Integer
        Get
            StkFeeMakeID = lStkFeeMakeID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this neither compares values nor marks the object changed.
            ' GetUpdateSQL targets this ID and SaveToDB skips SOS_SAVED objects, so setting only
            ' the ID on a saved object writes nothing.
            lStkFeeMakeID = Value
        End Set
    End Property

    '仓储操作单ID属性
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter follows this pattern: only an actual change calls ChangeObjStatus.
            ' Assigning the current value therefore keeps a saved object at SOS_SAVED and avoids a
            ' needless update.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '生成计费单时间属性
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkFeeCode() As String
        Get
            StkFeeCode = strStkFeeCode
        End Get
        Set(ByVal Value As String)
            ' A value set here survives only updates. SaveToDB replaces it with a generated flow
            ' number when the object is inserted.
            If strStkFeeCode <> Value Then
                strStkFeeCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '生成计费人编号属性
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '仓库编号属性
    Public Property WarehouseNo() As String
        Get
            WarehouseNo = strWarehouseNo
        End Get
        Set(ByVal Value As String)
            If strWarehouseNo <> Value Then
                strWarehouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '委托计费客户编号属性
    Public Property FeeCustomerNo() As String
        Get
            FeeCustomerNo = strFeeCustomerNo
        End Get
        Set(ByVal Value As String)
            If strFeeCustomerNo <> Value Then
                strFeeCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费对象编号属性
    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal Value As String)
            If strFeeObjectNo <> Value Then
                strFeeObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费目录明细组编号属性
    Public Property StkFeeGrpNo() As String
        Get
            StkFeeGrpNo = strStkFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strStkFeeGrpNo <> Value Then
                strStkFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费开始日期属性
    Public Property FeeFromDate() As Date
        Get
            FeeFromDate = dtFeeFromDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeFromDate <> Value Then
                dtFeeFromDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费结束日期属性
    Public Property FeeToDate() As Date
        Get
            FeeToDate = dtFeeToDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeToDate <> Value Then
                dtFeeToDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费说明属性
    Public Property FeeMakeNote() As String
        Get
            FeeMakeNote = strFeeMakeNote
        End Get
        Set(ByVal Value As String)
            If strFeeMakeNote <> Value Then
                strFeeMakeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '费用导出标志属性
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            ' Any nonzero value blocks Delete and MakeInItem, and any positive value blocks
            ' MakeToOrderFee, which itself writes 1 to the stored row when it finishes.
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '费用导出时间属性
    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '费用导出人编号属性
    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '费用生成类型
    Public Property FeeMakeType() As Integer
        Get
            FeeMakeType = lFeeMakeType
        End Get
        Set(ByVal Value As Integer)
            ' MakeInItem charges out quantities on their out day only when this is 0.
            ' SubMakeFeeInItemDayFM also reads it to shorten out lines.
            If lFeeMakeType <> Value Then
                lFeeMakeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '费用生成子类型
    Public Property FeeMakeSubType() As Integer
        Get
            FeeMakeSubType = lFeeMakeSubType
        End Get
        Set(ByVal Value As Integer)
            If lFeeMakeSubType <> Value Then
                lFeeMakeSubType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费系数
    Public Property MultiCount() As Decimal
        Get
            MultiCount = cMultiCount
        End Get
        Set(ByVal Value As Decimal)
            ' Scales every daily in, out and stock quantity in SubSetFeeMakeItemData, so at 0
            ' those quantities, and the fees built from them, come out 0. On insert, SaveToDB
            ' replaces it with system value 21051 whenever that value is non-empty.
            If cMultiCount <> Value Then
                cMultiCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费对象类型
    Public Property FeeObjectType() As Integer
        Get
            FeeObjectType = lFeeObjectType
        End Get
        Set(ByVal Value As Integer)
            If lFeeObjectType <> Value Then
                lFeeObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费规则1类型
    Public Property FeeRule1Type() As Integer
        Get
            FeeRule1Type = lFeeRule1Type
        End Get
        Set(ByVal Value As Integer)
            If lFeeRule1Type <> Value Then
                lFeeRule1Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费规则2类型
    Public Property FeeRule2Type() As Integer
        Get
            FeeRule2Type = lFeeRule2Type
        End Get
        Set(ByVal Value As Integer)
            If lFeeRule2Type <> Value Then
                lFeeRule2Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '计费规则3类型
    Public Property FeeRule3Type() As Integer
        Get
            FeeRule3Type = lFeeRule3Type
        End Get
        Set(ByVal Value As Integer)
            ' SubMakeItemByQty resets this to 0, both in memory and in the stored row, each time
            ' the items are rebuilt.
            If lFeeRule3Type <> Value Then
                lFeeRule3Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '记帐标志  0，应收帐（发给客户的帐单）   1，应付帐（收供应商的帐单）
    Public Property RecvPayFlag() As Integer
        Get
            RecvPayFlag = lRecvPayFlag
        End Get
        Set(ByVal Value As Integer)
            ' Only 0 takes the receivable branches. Any other value, not just 1, selects the cost
            ' fee group, the warehouse-only check in MakeInItem and SubMakeFeeFMCredit on export.
            If lRecvPayFlag <> Value Then
                lRecvPayFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '从数据库中加载一条记录, 可以直接指定标识号lKey加载.
    '加载成功后, 对象的当前状态属性将设置为未更新.
    '如果省略参数lKey, 或者lKey为负数, 将缺省值设定为对象的key属性.
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error jumps to L1, which wipes the object with ClearData, so a load that
        ' reaches L1 leaves no half-filled record behind.
        On Error GoTo L1

        '判断标识号是否已指定
        If lKey < 0 Then
            lKey = lStkFeeMakeID
        End If
        ' A key that is still negative means none was given and the object has none, since
        ' ClearData sets -1. The function then returns False without touching the data or the
        ' error text.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every field except the ID and the status; these are set here
            ' only after a row was found.
            If LoadDataFromDB(lKey) Then
                lStkFeeMakeID = lKey
                LoadFromDB = True
            Else
                ' A missing row adds no message of its own before reaching L1.
                GoTo L1
            End If
        Else
            '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marking the freshly read data SOS_SAVED makes the next real property change switch it to
        ' SOS_CHANGEED.
        lObjStatus = SOS_SAVED

        Exit Function

L1:
        '清除已填入的数据
        ClearData()
        ' Error text is appended to whatever strErrorMsg already holds. It is replaced only where
        ' a method assigns a fresh message, so earlier text can remain in ErrorMessage.
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    '从数据库中加载一条记录, 可以直接指定标识号lKey加载. 与LoadFromDB()的区别是
    '此函数会检查当前数据, 以免重复加载.
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        Dim bResult As Boolean

        bResult = (lKey < 0)
        ' With no key given, the object's own ID is used, as in LoadFromDB. With no usable key at
        ' all, the call returns False with no message.
        If bResult Then
            lKey = lStkFeeMakeID
        End If

        bResult = (lKey < 0)
        If bResult Then
            Exit Function
        End If

        ' Data already loaded and unchanged is reused without a read; the ID is dropped and the
        ' status turns new, as on the reload path.
        bResult = (lKey = lStkFeeMakeID) And (lObjStatus = SOS_SAVED)
        If bResult Then
            lStkFeeMakeID = -1
            lObjStatus = SOS_NEW
            CopyFromDB = True
        Else
            ' LoadFromDB leaves the status at SOS_SAVED; it is overwritten below so the copy
            ' counts as unsaved.
            bResult = LoadFromDB(lKey)
            If bResult Then
                ' With the ID at -1 and the status at SOS_NEW, the next SaveToDB inserts a new row
                ' with a freshly generated StkFeeCode instead of updating the row the data came
                ' from.
                lStkFeeMakeID = -1
                lObjStatus = SOS_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function

    '将当前对象写入数据库
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        ' Every failure branch, and any runtime error, ends at L1. L1 leaves the result False and
        ' only appends error text; unlike LoadFromDB, it does not clear the object.
        On Error GoTo L1

        '检查数据库联结
        If G_objService.DB_IsConnect Then

            ' The status decides the write. SOS_NEW inserts and SOS_CHANGEED updates by ID.
            ' SOS_SAVED writes nothing and still reports success, and any other status,
            ' SOS_DELETED included, fails.
            Select Case lObjStatus

                Case SOS_NEW
                    '新建对象

                    If G_objService.DB_GetSystemValue(21051).Length > 0 Then
                        ' A non-empty system value 21051 overrides whatever MultiCount the caller
                        ' set, but only for new records. The value is fetched twice and parsed
                        ' with SB_MyVal.
                        cMultiCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21051))
                    End If

                    GetDefFeeGrpNo()
                    '生成新的Code
                    strStkFeeCode = G_objService.FL_GenerateFlowNo(1008, "")

                    strSQL = GetInsertSQL()
                    ' The insert statement has no StkFeeMakeID column. The new key comes back from
                    ' DB_GetInsertID, and a result of 0 or less counts as failure.
                    lStkFeeMakeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lStkFeeMakeID > 0 Then
                        lObjStatus = SOS_SAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SOS_CHANGEED
                    '写入数据库
                    GetDefFeeGrpNo()
                    strSQL = GetUpdateSQL()
                    ' The update targets lStkFeeMakeID, so a changed object must still carry the
                    ' ID it was loaded or inserted with.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SOS_SAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SOS_SAVED
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String

        On Error GoTo L1

        ' As in the loaders, a missing key falls back to the object's ID. With none, the call
        ' fails with a prompt for a number.
        If lKey < 0 Then
            lKey = lStkFeeMakeID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then


            ' The load serves only the lock check, where a nonzero OverFlag stops the delete. If
            ' no header row is found, the load clears the object, and the linked rows and the
            ' header are still deleted by key.
            If LoadFromDB(lKey) Then
                If OverFlag <> 0 Then
                    strErrorMsg = "当前状态为已计费完成，不可删除!"
                    Return False
                End If
            End If


            strSQL = "Select OrderFeeID,SvcOrderFee.AccountID,CheckNoteID,SvcAccount.PrintFlag,OverFlag,ReceiveFlag,CheckFlag,ConfirmFlag From SvcOrderFee,SvcAccount Where SvcOrderFee.AccountID=SvcAccount.AccountID And SvcOrderFee.Out5ID=" & lKey
            Dim rs As New Recordset
            G_objService.DB_GetRecordSet(rs, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
            ' Linked fee rows are those whose SvcOrderFee.Out5ID equals the header key, joined to
            ' their SvcAccount rows. The check pass covers all of them before any delete is built,
            ' so one confirmed, printed, checked, received or settled row stops the whole delete.
            If Not rs.EOF Then
                While Not rs.EOF
                    If G_objService.SB_MyVal(rs.Fields("CheckNoteID").Value) > 0 Or G_objService.SB_MyVal(rs.Fields("PrintFlag").Value) > 0 Or G_objService.SB_MyVal(rs.Fields("CheckFlag").Value) > 0 Or G_objService.SB_MyVal(rs.Fields("ReceiveFlag").Value) > 0 Or G_objService.SB_MyVal(rs.Fields("OverFlag").Value) > 0 Or G_objService.SB_MyVal(rs.Fields("ConfirmFlag").Value) > 0 Then
                        strErrorMsg = "已有账单已经确认、开票、对账、签收或者销账，不可操作！"
                        Return False
                    End If
                    rs.MoveNext()
                End While
                strSQL = ""
                ' The static cursor opened above allows this rewind for the second pass.
                rs.MoveFirst()
                While Not rs.EOF
                    If G_objService.SB_MyVal(rs.Fields("AccountID").Value) > 0 Then
                        ' One Delete per row is appended, separated by CRLF, and all of them run
                        ' as a single batch. An AccountID shared by several fee rows is emitted
                        ' once per row.
                        strSQL = strSQL & "Delete SvcAccount Where AccountID=" & G_objService.SB_MyVal(rs.Fields("AccountID").Value) & vbCrLf
                    End If
                    If G_objService.SB_MyVal(rs.Fields("OrderFeeID").Value) > 0 Then
                        strSQL = strSQL & "Delete SvcOrderFee Where OrderFeeID=" & G_objService.SB_MyVal(rs.Fields("OrderFeeID").Value) & vbCrLf
                    End If
                    rs.MoveNext()
                End While
                If strSQL.Length > 0 Then
                    ' The outcome of this batch is not checked; the header delete below runs
                    ' either way.
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If
            End If
            ' The header and its item rows are deleted in one batch. Success leaves the status
            ' SOS_NEW, and ClearData below empties the object.
            strSQL = "Delete From WMSOPStkFeeMake Where StkFeeMakeID=" & lKey & vbCrLf
            strSQL = strSQL & "Delete WMSOPStkFeeMakeItem Where StkFeeMakeID=" & lKey & vbCrLf
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SOS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            Delete = True

        Else
            '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    '初始化所有的属性
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' Reads the header row by key and copies each column through SB_MyVal, SB_MyTrim or
        ' DB_MyDate. Any error goes to L0, which closes the recordset if it is open and returns
        ' False.
        On Error GoTo L0

        Dim rs As Recordset

        rs = G_objService.DB_ExecSelectSQL("Select * From WMSOPStkFeeMake Where StkFeeMakeID = " & lKey, False)
        ' No row returns False with no message. LoadFromDB reacts by clearing the object, while
        ' MakeToOrderFee reports its own text.
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        ' Fields are overwritten one by one, so an error part-way leaves the earlier ones
        ' replaced. LoadFromDB's L1 path then clears them, but MakeToOrderFee calls this directly.
        LoadDataFromDB = True

        '仓储操作单ID
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        '生成计费单时间
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)

        strStkFeeCode = G_objService.SB_MyTrim(rs.Fields("StkFeeCode").Value)
        '生成计费人编号
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        '仓库编号
        strWarehouseNo = G_objService.SB_MyTrim(rs.Fields("WarehouseNo").Value)
        '委托计费客户编号
        strFeeCustomerNo = G_objService.SB_MyTrim(rs.Fields("FeeCustomerNo").Value)
        '计费对象编号
        strFeeObjectNo = G_objService.SB_MyTrim(rs.Fields("FeeObjectNo").Value)
        '计费目录明细组编号
        strStkFeeGrpNo = G_objService.SB_MyTrim(rs.Fields("StkFeeGrpNo").Value)
        '计费开始日期
        dtFeeFromDate = G_objService.DB_MyDate(rs.Fields("FeeFromDate").Value)
        '计费结束日期
        dtFeeToDate = G_objService.DB_MyDate(rs.Fields("FeeToDate").Value)
        '计费说明
        strFeeMakeNote = G_objService.SB_MyTrim(rs.Fields("FeeMakeNote").Value)

        '费用导出标志
        lOverFlag = G_objService.SB_MyVal(rs.Fields("OverFlag").Value)
        '费用导出时间
        dtOverDate = G_objService.DB_MyDate(rs.Fields("OverDate").Value)
        '费用导出人编号
        strOverPersonNo = G_objService.SB_MyTrim(rs.Fields("OverPersonNo").Value)

        '费用生成类型
        lFeeMakeType = G_objService.SB_MyVal(rs.Fields("FeeMakeType").Value)
        '费用生成子类型
        lFeeMakeSubType = G_objService.SB_MyVal(rs.Fields("FeeMakeSubType").Value)
        '计费系数
        cMultiCount = G_objService.SB_MyVal(rs.Fields("MultiCount").Value)
        '计费对象类型
        lFeeObjectType = G_objService.SB_MyVal(rs.Fields("FeeObjectType").Value)
        '计费规则1类型
        lFeeRule1Type = G_objService.SB_MyVal(rs.Fields("FeeRule1Type").Value)
        '计费规则2类型
        lFeeRule2Type = G_objService.SB_MyVal(rs.Fields("FeeRule2Type").Value)
        '计费规则3类型
        lFeeRule3Type = G_objService.SB_MyVal(rs.Fields("FeeRule3Type").Value)

        '记帐标志  0，应收帐（发给客户的帐单）   1，应付帐（收供应商的帐单）
        lRecvPayFlag = G_objService.SB_MyVal(rs.Fields("RecvPayFlag").Value)

        rs.Close()
        Exit Function

L0:
        LoadDataFromDB = False
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    '得到修改对应的SQL指令
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        ' String values are escaped with SB_FormatSQLString and quoted, dates are written as
        ' quoted yyyy-MM-dd HH:mm:ss text, and numbers are concatenated as they are. Every column
        ' is rewritten, not only the changed ones.
        strSQL = "Update WMSOPStkFeeMake Set "
        '仓储操作单ID
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        '生成计费单时间
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '生成计费单号
        strSQL = strSQL & "StkFeeCode='" & G_objService.SB_FormatSQLString(strStkFeeCode) & "',"
        '生成计费人编号
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '仓库编号
        strSQL = strSQL & "WarehouseNo='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        '委托计费客户编号
        strSQL = strSQL & "FeeCustomerNo='" & G_objService.SB_FormatSQLString(strFeeCustomerNo) & "',"
        '计费对象编号
        strSQL = strSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        '计费目录明细组编号
        strSQL = strSQL & "StkFeeGrpNo='" & G_objService.SB_FormatSQLString(strStkFeeGrpNo) & "',"
        '计费开始日期
        strSQL = strSQL & "FeeFromDate='" & Format(dtFeeFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '计费结束日期
        strSQL = strSQL & "FeeToDate='" & Format(dtFeeToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '计费说明
        strSQL = strSQL & "FeeMakeNote='" & G_objService.SB_FormatSQLString(strFeeMakeNote) & "',"

        '费用导出标志
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        '费用导出时间
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '费用导出人编号
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"

        '费用生成类型
        strSQL = strSQL & "FeeMakeType=" & lFeeMakeType & ","
        '费用生成子类型
        strSQL = strSQL & "FeeMakeSubType=" & lFeeMakeSubType & ","
        '计费系数
        strSQL = strSQL & "MultiCount=" & cMultiCount & ","
        '计费对象类型
        strSQL = strSQL & "FeeObjectType=" & lFeeObjectType & ","
        '计费规则1类型
        strSQL = strSQL & "FeeRule1Type=" & lFeeRule1Type & ","
        '计费规则2类型
        strSQL = strSQL & "FeeRule2Type=" & lFeeRule2Type & ","
        '计费规则3类型
        strSQL = strSQL & "FeeRule3Type=" & lFeeRule3Type & ","

        '记帐标志  0，应收帐（发给客户的帐单）   1，应付帐（收供应商的帐单）
        strSQL = strSQL & "RecvPayFlag=" & lRecvPayFlag & ""

        ' Only the row carrying the object's own ID is updated.
        strSQL = strSQL & " Where StkFeeMakeID=" & lStkFeeMakeID

        GetUpdateSQL = strSQL

    End Function

    '得到新增的SQL指令
    Friend Function GetInsertSQL() As String

        Dim strSQL As String

        ' The column list and the value list are built in the same order. A column added to one
        ' must go at the same position in the other, and also into GetUpdateSQL and
        ' LoadDataFromDB.
        strSQL = "Insert Into WMSOPStkFeeMake ("
        '仓储操作单ID
        strSQL = strSQL & "OrderBillID" & ","
        '生成计费单时间
        strSQL = strSQL & "MakingDate" & ","

        strSQL = strSQL & "StkFeeCode" & ","
        '生成计费人编号
        strSQL = strSQL & "MakingPersonNo" & ","
        '仓库编号
        strSQL = strSQL & "WarehouseNo" & ","
        '委托计费客户编号
        strSQL = strSQL & "FeeCustomerNo" & ","
        '计费对象编号
        strSQL = strSQL & "FeeObjectNo" & ","
        '计费目录明细组编号
        strSQL = strSQL & "StkFeeGrpNo" & ","
        '计费开始日期
        strSQL = strSQL & "FeeFromDate" & ","
        '计费结束日期
        strSQL = strSQL & "FeeToDate" & ","
        '计费说明
        strSQL = strSQL & "FeeMakeNote" & ","

        '费用导出标志
        strSQL = strSQL & "OverFlag" & ","
        '费用导出时间
        strSQL = strSQL & "OverDate" & ","
        '费用导出人编号
        strSQL = strSQL & "OverPersonNo" & ","

        '费用生成类型
        strSQL = strSQL & "FeeMakeType" & ","
        '费用生成子类型
        strSQL = strSQL & "FeeMakeSubType" & ","
        '计费系数
        strSQL = strSQL & "MultiCount" & ","
        '计费对象类型
        strSQL = strSQL & "FeeObjectType" & ","
        '计费规则1类型
        strSQL = strSQL & "FeeRule1Type" & ","
        '计费规则2类型
        strSQL = strSQL & "FeeRule2Type" & ","
        '计费规则3类型
        strSQL = strSQL & "FeeRule3Type" & ","

        '记帐标志  0，应收帐（发给客户的帐单）   1，应付帐（收供应商的帐单）
        strSQL = strSQL & "RecvPayFlag" & ""
        ' The column list closes here, and the values follow in the same order.
        strSQL = strSQL & ") Values("
        '仓储操作单ID
        strSQL = strSQL & lOrderBillID & ","
        '生成计费单时间
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkFeeCode) & "',"
        '生成计费人编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '仓库编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        '委托计费客户编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeCustomerNo) & "',"
        '计费对象编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        '计费目录明细组编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkFeeGrpNo) & "',"
        '计费开始日期
        strSQL = strSQL & "'" & Format(dtFeeFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '计费结束日期
        strSQL = strSQL & "'" & Format(dtFeeToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '计费说明
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeMakeNote) & "',"

        '费用导出标志
        strSQL = strSQL & lOverFlag & ","
        '费用导出时间
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '费用导出人编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"

        '费用生成类型
        strSQL = strSQL & lFeeMakeType & ","
        '费用生成子类型
        strSQL = strSQL & lFeeMakeSubType & ","
        '计费系数
        strSQL = strSQL & cMultiCount & ","
        '计费对象类型
        strSQL = strSQL & lFeeObjectType & ","
        '计费规则1类型
        strSQL = strSQL & lFeeRule1Type & ","
        '计费规则2类型
        strSQL = strSQL & lFeeRule2Type & ","
        '计费规则3类型
        strSQL = strSQL & lFeeRule3Type & ","

        '记帐标志  0，应收帐（发给客户的帐单）   1，应付帐（收供应商的帐单）
        strSQL = strSQL & lRecvPayFlag & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    '清除所有属性中已填入的数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets every field to its empty default and the status to SOS_NEW, ready for an insert.
        lObjStatus = SOS_NEW

        ' -1 marks the object as having no stored row; the loaders and Delete treat a negative key
        ' as missing.
        lStkFeeMakeID = -1
        '仓储操作单ID
        lOrderBillID = -1
        '生成计费单号
        strStkFeeCode = ""
        '生成计费单时间
        dtMakingDate = "1900-01-01"
        '生成计费人编号
        strMakingPersonNo = ""
        '仓库编号
        strWarehouseNo = ""
        '委托计费客户编号
        strFeeCustomerNo = ""
        '计费对象编号
        strFeeObjectNo = ""
        '计费目录明细组编号
        strStkFeeGrpNo = ""
        '计费开始日期
        dtFeeFromDate = "1900-01-01"
        '计费结束日期
        dtFeeToDate = "1900-01-01"
        '计费说明
        strFeeMakeNote = ""

        '费用导出标志
        lOverFlag = 0
        '费用导出时间
        dtOverDate = "1900-01-01"
        '费用导出人编号
        strOverPersonNo = ""

        '费用生成类型
        lFeeMakeType = 0
        '费用生成子类型
        lFeeMakeSubType = 0
        '计费系数
        cMultiCount = 0
        '计费对象类型
        lFeeObjectType = 0
        '计费规则1类型
        lFeeRule1Type = 0
        '计费规则2类型
        lFeeRule2Type = 0
        '计费规则3类型
        lFeeRule3Type = 0

        '记帐标志  0，应收帐（发给客户的帐单）   1，应付帐（收供应商的帐单）
        lRecvPayFlag = 0

    End Sub

    '对象初始化处理, 如果需要请修改
    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    Private Sub ChangeObjStatus()

        ' Only a saved object becomes SOS_CHANGEED. A new object stays SOS_NEW, so SaveToDB still
        ' inserts it, and a changed or deleted object keeps its status.
        Select Case lObjStatus

            Case SOS_NEW
            Case SOS_CHANGEED
            Case SOS_SAVED
                lObjStatus = SOS_CHANGEED
            Case SOS_DELETED
        End Select

    End Sub
    '所有客户生成计费单
    Public Function MakeAllCustomer(ByVal lMakeType As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As Integer
        ' Collects the customer and warehouse pairs present in analysis 15010 for the period and
        ' saves one header per pair. No item rows are built here, so each new header still needs
        ' MakeInItem.
        Dim fin As New RenveTor.Finance
        Dim dtCustomer As DataTable

        fin.SetService(G_objService)
        ' The two SQL fragments are passed straight through as extra filters for the in side and
        ' the out side of the analysis.
        dtCustomer = fin.GetWMSAnalysis(15010, True, dtFromDate, dtToDate, strAttSQLIn, strAttSQLOut, False)
        Dim i As Integer
        Dim lCount As Integer
        lCount = 0

        Dim strOldCustomer As String
        Dim strOldWarehouse As String
        Dim lOldMakeID As Integer
        Dim bagItem As WMSOPStkFeeMakeItem
        Dim drMain() As DataRow

        ' These literals only serve as an initial previous pair, so that the first sorted row
        ' starts a group. A first row whose pair equals them would not start one.
        strOldCustomer = "google8888"
        strOldWarehouse = "google9999"
        lOldMakeID = -1
        bagItem = New WMSOPStkFeeMakeItem
        bagItem.SetService(G_objService)

        Try
            If Not dtCustomer Is Nothing Then
                ' Rows with an empty customer or warehouse are dropped. Sorting by customer, then
                ' warehouse, puts equal pairs next to each other, which the change test below
                ' relies on.
                drMain = dtCustomer.Select("LEN(CustomerNo)>0 And LEN(WareHouseNo)>0", "CustomerNo,WareHouseNo")
                For i = 0 To drMain.Length - 1
                    ' A change in either key starts a new header. Example: the sorted pairs
                    ' (C1,W1), (C1,W1), (C1,W2), (C2,W2) create three headers.
                    If strOldCustomer <> drMain(i)("CustomerNo") Or strOldWarehouse <> drMain(i)("WareHouseNo") Then
                        strOldCustomer = drMain(i)("CustomerNo")
                        strOldWarehouse = drMain(i)("WareHouseNo")
                        If strOldCustomer.Length > 0 Then
                            lOldMakeID = SubMakeOneFeeCustomer(strOldCustomer, strOldWarehouse, dtFromDate, dtToDate)
                            ' Only IDs above 0 are counted.
                            If lOldMakeID > 0 Then
                                lCount = lCount + 1
                            End If
                        End If
                    End If

                Next
            End If
        Catch ex As System.Exception
            ' An exception ends the loop. It is logged with the last customer seen, and the count
            ' of headers created so far is still returned.
            G_objService.Sys_WriteDebug("MakeAllCustomer", "CustomerNo=" & strOldCustomer & "--" & ex.Message)
        End Try

        Return lCount
    End Function

    ''' <summary>
    ''' Rebuilds the item rows of one header. It first checks that the header loads, is not
    ''' exported, has the required customer or warehouse and covers a valid period of at most 31
    ''' days; the first failed check sets the message and returns False.
    ''' </summary>
    Public Function MakeInItem(ByVal lFeeMakeID As Integer) As Boolean
        Dim strSQL As String
        Dim lFeeDayCount As Integer
        ' LoadFromDB leaves this object holding the header, and the later steps read its fields,
        ' lStkFeeMakeID included.
        If Not LoadFromDB(lFeeMakeID) Then
            Return False
        End If
        If lOverFlag <> 0 Then
            strErrorMsg = "此仓储计费单已结算，不能重复操作!"
            Return False
        End If
        ' A receivable header (flag 0) needs a customer or a warehouse; any other flag needs a
        ' warehouse.
        If lRecvPayFlag = 0 Then
            If strFeeCustomerNo.Length = 0 And strWarehouseNo.Length = 0 Then
                strErrorMsg = "委托客户和仓库不能同时为空!"
                Return False
            End If
        Else
            If strWarehouseNo.Length = 0 Then
                strErrorMsg = "仓库不能为空!"
                Return False
            End If
        End If
        ' Both fee dates must reach the lower bound used here, and the end must not precede the
        ' start; the values ClearData leaves fall below that bound.
        If DateDiff(DateInterval.Day, CDate("1910-01-01"), dtFeeFromDate) < 0 Or DateDiff(DateInterval.Day, CDate("1910-01-01"), dtFeeToDate) < 0 Or DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) < 0 Then
            strErrorMsg = "请检查开始计费日期和结束计费日期不能为空并且输入正确!"
            Return False
        End If
        ' The count includes both ends. The 1st to the 31st of a month gives 30 + 1 = 31 days and
        ' passes; one more day gives 32 and fails.
        lFeeDayCount = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1
        If lFeeDayCount > 31 Then
            strErrorMsg = "计费周期不能超过一个月!"
            Return False
        End If
        If lOverFlag = 1 Then
            strErrorMsg = "已经导出费用，不可重复生成!"
            Return False
        End If
        ' Existing items are removed first, so a rerun replaces them rather than duplicating them.
        ' The delete is not undone if the rebuild below fails.
        strSQL = "Delete From WMSOPStkFeeMakeItem Where StkFeeMakeID=" & lFeeMakeID
        G_objService.DB_ExecUpdateSQL(strSQL, False)
        If lRecvPayFlag = 0 Then
            ' bRecv follows RecvPayFlag 0. Out quantities count toward the daily fee only when
            ' FeeMakeType is 0.
            Return SubMakeItemByQty(True, IIf(lFeeMakeType = 0, True, False))
        Else
            Return SubMakeItemByQty(False, IIf(lFeeMakeType = 0, True, False))
        End If

    End Function
    ''' <summary>
    ''' Builds a separate header object, fills the maker, time, warehouse, customer and period, and
    ''' inserts it. Every other field keeps its ClearData default, so RecvPayFlag and FeeMakeType
    ''' are 0. Returns the new ID, or -1 when the save fails.
    ''' </summary>
    Private Function SubMakeOneFeeCustomer(ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal dtFromDate As Date, ByVal dtToDate As Date) As Integer
        Dim bagMakeFee As New WMSOPStkFeeMake
        bagMakeFee.SetService(G_objService)

        bagMakeFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
        bagMakeFee.MakingDate = Now()
        bagMakeFee.WarehouseNo = strWareHouseNo
        bagMakeFee.FeeCustomerNo = strCustomerNo
        bagMakeFee.FeeFromDate = dtFromDate
        bagMakeFee.FeeToDate = dtToDate
        bagMakeFee.FeeMakeNote = ""
        If bagMakeFee.SaveToDB() Then
            Return bagMakeFee.StkFeeMakeID
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Turns the item rows of one header into fee lines, then marks the header exported.
    ''' </summary>
    Public Function MakeToOrderFee(ByVal lFeeMakeID As Integer) As Boolean
        ' LoadDataFromDB is used instead of LoadFromDB, so lStkFeeMakeID and lObjStatus are not
        ' updated and a failed read does not clear the object. The fee steps below use the
        ' lFeeMakeID argument together with the loaded fields.
        If Not LoadDataFromDB(lFeeMakeID) Then
            strErrorMsg = "装载WMSOPStkFeeMake错误!"
            Return False
        End If
        If lOverFlag > 0 Then
            strErrorMsg = "已经导出费用，不可重复导出!"
            Return False
        End If
        Dim strSQL As String
        Dim rs As ADODB.Recordset

        ' Each item is joined to its WMSInItem and WMSInMain rows to pick up OrderBillID,
        ' InMainID, CustomerCode and FeeObjectNo. Items without matching in-rows drop out of the
        ' result.
        strSQL = "Select WMSOPStkFeeMakeItem.*,WMSInMain.OrderBillID,WMSInMain.InMainID,WMSInMain.CustomerCode,WMSInMain.FeeObjectNo From WMSOPStkFeeMakeItem,WMSInItem,WMSInMain Where WMSOPStkFeeMakeItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And (WMSOPStkFeeMakeItem.StkFeeMakeID=" & lFeeMakeID & ")"
        rs = New ADODB.Recordset
        ' A static cursor is requested because SubMakeFeeFM and SubMakeFeeFMCredit start with
        ' MoveFirst.
        G_objService.DB_GetRecordSet(rs, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified, -1)
        ' With no joined item rows, nothing is exported and OverFlag is left as it was.
        If rs.EOF Then
            strErrorMsg = "此仓储计费单没有对应的货物库存信息，不可计费!!"
            Return False
        End If
        If lRecvPayFlag = 0 Then
            SubMakeFeeFM(lFeeMakeID, rs)
        Else
            SubMakeFeeFMCredit(lFeeMakeID, rs)
        End If

        ' The header is marked exported, with the server time and the current person, after the
        ' fee step, however many fee lines it produced. From then on MakeInItem, Delete and a
        ' repeat export are refused.
        strSQL = "Update WMSOPStkFeeMake Set OverFlag=1,OverDate=GetDate(),OverPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where StkFeeMakeID=" & lFeeMakeID
        G_objService.DB_ExecUpdateSQL(strSQL, False)
        Return True
    End Function
    ''' <summary>
    ''' Builds a text note for one item row. Consecutive charged days (Feetotal above 0) that share
    ''' the same unit price and the same out-plus-stock weight merge into one line per run, across
    ''' day columns 1 to 31.
    ''' </summary>
    Private Function SubMakeFeeNote(ByVal rs As ADODB.Recordset) As String
        Dim curWT, preWT As Decimal
        Dim curUnitPrice As Decimal
        Dim lDay As Integer
        Dim strItemDayTitle As String
        Dim strNote As String
        Dim lDayCount As Decimal

        strNote = ""
        curUnitPrice = -1
        preWT = -1
        strItemDayTitle = ""
        lDayCount = 0
        lDay = 1
        While lDay <= 31
            ' Days without a fee are skipped without closing the run, so a gap stays inside the
            ' run's date range.
            If G_objService.SB_MyVal(rs.Fields("Feetotal" & lDay).Value) > 0 Then
                curWT = G_objService.SB_MyVal(rs.Fields("OutWT" & lDay).Value) + G_objService.SB_MyVal(rs.Fields("StkWT" & lDay).Value)
                ' A new price or weight closes the previous run, whose end is labelled with the
                ' day before the current one. Example with MultiCount 1: price 2 and weight 5 on
                ' days 1 to 3, then price 3 on day 4, gives a line for days 01 to 03 with 2 × 5 ×
                ' 3 = 30.
                If G_objService.SB_MyVal(rs.Fields("UnitPri" & lDay).Value) <> curUnitPrice Or preWT <> curWT Then
                    If curUnitPrice > 0 Then
                        strNote = strNote & strItemDayTitle & " 到 " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lDay - 1, "00") & "  " & curUnitPrice & "/吨*天 X " & preWT * cMultiCount & "吨 X " & lDayCount & "天 = " & curUnitPrice * preWT * cMultiCount * lDayCount & vbCrLf
                    End If
                    ' Labels take the year and month from FeeFromDate and use the column index as
                    ' the day number.
                    strItemDayTitle = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDay, "00")
                    curUnitPrice = G_objService.SB_MyVal(rs.Fields("UnitPri" & lDay).Value)
                    preWT = curWT
                    lDayCount = 0
                End If
                lDayCount = lDayCount + 1
            End If
            lDay = lDay + 1
        End While
        ' The last open run is written after the loop and ends at day 31, since lDay is then 32.
        If lDayCount > 0 Then
            strNote = strNote & strItemDayTitle & " 到 " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lDay - 1, "00") & "  " & curUnitPrice & "/天 X " & preWT & " X " & lDayCount & "天 = " & curUnitPrice * preWT * lDayCount & vbCrLf
        End If
        Return strNote
    End Function
    ''' <summary>
    ''' Replaces the contents of oFeeRule with the type 202 rules of one fee group, ordered by
    ''' StkFromDayCount, an order SubCvtStkDayToUnitPrice relies on. Because the table is cleared
    ''' first, a second call replaces the rules of the first.
    ''' </summary>
    Private Sub SubLoadFeeRule(ByVal strFeeGrpNo As String, ByVal oFeeRule As DataTable)
        Dim strSql As String
        Dim rs As ADODB.Recordset
        Dim drItem As DataRow

        oFeeRule.Rows.Clear()
        strSql = "Select InputFeeType,FeeTypeNo,UnitPrice,StkFromDayCount,StkToDayCount,UnitType From TsInputFee Where InputFeeType=202 And FeeGroupNo='" & Replace(strFeeGrpNo, "'", "''") & "' Order By StkFromDayCount"
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        Do While Not rs.EOF
            drItem = oFeeRule.NewRow
            drItem("FeeTypeNo") = G_objService.SB_MyTrim(rs.Fields("FeeTypeNo").Value)
            drItem("StkFromDayCount") = G_objService.SB_MyVal(rs.Fields("StkFromDayCount").Value)
            drItem("StkToDayCount") = G_objService.SB_MyVal(rs.Fields("StkToDayCount").Value)
            drItem("UnitPrice") = G_objService.SB_MyVal(rs.Fields("UnitPrice").Value)
            drItem("UnitType") = G_objService.SB_MyVal(rs.Fields("UnitType").Value)
            oFeeRule.Rows.Add(drItem)
            rs.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Builds a string of " and ..." conditions for the in-side query, one per non-empty argument,
    ''' with single quotes doubled; an all-empty call returns an empty string. The table names used
    ''' mean the fragment fits only a query that joins WMSInMain, WMSInItem, WMSItCNo and
    ''' SvcOrderBill.
    ''' </summary>
    Private Function SubGetQrySQLWMSIn(ByVal strCustomerNo As String, ByVal strFeeObjNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String, ByVal strCargoCodeNo As String, ByVal strCargoStyleNo As String, ByVal strCargoName As String, ByVal strItemCodeNo As String, Optional ByVal strSectionNo As String = "") As String
        Dim strSQL As String

        strSQL = ""
        If strCustomerNo.Length > 0 Then

            strSQL = strSQL & " and WMSInMain.InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        End If
        If strFeeObjNo.Length > 0 Then

            strSQL = strSQL & " and WMSInMain.FeeObjectNo='" & Replace(strFeeObjNo, "'", "''") & "'"
        End If
        If strWarehouseNo.Length > 0 Then
            strSQL = strSQL & " and WMSInMain.WareHouseNo='" & Replace(strWarehouseNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strSQL = strSQL & " and WMSInItem.InItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        If strCargoName.Length > 0 Then
            ' The cargo name is matched as a substring with LIKE, so % or _ in the input act as
            ' wildcards.
            strSQL = strSQL & " and WMSItCNo.MaterialNameC like '%" & Replace(strCargoName, "'", "''") & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strSQL = strSQL & " and WMSInItem.InItemCargoNo='" & Replace(strCargoCodeNo, "'", "''") & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strSQL = strSQL & " and WMSInItem.InItemStyleNo='" & Replace(strCargoStyleNo, "'", "''") & "'"
        End If
        If strItemCodeNo.Length > 0 Then
            strSQL = strSQL & " and WMSInItem.InItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strSQL = strSQL & " and WMSInItem.InItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        ' SubMakeItemByQty passes the header's StkFeeGrpNo into this slot, so that value filters
        ' SvcOrderBill.SectionNo.
        If strSectionNo.Length > 0 Then
            strSQL = strSQL & " and SvcOrderBill.SectionNo='" & Replace(strSectionNo, "'", "''") & "'"
        End If
        Return strSQL
    End Function

    ''' <summary>
    ''' Out-side counterpart of SubGetQrySQLWMSIn: the customer filters WMSOutMain.OutCustomerNo,
    ''' there is no fee-object argument, and the fragment names the WMSOutMain, WMSOutItem, WMSItCNo
    ''' and SvcOrderBill tables.
    ''' </summary>
    Private Function SubGetQrySQLWMSOut(ByVal strCustomerNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String, ByVal strCargoCodeNo As String, ByVal strCargoStyleNo As String, ByVal strCargoName As String, ByVal strItemCodeNo As String, Optional ByVal strSectionNo As String = "") As String
        Dim strSQL As String

        strSQL = ""
        If strCustomerNo.Length > 0 Then
            strSQL = strSQL & " and WMSOutMain.OutCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        End If
        If strWarehouseNo.Length > 0 Then
            strSQL = strSQL & " and WMSOutMain.WareHouseNo='" & Replace(strWarehouseNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strSQL = strSQL & " and WMSOutItem.OutItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        If strCargoName.Length > 0 Then
            strSQL = strSQL & " and WMSItCNo.MaterialNameC like '%" & Replace(strCargoName, "'", "''") & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strSQL = strSQL & " and WMSOutItem.OutItemCargoNo='" & Replace(strCargoCodeNo, "'", "''") & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strSQL = strSQL & " and WMSOutItem.OutItemStyleNo='" & Replace(strCargoStyleNo, "'", "''") & "'"
        End If
        If strItemCodeNo.Length > 0 Then
            strSQL = strSQL & " and WMSOutItem.OutItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strSQL = strSQL & " and WMSOutItem.OutItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        If strSectionNo.Length > 0 Then
            strSQL = strSQL & " and SvcOrderBill.SectionNo='" & Replace(strSectionNo, "'", "''") & "'"
        End If
        Return strSQL
    End Function
    Private Sub GetDefFeeGrpNo()
    End Sub
    ''' <summary>
    ''' Fills one item with the per-day in, out and stock quantities of analysis row lRowIdx. Each
    ''' day is priced by how long the goods have been stored, using the tiered rules of the row's
    ''' fee group, and the sum goes to TotalFee.
    ''' </summary>
    Private Sub SubSetFeeMakeItemData(ByVal bRecv As Boolean, ByVal oMakeItem As WMSOPStkFeeMakeItem, ByVal oData As DataTable, ByVal lRowIdx As Integer, ByVal dtFeeFromDate As Date, ByVal dtFeeToDate As Date, ByVal strMakeFeeGrpNo As String, ByVal bStockOutCacuFee As Boolean)
        Dim dtStkDate As Date
        Dim dtInMainDate As Date
        Dim oFeeRule As DataTable
        Dim strFeeGrpNo As String
        ' The rule table mirrors the columns SubLoadFeeRule fills.
        oFeeRule = New DataTable
        oFeeRule.Columns.Add("FeeTypeNo", GetType(System.String))
        oFeeRule.Columns.Add("StkFromDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("StkToDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("UnitPrice", GetType(System.Double))
        oFeeRule.Columns.Add("UnitType", GetType(System.Int32))

        strFeeGrpNo = ""
        ' Receivable items take the row's InFeeGrpNo, payable ones its InCostGrpNo.
        If bRecv Then
            strFeeGrpNo = oData.Rows(lRowIdx).Item("InFeeGrpNo")
        Else
            strFeeGrpNo = oData.Rows(lRowIdx).Item("InCostGrpNo")
        End If

        If strFeeGrpNo.Length > 0 Then
            SubLoadFeeRule(strFeeGrpNo, oFeeRule)
        End If
        ' A non-empty make-level group replaces the row's group, because SubLoadFeeRule clears the
        ' table first. SubMakeItemByQty passes an empty string, so there the row's group applies.
        If strMakeFeeGrpNo.Length > 0 Then
            SubLoadFeeRule(strMakeFeeGrpNo, oFeeRule)
        End If

        Dim lDay As Integer
        Dim lFeeDays As Integer
        Dim lStkDays As Integer
        Dim lOutDay As Decimal, lInDay As Decimal
        Dim lStkDay As Decimal
        Dim dtStartFeedDate As Date
        Dim cItemFee As Decimal
        Dim cUnitPrice As Decimal
        Dim cUnitType As Decimal
        Dim dtCurDay As Date
        Dim cCurStkWT As Decimal
        Dim cCurInWT As Decimal, cCurOutWT As Decimal
        Dim strDayTitle As String

        dtInMainDate = G_objService.DB_MyDate(oData.Rows(lRowIdx).Item("InMainDate"))
        dtStkDate = G_objService.DB_MyDate(oData.Rows(lRowIdx).Item("FeeStkInDate"))
        ' Storage is counted from the earlier of InMainDate and FeeStkInDate, the latter only when
        ' it is past the lower date bound.
        If dtStkDate > CDate("1910-01-01") And dtStkDate < dtInMainDate Then
            dtInMainDate = dtStkDate
        End If
        dtStartFeedDate = DateAdd("d", -1, dtFeeFromDate)
        ' Analysis columns are named year-month-day followed by 进, 出 or 存 for in, out and stock,
        ' without zero padding; month 3 day 5 ends in -3-5存. The key built here reads the stock of
        ' the day before the period.
        strDayTitle = Year(dtStartFeedDate) & "-" & Month(dtStartFeedDate) & "-" & Day(dtStartFeedDate) & "存"
        ' PreStkWT is that opening stock divided by 1000, without MultiCount.
        CallByName(oMakeItem, "PreStkWT", CallType.Set, G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(strDayTitle)) / 1000)
        cItemFee = 0
        lFeeDays = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1
        ' Properties are set by name, so the item must expose InWT, OutWT, StkWT, StkDay, UnitPri
        ' and FeeTotal numbered from 1 up to the period length.
        For lDay = 1 To lFeeDays
            dtCurDay = DateAdd(DateInterval.Day, lDay - 1, dtFeeFromDate)

            lInDay = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "进")) * cMultiCount
            lOutDay = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "出")) * cMultiCount
            lStkDay = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "存")) * cMultiCount

            If oFeeRule.Rows.Count > 0 Then
                ' When the first rule's unit type is 11, the raw quantities first pass through
                ' SubCvtPcsToPkg with the row's InItemID and are then scaled by MultiCount.
                If oFeeRule.Rows(0).Item("UnitType") = 11 Then
                    lInDay = SubCvtPcsToPkg(G_objService, G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "进")), 0, G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemID"))) * cMultiCount
                    lOutDay = SubCvtPcsToPkg(G_objService, G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "出")), 0, G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemID"))) * cMultiCount
                    lStkDay = SubCvtPcsToPkg(G_objService, G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "存")), 0, G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemID"))) * cMultiCount
                End If
            End If
            ' Only the first rule decides the unit multiplier, and it is the same every day.
            cUnitType = SubCvtUnitType(lRowIdx, oData, oFeeRule)

            CallByName(oMakeItem, "InWT" & lDay, CallType.Set, lInDay * cUnitType)
            CallByName(oMakeItem, "OutWT" & lDay, CallType.Set, lOutDay * cUnitType)
            CallByName(oMakeItem, "StkWT" & lDay, CallType.Set, lStkDay * cUnitType)

            ' Days before the storage start get quantities, but no stock-day count, price or fee.
            If DateDiff(DateInterval.Day, dtInMainDate, dtCurDay) >= 0 Then
                dtStartFeedDate = G_objService.DB_MyDate(oData.Rows(lRowIdx).Item("FeeBeginDate"))
                If dtStartFeedDate < CDate("1910-01-01") Then
                    dtStartFeedDate = dtInMainDate
                End If
                ' lStkDays counts from the storage start inclusive, but a valid FeeBeginDate later
                ' than the current day sets it to 0. Example: goods come in on day 1 with
                ' FeeBeginDate on day 4. Day 3 gives 0 and no charge; day 4 gives 4 and the price
                ' of the tier covering 4 days.
                lStkDays = DateDiff(DateInterval.Day, dtInMainDate, dtCurDay) + 1
                If dtStartFeedDate > dtCurDay Then
                    lStkDays = 0
                End If
                If lStkDays > 0 Then
                    CallByName(oMakeItem, "StkDay" & lDay, CallType.Set, lStkDays)
                    ' A stock-day count not covered by any rule yields price 0, so that day costs
                    ' nothing.
                    cUnitPrice = SubCvtStkDayToUnitPrice(lStkDays, oFeeRule)
                    CallByName(oMakeItem, "UnitPri" & lDay, CallType.Set, cUnitPrice)
                    ' With bStockOutCacuFee, the out quantity is charged on its out day along with
                    ' the stock; otherwise only stock is charged. Each day's fee is rounded to 2
                    ' places.
                    If bStockOutCacuFee Then
                        CallByName(oMakeItem, "FeeTotal" & lDay, CallType.Set, FormatNumber(cUnitPrice * (lStkDay + lOutDay) * cUnitType, 2))
                    Else
                        CallByName(oMakeItem, "FeeTotal" & lDay, CallType.Set, FormatNumber(cUnitPrice * lStkDay * cUnitType, 2))
                    End If

                    ' TotalFee adds price × (stock + out) × cUnitType, rounded to 2 places,
                    ' whatever bStockOutCacuFee is. It matches the sum of the FeeTotal fields
                    ' when out days are charged.
                    cItemFee = cItemFee + FormatNumber(cUnitPrice * (lStkDay + lOutDay) * cUnitType, 2)
                End If
            End If
        Next

        ' When nothing was charged, each day with in or stock quantity gets the first rule's base
        ' price, or 0 without rules. A price above 0 lets SubMakeFeeFM still pick the item up and
        ' take its zero-fee branch.
        If cItemFee = 0 Then
            For lDay = 1 To lFeeDays
                dtCurDay = DateAdd(DateInterval.Day, lDay - 1, dtFeeFromDate)

                cCurInWT = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "进")) * cMultiCount
                cCurOutWT = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "出")) * cMultiCount
                cCurStkWT = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "存")) * cMultiCount
                If cCurInWT > 0 Or cCurStkWT > 0 Then
                    If oFeeRule.Rows.Count > 0 Then
                        CallByName(oMakeItem, "UnitPri" & lDay, CallType.Set, oFeeRule.Rows(0).Item("UnitPrice"))
                    Else
                        CallByName(oMakeItem, "UnitPri" & lDay, CallType.Set, 0)
                    End If
                End If
            Next
        End If
        oMakeItem.TotalFee = cItemFee
    End Sub
    ''' <summary>
    ''' Prices an item at one flat daily rate taken from the first rule of strMakeFeeGrpNo, with no
    ''' stock-day tiers, no MultiCount and no start-date check. Each day's fee is price × (stock +
    ''' out) × unit multiplier, unrounded; price 2, stock 3, out 1 and multiplier 1 give 8 for that
    ''' day.
    ''' </summary>
    Private Sub SubSetFeeMakeItemDataDebitByPalletDay(ByVal oMakeItem As WMSOPStkFeeMakeItem, ByVal oData As DataTable, ByVal lRowIdx As Integer, ByVal dtFeeFromDate As Date, ByVal dtFeeToDate As Date, ByVal strMakeFeeGrpNo As String)
        Dim oFeeRule As DataTable
        oFeeRule = New DataTable
        oFeeRule.Columns.Add("FeeTypeNo", GetType(System.String))
        oFeeRule.Columns.Add("StkFromDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("StkToDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("UnitPrice", GetType(System.Double))
        oFeeRule.Columns.Add("UnitType", GetType(System.Int32))

        If strMakeFeeGrpNo.Length > 0 Then
            SubLoadFeeRule(strMakeFeeGrpNo, oFeeRule)
        End If
        Dim lDay As Integer
        Dim lFeeDays As Integer
        Dim cTotalFee As Decimal

        Dim dtCurDay As Date
        Dim cCurStkWT As Decimal, cCurInWT As Decimal, cCurOutWT As Decimal
        Dim cUnitType As Decimal
        Dim cFeePal As Decimal

        cFeePal = 0
        If oFeeRule.Rows.Count > 0 Then
            cFeePal = CDec(oFeeRule.Rows(0).Item("UnitPrice"))
        End If
        cTotalFee = 0
        lFeeDays = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1
        For lDay = 1 To lFeeDays
            dtCurDay = DateAdd(DateInterval.Day, lDay - 1, dtFeeFromDate)

            cCurInWT = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "进"))
            cCurOutWT = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "出"))
            cCurStkWT = G_objService.SB_MyVal(oData.Rows(lRowIdx).Item(Year(dtCurDay) & "-" & Month(dtCurDay) & "-" & Day(dtCurDay) & "存"))

            cUnitType = SubCvtUnitType(lRowIdx, oData, oFeeRule)

            CallByName(oMakeItem, "InWT" & lDay, CallType.Set, cCurInWT * cUnitType)
            CallByName(oMakeItem, "OutWT" & lDay, CallType.Set, cCurOutWT * cUnitType)
            CallByName(oMakeItem, "StkWT" & lDay, CallType.Set, cCurStkWT * cUnitType)
            CallByName(oMakeItem, "UnitPri" & lDay, CallType.Set, cFeePal)
            CallByName(oMakeItem, "FeeTotal" & lDay, CallType.Set, cFeePal * (cCurStkWT + cCurOutWT) * cUnitType)
            ' As in SubSetFeeMakeItemData, the total includes cUnitType as the day fields do.
            cTotalFee = cTotalFee + cFeePal * (cCurStkWT + cCurOutWT) * cUnitType
        Next
        oMakeItem.TotalFee = cTotalFee
    End Sub
    ''' <summary>
    ''' Returns the price of the first rule whose inclusive day range holds the count, or 0 if none
    ''' does; the rules arrive sorted by StkFromDayCount. Example: ranges 1–30 at 1.0 and 31–60 at
    ''' 1.5 give 1.5 for 31 days and 0 for 61.
    ''' </summary>
    Private Function SubCvtStkDayToUnitPrice(ByVal lStkDayCount As Integer, ByVal oFeeRule As DataTable) As Decimal
        Dim i As Integer
        For i = 0 To oFeeRule.Rows.Count - 1
            If lStkDayCount >= oFeeRule.Rows(i).Item("StkFromDayCount") And lStkDayCount <= oFeeRule.Rows(i).Item("StkToDayCount") Then
                Return CDec(oFeeRule.Rows(i).Item("UnitPrice"))
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Maps the first rule's unit type to the factor each daily quantity is multiplied by. Without
    ''' rules the factor is 1.
    ''' </summary>
    Private Function SubCvtUnitType(ByVal lRowIdx As Integer, ByVal oData As DataTable, ByVal oFeeRule As DataTable) As Decimal
        Dim lUnitType As Integer
        Dim cNewTon As Decimal
        If oFeeRule.Rows.Count = 0 Then
            Return 1
        End If
        lUnitType = G_objService.SB_MyVal(oFeeRule.Rows(0).Item("UnitType"))
        cNewTon = 0
        ' Types 0 and 4 use the row's InItemWeight, type 1 its InItemVolumn, 13 and 14 the weight
        ' divided by 1000, and 15 the fixed 0.001. Types routed to Case Else return 1.
        Select Case lUnitType
            Case 0
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemWeight"))
            Case 1
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemVolumn"))
            Case 2
            Case 3
                Return 1
            Case 4
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemWeight"))
            Case 6
                Return 1
            Case 9
                Return 1
            Case 10
                Return 1
            Case 11
                Return 1
            Case 12
                Return 1
            Case 13
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemWeight")) / 1000
            Case 14
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx).Item("InItemWeight")) / 1000
            Case 15
                Return 0.001D
            Case 16
            Case Else
                Return 1
        End Select
        Return cNewTon

    End Function
    ''' <summary>
    ''' Regenerates item rows for the loaded header. It queries analysis 15010 for the header's
    ''' period, filtered by its customer, fee object, warehouse and group, prices each row through
    ''' SubSetFeeMakeItemData and inserts all rows in one batch.
    ''' </summary>
    Private Function SubMakeItemByQty(ByVal bRecv As Boolean, Optional ByVal bStockOutCacuFee As Boolean = True) As Boolean
        Dim strSQL As String

        ' The reset happens before the query, so it stays in place even when no rows are found.
        G_objService.DB_ExecUpdateSQL("Update WMSOPStkFeeMake Set FeeRule3Type=0 Where StkFeeMakeID=" & lStkFeeMakeID, False)
        lFeeRule3Type = 0

        Dim rs As DataTable
        Dim lRow As Integer
        Dim strItemWhere, strOutWhere As String

        strItemWhere = SubGetQrySQLWMSIn(strFeeCustomerNo, strFeeObjectNo, strWarehouseNo, "", "", "", "", "", strStkFeeGrpNo)
        strOutWhere = SubGetQrySQLWMSOut(strFeeCustomerNo, strWarehouseNo, "", "", "", "", "", strStkFeeGrpNo)
        Dim fin As New RenveTor.Finance
        fin.SetService(G_objService)
        rs = fin.GetWMSAnalysis(15010, True, dtFeeFromDate, dtFeeToDate, strItemWhere, strOutWhere, False)

        ' An empty result returns False, and the items MakeInItem deleted stay deleted.
        If rs.Rows.Count < 1 Then
            strErrorMsg = "未找到匹配条件的入库货物信息!"
            Return False
        End If
        strSQL = ""
        ' One item object is reused for every row; ClearData before each row keeps the previous
        ' row's values out of the next insert.
        Dim bagMakeFeeItem As New WMSOPStkFeeMakeItem
        bagMakeFeeItem.SetService(G_objService)
        If Not rs Is Nothing Then
            For lRow = 0 To rs.Rows.Count - 1

                bagMakeFeeItem.ClearData()
                bagMakeFeeItem.StkFeeMakeID = lStkFeeMakeID
                bagMakeFeeItem.InItemID = rs.Rows(lRow).Item("InItemID")
                SubSetFeeMakeItemData(bRecv, bagMakeFeeItem, rs, lRow, dtFeeFromDate, dtFeeToDate, "", bStockOutCacuFee)

                ' Inserts are joined with semicolons and executed once; if that execution fails,
                ' the method returns False.
                strSQL = strSQL & bagMakeFeeItem.GetInsertSQL() & ";"
            Next
            If strSQL.Length > 0 Then
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                    strErrorMsg = "保存费用明细错误!"
                    Return False
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Receivable export. For each item row it finds the first priced day and writes fee lines
    ''' through SubMakeFeeInItemDayFM: one for the stock still held on the last day and one per out
    ''' document on each out day. Items with no priced day are skipped, and the collected text is
    ''' run after every six items and once at the end.
    ''' </summary>
    Private Sub SubMakeFeeFM(ByVal lFeeMakeID As Integer, ByVal rs As ADODB.Recordset)
        Dim lFeeDays As Integer
        Dim strAllNote As String
        Dim lNoteCount As Integer

        strAllNote = ""
        lNoteCount = 0
        lFeeDays = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1
        rs.MoveFirst()
        Dim i As Integer
        While Not rs.EOF
            Dim curPriIndex As Integer
            curPriIndex = -1
            ' curPriIndex is the first day with UnitPri above 0; pricing and out days are
            ' considered from there on.
            For i = 1 To lFeeDays
                If curPriIndex < 0 Then
                    If G_objService.SB_MyVal(rs.Fields("UnitPri" & i).Value) > 0 Then
                        curPriIndex = i
                        Exit For
                    End If
                End If
            Next
            If curPriIndex > 0 Then
                ' Items with a zero TotalFee go through type 10 calls that pass quantity 0. Their
                ' lines are labelled as zero-fee and carry no amount, but still record the stock
                ' and the out documents involved.
                If G_objService.SB_MyVal(rs.Fields("TotalFee").Value) = 0 Then
                    If G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value) > 0 Then
                        strAllNote = strAllNote & SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), -1, -1, rs, G_objService.SB_MyTrim(rs.Fields("FeeObjectNo").Value), curPriIndex, 10, lFeeDays, 0, G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value), New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value)))
                    End If
                    For i = 1 To lFeeDays
                        If G_objService.SB_MyVal(rs.Fields("OutWT" & i).Value) > 0 Then
                            Dim sqlSub As String
                            Dim dtCurDay As Date
                            Dim rsCustomer As ADODB.Recordset

                            dtCurDay = DateAdd(DateInterval.Day, i - 1, dtFeeFromDate)
                            ' Out documents are found by a WMSOutPreMain date within the current
                            ' day. Results are grouped per pre-out and out document, so several
                            ' out lines of one document add up to one quantity.
                            sqlSub = "Select WMSOutPreMain.OutPreMainID,WMSOutPreMain.OutMainID,OutCustomerNo,BuyerNo,SUM(WMSOutItem.OutItemQty) as 'OutItemQty',WMSOutMain.CustomerCode,WMSOutMain.TransportCode,WMSOutMain.OutMainID From WMSOutPreMain,WMSOutItem,WMSOutMain,WMSInItem Where WMSOutMain.OutMainID=WMSOutPreMain.OutMainID and  WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=" & G_objService.SB_MyTrim(rs.Fields("InItemID").Value) & " And WMSOutPreMain.OutPreMainDate>='" & Format(dtCurDay, "yyyy-MM-dd") & "' And WMSOutPreMain.OutPreMainDate<='" & Format(dtCurDay, "yyyy-MM-dd") & " 23:59:59'"
                            sqlSub = sqlSub & " group by WMSOutPreMain.OutPreMainID,WMSOutPreMain.OutMainID,OutCustomerNo,BuyerNo,WMSOutMain.CustomerCode,WMSOutMain.TransportCode,WMSOutMain.OutMainID"
                            rsCustomer = G_objService.DB_ExecSelectSQL(sqlSub, False)
                            While Not rsCustomer.EOF
                                strAllNote = strAllNote & SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), G_objService.SB_MyVal(rsCustomer.Fields("OutPreMainID").Value), G_objService.SB_MyVal(rsCustomer.Fields("OutMainID").Value), rs, G_objService.SB_MyTrim(rs.Fields("FeeObjectNo").Value), curPriIndex, 10, curPriIndex, 0, G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value), New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value)))
                                rsCustomer.MoveNext()
                            End While

                        End If
                    Next
                Else
                    If G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value) > 0 Then
                        ' The charged stock line takes the stock on the last day as its quantity,
                        ' priced as type 1 from curPriIndex to the end of the period.
                        strAllNote = strAllNote & SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), -1, -1, rs, G_objService.SB_MyTrim(rs.Fields("FeeObjectNo").Value), curPriIndex, 1, lFeeDays, New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value)), G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value), New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value)))
                    End If
                    For i = curPriIndex To lFeeDays
                        If G_objService.SB_MyVal(rs.Fields("OutWT" & i).Value) > 0 Then
                            Dim sqlSub As String
                            Dim dtCurDay As Date
                            Dim rsOutCustomer As ADODB.Recordset

                            dtCurDay = DateAdd(DateInterval.Day, i - 1, dtFeeFromDate)
                            sqlSub = "Select WMSOutPreMain.OutPreMainID,WMSOutPreMain.OutMainID,OutCustomerNo,BuyerNo,SUM(WMSOutItem.OutItemQty) as 'OutItemQty',WMSOutMain.CustomerCode,WMSOutMain.TransportCode,WMSOutMain.OutMainID From WMSOutPreMain,WMSOutItem,WMSOutMain,WMSInItem Where WMSOutMain.OutMainID=WMSOutPreMain.OutMainID and  WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=" & G_objService.SB_MyTrim(rs.Fields("InItemID").Value) & " And WMSOutPreMain.OutPreMainDate>='" & Format(dtCurDay, "yyyy-MM-dd") & "' And WMSOutPreMain.OutPreMainDate<='" & Format(dtCurDay, "yyyy-MM-dd") & " 23:59:59'"
                            sqlSub = sqlSub & " group by WMSOutPreMain.OutPreMainID,WMSOutPreMain.OutMainID,OutCustomerNo,BuyerNo,WMSOutMain.CustomerCode,WMSOutMain.TransportCode,WMSOutMain.OutMainID"
                            rsOutCustomer = G_objService.DB_ExecSelectSQL(sqlSub, False)
                            While Not rsOutCustomer.EOF
                                ' Each out document gets a type 0 line from curPriIndex up to its
                                ' out day. Its quantity is OutItemQty divided by 1000, and the
                                ' document's TransportCode is the label.
                                strAllNote = strAllNote & SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), G_objService.SB_MyVal(rsOutCustomer.Fields("OutPreMainID").Value), G_objService.SB_MyVal(rsOutCustomer.Fields("OutMainID").Value), rs, G_objService.SB_MyTrim(rs.Fields("FeeObjectNo").Value), curPriIndex, 0, i, New Decimal(G_objService.SB_MyVal(rsOutCustomer.Fields("OutItemQty").Value) / 1000), G_objService.SB_MyTrim(rsOutCustomer.Fields("TransportCode").Value), New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & i).Value)))
                                rsOutCustomer.MoveNext()
                            End While
                        End If
                    Next
                End If
            End If
            lNoteCount = lNoteCount + 1
            ' lNoteCount counts items, so a batch is flushed after the sixth item, and only when
            ' the collected text is not empty.
            If lNoteCount > 5 And strAllNote.Length > 0 Then
                G_objService.DB_ExecUpdateSQL(strAllNote, False)
                strAllNote = ""
                lNoteCount = 0
            End If
            rs.MoveNext()
        End While
        If strAllNote.Length > 0 Then
            G_objService.DB_ExecUpdateSQL(strAllNote, False)
        End If
    End Sub

    '借贷反向的计费，因为是与正常方向相反，所以计算逻辑将调换
    Private Sub SubMakeFeeFMCredit(ByVal lFeeMakeID As Integer, ByVal rs As ADODB.Recordset)
        ' Payable counterpart of SubMakeFeeFM. It has no zero-fee branch, and the fee object is
        ' the header's warehouse. Out lines come from WMSOutMain dates without grouping, so each
        ' out item line gets its own fee line.
        Dim lFeeDays As Integer
        Dim strAllNote As String
        Dim lNoteCount As Integer

        strAllNote = ""
        lNoteCount = 0
        lFeeDays = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1
        rs.MoveFirst()
        Dim i As Integer
        While Not rs.EOF
            Dim curPriIndex As Integer
            curPriIndex = -1
            For i = 1 To lFeeDays
                If curPriIndex < 0 Then
                    If G_objService.SB_MyVal(rs.Fields("UnitPri" & i).Value) > 0 Then
                        curPriIndex = i
                        Exit For
                    End If
                End If
            Next
            If curPriIndex > 0 Then
                If G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value) > 0 Then
                    strAllNote = strAllNote & SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), -1, -1, rs, strWarehouseNo, curPriIndex, 1, lFeeDays, New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value)), G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value), New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & lFeeDays).Value)))
                End If

                For i = curPriIndex To lFeeDays
                    If G_objService.SB_MyVal(rs.Fields("OutWT" & i).Value) > 0 Then
                        Dim strMakeWarehouse As String
                        Dim sqlSub As String
                        Dim dtCurDay As Date
                        Dim rsOutCustomer As ADODB.Recordset

                        strMakeWarehouse = ""
                        dtCurDay = DateAdd(DateInterval.Day, i - 1, dtFeeFromDate)
                        sqlSub = "Select WMSOutPreMain.OutPreMainID,WMSOutPreMain.OutMainID,OutCustomerNo,BuyerNo,WMSOutItem.OutItemQty,WMSOutMain.CustomerCode,WMSOutMain.TransportCode,WMSOutMain.OutMainID From WMSOutPreMain,WMSOutItem,WMSOutMain,WMSInItem Where WMSOutMain.OutMainID=WMSOutPreMain.OutMainID and  WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=" & G_objService.SB_MyTrim(rs.Fields("InItemID").Value) & " And WMSOutMain.OutMainDate>='" & Format(dtCurDay, "yyyy-MM-dd") & "' And WMSOutMain.OutMainDate<='" & Format(dtCurDay, "yyyy-MM-dd") & " 23:59:59'"
                        rsOutCustomer = G_objService.DB_ExecSelectSQL(sqlSub, False)
                        While Not rsOutCustomer.EOF
                            strMakeWarehouse = Me.strWarehouseNo
                            strAllNote = strAllNote & SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), G_objService.SB_MyVal(rsOutCustomer.Fields("OutPreMainID").Value), G_objService.SB_MyVal(rsOutCustomer.Fields("OutMainID").Value), rs, strMakeWarehouse, curPriIndex, 0, i, New Decimal(G_objService.SB_MyVal(rsOutCustomer.Fields("OutItemQty").Value) / 1000), G_objService.SB_MyTrim(rsOutCustomer.Fields("TransportCode").Value), New Decimal(G_objService.SB_MyVal(rs.Fields("StkWT" & i).Value)))
                            rsOutCustomer.MoveNext()
                        End While
                    End If
                Next
            End If
            lNoteCount = lNoteCount + 1
            ' Unlike the receivable path, this flush runs after every six items without checking
            ' whether the collected text is empty.
            If lNoteCount > 5 Then
                G_objService.DB_ExecUpdateSQL(strAllNote, False)
                strAllNote = ""
                lNoteCount = 0
            End If
            rs.MoveNext()
        End While
        If strAllNote.Length > 0 Then
            G_objService.DB_ExecUpdateSQL(strAllNote, False)
        End If
    End Sub
    ''' <summary>
    ''' Splits the days lStartDay to lOutDay into runs of equal UnitPri and hands each run with a
    ''' positive price to SubMakeFeeSaveOneFee. The amount is price × quantity rounded to 2 places,
    ''' times the run's day count.
    ''' </summary>
    Private Function SubMakeFeeInItemDayFM(ByVal lFeeMakeID As Integer, ByVal lFeeMakeItemID As Integer, ByVal lOutPreMainID As Integer, ByVal lOutMainID As Integer, ByVal rs As ADODB.Recordset, ByVal strFeeObjNo As String, ByVal lStartDay As Integer, ByVal lOutType As Integer, ByVal lOutDay As Integer, ByVal lOutQty As Decimal, ByVal strCustomerCode As String, ByVal dStkInQty As Decimal) As String
        Dim strDailyFeeSQL As String
        Dim forDay As Integer
        Dim strDayTitle As String
        Dim forUnitPrice As Decimal = -1
        Dim lStartDayOrg As Integer = lStartDay
        Dim lDayCount As Integer = 1
        Dim strTemp As String

        ' Out lines (lOutType 0) under any FeeMakeType other than 0 do not charge the out day itself. This
        ' matches SubMakeItemByQty, where only FeeMakeType 0 charges out quantities on their out
        ' day.
        If lOutType = 0 And lFeeMakeType <> 0 Then
            lOutDay = lOutDay - 1
        End If
        If lRecvPayFlag = 0 Then

        Else
            ' lDayCount reaches SubMakeFeeSaveOneFee as 1 for receivable headers and 0 otherwise.
            lDayCount = 0
        End If
        strDailyFeeSQL = ""
        ' If lOutDay is below lStartDay, as when an out line on the first priced day is shortened,
        ' the loop does not run and no fee line is written.
        For forDay = lStartDay To lOutDay
            If G_objService.SB_MyVal(rs.Fields("UnitPri" & forDay).Value) <> forUnitPrice Then
                ' Runs whose price is 0 produce no line.
                If forUnitPrice > 0 Then
                    If lOutType = 0 Then
                        strTemp = strCustomerCode & " 出库"
                        ' The run covers indexes lStartDayOrg to forDay - 1. Index i is
                        ' FeeFromDate plus i - 1 days, so the end date is FeeFromDate plus forDay
                        ' - 2.
                        strDayTitle = Format(DateAdd(DateInterval.Day, lStartDayOrg - 1, dtFeeFromDate), "yyyy-MM-dd") & " - " & Format(DateAdd(DateInterval.Day, forDay - 2, dtFeeFromDate), "yyyy-MM-dd") & " 共" & forDay - lStartDayOrg & "天"
                    Else
                        If lOutType = 10 Then
                            strTemp = strCustomerCode & " 0费"
                            ' Type 10 lines are labelled zero-fee with 共0天 whatever the run
                            ' length; type 1 labels add the item's opening stock, PreStkWT.
                            strDayTitle = Format(DateAdd(DateInterval.Day, lStartDayOrg - 1, dtFeeFromDate), "yyyy-MM-dd") & " - " & Format(DateAdd(DateInterval.Day, forDay - 2, dtFeeFromDate), "yyyy-MM-dd") & " 共0天"
                        Else
                            strTemp = strCustomerCode & " 期初库存:" & G_objService.SB_MyTrim(rs.Fields("PreStkWT").Value)
                            strDayTitle = Format(DateAdd(DateInterval.Day, lStartDayOrg - 1, dtFeeFromDate), "yyyy-MM-dd") & " - " & Format(DateAdd(DateInterval.Day, forDay - 2, dtFeeFromDate), "yyyy-MM-dd") & " 共" & forDay - lStartDayOrg & "天"
                        End If
                    End If

                    ' Example: days 1 to 10, quantity 3, price 1.2 on days 1–5 and 1.5 on days
                    ' 6–10. At day 6 the first run is saved as 3.60 × (6 - 1) = 18.00.
                    Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutPreMainID, lOutMainID, strFeeObjNo, lDayCount, forUnitPrice, lOutQty, FormatNumber(forUnitPrice * lOutQty, 2) * (forDay - lStartDayOrg), strDayTitle, strTemp, dStkInQty)
                End If
                forUnitPrice = G_objService.SB_MyVal(rs.Fields("UnitPri" & forDay).Value)
                lStartDayOrg = forDay
            End If
        Next
        ' After a completed For loop, forDay is lOutDay + 1, so the last run closes there: in the
        ' example, 4.50 × (11 - 6) = 22.50.
        If forUnitPrice > 0 Then
            If lOutType = 0 Then
                strTemp = strCustomerCode & " 出库"
                strDayTitle = Format(DateAdd(DateInterval.Day, lStartDayOrg - 1, dtFeeFromDate), "yyyy-MM-dd") & " - " & Format(DateAdd(DateInterval.Day, forDay - 2, dtFeeFromDate), "yyyy-MM-dd") & " 共" & forDay - lStartDayOrg & "天"
            Else
                If lOutType = 10 Then
                    strTemp = strCustomerCode & " 0费"
                    strDayTitle = Format(DateAdd(DateInterval.Day, lStartDayOrg - 1, dtFeeFromDate), "yyyy-MM-dd") & " - " & Format(DateAdd(DateInterval.Day, forDay - 2, dtFeeFromDate), "yyyy-MM-dd") & " 共0天"
                Else
                    strTemp = strCustomerCode & " 期初库存:" & G_objService.SB_MyTrim(rs.Fields("PreStkWT").Value)
                    strDayTitle = Format(DateAdd(DateInterval.Day, lStartDayOrg - 1, dtFeeFromDate), "yyyy-MM-dd") & " - " & Format(DateAdd(DateInterval.Day, forDay - 2, dtFeeFromDate), "yyyy-MM-dd") & " 共" & forDay - lStartDayOrg & "天"
                End If
            End If

            Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutPreMainID, lOutMainID, strFeeObjNo, lDayCount, forUnitPrice, lOutQty, FormatNumber(forUnitPrice * lOutQty, 2) * (forDay - lStartDayOrg), strDayTitle, strTemp, dStkInQty)
        End If
        Return strDailyFeeSQL
    End Function

    ''' <summary>
    ''' Uses the same run splitting as SubMakeFeeInItemDayFM, but on the UnitPriCost day columns.
    ''' The fee object comes from the row's WareHouseNo, a day count of 0 and a stock quantity of 0
    ''' are passed on, and the whole product price × quantity × days is rounded once.
    ''' </summary>
    Private Function SubMakeFeeInItemDayFMCredit(ByVal lFeeMakeID As Integer, ByVal lFeeMakeItemID As Integer, ByVal lOutPreMainID As Integer, ByVal lOutMainID As Integer, ByVal rs As ADODB.Recordset, ByVal lStartDay As Integer, ByVal lOutType As Integer, ByVal lOutDay As Integer, ByVal lOutQty As Decimal, ByVal strCustomerCode As String) As String
        Dim forDay As Integer
        Dim strDayTitle As String
        Dim forUnitPrice As Decimal = -1
        Dim lStartDayOrg As Integer = lStartDay
        Dim strTemp As String
        Dim strDailyFeeSQL As String

        strDailyFeeSQL = ""
        For forDay = lStartDay To lOutDay

            If G_objService.SB_MyVal(rs.Fields("UnitPriCost" & forDay).Value) <> forUnitPrice Then
                If forUnitPrice > 0 Then
                    If lOutType = 0 Then
                        strTemp = strCustomerCode & "出库"
                        ' Titles use FeeFromDate's year and month with the run's day indexes as
                        ' day numbers, so they read as calendar days only when the period starts
                        ' on the 1st.
                        strDayTitle = Format(dtFeeFromDate, "yyyy-MM-") & Format(lStartDayOrg, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(forDay - 1, "") & " 共" & forDay - lStartDayOrg & "天"
                    Else
                        '库存
                        strTemp = strCustomerCode & "库存"
                        strDayTitle = Format(dtFeeFromDate, "yyyy-MM-") & Format(lStartDayOrg, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(forDay - 1, "") & " 共" & forDay - lStartDayOrg & "天"
                    End If

                    Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutPreMainID, lOutMainID, G_objService.SB_MyTrim(rs.Fields("WareHouseNo").Value), 0, forUnitPrice, lOutQty, FormatNumber(forUnitPrice * lOutQty * (forDay - lStartDayOrg), 2), strDayTitle, strTemp, 0)
                End If
                forUnitPrice = G_objService.SB_MyVal(rs.Fields("UnitPriCost" & forDay).Value)
                lStartDayOrg = forDay
            End If
        Next
        If forUnitPrice > 0 Then
            If lOutType = 0 Then
                strTemp = strCustomerCode & "出库"
                strDayTitle = Format(dtFeeFromDate, "yyyy-MM-") & Format(lStartDayOrg, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(forDay - 1, "") & " 共" & forDay - lStartDayOrg & "天"
            Else
                '库存
                strTemp = strCustomerCode & "库存"
                strDayTitle = Format(dtFeeFromDate, "yyyy-MM-") & Format(lStartDayOrg, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(forDay - 1, "") & " 共" & forDay - lStartDayOrg & "天"
            End If

            Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutPreMainID, lOutMainID, G_objService.SB_MyTrim(rs.Fields("WareHouseNo").Value), 0, forUnitPrice, lOutQty, FormatNumber(forUnitPrice * lOutQty * (forDay - lStartDayOrg), 2), strDayTitle, strTemp, 0)
        End If
        Return strDailyFeeSQL
    End Function


End Class
