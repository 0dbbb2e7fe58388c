' Maps one row of the WMSInItem table onto an object: each column lives in a private field behind
' a property, and lObjStatus records whether the in-memory copy is new, freshly loaded or edited.
' ClearData, run by the constructor, makes the object Empty. LoadFromDB makes it Initialized. Any
' setter that really changes a value moves Initialized to Modified through ChangeObjStatus.
' SaveToDB reads that state to choose an INSERT from GetInsertSQL, an UPDATE from GetUpdateSQL, or
' no database call at all. Every database call and every SQL builder goes through G_objService, so
' SetService must succeed first.
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Each instance stands for at most one row, identified by lInItemID. A key of -1 means no stored
''' row is attached; a save then has to insert.
''' </summary>
Public Class WMSInItem
    Inherits SysBaseCargo

    '对象状态： 0：空  1：初始化  2：修改  3：错误
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Holds the reason for the last failed SaveToDB or Delete. No method here resets it, so after
    ''' a later success it still shows the old failure. LoadFromDB and LoadDataFromDB never write to
    ''' it.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row. It is left out of the SET list and the INSERT column list, and is
    ''' used only in WHERE clauses. The database supplies it on insert through DB_GetInsertID.
    ''' ClearData sets -1 for "no row".
    ''' </summary>
    Private lInItemID As Integer
    ''' <summary>
    ''' InMainID and the other foreign-key style IDs below default to -1 in ClearData, not 0. An
    ''' object inserted without setting them therefore writes -1 into those columns.
    ''' </summary>
    Private lInMainID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lOutPreItemID As Integer
    Private lFromInItemID As Integer
    Private lStkFeeMakeID As Integer
    Private lInItemType As Integer
    ''' <summary>
    ''' The quantity, price and measurement fields are Decimal and are read back through CDec.
    ''' Fractional values survive a load/save round trip, unlike the Integer fields, which pass
    ''' through CInt.
    ''' </summary>
    Private cInItemQty As Decimal
    Private cInItemOutQty As Decimal
    Private cInItemBarCodeQty As Decimal
    Private cInItemAllocateQty As Decimal
    Private cInQtyPerPackage As Decimal
    Private cInPackageQty As Decimal
    Private cInItemOutPkgQty As Decimal
    ''' <summary>
    ''' Unlike most Qty fields this count is an Integer, so LoadDataFromDB rounds a fractional
    ''' stored value through CInt.
    ''' </summary>
    Private lInItemOutDateQty As Integer
    Private cInItemPri As Decimal
    Private cInItemAmount As Decimal
    Private strInItemCargoNo As String
    Private strInItemCargoName As String
    Private strInItemStyleNo As String
    Private strInItemCodeNo As String
    Private strInItemColor As String
    Private strInItemCode As String
    Private strInItemHSCode As String
    Private strPackageName As String
    Private strInItemDesc As String
    Private cInItemLength As Decimal
    Private cInItemWidth As Decimal
    Private cInItemHeight As Decimal
    Private cInItemWeight As Decimal
    Private cInItemVolumn As Decimal
    Private cInItemNetWt As Decimal
    Private cInItemTolWt As Decimal
    Private cInItemTolVol As Decimal
    Private strInItemNote As String
    Private lInItemStatus As Integer
    ''' <summary>
    ''' Each Date field defaults to 1900-01-01 in ClearData. Both SQL builders always write every
    ''' date, so an unset date is stored as that default rather than left empty.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtProductionDate As Date
    Private dtExpiryDate As Date
    Private strInItemLocation As String
    Private strLocationNote As String
    Private strHBillCode As String
    Private strInVenderNo As String
    Private cInPrePackageQty As Decimal
    ''' <summary>
    ''' A plain Integer column. No method in this class reads it to block loading, saving or
    ''' deleting; any locking rule lives with the callers.
    ''' </summary>
    Private lItemLock As Integer
    Private cOutPreItemQty As Decimal
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private cInItemPCSPerPallet As Decimal
    Private cInItemFreezePCS As Decimal
    Private cInItemFreezePkgPCS As Decimal
    Private cInItemQtyCus1 As Decimal
    Private cInItemQtyCus2 As Decimal
    Private cInItemQtyCus3 As Decimal
    Private lCustomType As Integer
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String
    Private dtFeeBeginDate As Date
    Private cInItemQtyVirtual1 As Decimal
    Private cInItemQtyVirtual2 As Decimal
    Private strInItemCargoModel As String
    Private lInPackageID As Integer
    Private strInItemMatch1No As String
    Private strInItemMatch2No As String
    Private strInItemMatch3No As String
    Private strInItemMatch4No As String
    Private strInItemMatch5No As String
    Private strInItemMatch6No As String
    Private strInItemMatch7No As String
    Private dtFeeCutDate As Date
    Private lInItemOut1ID As Integer
    Private lInItemOut2ID As Integer
    Private lInItemOut3ID As Integer
    Private lInItemMatch1Type As Integer
    Private lInItemMatch2Type As Integer
    Private dtFeeStkInDate As Date
    Private dtFeeDbtCutDate As Date
    Private dtFeeCdtCutDate As Date
    Private cInFromItemQty As Decimal
    Private cInItemWt As Decimal
    Private cInItemVol As Decimal
    Private strPackageNo As String
    Private strPackageNote As String
    Private strWarehouseSize As String
    Private strLocationNo As String
    Private lBadQtyCount As Integer
    Private strBadQtyNote As String
    Private strWHDescNote As String
    Private dtSuckerDate As Date

    ''' <summary>
    ''' Leaves the object Empty with key -1, so SaveToDB on a new instance inserts a row once
    ''' SetService has supplied a connected service.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '配置服务对象
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' Accepts only a service whose DB_IsConnect is True. On refusal the method returns False
        ' and G_objService keeps whatever it held before, so later calls keep using that earlier
        ' service, if any.
        If (objSvc.DB_IsConnect = True) Then
            ' The service reference is stored as given. ByRef makes no difference because the
            ' method never assigns to objSvc.
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Exposes the save state that decides what SaveToDB does. The setter bypasses ChangeObjStatus,
    ''' so callers can force a path directly. Setting Empty makes the next save insert the current
    ''' values as a new row. Setting Modified forces an UPDATE of the row with the current key.
    ''' Setting Error makes SaveToDB return False with a status message.
    ''' </summary>
    Public Property ObjStatus As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Only the status itself is touched here; no field is cleared or reloaded when the
            ' state is forced.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Meaningful only right after SaveToDB or Delete returned False, since earlier messages are
    ''' never wiped. A failed LoadFromDB leaves its reason in the service's debug log instead.
    ''' </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Changing the key through this setter does not mark the object Modified. For example, load
    ''' row 42, set InItemID to 43, then change InItemQty. The status becomes Modified and SaveToDB
    ''' sends "... Where InItemID =43", writing row 42's values over row 43.
    ''' </summary>
    Public Property InItemID As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal value As Integer)
            ' No status change: a loaded object whose only change is this key stays Initialized,
            ' and SaveToDB then returns True without touching the database.
            lInItemID = value
        End Set
    End Property

    ''' <summary>
    ''' This setter shows the pattern every remaining property follows. Compare with the stored
    ''' value, assign, then call ChangeObjStatus. Only a real change can turn a loaded object into a
    ''' Modified one.
    ''' </summary>
    Public Property InMainID As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal value As Integer)
            ' Assigning the value the field already holds skips ChangeObjStatus. For example,
            ' after LoadFromDB finds InMainID 7, setting InMainID = 7 leaves the status
            ' Initialized and the next SaveToDB is a no-op.
            If lInMainID <> value Then
                lInMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemID As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal value As Integer)
            If lOutPreItemID <> value Then
                lOutPreItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FromInItemID As Integer
        Get
            Return lFromInItemID
        End Get
        Set(ByVal value As Integer)
            If lFromInItemID <> value Then
                lFromInItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkFeeMakeID As Integer
        Get
            Return lStkFeeMakeID
        End Get
        Set(ByVal value As Integer)
            If lStkFeeMakeID <> value Then
                lStkFeeMakeID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemType As Integer
        Get
            Return lInItemType
        End Get
        Set(ByVal value As Integer)
            If lInItemType <> value Then
                lInItemType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores scale, so setting 5.00 when the field holds 5 counts as no change.
    ''' The field keeps its old scale and the status does not move.
    ''' </summary>
    Public Property InItemQty As Decimal
        Get
            Return cInItemQty
        End Get
        Set(ByVal value As Decimal)
            ' The same comparison guards all Decimal setters, including price, amount and
            ' dimensions. Only a numerically different value marks the object Modified.
            If cInItemQty <> value Then
                cInItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOutQty As Decimal
        Get
            Return cInItemOutQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemOutQty <> value Then
                cInItemOutQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemBarCodeQty As Decimal
        Get
            Return cInItemBarCodeQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemBarCodeQty <> value Then
                cInItemBarCodeQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemAllocateQty As Decimal
        Get
            Return cInItemAllocateQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemAllocateQty <> value Then
                cInItemAllocateQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InQtyPerPackage As Decimal
        Get
            Return cInQtyPerPackage
        End Get
        Set(ByVal value As Decimal)
            If cInQtyPerPackage <> value Then
                cInQtyPerPackage = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPackageQty As Decimal
        Get
            Return cInPackageQty
        End Get
        Set(ByVal value As Decimal)
            If cInPackageQty <> value Then
                cInPackageQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOutPkgQty As Decimal
        Get
            Return cInItemOutPkgQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemOutPkgQty <> value Then
                cInItemOutPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An Integer property, so callers passing a Decimal expression get VB's implicit conversion
    ''' before the comparison.
    ''' </summary>
    Public Property InItemOutDateQty As Integer
        Get
            Return lInItemOutDateQty
        End Get
        Set(ByVal value As Integer)
            If lInItemOutDateQty <> value Then
                lInItemOutDateQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemPri As Decimal
        Get
            Return cInItemPri
        End Get
        Set(ByVal value As Decimal)
            If cInItemPri <> value Then
                cInItemPri = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored independently. Nothing in this class recomputes the amount when InItemQty or
    ''' InItemPri changes, so callers keep the three consistent themselves.
    ''' </summary>
    Public Property InItemAmount As Decimal
        Get
            Return cInItemAmount
        End Get
        Set(ByVal value As Decimal)
            If cInItemAmount <> value Then
                cInItemAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCargoNo As String
        Get
            Return strInItemCargoNo
        End Get
        Set(ByVal value As String)
            ' VB's string <> treats Nothing and "" as equal. Setting Nothing on a field that holds
            ' "" is therefore no change: the field keeps "" and the status stays put.
            If strInItemCargoNo <> value Then
                strInItemCargoNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCargoName As String
        Get
            Return strInItemCargoName
        End Get
        Set(ByVal value As String)
            If strInItemCargoName <> value Then
                strInItemCargoName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemStyleNo As String
        Get
            Return strInItemStyleNo
        End Get
        Set(ByVal value As String)
            If strInItemStyleNo <> value Then
                strInItemStyleNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCodeNo As String
        Get
            Return strInItemCodeNo
        End Get
        Set(ByVal value As String)
            If strInItemCodeNo <> value Then
                strInItemCodeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemColor As String
        Get
            Return strInItemColor
        End Get
        Set(ByVal value As String)
            If strInItemColor <> value Then
                strInItemColor = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCode As String
        Get
            Return strInItemCode
        End Get
        Set(ByVal value As String)
            If strInItemCode <> value Then
                strInItemCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemHSCode As String
        Get
            Return strInItemHSCode
        End Get
        Set(ByVal value As String)
            If strInItemHSCode <> value Then
                strInItemHSCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageName As String
        Get
            Return strPackageName
        End Get
        Set(ByVal value As String)
            If strPackageName <> value Then
                strPackageName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemDesc As String
        Get
            Return strInItemDesc
        End Get
        Set(ByVal value As String)
            If strInItemDesc <> value Then
                strInItemDesc = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemLength As Decimal
        Get
            Return cInItemLength
        End Get
        Set(ByVal value As Decimal)
            If cInItemLength <> value Then
                cInItemLength = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemWidth As Decimal
        Get
            Return cInItemWidth
        End Get
        Set(ByVal value As Decimal)
            If cInItemWidth <> value Then
                cInItemWidth = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemHeight As Decimal
        Get
            Return cInItemHeight
        End Get
        Set(ByVal value As Decimal)
            If cInItemHeight <> value Then
                cInItemHeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemWeight As Decimal
        Get
            Return cInItemWeight
        End Get
        Set(ByVal value As Decimal)
            If cInItemWeight <> value Then
                cInItemWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemVolumn As Decimal
        Get
            Return cInItemVolumn
        End Get
        Set(ByVal value As Decimal)
            If cInItemVolumn <> value Then
                cInItemVolumn = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemNetWt As Decimal
        Get
            Return cInItemNetWt
        End Get
        Set(ByVal value As Decimal)
            If cInItemNetWt <> value Then
                cInItemNetWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemTolWt As Decimal
        Get
            Return cInItemTolWt
        End Get
        Set(ByVal value As Decimal)
            If cInItemTolWt <> value Then
                cInItemTolWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total volume is not derived from length, width and height anywhere here. Each of these
    ''' dimension properties is a separate column and must be set on its own.
    ''' </summary>
    Public Property InItemTolVol As Decimal
        Get
            Return cInItemTolVol
        End Get
        Set(ByVal value As Decimal)
            If cInItemTolVol <> value Then
                cInItemTolVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemNote As String
        Get
            Return strInItemNote
        End Get
        Set(ByVal value As String)
            If strInItemNote <> value Then
                strInItemNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A stored business column, distinct from ObjStatus. ObjStatus only tracks whether the object
    ''' needs saving, while this value is written to the table like any other field.
    ''' </summary>
    Public Property InItemStatus As Integer
        Get
            Return lInItemStatus
        End Get
        Set(ByVal value As Integer)
            If lInItemStatus <> value Then
                lInItemStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dates compare by their full value including time of day. Setting the same calendar day with
    ''' a different time counts as a change.
    ''' </summary>
    Public Property MakingDate As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProductionDate As Date
        Get
            Return dtProductionDate
        End Get
        Set(ByVal value As Date)
            If dtProductionDate <> value Then
                dtProductionDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. No check here ties it to ProductionDate or to any other date field.
    ''' </summary>
    Public Property ExpiryDate As Date
        Get
            Return dtExpiryDate
        End Get
        Set(ByVal value As Date)
            If dtExpiryDate <> value Then
                dtExpiryDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemLocation As String
        Get
            Return strInItemLocation
        End Get
        Set(ByVal value As String)
            If strInItemLocation <> value Then
                strInItemLocation = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNote As String
        Get
            Return strLocationNote
        End Get
        Set(ByVal value As String)
            If strLocationNote <> value Then
                strLocationNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillCode As String
        Get
            Return strHBillCode
        End Get
        Set(ByVal value As String)
            If strHBillCode <> value Then
                strHBillCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InVenderNo As String
        Get
            Return strInVenderNo
        End Get
        Set(ByVal value As String)
            If strInVenderNo <> value Then
                strInVenderNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPrePackageQty As Decimal
        Get
            Return cInPrePackageQty
        End Get
        Set(ByVal value As Decimal)
            If cInPrePackageQty <> value Then
                cInPrePackageQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every other setter, changing the lock value only marks the object Modified. It reaches
    ''' the database only when SaveToDB runs.
    ''' </summary>
    Public Property ItemLock As Integer
        Get
            Return lItemLock
        End Get
        Set(ByVal value As Integer)
            If lItemLock <> value Then
                lItemLock = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemQty As Decimal
        Get
            Return cOutPreItemQty
        End Get
        Set(ByVal value As Decimal)
            If cOutPreItemQty <> value Then
                cOutPreItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal value As Date)
            If dtOverDate <> value Then
                dtOverDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal value As String)
            If strOverPersonNo <> value Then
                strOverPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemPCSPerPallet As Decimal
        Get
            Return cInItemPCSPerPallet
        End Get
        Set(ByVal value As Decimal)
            If cInItemPCSPerPallet <> value Then
                cInItemPCSPerPallet = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemFreezePCS As Decimal
        Get
            Return cInItemFreezePCS
        End Get
        Set(ByVal value As Decimal)
            If cInItemFreezePCS <> value Then
                cInItemFreezePCS = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemFreezePkgPCS As Decimal
        Get
            Return cInItemFreezePkgPCS
        End Get
        Set(ByVal value As Decimal)
            If cInItemFreezePkgPCS <> value Then
                cInItemFreezePkgPCS = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyCus1 As Decimal
        Get
            Return cInItemQtyCus1
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyCus1 <> value Then
                cInItemQtyCus1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyCus2 As Decimal
        Get
            Return cInItemQtyCus2
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyCus2 <> value Then
                cInItemQtyCus2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyCus3 As Decimal
        Get
            Return cInItemQtyCus3
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyCus3 <> value Then
                cInItemQtyCus3 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomType As Integer
        Get
            Return lCustomType
        End Get
        Set(ByVal value As Integer)
            If lCustomType <> value Then
                lCustomType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting the flag does not fill ConfirmDate or ConfirmPersonNo. Each of the three is a
    ''' separate column that callers must set themselves.
    ''' </summary>
    Public Property ConfirmFlag As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal value As Integer)
            If lConfirmFlag <> value Then
                lConfirmFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal value As Date)
            If dtConfirmDate <> value Then
                dtConfirmDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal value As String)
            If strConfirmPersonNo <> value Then
                strConfirmPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeBeginDate As Date
        Get
            Return dtFeeBeginDate
        End Get
        Set(ByVal value As Date)
            If dtFeeBeginDate <> value Then
                dtFeeBeginDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyVirtual1 As Decimal
        Get
            Return cInItemQtyVirtual1
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyVirtual1 <> value Then
                cInItemQtyVirtual1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyVirtual2 As Decimal
        Get
            Return cInItemQtyVirtual2
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyVirtual2 <> value Then
                cInItemQtyVirtual2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCargoModel As String
        Get
            Return strInItemCargoModel
        End Get
        Set(ByVal value As String)
            If strInItemCargoModel <> value Then
                strInItemCargoModel = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPackageID As Integer
        Get
            Return lInPackageID
        End Get
        Set(ByVal value As Integer)
            If lInPackageID <> value Then
                lInPackageID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch1No As String
        Get
            Return strInItemMatch1No
        End Get
        Set(ByVal value As String)
            If strInItemMatch1No <> value Then
                strInItemMatch1No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch2No As String
        Get
            Return strInItemMatch2No
        End Get
        Set(ByVal value As String)
            If strInItemMatch2No <> value Then
                strInItemMatch2No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch3No As String
        Get
            Return strInItemMatch3No
        End Get
        Set(ByVal value As String)
            If strInItemMatch3No <> value Then
                strInItemMatch3No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch4No As String
        Get
            Return strInItemMatch4No
        End Get
        Set(ByVal value As String)
            If strInItemMatch4No <> value Then
                strInItemMatch4No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch5No As String
        Get
            Return strInItemMatch5No
        End Get
        Set(ByVal value As String)
            If strInItemMatch5No <> value Then
                strInItemMatch5No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch6No As String
        Get
            Return strInItemMatch6No
        End Get
        Set(ByVal value As String)
            If strInItemMatch6No <> value Then
                strInItemMatch6No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch7No As String
        Get
            Return strInItemMatch7No
        End Get
        Set(ByVal value As String)
            If strInItemMatch7No <> value Then
                strInItemMatch7No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeCutDate As Date
        Get
            Return dtFeeCutDate
        End Get
        Set(ByVal value As Date)
            If dtFeeCutDate <> value Then
                dtFeeCutDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three out-link IDs default to -1 in ClearData, like the other reference IDs.
    ''' </summary>
    Public Property InItemOut1ID As Integer
        Get
            Return lInItemOut1ID
        End Get
        Set(ByVal value As Integer)
            If lInItemOut1ID <> value Then
                lInItemOut1ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOut2ID As Integer
        Get
            Return lInItemOut2ID
        End Get
        Set(ByVal value As Integer)
            If lInItemOut2ID <> value Then
                lInItemOut2ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOut3ID As Integer
        Get
            Return lInItemOut3ID
        End Get
        Set(ByVal value As Integer)
            If lInItemOut3ID <> value Then
                lInItemOut3ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch1Type As Integer
        Get
            Return lInItemMatch1Type
        End Get
        Set(ByVal value As Integer)
            If lInItemMatch1Type <> value Then
                lInItemMatch1Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch2Type As Integer
        Get
            Return lInItemMatch2Type
        End Get
        Set(ByVal value As Integer)
            If lInItemMatch2Type <> value Then
                lInItemMatch2Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeStkInDate As Date
        Get
            Return dtFeeStkInDate
        End Get
        Set(ByVal value As Date)
            If dtFeeStkInDate <> value Then
                dtFeeStkInDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeDbtCutDate As Date
        Get
            Return dtFeeDbtCutDate
        End Get
        Set(ByVal value As Date)
            If dtFeeDbtCutDate <> value Then
                dtFeeDbtCutDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeCdtCutDate As Date
        Get
            Return dtFeeCdtCutDate
        End Get
        Set(ByVal value As Date)
            If dtFeeCdtCutDate <> value Then
                dtFeeCdtCutDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not tied to FromInItemID in this class; both are plain columns set and saved independently.
    ''' </summary>
    Public Property InFromItemQty As Decimal
        Get
            Return cInFromItemQty
        End Get
        Set(ByVal value As Decimal)
            If cInFromItemQty <> value Then
                cInFromItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemWt As Decimal
        Get
            Return cInItemWt
        End Get
        Set(ByVal value As Decimal)
            If cInItemWt <> value Then
                cInItemWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemVol As Decimal
        Get
            Return cInItemVol
        End Get
        Set(ByVal value As Decimal)
            If cInItemVol <> value Then
                cInItemVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal value As String)
            If strPackageNo <> value Then
                strPackageNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNote As String
        Get
            Return strPackageNote
        End Get
        Set(ByVal value As String)
            If strPackageNote <> value Then
                strPackageNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WarehouseSize As String
        Get
            Return strWarehouseSize
        End Get
        Set(ByVal value As String)
            If strWarehouseSize <> value Then
                strWarehouseSize = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNo As String
        Get
            Return strLocationNo
        End Get
        Set(ByVal value As String)
            If strLocationNo <> value Then
                strLocationNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BadQtyCount As Integer
        Get
            Return lBadQtyCount
        End Get
        Set(ByVal value As Integer)
            If lBadQtyCount <> value Then
                lBadQtyCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BadQtyNote As String
        Get
            Return strBadQtyNote
        End Get
        Set(ByVal value As String)
            If strBadQtyNote <> value Then
                strBadQtyNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WHDescNote As String
        Get
            Return strWHDescNote
        End Get
        Set(ByVal value As String)
            If strWHDescNote <> value Then
                strWHDescNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last mapped column. The field, property, LoadDataFromDB read, both SQL builders and
    ''' ClearData each list it, and a new column needs an entry in all of those places.
    ''' </summary>
    Public Property SuckerDate As Date
        Get
            Return dtSuckerDate
        End Get
        Set(ByVal value As Date)
            If dtSuckerDate <> value Then
                dtSuckerDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '根据关键字加载数据对象
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' With no argument the current key is used. A new or cleared object holds -1, so
        ' LoadFromDB() returns False at the next line without touching any state. A key of 0
        ' passes both checks and is queried.
        If lKey < 0 Then lKey = lInItemID
        If lKey < 0 Then Return False
        ' LoadDataFromDB fills the fields but not the key or status, so both are set here once the
        ' read succeeds.
        If LoadDataFromDB(lKey) = True Then
            lInItemID = lKey
            ' A freshly loaded object is marked Initialized. A SaveToDB straight after loading
            ' therefore sends nothing unless a property was changed.
            lObjStatus = SysObjStatusConstants.Initialized
            Return True
        End If
        ' Any failed read wipes the object, key included. For example, with row 42 loaded,
        ' LoadFromDB(99) for a missing row leaves InItemID -1 and status Empty rather than keeping
        ' row 42.
        ClearData()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy. On success the object carries that row's values
    ''' with no key. On failure it returns False, and the object is cleared if the read was
    ''' attempted.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key rules as LoadFromDB. After one successful copy the key is -1, so a second
        ' CopyFromDB() with no argument returns False here and leaves the copied values untouched.
        If lKey < 0 Then lKey = lInItemID
        If lKey < 0 Then Return False
        ' The object already holds the saved row for this key, so the database is not read again.
        ' The in-memory values are kept; as on the reload path, InItemID drops to -1 and the status
        ' turns to Empty, so the next SaveToDB inserts them as a new row.
        If lKey = lInItemID And lObjStatus = SysObjStatusConstants.Initialized Then
            lInItemID = -1
            lObjStatus = SysObjStatusConstants.Empty
            Return True
        End If
        ' LoadFromDB sets the status to Initialized, and the two lines below override it. If the load
        ' fails, LoadFromDB has already cleared the object, so a failed copy leaves it empty
        ' rather than unchanged.
        If LoadFromDB(lKey) = True Then
            lInItemID = -1
            lObjStatus = SysObjStatusConstants.Empty
            Return True
        End If
        Return False
    End Function

    '保存对象到数据库
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            ' The status alone picks the action: Empty inserts, Modified updates, Initialized does
            ' nothing, and anything else fails. The key is not consulted to make this choice.
            Select Case lObjStatus
                Case SysObjStatusConstants.Empty
                    strSQL = GetInsertSQL()
                    ' GetInsertSQL leaves the key column out, so the database assigns it. The
                    ' value DB_GetInsertID returns becomes this object's key immediately, before
                    ' it is checked.
                    lInItemID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive ID counts as success. On 0 or less the key holds that
                    ' returned value and the status stays Empty, so calling SaveToDB again repeats
                    ' the insert.
                    If lInItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.Initialized
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.Modified
                    ' The UPDATE rewrites every column from the in-memory fields, not just the
                    ' ones that changed, and targets the row whose InItemID equals the current
                    ' key.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' Back to Initialized, so a second SaveToDB without further edits returns
                        ' True with no database call.
                        lObjStatus = SysObjStatusConstants.Initialized
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.Initialized
                    ' No round trip. This is also the result for a loaded object whose only change
                    ' was through ObjStatus-neutral setters such as InItemID.
                    Return True
                Case Else
                    ' Reached for the Error status or any other value outside the three handled
                    ' states. The object is not altered, so every later save fails the same way
                    ' until ObjStatus is set explicitly.
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' Any exception from building or running the SQL ends here. The status is unchanged,
            ' so a retry sends the same kind of statement. If DB_GetInsertID itself threw,
            ' lInItemID keeps its previous value.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '根据关键字删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        ' Same key fallback as LoadFromDB. A new or cleared object has key -1 and stops at the
        ' next check with a message in ErrorMessage.
        If lKey < 0 Then lKey = lInItemID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read before deleting, so a key with no row returns False without issuing the
        ' DELETE. Unlike LoadFromDB, no ClearData runs here. When the row is simply absent, the
        ' fields, key and status keep their earlier values.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lInItemID = lKey
        lObjStatus = SysObjStatusConstants.Initialized
        ' The key is an Integer, so it is rendered as plain digits, e.g. 42 gives "Delete From
        ' WMSInItem Where InItemID= 42".
        strSQL = "Delete From WMSInItem Where InItemID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' After a successful delete the object is wiped: ClearData resets every field,
                ' sets the key to -1 and leaves the status Empty.
                lObjStatus = SysObjStatusConstants.Empty
                ClearData()
                Return True
            Else
                ' On a failed DELETE the object now holds the row just read, with key lKey and
                ' status Initialized. A call with a key different from the loaded one has
                ' therefore still replaced the previous contents.
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            ' An exception leaves the object in the same loaded state as the failure branch above,
            ' with the exception text in ErrorMessage.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rstDB As DataTable
        Try
            ' Reads the row for one key with all columns. Every column named in the reads below
            ' must exist in the result, otherwise Item throws and the catch below returns False.
            rstDB = G_objService.DB_ExecSelectSQLTable("Select * From WMSInItem" & _
                        " Where InItemID= " & lKey, False)
            ' Both early exits happen before any field is assigned, so a missing row leaves the
            ' object exactly as it was.
            If rstDB Is Nothing Then Return False
            If rstDB.Rows.Count = 0 Then Return False
            ' Only the first row is read. Numeric columns go through SB_MyVal and then CInt or
            ' CDec. CInt rounds to the nearest integer with ties to even: a stored 2.5 becomes 2
            ' and 3.5 becomes 4.
            lInMainID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InMainID")))
            lOrderBillID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("OrderBillID")))
            lHBillID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("HBillID")))
            lOutPreItemID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("OutPreItemID")))
            lFromInItemID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("FromInItemID")))
            lStkFeeMakeID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("StkFeeMakeID")))
            lInItemType = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemType")))
            cInItemQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemQty")))
            cInItemOutQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemOutQty")))
            cInItemBarCodeQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemBarCodeQty")))
            cInItemAllocateQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemAllocateQty")))
            cInQtyPerPackage = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InQtyPerPackage")))
            cInPackageQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InPackageQty")))
            cInItemOutPkgQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemOutPkgQty")))
            lInItemOutDateQty = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemOutDateQty")))
            cInItemPri = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemPri")))
            cInItemAmount = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemAmount")))
            ' Text columns go through SB_MyTrim rather than a direct cast, so the fields receive
            ' that helper's String result.
            strInItemCargoNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemCargoNo"))
            strInItemCargoName = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemCargoName"))
            strInItemStyleNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemStyleNo"))
            strInItemCodeNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemCodeNo"))
            strInItemColor = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemColor"))
            strInItemCode = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemCode"))
            strInItemHSCode = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemHSCode"))
            strPackageName = G_objService.SB_MyTrim(rstDB.Rows(0).Item("PackageName"))
            strInItemDesc = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemDesc"))
            cInItemLength = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemLength")))
            cInItemWidth = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemWidth")))
            cInItemHeight = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemHeight")))
            cInItemWeight = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemWeight")))
            cInItemVolumn = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemVolumn")))
            cInItemNetWt = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemNetWt")))
            cInItemTolWt = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemTolWt")))
            cInItemTolVol = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemTolVol")))
            strInItemNote = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemNote"))
            lInItemStatus = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemStatus")))
            ' Date columns go through DB_MyDate. Its result is what later gets formatted back into
            ' SQL by the two builders.
            dtMakingDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("MakingPersonNo"))
            dtProductionDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("ProductionDate"))
            dtExpiryDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("ExpiryDate"))
            strInItemLocation = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemLocation"))
            strLocationNote = G_objService.SB_MyTrim(rstDB.Rows(0).Item("LocationNote"))
            strHBillCode = G_objService.SB_MyTrim(rstDB.Rows(0).Item("HBillCode"))
            strInVenderNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InVenderNo"))
            cInPrePackageQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InPrePackageQty")))
            lItemLock = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("ItemLock")))
            cOutPreItemQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("OutPreItemQty")))
            dtOverDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("OverDate"))
            strOverPersonNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("OverPersonNo"))
            cInItemPCSPerPallet = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemPCSPerPallet")))
            cInItemFreezePCS = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemFreezePCS")))
            cInItemFreezePkgPCS = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemFreezePkgPCS")))
            cInItemQtyCus1 = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemQtyCus1")))
            cInItemQtyCus2 = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemQtyCus2")))
            cInItemQtyCus3 = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemQtyCus3")))
            lCustomType = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("CustomType")))
            lConfirmFlag = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("ConfirmFlag")))
            dtConfirmDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("ConfirmDate"))
            strConfirmPersonNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("ConfirmPersonNo"))
            dtFeeBeginDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("FeeBeginDate"))
            cInItemQtyVirtual1 = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemQtyVirtual1")))
            cInItemQtyVirtual2 = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemQtyVirtual2")))
            strInItemCargoModel = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemCargoModel"))
            lInPackageID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InPackageID")))
            strInItemMatch1No = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemMatch1No"))
            strInItemMatch2No = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemMatch2No"))
            strInItemMatch3No = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemMatch3No"))
            strInItemMatch4No = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemMatch4No"))
            strInItemMatch5No = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemMatch5No"))
            strInItemMatch6No = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemMatch6No"))
            strInItemMatch7No = G_objService.SB_MyTrim(rstDB.Rows(0).Item("InItemMatch7No"))
            dtFeeCutDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("FeeCutDate"))
            lInItemOut1ID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemOut1ID")))
            lInItemOut2ID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemOut2ID")))
            lInItemOut3ID = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemOut3ID")))
            lInItemMatch1Type = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemMatch1Type")))
            lInItemMatch2Type = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemMatch2Type")))
            dtFeeStkInDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("FeeStkInDate"))
            dtFeeDbtCutDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("FeeDbtCutDate"))
            dtFeeCdtCutDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("FeeCdtCutDate"))
            cInFromItemQty = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InFromItemQty")))
            cInItemWt = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemWt")))
            cInItemVol = CDec(G_objService.SB_MyVal(rstDB.Rows(0).Item("InItemVol")))
            strPackageNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("PackageNo"))
            strPackageNote = G_objService.SB_MyTrim(rstDB.Rows(0).Item("PackageNote"))
            strWarehouseSize = G_objService.SB_MyTrim(rstDB.Rows(0).Item("WarehouseSize"))
            strLocationNo = G_objService.SB_MyTrim(rstDB.Rows(0).Item("LocationNo"))
            lBadQtyCount = CInt(G_objService.SB_MyVal(rstDB.Rows(0).Item("BadQtyCount")))
            strBadQtyNote = G_objService.SB_MyTrim(rstDB.Rows(0).Item("BadQtyNote"))
            strWHDescNote = G_objService.SB_MyTrim(rstDB.Rows(0).Item("WHDescNote"))
            dtSuckerDate = G_objService.DB_MyDate(rstDB.Rows(0).Item("SuckerDate"))
            ' Success means every column was read. The key and status are left to the callers,
            ' which set them only after this returns True.
            Return True
        Catch ex As Exception
            ' A failure part-way through leaves the fields read before the failing column with
            ' their new values. The exception text goes to the debug log under this method's name;
            ' ErrorMessage is not set.
            G_objService.Sys_WriteDebug("WMSInItem.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    '获取更新SQL语句
    Public Function GetUpdateSQL() As String
        ' Builds one UPDATE that sets every mapped column from the current fields. Partial updates
        ' are not possible through this method.
        Dim strSQL As String = "Update WMSInItem Set "
        ' Integer fields are appended unquoted through the & operator.
        strSQL = strSQL & "InMainID =" & lInMainID & ","
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "OutPreItemID =" & lOutPreItemID & ","
        strSQL = strSQL & "FromInItemID =" & lFromInItemID & ","
        strSQL = strSQL & "StkFeeMakeID =" & lStkFeeMakeID & ","
        strSQL = strSQL & "InItemType =" & lInItemType & ","
        ' Decimals are turned into text by the & operator, which uses the current culture's number
        ' format. For example, 12.5 is written as "12.5" wherever the decimal separator is a dot.
        strSQL = strSQL & "InItemQty =" & cInItemQty & ","
        strSQL = strSQL & "InItemOutQty =" & cInItemOutQty & ","
        strSQL = strSQL & "InItemBarCodeQty =" & cInItemBarCodeQty & ","
        strSQL = strSQL & "InItemAllocateQty =" & cInItemAllocateQty & ","
        strSQL = strSQL & "InQtyPerPackage =" & cInQtyPerPackage & ","
        strSQL = strSQL & "InPackageQty =" & cInPackageQty & ","
        strSQL = strSQL & "InItemOutPkgQty =" & cInItemOutPkgQty & ","
        strSQL = strSQL & "InItemOutDateQty =" & lInItemOutDateQty & ","
        strSQL = strSQL & "InItemPri =" & cInItemPri & ","
        strSQL = strSQL & "InItemAmount =" & cInItemAmount & ","
        ' Each text field is passed through G_objService.SB_FormatSQLString and then wrapped in
        ' single quotes, so this method also depends on SetService having succeeded.
        strSQL = strSQL & "InItemCargoNo ='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSQL = strSQL & "InItemCargoName ='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        strSQL = strSQL & "InItemStyleNo ='" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        strSQL = strSQL & "InItemCodeNo ='" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        strSQL = strSQL & "InItemColor ='" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSQL = strSQL & "InItemCode ='" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        strSQL = strSQL & "InItemHSCode ='" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        strSQL = strSQL & "PackageName ='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "InItemDesc ='" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        strSQL = strSQL & "InItemLength =" & cInItemLength & ","
        strSQL = strSQL & "InItemWidth =" & cInItemWidth & ","
        strSQL = strSQL & "InItemHeight =" & cInItemHeight & ","
        strSQL = strSQL & "InItemWeight =" & cInItemWeight & ","
        strSQL = strSQL & "InItemVolumn =" & cInItemVolumn & ","
        strSQL = strSQL & "InItemNetWt =" & cInItemNetWt & ","
        strSQL = strSQL & "InItemTolWt =" & cInItemTolWt & ","
        strSQL = strSQL & "InItemTolVol =" & cInItemTolVol & ","
        strSQL = strSQL & "InItemNote ='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSQL = strSQL & "InItemStatus =" & lInItemStatus & ","
        ' Dates are written as quoted 'yyyy-MM-dd HH:mm:ss' with a 24-hour clock, so 3 PM becomes
        ' 15. The ClearData default is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ProductionDate ='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpiryDate ='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InItemLocation ='" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"
        strSQL = strSQL & "LocationNote ='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSQL = strSQL & "HBillCode ='" & G_objService.SB_FormatSQLString(strHBillCode) & "',"
        strSQL = strSQL & "InVenderNo ='" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"
        strSQL = strSQL & "InPrePackageQty =" & cInPrePackageQty & ","
        strSQL = strSQL & "ItemLock =" & lItemLock & ","
        strSQL = strSQL & "OutPreItemQty =" & cOutPreItemQty & ","
        strSQL = strSQL & "OverDate ='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo ='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "InItemPCSPerPallet =" & cInItemPCSPerPallet & ","
        strSQL = strSQL & "InItemFreezePCS =" & cInItemFreezePCS & ","
        strSQL = strSQL & "InItemFreezePkgPCS =" & cInItemFreezePkgPCS & ","
        strSQL = strSQL & "InItemQtyCus1 =" & cInItemQtyCus1 & ","
        strSQL = strSQL & "InItemQtyCus2 =" & cInItemQtyCus2 & ","
        strSQL = strSQL & "InItemQtyCus3 =" & cInItemQtyCus3 & ","
        strSQL = strSQL & "CustomType =" & lCustomType & ","
        strSQL = strSQL & "ConfirmFlag =" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate ='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo ='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "FeeBeginDate ='" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InItemQtyVirtual1 =" & cInItemQtyVirtual1 & ","
        strSQL = strSQL & "InItemQtyVirtual2 =" & cInItemQtyVirtual2 & ","
        strSQL = strSQL & "InItemCargoModel ='" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"
        strSQL = strSQL & "InPackageID =" & lInPackageID & ","
        strSQL = strSQL & "InItemMatch1No ='" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        strSQL = strSQL & "InItemMatch2No ='" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        strSQL = strSQL & "InItemMatch3No ='" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        strSQL = strSQL & "InItemMatch4No ='" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        strSQL = strSQL & "InItemMatch5No ='" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        strSQL = strSQL & "InItemMatch6No ='" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        strSQL = strSQL & "InItemMatch7No ='" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        strSQL = strSQL & "FeeCutDate ='" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InItemOut1ID =" & lInItemOut1ID & ","
        strSQL = strSQL & "InItemOut2ID =" & lInItemOut2ID & ","
        strSQL = strSQL & "InItemOut3ID =" & lInItemOut3ID & ","
        strSQL = strSQL & "InItemMatch1Type =" & lInItemMatch1Type & ","
        strSQL = strSQL & "InItemMatch2Type =" & lInItemMatch2Type & ","
        strSQL = strSQL & "FeeStkInDate ='" & Format(dtFeeStkInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeDbtCutDate ='" & Format(dtFeeDbtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeCdtCutDate ='" & Format(dtFeeCdtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InFromItemQty =" & cInFromItemQty & ","
        strSQL = strSQL & "InItemWt =" & cInItemWt & ","
        strSQL = strSQL & "InItemVol =" & cInItemVol & ","
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "PackageNote ='" & G_objService.SB_FormatSQLString(strPackageNote) & "',"
        strSQL = strSQL & "WarehouseSize ='" & G_objService.SB_FormatSQLString(strWarehouseSize) & "',"
        strSQL = strSQL & "LocationNo ='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "BadQtyCount =" & lBadQtyCount & ","
        strSQL = strSQL & "BadQtyNote ='" & G_objService.SB_FormatSQLString(strBadQtyNote) & "',"
        strSQL = strSQL & "WHDescNote ='" & G_objService.SB_FormatSQLString(strWHDescNote) & "',"
        ' The final assignment has no trailing comma because the WHERE clause follows. A column
        ' added after it needs a comma moved onto this line.
        strSQL = strSQL & "SuckerDate ='" & Format(dtSuckerDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The target row comes only from lInItemID. The key must point at the intended row before
        ' a Modified save, whether it was set by LoadFromDB, a successful insert or the InItemID
        ' property.
        strSQL = strSQL & " Where InItemID =" & lInItemID
        Return strSQL
    End Function

    '获取插入SQL语句
    Public Function GetInsertSQL() As String
        ' The key column is left out of the column list, so the database assigns InItemID and
        ' SaveToDB retrieves it through DB_GetInsertID.
        Dim strSQL As String = "Insert Into WMSInItem ("
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "FromInItemID,"
        strSQL = strSQL & "StkFeeMakeID,"
        strSQL = strSQL & "InItemType,"
        strSQL = strSQL & "InItemQty,"
        strSQL = strSQL & "InItemOutQty,"
        strSQL = strSQL & "InItemBarCodeQty,"
        strSQL = strSQL & "InItemAllocateQty,"
        strSQL = strSQL & "InQtyPerPackage,"
        strSQL = strSQL & "InPackageQty,"
        strSQL = strSQL & "InItemOutPkgQty,"
        strSQL = strSQL & "InItemOutDateQty,"
        strSQL = strSQL & "InItemPri,"
        strSQL = strSQL & "InItemAmount,"
        strSQL = strSQL & "InItemCargoNo,"
        strSQL = strSQL & "InItemCargoName,"
        strSQL = strSQL & "InItemStyleNo,"
        strSQL = strSQL & "InItemCodeNo,"
        strSQL = strSQL & "InItemColor,"
        strSQL = strSQL & "InItemCode,"
        strSQL = strSQL & "InItemHSCode,"
        strSQL = strSQL & "PackageName,"
        strSQL = strSQL & "InItemDesc,"
        strSQL = strSQL & "InItemLength,"
        strSQL = strSQL & "InItemWidth,"
        strSQL = strSQL & "InItemHeight,"
        strSQL = strSQL & "InItemWeight,"
        strSQL = strSQL & "InItemVolumn,"
        strSQL = strSQL & "InItemNetWt,"
        strSQL = strSQL & "InItemTolWt,"
        strSQL = strSQL & "InItemTolVol,"
        strSQL = strSQL & "InItemNote,"
        strSQL = strSQL & "InItemStatus,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ProductionDate,"
        strSQL = strSQL & "ExpiryDate,"
        strSQL = strSQL & "InItemLocation,"
        strSQL = strSQL & "LocationNote,"
        strSQL = strSQL & "HBillCode,"
        strSQL = strSQL & "InVenderNo,"
        strSQL = strSQL & "InPrePackageQty,"
        strSQL = strSQL & "ItemLock,"
        strSQL = strSQL & "OutPreItemQty,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "InItemPCSPerPallet,"
        strSQL = strSQL & "InItemFreezePCS,"
        strSQL = strSQL & "InItemFreezePkgPCS,"
        strSQL = strSQL & "InItemQtyCus1,"
        strSQL = strSQL & "InItemQtyCus2,"
        strSQL = strSQL & "InItemQtyCus3,"
        strSQL = strSQL & "CustomType,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "FeeBeginDate,"
        strSQL = strSQL & "InItemQtyVirtual1,"
        strSQL = strSQL & "InItemQtyVirtual2,"
        strSQL = strSQL & "InItemCargoModel,"
        strSQL = strSQL & "InPackageID,"
        strSQL = strSQL & "InItemMatch1No,"
        strSQL = strSQL & "InItemMatch2No,"
        strSQL = strSQL & "InItemMatch3No,"
        strSQL = strSQL & "InItemMatch4No,"
        strSQL = strSQL & "InItemMatch5No,"
        strSQL = strSQL & "InItemMatch6No,"
        strSQL = strSQL & "InItemMatch7No,"
        strSQL = strSQL & "FeeCutDate,"
        strSQL = strSQL & "InItemOut1ID,"
        strSQL = strSQL & "InItemOut2ID,"
        strSQL = strSQL & "InItemOut3ID,"
        strSQL = strSQL & "InItemMatch1Type,"
        strSQL = strSQL & "InItemMatch2Type,"
        strSQL = strSQL & "FeeStkInDate,"
        strSQL = strSQL & "FeeDbtCutDate,"
        strSQL = strSQL & "FeeCdtCutDate,"
        strSQL = strSQL & "InFromItemQty,"
        strSQL = strSQL & "InItemWt,"
        strSQL = strSQL & "InItemVol,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "PackageNote,"
        strSQL = strSQL & "WarehouseSize,"
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "BadQtyCount,"
        strSQL = strSQL & "BadQtyNote,"
        strSQL = strSQL & "WHDescNote,"
        strSQL = strSQL & "SuckerDate"
        ' The column list above and the value list below must stay in the same order and length. A
        ' value inserted out of step lands in the wrong column or makes the statement fail.
        strSQL = strSQL & ") Values("
        ' Values are rendered the same way as in GetUpdateSQL: numbers unquoted, text through
        ' SB_FormatSQLString in quotes, and dates in quoted 'yyyy-MM-dd HH:mm:ss'.
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOutPreItemID & ","
        strSQL = strSQL & lFromInItemID & ","
        strSQL = strSQL & lStkFeeMakeID & ","
        strSQL = strSQL & lInItemType & ","
        strSQL = strSQL & cInItemQty & ","
        strSQL = strSQL & cInItemOutQty & ","
        strSQL = strSQL & cInItemBarCodeQty & ","
        strSQL = strSQL & cInItemAllocateQty & ","
        strSQL = strSQL & cInQtyPerPackage & ","
        strSQL = strSQL & cInPackageQty & ","
        strSQL = strSQL & cInItemOutPkgQty & ","
        strSQL = strSQL & lInItemOutDateQty & ","
        strSQL = strSQL & cInItemPri & ","
        strSQL = strSQL & cInItemAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        strSQL = strSQL & cInItemLength & ","
        strSQL = strSQL & cInItemWidth & ","
        strSQL = strSQL & cInItemHeight & ","
        strSQL = strSQL & cInItemWeight & ","
        strSQL = strSQL & cInItemVolumn & ","
        strSQL = strSQL & cInItemNetWt & ","
        strSQL = strSQL & cInItemTolWt & ","
        strSQL = strSQL & cInItemTolVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSQL = strSQL & lInItemStatus & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"
        strSQL = strSQL & cInPrePackageQty & ","
        strSQL = strSQL & lItemLock & ","
        strSQL = strSQL & cOutPreItemQty & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & cInItemPCSPerPallet & ","
        strSQL = strSQL & cInItemFreezePCS & ","
        strSQL = strSQL & cInItemFreezePkgPCS & ","
        strSQL = strSQL & cInItemQtyCus1 & ","
        strSQL = strSQL & cInItemQtyCus2 & ","
        strSQL = strSQL & cInItemQtyCus3 & ","
        strSQL = strSQL & lCustomType & ","
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cInItemQtyVirtual1 & ","
        strSQL = strSQL & cInItemQtyVirtual2 & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"
        strSQL = strSQL & lInPackageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        strSQL = strSQL & "'" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lInItemOut1ID & ","
        strSQL = strSQL & lInItemOut2ID & ","
        strSQL = strSQL & lInItemOut3ID & ","
        strSQL = strSQL & lInItemMatch1Type & ","
        strSQL = strSQL & lInItemMatch2Type & ","
        strSQL = strSQL & "'" & Format(dtFeeStkInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtFeeDbtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtFeeCdtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cInFromItemQty & ","
        strSQL = strSQL & cInItemWt & ","
        strSQL = strSQL & cInItemVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarehouseSize) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & lBadQtyCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBadQtyNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWHDescNote) & "',"
        ' The last value has no comma, matching the column list, where SuckerDate is also last.
        strSQL = strSQL & "'" & Format(dtSuckerDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Clearing also resets the save state, so the next SaveToDB on a cleared object inserts a
        ' row.
        lObjStatus = SysObjStatusConstants.Empty
        ' The key and the reference IDs get -1 while type, status and count fields get 0. Code
        ' that tests for "not set" must use the matching sentinel for each field.
        lInItemID = -1
        lInMainID = -1
        lOrderBillID = -1
        lHBillID = -1
        lOutPreItemID = -1
        lFromInItemID = -1
        lStkFeeMakeID = -1
        ' Type, flag and match-type integers fall back to 0 rather than -1, so 0 is
        ' indistinguishable from an explicitly stored 0 after a reset.
        lInItemType = 0
        cInItemQty = 0
        cInItemOutQty = 0
        cInItemBarCodeQty = 0
        cInItemAllocateQty = 0
        cInQtyPerPackage = 0
        cInPackageQty = 0
        cInItemOutPkgQty = 0
        lInItemOutDateQty = 0
        cInItemPri = 0
        cInItemAmount = 0
        strInItemCargoNo = ""
        strInItemCargoName = ""
        strInItemStyleNo = ""
        strInItemCodeNo = ""
        strInItemColor = ""
        strInItemCode = ""
        strInItemHSCode = ""
        strPackageName = ""
        strInItemDesc = ""
        cInItemLength = 0
        cInItemWidth = 0
        cInItemHeight = 0
        cInItemWeight = 0
        cInItemVolumn = 0
        cInItemNetWt = 0
        cInItemTolWt = 0
        cInItemTolVol = 0
        strInItemNote = ""
        lInItemStatus = 0
        ' Each date resets to 1900-01-01 at midnight. Both SQL builders write this default for any
        ' date that was never set.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtProductionDate = CDate("1900-01-01")
        dtExpiryDate = CDate("1900-01-01")
        strInItemLocation = ""
        strLocationNote = ""
        strHBillCode = ""
        strInVenderNo = ""
        cInPrePackageQty = 0
        lItemLock = 0
        cOutPreItemQty = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        cInItemPCSPerPallet = 0
        cInItemFreezePCS = 0
        cInItemFreezePkgPCS = 0
        cInItemQtyCus1 = 0
        cInItemQtyCus2 = 0
        cInItemQtyCus3 = 0
        lCustomType = 0
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
        dtFeeBeginDate = CDate("1900-01-01")
        cInItemQtyVirtual1 = 0
        cInItemQtyVirtual2 = 0
        strInItemCargoModel = ""
        ' InPackageID is treated like the other reference IDs and resets to -1.
        lInPackageID = -1
        strInItemMatch1No = ""
        strInItemMatch2No = ""
        strInItemMatch3No = ""
        strInItemMatch4No = ""
        strInItemMatch5No = ""
        strInItemMatch6No = ""
        strInItemMatch7No = ""
        dtFeeCutDate = CDate("1900-01-01")
        ' The three out-link IDs reset to -1 as well, matching the other reference IDs rather than
        ' the 0 used for counts.
        lInItemOut1ID = -1
        lInItemOut2ID = -1
        lInItemOut3ID = -1
        lInItemMatch1Type = 0
        lInItemMatch2Type = 0
        dtFeeStkInDate = CDate("1900-01-01")
        dtFeeDbtCutDate = CDate("1900-01-01")
        dtFeeCdtCutDate = CDate("1900-01-01")
        cInFromItemQty = 0
        cInItemWt = 0
        cInItemVol = 0
        strPackageNo = ""
        strPackageNote = ""
        strWarehouseSize = ""
        strLocationNo = ""
        lBadQtyCount = 0
        strBadQtyNote = ""
        strWHDescNote = ""
        dtSuckerDate = CDate("1900-01-01")
    End Sub

    '设置对象到初始化时的状态
    Private Sub SetDefaultNew()
        ' The constructor's only work. A new object is therefore indistinguishable from one just
        ' cleared: Empty status, key -1 and all defaults.
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Initialized becomes Modified. Empty stays Empty so an unsaved object is still inserted,
    ''' Modified stays Modified, and Error stays Error so SaveToDB keeps refusing. For example,
    ''' after LoadFromDB the status is Initialized, so setting InItemQty makes it Modified.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Empty

            Case SysObjStatusConstants.Modified

            Case SysObjStatusConstants.Initialized
                lObjStatus = SysObjStatusConstants.Modified
            Case SysObjStatusConstants.Error

        End Select
    End Sub
End Class
