' Holds one WMSInItemDtl row, a detail line with a barcode, quantity, pallet position and inbound
' and outbound links, and moves it between memory and the database through the service in
' G_objService. Property setters turn an EntityRead object into EntityDirty through
' ChangeObjStatus. SaveToDB uses that status to choose an insert (GetInsertSQL), an update
' (GetUpdateSQL) or no write, then runs WMSInItem.CheckTotal for the inbound item. LoadFromDB
' fills the fields through LoadDataFromDB and marks the object EntityRead, while ClearData resets
' it to EntityNew defaults. The allocation, pallet and move operations each load a separate
' WMSInItemDtl with the same service, check its links, change it and save it, copying any failure
' text into this instance's ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' G_objService is not declared in this class. SetService assigns it, and every database method
''' here reads it, so a connected service must be set before anything is loaded or saved.
''' </summary>
Public Class WMSInItemDtl
    Inherits SysBaseCargo

    ''' <summary>
    ''' A new instance starts as EntityNew, with every id at -1 and DtlQty at 1 (see ClearData), so
    ''' a SaveToDB straight after construction inserts a row.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' 设置Service
    ''' </summary>
    ''' <param name="objSvc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Only a connected service is accepted. When DB_IsConnect is false, the service held
        ' before, if any, stays in place and False is returned, so callers should check the
        ' result.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function

#Region "属性"
    '对象状态
    Private lObjStatus As SysObjStatusConstants

    '错误提示
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row, where -1 means not stored yet. SaveToDB fills it from the insert id,
    ''' and CopyFromDB resets it to -1 so that the next save inserts.
    ''' </summary>
    Private lItemDtlID As Integer '序号
   
    Private lInPreItemID As Integer ' In 入库物品
    Private lInMainID As Integer '  In Main 入库订单 
    Private lInItemID As Integer ' In Item  入库物品(老)

    Private lPalletID As Integer ' Pallet 托
    Private lPalletDtlID As Integer ' PalletDtl 托下详情

    Private lOutPreMainID As Integer ' Out Pre Main 配货出货单
    ''' <summary>
    ''' Delete, MakePalletRemove and MakePalletAdd test this field together with lOutPreItemDtlID
    ''' and lOutItemID. Any of them above 0 blocks those operations.
    ''' </summary>
    Private lOutPreItemID As Integer ' Out Pre Item  配货出货物品
    Private lOutPreItemDtlID As Integer ' OutPreItemDtl 配货出货物品托

    Private lOutItemID As Integer ' OutItemID 出货物品
    Private lConBillID As Integer '条形码序列号


    Private strDtlBarCode As String ' Dtl BarCode 箱条码
    Private cDtlQty As Decimal ' Dtl Qty   数量
    ''' <summary>
    ''' CheckTotal overwrites DtlOutQty and DtlAllocateQty from the allocation tables. MakeAllocate
    ''' also raises DtlAllocateQty directly, and MakeMoveItemDtl uses DtlOutQty to decide whether to
    ''' split the row.
    ''' </summary>
    Private cDtlOutQty As Decimal '  Dtl Out Qty 实出数量
    Private cDtlAllocateQty As Decimal ' Dtl Allocate Quantity 已配货数


    Private dtMakingDate As Date ' 单据录入日期
    Private dtDtlMKDate As Date ' Dtl MK Date 装箱打包日期
    Private dtDtlOutPreDate As Date ' Dtl OutPre Date 拣货日期
    Private dtDtlOutDate As Date ' Dtl Out Date 发货出库日期

    Private lCheckFlag As Integer '检测状态
    Private dtCheckDate As Date '检测日期
    Private strCheckPersonNo As String '检测人

    Private dtProductionDate As Date '生产日期

    Private cItemWeight As Decimal '重量

    Private lOrderBillID As Integer '客户订单号

    Private dtDtlInDate As Date ' Dtl In Date 入库日期
    Private lDtlInStatus As Integer ' Dtl In Status 入仓状态
    Private strDtlInPersonNo As String ' Dtl In Person No 入库登录人员

    Private lDtlOutStatus As Integer ' Dtl Out Status 出库状态
    Private strDtlOutPersonNo As String ' Dtl Out Person No 出库登录人员
#End Region


