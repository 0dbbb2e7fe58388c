' Represents one outbound goods line (a row of the WMSOutItem table) as an object whose fields are
' loaded from and written back to the database through the service held by the base class. Every
' property setter marks the object as changed only when the value really differs, and SaveToDB
' uses that status to choose between an INSERT, an UPDATE or no write at all. LoadFromDB fills the
' fields through LoadDataFromDB, while SaveToDB and Delete build SQL text from the current fields.
' After each write or delete, SubCheckTotal asks the linked pallet detail, pre-outbound item,
' inbound item and outbound main objects to recompute their totals. SetService must be given a
' connected service before any load, save or delete, and error text builds up in strErrorMsg
' across calls.
Option Strict Off
Option Explicit On

''' <summary>
''' The base CalvoBex.SysBaseCargo supplies G_objService, and every database call in this class goes
''' through that field. The class never opens its own connection.
''' </summary>
Friend Class WMSOutItem
    Inherits CalvoBex.SysBaseCargo
    '========================================================
    '= 类型定义...
    '========================================================
    '========================================================
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
    '= 常用信息...
    Private strErrorMsg As String = ""
    '========================================================
    Private lOutItemID As Integer   ' 委托单ID
    ''' <summary>
    ''' ID fields hold -1 after ClearData. SubCheckTotal treats only values above 0 as real links,
    ''' so -1 and 0 both mean that no related record is recomputed.
    ''' </summary>
    Private lOutMainID As Integer   ' 出库单ID

    Private lOutPreItemID As Integer
    Private lOutPreItemDtlID As Integer ' 预出库单的明细ID.。。
    Private lPalletDtlID As Integer
    Private lPalletID As Integer

    Private lInItemID As Integer
    Private lInMainID As Integer

    Private lOrderBillID As Integer
    Private lHBillID As Integer

    Private lOutExt1ID As Integer
    Private lOutExt2ID As Integer
    Private lOutExt3ID As Integer

    Private lOutItemType As Integer ' 货物类别...
    Private cOutItemQty As Decimal   ' 数量...
    Private cOutPackageQty As Decimal
    ''' <summary>
    ''' SaveToDB raises this to 1 on insert when it is 0 or negative. An update writes it exactly as
    ''' stored, so a Modified object with 0 here is saved as 0.
    ''' </summary>
    Private cOutQtyPerPackage As Decimal ' 每件包装数量=cOutItemQty/cOutPackageQty
    Private cOutItemPri As Decimal   ' 单价...
    Private cOutItemAmount As Decimal    ' 金额...
    Private strOutItemCargoNo As String  ' 货物编号...

    Private strOutItemStyleNo As String  ' 货物型号...
    Private strOutItemCodeNo As String   ' 货物批号...

    Private strOutItemMatch1No As String
    Private strOutItemMatch2No As String
    Private strOutItemMatch3No As String
    Private strOutItemMatch4No As String
    Private strOutItemMatch5No As String
    Private strOutItemMatch6No As String
    Private strOutItemMatch7No As String
    Private lOutItemMatch1Type As Integer
    Private lOutItemMatch2Type As Integer

    Private strOutItemColor As String
    Private strOutItemCode As String
    Private strOutItemHSCode As String

    Private strPackageName As String

    Private strOutItemDesc As String ' 货物描述...
    Private cOutItemLength As Decimal    ' 货物长度...
    Private cOutItemWidth As Decimal ' 货物宽度...
    Private cOutItemHeight As Decimal    ' 货物高度...
    Private cOutItemWeight As Decimal    ' 货物重量...
    Private cOutItemVolumn As Decimal    ' 货物体积...
    Private cOutItemNetWt As Decimal ' 货物净重...
    Private cOutItemTolWt As Decimal ' 总毛重...
    Private cOutItemTolVol As Decimal    ' 总体积...
    Private cOutItemTolNetWt As Decimal
    Private strOutItemNote As String     ' 货物备注...
    Private lOutItemStatus As Integer   '货物状态
    Private lOutPackageID As Integer    '货物包装ID
    Private cOutPrePackageQty As Decimal

    ''' <summary>
    ''' SetDefaultNew runs ClearData, so a fresh object starts in the New state with all IDs at -1.
    ''' It has no service yet, so SetService must be called before LoadFromDB, SaveToDB or Delete.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when DB_IsConnect reports a live connection. On False,
    ''' G_objService keeps whatever it held before, and the caller must act on the returned flag.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            MyBase.G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' 对象的状态...
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writes the state directly without going through ChangeObjStatus. A caller can force
            ' UnChanged so SaveToDB skips the write, or force Modified on a loaded object so it is
            ' rewritten in full.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ' 属性：ErrorMessage
    ' 描述：返回最后一个错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' strErrorMsg is only ever appended to in this class, never reset, so after several
            ' failed calls it holds every message in sequence.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' 委托单ID
    Public Property OutItemID() As Integer
        Get
            OutItemID = lOutItemID
        End Get
        Set(ByVal Value As Integer)
            ' This setter does not call ChangeObjStatus, so changing the ID alone never triggers a
            ' save. GetUpdateSQL uses this value in its WHERE clause, which means setting it on a
            ' Modified object redirects the UPDATE to another row.
            lOutItemID = Value
        End Set
    End Property


    ' 出库单ID
    Public Property OutMainID() As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(ByVal Value As Integer)
            ' The setters from here on share one pattern: the field is changed and ChangeObjStatus
            ' is called only when the new value differs. Re-assigning an equal value therefore
            ' keeps an UnChanged object from being written again.
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemID() As Integer
        Get
            OutPreItemID = lOutPreItemID

        End Get
        Set(ByVal Value As Integer)
            If Me.lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID

        End Get
        Set(ByVal Value As Integer)
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID

        End Get
        Set(ByVal Value As Integer)
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletDtlID() As Integer
        Get
            PalletDtlID = lPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            If lPalletDtlID <> Value Then
                lPalletDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletID() As Integer
        Get
            PalletID = lPalletID
        End Get
        Set(ByVal Value As Integer)
            If lPalletID <> Value Then
                lPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ' 货物类别...
    Public Property OutItemType() As Integer
        Get
            OutItemType = lOutItemType
        End Get
        Set(ByVal Value As Integer)
            If lOutItemType <> Value Then
                lOutItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 数量...
    Public Property OutItemQty() As Decimal
        Get
            OutItemQty = cOutItemQty
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison ignores trailing zeros, so setting 5.00 when 5 is stored counts
            ' as no change and leaves the status alone.
            If cOutItemQty <> Value Then
                cOutItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 单价...
    Public Property OutItemPri() As Decimal
        Get
            OutItemPri = cOutItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemPri <> Value Then
                cOutItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 金额...
    Public Property OutItemAmount() As Decimal
        Get
            OutItemAmount = cOutItemAmount
        End Get
        Set(ByVal Value As Decimal)
            ' The amount is stored exactly as given. Nothing in this class derives it from
            ' OutItemQty and OutItemPri, so callers must keep the three consistent themselves.
            If cOutItemAmount <> Value Then
                cOutItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ' 订单ID

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物编号...
    Public Property OutItemCargoNo() As String
        Get
            OutItemCargoNo = strOutItemCargoNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal. Assigning Nothing to a field
            ' that holds "" therefore does not mark the object as changed.
            If strOutItemCargoNo <> Value Then
                strOutItemCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPackageID() As Integer
        Get
            OutPackageID = lOutPackageID
        End Get
        Set(ByVal Value As Integer)
            If lOutPackageID <> Value Then
                lOutPackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPackageQty() As Decimal
        Get
            OutPackageQty = cOutPackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPackageQty <> Value Then
                cOutPackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutExt1ID() As Integer
        Get
            OutExt1ID = lOutExt1ID

        End Get
        Set(ByVal Value As Integer)
            If lOutExt1ID <> Value Then
                lOutExt1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutExt2ID() As Integer
        Get
            OutExt2ID = lOutExt2ID

        End Get
        Set(ByVal Value As Integer)
            If lOutExt2ID <> Value Then
                lOutExt2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutExt3ID() As Integer
        Get
            OutExt3ID = lOutExt3ID

        End Get
        Set(ByVal Value As Integer)
            If lOutExt3ID <> Value Then
                lOutExt3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPrePackageQty() As Decimal
        Get
            OutPrePackageQty = cOutPrePackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPrePackageQty <> Value Then
                cOutPrePackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemStatus() As Integer
        Get
            OutItemStatus = lOutItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lOutItemStatus <> Value Then
                lOutItemStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutQtyPerPackage() As Decimal
        Get
            OutQtyPerPackage = cOutQtyPerPackage
        End Get
        Set(ByVal Value As Decimal)
            If cOutQtyPerPackage <> Value Then
                cOutQtyPerPackage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemColor() As String
        Get
            OutItemColor = strOutItemColor
        End Get
        Set(ByVal Value As String)
            If strOutItemColor <> Value Then
                strOutItemColor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemCode() As String
        Get
            OutItemCode = strOutItemCode
        End Get
        Set(ByVal Value As String)
            If strOutItemCode <> Value Then
                strOutItemCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemHSCode() As String
        Get
            OutItemHSCode = strOutItemHSCode
        End Get
        Set(ByVal Value As String)
            If strOutItemHSCode <> Value Then
                strOutItemHSCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemStyleNo() As String
        Get
            OutItemStyleNo = strOutItemStyleNo
        End Get
        Set(ByVal Value As String)
            If strOutItemStyleNo <> Value Then
                strOutItemStyleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemCodeNo() As String
        Get
            OutItemCodeNo = strOutItemCodeNo
        End Get
        Set(ByVal Value As String)
            If strOutItemCodeNo <> Value Then
                strOutItemCodeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemDtlID() As Integer

        Get
            OutPreItemDtlID = lOutPreItemDtlID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemDtlID <> Value Then
                lOutPreItemDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageName() As String

        Get
            PackageName = strPackageName
        End Get
        Set(ByVal Value As String)
            If strPackageName <> Value Then
                strPackageName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ' 货物描述...
    Public Property OutItemDesc() As String
        Get
            OutItemDesc = strOutItemDesc
        End Get
        Set(ByVal Value As String)
            If strOutItemDesc <> Value Then
                strOutItemDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物长度...
    Public Property OutItemLength() As Decimal
        Get
            OutItemLength = cOutItemLength
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemLength <> Value Then
                cOutItemLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物宽度...
    Public Property OutItemWidth() As Decimal
        Get
            OutItemWidth = cOutItemWidth
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemWidth <> Value Then
                cOutItemWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物高度...
    Public Property OutItemHeight() As Decimal
        Get
            OutItemHeight = cOutItemHeight
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemHeight <> Value Then
                cOutItemHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物体积...
    Public Property OutItemVolumn() As Decimal
        Get
            OutItemVolumn = cOutItemVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemVolumn <> Value Then
                cOutItemVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物净重...
    Public Property OutItemNetWt() As Decimal
        Get
            OutItemNetWt = cOutItemNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemNetWt <> Value Then
                cOutItemNetWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ' 货物毛重
    Public Property OutItemWeight() As Decimal
        Get
            OutItemWeight = cOutItemWeight
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemWeight <> Value Then
                cOutItemWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 总毛重...
    Public Property OutItemTolWt() As Decimal
        Get
            OutItemTolWt = cOutItemTolWt
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemTolWt <> Value Then
                cOutItemTolWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 总体积...
    Public Property OutItemTolVol() As Decimal
        Get
            OutItemTolVol = cOutItemTolVol
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemTolVol <> Value Then
                cOutItemTolVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutItemTolNetWt() As Decimal
        Get
            OutItemTolNetWt = cOutItemTolNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cOutItemTolNetWt <> Value Then
                cOutItemTolNetWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ' 货物备注...
    Public Property OutItemNote() As String
        Get
            OutItemNote = strOutItemNote
        End Get
        Set(ByVal Value As String)
            If strOutItemNote <> Value Then
                strOutItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch1No() As String
        Get
            OutItemMatch1No = strOutItemMatch1No
        End Get
        Set(ByVal Value As String)
            If strOutItemMatch1No <> Value Then
                strOutItemMatch1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutItemMatch2No() As String
        Get
            OutItemMatch2No = strOutItemMatch2No
        End Get
        Set(ByVal Value As String)
            If strOutItemMatch2No <> Value Then
                strOutItemMatch2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch3No() As String
        Get
            OutItemMatch3No = strOutItemMatch3No
        End Get
        Set(ByVal Value As String)
            If strOutItemMatch3No <> Value Then
                strOutItemMatch3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemMatch4No() As String
        Get
            OutItemMatch4No = strOutItemMatch4No
        End Get
        Set(ByVal Value As String)
            If strOutItemMatch4No <> Value Then
                strOutItemMatch4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch5No() As String
        Get
            OutItemMatch5No = strOutItemMatch5No
        End Get
        Set(ByVal Value As String)
            If strOutItemMatch5No <> Value Then
                strOutItemMatch5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch6No() As String
        Get
            OutItemMatch6No = strOutItemMatch6No
        End Get
        Set(ByVal Value As String)
            If strOutItemMatch6No <> Value Then
                strOutItemMatch6No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutItemMatch7No() As String
        Get
            OutItemMatch7No = strOutItemMatch7No
        End Get
        Set(ByVal Value As String)
            If strOutItemMatch7No <> Value Then
                strOutItemMatch7No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemMatch1Type() As Integer
        Get
            OutItemMatch1Type = lOutItemMatch1Type
        End Get
        Set(ByVal Value As Integer)
            If lOutItemMatch1Type <> Value Then
                lOutItemMatch1Type = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch2Type() As Integer
        Get
            OutItemMatch2Type = lOutItemMatch2Type

        End Get
        Set(ByVal Value As Integer)
            If lOutItemMatch2Type <> Value Then
                lOutItemMatch2Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 方法：LoadFromDB
    ' 描述：从数据库中加载数据...
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error inside this method also jumps to L1, so a failed load of any kind
        ' leaves the object fully cleared rather than half filled.
        On Error GoTo L1
        ' With the default argument -1 the object reloads its own current ID. A key of 0 passes
        ' both checks and is sent to the query.
        If lKey < 0 Then
            lKey = lOutItemID
        End If
        ' Returns here without touching the fields or strErrorMsg when neither the argument nor
        ' the stored ID is usable, for example when both are -1 on a fresh object.
        If lKey < 0 Then
            Return False
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' 抽取数据...
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            Else
                ' LoadDataFromDB does not assign the ID itself, so it is recorded only once the
                ' row has been read completely.
                lOutItemID = lKey
                LoadFromDB = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 设置状态为已存盘...
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_UnChanged
        Exit Function
