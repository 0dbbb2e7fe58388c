''' <summary>
''' Holds one inbound-stock header row of the MMSInMain table in memory and moves it to and from the
''' database through the shared service G_objService, which SetService must supply first. Each
''' column has a private field and a property, and changing a data property moves a loaded object
''' from SAVED to EDIT. SaveToDB uses that status to choose between an insert, an update or nothing,
''' and after a first insert it creates a linked order bill. LoadFromDB, CopyFromDB and Delete work
''' by InMainID, and ClearData returns the object to a blank new record. The Make* methods act on
''' separately loaded instances and change the commit and confirm flags directly in the database
''' after guard checks, writing a log entry, while CheckTotal rebuilds the header totals from the
''' MMSInItem rows.
''' </summary>
Public Class MMSInMain
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: NEW inserts a row, EDIT runs an update, SAVED does nothing, and any other
    ''' value is an error. LoadFromDB and successful saves set SAVED; ClearData, CopyFromDB and
    ''' Delete set NEW. Most property setters move SAVED to EDIT through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error paths append ErrorToString() to the text already here, and ClearData does not reset
    ''' it. After several failed calls it can therefore hold messages from earlier calls, so read it
    ''' right after a method returns False.
    ''' </summary>
    Private strErrorMsg As String
    '数据库变量
    Private lInMainID As Int32    '入库计划主单ID
    Private lInMainType As Int32  '入库类型1:采购入库2:退货入库3:调拨入库4:盘盈入库
    Private strInMainCode As String '入库单号(用户可修改)
    Private dtInMainDate As Date  '入库日期
    Private lInMainQty As Decimal '入库数量
    Private strInMainNote As String '入库备用
    Private dtMakingDate As Date  '制单日期
    Private strMakingPersonNo As String '制单人员编号
    Private strInPersonNo As String '入库人员
    Private strDepartmentNo As String '入库部门编码
    Private lHBillID As Int32     '表头流水号ID(预留)
    Private lOrderBillID As Int32 '业务订单ID
    Private strInMainFlowNo As String  '入库唯一号
    Private strWareHouseNo As String  '入库仓库编号
    Private lInMainPkgQty As Decimal    '确认入库数量(后台退)
    Private strVenderNo As String  '供货商编号
    '单据提交
    Private lCommitFlag As Int32         '1.有效        0.无效
    Private dtCommitDate As Date         '确认提交日期:
    Private strCommitPersonNo As String  '确认提交人员编号:
    '单据确认
    Private lConfirmFlag As Int32         '0：草稿  1：已确认
    Private dtConfirmDate As Date         '入库完成日期
    Private strConfirmPersonNo As String  '入库完成人员编号
    Private dInMainOutQty As Decimal   '已出库数量
    Private strInCustomerNo As String  '入库客户编号
    Private strCustomerContactor As String '客户联系人
    Private strCustomerTel As String '客户电话
    Private strCustomerFax As String '客户传真
    Private strCustomerEmail As String '客户email
    Private strCustomerCode As String '客户内部编码
    Private cInMainWT As Decimal        '入库货物重量
    Private cInMainVol As Decimal        '入库货物体积
    Private cInMainAmount As Decimal        '入库货物金额
    Private lOut1ID As Int32    '最小粒度出库ID
    Private lOut2ID As Int32    '中等粒度出库ID
    Private lOut3ID As Int32    '最大粒度出库ID

    ''' <summary>
    ''' The starting state comes from ClearData: status NEW and InMainID -1. A fresh object passed
    ''' to SaveToDB is therefore inserted, not updated.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method here goes through G_objService, so this must succeed before
    ''' LoadFromDB, SaveToDB, Delete or the Make* methods are called. When the given service reports
    ''' no connection, nothing is stored and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '*****************************************************************************
    '定义属性
    Public Property ObjStatus As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Unlike the data properties, assigning the status bypasses ChangeObjStatus. A caller
            ' can force NEW to make the next SaveToDB insert, or SAVED to make it write nothing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Setting the key does not mark the object as edited. It only chooses which row LoadFromDB,
    ''' CopyFromDB and Delete use when called without an argument, and which row GetUpdateSQL
    ''' targets.
    ''' </summary>
    Public Property InMainID As Int32
        Get
            Return lInMainID
        End Get
        Set(ByVal Value As Int32)
            lInMainID = Value
        End Set
    End Property
    Public Property InMainType As Int32
        Get
            Return lInMainType
        End Get
        Set(ByVal Value As Int32)
            ' Each data setter follows this pattern: only a real change is stored and reported to
            ' ChangeObjStatus. Assigning the same value to a loaded object leaves it SAVED, so
            ' SaveToDB then writes nothing.
            If lInMainType <> Value Then
                lInMainType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainCode As String
        Get
            Return strInMainCode
        End Get
        Set(ByVal Value As String)
            If strInMainCode <> Value Then
                strInMainCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainDate As Date
        Get
            Return dtInMainDate
        End Get
        Set(ByVal Value As Date)
            If dtInMainDate <> Value Then
                dtInMainDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckTotal overwrites InMainQty, InMainOutQty, InMainPkgQty and InMainAmount in the database
    ''' with sums from the item rows. Values set through these properties therefore last only until
    ''' the next CheckTotal.
    ''' </summary>
    Public Property InMainQty As Decimal
        Get
            Return lInMainQty
        End Get
        Set(ByVal Value As Decimal)
            If lInMainQty <> Value Then
                lInMainQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainAmount As Decimal
        Get
            Return cInMainAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInMainAmount <> Value Then
                cInMainAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainNote As String
        Get
            Return strInMainNote
        End Get
        Set(ByVal Value As String)
            If strInMainNote <> Value Then
                strInMainNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo As String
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
    Public Property InPersonNo As String
        Get
            Return strInPersonNo
        End Get
        Set(ByVal Value As String)
            If strInPersonNo <> Value Then
                strInPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo As String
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
    Public Property HBillID As Int32
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Int32)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID As Int32
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainFlowNo As String
        Get
            Return strInMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strInMainFlowNo <> Value Then
                strInMainFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WareHouseNo As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainPkgQty As Decimal
        Get
            Return lInMainPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If lInMainPkgQty <> Value Then
                lInMainPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderNo As String
        Get
            Return strVenderNo
        End Get
        Set(ByVal Value As String)
            If strVenderNo <> Value Then
                strVenderNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitFlag As Int32
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Int32)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitDate As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitPersonNo As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmFlag As Int32
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Int32)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmDate As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmPersonNo As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakeInConfirmCancel reads this stored value, and any value above zero blocks cancelling
    ''' completion.
    ''' </summary>
    Public Property InMainOutQty As Decimal
        Get
            Return dInMainOutQty
        End Get
        Set(ByVal Value As Decimal)
            If dInMainOutQty <> Value Then
                dInMainOutQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InCustomerNo As String  '入库客户编号
        Get
            Return strInCustomerNo
        End Get
        Set(ByVal Value As String)
            If strInCustomerNo <> Value Then
                strInCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerContactor As String '客户联系人
        Get
            Return strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If strCustomerContactor <> Value Then
                strCustomerContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerTel As String '客户电话
        Get
            Return strCustomerTel
        End Get
        Set(ByVal Value As String)
            If strCustomerTel <> Value Then
                strCustomerTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerFax As String '客户传真
        Get
            Return strCustomerFax
        End Get
        Set(ByVal Value As String)
            If strCustomerFax <> Value Then
                strCustomerFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerEmail As String '客户email
        Get
            Return strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If strCustomerEmail <> Value Then
                strCustomerEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerCode As String '客户内部编码
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainWT As Decimal
        Get
            Return cInMainWT
        End Get
        Set(ByVal Value As Decimal)
            If cInMainWT <> Value Then
                cInMainWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainVol As Decimal
        Get
            Return cInMainVol
        End Get
        Set(ByVal Value As Decimal)
            If cInMainVol <> Value Then
                cInMainVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ClearData resets Out1ID, Out2ID and Out3ID to -1, as it does the other ID fields. They are
    ''' saved and loaded like every other column.
    ''' </summary>
    Public Property Out1ID As Int32
        Get
            Return lOut1ID
        End Get
        Set(ByVal Value As Int32)
            If lOut1ID <> Value Then
                lOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out2ID As Int32
        Get
            Return lOut2ID
        End Get
        Set(ByVal Value As Int32)
            If lOut2ID <> Value Then
                lOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out3ID As Int32
        Get
            Return lOut3ID
        End Get
        Set(ByVal Value As Int32)
            If lOut3ID <> Value Then
                lOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' With no argument the current InMainID is used. A negative key returns False at once without
    ''' clearing anything, while a key of 0 or above is queried. On success the fields come from
    ''' LoadDataFromDB, InMainID is set to the key and the status becomes SAVED. On any failure,
    ''' including a missing row, ClearData resets the whole object and the error text is extended.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        Dim bRes As Boolean
        If lKey < 0 Then lKey = lInMainID
        If lKey < 0 Then
            Return False
        End If
        bRes = False '设置数据过程返回值
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB does not assign the ID itself, so it is set here only after the
                ' row was found.
                lInMainID = lKey
                bRes = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_SAVED
        Return bRes