#Region "同步属性"
    ''' <summary>
    ''' Setting the status directly bypasses ChangeObjStatus. For example, setting EntityNew on a
    ''' loaded row makes the next SaveToDB insert a new row instead of updating the old one.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            If lObjStatus = value Then
                Exit Property '没有改变退出
            End If
            lObjStatus = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 序号
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property ItemDtlID() As Integer
        Get
            Return lItemDtlID
        End Get
        Set(ByVal value As Integer)
            ' Changing the key does not call ChangeObjStatus, unlike the data setters. An
            ' EntityRead object keeps its status, and SaveToDB writes nothing until another field
            ' changes; once the object is dirty, the update targets the new key.
            lItemDtlID = value

        End Set
    End Property



    ''' <summary>
    ''' 入库单
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property InMainID() As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal value As Integer)
            ' The data setters from here on all follow this pattern. Only a real change is stored
            ' and reported to ChangeObjStatus, so assigning the same value to a freshly loaded
            ' object leaves it EntityRead and SaveToDB skips the write.
            If lInMainID <> value Then
                lInMainID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入库物品
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal value As Integer)
            If lInItemID <> value Then
                lInItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property



    ''' <summary>
    ''' 出货物品
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property OutItemID() As Integer
        Get
            Return lOutItemID
        End Get
        Set(ByVal value As Integer)
            If lOutItemID <> value Then
                lOutItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 装箱编号
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Property DtlBarCode() As String
        Get
            Return strDtlBarCode
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty barcode is not a change and the field keeps "".
            If strDtlBarCode <> value Then
                strDtlBarCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 装箱日期
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Property DtlMKDate() As Date
        Get
            Return dtDtlMKDate
        End Get
        Set(ByVal value As Date)
            If dtDtlMKDate <> value Then
                dtDtlMKDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 出货日期
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Property DtlOutDate() As Date
        Get
            Return dtDtlOutDate
        End Get
        Set(ByVal value As Date)
            If dtDtlOutDate <> value Then
                dtDtlOutDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 托
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get
        Set(ByVal value As Integer)
            If lPalletID <> value Then
                lPalletID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 托下详情
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property PalletDtlID() As Integer
        Get
            Return lPalletDtlID
        End Get
        Set(ByVal value As Integer)
            If lPalletDtlID <> value Then
                lPalletDtlID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 货运单
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property ConBillID() As Integer
        Get
            Return lConBillID
        End Get
        Set(ByVal value As Integer)
            If lConBillID <> value Then
                lConBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 配货出货单
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal value As Integer)
            If lOutPreMainID <> value Then
                lOutPreMainID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 配货出货物品
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal value As Integer)
            If lOutPreItemID <> value Then
                lOutPreItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 拣货日期
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Property DtlOutPreDate() As Date
        Get
            Return dtDtlOutPreDate
        End Get
        Set(ByVal value As Date)
            If dtDtlOutPreDate <> value Then
                dtDtlOutPreDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 检测状态
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal value As Integer)
            If lCheckFlag <> value Then
                lCheckFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 检测人员
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal value As String)
            If strCheckPersonNo <> value Then
                strCheckPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 检测日期
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal value As Date)
            If dtCheckDate <> value Then
                dtCheckDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 制单日期
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 重量
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    ''' <remarks></remarks>
    Public Property ItemWeight() As Decimal
        Get
            Return cItemWeight
        End Get
        Set(ByVal value As Decimal)
            If cItemWeight <> value Then
                cItemWeight = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 生产日期
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Property ProductionDate() As Date
        Get
            Return dtProductionDate
        End Get
        Set(ByVal value As Date)
            If dtProductionDate <> value Then
                dtProductionDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 仓库入库预通知物品
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property InPreItemID() As Integer
        Get
            Return lInPreItemID
        End Get
        Set(ByVal value As Integer)
            If lInPreItemID <> value Then
                lInPreItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 序列数量
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    ''' <remarks></remarks>
    Public Property DtlQty() As Decimal
        Get
            Return cDtlQty
        End Get
        Set(ByVal value As Decimal)
            If cDtlQty <> value Then
                cDtlQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 实出数量
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    ''' <remarks></remarks>
    Public Property DtlOutQty() As Decimal
        Get
            Return cDtlOutQty
        End Get
        Set(ByVal value As Decimal)
            If cDtlOutQty <> value Then
                cDtlOutQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 配货数
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    ''' <remarks></remarks>
    Public Property DtlAllocateQty() As Decimal
        Get
            Return cDtlAllocateQty
        End Get
        Set(ByVal value As Decimal)
            If cDtlAllocateQty <> value Then
                cDtlAllocateQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户的订单编号
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 入仓日期
    ''' </summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Property DtlInDate() As Date
        Get
            Return dtDtlInDate
        End Get
        Set(ByVal value As Date)
            If dtDtlInDate <> value Then
                dtDtlInDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入仓状态
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property DtlInStatus() As Integer
        Get
            Return lDtlInStatus
        End Get
        Set(ByVal value As Integer)
            If lDtlInStatus <> value Then
                lDtlInStatus = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入仓人员
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Property DtlInPersonNo() As String
        Get
            Return strDtlInPersonNo
        End Get
        Set(ByVal value As String)
            If strDtlInPersonNo <> value Then
                strDtlInPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 出货状态
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property DtlOutStatus() As Integer
        Get
            Return lDtlOutStatus
        End Get
        Set(ByVal value As Integer)
            If lDtlOutStatus <> value Then
                lDtlOutStatus = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 出货人员
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Property DtlOutPersonNo() As String
        Get
            Return strDtlOutPersonNo
        End Get
        Set(ByVal value As String)
            If strDtlOutPersonNo <> value Then
                strDtlOutPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 配货出货物品托
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Property OutPreItemDtlID() As Integer
        Get
            Return lOutPreItemDtlID
        End Get
        Set(ByVal value As Integer)
            If lOutPreItemDtlID <> value Then
                lOutPreItemDtlID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "公用方法"
    ''' <summary>
    ''' 读取数据
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error jumps to LErrorHandle, which wipes the fields with ClearData and
        ' appends the error text. The result is then False, because it is set to False on entry.
        On Error GoTo LErrorHandle

        LoadFromDB = False
        ' With no argument the key comes from the current ItemDtlID. A fresh object has -1 there,
        ' so the call returns False without touching the database.
        If lKey < 0 Then
            lKey = lItemDtlID
        End If

        If lKey < 0 Then Return False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both for a missing row and for a read error. Either way
            ' the object is cleared at LErrorHandle, so after a failed load ItemDtlID is -1 and
            ' the status is EntityNew.
            If LoadDataFromDB(lKey) Then
                ' The key is stored here because LoadDataFromDB does not read the ItemDtlID
                ' column.
                lItemDtlID = lKey
                LoadFromDB = True

            Else
                GoTo LErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LErrorHandle
        End If
        ' Only a successful load reaches this line. Once the object is marked EntityRead, later
        ' setter changes make it EntityDirty and SaveToDB turns them into an update.
        lObjStatus = SysObjStatusConstants.EntityRead
        Exit Function
