' Keeps one row of the MMSInMain inbound table in memory and moves it to and from the database
' through the service object given to SetService. A status field tracks whether the values are
' new, loaded or changed: LoadFromDB marks them loaded, each property setter moves loaded to
' changed when a value really changes, and SaveToDB picks an INSERT, an UPDATE or nothing from
' that status. Delete checks the flags and dependent rows before removing the item rows and then
' the header. The Make* methods set or clear the commit and confirm flags of a record chosen by
' key, through a separately loaded instance, and write a log entry. CheckTotal recomputes the
' header totals from MMSInItem, and SetService must be given a connected service before any
' database method is called.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex
''' <summary>
''' An instance holds one header row at a time, and its key is -1 while no stored row is held, as
''' ClearData sets it.
''' </summary>
Public Class MMSInMain
    Inherits CalvoBex.SysBaseCargo

    '*****************************************************************************
    '类名: MMSInMain
    '功能: 操作表MMSInMain的记录
    '***************************************************************************
#Region "模块变量定义"

    '保存对象状态
    Private lObjStatus As SysConst.SysObjStatusConstants

    '保存错误信息
    Private strErrorMsg As String

    '表MMSInMain的字段定义
    '入库计划编号,自动增加主键
    Private lInMainID As Integer
    '入库类型
    Private lInMainType As Integer
    '入库编号
    Private strInMainCode As String
    '入库日期
    Private dtInMainDate As DateTime
    '入库数量
    Private lInMainQty As Decimal
    '入库金额
    Private cInMainAmount As Decimal
    '入库备注
    Private strInMainNote As String
    '制单日期
    Private dtMakingDate As DateTime
    '制单人编号
    Private strMakingPersonNo As String
    '入库员编号
    Private strInPersonNo As String
    '部门号
    Private strDepartmentNo As String
    '半成品单据号
    Private lHBillID As Integer
    '订货单编号
    Private lOrderBillID As Integer
    '入库流水号
    Private strInMainFlowNo As String
    '仓库编号
    Private strWareHouseNo As String
    '入库总包数
    Private lInMainPkgQty As Decimal
    '厂商编号
    Private strVenderNo As String
    '承运标志
    Private lCommitFlag As Integer
    '承运日期
    Private dtCommitDate As DateTime
    '承运人编号
    Private strCommitPersonNo As String
    '入库完成标志
    Private lConfirmFlag As Integer
    '入库完成日期
    Private dtConfirmDate As DateTime
    '入库完成人编号
    Private strConfirmPersonNo As String
    '入库已出库数量
    Private dInMainOutQty As Decimal
    '入库客户编号
    Private strInCustomerNo As String
    '联系人姓名
    Private strCustomerContactor As String
    '联系电话
    Private strCustomerTel As String
    '联系传真（国内）
    Private strCustomerFax As String
    '联系email 
    Private strCustomerEmail As String
    '订舱号
    Private strCustomerCode As String
    '总重量
    Private cInMainWT As Decimal
    '总体积
    Private cInMainVol As Decimal
    '出库计划ID
    Private lOut1ID As Integer
    ''' <summary>
    ''' Out2ID column value; like lOut1ID it is reset to -1 by ClearData and written by both SQL
    ''' builders.
    ''' </summary>
    Private lOut2ID As Integer
    ''' <summary>
    ''' Out3ID column value, handled the same way as lOut1ID and lOut2ID.
    ''' </summary>
    Private lOut3ID As Integer
#End Region

#Region "模块基础函数"

    ''' <summary>
    ''' Every instance starts in the OBJ_NEW state with default values, so SaveToDB on a fresh
    ''' instance inserts a row.
    ''' </summary>
    Sub New()

        ''调用建立默认新记录的过程
        SetDefaultNew()

    End Sub

    '**********************************************************************
    '函数：SetService
    '功能：设置服务器联结
    '**********************************************************************
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        ' Only a connected service is accepted. On False the stored G_objService is left as it
        ' was, and every database method in this class goes through that stored service.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    '**********************************************************************
    '函数：ObjStatus
    '功能：返回或设置当前对象的状态
    '
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)

            ''只有当和当前值不一样时才更新
            If (lObjStatus <> Value) Then

                ' Assigning the status directly bypasses ChangeObjStatus. For example, setting
                ' OBJ_CHG on a new instance makes SaveToDB build an UPDATE with Where InMainID=-1
                ' instead of an INSERT.
                lObjStatus = Value

            End If

        End Set
    End Property

    '**********************************************************************
    '返回或设置上一次错误的信息
    '
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Several error paths append to this text instead of replacing it, so it can still
            ' carry text from an earlier failure.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '**********************************************************************
    '入库计划编号,自动增加主键
    '
    Public Property InMainID() As Integer
        Get
            ' -1 means no stored row is held. Setting the key does not mark the object changed, so
            ' it chooses the key that LoadFromDB, CopyFromDB or Delete use when they are called
            ' without an argument.
            InMainID = lInMainID
        End Get
        Set(ByVal Value As Integer)

            '设置记录主键值时不检查对象状态
            lInMainID = Value

        End Set
    End Property

    '**********************************************************************
    '入库类型
    '
    Public Property InMainType() As Integer
        Get
            InMainType = lInMainType
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lInMainType <> Value) Then

                lInMainType = Value
                ' Example: after LoadFromDB the status is OBJ_LOAD. Setting InMainType from 1 to 2
                ' calls ChangeObjStatus, which makes it OBJ_CHG, so the next SaveToDB issues an
                ' UPDATE. Setting 2 again changes nothing.
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库编号
    '
    Public Property InMainCode() As String
        Get
            InMainCode = strInMainCode
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strInMainCode <> Value) Then

                ' VB string comparison treats Nothing and an empty string as equal, so assigning
                ' Nothing to an empty code does not count as a change.
                strInMainCode = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库日期
    '
    Public Property InMainDate() As DateTime
        Get
            InMainDate = dtInMainDate
        End Get
        Set(ByVal Value As DateTime)

            '只有当和当前值不一样时才更新
            If (dtInMainDate <> Value) Then

                ' Dates default to 1900-01-01 from ClearData, and an unset date is written to the
                ' database as that value by GetInsertSQL and GetUpdateSQL.
                dtInMainDate = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库数量
    '
    Public Property InMainQty() As Decimal
        Get
            InMainQty = lInMainQty
        End Get
        Set(ByVal Value As Decimal)

            '只有当和当前值不一样时才更新
            If (lInMainQty <> Value) Then

                ' The stored quantity is also recomputed by CheckTotal from the item rows, and
                ' MakeInConfirm refuses a record whose stored quantity is 0 or less.
                lInMainQty = Value
                ChangeObjStatus()

            End If

        End Set
    End Property


    '**********************************************************************
    '入库金额
    '
    Public Property InMainAmount() As Decimal
        Get
            InMainAmount = cInMainAmount
        End Get
        Set(ByVal Value As Decimal)

            '只有当和当前值不一样时才更新
            If (cInMainAmount <> Value) Then

                ' The database copy is overwritten by CheckTotal with the sum of the item amounts.
                cInMainAmount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库备注
    '
    Public Property InMainNote() As String
        Get
            InMainNote = strInMainNote
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strInMainNote <> Value) Then

                strInMainNote = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '制单日期
    '
    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)

            '只有当和当前值不一样时才更新
            If (dtMakingDate <> Value) Then

                dtMakingDate = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '制单人编号
    '
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strMakingPersonNo <> Value) Then

                strMakingPersonNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库员编号
    '
    Public Property InPersonNo() As String
        Get
            InPersonNo = strInPersonNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strInPersonNo <> Value) Then

                strInPersonNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '部门号
    '
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strDepartmentNo <> Value) Then

                strDepartmentNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '半成品单据号
    '
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lHBillID <> Value) Then

                ' Defaults to -1 in ClearData, not 0.
                lHBillID = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '订货单编号
    '
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lOrderBillID <> Value) Then

                ' For a new record SaveToDB fills this after the insert, from SubMakeOrderBill. A
                ' copy made by CopyFromDB resets it to -1 so that the copy gets its own order
                ' bill.
                lOrderBillID = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库流水号
    '
    Public Property InMainFlowNo() As String
        Get
            InMainFlowNo = strInMainFlowNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strInMainFlowNo <> Value) Then

                ' If this is empty on a new record, SaveToDB generates a flow number before
                ' inserting. A non-empty value set here is inserted as given.
                strInMainFlowNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '仓库编号
    '
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strWareHouseNo <> Value) Then

                ' MakeInCommit requires this and InCustomerNo to be non-empty. Both are also
                ' passed to SubMakeOrderBill when a new row is saved.
                strWareHouseNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库总包数
    '
    Public Property InMainPkgQty() As Decimal
        Get
            InMainPkgQty = lInMainPkgQty
        End Get
        Set(ByVal Value As Decimal)

            '只有当和当前值不一样时才更新
            If (lInMainPkgQty <> Value) Then

                ' Recomputed in the database by CheckTotal from the InPackageQty of the item rows.
                lInMainPkgQty = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '厂商编号
    '
    Public Property VenderNo() As String
        Get
            VenderNo = strVenderNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strVenderNo <> Value) Then

                strVenderNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '承运标志
    '
    Public Property CommitFlag() As Integer
        Get
            CommitFlag = lCommitFlag
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lCommitFlag <> Value) Then

                ' MakeInCommit and MakeInCommitCancel change this flag by writing the database
                ' directly. Setting it here takes effect only on the next SaveToDB and skips their
                ' checks and log entries. Delete refuses any value above 0.
                lCommitFlag = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '承运日期
    '
    Public Property CommitDate() As DateTime
        Get
            CommitDate = dtCommitDate
        End Get
        Set(ByVal Value As DateTime)

            '只有当和当前值不一样时才更新
            If (dtCommitDate <> Value) Then

                dtCommitDate = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '承运人编号
    '
    Public Property CommitPersonNo() As String
        Get
            CommitPersonNo = strCommitPersonNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strCommitPersonNo <> Value) Then

                strCommitPersonNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库完成标志
    '
    Public Property ConfirmFlag() As Integer
        Get
            ConfirmFlag = lConfirmFlag
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lConfirmFlag <> Value) Then

                ' Delete refuses any value above 0, and MakeInCommitCancel refuses while it equals
                ' 1. MakeInConfirm sets it to 1 and MakeInConfirmCancel sets it back to 0 in the
                ' database.
                lConfirmFlag = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库完成日期
    '
    Public Property ConfirmDate() As DateTime
        Get
            ConfirmDate = dtConfirmDate
        End Get
        Set(ByVal Value As DateTime)

            '只有当和当前值不一样时才更新
            If (dtConfirmDate <> Value) Then

                dtConfirmDate = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库完成人编号
    '
    Public Property ConfirmPersonNo() As String
        Get
            ConfirmPersonNo = strConfirmPersonNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strConfirmPersonNo <> Value) Then

                strConfirmPersonNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库已出库数量
    '
    Public Property InMainOutQty() As Decimal
        Get
            InMainOutQty = dInMainOutQty
        End Get
        Set(ByVal Value As Decimal)

            '只有当和当前值不一样时才更新
            If (dInMainOutQty <> Value) Then

                ' MakeInConfirmCancel refuses while this is above 0. CheckTotal recomputes it from
                ' the InItemOutQty of the items.
                dInMainOutQty = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '入库客户编号
    '
    Public Property InCustomerNo() As String
        Get
            InCustomerNo = strInCustomerNo
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strInCustomerNo <> Value) Then

                ' When this is empty on a new record, SaveToDB fills it with the system value
                ' MMSInDefaultCustomer before inserting.
                strInCustomerNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '联系人姓名
    '
    Public Property CustomerContactor() As String
        Get
            CustomerContactor = strCustomerContactor
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strCustomerContactor <> Value) Then

                strCustomerContactor = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '联系电话
    '
    Public Property CustomerTel() As String
        Get
            CustomerTel = strCustomerTel
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strCustomerTel <> Value) Then

                strCustomerTel = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '联系传真（国内）
    '
    Public Property CustomerFax() As String
        Get
            CustomerFax = strCustomerFax
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strCustomerFax <> Value) Then

                strCustomerFax = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '联系email 
    '
    Public Property CustomerEmail() As String
        Get
            CustomerEmail = strCustomerEmail
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strCustomerEmail <> Value) Then

                strCustomerEmail = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '订舱号
    '
    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Value As String)

            '只有当和当前值不一样时才更新
            If (strCustomerCode <> Value) Then

                ' Passed to SubMakeOrderBill as its last argument when a new row is saved.
                strCustomerCode = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '总重量
    '
    Public Property InMainWT() As Decimal
        Get
            InMainWT = cInMainWT
        End Get
        Set(ByVal Value As Decimal)

            '只有当和当前值不一样时才更新
            If (cInMainWT <> Value) Then

                cInMainWT = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '总体积
    '
    Public Property InMainVol() As Decimal
        Get
            InMainVol = cInMainVol
        End Get
        Set(ByVal Value As Decimal)

            '只有当和当前值不一样时才更新
            If (cInMainVol <> Value) Then

                cInMainVol = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '**********************************************************************
    '出库计划ID
    '
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lOut1ID <> Value) Then

                ' Defaults to -1 and is stored as it stands in the Out1ID column.
                lOut1ID = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    ''' <summary>
    ''' Out2ID and Out3ID follow the same pattern as Out1ID: -1 by default and marked changed only
    ''' on a real change.
    ''' </summary>
    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lOut2ID <> Value) Then

                lOut2ID = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)

            '只有当和当前值不一样时才更新
            If (lOut3ID <> Value) Then

                lOut3ID = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

#End Region

#Region "模块处理函数"

    '**********************************************************************
    '函数：LoadFromDB
    '功能：从SQL Server的数据库中读出保存在数据库中参数值
    '参数：待装载数据库的主键值
    '返回：成功True, 失败False
    '***********************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Runtime errors below jump to GetData_Err, and the explicit failure paths use the same
        ' label.
        On Error GoTo GetData_Err

        '如果没传递参数,那么使用已有数据库的主键值
        If lKey < 0 Then
            lKey = lInMainID
        End If
        ' With no argument the current key is used. A key of -1, as on a new or cleared instance,
        ' returns False at once without touching the fields or the message.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        '数据库是否已经连上
        If (G_objService.DB_IsConnect()) Then

            ' LoadDataFromDB fills every column field except the key. The key is set only after it
            ' succeeds, and on a missing row the error path clears everything instead.
            If Not (LoadDataFromDB(lKey)) Then

                '状态设为错误
                GoTo GetData_Err

            End If

            lInMainID = lKey
            LoadFromDB = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo GetData_Err
        End If

        '设置为数据未改动过的状态
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_LOAD

        ' Reached only after a successful read and after the status has been set to OBJ_LOAD, so
        ' that later setters mark the object changed.
        Exit Function

GetData_Err:

        ' On failure the whole object is reset to defaults, with key -1 and status OBJ_NEW, so a
        ' failed load does not leave a half-filled record that SaveToDB could write. The error
        ' text is appended to any earlier message.
        ClearData(False)
        strErrorMsg = strErrorMsg + ErrorToString()

        LoadFromDB = False

    End Function

    '**********************************************************************
    '函数：CopyFromDB
    '功能：从SQL Server的数据库中读出保存在数据库中参数值
    '      将主键值置空
    '参数：待装载数据库的主键值
    '返回：成功True, 失败False
    '***********************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '如果没传递参数,那么使用已有数据库的主键值
        If lKey < 0 Then
            lKey = lInMainID
        End If

        ' There are three outcomes. With no usable key it fails. If this instance already holds
        ' that key unmodified, the values in memory are reused. Otherwise the row is read again,
        ' which replaces any unsaved edits, even when the status is OBJ_CHG for the same key.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lInMainID And lObjStatus = SysConst.SysObjStatusConstants.OBJ_LOAD Then
            ' The object already holds this record, so it is not read again. As on the reload
            ' path, the key is dropped to -1.
            ClearCopyFields()
            lInMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' Example: copying record 15 with CommitFlag 1 loads it, sets the key to -1, clears
            ' the flow number, order bill and commit and confirm fields, and marks it OBJ_NEW. The
            ' next SaveToDB then inserts a new row with a fresh flow number and order bill.
            lInMainID = -1
            ClearCopyFields()
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            ' When LoadFromDB fails, the object has already been cleared to defaults.
            CopyFromDB = False
        End If

    End Function

    '**********************************************************************
    '函数：SaveToDB
    '功能：保存变更
    '参数：
    '返回：成功True, 失败False
    '***********************************************************************
    Public Function SaveToDB(Optional ByVal lInPreMainID As Integer = -1) As Boolean
        ' Returns True only on the insert, update or unchanged paths. Every failure sets or
        ' appends strErrorMsg.
        On Error GoTo UpdateData_Err

        Dim strSQL As String

        '数据库是否已经连上
        If (G_objService.DB_IsConnect()) Then

            ' The status chooses the action: OBJ_NEW inserts, OBJ_CHG updates and OBJ_LOAD writes
            ' nothing. Any other status, such as OBJ_DEL, is an error.
            Select Case lObjStatus

                Case SysConst.SysObjStatusConstants.OBJ_NEW
                    '增加新记录
                    If strInMainFlowNo.Length = 0 Then
                        ' The flow number is generated before the INSERT, so it is stored with the
                        ' row and can be handed to SubMakeOrderBill afterwards.
                        strInMainFlowNo = G_objService.FL_GenerateFlowNo(SysConst.SysFlowType.InMain, "")
                    End If
                    If strInCustomerNo.Length = 0 Then
                        strInCustomerNo = G_objService.DB_GetSystemValue(SysConst.SysSystemValueType.MMSInDefaultCustomer)
                    End If

                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. The INSERT leaves
                    ' out InMainID so the database assigns it, and a value of 0 or less counts as
                    ' failure.
                    lInMainID = G_objService.DB_GetInsertID(strSQL, False)

                    If lInMainID > 0 Then
                        ' The order bill is made only after the row exists. The INSERT stored the
                        ' in-memory lOrderBillID, -1 for a fresh record, so the new id is written
                        ' back with a separate UPDATE. The field takes the returned value even
                        ' when it is 0 or less, and in that case the row keeps the inserted value.
                        lOrderBillID = SubMakeOrderBill(G_objService, SysConst.SysOBLOuterType.NULL, SysConst.SysOBLInnerType.OrderBillMMSIn, _
                                                        strWareHouseNo, strInCustomerNo, strInMainFlowNo, strCustomerCode)
                        If lOrderBillID > 0 Then
                            G_objService.DB_ExecUpdateSQL("Update MMSInMain Set OrderBillID=" & lOrderBillID & " Where InMainID=" & lInMainID, False)
                        End If

                        ' The status becomes OBJ_LOAD, so a second SaveToDB without edits writes
                        ' nothing.
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_LOAD
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo UpdateData_Err
                    End If

                Case SysConst.SysObjStatusConstants.OBJ_CHG

                    '更新记录
                    strSQL = GetUpdateSQL()

                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then

                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_LOAD

                        ' After a successful UPDATE the status returns to OBJ_LOAD and the
                        ' MakePreMainForMMSInMain procedure runs for this key. Its result is not
                        ' checked, so SaveToDB stays True whatever the procedure does.
                        SaveToDB = True

                        '执行数据库程序
                        ExecProcedure(G_objService, SysConst.SysDBProcedure.MMSInMain, SysConst.SysMDBPType.MakePreMainForMMSInMain, lInMainID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo UpdateData_Err
                    End If

                Case SysConst.SysObjStatusConstants.OBJ_LOAD

                    ' Nothing has changed since the last load or save, so success is reported
                    ' without touching the database.
                    SaveToDB = True

                Case Else     ''内部错误,请与系统设计员联系

                    strErrorMsg = "当前对象状态错误!"
                    GoTo UpdateData_Err

            End Select


        Else

            strErrorMsg = "没有数据库联结!"
            GoTo UpdateData_Err

        End If

        Exit Function

UpdateData_Err:

        ' Explicit failures set strErrorMsg before they jump here, and runtime errors arrive
        ' through On Error. In both cases the runtime error text is appended.
        strErrorMsg = strErrorMsg + ErrorToString()

        SaveToDB = False
    End Function

    '**********************************************************************
    '函数：Delete
    '功能：从数据库中删除此记录
    '**********************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo DeleteData_Err

        Dim strSQL As String

        '如果没传递参数,那么使用已有数据库的主键值
        If lKey < 0 Then
            lKey = lInMainID
        End If

        ' A key is required, either passed in or already held. With -1 the call fails with a
        ' message.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If

        Delete = False

        '数据库是否已经连上
        If (G_objService.DB_IsConnect()) Then

            ' Loading replaces this instance's values with the stored row, which discards unsaved
            ' edits. It also sets OBJ_LOAD, which lets DataCheckDelete reuse the row instead of
            ' reading it again.
            If Not (LoadFromDB(lKey)) Then
                strErrorMsg = "装载数据错误!"
                Delete = False
                Exit Function
            End If

            ' Confirmed or committed records are refused before any dependent rows are checked.
            ' For example, CommitFlag 1 with ConfirmFlag 0 fails at the second test.
            If lConfirmFlag > 0 Then
                strErrorMsg = "入库完成，不可删除!"
                Delete = False
                Exit Function
            End If

            If lCommitFlag > 0 Then
                strErrorMsg = "已采购审核，不可删除!"
                Delete = False
                Exit Function
            End If

            ' DataCheckDelete sets its own message when outbound detail rows or fee rows reference
            ' this record.
            If Not DataCheckDelete(lKey) Then
                Delete = False
                Exit Function
            End If


            ' Items are removed one by one through MMSInItem.Delete, not with a single DELETE
            ' statement, so each item goes through that class's own delete path.
            Dim objSubItem As New MMSInItem
            Dim rsSubItem As Recordset

            objSubItem.SetService(G_objService)

            ' The item keys are read first, and the recordset is closed both on the early exit and
            ' after the loop.
            rsSubItem = G_objService.DB_ExecSelectSQL("Select InItemID from MMSInItem Where InMainID=" & lKey, False)

            Do Until rsSubItem.EOF
                ' The first item that fails stops the loop. Its message is copied and logged with
                ' Sys_WriteDebug. Items deleted before it stay deleted, and the header row stays
                ' in place.
                If Not objSubItem.Delete(rsSubItem.Fields("InItemID").Value) Then
                    strErrorMsg = objSubItem.ErrorMessage
                    G_objService.Sys_WriteDebug("Delete_MMSInMain_DeleteSubItems", _
                                                "InItemID=" & rsSubItem.Fields("InItemID").Value & "  " & objSubItem.ErrorMessage)
                    Delete = False
                    rsSubItem.Close()
                    Exit Function
                End If

                rsSubItem.MoveNext()
            Loop
            rsSubItem.Close()

            strSQL = "Delete From MMSInMain Where InMainID= " & lKey

            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                ' The status returns to OBJ_NEW and ClearData below resets the values, so a later
                ' SaveToDB on this instance would insert a new row.
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteData_Err
            End If

            Delete = True

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo DeleteData_Err

        End If

        ClearData()

        Exit Function

DeleteData_Err:

        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False

    End Function

    '**********************************************************************
    '函数：LoadDataFromDB
    '功能：把数据库的值读入变量
    '参数：lKey(I) - 主键值
    '返回：成功 - True,失败 - False
    '***********************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo GetData_Err

        Dim rsData As Recordset = Nothing

        ' Reads the whole row by key. An empty result returns False with the fields untouched, and
        ' LoadFromDB then clears them.
        rsData = G_objService.DB_ExecSelectSQL("Select * From MMSInMain Where InMainID = " & lKey, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()

            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '改变为指定记录的内容
        lInMainType = G_objService.SB_MyVal(rsData.Fields("InMainType").Value)
        ' Each column goes through a service converter chosen by type: SB_MyVal for numbers and
        ' flags, SB_MyTrim for text and DB_MyDate for dates. The column names must match the
        ' table, because a missing one raises an error and sends control to GetData_Err with some
        ' fields already overwritten.
        strInMainCode = G_objService.SB_MyTrim(rsData.Fields("InMainCode").Value)
        dtInMainDate = G_objService.DB_MyDate(rsData.Fields("InMainDate").Value)
        lInMainQty = G_objService.SB_MyVal(rsData.Fields("InMainQty").Value)
        cInMainAmount = G_objService.SB_MyVal(rsData.Fields("InMainAmount").Value)
        strInMainNote = G_objService.SB_MyTrim(rsData.Fields("InMainNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strInPersonNo = G_objService.SB_MyTrim(rsData.Fields("InPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        lHBillID = G_objService.SB_MyVal(rsData.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        strInMainFlowNo = G_objService.SB_MyTrim(rsData.Fields("InMainFlowNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
        lInMainPkgQty = G_objService.SB_MyVal(rsData.Fields("InMainPkgQty").Value)
        strVenderNo = G_objService.SB_MyTrim(rsData.Fields("VenderNo").Value)
        lCommitFlag = G_objService.SB_MyVal(rsData.Fields("CommitFlag").Value)
        dtCommitDate = G_objService.DB_MyDate(rsData.Fields("CommitDate").Value)
        strCommitPersonNo = G_objService.SB_MyTrim(rsData.Fields("CommitPersonNo").Value)
        lConfirmFlag = G_objService.SB_MyVal(rsData.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(rsData.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(rsData.Fields("ConfirmPersonNo").Value)
        dInMainOutQty = G_objService.SB_MyVal(rsData.Fields("InMainOutQty").Value)
        strInCustomerNo = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
        strCustomerContactor = G_objService.SB_MyTrim(rsData.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(rsData.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(rsData.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(rsData.Fields("CustomerEmail").Value)
        strCustomerCode = G_objService.SB_MyTrim(rsData.Fields("CustomerCode").Value)
        cInMainWT = G_objService.SB_MyVal(rsData.Fields("InMainWT").Value)
        cInMainVol = G_objService.SB_MyVal(rsData.Fields("InMainVol").Value)
        lOut1ID = G_objService.SB_MyVal(rsData.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rsData.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(rsData.Fields("Out3ID").Value)
        rsData.Close()

        Exit Function

GetData_Err:

        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset is closed here only if it was assigned and is still open, because the
        ' error can come before or after the select.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()

        LoadDataFromDB = False
    End Function

    '**********************************************************************
    '函数：GetUpdateSQL
    '功能：生成更新的SQL语句
    '返回：生成的SQL语句
    '***********************************************************************
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Builds one UPDATE covering all 34 data columns from the current field values. Text
        ' passes through SB_FormatSQLString and is wrapped in single quotes, dates are formatted
        ' as yyyy-MM-dd HH:mm:ss in quotes, and numbers are appended as their string form.
        strSQL = "Update MMSInMain Set "
        strSQL = strSQL & "InMainType=" & lInMainType & ","
        ' Example: InMainType 2 and InMainCode A1 produce Update MMSInMain Set
        ' InMainType=2,InMainCode='A1', and so on, up to the Out3ID column and the Where clause on
        ' the key.
        strSQL = strSQL & "InMainCode='" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        strSQL = strSQL & "InMainDate='" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InMainQty=" & lInMainQty & ","
        strSQL = strSQL & "InMainAmount=" & cInMainAmount & ","
        strSQL = strSQL & "InMainNote='" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InPersonNo='" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "InMainFlowNo='" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "InMainPkgQty=" & lInMainPkgQty & ","
        strSQL = strSQL & "VenderNo='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "InMainOutQty=" & dInMainOutQty & ","
        strSQL = strSQL & "InCustomerNo='" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "InMainWT=" & cInMainWT & ","
        strSQL = strSQL & "InMainVol=" & cInMainVol & ","
        strSQL = strSQL & "Out1ID=" & lOut1ID & ","
        strSQL = strSQL & "Out2ID=" & lOut2ID & ","
        ' The last column has no trailing comma. A new column has to be added here, in
        ' GetInsertSQL and in LoadDataFromDB.
        strSQL = strSQL & "Out3ID=" & lOut3ID & "" & ""

        ' The key comes from lInMainID, so the object must hold a stored key. With -1 no row
        ' matches.
        strSQL = strSQL & " Where InMainID=" & lInMainID

        GetUpdateSQL = strSQL
    End Function

    '**********************************************************************
    '函数：GetInsertSQL
    '功能：生成插入的SQL语句
    '返回：生成的SQL语句
    '***********************************************************************
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' Lists the 34 data columns without InMainID, which the database generates. The values
        ' section below must list the same fields in the same order, because the statement pairs
        ' columns and values by position.
        strSQL = "Insert Into MMSInMain ("
        strSQL = strSQL & "InMainType,"
        strSQL = strSQL & "InMainCode,"
        strSQL = strSQL & "InMainDate,"
        strSQL = strSQL & "InMainQty,"
        strSQL = strSQL & "InMainAmount,"
        strSQL = strSQL & "InMainNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "InMainFlowNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "InMainPkgQty,"
        strSQL = strSQL & "VenderNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "InMainOutQty,"
        strSQL = strSQL & "InCustomerNo,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "InMainWT,"
        strSQL = strSQL & "InMainVol,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID"

        strSQL = strSQL & ") Values("
        ' The values follow the column list one for one: numbers bare, text escaped and quoted,
        ' dates formatted and quoted.
        strSQL = strSQL & lInMainType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lInMainQty & ","
        strSQL = strSQL & cInMainAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lHBillID & ","
        ' OrderBillID is inserted with its in-memory value, normally -1, and SaveToDB corrects it
        ' after the order bill is made.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & lInMainPkgQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & dInMainOutQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & cInMainWT & ","
        strSQL = strSQL & cInMainVol & ","
        strSQL = strSQL & lOut1ID & ","
        strSQL = strSQL & lOut2ID & ","
        strSQL = strSQL & lOut3ID & "" & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    '**********************************************************************
    '函数：ClearData
    '功能：清空数据
    '参数：bCopy - 是否拷贝模式，设为True时，不复制InMainID的值
    '***********************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the status to OBJ_NEW and every field to its default: the key and linked ids to
        ' -1, numbers and flags to 0, text to empty and dates to 1900-01-01.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW

        '清空所有属性值
        lInMainID = -1
        lInMainType = 0
        strInMainCode = ""
        ' 1900-01-01 stands for an unset date throughout this class, and the cancel methods write
        ' the same value back to the database.
        dtInMainDate = CDate("1900-01-01")
        lInMainQty = 0
        cInMainAmount = 0
        strInMainNote = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strInPersonNo = ""
        strDepartmentNo = ""
        ' HBillID, OrderBillID and the Out ids use -1 when unset, unlike the other numeric fields,
        ' which use 0.
        lHBillID = -1
        lOrderBillID = -1
        strInMainFlowNo = ""
        strWareHouseNo = ""
        lInMainPkgQty = 0
        strVenderNo = ""
        lCommitFlag = 0
        dtCommitDate = CDate("1900-01-01")
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
        dInMainOutQty = 0
        strInCustomerNo = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strCustomerCode = ""
        cInMainWT = 0
        cInMainVol = 0
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1

    End Sub

    ''' <summary>
    ''' Resets only the fields tied to one stored record's workflow: flow number, order bill, and
    ''' commit and confirm state. A copy therefore starts uncommitted and unconfirmed, and SaveToDB
    ''' generates its own flow number and order bill. All other values are kept.
    ''' </summary>
    Private Sub ClearCopyFields()
        strInMainFlowNo = ""
        lOrderBillID = -1
        lCommitFlag = 0
        dtCommitDate = CDate("1900-01-01")
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
    End Sub

    '**********************************************************************
    '函数：SetDefaultNew
    '功能：设置默认的记录值,当新增一个记录时调用
    '**********************************************************************
    Private Sub SetDefaultNew()
        ' Called from the constructor, so a new instance starts with the ClearData defaults.
        ClearData(False)
    End Sub

    '**********************************************************************
    '函数：ChangeObjStatus
    '功能：根据对象的当前状态,设置对象状态发生变化
    '**********************************************************************
    Private Sub ChangeObjStatus()

        ' Only OBJ_LOAD moves to OBJ_CHG. OBJ_NEW stays new, so edits before the first save still
        ' produce an INSERT, and OBJ_CHG and OBJ_DEL are left as they are.
        Select Case lObjStatus

            Case SysConst.SysObjStatusConstants.OBJ_NEW

            Case SysConst.SysObjStatusConstants.OBJ_CHG

            Case SysConst.SysObjStatusConstants.OBJ_LOAD

                lObjStatus = SysConst.SysObjStatusConstants.OBJ_CHG

            Case SysConst.SysObjStatusConstants.OBJ_DEL

        End Select

    End Sub