' Reached both by exceptions under On Error and by the explicit GoTo statements. Clearing here
' means a load that failed partway never leaves fields from two different rows mixed together.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved duplicate of a row. Afterwards InMainID is -1, the status
    ''' is NEW, and ClearCopyFields has blanked the flow number, the order bill link and the commit
    ''' and confirm fields. The next SaveToDB therefore inserts a new row, which gets its own flow
    ''' number and order bill. A negative key falls back to the current ID, as in LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then
            lKey = lInMainID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' When the requested row is the one already loaded and unchanged (SAVED), the database
        ' read is skipped. For example, after LoadFromDB(42), CopyFromDB(42) only clears fields,
        ' whereas CopyFromDB(7) first reloads from row 7. An EDIT object with key 42 is reloaded,
        ' so its unsaved edits are discarded.
        If lKey = lInMainID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_SAVED Then
            ClearCopyFields()
            lInMainID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
            Return True
        End If
        ' If the load fails, LoadFromDB has already cleared the object. A failed copy therefore
        ' leaves a blank NEW object rather than the previous data.
        If LoadFromDB(lKey) Then
            lInMainID = -1
            ClearCopyFields()
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Chooses the SQL from the status: NEW inserts, EDIT updates all columns by InMainID, SAVED
    ''' returns True with no database work, and any other status fails with a message. Failures go
    ''' to L1, which appends the error text. Unlike LoadFromDB, it leaves the fields as they were,
    ''' so the caller can retry.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lInPreMainID As Int32 = -1) As Boolean
        On Error GoTo L1
        Dim bRes As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW '新对象
                    ' For a new row, the flow number and the customer number are filled in before
                    ' GetInsertSQL builds the statement. Both are written into the insert and
                    ' later passed to SubMakeOrderBill, and a value already set by the caller is
                    ' kept.
                    If strInMainFlowNo.Length = 0 Then
                        strInMainFlowNo = G_objService.FL_GenerateFlowNo(CalvoBex.SysConst.SysObjTypeConstants.OT_MMSINMAIN, "")
                    End If
                    If strInCustomerNo.Length = 0 Then
                        strInCustomerNo = G_objService.DB_GetSystemValue(SysSysSetID.CARGO_DEFAULT_CUSTOMERNO)
                    End If
                    strSQL = GetInsertSQL()
                    ' The insert omits InMainID, and DB_GetInsertID returns the generated key. Any
                    ' value of 0 or less counts as a failed insert; the status then stays NEW, so
                    ' a retry inserts again.
                    lInMainID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInMainID > 0 Then
                        '生成业务订单
                        If lOrderBillID < 1 Then
                            ' lOrderBillID is -1 after ClearData or CopyFromDB, so a new row
                            ' normally gets an order bill created here. The insert already wrote
                            ' the old value, so the new ID must be written back with a separate
                            ' update. If SubMakeOrderBill returns 0 or less, the save still
                            ' succeeds, the row keeps the value it was inserted with, and the
                            ' field holds the returned value.
                            lOrderBillID = SubMakeOrderBill(G_objService, 0, SysConst.SysOBLInnerType.OrderBillMMSIn, strWareHouseNo, strInCustomerNo, strInMainFlowNo, strCustomerCode)
                            If lOrderBillID > 0 Then
                                '成功创建业务订单ID
                                G_objService.DB_ExecUpdateSQL("Update MMSInMain Set OrderBillID=" & lOrderBillID & " Where InMainID=" & lInMainID, False)
                            End If
                        End If
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_SAVED
                        bRes = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_EDIT
                    '更新对象
                    strSQL = GetUpdateSQL()
                    ' GetUpdateSQL writes every column, flags included. Saving an object that was
                    ' loaded before a MakeInCommit or MakeInConfirm call writes back the flag
                    ' values it still holds, so reload it first.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_SAVED
                        bRes = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so no statement is sent.
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_SAVED
                    bRes = True
                ' A DELETED status or any unexpected status cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bRes
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Loads the row first, so any unsaved edits in this object are replaced by the stored values.
    ''' It then deletes the item rows one by one through MMSInItem.Delete, and finally the header
    ''' row. On success ClearData resets the object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        Dim bRes As Boolean
        Dim strSQL As String
        ' A negative key falls back to InMainID. If that is still negative, the assignment to
        ' Delete sets the return value to False before the early exit.
        If lKey < 0 Then lKey = lInMainID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bRes = False '设置数据过程返回值
        If G_objService.DB_IsConnect Then
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "装载数据错误!"
                Return False
            End If
            ' A completed record (ConfirmFlag > 0) or a committed one (CommitFlag > 0) cannot be
            ' deleted. Both checks read the values just loaded, so MakeInConfirmCancel and then
            ' MakeInCommitCancel must run first, in that order.
            If lConfirmFlag > 0 Then
                strErrorMsg = "入库完成，不可删除!"
                Return False
            End If
            If lCommitFlag > 0 Then
                strErrorMsg = "已采购审核，不可删除!"
                Return False
            End If
            ' DataCheckDelete skips its own reload, because the row was just loaded with the same
            ' key and the status is SAVED. It blocks the delete if any item has outbound
            ' allocation details or the header has fee records.
            If DataCheckDelete(lKey) = False Then
                Return False
            End If

            Dim objItem As MMSInItem
            Dim rs As ADODB.Recordset
            objItem = New MMSInItem
            objItem.SetService(G_objService)
            ' Items are deleted one at a time so each goes through MMSInItem.Delete's own rules.
            ' The loop stops at the first refusal, keeps that item's message and returns without
            ' deleting the header row.
            rs = G_objService.DB_ExecSelectSQL("Select InItemID from MMSInItem Where InMainID=" & lKey, False)
            While (rs.EOF = False)
                If objItem.Delete(rs.Fields("InItemID").Value) = False Then
                    strErrorMsg = objItem.ErrorMessage
                    G_objService.Sys_WriteDebug("Delete_MMSInMain_DeleteSubItems", "InItemID=" & rs.Fields("InItemID").Value & "  " & objItem.ErrorMessage)
                    rs.Close()
                    Return False
                End If
                rs.MoveNext()
            End While
            rs.Close()
            strSQL = "Delete From MMSInMain Where InMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then '删除数据
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
                bRes = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRes = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the object is a blank NEW object with InMainID -1.
        ClearData()
        Return bRes
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Reads the single row for the key with Select * and copies each column through the service's
    ''' conversion helpers: SB_MyVal for numbers and flags, SB_MyTrim for text and DB_MyDate for
    ''' dates. When no row exists it returns False without touching any field. It never sets
    ''' InMainID or the status; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim bRes As Boolean
        Dim tRec As ADODB.Recordset
        tRec = G_objService.DB_ExecSelectSQL("Select * From MMSInMain Where InMainID = " & lKey, False)
        If tRec.EOF Then
            tRec.Close()
            Return False
        End If
        bRes = True '设置数据过程返回值
        lInMainType = G_objService.SB_MyVal(tRec.Fields("InMainType").Value)
        strInMainCode = G_objService.SB_MyTrim(tRec.Fields("InMainCode").Value)
        dtInMainDate = G_objService.DB_MyDate(tRec.Fields("InMainDate").Value)
        lInMainQty = G_objService.SB_MyVal(tRec.Fields("InMainQty").Value)
        cInMainAmount = G_objService.SB_MyVal(tRec.Fields("InMainAmount").Value)
        strInMainNote = G_objService.SB_MyTrim(tRec.Fields("InMainNote").Value)
        dtMakingDate = G_objService.DB_MyDate(tRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(tRec.Fields("MakingPersonNo").Value)
        strInPersonNo = G_objService.SB_MyTrim(tRec.Fields("InPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(tRec.Fields("DepartmentNo").Value)
        lHBillID = G_objService.SB_MyVal(tRec.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(tRec.Fields("OrderBillID").Value)
        strInMainFlowNo = G_objService.SB_MyTrim(tRec.Fields("InMainFlowNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(tRec.Fields("WareHouseNo").Value)
        lInMainPkgQty = G_objService.SB_MyVal(tRec.Fields("InMainPkgQty").Value)
        strVenderNo = G_objService.SB_MyTrim(tRec.Fields("VenderNo").Value)
        lCommitFlag = G_objService.SB_MyVal(tRec.Fields("CommitFlag").Value)
        dtCommitDate = G_objService.DB_MyDate(tRec.Fields("CommitDate").Value)
        strCommitPersonNo = G_objService.SB_MyTrim(tRec.Fields("CommitPersonNo").Value)
        lConfirmFlag = G_objService.SB_MyVal(tRec.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(tRec.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(tRec.Fields("ConfirmPersonNo").Value)
        dInMainOutQty = G_objService.SB_MyVal(tRec.Fields("InMainOutQty").Value)
        strInCustomerNo = G_objService.SB_MyTrim(tRec.Fields("InCustomerNo").Value)
        strCustomerContactor = G_objService.SB_MyTrim(tRec.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(tRec.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(tRec.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(tRec.Fields("CustomerEmail").Value)
        strCustomerCode = G_objService.SB_MyTrim(tRec.Fields("CustomerCode").Value)
        cInMainWT = G_objService.SB_MyVal(tRec.Fields("InMainWT").Value)
        cInMainVol = G_objService.SB_MyVal(tRec.Fields("InMainVol").Value)
        lOut1ID = G_objService.SB_MyVal(tRec.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(tRec.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(tRec.Fields("Out3ID").Value)
        tRec.Close()
        Return bRes
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '生成更新SQL
    Friend Function GetUpdateSQL() As String
        ' Builds one UPDATE that rewrites every column except InMainID from the current fields.
        ' Text goes through SB_FormatSQLString inside single quotes, dates become yyyy-MM-dd
        ' HH:mm:ss text, and numbers use VB's default string conversion. Each column listed here
        ' must also appear in GetInsertSQL and LoadDataFromDB, or it is lost on one of those
        ' paths.
        Dim strSQL As String

        strSQL = "Update MMSInMain Set "
        strSQL = strSQL & "InMainType=" & lInMainType & ","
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
        ' The last assignment has no trailing comma. For example, with lOut3ID = -1 and InMainID
        ' 42 the statement ends with "Out3ID=-1 Where InMainID=42".
        strSQL = strSQL & "Out3ID=" & lOut3ID & ""
        strSQL = strSQL & " Where InMainID=" & lInMainID

        Return strSQL
    End Function
    '生成插入SQL
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must stay in the same order, with 34 entries each. A
        ' new column must be added at the same position in both halves. InMainID is left out
        ' because the database generates it, and SaveToDB reads it back with DB_GetInsertID.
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
        strSQL = strSQL & lOut3ID & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function
    ''' <summary>
    ''' Resets the object to a new record: status NEW, and InMainID, HBillID, OrderBillID and the
    ''' three Out IDs set to -1. Counts and amounts become 0, text becomes empty, and every date
    ''' gets the same sentinel date converted from a string literal. strErrorMsg is left as it is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
        lInMainID = -1
        lInMainType = 0
        strInMainCode = ""
        dtInMainDate = "1900-01-01"
        lInMainQty = 0
        cInMainAmount = 0
        strInMainNote = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strInPersonNo = ""
        strDepartmentNo = ""
        lHBillID = -1
        ' -1 is below 1, so SaveToDB creates an order bill for the row on its first insert.
        lOrderBillID = -1
        strInMainFlowNo = ""
        strWareHouseNo = ""
        lInMainPkgQty = 0
        strVenderNo = ""
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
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
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Blanks only the fields tied to one row's workflow: its unique flow number, its order bill
    ''' link, and the commit and confirm flags, dates and persons. Goods, customer, warehouse and
    ''' the other fields are kept. A copy therefore starts as an uncommitted, unconfirmed draft, and
    ''' SaveToDB generates a fresh flow number for it.
    ''' </summary>
    Private Sub ClearCopyFields()
        strInMainFlowNo = ""
        lOrderBillID = -1
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
        strConfirmPersonNo = ""
    End Sub
    ''' <summary>
    ''' Only a SAVED object becomes EDIT. NEW stays NEW so it is still inserted, EDIT stays EDIT,
    ''' and DELETED is left alone so SaveToDB keeps rejecting it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_SAVED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
        End Select
    End Sub
    ''' <summary>
    ''' Returns True only when no outbound allocation detail points at any of the record's items and
    ''' no fee record points at the record; otherwise the message names the reason. Keys of 0 or
    ''' less are refused here, which is stricter than Delete's own check for negative keys.
    ''' </summary>
    Private Function DataCheckDelete(ByVal lKey As Int32) As Boolean
        Dim strSQL As String
        Dim rsAdd As ADODB.Recordset
        If lKey <= 0 Then
            strErrorMsg = "lInMainID错误!"
            Return False
        End If
        ' Reloads unless this object already holds the same saved row. If the reload fails,
        ' LoadFromDB also clears the object.
        If Not (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_SAVED And lKey = lInMainID) Then
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "lInMainID装载数据错误!"
                Return False
            End If
        End If
        '判断是否已有出库
        strSQL = "Select * From MMSOutPreItemDtl,MMSInItem Where MMSOutPreItemDtl.InItemID=MMSInItem.InItemID And (MMSInItem.InMainID=" & lKey & ")"
        ' The join finds MMSOutPreItemDtl rows whose InItemID belongs to an item of this record,
        ' and a single match is enough to refuse.
        rsAdd = G_objService.DB_ExecSelectSQL(strSQL, False)
        If (rsAdd.EOF = False) Then
            rsAdd.Close()
            strErrorMsg = "此入库已有出库,不能删除!"
            Return False
        End If
        rsAdd.Close()
        '判断费用
        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where (SvcOrderFee.InMainID=" & lKey & ")"
        ' Any SvcOrderFee row carrying this InMainID blocks deletion.
        rsAdd = G_objService.DB_ExecSelectSQL(strSQL, False)
        If (rsAdd.EOF = False) Then
            rsAdd.Close()
            strErrorMsg = "此入库信息有费用记录,不能删除!"
            Return False
        End If
        rsAdd.Close()
        Return True
    End Function
    '*****************************************************************************
    '申请 完成入库
    Public Function MakeInConfirm(ByVal lKeyID As Int32) As Boolean
        ' Works on a separate MMSInMain instance loaded by key, so this object's own fields and
        ' status do not change; the caller must reload to see the new flags. It requires a stored
        ' InMainQty above zero and ConfirmFlag 0. It does not check CommitFlag.
        Dim bRes As Boolean
        Dim strSQL As String
        Dim objData As MMSInMain
        Dim strNote As String
        bRes = False
        strNote = ""
        objData = New MMSInMain
        objData.SetService(G_objService)
        If objData.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If
        ' This reads the stored header total, not the item rows. It is only as current as the last
        ' write of that column, such as by CheckTotal.
        If objData.InMainQty <= 0 Then
            strErrorMsg = "入库记录中没有货物，不可完成！"
            Return False
        End If
        If objData.ConfirmFlag > 0 Then  '已经完成
            strErrorMsg = "此入库已完成，不可重复操作！"
            Return False
        End If
        ' The ConfirmFlag=0 condition in the WHERE clause means an already confirmed row is not
        ' stamped again, even if it was confirmed after the load. The date comes from the database
        ' server's GetDate(), and the person number from LG_GetParaStr(101).
        strSQL = "Update MMSInMain Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where ConfirmFlag=0 And InMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            '入库完成
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "入库完成(ConfirmFlag):N->Y", objData.OrderBillID, -1, objData.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            bRes = True
            ' After completion the header totals are recomputed from the item rows. CheckTotal
            ' returns nothing, so bRes stays True whatever the recalculation does.
            CheckTotal(lKeyID)
        End If
        Return bRes
    End Function

    '取消入库完成
    Public Function MakeInConfirmCancel(ByVal lKeyID As Int32) As Boolean
        ' Reverses completion only when nothing has left stock. It refuses if the stored
        ' InMainOutQty is above zero, if any allocation detail exists on the record's items, or if
        ' the record is not completed. The confirm fields go back to the sentinel values that
        ' ClearData uses, and CommitFlag is not touched.
        Dim bRes As Boolean
        Dim strSQL As String
        Dim objData As MMSInMain
        Dim rsVoid As ADODB.Recordset
        bRes = False
        objData = New MMSInMain
        objData.SetService(G_objService)
        If objData.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If
        If objData.InMainOutQty > 0 Then '已有出库
            strErrorMsg = "此单已有出库，不可取消入库!"
            Return False
        End If
        If objData.ConfirmFlag = 0 Then '未确认
            strErrorMsg = "此记录未入库完成！"
            Return False
        End If
        '判断是否已配货
        strSQL = "Select MMSOutPreItemDtl.OutPreItemDtlID from MMSOutPreItemDtl,MMSInItem,MMSInMain where MMSOutPreItemDtl.InItemID=MMSInItem.InItemID And MMSInItem.InMainID=MMSInMain.InMainID And (MMSInMain.InMainID=" & lKeyID & ")"
        ' This is the same item join as in DataCheckDelete, with MMSInMain added. It catches
        ' allocations even while InMainOutQty is still 0.
        rsVoid = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsVoid.EOF = False Then  '已有配货
            rsVoid.Close()
            strErrorMsg = "此入库记录有已配货，不可取消入库!"
            Return False
        End If
        rsVoid.Close()
        strSQL = "Update MMSInMain Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where InMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            '取消入库完成
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "取消入库完成(ConfirmFlag):Y->N", objData.OrderBillID, -1, objData.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            bRes = True
        End If
        Return bRes
    End Function

    ''审核 完成单据（审核完成不一定是入库,联机出库无需确认收货）
    Public Function MakeInCommit(ByVal lKeyID As Int32) As Boolean
        ' Marks the record as committed after checks on a separately loaded instance. The
        ' warehouse and customer numbers must be non-empty, CommitFlag must not be 1, and at least
        ' one MMSInItem row must exist. Unlike MakeInConfirm, it checks the item rows rather than
        ' the stored quantity.
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        Dim objData As MMSInMain
        objData = New MMSInMain
        objData.SetService(G_objService)
        If objData.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        If objData.WareHouseNo.Length = 0 Or objData.InCustomerNo.Length = 0 Then   '客户和仓库
            strErrorMsg = "入库客户和仓库信息不能为空，请检查！"
            Return False
        Else    '执行完成操作,
            ' Only the exact value 1 counts as committed here, while Delete refuses any value
            ' above 0.
            If objData.CommitFlag = 1 Then
                strErrorMsg = "该订单已确认收货，不可重复进行操作！"
                Return False
            End If
        End If
        '如果没有货物，不可确认收货
        strSQL = "SELECT InItemID FROM MMSInItem WHERE InMainID=" & lKeyID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF Then
            rs.Close()
            strErrorMsg = "该入库信息下没有货物，不可确认收货！"
            Return False
        End If
        rs.Close()
        '修改入库信息->已确认
        strSQL = "Update MMSInMain Set CommitFlag=1,CommitDate=GETDATE(),CommitPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where InMainID=" & lKeyID
        ' The update has no condition on CommitFlag, and the server's GETDATE() supplies the date.
        ' When the update fails, False is returned without a new message in strErrorMsg.
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            '记录日志
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "确认收货(CommitFlag) N->Y", objData.OrderBillID, -1, lKeyID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If
        Return False
    End Function

    ''取消审核 完成单据
    Public Function MakeInCommitCancel(ByVal lKeyID As Int32) As Boolean
        ' Undoes the commit only while the record is committed and not completed, so a completed
        ' record needs MakeInConfirmCancel first. The commit fields return to ClearData's sentinel
        ' values. On a failed update, the service's own ErrorMessage replaces strErrorMsg instead
        ' of being appended to it.
        Dim bRes As Boolean
        Dim strSQL As String
        Dim objData As MMSInMain
        bRes = False
        objData = New MMSInMain
        objData.SetService(G_objService)
        If objData.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If
        If objData.CommitFlag = 0 Then
            strErrorMsg = "此入库计划当前状态为未确认收货！"
            Return False
        End If
        If objData.ConfirmFlag = 1 Then
            strErrorMsg = "已经入库完成，不可取消确认收货！如要操作请先取消入库完成！"
            Return False
        End If
        strSQL = "Update MMSInMain Set CommitFlag=0,CommitDate='1900-01-01',CommitPersonNo='' Where InMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            '取消确认完成
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_InMain, "取消确认收货(CommitFlag) Y->N", objData.OrderBillID, -1, objData.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            bRes = True
        Else
            strErrorMsg = G_objService.ErrorMessage
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Recomputes four header totals from the item rows in one UPDATE with correlated subqueries.
    ''' ISNULL turns an empty item set into 0; for example, two items with InItemQty 5 and 3 give
    ''' InMainQty 8. Weight and volume are not recomputed. The loaded instance only confirms that
    ''' the row exists. Neither it nor this object is refreshed, and the update's result is
    ''' discarded.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Int32)
        Dim strSQL As String
        Dim objMain As MMSInMain
        objMain = New MMSInMain
        objMain.SetService(G_objService)
        If objMain.LoadFromDB(lKeyID) Then
            strSQL = "Update MMSInMain Set InMainQty=(Select ISNULL(SUM(InItemQty), 0) From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID),"
            strSQL = strSQL & "InMainOutQty=(Select ISNULL(SUM(InItemOutQty), 0) From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID),"
            strSQL = strSQL & "InMainPkgQty=(Select ISNULL(SUM(InPackageQty), 0) From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID),"
            strSQL = strSQL & "InMainAmount=(Select ISNULL(SUM(InItemAmount), 0) From MMSInItem Where MMSInItem.InMainID=MMSInMain.InMainID)"
            strSQL = strSQL & " Where MMSInMain.InMainID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub
End Class