' ClearData resets every field and sets the status back to New. A later SaveToDB after a failed
' load would therefore INSERT rather than UPDATE.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ' 方法：SaveToDB
    ' 描述：将对象保存到数据库中...
    Public Function SaveToDB() As Boolean
        ' A successful insert or update is followed by recomputing the linked totals and by a
        ' stored procedure call. An UnChanged object returns True without touching the database.
        On Error GoTo L2
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            ' 根据状态处理....
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
                    ' Bill IDs below 1, including 0, are stored as -1 so the row uses the same "no
                    ' link" value that ClearData sets. For example, an HBillID of 0 is written as
                    ' -1.
                    If lHBillID < 1 Then
                        lHBillID = -1
                    End If
                    If lOrderBillID < 1 Then
                        lOrderBillID = -1
                    End If
                    ' A per-package quantity of 0 or below is saved as 1. For example, -2 becomes
                    ' 1 before GetInsertSQL reads the field.
                    If cOutQtyPerPackage <= 0 Then
                        cOutQtyPerPackage = 1

                    End If
                    ' 新增数据

                    strSQL = GetInsertSQL()
                    ' OutItemID is not in the INSERT column list. The new key comes back from
                    ' DB_GetInsertID and replaces lOutItemID, and any value of 0 or less is
                    ' treated as a failed insert.
                    lOutItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOutItemID > 0 Then
                        ' CheckTotal reloads the row just written, so the related totals are
                        ' recomputed from the values as stored rather than from this object's
                        ' fields.
                        Call CheckTotal(lOutItemID) ' 重新刷新所有的数据...
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_UnChanged
                        SaveToDB = True
                        ' The fourth argument is the new row's key. The same procedure number is
                        ' used after an update with 1 and before a delete with 2 as the second
                        ' argument.
                        Call modDBProcedure.ExecProcedure(G_objService, 206, 0, lOutItemID, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                ' The UPDATE targets lOutItemID, so this case relies on the object having been
                ' loaded from or already saved to the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Modified
                    ' 更新数据

                    strSQL = GetUpdateSQL()
                    ' Success is taken from DB_ExecUpdateSQL's own result, and no row count is
                    ' checked here.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Call CheckTotal(lOutItemID) ' 重新刷新所有的数据
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_UnChanged
                        SaveToDB = True
                        Call modDBProcedure.ExecProcedure(G_objService, 206, 1, lOutItemID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Nothing changed since the last load or save, so True is returned without a
                ' write, a total refresh or a procedure call.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_UnChanged
                    SaveToDB = True
                ' Any other state, such as ObjStatus_Lock, is refused. ChangeObjStatus never moves
                ' an object out of Lock, so a locked object stays unsaveable until ObjStatus is
                ' set directly.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ' 方法：Delete
    ' 描述：删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Deletes by the given key, or by this object's own ID when no key is passed. On every
        ' path that reaches ClearData, this object's own fields are reset, even when lKey named a
        ' different row.
        On Error GoTo L1
        Dim strSQL As String
        ' The key is resolved the same way as in LoadFromDB, but a negative result here also
        ' records a message. Zero passes this check and is rejected by SubCheckDelete.
        If lKey < 0 Then
            lKey = lOutItemID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            ' The row is loaded into a separate object first so that its pallet, pre-item, inbound
            ' and outbound-main IDs are still known after the database row is gone. If no row
            ' matches the key, nothing is deleted and the method ends with False through
            ' ClearData, adding nothing to strErrorMsg.
            Dim oOutItem As New WMSOutItem
            oOutItem.SetService(G_objService)
            If oOutItem.LoadFromDB(lKey) Then
                ' SubCheckDelete rejects keys of 0 or less, so 0 is the only value that can reach
                ' it from here.
                If Not SubCheckDelete(lKey) Then
                    Return False
                End If
                ' The procedure is called before the DELETE, while the row still exists, and with
                ' 2 as its second argument.
                Call modDBProcedure.ExecProcedure(G_objService, 206, 2, lKey, 0, "", "")

                ' 删除数据...
                strSQL = "Delete From WMSOutItem Where OutItemID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' The pallet detail and inbound item are recomputed right after the row is
                    ' removed. SubCheckTotal below recomputes them again along with the pre-item
                    ' and outbound main.
                    If oOutItem.PalletDtlID > 0 Then
                        Dim oPalletDtl As New WMSPalletDtl
                        oPalletDtl.SetService(G_objService)
                        oPalletDtl.CheckTotal(oOutItem.PalletDtlID)
                    End If
                    If oOutItem.InItemID > 0 Then
                        Dim oInItem As New WMSInItem
                        oInItem.SetService(G_objService)
                        oInItem.CheckTotal(oOutItem.InItemID)
                    End If
                    ' Inbound detail rows that pointed at the deleted outbound item are set back
                    ' to -1, the same "no link" value used throughout this class. The result of
                    ' this update is not checked.
                    G_objService.DB_ExecUpdateSQL("Update WMSInItemDtl Set OutItemID=-1 Where OutItemID=" & lKey, False)

                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
                    Delete = True
                    ' Uses the snapshot object, because this object may hold a different row or
                    ' none at all.
                    Call SubCheckTotal(oOutItem)
                    Call SubMakeLogDelete(oOutItem)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                Delete = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached after a successful delete and also after a snapshot load that found nothing, so
        ' this object is cleared in both cases.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ' 方法：LoadDataFromDB
    ' 描述：从数据库中加载数据...
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every field except OutItemID from the single row matching lKey. A missing column
        ' or failed read raises an error that jumps to L0.
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSOutItem Where OutItemID = " & lKey, False)
        ' No matching row counts as failure, and strErrorMsg is left unchanged. LoadFromDB then
        ' clears the object.
        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        ' The result is set to True before the fields are read. Any error during the assignments
        ' below still reaches L0, which resets it to False.
        LoadDataFromDB = True
        ' Numeric columns are read through SB_MyVal and text columns through SB_MyTrim, so each
        ' assignment depends on that helper's conversion of the field value.
        lOutMainID = G_objService.SB_MyVal(rsTemp.Fields("OutMainID").Value)
        lOutPreItemID = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemID").Value)
        lInItemID = G_objService.SB_MyVal(rsTemp.Fields("InItemID").Value)
        lInMainID = G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value)
        lPalletDtlID = G_objService.SB_MyVal(rsTemp.Fields("PalletDtlID").Value)
        lPalletID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value)
        lOutItemType = G_objService.SB_MyVal(rsTemp.Fields("OutItemType").Value)
        cOutItemQty = G_objService.SB_MyVal(rsTemp.Fields("OutItemQty").Value)
        cOutItemPri = G_objService.SB_MyVal(rsTemp.Fields("OutItemPri").Value)
        cOutItemAmount = G_objService.SB_MyVal(rsTemp.Fields("OutItemAmount").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsTemp.Fields("HBillID").Value)
        strOutItemCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("OutItemCargoNo").Value)
        lOutPackageID = G_objService.SB_MyVal(rsTemp.Fields("OutPackageID").Value)
        cOutPackageQty = G_objService.SB_MyVal(rsTemp.Fields("OutPackageQty").Value)
        lOutExt1ID = G_objService.SB_MyVal(rsTemp.Fields("OutExt1ID").Value)
        lOutExt2ID = G_objService.SB_MyVal(rsTemp.Fields("OutExt2ID").Value)
        lOutExt3ID = G_objService.SB_MyVal(rsTemp.Fields("OutExt3ID").Value)
        cOutPrePackageQty = G_objService.SB_MyVal(rsTemp.Fields("OutPrePackageQty").Value)
        lOutItemStatus = G_objService.SB_MyVal(rsTemp.Fields("OutItemStatus").Value)
        cOutQtyPerPackage = G_objService.SB_MyVal(rsTemp.Fields("OutQtyPerPackage").Value)
        strOutItemColor = G_objService.SB_MyTrim(rsTemp.Fields("OutItemColor").Value)
        strOutItemCode = G_objService.SB_MyTrim(rsTemp.Fields("OutItemCode").Value)
        strOutItemHSCode = G_objService.SB_MyTrim(rsTemp.Fields("OutItemHSCode").Value)
        strOutItemStyleNo = G_objService.SB_MyTrim(rsTemp.Fields("OutItemStyleNo").Value)
        strOutItemCodeNo = G_objService.SB_MyTrim(rsTemp.Fields("OutItemCodeNo").Value)
        strOutItemMatch1No = G_objService.SB_MyTrim(rsTemp.Fields("OutItemMatch1No").Value)
        strOutItemMatch2No = G_objService.SB_MyTrim(rsTemp.Fields("OutItemMatch2No").Value)
        strOutItemMatch3No = G_objService.SB_MyTrim(rsTemp.Fields("OutItemMatch3No").Value)
        strOutItemMatch4No = G_objService.SB_MyTrim(rsTemp.Fields("OutItemMatch4No").Value)
        strOutItemMatch5No = G_objService.SB_MyTrim(rsTemp.Fields("OutItemMatch5No").Value)
        strOutItemMatch6No = G_objService.SB_MyTrim(rsTemp.Fields("OutItemMatch6No").Value)
        strOutItemMatch7No = G_objService.SB_MyTrim(rsTemp.Fields("OutItemMatch7No").Value)
        lOutItemMatch1Type = G_objService.SB_MyVal(rsTemp.Fields("OutItemMatch1Type").Value)
        lOutItemMatch2Type = G_objService.SB_MyVal(rsTemp.Fields("OutItemMatch2Type").Value)
        lOutPreItemDtlID = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemDtlID").Value)
        strPackageName = G_objService.SB_MyTrim(rsTemp.Fields("PackageName").Value)
        strOutItemDesc = G_objService.SB_MyTrim(rsTemp.Fields("OutItemDesc").Value)
        cOutItemLength = G_objService.SB_MyVal(rsTemp.Fields("OutItemLength").Value)
        cOutItemWidth = G_objService.SB_MyVal(rsTemp.Fields("OutItemWidth").Value)
        cOutItemHeight = G_objService.SB_MyVal(rsTemp.Fields("OutItemHeight").Value)
        cOutItemVolumn = G_objService.SB_MyVal(rsTemp.Fields("OutItemVolumn").Value)
        cOutItemNetWt = G_objService.SB_MyVal(rsTemp.Fields("OutItemNetWt").Value)
        cOutItemWeight = G_objService.SB_MyVal(rsTemp.Fields("OutItemWeight").Value)
        cOutItemTolWt = G_objService.SB_MyVal(rsTemp.Fields("OutItemTolWt").Value)
        cOutItemTolVol = G_objService.SB_MyVal(rsTemp.Fields("OutItemTolVol").Value)
        cOutItemTolNetWt = G_objService.SB_MyVal(rsTemp.Fields("OutItemTolNetWt").Value)
        strOutItemNote = G_objService.SB_MyTrim(rsTemp.Fields("OutItemNote").Value)
        ' The recordset is closed on success as well as on both failure paths, so no open
        ' recordset outlives this call.
        rsTemp.Close()
        Exit Function