#End Region

#Region "自定义公共函数"

    '**********************************************************************
    '函数：DataCheckDelete
    '功能：删除检查
    '**********************************************************************
    Private Function DataCheckDelete(ByVal lKey As Integer) As Boolean


        ' Unlike Delete, this check refuses key 0 as well as negative keys.
        If lKey <= 0 Then
            strErrorMsg = "lInMainID错误!"
            Return False
        End If

        ' Reuses the values already in memory when this instance holds that key unmodified.
        ' Otherwise it reloads, which replaces the fields.
        If Not (lObjStatus = SysConst.SysObjStatusConstants.OBJ_LOAD And lKey = lInMainID) Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "lInMainID装载数据错误!"
                Return False
            End If
        End If


        Dim strSQL As String
        Dim rsData As Recordset

        ' Any outbound pre-item detail row that points at one of this record's items blocks the
        ' delete. For example, one MMSOutPreItemDtl row whose InItemID belongs to an item of
        ' record 15 makes Delete(15) fail.
        strSQL = "Select * From MMSOutPreItemDtl,MMSInItem " & _
                    "Where MMSOutPreItemDtl.InItemID=MMSInItem.InItemID " & _
                    "And (MMSInItem.InMainID=" & lKey & ")"
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If Not rsData.EOF Then
            rsData.Close()
            strErrorMsg = "此入库已有出库,不能删除!"
            Return False
        End If
        rsData.Close()

        ' A fee row in SvcOrderFee carrying this InMainID also blocks the delete.
        strSQL = "Select SvcOrderFee.OrderFeeID " & _
                    "From SvcOrderFee " & _
                    "Where (SvcOrderFee.InMainID=" & lKey & ")"
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If Not rsData.EOF Then
            rsData.Close()
            strErrorMsg = "此入库信息有费用记录,不能删除!"
            Return False
        End If
        rsData.Close()

        ' Reached only when both queries return no rows.
        Return True
    End Function

    '**********************************************************************
    '函数：MakeInConfirm
    '功能：完成入库
    '返回：True-成功  False-失败
    '参数：lKeyID-入库编号ID
    '**********************************************************************
    Public Function MakeInConfirm(ByVal lKeyID As Integer) As Boolean
        Dim bSaveOK As Boolean
        Dim strSQL As String
        Dim objInMain As MMSInMain

        bSaveOK = False
        strSQL = ""

        ' A separate instance is loaded, so confirming neither reads nor changes this instance's
        ' fields or status, and the checks use the state freshly read from the database.
        objInMain = New MMSInMain
        objInMain.SetService(G_objService)

        If Not objInMain.LoadFromDB(lKeyID) Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If
        ' The stored quantity is checked, not the item rows, so the check relies on InMainQty
        ' being current, as CheckTotal keeps it. Confirmation does not look at CommitFlag.
        If objInMain.InMainQty <= 0 Then
            strErrorMsg = "入库记录中没有货物，不可完成！"
            Return False
        End If

        If objInMain.ConfirmFlag > 0 Then
            strErrorMsg = "此入库已完成，不可重复操作！"
            Return False
        End If

        '将数据写入DB
        strSQL = "Update MMSInMain Set ConfirmFlag=1," & _
                    "ConfirmDate=GetDate()," & _
                    "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(SysParaNo.ParaUserNo)) & "' " & _
                    "Where ConfirmFlag=0 And InMainID=" & CStr(lKeyID)

        ' The ConfirmFlag=0 condition in the statement repeats the check above at the database, so
        ' a row confirmed by another caller between the load and the update is not overwritten.
        ' ConfirmDate uses the server's GetDate(), and ConfirmPersonNo uses the user parameter
        ' from LG_GetParaStr.
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' The log entry names the order bill and the key of the loaded record. After logging,
            ' CheckTotal recomputes the header totals from the items.
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "入库完成(ConfirmFlag):N->Y", objInMain.OrderBillID, -1, objInMain.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            bSaveOK = True
            CheckTotal(lKeyID)
        Else
            '保存失败
        End If

        ' A failed update returns False without setting a message here.
        Return bSaveOK

    End Function

    '**********************************************************************
    '函数：MakeInConfirmCancel
    '功能：取消入库完成
    '返回：True-成功  False-失败
    '参数：lKeyID-入库编号ID
    '**********************************************************************
    Public Function MakeInConfirmCancel(ByVal lKeyID As Integer) As Boolean
        Dim bSaveOK As Boolean
        Dim rsData As Recordset
        Dim strSQL As String
        Dim objInMain As MMSInMain

        bSaveOK = False

        objInMain = New MMSInMain
        objInMain.SetService(G_objService)

        If Not objInMain.LoadFromDB(lKeyID) Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If

        ' The cancel is refused while any quantity has gone out, while the record is not
        ' confirmed, and, further down, while any outbound detail row references its items.
        If objInMain.InMainOutQty > 0 Then
            strErrorMsg = "此单已有出库，不可取消入库!"
            Return False
        End If

        If objInMain.ConfirmFlag = 0 Then
            strErrorMsg = "此记录未入库完成！"
            Return False
        End If

        '检查是否有出库记录，有的话程序返回（已配货）
        strSQL = "Select MMSOutPreItemDtl.OutPreItemDtlID " & _
                    "from MMSOutPreItemDtl,MMSInItem,MMSInMain " & _
                    "where MMSOutPreItemDtl.InItemID=MMSInItem.InItemID " & _
                    "And MMSInItem.InMainID=MMSInMain.InMainID " & _
                    "And (MMSInMain.InMainID=" & CStr(lKeyID) & ")"

        ' Joins the outbound pre-item details to this record's items. A single row is enough to
        ' refuse the cancel.
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If Not rsData.EOF Then
            rsData.Close()
            strErrorMsg = "此入库记录有已配货，不可取消入库!"
            Return False
        End If
        rsData.Close()

        '将数据写入DB

        strSQL = "Update MMSInMain Set ConfirmFlag=0," & _
                    "ConfirmDate='1900-01-01'," & _
                    "ConfirmPersonNo='' " & _
                    "Where InMainID=" & lKeyID

        ' The reset values, 1900-01-01 and an empty person number, match the ClearData defaults.
        ' Unlike the confirm, this statement has no ConfirmFlag guard and CheckTotal is not run.
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "取消入库完成(ConfirmFlag):Y->N", objInMain.OrderBillID, -1, objInMain.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            bSaveOK = True
        Else
            '保存失败
        End If

        Return bSaveOK

    End Function

    '**********************************************************************
    '函数：MakeInCommit
    '功能：入库确认收货
    '返回：True-成功  False-失败
    '参数：lKeyID-入库编号ID
    '**********************************************************************
    Public Function MakeInCommit(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        Dim rsData As Recordset
        Dim bSaveOK As Boolean
        Dim objInMain As MMSInMain

        bSaveOK = False

        objInMain = New MMSInMain
        objInMain.SetService(G_objService)

        ' The checks run in order against the freshly loaded record: warehouse and customer
        ' present, not yet committed, and at least one MMSInItem row.
        If Not objInMain.LoadFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If

        '客户和仓库信息必须填写
        If objInMain.WareHouseNo.Length = 0 Or objInMain.InCustomerNo.Length = 0 Then
            strErrorMsg = "入库客户和仓库信息不能为空，请检查！"
            Return False
        End If

        '已经点击过确认货物到仓的情况
        If objInMain.CommitFlag = 1 Then
            ' Only the value 1 counts as committed here, while Delete treats any value above 0 as
            ' committed.
            strErrorMsg = "该订单已确认收货，不可重复进行操作！"
            Return False
        End If

        '入库计划下没有货物的情况。

        strSQL = "SELECT InItemID FROM MMSInItem WHERE InMainID=" & lKeyID
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsData.EOF Then
            rsData.Close()
            strErrorMsg = "该入库信息下没有货物，不可确认收货！"
            Return False
        End If
        rsData.Close()

        '将数据写入DB

        strSQL = "Update MMSInMain Set CommitFlag=1," & _
                    "CommitDate=GETDATE()," & _
                    "CommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(SysParaNo.ParaUserNo)) & "' " & _
                    "Where InMainID=" & lKeyID

        ' CommitDate uses the server's GETDATE(). The statement has no CommitFlag condition, so it
        ' depends on the check above.
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' The log takes OrderBillID and InMainID from the loaded record.
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "确认收货(CommitFlag) N->Y", objInMain.OrderBillID, -1, objInMain.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            bSaveOK = True
        Else
            '保存失败
        End If

        Return bSaveOK

    End Function

    '**********************************************************************
    '函数：MakeInCommitCancel
    '功能：取消入库确认
    '返回：True-成功  False-失败
    '参数：lKeyID-入库编号ID
    '**********************************************************************
    Public Function MakeInCommitCancel(ByVal lKeyID As Integer) As Boolean
        Dim bSaveOK As Boolean
        Dim strSQL As String
        Dim objInMain As MMSInMain

        bSaveOK = False

        objInMain = New MMSInMain
        objInMain.SetService(G_objService)

        If Not objInMain.LoadFromDB(lKeyID) Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If

        ' A commit can be cancelled only while the record is committed and not confirmed, so
        ' MakeInConfirmCancel has to run first on a confirmed record.
        If objInMain.CommitFlag = 0 Then
            strErrorMsg = "此入库计划当前状态为未确认收货！"
            Return False
        End If

        If objInMain.ConfirmFlag = 1 Then
            strErrorMsg = "已经入库完成，不可取消确认收货！如要操作请先取消入库完成！"
            Return False
        End If

        '将数据写入DB

        strSQL = "Update MMSInMain Set CommitFlag=0," & _
                "CommitDate='1900-01-01'," & _
                "CommitPersonNo='' " & _
                "Where InMainID=" & lKeyID

        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "取消确认收货(CommitFlag) Y->N", objInMain.OrderBillID, -1, objInMain.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            bSaveOK = True
        Else
            ' Only this failure path copies the service's error message. The other Make methods
            ' leave strErrorMsg unchanged when their update fails.
            strErrorMsg = G_objService.ErrorMessage
            '保存失败
        End If

        Return bSaveOK

    End Function

    '**********************************************************************
    '函数：CheckTotal
    '功能：入库汇总
    '参数：lKeyID-入库编号ID
    '**********************************************************************
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim strSQL As String
        Dim objInMain As New MMSInMain


        objInMain.SetService(G_objService)

        ' The load only shows that the record exists. Its values are not used, and this instance's
        ' fields are not refreshed with the new totals.
        If objInMain.LoadFromDB(lKeyID) Then

            ' Each total is a correlated subquery over the record's items. ISNULL turns a missing
            ' item value into 0, so items with InItemQty 3 and NULL give 3. With no items at all,
            ' SQL SUM returns NULL, so the column is set to NULL.
            strSQL = "Update MMSInMain Set InMainQty=(Select SUM(ISNULL(InItemQty, 0)) " & _
                     "From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID),"

            strSQL = strSQL & "InMainOutQty=(Select SUM(ISNULL(InItemOutQty, 0)) " & _
                     "From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID),"

            strSQL = strSQL & "InMainPkgQty=(Select SUM(ISNULL(InPackageQty, 0)) " & _
                     "From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID),"

            strSQL = strSQL & "InMainAmount=(Select SUM(ISNULL(InItemAmount, 0)) " & _
                     "From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID)"

            strSQL = strSQL & " Where MMSInMain.InMainID=" & lKeyID

            ' The update's result is not checked, so CheckTotal reports nothing when it fails.
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If

    End Sub

#End Region

End Class