LErrorHandle:
        Call ClearData(False)
        ' This class appends to strErrorMsg and never resets it, so text from earlier failures on
        ' the same instance stays in front of the new text.
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' 复制数据
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRes As Boolean

        If lKey < 0 Then lKey = lItemDtlID

        If lKey < 0 Then Return False

        ' If this record is already loaded, it is not read again. The id goes to -1 and EntityNew
        ' makes the next SaveToDB insert a copy of the current field values.
        If lKey = lItemDtlID And lObjStatus = SysObjStatusConstants.EntityRead Then
            lItemDtlID = -1
            lObjStatus = SysObjStatusConstants.EntityNew
            Return True
        End If

        ' A different key, or an object that is not EntityRead, is read from the database first. A
        ' failed load leaves the object cleared by LoadFromDB and returns False.
        bRes = LoadFromDB(lKey)
        If bRes Then
            ' Detaching after the load keeps every loaded value but drops the key. For example,
            ' copying row 57 gives an EntityNew object whose SaveToDB inserts a new row with row
            ' 57's barcode, pallet, links and quantities.
            lItemDtlID = -1
            lObjStatus = SysObjStatusConstants.EntityNew
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' 保存对象
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToDB() As Boolean

        ' Errors raised anywhere below, including inside the SQL builders or the service calls,
        ' end at LErrorHandle with the function left False.
        On Error GoTo LErrorHandle

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The status chooses the write. EntityNew inserts, EntityDirty updates by ItemDtlID,
            ' EntityRead has nothing to write but still reports success, and any other status is
            ' refused.
            Select Case lObjStatus
                Case SysObjStatusConstants.EntityNew
                    strSQL = Me.GetInsertSQL
                    ' DB_GetInsertID runs the insert, and its result becomes the key. A value of 0
                    ' or less is taken as a failed insert, and the key keeps that value.
                    lItemDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lItemDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.EntityRead
                        SaveToDB = True
                        ' After the row is written, a WMSInItem instance runs CheckTotal for
                        ' lInItemID. Rows with no inbound item (-1 from ClearData) skip it.
                        If lInItemID > 0 Then
                            Dim InItem As New WMSInItem
                            InItem.SetService(G_objService)
                            Call InItem.CheckTotal(lInItemID)
                        End If

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo LErrorHandle
                    End If
                Case SysObjStatusConstants.EntityDirty
                    strSQL = Me.GetUpdateSQL
                    ' GetUpdateSQL writes every column, not only the changed ones, so the stored
                    ' row ends up equal to the in-memory fields.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.EntityRead
                        SaveToDB = True
                        If lInItemID > 0 Then
                            Dim InItem As New WMSInItem
                            InItem.SetService(G_objService)
                            Call InItem.CheckTotal(lInItemID)
                        End If
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo LErrorHandle
                    End If
                Case SysObjStatusConstants.EntityRead
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo LErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LErrorHandle
        End If
        Exit Function
