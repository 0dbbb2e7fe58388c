' Holds one row of the WMSInItem table in memory and keeps it in step with the database through
' ADODB recordsets and SQL text built by string concatenation. The object status field chooses the
' save path: property setters that really change a value move a loaded object to Modified,
' SaveToDB inserts when the status is Init, updates when it is Modified and does nothing when it
' is Loaded. Inserts, updates, deletes and recounts each finish by asking WMSInMain.CheckTotal to
' recompute the header the line belongs to. Split, change and recount operations work on fresh
' instances loaded from the database rather than on the caller's copy. SetService must be given a
' connected service before any database method runs, because every query goes through
' G_objService.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports RenveTor.FiConst

Imports CalvoBex
Imports RenveTor

Public Class WMSInItem
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Chooses the SaveToDB path: Sys_Init inserts a new row, Sys_Modified runs checks and an
    ''' update, Sys_Loaded returns True with no database work, and any other value fails with a
    ''' state error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = 0
    ''' <summary>
    ''' Error text read through ErrorMessage. The failure paths append to it with ErrorToString
    ''' instead of replacing it, so text from an earlier failure can remain in front of a new
    ''' message.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Database key of the row. ClearData sets it to -1, which LoadFromDB, CopyFromDB and Delete
    ''' read as "no stored row" when called without a key.
    ''' </summary>
    Private lInItemID As Integer
    Private lInMainID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lInItemOut1ID As Integer
    Private lInItemOut2ID As Integer
    Private lInItemOut3ID As Integer
    Private lInItemType As Integer
    ''' <summary>
    ''' Piece count of the line. SubCheckUpdate will not save it below the outbound count or the
    ''' palletised count, and changing it through the setter also raises bContentChange.
    ''' </summary>
    Private cInItemQty As Decimal
    Private cInItemPri As Decimal
    Private cInItemAmount As Decimal
    ''' <summary>
    ''' Count of pieces already shipped. CheckTotal recomputes it from the outbound tables, and
    ''' SubCheckDelete refuses to delete while the stored value is above zero.
    ''' </summary>
    Private cInItemOutQty As Decimal
    Private cInFromItemQty As Decimal
    Private strInItemCargoNo As String
    Private strInItemCargoName As String
    Private strInItemCargoModel As String
    Private strInItemDesc As String
    Private strInItemNote As String
    Private lInItemStatus As Integer
    Private cInItemLength As Decimal
    Private cInItemWidth As Decimal
    Private cInItemHeight As Decimal
    Private cInItemVolumn As Decimal
    Private cInItemNetWt As Decimal
    Private cInItemWeight As Decimal
    Private cInItemTolWt As Decimal
    Private cInItemTolVol As Decimal
    Private strInItemLocation As String
    Private strHBillCode As String
    Private cInPackageQty As Decimal
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strInVenderNo As String
    Private cInPrePackageQty As Decimal
    ''' <summary>
    ''' Pieces per package. SaveToDB raises it to 1 on insert when it is zero or negative, and
    ''' CheckTotal reuses this field as scratch while converting each outbound group.
    ''' </summary>
    Private cInQtyPerPackage As Decimal
    Private strInItemColor As String
    Private strInItemCode As String
    Private strInItemHSCode As String
    Private cInItemOutPkgQty As Decimal
    Private lFromInItemID As Integer
    Private strLocationNote As String
    Private strInItemStyleNo As String
    Private strInItemCodeNo As String
    Private strInItemMatch1No As String
    Private strInItemMatch2No As String
    Private strInItemMatch3No As String
    Private strInItemMatch4No As String
    Private strInItemMatch5No As String
    Private strInItemMatch6No As String
    Private strInItemMatch7No As String
    Private lItemLock As Integer
    Private cOutPreItemQty As Decimal
    Private dtProductionDate As Date
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private strPackageName As String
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
    Private dtFeeStkInDate As Date
    Private dtFeeDbtCutDate As Date
    Private dtFeeCdtCutDate As Date
    Private dtFeeCutDate As Date
    Private dtExpiryDate As Date
    Private cInItemOutDateQty As Decimal
    Private cInItemAllocateQty As Decimal
    Private cInItemBarCodeQty As Decimal
    Private lInItemMatch1Type As Integer
    Private lInItemMatch2Type As Integer
    Private lOutPreItemID As Integer
    Private lInPackageID As Integer
    ''' <summary>
    ''' Set by the setters of quantity, cargo number, cargo name, style number, code number and
    ''' production date. SubMakeLogUpdate writes a change log only when it is True and the line has
    ''' a header.
    ''' </summary>
    Private bContentChange As Boolean = False

    ''' <summary>
    ''' Starts through ClearData, so a new instance has ID -1 and status Sys_Init, and its first
    ''' SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a connection. Otherwise it returns False
    ''' and leaves G_objService as it was, so later database calls would use whatever service was
    ''' set before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' The setter writes the status directly with no transition rules. MakeInItemSeperate uses it
    ''' to force a loaded copy back to Sys_Init so that its save becomes an insert.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Assigning a key alone
    ''' therefore leaves the status untouched, and GetUpdateSQL uses the new key in its WHERE
    ''' clause.
    ''' </summary>
    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set(ByVal Value As Integer)
            lInItemID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters of this shape compare before assigning. Writing the value already held neither flips
    ''' a loaded object to Sys_Modified nor triggers an update.
    ''' </summary>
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

    Public Property InItemOut1ID() As Integer
        Get
            InItemOut1ID = lInItemOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lInItemOut1ID <> Value Then
                lInItemOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOut2ID() As Integer
        Get
            InItemOut2ID = lInItemOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lInItemOut2ID <> Value Then
                lInItemOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOut3ID() As Integer
        Get
            InItemOut3ID = lInItemOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lInItemOut3ID <> Value Then
                lInItemOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemType() As Integer
        Get
            InItemType = lInItemType
        End Get
        Set(ByVal Value As Integer)
            If lInItemType <> Value Then
                lInItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Besides flipping the status, a real change raises bContentChange. The quantity difference
    ''' then appears in the update log written by SubMakeLogUpdate.
    ''' </summary>
    Public Property InItemQty() As Decimal
        Get
            InItemQty = cInItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQty <> Value Then
                cInItemQty = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InItemPri() As Decimal
        Get
            InItemPri = cInItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cInItemPri <> Value Then
                cInItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemAmount() As Decimal
        Get
            InItemAmount = cInItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInItemAmount <> Value Then
                cInItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOutQty() As Decimal
        Get
            InItemOutQty = cInItemOutQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemOutQty <> Value Then
                cInItemOutQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InFromItemQty() As Decimal
        Get
            InFromItemQty = cInFromItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cInFromItemQty <> Value Then
                cInFromItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The cargo number is the key MakeDefFromMaterial and MakeInItemSeperate use to look up the
    ''' material record, and a change here is flagged for the update log.
    ''' </summary>
    Public Property InItemCargoNo() As String
        Get
            InItemCargoNo = strInItemCargoNo
        End Get
        Set(ByVal Value As String)
            If strInItemCargoNo <> Value Then
                strInItemCargoNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InItemCargoName() As String
        Get
            InItemCargoName = strInItemCargoName
        End Get
        Set(ByVal Value As String)
            If strInItemCargoName <> Value Then
                strInItemCargoName = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InItemCargoModel() As String
        Get
            InItemCargoModel = strInItemCargoModel
        End Get
        Set(ByVal Value As String)
            If strInItemCargoModel <> Value Then
                strInItemCargoModel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemDesc() As String
        Get
            InItemDesc = strInItemDesc
        End Get
        Set(ByVal Value As String)
            If strInItemDesc <> Value Then
                strInItemDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemNote() As String
        Get
            InItemNote = strInItemNote
        End Get
        Set(ByVal Value As String)
            If strInItemNote <> Value Then
                strInItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemStatus() As Integer
        Get
            InItemStatus = lInItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lInItemStatus <> Value Then
                lInItemStatus = Value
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

    Public Property InItemLength() As Decimal
        Get
            InItemLength = cInItemLength
        End Get
        Set(ByVal Value As Decimal)
            If cInItemLength <> Value Then
                cInItemLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemWidth() As Decimal
        Get
            InItemWidth = cInItemWidth
        End Get
        Set(ByVal Value As Decimal)
            If cInItemWidth <> Value Then
                cInItemWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemHeight() As Decimal
        Get
            InItemHeight = cInItemHeight
        End Get
        Set(ByVal Value As Decimal)
            If cInItemHeight <> Value Then
                cInItemHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemVolumn() As Decimal
        Get
            InItemVolumn = cInItemVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cInItemVolumn <> Value Then
                cInItemVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemNetWt() As Decimal
        Get
            InItemNetWt = cInItemNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cInItemNetWt <> Value Then
                cInItemNetWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemWeight() As Decimal
        Get
            InItemWeight = cInItemWeight
        End Get
        Set(ByVal Value As Decimal)
            If cInItemWeight <> Value Then
                cInItemWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemTolWt() As Decimal
        Get
            InItemTolWt = cInItemTolWt
        End Get
        Set(ByVal Value As Decimal)
            If cInItemTolWt <> Value Then
                cInItemTolWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemTolVol() As Decimal
        Get
            InItemTolVol = cInItemTolVol
        End Get
        Set(ByVal Value As Decimal)
            If cInItemTolVol <> Value Then
                cInItemTolVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemLocation() As String
        Get
            InItemLocation = strInItemLocation
        End Get
        Set(ByVal Value As String)
            If strInItemLocation <> Value Then
                strInItemLocation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillCode() As String
        Get
            HBillCode = strHBillCode
        End Get
        Set(ByVal Value As String)
            If strHBillCode <> Value Then
                strHBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPackageID() As Integer
        Get
            InPackageID = lInPackageID
        End Get
        Set(ByVal Value As Integer)
            If lInPackageID <> Value Then
                lInPackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPackageQty() As Decimal
        Get
            InPackageQty = cInPackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPackageQty <> Value Then
                cInPackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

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

    Public Property InVenderNo() As String
        Get
            InVenderNo = strInVenderNo
        End Get
        Set(ByVal Value As String)
            If strInVenderNo <> Value Then
                strInVenderNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPrePackageQty() As Decimal
        Get
            InPrePackageQty = cInPrePackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPrePackageQty <> Value Then
                cInPrePackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InQtyPerPackage() As Decimal
        Get
            InQtyPerPackage = cInQtyPerPackage
        End Get
        Set(ByVal Value As Decimal)
            If cInQtyPerPackage <> Value Then
                cInQtyPerPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemColor() As String
        Get
            InItemColor = strInItemColor
        End Get
        Set(ByVal Value As String)
            If strInItemColor <> Value Then
                strInItemColor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCode() As String
        Get
            InItemCode = strInItemCode
        End Get
        Set(ByVal Value As String)
            If strInItemCode <> Value Then
                strInItemCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemHSCode() As String
        Get
            InItemHSCode = strInItemHSCode
        End Get
        Set(ByVal Value As String)
            If strInItemHSCode <> Value Then
                strInItemHSCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemID() As Integer
        Get
            OutPreItemID = lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOutPkgQty() As Decimal
        Get
            InItemOutPkgQty = cInItemOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemOutPkgQty <> Value Then
                cInItemOutPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FromInItemID() As Integer
        Get
            FromInItemID = lFromInItemID
        End Get
        Set(ByVal Value As Integer)
            If lFromInItemID <> Value Then
                lFromInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNote() As String
        Get
            LocationNote = strLocationNote
        End Get
        Set(ByVal Value As String)
            If strLocationNote <> Value Then
                strLocationNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Raises bContentChange. When system value 21050 is positive, SaveToDB fills an empty style
    ''' number from the header's InMainFlowNo before it writes the row.
    ''' </summary>
    Public Property InItemStyleNo() As String
        Get
            InItemStyleNo = strInItemStyleNo
        End Get
        Set(ByVal Value As String)
            If strInItemStyleNo <> Value Then
                strInItemStyleNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InItemCodeNo() As String
        Get
            InItemCodeNo = strInItemCodeNo
        End Get
        Set(ByVal Value As String)
            If strInItemCodeNo <> Value Then
                strInItemCodeNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' ClearData resets this through the property, not the field. That is harmless there because
    ''' the status is already Sys_Init when the setter runs.
    ''' </summary>
    Public Property ItemLock() As Integer
        Get
            ItemLock = lItemLock
        End Get
        Set(ByVal Value As Integer)
            If lItemLock <> Value Then
                lItemLock = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemQty() As Decimal
        Get
            OutPreItemQty = cOutPreItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreItemQty <> Value Then
                cOutPreItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A real change raises bContentChange, so MakeInItemChange saves with the update log enabled
    ''' whenever it alters the production date.
    ''' </summary>
    Public Property ProductionDate() As Date
        Get
            ProductionDate = dtProductionDate
        End Get
        Set(ByVal Value As Date)
            If dtProductionDate <> Value Then
                dtProductionDate = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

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

    Public Property PackageName() As String
        Get
            PackageName = strPackageName
        End Get
        Set(ByVal Value As String)
            If strPackageName <> Value Then
                strPackageName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemPCSPerPallet() As Decimal
        Get
            InItemPCSPerPallet = cInItemPCSPerPallet
        End Get
        Set(ByVal Value As Decimal)
            If cInItemPCSPerPallet <> Value Then
                cInItemPCSPerPallet = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemFreezePCS() As Decimal
        Get
            InItemFreezePCS = cInItemFreezePCS
        End Get
        Set(ByVal Value As Decimal)
            If cInItemFreezePCS <> Value Then
                cInItemFreezePCS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemFreezePkgPCS() As Decimal
        Get
            InItemFreezePkgPCS = cInItemFreezePkgPCS
        End Get
        Set(ByVal Value As Decimal)
            If cInItemFreezePkgPCS <> Value Then
                cInItemFreezePkgPCS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyCus1() As Decimal
        Get
            InItemQtyCus1 = cInItemQtyCus1
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyCus1 <> Value Then
                cInItemQtyCus1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyCus2() As Decimal
        Get
            InItemQtyCus2 = cInItemQtyCus2
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyCus2 <> Value Then
                cInItemQtyCus2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQtyCus3() As Decimal
        Get
            InItemQtyCus3 = cInItemQtyCus3
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyCus3 <> Value Then
                cInItemQtyCus3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomType() As Integer
        Get
            CustomType = lCustomType
        End Get
        Set(ByVal Value As Integer)
            If lCustomType <> Value Then
                lCustomType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            ConfirmFlag = lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate() As Date
        Get
            ConfirmDate = dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            ConfirmPersonNo = strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeBeginDate() As Date
        Get
            FeeBeginDate = dtFeeBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeBeginDate <> Value Then
                dtFeeBeginDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeStkInDate() As Date
        Get
            FeeStkInDate = dtFeeStkInDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeStkInDate <> Value Then
                dtFeeStkInDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeDbtCutDate() As Date
        Get
            FeeDbtCutDate = dtFeeDbtCutDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeDbtCutDate <> Value Then
                dtFeeDbtCutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeCdtCutDate() As Date
        Get
            FeeCdtCutDate = dtFeeCdtCutDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeCdtCutDate <> Value Then
                dtFeeCdtCutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpiryDate() As Date
        Get
            ExpiryDate = dtExpiryDate
        End Get
        Set(ByVal Value As Date)
            If dtExpiryDate <> Value Then
                dtExpiryDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemOutDateQty() As Decimal
        Get
            InItemOutDateQty = cInItemOutDateQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemOutDateQty <> Value Then
                cInItemOutDateQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemAllocateQty() As Decimal
        Get
            InItemAllocateQty = cInItemAllocateQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemAllocateQty <> Value Then
                cInItemAllocateQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemBarCodeQty() As Decimal
        Get
            InItemBarCodeQty = cInItemBarCodeQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemBarCodeQty <> Value Then
                cInItemBarCodeQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The seven match numbers are compared in SubMakeLogUpdate. Their setters do not raise
    ''' bContentChange, so a change to them alone does not produce that log.
    ''' </summary>
    Public Property InItemMatch1No() As String
        Get
            InItemMatch1No = strInItemMatch1No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch1No <> Value Then
                strInItemMatch1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch2No() As String
        Get
            InItemMatch2No = strInItemMatch2No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch2No <> Value Then
                strInItemMatch2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch3No() As String
        Get
            InItemMatch3No = strInItemMatch3No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch3No <> Value Then
                strInItemMatch3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch4No() As String
        Get
            InItemMatch4No = strInItemMatch4No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch4No <> Value Then
                strInItemMatch4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch5No() As String
        Get
            InItemMatch5No = strInItemMatch5No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch5No <> Value Then
                strInItemMatch5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch6No() As String
        Get
            InItemMatch6No = strInItemMatch6No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch6No <> Value Then
                strInItemMatch6No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch7No() As String
        Get
            InItemMatch7No = strInItemMatch7No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch7No <> Value Then
                strInItemMatch7No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch1Type() As Integer
        Get
            InItemMatch1Type = lInItemMatch1Type
        End Get
        Set(ByVal Value As Integer)
            If lInItemMatch1Type <> Value Then
                lInItemMatch1Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch2Type() As Integer
        Get
            InItemMatch2Type = lInItemMatch2Type
        End Get
        Set(ByVal Value As Integer)
            If lInItemMatch2Type <> Value Then
                lInItemMatch2Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeCutDate() As Date
        Get
            FeeCutDate = dtFeeCutDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeCutDate <> Value Then
                dtFeeCutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When lKey is omitted, it reloads the row named by the current InItemID. A negative key on
    ''' both counts exits at once with False and no message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False

        ' On success the key is adopted as InItemID and the status becomes Sys_Loaded. Setters
        ' then compare against the stored values, so only real edits mark the object Modified.
        If G_objService.DB_IsConnect() = True Then
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            End If
            lInItemID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.Sys_Loaded
        Exit Function
' Any failure, whether a missing row, no connection or a runtime error, wipes every field through
' ClearData. The object ends with ID -1 and status Sys_Init instead of keeping half-loaded values.
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored row: it keeps the loaded values, sets ID
    ''' to -1 and sets status to Sys_Init, so the next SaveToDB inserts a new row. For example, an
    ''' object loaded as 57 and called with no key skips the database read and just detaches itself.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lInItemID And lObjStatus = SysObjStatusConstants.Sys_Loaded Then
            lInItemID = -1
            lObjStatus = SysObjStatusConstants.Sys_Init
            CopyFromDB = True
        Else
            ' For any other key the row is loaded first. If that load fails, LoadFromDB has
            ' already cleared the object, so the caller gets False and an empty Sys_Init object.
            If LoadFromDB(lKey) = True Then
                lInItemID = -1
                lObjStatus = SysObjStatusConstants.Sys_Init
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Dispatches on lObjStatus. Both the insert and the update paths end by recomputing the header
    ''' totals through SubCheckTotal(lInMainID). A missing connection or an unexpected status fails
    ''' with a message and returns False.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.Sys_Init
                    ' Insert defaults: bill IDs below 1 are stored as -1 (0 becomes -1), and
                    ' per-package and per-pallet counts that are zero or negative are stored as 1
                    ' (for example -3 becomes 1). These changes go straight to the fields, so they
                    ' also stay in this object.
                    If lHBillID < 1 Then lHBillID = -1
                    If lOrderBillID < 1 Then lOrderBillID = -1
                    If cInQtyPerPackage <= 0 Then cInQtyPerPackage = 1
                    If cInItemPCSPerPallet <= 0 Then cInItemPCSPerPallet = 1
                    ' This runs before the SQL text is built, so a style number filled in from the
                    ' header goes into the same INSERT.
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21050)) > 0 Then Call SubSetInPreItemStyleNo()
                    Dim strSe As New String("")
                    strSe = GetInsertSQL()

                    ' DB_GetInsertID runs the INSERT and its result becomes this object's key. A
                    ' value of zero or less is treated as a failed insert.
                    lInItemID = G_objService.DB_GetInsertID(strSe, False)
                    If lInItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.Sys_Loaded
                        SaveToDB = True
                        SubCheckTotal(lInMainID)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.Sys_Modified
                    ' A failed check returns at once with the message set by SubCheckUpdate. The
                    ' status stays Sys_Modified, so a corrected object can be saved again as an
                    ' update.
                    If Not SubCheckUpdate() Then Return False
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21050)) > 0 Then Call SubSetInPreItemStyleNo()
                    Dim strSe As New String("")
                    strSe = GetUpdateSQL()
                    ' The log is written before the UPDATE runs. SubMakeLogUpdate diffs against
                    ' the row as it is still stored, and after the update the stored row would
                    ' equal the new values and no change could be found.
                    Call SubMakeLogUpdate()
                    If G_objService.DB_ExecUpdateSQL(strSe, False) = True Then
                        SubCheckTotal(lInMainID)
                        lObjStatus = SysObjStatusConstants.Sys_Loaded
                        SaveToDB = True

                        ' After a successful update, ExecProcedure is called with 201, operation 1
                        ' and this key, and then the stored procedure AW_CaculateSubQty is run
                        ' with the order bill and HBill IDs. Neither result is checked, and the
                        ' save is still reported as successful.
                        ExecProcedure(G_objService, 201, 1, lInItemID, 0, "", "")
                        G_objService.DB_ExecSelectSQL("exec AW_CaculateSubQty " & lOrderBillID & ", " & lHBillID, False)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Nothing changed since the last load or save, so there is nothing to write and
                ' the call succeeds without touching the database.
                Case SysObjStatusConstants.Sys_Loaded
                    SaveToDB = True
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

    ''' <summary>
    ''' Deletes by lKey or, when it is omitted, by the current InItemID. The row is loaded into a
    ''' separate instance first, so its header ID and its values are still available for the recount
    ''' and the log after the delete.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect() = True Then
            Dim objOrg As New WMSInItem
            Dim strSe As New String("")
            objOrg.SetService(G_objService)
            ' If that row cannot be loaded, nothing is deleted. Control falls through to ClearData
            ' with Delete still False, and the loader's message is not copied into this object.
            If objOrg.LoadFromDB(lKey) = True Then
                ' A blocked delete exits here before ClearData, so this object keeps its data and
                ' SubCheckDelete's message.
                If SubCheckDelete(lKey) = False Then Exit Function
                ' One batch deletes the row and detaches any WMSInPreItem rows that point to it by
                ' setting their InItemID to -1, so those rows stay but lose the link.
                strSe = "Delete From WMSInItem Where InItemID= " & lKey & vbNewLine
                strSe = strSe & "Update WMSInPreItem Set InItemID=-1 Where InItemID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSe, False) = True Then
                    ExecProcedure(G_objService, 201, 2, lKey, 0, "", "")
                    lObjStatus = SysObjStatusConstants.Sys_Init
                    Delete = True
                    ' The header recount uses the deleted row's own InMainID from objOrg, which
                    ' can differ from this object's header when a different key was passed in.
                    SubCheckTotal(objOrg.InMainID)
                    Call SubMakeLogDelete(objOrg)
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
        ' Reached after a successful delete and also after a failed load of objOrg. In both cases
        ' this instance's fields are reset, even when the key deleted was not its own.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies one row into the fields by writing them directly, so neither the status nor
    ''' bContentChange changes. Numbers go through SB_MyVal, text through SB_MyTrim and dates
    ''' through DB_MyDate. The lKey is not stored here; LoadFromDB does that after success.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim Stmp As String
        Dim RsTemp As Recordset
        Stmp = "Select * From WMSInItem Where InItemID = " & lKey
        RsTemp = G_objService.DB_ExecSelectSQL(Stmp, False)

        ' No matching row returns False without touching the fields. LoadFromDB then clears them.
        If RsTemp.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True
            lInMainID = G_objService.SB_MyVal(RsTemp.Fields("InMainID").Value)
            lInItemOut1ID = G_objService.SB_MyVal(RsTemp.Fields("InItemOut1ID").Value)
            lInItemOut2ID = G_objService.SB_MyVal(RsTemp.Fields("InItemOut2ID").Value)
            lInItemOut3ID = G_objService.SB_MyVal(RsTemp.Fields("InItemOut3ID").Value)
            lInItemType = G_objService.SB_MyVal(RsTemp.Fields("InItemType").Value)
            cInItemQty = G_objService.SB_MyVal(RsTemp.Fields("InItemQty").Value)
            cInItemPri = G_objService.SB_MyVal(RsTemp.Fields("InItemPri").Value)
            cInItemAmount = G_objService.SB_MyVal(RsTemp.Fields("InItemAmount").Value)
            cInItemOutQty = G_objService.SB_MyVal(RsTemp.Fields("InItemOutQty").Value)
            cInFromItemQty = G_objService.SB_MyVal(RsTemp.Fields("InFromItemQty").Value)
            strInItemCargoNo = G_objService.SB_MyTrim(RsTemp.Fields("InItemCargoNo").Value)
            strInItemCargoName = G_objService.SB_MyTrim(RsTemp.Fields("InItemCargoName").Value)
            strInItemCargoModel = G_objService.SB_MyTrim(RsTemp.Fields("InItemCargoModel").Value)
            strInItemDesc = G_objService.SB_MyTrim(RsTemp.Fields("InItemDesc").Value)
            strInItemNote = G_objService.SB_MyTrim(RsTemp.Fields("InItemNote").Value)
            lInItemStatus = G_objService.SB_MyVal(RsTemp.Fields("InItemStatus").Value)
            lHBillID = G_objService.SB_MyVal(RsTemp.Fields("HBillID").Value)
            lOrderBillID = G_objService.SB_MyVal(RsTemp.Fields("OrderBillID").Value)
            cInItemLength = G_objService.SB_MyVal(RsTemp.Fields("InItemLength").Value)
            cInItemWidth = G_objService.SB_MyVal(RsTemp.Fields("InItemWidth").Value)
            cInItemHeight = G_objService.SB_MyVal(RsTemp.Fields("InItemHeight").Value)
            cInItemVolumn = G_objService.SB_MyVal(RsTemp.Fields("InItemVolumn").Value)
            cInItemNetWt = G_objService.SB_MyVal(RsTemp.Fields("InItemNetWt").Value)
            cInItemWeight = G_objService.SB_MyVal(RsTemp.Fields("InItemWeight").Value)
            cInItemTolWt = G_objService.SB_MyVal(RsTemp.Fields("InItemTolWt").Value)
            cInItemTolVol = G_objService.SB_MyVal(RsTemp.Fields("InItemTolVol").Value)
            strInItemLocation = G_objService.SB_MyTrim(RsTemp.Fields("InItemLocation").Value)
            strHBillCode = G_objService.SB_MyTrim(RsTemp.Fields("HBillCode").Value)
            lInPackageID = G_objService.SB_MyVal(RsTemp.Fields("InPackageID").Value)
            cInPackageQty = G_objService.SB_MyVal(RsTemp.Fields("InPackageQty").Value)
            dtMakingDate = G_objService.DB_MyDate(RsTemp.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(RsTemp.Fields("MakingPersonNo").Value)
            strInVenderNo = G_objService.SB_MyTrim(RsTemp.Fields("InVenderNo").Value)
            cInPrePackageQty = G_objService.SB_MyVal(RsTemp.Fields("InPrePackageQty").Value)
            cInQtyPerPackage = G_objService.SB_MyVal(RsTemp.Fields("InQtyPerPackage").Value)
            strInItemColor = G_objService.SB_MyTrim(RsTemp.Fields("InItemColor").Value)
            strInItemCode = G_objService.SB_MyTrim(RsTemp.Fields("InItemCode").Value)
            strInItemHSCode = G_objService.SB_MyTrim(RsTemp.Fields("InItemHSCode").Value)
            lOutPreItemID = G_objService.SB_MyVal(RsTemp.Fields("OutPreItemID").Value)
            cInItemOutPkgQty = G_objService.SB_MyVal(RsTemp.Fields("InItemOutPkgQty").Value)
            lFromInItemID = G_objService.SB_MyVal(RsTemp.Fields("FromInItemID").Value)
            strLocationNote = G_objService.SB_MyTrim(RsTemp.Fields("LocationNote").Value)
            strInItemStyleNo = G_objService.SB_MyTrim(RsTemp.Fields("InItemStyleNo").Value)
            strInItemCodeNo = G_objService.SB_MyTrim(RsTemp.Fields("InItemCodeNo").Value)
            strInItemMatch1No = G_objService.SB_MyTrim(RsTemp.Fields("InItemMatch1No").Value)
            strInItemMatch2No = G_objService.SB_MyTrim(RsTemp.Fields("InItemMatch2No").Value)
            strInItemMatch3No = G_objService.SB_MyTrim(RsTemp.Fields("InItemMatch3No").Value)
            strInItemMatch4No = G_objService.SB_MyTrim(RsTemp.Fields("InItemMatch4No").Value)
            strInItemMatch5No = G_objService.SB_MyTrim(RsTemp.Fields("InItemMatch5No").Value)
            strInItemMatch6No = G_objService.SB_MyTrim(RsTemp.Fields("InItemMatch6No").Value)
            strInItemMatch7No = G_objService.SB_MyTrim(RsTemp.Fields("InItemMatch7No").Value)
            lItemLock = G_objService.SB_MyVal(RsTemp.Fields("ItemLock").Value)
            cOutPreItemQty = G_objService.SB_MyVal(RsTemp.Fields("OutPreItemQty").Value)
            dtProductionDate = G_objService.DB_MyDate(RsTemp.Fields("ProductionDate").Value)
            dtOverDate = G_objService.DB_MyDate(RsTemp.Fields("OverDate").Value)
            strOverPersonNo = G_objService.SB_MyTrim(RsTemp.Fields("OverPersonNo").Value)
            strPackageName = G_objService.SB_MyTrim(RsTemp.Fields("PackageName").Value)
            cInItemPCSPerPallet = G_objService.SB_MyVal(RsTemp.Fields("InItemPCSPerPallet").Value)
            cInItemFreezePCS = G_objService.SB_MyVal(RsTemp.Fields("InItemFreezePCS").Value)
            cInItemFreezePkgPCS = G_objService.SB_MyVal(RsTemp.Fields("InItemFreezePkgPCS").Value)
            cInItemQtyCus1 = G_objService.SB_MyVal(RsTemp.Fields("InItemQtyCus1").Value)
            cInItemQtyCus2 = G_objService.SB_MyVal(RsTemp.Fields("InItemQtyCus2").Value)
            cInItemQtyCus3 = G_objService.SB_MyVal(RsTemp.Fields("InItemQtyCus3").Value)
            lInItemMatch1Type = G_objService.SB_MyVal(RsTemp.Fields("InItemMatch1Type").Value)
            lInItemMatch2Type = G_objService.SB_MyVal(RsTemp.Fields("InItemMatch2Type").Value)
            lCustomType = G_objService.SB_MyVal(RsTemp.Fields("CustomType").Value)
            lConfirmFlag = G_objService.SB_MyVal(RsTemp.Fields("ConfirmFlag").Value)
            dtConfirmDate = G_objService.DB_MyDate(RsTemp.Fields("ConfirmDate").Value)
            strConfirmPersonNo = G_objService.SB_MyTrim(RsTemp.Fields("ConfirmPersonNo").Value)
            dtFeeBeginDate = G_objService.DB_MyDate(RsTemp.Fields("FeeBeginDate").Value)
            dtFeeStkInDate = G_objService.DB_MyDate(RsTemp.Fields("FeeStkInDate").Value)
            dtFeeDbtCutDate = G_objService.DB_MyDate(RsTemp.Fields("FeeDbtCutDate").Value)
            dtFeeCdtCutDate = G_objService.DB_MyDate(RsTemp.Fields("FeeCdtCutDate").Value)
            cInItemOutDateQty = G_objService.SB_MyVal(RsTemp.Fields("InItemOutDateQty").Value)
            dtExpiryDate = G_objService.DB_MyDate(RsTemp.Fields("ExpiryDate").Value)
            cInItemAllocateQty = G_objService.SB_MyVal(RsTemp.Fields("InItemAllocateQty").Value)
            cInItemBarCodeQty = G_objService.SB_MyVal(RsTemp.Fields("InItemBarCodeQty").Value)
            dtFeeCutDate = G_objService.DB_MyDate(RsTemp.Fields("FeeCutDate").Value)
        End If
        RsTemp.Close()
        Exit Function
L0:
        ' The error path closes the recordset only when it exists and is still open, because the
        ' failure may have happened before or after it was opened.
        If Not RsTemp Is Nothing AndAlso RsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then RsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Rewrites every column from the current fields, not just the changed ones, so any field this
    ''' object holds overwrites the stored value. Text is quoted after SB_FormatSQLString, dates use
    ''' the "yyyy-MM-dd HH:mm:ss" pattern, and numbers are joined with VB's default conversion. A
    ''' new column has to be added here, in GetInsertSQL and in LoadDataFromDB to round-trip.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim s As String
        s = "Update WMSInItem Set "

        s = s & "InMainID=" & lInMainID & ","
        s = s & "InItemOut1ID=" & lInItemOut1ID & ","
        s = s & "InItemOut2ID=" & lInItemOut2ID & ","
        s = s & "InItemOut3ID=" & lInItemOut3ID & ","
        s = s & "InItemType=" & lInItemType & ","
        s = s & "InItemQty=" & cInItemQty & ","
        s = s & "InItemPri=" & cInItemPri & ","
        s = s & "InItemAmount=" & cInItemAmount & ","
        s = s & "InItemOutQty=" & cInItemOutQty & ","
        s = s & "InFromItemQty=" & cInFromItemQty & ","
        s = s & "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        s = s & "InItemCargoName='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        s = s & "InItemCargoModel='" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"
        s = s & "InItemDesc='" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        s = s & "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        s = s & "InItemStatus=" & lInItemStatus & ","
        s = s & "HBillID=" & lHBillID & ","
        s = s & "OrderBillID=" & lOrderBillID & ","
        s = s & "InItemLength=" & cInItemLength & ","
        s = s & "InItemWidth=" & cInItemWidth & ","
        s = s & "InItemHeight=" & cInItemHeight & ","
        s = s & "InItemVolumn=" & cInItemVolumn & ","
        s = s & "InItemNetWt=" & cInItemNetWt & ","
        s = s & "InItemWeight=" & cInItemWeight & ","
        s = s & "InItemTolWt=" & cInItemTolWt & ","
        s = s & "InItemTolVol=" & cInItemTolVol & ","
        s = s & "InItemLocation='" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"
        s = s & "HBillCode='" & G_objService.SB_FormatSQLString(strHBillCode) & "',"
        s = s & "InPackageID=" & lInPackageID & ","
        s = s & "InPackageQty=" & cInPackageQty & ","
        s = s & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        s = s & "InVenderNo='" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"
        s = s & "InPrePackageQty=" & cInPrePackageQty & ","
        s = s & "InQtyPerPackage=" & cInQtyPerPackage & ","
        s = s & "InItemColor='" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        s = s & "InItemCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        s = s & "InItemHSCode='" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        s = s & "OutPreItemID=" & lOutPreItemID & ","
        s = s & "InItemOutPkgQty=" & cInItemOutPkgQty & ","
        s = s & "FromInItemID=" & lFromInItemID & ","
        s = s & "LocationNote='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        s = s & "InItemStyleNo='" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        s = s & "InItemCodeNo='" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        s = s & "InItemMatch1No='" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        s = s & "InItemMatch2No='" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        s = s & "InItemMatch3No='" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        s = s & "InItemMatch4No='" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        s = s & "InItemMatch5No='" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        s = s & "InItemMatch6No='" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        s = s & "InItemMatch7No='" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        s = s & "InItemMatch1Type=" & lInItemMatch1Type & ","
        s = s & "InItemMatch2Type=" & lInItemMatch2Type & ","
        s = s & "ItemLock=" & lItemLock & ","
        s = s & "OutPreItemQty=" & cOutPreItemQty & ","
        s = s & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        s = s & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        s = s & "InItemPCSPerPallet=" & cInItemPCSPerPallet & ","
        s = s & "InItemFreezePCS=" & cInItemFreezePCS & ","
        s = s & "InItemFreezePkgPCS=" & cInItemFreezePkgPCS & ","
        s = s & "InItemQtyCus1=" & cInItemQtyCus1 & ","
        s = s & "InItemQtyCus2=" & cInItemQtyCus2 & ","
        s = s & "InItemQtyCus3=" & cInItemQtyCus3 & ","
        s = s & "CustomType=" & lCustomType & ","
        s = s & "ConfirmFlag=" & lConfirmFlag & ","
        s = s & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        s = s & "FeeBeginDate='" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "FeeStkInDate='" & Format(dtFeeStkInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "FeeDbtCutDate='" & Format(dtFeeDbtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "FeeCdtCutDate='" & Format(dtFeeCdtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "FeeCutDate='" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "InItemOutDateQty=" & cInItemOutDateQty & ","
        s = s & "InItemAllocateQty=" & cInItemAllocateQty & ","
        s = s & "InItemBarCodeQty=" & cInItemBarCodeQty & ""

        ' The key is not in the SET list. It only selects the row, so changing InItemID before an
        ' update targets a different row.
        s = s & " Where InItemID=" & lInItemID
        GetUpdateSQL = s
    End Function

    ''' <summary>
    ''' The column list and the value list are matched only by position. FeeCutDate comes before
    ''' ExpiryDate in both, and any column added or moved must change both lists in the same place.
    ''' InItemID is absent, so the database assigns the key that DB_GetInsertID returns.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim s As String
        s = "Insert Into WMSInItem ("
        s = s & "InMainID,"
        s = s & "InItemOut1ID,"
        s = s & "InItemOut2ID,"
        s = s & "InItemOut3ID,"
        s = s & "InItemType,"
        s = s & "InItemQty,"
        s = s & "InItemPri,"
        s = s & "InItemAmount,"
        s = s & "InItemOutQty,"
        s = s & "InFromItemQty,"
        s = s & "InItemCargoNo,"
        s = s & "InItemCargoName,"
        s = s & "InItemCargoModel,"
        s = s & "InItemDesc,"
        s = s & "InItemNote,"
        s = s & "InItemStatus,"
        s = s & "HBillID,"
        s = s & "OrderBillID,"
        s = s & "InItemLength,"
        s = s & "InItemWidth,"
        s = s & "InItemHeight,"
        s = s & "InItemVolumn,"
        s = s & "InItemNetWt,"
        s = s & "InItemWeight,"
        s = s & "InItemTolWt,"
        s = s & "InItemTolVol,"
        s = s & "InItemLocation,"
        s = s & "HBillCode,"
        s = s & "InPackageID,"
        s = s & "InPackageQty,"
        s = s & "MakingDate,"
        s = s & "MakingPersonNo,"
        s = s & "InVenderNo,"
        s = s & "InPrePackageQty,"
        s = s & "InQtyPerPackage,"
        s = s & "InItemColor,"
        s = s & "InItemCode,"
        s = s & "InItemHSCode,"
        s = s & "OutPreItemID,"
        s = s & "InItemOutPkgQty,"
        s = s & "FromInItemID,"
        s = s & "LocationNote,"
        s = s & "InItemStyleNo,"
        s = s & "InItemCodeNo,"
        s = s & "InItemMatch1No,"
        s = s & "InItemMatch2No,"
        s = s & "InItemMatch3No,"
        s = s & "InItemMatch4No,"
        s = s & "InItemMatch5No,"
        s = s & "InItemMatch6No,"
        s = s & "InItemMatch7No,"
        s = s & "InItemMatch1Type,"
        s = s & "InItemMatch2Type,"
        s = s & "ItemLock,"
        s = s & "OutPreItemQty,"
        s = s & "ProductionDate,"
        s = s & "OverDate,"
        s = s & "OverPersonNo,"
        s = s & "PackageName,"
        s = s & "InItemPCSPerPallet,"
        s = s & "InItemFreezePCS,"
        s = s & "InItemFreezePkgPCS,"
        s = s & "InItemQtyCus1,"
        s = s & "InItemQtyCus2,"
        s = s & "InItemQtyCus3,"
        s = s & "CustomType,"
        s = s & "ConfirmFlag,"
        s = s & "ConfirmDate,"
        s = s & "ConfirmPersonNo,"
        s = s & "FeeBeginDate,"
        s = s & "FeeStkInDate,"
        s = s & "FeeDbtCutDate,"
        s = s & "FeeCdtCutDate,"
        s = s & "FeeCutDate,"
        s = s & "ExpiryDate,"
        s = s & "InItemOutDateQty,"
        s = s & "InItemAllocateQty,"
        s = s & "InItemBarCodeQty"
        ' From here the values follow the same order as the column names above, with the same
        ' quoting and formatting as GetUpdateSQL.
        s = s & ") Values("
        s = s & lInMainID & ","
        s = s & lInItemOut1ID & ","
        s = s & lInItemOut2ID & ","
        s = s & lInItemOut3ID & ","
        s = s & lInItemType & ","
        s = s & cInItemQty & ","
        s = s & cInItemPri & ","
        s = s & cInItemAmount & ","
        s = s & cInItemOutQty & ","
        s = s & cInFromItemQty & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        s = s & lInItemStatus & ","
        s = s & lHBillID & ","
        s = s & lOrderBillID & ","
        s = s & cInItemLength & ","
        s = s & cInItemWidth & ","
        s = s & cInItemHeight & ","
        s = s & cInItemVolumn & ","
        s = s & cInItemNetWt & ","
        s = s & cInItemWeight & ","
        s = s & cInItemTolWt & ","
        s = s & cInItemTolVol & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strHBillCode) & "',"
        s = s & lInPackageID & ","
        s = s & cInPackageQty & ","
        s = s & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"
        s = s & cInPrePackageQty & ","
        s = s & cInQtyPerPackage & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        s = s & lOutPreItemID & ","
        s = s & cInItemOutPkgQty & ","
        s = s & lFromInItemID & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        s = s & lInItemMatch1Type & ","
        s = s & lInItemMatch2Type & ","
        s = s & lItemLock & ","
        s = s & cOutPreItemQty & ","
        s = s & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        s = s & cInItemPCSPerPallet & ","
        s = s & cInItemFreezePCS & ","
        s = s & cInItemFreezePkgPCS & ","
        s = s & cInItemQtyCus1 & ","
        s = s & cInItemQtyCus2 & ","
        s = s & cInItemQtyCus3 & ","
        s = s & lCustomType & ","
        s = s & lConfirmFlag & ","
        s = s & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        s = s & "'" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtFeeStkInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtFeeDbtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtFeeCdtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & cInItemOutDateQty & ","
        s = s & cInItemAllocateQty & ","
        s = s & cInItemBarCodeQty & ""
        s = s & ")"
        GetInsertSQL = s
    End Function

    ''' <summary>
    ''' Resets to an unsaved blank line: status Sys_Init, ID and reference IDs -1, numbers 0 and
    ''' strings empty. Dates get the "1900-01-01" placeholder, except ProductionDate, which gets the
    ''' current time. LoadFromDB also calls it to wipe the object after a failed load.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Sys_Init
        lInItemID = -1
        lInMainID = -1
        lInItemOut1ID = -1
        lInItemOut2ID = -1
        lInItemOut3ID = -1
        lInItemType = 0
        cInItemQty = 0
        cInItemPri = 0
        cInItemAmount = 0
        cInItemOutQty = 0
        cInFromItemQty = 0
        strInItemCargoNo = ""
        strInItemCargoName = ""
        strInItemCargoModel = ""
        strInItemDesc = ""
        strInItemNote = ""
        lInItemStatus = 0
        lHBillID = -1
        lOrderBillID = -1
        cInItemLength = 0
        cInItemWidth = 0
        cInItemHeight = 0
        cInItemVolumn = 0
        cInItemNetWt = 0
        cInItemWeight = 0
        cInItemTolWt = 0
        cInItemTolVol = 0
        strInItemLocation = ""
        strHBillCode = ""
        lInPackageID = -1
        cInPackageQty = 0
        ' Option Strict Off lets these string literals convert to Date on assignment.
        ' MakeInItemSeperate's default production-date argument uses the same text to mean "not
        ' supplied".
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strInVenderNo = ""
        cInPrePackageQty = 0
        cInQtyPerPackage = 0
        strInItemColor = ""
        strInItemCode = ""
        strInItemHSCode = ""
        lOutPreItemID = -1
        cInItemOutPkgQty = 0
        lFromInItemID = -1
        strLocationNote = ""
        strInItemStyleNo = ""
        strInItemCodeNo = ""
        strInItemMatch1No = ""
        strInItemMatch2No = ""
        strInItemMatch3No = ""
        strInItemMatch4No = ""
        strInItemMatch5No = ""
        strInItemMatch6No = ""
        strInItemMatch7No = ""
        lInItemMatch1Type = 0
        lInItemMatch2Type = 0
        ItemLock = 0
        cOutPreItemQty = 0
        dtProductionDate = Now
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strPackageName = ""
        cInItemPCSPerPallet = 0
        cInItemFreezePCS = 0
        cInItemFreezePkgPCS = 0
        cInItemQtyCus1 = 0
        cInItemQtyCus2 = 0
        cInItemQtyCus3 = 0
        lCustomType = 0
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
        strConfirmPersonNo = ""
        dtFeeBeginDate = "1900-01-01"
        dtFeeStkInDate = "1900-01-01"
        dtFeeDbtCutDate = "1900-01-01"
        dtFeeCdtCutDate = "1900-01-01"
        dtFeeCutDate = "1900-01-01"
        dtExpiryDate = "1900-01-01"
        cInItemOutDateQty = 0
        cInItemAllocateQty = 0
        cInItemBarCodeQty = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Sys_Loaded moves to Sys_Modified. Sys_Init stays Sys_Init, so editing a new or copied
    ''' object still leads to an insert, and Sys_Modified and Sys_New are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Sys_Init
            Case SysObjStatusConstants.Sys_Modified
            Case SysObjStatusConstants.Sys_Loaded
                lObjStatus = SysObjStatusConstants.Sys_Modified
            Case SysObjStatusConstants.Sys_New
        End Select
    End Sub

    ''' <summary>
    ''' Guards updates against cutting the quantity below what has already moved on. For example, a
    ''' quantity of 50 with 60 already shipped fails the first test. A quantity of 50 with 55 pieces
    ''' on pallets in WMSPalletDtl fails the second test, each with a message that shows both
    ''' numbers.
    ''' </summary>
    Private Function SubCheckUpdate() As Boolean
        Dim strSe As String
        Dim rsTmp As Recordset
        Dim cQty As Decimal

        If cInItemQty - cInItemOutQty < 0 Then
            strErrorMsg = "进库的件数(" & cInItemQty.ToString & ")不能小于已出库的件数(" & cInItemOutQty.ToString & ")!"
            Return False
        End If

        ' Sums PalletInCount over every pallet detail of this line. The check only runs when the
        ' query returns a row.
        strSe = "Select SUM(PalletInCount) As PalletQty From WMSPalletDtl Where InItemID=" & lInItemID
        rsTmp = G_objService.DB_ExecSelectSQL(strSe, False)
        If Not rsTmp.EOF Then
            cQty = G_objService.SB_MyVal(rsTmp.Fields("PalletQty").Value)
            If cInItemQty - cQty < 0 Then
                strErrorMsg = "进库的件数(" & cInItemQty.ToString & ")不能小于已装托件数(" & cQty.ToString & ")!"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checked in this order: pieces already shipped on the stored row, barcode details, a confirmed
    ''' header (ConfirmFlag=1), outbound allocation lines, customs records, and pallet lines. The
    ''' first one found sets its message and blocks the delete.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        Dim rsTmp As Recordset
        Dim objChk As New WMSInItem
        objChk.SetService(G_objService)
        ' The checks use the stored row, not this object's fields. The load result is ignored, and
        ' a failed load clears objChk, so its shipped count reads 0 and the first check passes.
        objChk.LoadFromDB(lKey)
        If objChk.InItemOutQty > 0 Then
            strErrorMsg = "此入库信息已有" & objChk.InItemOutQty.ToString & "PCS出库,不能删除!"
            Return False
        End If
        rsTmp = G_objService.DB_ExecSelectSQL("Select ItemDtlID from WMSInItemDtl Where InItemID=" & lKey.ToString, False)
        If Not rsTmp.EOF Then
            strErrorMsg = "此入库信息已有条形码,请先将条形码删除!"
            rsTmp.Close()
            Return False
        End If
        rsTmp.Close()
        rsTmp = G_objService.DB_ExecSelectSQL("Select InItemID From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And WMSInItem.InItemID=" & lKey.ToString, False)
        If Not rsTmp.EOF Then
            strErrorMsg = "已经入库完成,不能删除!"
            rsTmp.Close()
            Return False
        End If
        rsTmp.Close()
        rsTmp = G_objService.DB_ExecSelectSQL("Select InItemID from WMSOutPreItemDtl Where InItemID=" & lKey.ToString, False)
        If Not rsTmp.EOF Then
            strErrorMsg = "此入库信息已有对应出库配货,不能删除!"
            rsTmp.Close()
            Return False
        End If
        rsTmp.Close()
        rsTmp = G_objService.DB_ExecSelectSQL("Select InItemID from WMSInItemCustom Where InItemID=" & lKey.ToString, False)
        If Not rsTmp.EOF Then
            strErrorMsg = "此入库信息已有报关信息,请先将报关信息删除!"
            rsTmp.Close()
            Return False
        End If
        rsTmp.Close()
        rsTmp = G_objService.DB_ExecSelectSQL("Select PalletDtlID From WMSPalletDtl Where InItemID=" & lKey.ToString, False)
        If Not rsTmp.EOF Then
            strErrorMsg = "此入库信息已有对应装托上架,不能删除!"
            rsTmp.Close()
            Return False
        End If
        rsTmp.Close()
        Return True
    End Function

    ''' <summary>
    ''' Builds a pipe-separated summary of the deleted line: its key, cargo number and name, making
    ''' date and person, quantity, shipped quantity, style number, code number, production date and
    ''' over date. It is written as an InMain log tied to the line's order bill and header.
    ''' </summary>
    Private Sub SubMakeLogDelete(ByVal oInItem As WMSInItem)
        Dim strLogInfo As String
        strLogInfo = "删除货物明细记录 InItemID=" & Trim(oInItem.InItemID) & "|"
        strLogInfo = strLogInfo & " 货物名称=" & Trim(oInItem.InItemCargoNo) & "," & Trim(oInItem.InItemCargoName) & "|"
        strLogInfo = strLogInfo & " 制单日期=" & oInItem.MakingDate & "," & Trim(oInItem.MakingPersonNo) & "|"
        strLogInfo = strLogInfo & " 入库PCS=" & oInItem.InItemQty & ",已出PCS=" & oInItem.InItemOutQty & ",货物型号=" & oInItem.InItemStyleNo & ",货物批号=" & oInItem.InItemCodeNo & "|"
        strLogInfo = strLogInfo & " 生产日期=" & Trim(oInItem.ProductionDate) & ",结算日期=" & Trim(oInItem.OverDate) & "|"

        Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strLogInfo, _
                            oInItem.OrderBillID, -1, oInItem.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

    End Sub

    ''' <summary>
    ''' Runs only for lines with a header (InMainID above 0) after a flagged content change. It
    ''' loads the stored row into objTmp and appends an "old—&gt;new" fragment for each compared
    ''' field that differs. If nothing compared differs, the log holds just the ID prefix.
    ''' </summary>
    Private Sub SubMakeLogUpdate()
        If lInMainID > 0 And bContentChange = True Then
            Dim objTmp As New WMSInItem
            Dim strLogInfo As String
            objTmp.SetService(G_objService)
            objTmp.LoadFromDB(lInItemID)
            strLogInfo = "货物明细修改记录: InItemID=" & lInItemID
            If objTmp.InItemCargoNo <> strInItemCargoNo Then strLogInfo = strLogInfo & " 货物名称:" & objTmp.InItemCargoNo & "—>" & strInItemCargoNo
            If objTmp.InItemCargoName <> strInItemCargoName Then strLogInfo = strLogInfo & " ," & objTmp.InItemCargoName & "—>" & strInItemCargoName
            If objTmp.InItemStyleNo <> strInItemStyleNo Then strLogInfo = strLogInfo & " 货物型号:" & objTmp.InItemStyleNo & "—>" & strInItemStyleNo
            If objTmp.InItemCodeNo <> strInItemCodeNo Then strLogInfo = strLogInfo & " 货物批号:" & objTmp.InItemCodeNo & "—>" & strInItemCodeNo
            If objTmp.InItemMatch1No <> strInItemMatch1No Then strLogInfo = strLogInfo & " InItemMatch1No:" & objTmp.InItemMatch1No & "—>" & strInItemMatch1No
            If objTmp.InItemMatch2No <> strInItemMatch2No Then strLogInfo = strLogInfo & " InItemMatch2No:" & objTmp.InItemMatch2No & "—>" & strInItemMatch2No
            If objTmp.InItemMatch3No <> strInItemMatch3No Then strLogInfo = strLogInfo & " InItemMatch3No:" & objTmp.InItemMatch3No & "—>" & strInItemMatch3No
            If objTmp.InItemMatch4No <> strInItemMatch4No Then strLogInfo = strLogInfo & " InItemMatch4No:" & objTmp.InItemMatch4No & "—>" & strInItemMatch4No
            If objTmp.InItemMatch5No <> strInItemMatch5No Then strLogInfo = strLogInfo & " InItemMatch5No:" & objTmp.InItemMatch5No & "—>" & strInItemMatch5No
            If objTmp.InItemMatch6No <> strInItemMatch6No Then strLogInfo = strLogInfo & " InItemMatch6No:" & objTmp.InItemMatch6No & "—>" & strInItemMatch6No
            If objTmp.InItemMatch7No <> strInItemMatch7No Then strLogInfo = strLogInfo & " InItemMatch7No:" & objTmp.InItemMatch7No & "—>" & strInItemMatch7No
            If objTmp.InItemQty <> cInItemQty Then strLogInfo = strLogInfo & " 入库PCS:" & objTmp.InItemQty & "—>" & cInItemQty
            If objTmp.InItemStatus <> lInItemStatus Then strLogInfo = strLogInfo & " 货物状态:" & objTmp.InItemStatus & "—>" & lInItemStatus
            ' The production date is compared with the whole date and time, so a change in the
            ' time of day alone is also logged.
            If objTmp.ProductionDate <> dtProductionDate Then strLogInfo = strLogInfo & " 生产日期:" & objTmp.ProductionDate & "—>" & dtProductionDate

            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strLogInfo, _
                                lOrderBillID, -1, objTmp.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
        End If
    End Sub

    ''' <summary>
    ''' Splits lSepQty pieces off an existing line into a new line. It returns the new InItemID, or
    ''' -1 when the source cannot be loaded or saved. For example, a source of 100 and a split of 30 leave
    ''' the source at 70 and create a new line of 30, with amount, total weight and total volume
    ''' recomputed per piece on both.
    ''' </summary>
    Public Function MakeInItemSeperate(ByVal lOpType As Integer, _
                                       ByVal lMyInItemID As Integer, _
                                       ByVal lSepQty As Decimal, _
                                       ByVal strNewCargoNo As String, _
                                       ByVal strNewCodeNo As String, _
                                       ByVal strNewStyleNo As String, _
                                       ByVal lNewStatus As Integer, _
                                       Optional ByVal strNewProductionDate As String = "1900-01-01") As Integer
        '货物拆分
        '返回新进项ID号
        Dim objSep As New WMSInItem
        ' Two separate instances are used: objSep is the source row being reduced and objNew
        ' becomes the new row. This caller's own fields are only used for strErrorMsg.
        Dim objNew As New WMSInItem
        objSep.SetService(G_objService)
        objNew.SetService(G_objService)
        If objSep.LoadFromDB(lMyInItemID) = True Then
            Dim lItemQty As Decimal
            Dim lMaterialAge As Integer
            Dim strLogInfo As String
            Dim rs As ADODB.Recordset
            lItemQty = objSep.InItemQty
            ' The split quantity is not checked against the source. For example, splitting 120
            ' from 100 leaves -20. The package count is then not recomputed, the amount and totals
            ' turn negative, and SubCheckUpdate rejects the save if anything has shipped.
            objSep.InItemQty = objSep.InItemQty - lSepQty
            If objSep.InItemQty > 0 Then
                ' Package count is recomputed only when pieces remain. It uses the source's
                ' per-package count and key through SubCvtPcsToPkg.
                objSep.InPackageQty = SubCvtPcsToPkg(G_objService, objSep.InItemQty, objSep.cInQtyPerPackage, objSep.InItemID)
            End If
            ' Totals are per-piece values times the new quantity. For example, a price of 2, a
            ' weight of 0.5 and a volume of 0.1 with 70 remaining give an amount of 140, a total
            ' weight of 35 and a total volume of 7.
            objSep.InItemAmount = objSep.cInItemPri * objSep.InItemQty
            objSep.InItemTolWt = objSep.InItemWeight * objSep.InItemQty
            objSep.InItemTolVol = objSep.InItemVolumn * objSep.InItemQty
            ' The source is saved first. If its checks or the update fail, the method stops with
            ' the source's message and no new line is created.
            If objSep.SaveToDB() = False Then
                strErrorMsg = objSep.ErrorMessage
                Return -1
            End If
            ' The new line starts as a copy of the source row as just saved, so it picks up the
            ' reduced values. Its later setters overwrite quantity, totals and the fields below.
            objNew.LoadFromDB(lMyInItemID)
            objNew.InMainID = objSep.InMainID
            ' Forcing Sys_Init makes SaveToDB insert a new row instead of updating the source.
            ' Setters called afterwards leave that status alone because ChangeObjStatus does not
            ' move Sys_Init.
            objNew.ObjStatus = SysObjStatusConstants.Sys_Init
            objNew.InItemQty = lSepQty
            If objNew.InItemQty > 0 Then
                objNew.InPackageQty = SubCvtPcsToPkg(G_objService, lSepQty, objSep.cInQtyPerPackage, objSep.InItemID)
            End If

            ' The new line's totals use the source's unit price, weight and volume. With the same
            ' figures as above, a split of 30 gives an amount of 60, a total weight of 15 and a
            ' total volume of 3.
            objNew.InItemAmount = objSep.cInItemPri * objNew.InItemQty
            objNew.InItemTolWt = objSep.InItemWeight * objNew.InItemQty
            objNew.InItemTolVol = objSep.InItemVolumn * objNew.InItemQty
            ' A non-empty new cargo number replaces only the number, and the name copied from the
            ' source stays. Empty code and style arguments keep the source's values.
            If strNewCargoNo.Length > 0 Then
                objNew.InItemCargoNo = (strNewCargoNo)
            Else
                objNew.InItemCargoNo = objSep.InItemCargoNo
                objNew.InItemCargoName = objSep.InItemCargoName
            End If
            If strNewCodeNo.Length > 0 Then
                objNew.InItemCodeNo = (strNewCodeNo)
            End If
            If strNewStyleNo.Length > 0 Then
                objNew.InItemStyleNo = (strNewStyleNo)
            End If

            ' A production date other than the default text sets the new line's production date.
            ' When the source cargo number's material has a positive KeepDay, the expiry date
            ' becomes that many days later; for example, a KeepDay of 30 puts it 30 days after the
            ' new production date.
            If strNewProductionDate <> "1900-01-01" Then
                lMaterialAge = 0
                rs = G_objService.DB_ExecSelectSQL("select KeepDay from MTMaterial where MaterialNo='" & G_objService.SB_FormatSQLString(objSep.InItemCargoNo) & "'", False)
                If Not rs.EOF Then
                    lMaterialAge = G_objService.SB_MyVal(rs.Fields("KeepDay").Value)
                End If
                objNew.ProductionDate = G_objService.DB_MyDate(strNewProductionDate)
                If lMaterialAge > 0 Then
                    objNew.ExpiryDate = G_objService.DB_MyDate(DateAdd(DateInterval.DayOfYear, lMaterialAge, G_objService.DB_MyDate(strNewProductionDate)))
                End If
            End If
            ' A negative status argument such as -1 keeps the source's status, and zero or above
            ' replaces it.
            If lNewStatus >= 0 Then
                objNew.InItemStatus = lNewStatus
            End If
            ' The new line starts with no shipped, shipped-package, dated-outbound or allocated
            ' quantity, whatever the source carried.
            objNew.InItemOutQty = 0
            objNew.InItemOutPkgQty = 0
            objNew.InItemOutDateQty = 0
            objNew.InItemAllocateQty = 0
            ' A confirmed source gives a confirmed new line, stamped with the current time and the
            ' person number from LG_GetParaStr(101).
            objNew.ConfirmFlag = objSep.ConfirmFlag
            If objNew.ConfirmFlag > 0 Then
                objNew.ConfirmDate = Now
                objNew.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
            End If

            ' Links the new line back to the row it was split from.
            objNew.FromInItemID = objSep.InItemID
            ' The result of this insert is not checked. The returned value is whatever InItemID
            ' objNew holds afterwards.
            objNew.SaveToDB()
            ' The log records the split quantity and the source quantity as it was before the
            ' split, which was kept in lItemQty.
            strLogInfo = "商品拆分，拆分数量：" & lSepQty & "　　入库数量：" & lItemQty & "  商品：" & objNew.InItemCargoNo
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strLogInfo, _
                                 objNew.OrderBillID, -1, objNew.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

            Return objNew.InItemID
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Recounts the stored figures of line lKeyID from the related tables and writes them back in
    ''' one UPDATE: shipped pieces and packages, allocated pieces and the barcode total. It then
    ''' recomputes that line's header. Nothing happens when the line cannot be loaded.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        '检查数值
        Dim objTmp As New WMSInItem
        objTmp.SetService(G_objService)
        '根据InItemID从数据库读取一个WMSInItem对象
        If objTmp.LoadFromDB(lKeyID) = True Then
            Dim strSe As String
            Dim rs As ADODB.Recordset
            Dim cRealOutPCS As Decimal
            Dim cRealOutPkg As Decimal
            Dim cAlcPCS As Decimal
            Dim cGrpPCS As Decimal
            '得到已出库的件数PCS,从WMSOutItem和WMSOutMain表(需联结)
            cRealOutPCS = 0
            cRealOutPkg = 0
            ' Shipped pieces are grouped by OutQtyPerPackage so that each group converts to
            ' packages with its own per-package count. A count of 0 is treated as 1. For example,
            ' groups of 24 pieces and 5 pieces add 29 to the shipped pieces, and each adds its own
            ' converted package count.
            strSe = "Select SUM(OutItemQty) AS RealOutQty,WMSOutItem.OutQtyPerPackage From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID= " & lKeyID & "group by OutQtyPerPackage"
            rs = G_objService.DB_ExecSelectSQL(strSe, False)
            Do While Not rs.EOF
                cGrpPCS = G_objService.SB_MyVal(rs.Fields("RealOutQty").Value)
                cRealOutPCS = cRealOutPCS + cGrpPCS
                ' This writes the calling instance's cInQtyPerPackage field, not objTmp's. After
                ' the loop it holds the last group's value, and a later SaveToDB on this instance
                ' would store it.
                cInQtyPerPackage = G_objService.SB_MyVal(rs.Fields("OutQtyPerPackage").Value)
                If cInQtyPerPackage = 0 Then cInQtyPerPackage = 1
                cRealOutPkg = cRealOutPkg + SubCvtPcsToPkg(G_objService, cGrpPCS, cInQtyPerPackage, lKeyID)
                rs.MoveNext()
            Loop
            '已配货的数量 WMSOutPreItemDtl与WMSOutPreItem与WMSOutPreMain表需要联结
            cAlcPCS = 0
            ' Allocation counts only detail rows with PreItemType 0 that join through to an
            ' existing outbound pre-order item and header.
            strSe = "Select SUM(PreItemDtlQty) AS AllocateQty From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain Where WMSOutPreItemDtl.PreItemType=0 And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And (WMSOutPreItemDtl.InItemID=" & lKeyID & ")"
            rs = G_objService.DB_ExecSelectSQL(strSe, False)
            If Not rs.EOF Then
                cAlcPCS = G_objService.SB_MyVal(rs.Fields("AllocateQty").Value)
            End If

            '把合计结果写入WMSInItem表
            cInItemOutQty = cRealOutPCS
            ' The barcode total is computed inside the UPDATE from WMSInItemDtl, and ISNULL turns
            ' a line with no barcode details into 0. The shipped count has also just been copied
            ' into this instance's cInItemOutQty field.
            strSe = "Update WMSInItem Set InItemBarCodeQty=(Select ISNULL(SUM(DtlQty),0) AS BarCodeQty From WMSInItemDtl Where WMSInItemDtl.InItemID=" & lKeyID & "),"
            strSe = strSe & "InItemOutQty=" & cRealOutPCS & ",InItemOutPkgQty=" & cRealOutPkg & ",InItemAllocateQty=" & cAlcPCS & " Where InItemID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSe, False)

            ' A shipped count above the stored quantity is only written to the debug log. The
            ' recount is still saved and the header is still recomputed.
            If objTmp.InItemQty < cRealOutPCS Then
                G_objService.Sys_WriteDebug("严重错误", "InItem.CheckTotal方法 InItemID=" & lKeyID & " 数量出现负数！")
            End If
            SubCheckTotal(objTmp.InMainID)
        End If
    End Sub

    ''' <summary>
    ''' Fills an empty style number with the header's InMainFlowNo. A style number that is already
    ''' set is kept. The field is written directly, so the status and bContentChange do not change.
    ''' </summary>
    Private Sub SubSetInPreItemStyleNo()
        Dim strSe As String
        Dim rsTmp As Recordset
        Dim strStyle As String
        strStyle = ""
        strSe = "Select InMainFlowNo From WMSInMain Where WMSInMain.InMainID=" & lInMainID
        rsTmp = G_objService.DB_ExecSelectSQL(strSe, False)
        If Not rsTmp.EOF Then
            strStyle = G_objService.SB_MyTrim(rsTmp.Fields("InMainFlowNo").Value)
        End If
        If strInItemStyleNo.Length = 0 Then
            strInItemStyleNo = strStyle
        End If
    End Sub

    ''' <summary>
    ''' Fills name, style, code, package and dimension fields from the material record of the
    ''' current cargo number. It returns True only when the number is non-empty and the material
    ''' loads; otherwise it returns the default False and changes nothing.
    ''' </summary>
    Public Function MakeDefFromMaterial() As Boolean
        If strInItemCargoNo.Length > 0 Then
            Dim objMaterial As New MTMaterial
            '获取其它信息
            objMaterial.SetService(G_objService)
            If objMaterial.LoadFromDB(strInItemCargoNo) Then
                InItemCargoName = (objMaterial.MaterialNameC)
                InItemStyleNo = (objMaterial.CargoStyleNo)
                InItemCodeNo = (objMaterial.CargoCodeNo)
                ' These assignments go through the setters, so a loaded object turns Sys_Modified.
                ' Name, style and code changes also raise bContentChange.
                InQtyPerPackage = (objMaterial.Obj_Package.MinCount)
                PackageName = (objMaterial.Obj_Package.PackageStyle)

                InItemLength = (objMaterial.Obj_Package.LenCount)
                InItemWidth = (objMaterial.Obj_Package.WidCount)
                InItemHeight = (objMaterial.Obj_Package.HeiCount)
                InItemVolumn = (objMaterial.Obj_Package.VOLCount)
                InItemWeight = (objMaterial.Obj_Package.WTCount)
                InItemNetWt = (objMaterial.Obj_Package.NetWTCount)
                ' Totals are recomputed directly on the fields from the new unit values. For
                ' example, a unit weight of 1.2 and 10 pieces give a total weight of 12.
                cInItemAmount = cInItemPri * cInItemQty
                cInItemTolWt = cInItemWeight * cInItemQty
                cInItemTolVol = InItemVolumn * cInItemQty
                MakeDefFromMaterial = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Lines without a header (ID 0 or -1) skip the recount. Otherwise WMSInMain.CheckTotal
    ''' recomputes that header from its lines.
    ''' </summary>
    Private Sub SubCheckTotal(ByVal lMyInMainID As Integer)
        '调用WMSInMain的 CheckTotal 检查合计
        If lMyInMainID > 0 Then
            Dim objTmp As New WMSInMain
            objTmp.SetService(G_objService)
            objTmp.CheckTotal(lMyInMainID)
        End If
    End Sub

    Public Function MakeItemConfirm(ByVal lMyInItemID As Integer) As Boolean

    End Function

    Public Function MakeItemConfirmCancel(ByVal lMyInItemID As Integer) As Boolean

    End Function
    ''' <summary>
    ''' Runs only while the expiry date is before the placeholder limit, as it is for the
    ''' "1900-01-01" value set by ClearData. Its first step resets the production date to the
    ''' current time.
    ''' </summary>
    Private Sub SubPrcProductionDate()
        If dtExpiryDate < "1910-01-01" Then
            dtProductionDate = Now()
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21045)) = 0 Then '未启用有效期
                If dtExpiryDate > "1910-01-01" Then
                    If strInItemCargoNo.Length > 0 Then
                        Dim objMat As New MTMaterial
                        objMat.SetService(G_objService)
                        If objMat.LoadFromDB(strInItemCargoNo) = True Then
                            ' Production date becomes the expiry date minus the material's KeepDay
                            ' days.
                            dtProductionDate = DateAdd(DateInterval.Day, -objMat.KeepDay, dtExpiryDate)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates production date, item code, colour and HS code of a stored line through a separate
    ''' instance, so the usual update checks and logs apply. It then writes one more log that lists
    ''' each changed field with the caption DB_GetFieldCaption returns for it.
    ''' </summary>
    Public Function MakeInItemChange(ByVal lMyInItemID As Integer, ByVal strLogNote As String, _
                ByVal dtNewProductionDate As Date, ByVal strNewInItemCode As String, _
                ByVal strNewInItemColor As String, ByVal strNewItemHSCode As String) As Boolean
        Dim objInItem As New WMSInItem
        Dim strLogInfo As String
        objInItem.SetService(G_objService)
        If objInItem.LoadFromDB(lMyInItemID) = True Then
            ' All four values equal to the stored ones is refused with a message. A difference in
            ' any one of them is enough to continue.
            If objInItem.ProductionDate = dtNewProductionDate And objInItem.InItemCode = strNewInItemCode And objInItem.InItemColor = strNewInItemColor And objInItem.InItemHSCode = strNewItemHSCode Then
                strErrorMsg = "没有发现更改内容，不可操作!"
                Return False
            End If

            strLogInfo = "入库货物(InItem)信息更改，更改内容："
            If objInItem.ProductionDate <> dtNewProductionDate Then
                strLogInfo = strLogInfo & G_objService.DB_GetFieldCaption(130027) & "  " & objInItem.ProductionDate & " --> " & dtNewProductionDate
            End If
            If objInItem.InItemCode <> strNewInItemCode Then
                strLogInfo = strLogInfo & G_objService.DB_GetFieldCaption(130023) & "  " & objInItem.InItemCode & " --> " & strNewInItemCode
            End If
            If objInItem.InItemColor <> strNewInItemColor Then
                strLogInfo = strLogInfo & G_objService.DB_GetFieldCaption(130022) & "  " & objInItem.InItemColor & " --> " & strNewInItemColor
            End If
            If objInItem.InItemHSCode <> strNewItemHSCode Then
                strLogInfo = strLogInfo & G_objService.DB_GetFieldCaption(130024) & "  " & objInItem.InItemHSCode & " --> " & strNewItemHSCode
            End If

            ' The setters flip the loaded instance to Sys_Modified only when a value really
            ' differs, so SaveToDB takes the update path. A changed production date also raises
            ' bContentChange, which adds SubMakeLogUpdate's own log.
            objInItem.ProductionDate = dtNewProductionDate
            objInItem.InItemCode = strNewInItemCode
            objInItem.InItemColor = strNewInItemColor
            objInItem.InItemHSCode = strNewItemHSCode

            ' A failed save copies the inner instance's message here and writes no change log.
            If objInItem.SaveToDB() = False Then
                strErrorMsg = objInItem.ErrorMessage
                Return False
            End If
            ' The change log is written only after a successful save, under the Log_WMS_Pallet
            ' type, with the line's header ID and -1 for the order bill.
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, _
                                -1, -1, objInItem.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

            Return True
        Else
            Return False
        End If
    End Function
End Class