L0:
        ' Closes the recordset only if it was created and is still open, which covers errors
        ' raised before or after the query returned.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ' 方法：GetUpdateSQL
    ' 描述：得到更新语句
    Private Function GetUpdateSQL() As String
        ' Every column is rewritten on each update, not just the ones whose setters fired, so the
        ' whole row always matches the object after a successful save.
        Dim strSQL As String
        strSQL = "Update WMSOutItem Set "
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "PalletDtlID=" & lPalletDtlID & ","
        strSQL = strSQL & "PalletID=" & lPalletID & ","
        strSQL = strSQL & "OutItemType=" & lOutItemType & ","
        strSQL = strSQL & "OutItemQty=" & cOutItemQty & ","
        strSQL = strSQL & "OutItemPri=" & cOutItemPri & ","
        strSQL = strSQL & "OutItemAmount=" & cOutItemAmount & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        ' Text values are passed through SB_FormatSQLString and wrapped in single quotes. Numbers
        ' are concatenated directly using VB's implicit conversion under Option Strict Off.
        strSQL = strSQL & "OutItemCargoNo='" & G_objService.SB_FormatSQLString(strOutItemCargoNo) & "',"

        strSQL = strSQL & "OutPackageID=" & lOutPackageID & ","
        strSQL = strSQL & "OutPackageQty=" & cOutPackageQty & ","

        strSQL = strSQL & "OutExt1ID=" & lOutExt1ID & ","
        strSQL = strSQL & "OutExt2ID=" & lOutExt2ID & ","
        strSQL = strSQL & "OutExt3ID=" & lOutExt3ID & ","
        strSQL = strSQL & "OutPrePackageQty=" & Me.cOutPrePackageQty & ","
        strSQL = strSQL & "OutItemStatus=" & Me.lOutItemStatus & ","
        strSQL = strSQL & "OutQtyPerPackage=" & Me.cOutQtyPerPackage & ","
        strSQL = strSQL & "OutItemColor='" & G_objService.SB_FormatSQLString(Me.strOutItemColor) & "',"
        strSQL = strSQL & "OutItemCode='" & G_objService.SB_FormatSQLString(Me.strOutItemCode) & "',"
        strSQL = strSQL & "OutItemHSCode='" & G_objService.SB_FormatSQLString(Me.strOutItemHSCode) & "',"
        strSQL = strSQL & "OutItemStyleNo='" & G_objService.SB_FormatSQLString(strOutItemStyleNo) & "',"
        strSQL = strSQL & "OutItemCodeNo='" & G_objService.SB_FormatSQLString(strOutItemCodeNo) & "',"
        strSQL = strSQL & "OutItemMatch1No='" & G_objService.SB_FormatSQLString(Me.strOutItemMatch1No) & "',"
        strSQL = strSQL & "OutItemMatch2No='" & G_objService.SB_FormatSQLString(Me.strOutItemMatch2No) & "',"
        strSQL = strSQL & "OutItemMatch3No='" & G_objService.SB_FormatSQLString(Me.strOutItemMatch3No) & "',"
        strSQL = strSQL & "OutItemMatch4No='" & G_objService.SB_FormatSQLString(Me.strOutItemMatch4No) & "',"
        strSQL = strSQL & "OutItemMatch5No='" & G_objService.SB_FormatSQLString(Me.strOutItemMatch5No) & "',"
        strSQL = strSQL & "OutItemMatch6No='" & G_objService.SB_FormatSQLString(Me.strOutItemMatch6No) & "',"
        strSQL = strSQL & "OutItemMatch7No='" & G_objService.SB_FormatSQLString(Me.strOutItemMatch7No) & "',"
        strSQL = strSQL & "OutItemMatch1Type=" & Me.lOutItemMatch1Type & ","
        strSQL = strSQL & "OutItemMatch2Type=" & Me.lOutItemMatch2Type & ","
        strSQL = strSQL & "OutPreItemDtlID=" & Me.lOutPreItemDtlID & ","
        strSQL = strSQL & "PackageName='" & G_objService.SB_FormatSQLString(Me.strPackageName) & "',"
        strSQL = strSQL & "OutItemDesc='" & G_objService.SB_FormatSQLString(strOutItemDesc) & "',"
        strSQL = strSQL & "OutItemLength=" & cOutItemLength & ","
        strSQL = strSQL & "OutItemWidth=" & cOutItemWidth & ","
        strSQL = strSQL & "OutItemHeight=" & cOutItemHeight & ","
        strSQL = strSQL & "OutItemVolumn=" & cOutItemVolumn & ","
        strSQL = strSQL & "OutItemNetWt=" & cOutItemNetWt & ","
        strSQL = strSQL & "OutItemWeight=" & cOutItemWeight & ","
        strSQL = strSQL & "OutItemTolWt=" & cOutItemTolWt & ","
        strSQL = strSQL & "OutItemTolVol=" & cOutItemTolVol & ","
        strSQL = strSQL & "OutItemTolNetWt=" & cOutItemTolNetWt & ","
        strSQL = strSQL & "OutItemNote='" & G_objService.SB_FormatSQLString(strOutItemNote) & "'"
        ' The WHERE clause uses lOutItemID, which LoadFromDB or a successful insert must already
        ' have set.
        strSQL = strSQL & " Where OutItemID=" & lOutItemID
        GetUpdateSQL = strSQL
    End Function

    ' 方法：GetInsertSQL
    ' 描述：得到插入语句
    Private Function GetInsertSQL() As String
        ' The column list and the VALUES list are built separately and must keep the same order
        ' and count. Adding a field means editing both lists here, GetUpdateSQL, LoadDataFromDB
        ' and ClearData.
        Dim strSQL As String
        strSQL = "Insert Into WMSOutItem ("
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "PalletDtlID,"
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "OutItemType,"
        strSQL = strSQL & "OutItemQty,"

        strSQL = strSQL & "OutItemPri,"
        strSQL = strSQL & "OutItemAmount,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutItemCargoNo,"

        strSQL = strSQL & "OutPackageID,"
        strSQL = strSQL & "OutPackageQty,"

        strSQL = strSQL & "OutExt1ID,"
        strSQL = strSQL & "OutExt2ID,"
        strSQL = strSQL & "OutExt3ID,"
        strSQL = strSQL & "OutPrePackageQty,"
        strSQL = strSQL & "OutItemStatus,"
        strSQL = strSQL & "OutQtyPerPackage,"
        strSQL = strSQL & "OutItemColor,"
        strSQL = strSQL & "OutItemCode,"
        strSQL = strSQL & "OutItemHSCode,"
        strSQL = strSQL & "OutItemStyleNo,"
        strSQL = strSQL & "OutItemCodeNo,"
        strSQL = strSQL & "OutItemMatch1No,"
        strSQL = strSQL & "OutItemMatch2No,"
        strSQL = strSQL & "OutItemMatch3No,"
        strSQL = strSQL & "OutItemMatch4No,"
        strSQL = strSQL & "OutItemMatch5No,"
        strSQL = strSQL & "OutItemMatch6No,"
        strSQL = strSQL & "OutItemMatch7No,"
        strSQL = strSQL & "OutItemMatch1Type,"
        strSQL = strSQL & "OutItemMatch2Type,"
        strSQL = strSQL & "OutPreItemDtlID,"
        strSQL = strSQL & "PackageName,"
        strSQL = strSQL & "OutItemDesc,"
        strSQL = strSQL & "OutItemLength,"
        strSQL = strSQL & "OutItemWidth,"
        strSQL = strSQL & "OutItemHeight,"
        strSQL = strSQL & "OutItemVolumn,"
        strSQL = strSQL & "OutItemNetWt,"
        strSQL = strSQL & "OutItemWeight,"
        strSQL = strSQL & "OutItemTolWt,"
        strSQL = strSQL & "OutItemTolVol,"
        strSQL = strSQL & "OutItemTolNetWt,"
        strSQL = strSQL & "OutItemNote"
        ' The values from here on follow the column order above one for one. OutItemID is left out
        ' of both lists, and its value comes back from DB_GetInsertID.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & lOutPreItemID & ","
        strSQL = strSQL & lInItemID & ","
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lPalletDtlID & ","
        strSQL = strSQL & lPalletID & ","
        strSQL = strSQL & lOutItemType & ","
        strSQL = strSQL & cOutItemQty & ","
        strSQL = strSQL & cOutItemPri & ","
        strSQL = strSQL & cOutItemAmount & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemCargoNo) & "',"
        strSQL = strSQL & lOutPackageID & ","
        strSQL = strSQL & cOutPackageQty & ","
        strSQL = strSQL & lOutExt1ID & ","
        strSQL = strSQL & lOutExt2ID & ","
        strSQL = strSQL & lOutExt3ID & ","
        strSQL = strSQL & cOutPrePackageQty & ","
        strSQL = strSQL & lOutItemStatus & ","
        strSQL = strSQL & cOutQtyPerPackage & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemHSCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemCodeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch6No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch7No) & "',"
        strSQL = strSQL & lOutItemMatch1Type & ","
        strSQL = strSQL & lOutItemMatch2Type & ","
        strSQL = strSQL & lOutPreItemDtlID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemDesc) & "',"
        strSQL = strSQL & cOutItemLength & ","
        strSQL = strSQL & cOutItemWidth & ","
        strSQL = strSQL & cOutItemHeight & ","
        strSQL = strSQL & cOutItemVolumn & ","
        strSQL = strSQL & cOutItemNetWt & ","
        strSQL = strSQL & cOutItemWeight & ","
        strSQL = strSQL & cOutItemTolWt & ","
        strSQL = strSQL & cOutItemTolVol & ","
        strSQL = strSQL & cOutItemTolNetWt & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ' 方法：ClearData
    ' 描述：清除所有的数据变量...
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status becomes New, so the next SaveToDB on a cleared object inserts a new row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
        ' IDs reset to -1 while type, status and match-type codes reset to 0. Decimals reset to
        ' zero and text fields reset to "".
        lOutItemID = -1
        lOutMainID = -1
        lOutPreItemID = -1
        lInItemID = -1
        lInMainID = -1
        lPalletDtlID = -1
        lPalletID = -1
        lOutItemType = 0
        cOutItemQty = New Decimal
        cOutItemPri = New Decimal
        cOutItemAmount = New Decimal
        lOrderBillID = -1
        lHBillID = -1
        strOutItemCargoNo = ""
        lOutPackageID = -1
        cOutPackageQty = New Decimal
        lOutExt1ID = -1
        lOutExt2ID = -1
        lOutExt3ID = -1
        cOutPrePackageQty = New Decimal
        lOutItemStatus = 0
        cOutQtyPerPackage = New Decimal
        strOutItemColor = ""
        strOutItemCode = ""
        strOutItemHSCode = ""
        strOutItemStyleNo = ""
        strOutItemCodeNo = ""
        strOutItemMatch1No = ""
        strOutItemMatch2No = ""
        strOutItemMatch3No = ""
        strOutItemMatch4No = ""
        strOutItemMatch5No = ""
        strOutItemMatch6No = ""
        strOutItemMatch7No = ""
        lOutItemMatch1Type = 0
        lOutItemMatch2Type = 0
        lOutPreItemDtlID = -1
        strPackageName = ""
        strOutItemDesc = ""
        cOutItemLength = New Decimal
        cOutItemWidth = New Decimal
        cOutItemHeight = New Decimal
        cOutItemVolumn = New Decimal
        cOutItemNetWt = New Decimal
        cOutItemWeight = New Decimal
        cOutItemTolWt = New Decimal
        cOutItemTolVol = New Decimal
        cOutItemTolNetWt = New Decimal
        strOutItemNote = ""
    End Sub

    ' 方法：SetDefaultNew
    ' 描述：设置为新对象，默认对象为新
    Private Sub SetDefaultNew()
        ' Runs once from the constructor, so a new object and a cleared object start in exactly
        ' the same state.
        ClearData()
    End Sub

    ' 方法：ChangeObjStatus
    ' 描述：设置对象为已更新...
    Private Sub ChangeObjStatus()
        ' Only UnChanged moves to Modified. New stays New so a fresh object is still inserted, and
        ' Lock stays Lock so SaveToDB refuses it.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Modified
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_UnChanged
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Modified
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Lock
        End Select
    End Sub

    ''' <summary>
    ''' Delete has already rejected negative keys, so in practice this check only turns away 0.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        If lKey <= 0 Then
            strErrorMsg = "OutItemID错误!"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reloads the row into a separate object and recomputes the related totals from that stored
    ''' copy. If the reload fails, no totals are recomputed.
    ''' </summary>
    Private Sub CheckTotal(ByVal lKeyID As Integer)
        Dim strSQL As String
        ' 检查该出库货物是不来自入库货物.....
        Dim oOutItem As New WMSOutItem
        oOutItem.SetService(MyBase.G_objService)
        If oOutItem.LoadFromDB(lKeyID) Then
            strSQL = "Update WMSInItemDtl Set OutItemID=-1 Where OutItemID="
            Call SubCheckTotal(oOutItem)
        End If
    End Sub

    ''' <summary>
    ''' Builds a pipe-separated text of the deleted row's link IDs, cargo number, quantity, style
    ''' number and batch code. It passes that text to G_MakeLogWMS with the outbound-main log type,
    ''' the OrderBillID and the OutMainID.
    ''' </summary>
    Private Sub SubMakeLogDelete(ByVal oOutItem As WMSOutItem)
        Dim strTmp, strHead As String
        strHead = "(Delete WMSOutItem) --  OutItemID=" & Trim(CStr(oOutItem.OutItemID)) & _
                        "| InItemID=" & CStr(oOutItem.InItemID) & "| OutMainID=" & CStr(oOutItem.OutMainID) & _
                        "| OutPreItemID=" & CStr(oOutItem.OutPreItemID) & "| OutPreItemDtlID=" & CStr(oOutItem.OutPreItemDtlID) & _
                        "| PalletDtlID=" & CStr(oOutItem.PalletDtlID)

        strTmp = strHead & " 货物名称=" & oOutItem.OutItemCargoNo & "|"
        strTmp = strTmp & " 出库PCS=" & CStr(oOutItem.OutItemQty) & ",货物型号=" & oOutItem.OutItemStyleNo & ",货物批号=" & oOutItem.OutItemCodeNo & "|"

        ' Apart from the bill and outbound-main IDs, every other link argument is passed as -1 or
        ' "".
        Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutMain, strTmp, oOutItem.OrderBillID, -1, -1, -1, oOutItem.OutMainID, -1, -1, -1, -1, -1, -1, "", "", "")

    End Sub
    ''' <summary>
    ''' Recomputes totals in a fixed order: pallet detail, pre-outbound item, inbound item, then
    ''' outbound main. Each step runs only when the matching ID is above 0, so rows with the -1
    ''' defaults skip it.
    ''' </summary>
    Private Sub SubCheckTotal(ByVal oOutItem As WMSOutItem)
        If oOutItem.PalletDtlID > 0 Then
            Dim oPalletDtl As New WMSPalletDtl
            oPalletDtl.SetService(G_objService)
            oPalletDtl.CheckTotal(oOutItem.PalletDtlID)
        End If
        If oOutItem.OutPreItemID > 0 Then

            Dim oOutPreItem As New WMSOutPreItem
            oOutPreItem.SetService(G_objService)
            oOutPreItem.CheckTotal(oOutItem.OutPreItemID)
        End If
        If oOutItem.InItemID > 0 Then

            Dim oInItem As New WMSInItem
            oInItem.SetService(G_objService)
            oInItem.CheckTotal(oOutItem.InItemID)
        End If
        ' The outbound main is recomputed last, after the three lower-level records it may depend
        ' on have been refreshed.
        If oOutItem.OutMainID > 0 Then
            Dim OOutMain As New WMSOutMain
            OOutMain.SetService(G_objService)
            OOutMain.CheckTotal(oOutItem.OutMainID)
        End If
    End Sub
End Class