LErrorHandle:

        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' 删除对象
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        ' Delete first reloads the row into this instance. Unsaved changes on it are discarded,
        ' and the checks below run on the stored values.
        On Error GoTo LErrorHandle
        Dim bRet As Boolean

        If lKey < 0 Then
            lKey = lItemDtlID
        End If
        ' Without a key from the argument or the object, the method stops with a message before
        ' any database access.
        If lKey < 0 Then
            bRet = False
            strErrorMsg = "请输入编号!"
            Return bRet
        End If
        Delete = False

        ' If the row is missing or the read fails, LoadFromDB has already cleared the object and
        ' set the message.
        If LoadFromDB(lKey) = False Then Return False

        If G_objService.DB_IsConnect() Then
            ' A row linked to an outbound pre-item detail, an outbound pre-item or an outbound
            ' item is not removed. The method returns False and makes no database change.
            If Me.lOutPreItemDtlID > 0 Or lOutPreItemID > 0 Or lOutItemID > 0 Then
                strErrorMsg = "已经配货或出库，不可操作!"
                Return bRet
            End If

            Dim strSQL As String
            strSQL = "Delete From WMSInItemDtl Where ItemDtlID= " & lKey
            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                lObjStatus = SysObjStatusConstants.EntityNew
                Delete = True

                ' The log entry and the CheckTotal call use fields still loaded from the deleted
                ' row, which is why ClearData runs only after them.
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, "删除序列号条码!(" & strDtlBarCode & ")", -1, -1, lInMainID, -1, -1, lPalletID, -1, -1, -1, -1, -1, strDtlBarCode, "", "")
                If lInItemID > 0 Then
                    Dim InItem As New WMSInItem
                    InItem.SetService(G_objService)
                    Call InItem.CheckTotal(lInItemID)
                End If
            Else
                strErrorMsg = "删除数据错误!"
                GoTo LErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LErrorHandle

        End If

        ' Clearing after a successful delete sets ItemDtlID to -1, so a later SaveToDB on this
        ' instance inserts instead of updating a row that no longer exists.
        Call ClearData(False)

        Exit Function
LErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' 读取数据
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LErrorHandle
        Dim RsTemp As Recordset
        ' The integer key is concatenated into the SELECT, and the whole row is read with Select
        ' *.
        RsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSInItemDtl Where ItemDtlID = " & lKey, False)

        ' A missing row returns False without adding to strErrorMsg, so LoadFromDB's message holds
        ' only whatever text was already there.
        If (RsTemp.EOF) Then
            RsTemp.Close()
            Return False
        End If

        LoadDataFromDB = True

        ' Each column is read by name through the service's conversion helpers. This list must
        ' match the columns written by GetInsertSQL and GetUpdateSQL, because those write every
        ' field back; a column written but not read here would be saved with whatever the field
        ' held before the load.
        lInMainID = G_objService.SB_MyVal((RsTemp.Fields("InMainID").Value))
        lInItemID = G_objService.SB_MyVal((RsTemp.Fields("InItemID").Value))
        lOutPreItemDtlID = G_objService.SB_MyVal((RsTemp.Fields("OutPreItemDtlID").Value))
        lOutItemID = G_objService.SB_MyVal((RsTemp.Fields("OutItemID").Value))
        strDtlBarCode = G_objService.SB_MyTrim(RsTemp.Fields("DtlBarCode").Value)
        dtDtlMKDate = G_objService.DB_MyDate((RsTemp.Fields("DtlMKDate").Value))
        dtDtlOutDate = G_objService.DB_MyDate((RsTemp.Fields("DtlOutDate").Value))
        lPalletID = G_objService.SB_MyVal((RsTemp.Fields("PalletID").Value))
        lPalletDtlID = G_objService.SB_MyVal((RsTemp.Fields("PalletDtlID").Value))
        lConBillID = G_objService.SB_MyVal((RsTemp.Fields("ConBillID").Value))
        lOutPreMainID = G_objService.SB_MyVal((RsTemp.Fields("OutPreMainID").Value))
        lOutPreItemID = G_objService.SB_MyVal((RsTemp.Fields("OutPreItemID").Value))
        dtDtlOutPreDate = G_objService.DB_MyDate((RsTemp.Fields("DtlOutPreDate").Value))
        lCheckFlag = G_objService.SB_MyVal((RsTemp.Fields("CheckFlag").Value))
        strCheckPersonNo = G_objService.SB_MyTrim(RsTemp.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate((RsTemp.Fields("CheckDate").Value))

        dtMakingDate = G_objService.DB_MyDate((RsTemp.Fields("MakingDate").Value))

        cItemWeight = G_objService.SB_MyVal((RsTemp.Fields("ItemWeight").Value))

        dtProductionDate = G_objService.DB_MyDate((RsTemp.Fields("ProductionDate").Value))
        lInPreItemID = G_objService.SB_MyVal((RsTemp.Fields("InPreItemID").Value))
        cDtlQty = G_objService.SB_MyVal((RsTemp.Fields("DtlQty").Value))
        cDtlOutQty = G_objService.SB_MyVal((RsTemp.Fields("DtlOutQty").Value))
        cDtlAllocateQty = G_objService.SB_MyVal((RsTemp.Fields("DtlAllocateQty").Value))
        lOrderBillID = G_objService.SB_MyVal((RsTemp.Fields("OrderBillID").Value))
        dtDtlInDate = G_objService.DB_MyDate((RsTemp.Fields("DtlInDate").Value))
        lDtlInStatus = G_objService.SB_MyVal((RsTemp.Fields("DtlInStatus").Value))
        strDtlInPersonNo = G_objService.SB_MyTrim(RsTemp.Fields("DtlInPersonNo").Value)
        lDtlOutStatus = G_objService.SB_MyVal((RsTemp.Fields("DtlOutStatus").Value))
        strDtlOutPersonNo = G_objService.SB_MyTrim(RsTemp.Fields("DtlOutPersonNo").Value)


        RsTemp.Close()
        Exit Function
LErrorHandle:
        LoadDataFromDB = False
        ' The recordset is closed only if it was opened, since the error may come from the SELECT
        ' itself.
        If Not RsTemp Is Nothing AndAlso RsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then RsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    Friend Function GetUpdateSQL() As String
        ' The statement is built as one string. Text values pass through SB_FormatSQLString before
        ' quoting, dates go out as 'yyyy-MM-dd HH:mm:ss' text, and numbers are concatenated as
        ' they are.
        Dim strSQL As String = "Update WMSInItemDtl Set "

        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "OutPreItemDtlID=" & lOutPreItemDtlID & ","
        strSQL = strSQL & "OutItemID=" & lOutItemID & ","
        strSQL = strSQL & "DtlBarCode='" & G_objService.SB_FormatSQLString(strDtlBarCode) & "',"
        ' Unset dates hold the ClearData default, so they are written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "DtlMKDate='" & Format(dtDtlMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DtlOutDate='" & Format(dtDtlOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PalletID=" & lPalletID & ","
        strSQL = strSQL & "PalletDtlID=" & lPalletDtlID & ","
        strSQL = strSQL & "ConBillID=" & lConBillID & ","
        strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","
        strSQL = strSQL & "DtlOutPreDate='" & Format(dtDtlOutPreDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ItemWeight=" & cItemWeight & ","
        strSQL = strSQL & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InPreItemID=" & lInPreItemID & ","
        strSQL = strSQL & "DtlQty=" & cDtlQty & ","
        strSQL = strSQL & "DtlOutQty=" & cDtlOutQty & ","
        strSQL = strSQL & "DtlAllocateQty=" & cDtlAllocateQty & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "DtlInDate='" & Format(dtDtlInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DtlInStatus=" & lDtlInStatus & ","
        strSQL = strSQL & "DtlInPersonNo='" & G_objService.SB_FormatSQLString(strDtlInPersonNo) & "',"
        strSQL = strSQL & "DtlOutStatus=" & lDtlOutStatus & ","
        strSQL = strSQL & "DtlOutPersonNo='" & G_objService.SB_FormatSQLString(strDtlOutPersonNo) & "'"


        ' The WHERE uses lItemDtlID, so this SQL only fits a row that was loaded or inserted.
        ' SaveToDB uses it only for EntityDirty.
        strSQL = strSQL & " Where ItemDtlID=" & lItemDtlID

        GetUpdateSQL = strSQL
    End Function

    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is left out, so the database assigns it and SaveToDB reads it back
        ' through DB_GetInsertID. The column list and the value list below must keep the same
        ' order.
        strSQL = "Insert Into WMSInItemDtl ("

        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "OutPreItemDtlID,"
        strSQL = strSQL & "OutItemID,"
        strSQL = strSQL & "DtlBarCode,"
        strSQL = strSQL & "DtlMKDate,"
        strSQL = strSQL & "DtlOutDate,"
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "PalletDtlID,"
        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "DtlOutPreDate,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckDate,"

        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ItemWeight,"
        strSQL = strSQL & "ProductionDate,"
        strSQL = strSQL & "InPreItemID,"
        strSQL = strSQL & "DtlQty,"
        strSQL = strSQL & "DtlOutQty,"
        strSQL = strSQL & "DtlAllocateQty,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "DtlInDate,"
        strSQL = strSQL & "DtlInStatus,"
        strSQL = strSQL & "DtlInPersonNo,"
        strSQL = strSQL & "DtlOutStatus,"
        strSQL = strSQL & "DtlOutPersonNo"

        strSQL = strSQL & ") Values("

        ' Values follow the column order above one to one. For example, a fresh object from
        ' ClearData inserts -1 for InMainID, InItemID and the other ids, empty text, and 1 for
        ' DtlQty.
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lInItemID & ","
        strSQL = strSQL & lOutPreItemDtlID & ","
        strSQL = strSQL & lOutItemID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlBarCode) & "',"
        strSQL = strSQL & "'" & Format(dtDtlMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtDtlOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lPalletID & ","
        strSQL = strSQL & lPalletDtlID & ","
        strSQL = strSQL & lConBillID & ","
        strSQL = strSQL & lOutPreMainID & ","
        strSQL = strSQL & lOutPreItemID & ","

        strSQL = strSQL & "'" & Format(dtDtlOutPreDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cItemWeight & ","
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lInPreItemID & ","
        strSQL = strSQL & cDtlQty & ","
        strSQL = strSQL & cDtlOutQty & ","
        strSQL = strSQL & cDtlAllocateQty & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & "'" & Format(dtDtlInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lDtlInStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlInPersonNo) & "',"
        strSQL = strSQL & lDtlOutStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlOutPersonNo) & "'"


        strSQL = strSQL & ")"


        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Every field is reset to its empty value: -1 for ids, 0 for flags, weight and shipped or
    ''' allocated quantities, "" for text, 1900-01-01 for dates and 1 for DtlQty. The status becomes
    ''' EntityNew, so the next save inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.EntityNew


        lItemDtlID = -1
        lInMainID = -1
        lInItemID = -1
        lOutPreItemDtlID = -1
        lOutItemID = -1
        strDtlBarCode = ""
        dtDtlMKDate = CDate("1900-01-01")
        dtDtlOutDate = CDate("1900-01-01")
        lPalletID = -1
        lPalletDtlID = -1
        lConBillID = -1
        lOutPreMainID = -1
        lOutPreItemID = -1
        dtDtlOutPreDate = CDate("1900-01-01")
        lCheckFlag = 0
        strCheckPersonNo = ""
        dtCheckDate = CDate("1900-01-01")

        dtMakingDate = CDate("1900-01-01")

        cItemWeight = 0

        dtProductionDate = CDate("1900-01-01")
        lInPreItemID = -1
        cDtlQty = 1
        cDtlOutQty = 0
        cDtlAllocateQty = 0
        lOrderBillID = -1
        dtDtlInDate = CDate("1900-01-01")
        lDtlInStatus = 0
        strDtlInPersonNo = ""
        lDtlOutStatus = 0
        strDtlOutPersonNo = ""

    End Sub

#End Region

    Private Sub SetDefaultNew()

        Call Me.ClearData()

    End Sub

    ''' <summary>
    ''' Only EntityRead moves, to EntityDirty. A new object stays EntityNew so its first save is
    ''' still an insert, and Dirty or Deleted stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.EntityRead
                lObjStatus = SysObjStatusConstants.EntityDirty
            Case SysObjStatusConstants.EntityDirty

            Case SysObjStatusConstants.EntityNew

            Case SysObjStatusConstants.Deleted
        End Select
    End Sub

    ''' <summary>
    ''' 检测
    ''' </summary>
    ''' <param name="lKeyID"></param>
    ''' <remarks></remarks>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' CheckTotal works through a separate instance and a direct UPDATE. The fields of the
        ' instance it is called on are not refreshed, so reload it to see the new totals.
        Dim objDtl As New WMSInItemDtl
        Call objDtl.SetService(G_objService)
        ' The load only confirms that the row exists. If it is missing, nothing is updated and
        ' this instance gets no message.
        If (objDtl.LoadFromDB(lKeyID)) Then
            ' Both totals sum DtlBarCodeQty over WMSOutPreItemDtlBC rows that point at this
            ' ItemDtlID through the outbound pre-item chain. DtlOutQty counts only rows whose
            ' WMSOutPreMain has OutMainID > 0, while DtlAllocateQty counts all of them. For
            ' example, barcode rows of 3 and 2, where only the 3 sits under a main with OutMainID
            ' 8, give DtlOutQty 3 and DtlAllocateQty 5; with no rows, ISNULL makes both 0.
            Dim strSQL As String = "Update WMSInItemDtl Set DtlOutQty=("
            strSQL &= "Select ISNULL(SUM(DtlBarCodeQty),0) from WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
            strSQL &= " Where WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID = WMSOutPreItem.OutPreItemID"
            strSQL &= " And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
            strSQL &= " And WMSOutPreItemDtlBC.InItemDtlID =WMSInItemDtl.ItemDtlID And WMSOutPreMain.OutMainID>0),"
            strSQL &= "DtlAllocateQty =("
            strSQL &= "Select ISNULL(SUM(DtlBarCodeQty),0) from WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
            strSQL &= " Where WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID = WMSOutPreItem.OutPreItemID"
            strSQL &= " And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
            strSQL &= " And WMSOutPreItemDtlBC.InItemDtlID =WMSInItemDtl.ItemDtlID)"
            strSQL &= " Where WMSInItemDtl.ItemDtlID=" & lKeyID
            ' The result of the update is not checked, and the method reports nothing back.
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If


    End Sub

    ''' <summary>
    ''' 入库序列号配货
    ''' </summary>
    ''' <param name="lMyInItemDtlID">入库序列号</param>
    ''' <param name="lOutPreItemID">出货要求订单物品</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function MakeAllocate(ByVal lMyInItemDtlID As Integer, ByVal lOutPreItemID As Integer, ByVal lQty As Decimal) As Boolean
        ' The method works on a freshly loaded copy of the row given by lMyInItemDtlID, not on
        ' this instance. Inside it, the parameter lOutPreItemID hides the field of the same name.
        Dim objItemDtl As New WMSInItemDtl
        Call objItemDtl.SetService(G_objService)
        If objItemDtl.LoadFromDB(lMyInItemDtlID) Then
            ' The free quantity is DtlQty minus DtlAllocateQty. For example, DtlQty 10 with 4
            ' already allocated leaves 6, so a request of 7 is refused with a message and nothing
            ' is written.
            If lQty > (objItemDtl.cDtlQty - objItemDtl.cDtlAllocateQty) Then
                strErrorMsg = "序列号配货数量" & lQty & "不能大于可配货数量" & (objItemDtl.cDtlQty - objItemDtl.cDtlAllocateQty)
                Return False
            End If
            Dim objPalletDtl As New WMSPalletDtl
            objPalletDtl.SetService(G_objService)
            ' An outbound pre-item detail that already exists for this outbound pre-item and this
            ' row's pallet detail is reused. -1 means none exists yet.
            Dim lOutPreItemDtlID As Integer = SubGetOutPreItemDtl(lOutPreItemID, objItemDtl.PalletDtlID)
            If lOutPreItemDtlID < 1 Then
                ' WMSPalletDtl.MakeAllocate is called with the pallet detail, the outbound
                ' pre-item and the quantity. Its return is taken as the outbound pre-item detail
                ' id, and a value below 1 counts as failure, with its message copied here.
                lOutPreItemDtlID = objPalletDtl.MakeAllocate(objItemDtl.PalletDtlID, lOutPreItemID, lQty, -1, False)
                If lOutPreItemDtlID < 1 Then
                    strErrorMsg = objPalletDtl.ErrorMessage
                    Return False
                End If

            Else
                Dim objOutPreItemDtl As New WMSOutPreItemDtl
                objOutPreItemDtl.SetService(G_objService)
                ' Otherwise the quantity is added to the existing detail through MakeAllocateAdd,
                ' and a False result stops the method before the row is changed.
                If objOutPreItemDtl.MakeAllocateAdd(True, lOutPreItemDtlID, lQty) = False Then
                    strErrorMsg = objOutPreItemDtl.ErrorMessage
                    Return False
                End If

            End If
            ' The row is changed last, after the outbound side succeeded. Its outbound pre-item
            ' link is set and the allocated quantity grows by lQty (4 + 6 = 10 in the example
            ' above), then SaveToDB writes it and, when it has an inbound item, runs
            ' WMSInItem.CheckTotal.
            objItemDtl.OutPreItemID = lOutPreItemID
            objItemDtl.DtlAllocateQty = objItemDtl.DtlAllocateQty + lQty
            Return objItemDtl.SaveToDB
        Else
            strErrorMsg = "装载InItemDtl错误！InItemDtlID=" & lMyInItemDtlID
            Return False
        End If
    End Function

    Private Function SubGetOutPreItemDtl(ByVal lMyOutPreItemID As Integer, ByVal lMyPalletDtlID As Integer) As Integer
        ' The match uses PrePalletDtlID. If several rows match, only the first row read is
        ' returned, and -1 means no match.
        Dim strSQL As String = "Select OutPreItemDtlID From WMSOutPreItemDtl Where OutPreItemID=" & lMyOutPreItemID & " And PrePalletDtlID=" & lMyPalletDtlID

        Dim objRs As Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF = False Then
            Return G_objService.SB_MyVal(objRs.Fields("OutPreItemDtlID").Value)
        Else
            Return -1
        End If

    End Function


    ''' <summary>
    ''' 托盘和货物分离
    ''' </summary>
    ''' <param name="lMyItemDtlID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakePalletRemove(ByVal lMyItemDtlID As Integer) As Boolean
        Dim objItemDtl As New WMSInItemDtl
        Call objItemDtl.SetService(G_objService)
        ' The change is made on a separate loaded instance. A failed load passes its message
        ' through.
        If objItemDtl.LoadFromDB(lMyItemDtlID) Then
            ' Only a row that is on a pallet, and not allocated or shipped, can be taken off it.
            If objItemDtl.PalletDtlID < 1 Then

                strErrorMsg = "未装托，不可操作!"
                Return False
            End If

            If objItemDtl.OutPreItemDtlID > 0 Or objItemDtl.OutPreItemID > 0 Or objItemDtl.OutItemID > 0 Then
                strErrorMsg = "已配货或出库，不可操作!"
                Return False
            End If
            objItemDtl.PalletID = -1
            objItemDtl.PalletDtlID = -1
            ' The loaded copy is EntityRead, so setting both pallet ids to -1 makes it dirty and
            ' SaveToDB issues an update followed by the inbound item's CheckTotal.
            Return objItemDtl.SaveToDB()
        Else
            strErrorMsg = objItemDtl.ErrorMessage
            Return False
        End If
    End Function

    Public Function MakePalletAdd(ByVal lMyItemDtlID As Integer, ByVal lMyPalletDtlID As Integer, ByVal lMyPalletID As Integer) As Boolean
        Dim objItemDtl As New WMSInItemDtl
        Call objItemDtl.SetService(G_objService)
        ' The target may be given as a pallet detail, a pallet or both. The row must not already
        ' be on a pallet and must not be allocated or shipped.
        If objItemDtl.LoadFromDB(lMyItemDtlID) Then


            If objItemDtl.PalletDtlID > 0 Then
                strErrorMsg = "已装托，不可操作!"
                Return False
            End If

            If objItemDtl.OutPreItemDtlID > 0 Or objItemDtl.OutPreItemID > 0 Or objItemDtl.OutItemID > 0 Then
                strErrorMsg = "已配货或出库，不可操作!"
                Return False
            End If
            Dim strSQL As String = ""
            Dim objRs As Recordset
            ' A given pallet detail takes priority: its PalletID is looked up and replaces
            ' lMyPalletID. If the detail is not found, the passed pallet id is kept.
            If lMyPalletDtlID > 0 Then
                strSQL = "Select PalletID From WMSPalletDtl Where PalletDtlID=" & lMyPalletDtlID
                objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
                If objRs.EOF = False Then
                    lMyPalletID = G_objService.SB_MyVal(objRs.Fields("PalletID").Value)

                End If
            Else
                ' With only a pallet given, its details are counted. Exactly one is used as the
                ' target, more than one is refused, and none leaves lMyPalletDtlID at or below 0
                ' so the next check rejects it. For example, pallet 12 with details 40 and 41
                ' gives a count of 2 and an error.
                If lMyPalletID > 0 Then
                    Dim lCount As Integer = 0
                    strSQL = "Select PalletDtlID From WMSPalletDtl Where PalletID=" & lMyPalletID
                    objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
                    Do While objRs.EOF = False
                        ' The last id read stays in lMyPalletDtlID, which matters only when the
                        ' count ends at 1.
                        lMyPalletDtlID = G_objService.SB_MyVal(objRs.Fields("PalletDtlID").Value)

                        lCount = lCount + 1
                        objRs.MoveNext()
                    Loop
                    If lCount > 1 Then
                        strErrorMsg = "托盘下有多种货物，请从货物操作!"
                        Return False
                    End If
                End If
            End If

            ' Both ids must be positive by now, whichever way they were resolved above.
            If lMyPalletID <= 0 Or lMyPalletDtlID <= 0 Then
                strErrorMsg = "参数错误，未找到托盘货物!"
                Return False
            End If


            ' Because the copy was loaded as EntityRead, these setters make it dirty and SaveToDB
            ' writes an update.
            objItemDtl.PalletID = lMyPalletID
            objItemDtl.PalletDtlID = lMyPalletDtlID
            Return objItemDtl.SaveToDB()
        Else
            strErrorMsg = objItemDtl.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' 条码移位
    ''' </summary>
    ''' <param name="lMyItemDtlID">移位产品序号</param>
    ''' <param name="lMyPalletDtlID">目的地托货物</param>
    ''' <param name="lMyPalletID">目的地托盘</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function MakeMoveItemDtl(ByVal lMyItemDtlID As Integer, ByVal lMyPalletDtlID As Integer, ByVal lMyPalletID As Integer) As Boolean
        Dim objServItemDtl As New WMSInItemDtl
        Call objServItemDtl.SetService(G_objService)
        ' The move is made on a separate loaded instance. Moving to the pallet detail the row is
        ' already on is refused.
        If objServItemDtl.LoadFromDB(lMyItemDtlID) Then
            If objServItemDtl.PalletDtlID = lMyPalletDtlID Then
                strErrorMsg = "没有移动位置!"
                Return False
            End If
            ' When nothing has been shipped from the row, the whole row is pointed at the target
            ' pallet and detail and saved.
            If objServItemDtl.DtlOutQty = 0 Then
                '查看是否有出货
                objServItemDtl.PalletID = lMyPalletID
                objServItemDtl.PalletDtlID = lMyPalletDtlID
                Return objServItemDtl.SaveToDB
            Else
                '生成一笔新的入库记录，对原来的进行轇轕
                Dim objTargetItemDtl As New WMSInItemDtl

                Call objTargetItemDtl.SetService(G_objService)
                ' Otherwise the row is split, and a new row carries the remaining quantity to the
                ' target. For example, DtlQty 10 with DtlOutQty 4 gives a new row with DtlQty 6 on
                ' the target pallet detail. Only the inbound links, pallet ids, barcode, quantity
                ' and MakingDate are set on it; other fields keep the ClearData defaults.
                objTargetItemDtl.InPreItemID = objServItemDtl.InPreItemID
                objTargetItemDtl.InMainID = objServItemDtl.InMainID
                objTargetItemDtl.InItemID = objServItemDtl.InItemID
                objTargetItemDtl.PalletID = lMyPalletID
                objTargetItemDtl.PalletDtlID = lMyPalletDtlID
                objTargetItemDtl.DtlBarCode = objServItemDtl.DtlBarCode
                objTargetItemDtl.DtlQty = objServItemDtl.DtlQty - objServItemDtl.DtlOutQty
                objTargetItemDtl.MakingDate = Now()
                ' The new row is saved first, and only if that insert succeeds is the source row
                ' reduced.
                If objTargetItemDtl.SaveToDB() Then
                    If objServItemDtl.DtlBarCode.Length > 0 Then
                        ' The source's barcode gets "*1" appended, for example "ABC" becomes
                        ' "ABC*1", so that only the new row keeps the plain barcode. An empty
                        ' barcode is left as it is.
                        objServItemDtl.DtlBarCode = objServItemDtl.DtlBarCode & "*1"
                    End If

                    ' The source keeps only the shipped quantity (4 in the example above) and
                    ' stays on its old pallet.
                    objServItemDtl.DtlQty = objServItemDtl.DtlOutQty

                    Return objServItemDtl.SaveToDB
                Else
                    strErrorMsg = objTargetItemDtl.ErrorMessage
                    Return False
                End If

            End If
        End If

        ' Reached when the load fails. The message is taken from the source copy.
        strErrorMsg = objServItemDtl.ErrorMessage
        Return False
    End Function


End Class
