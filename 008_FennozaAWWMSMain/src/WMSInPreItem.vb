' Maps one row of the WMSInPreItem table, an inbound forecast line, onto an object whose private
' fields mirror the columns and whose property setters move a loaded object to the Changed status.
' LoadFromDB reads a row by key through LoadDataFromDB. SaveToDB uses the status to decide between
' an insert (NULL) and an update (Changed), normalising quantities and dates with SubChkQty and
' SubPrcProductionDate before it builds the SQL. After writing, it asks the parent inbound header,
' the order bill and any railway record to recompute their totals. The other public routines work
' on separate scratch instances: they split a line in two, turn a line into an actual inbound
' line, fill defaults from the material master, and add scanned quantities to a line. Every
' database call goes through the service object handed to SetService, so that service must be set
' before any load or save.
Imports CalvoBex

Partial Public Class WMSInPreItem
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle flag that drives SaveToDB. NULL means no stored row yet, so SaveToDB inserts; Load
    ''' means the fields match the stored row, so nothing is written; Changed means a setter altered
    ''' a loaded object, so SaveToDB updates. Any other value, including Delete, makes SaveToDB fail
    ''' with a status error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.Sys_Obj_Status_NULL
    ''' <summary>
    ''' Error text read through ErrorMessage. Fixed messages are assigned to it, and the On Error
    ''' handlers in LoadFromDB, SaveToDB and LoadDataFromDB append ErrorToString() to whatever it
    ''' already holds. ClearData leaves it alone, so a message survives the reset done after a
    ''' failed load.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Primary key of the row, -1 after ClearData. It is filled from DB_GetInsertID on insert. Its
    ''' property setter does not call ChangeObjStatus, so assigning an ID to a fresh object does not
    ''' turn the next save into an update.
    ''' </summary>
    Private lInPreItemID As Integer
    ''' <summary>
    ''' Parent inbound header key. SubChkQty turns any value below 1 into -1 before a save, and
    ''' SubCheckTotal only asks WMSInPreMain to recompute when the key is above 0.
    ''' </summary>
    Private lInPreMainID As Integer
    Private lInPreItemType As Integer
    ''' <summary>
    ''' Item quantity. Together with the unit price, weight and volume, it feeds the derived amount
    ''' and totals. Example: price 2.5 and quantity 40 give an amount of 100 when SubChkQty runs at
    ''' save time.
    ''' </summary>
    Private cInPreItemQty As Decimal
    Private cInPreItemPri As Decimal
    ''' <summary>
    ''' Line amount. SubChkQty overwrites it with price times quantity only when both are positive,
    ''' so with a zero price or quantity the value set by the caller is saved unchanged.
    ''' </summary>
    Private cInPreItemAmount As Decimal
    Private strInPreItemCargoNo As String
    Private strInPreItemCargoName As String
    Private strInPreItemCargoModel As String
    Private strInPreItemDesc As String
    Private strInPreItemNote As String
    Private lInPreItemStatus As Integer
    ''' <summary>
    ''' Linked bill keys, -1 after ClearData. After a successful insert or update, an OrderBillID
    ''' above 0 triggers WMSFunMain.MakeOBLTotalQty and a RailwayID above 0 triggers
    ''' WMSRailway.CheckTotal. HBillID is only stored and read.
    ''' </summary>
    Private lHBillID As Integer
    Private lOrderBillID As Integer
    Private lRailwayID As Integer
    ''' <summary>
    ''' Package dimensions. When length, width and height are all positive, SubChkQty and
    ''' MakeDefFromMaterial replace the unit volume with their product divided by 1000000; for
    ''' example 50, 40 and 30 give 60000 / 1000000 = 0.06.
    ''' </summary>
    Private cInPreItemLength As Decimal
    Private cInPreItemWidth As Decimal
    Private cInPreItemHeight As Decimal
    Private cInPreItemVolumn As Decimal
    ''' <summary>
    ''' Net weight is only copied around. The unit weight in cInPreItemWeight is the value
    ''' multiplied by quantity into cInPreItemTolWt, just as the unit volume is multiplied into
    ''' cInPreItemTolVol.
    ''' </summary>
    Private cInPreItemNetWt As Decimal
    Private cInPreItemWeight As Decimal
    Private cInPreItemTolWt As Decimal
    Private cInPreItemTolVol As Decimal
    ''' <summary>
    ''' Package count of the line. The split, scan and material routines derive it by rounding
    ''' quantity divided by units per package upwards, so 25 units at 10 per package give 3
    ''' packages.
    ''' </summary>
    Private lInPrePackageID As Integer
    Private cInPrePackageQty As Decimal
    ''' <summary>
    ''' Key of the actual inbound line that MakeToInItem creates from this forecast line. A value
    ''' above 0 makes MakeToInItem refuse a second conversion.
    ''' </summary>
    Private lInItemID As Integer
    ''' <summary>
    ''' Units per package. SubChkQty raises zero or negative values to 1 before every insert or
    ''' update, so rows written through SaveToDB carry a divisor of at least 1 for the package
    ''' rounding.
    ''' </summary>
    Private cInPreQtyPerPackage As Decimal
    Private strInPreItemColor As String
    Private strInPreItemCode As String
    Private strInPreItemHSCode As String
    Private strLocationNote As String
    Private strInPreItemStyleNo As String
    Private strInPreItemCodeNo As String
    ''' <summary>
    ''' Seven free match numbers with two match types. MakeSeperate writes the batch into Match1No.
    ''' MakeToInItem compares Match1No, Match3No, Match4No, Match5No and Match1Type, along with
    ''' cargo number, colour and model, to decide whether to merge into an existing inbound line.
    ''' </summary>
    Private strInPreItemMatch1No As String
    Private strInPreItemMatch2No As String
    Private strInPreItemMatch3No As String
    Private strInPreItemMatch4No As String
    Private strInPreItemMatch5No As String
    Private strInPreItemMatch6No As String
    Private strInPreItemMatch7No As String
    Private lInPreItemMatch1Type As Integer
    Private lInPreItemMatch2Type As Integer
    ''' <summary>
    ''' Lock value that is loaded, saved and reset to 0 by ClearData; no routine in this class reads
    ''' it to decide anything.
    ''' </summary>
    Private lPreItemLock As Integer

    ''' <summary>
    ''' ClearData sets this to the current time, so SubPrcProductionDate only derives a production
    ''' date when a caller or a loaded row supplies a value below its cutoff.
    ''' </summary>
    Private dtProductionDate As DateTime

    Private strPackageNo As String
    Private strPackageName As String
    ''' <summary>
    ''' Pieces per pallet. MakeDefFromMaterial takes it from the material, and SubChkQty raises it
    ''' to at least 1 before saving.
    ''' </summary>
    Private cInPrePCSPerPallet As Decimal
    ''' <summary>
    ''' Loading and delivery location codes and destinations. They are stored and reloaded as plain
    ''' text, with no logic attached in this class.
    ''' </summary>
    Private strWMSLoadingProvinceNo As String
    Private strWMSLoadingCityNo As String
    Private strWMSLoadingAreaNo As String
    Private strWMSLoadingDestination As String
    Private strWMSDeliveryProvinceNo As String
    Private strWMSDeliveryCityNo As String
    Private strWMSDeliveryAreaNo As String
    Private strWMSDeliveryDestination As String

    Private strInPreItemPickPersonNo As String
    Private strInPreItemPickTel As String
    Private strInPreItemDeliverPersonNo As String
    Private strInPreItemDeliverTel As String
    ''' <summary>
    ''' Receives the check status passed to MackInPack; otherwise it is only stored.
    ''' </summary>
    Private lInPreInstancyType As Integer
    ''' <summary>
    ''' Pick-up and delivery dates start at the sentinel date written by ClearData. Both SQL
    ''' builders format them with date and time.
    ''' </summary>
    Private dtInPreItemPicDate As Date
    Private dtInPreItemDeliverDate As Date
    Private lGoType As Integer
    ''' <summary>
    ''' The ready quantities are Integer fields, while lInPreItemPlanQty, despite its prefix, is
    ''' Decimal; all three reach the SQL through CStr.
    ''' </summary>
    Private lReadyItemQty As Integer
    Private lInPreItemPlanQty As Decimal

    Private lReadyItemPkgQty As Integer

    ''' <summary>
    ''' Three outbound line keys, each -1 after ClearData and otherwise only stored.
    ''' </summary>
    Private lInPreItemOut1ID As Integer

    Private lInPreItemOut2ID As Integer

    Private lInPreItemOut3ID As Integer

    ''' <summary>
    ''' Expiry date. It starts at the sentinel date from ClearData, which lies below the cutoff in
    ''' SubPrcProductionDate, so a new line may get its expiry derived at save time.
    ''' </summary>
    Private dtExpiryDate As Date

    ''' <summary>
    ''' Express and MT process keys, -1 after ClearData and otherwise only stored.
    ''' </summary>
    Private lExpressID As Integer

    Private lMTProcessID As Integer

    ''' <summary>
    ''' Bill-of-materials key; MakeBom only queries stock when the loaded line has a value above 0.
    ''' </summary>
    Private lBomID As Integer


    ''' <summary>
    ''' 入库破损数量
    ''' </summary>
    Private cInPreItemLossQty As Decimal

    ''' <summary>
    ''' 入库破损重量 
    ''' </summary>
    Private cInPreItemLossWt As Decimal


    ''' <summary>
    ''' 入库钢瓦破损数量 
    ''' </summary>
    Private cInPreItemBrokenQty As Decimal
    '入库实际破损数量

    ''' <summary>
    ''' 入库实际破损数量 
    ''' </summary>
    Private cInPreItemActualLossQty As Decimal
    '入库实际破损重量

    ''' <summary>
    ''' 入库实际破损重量 
    ''' </summary>
    Private cInPreItemActualLossWt As Decimal
    '入库扣重
    ''' <summary>
    ''' 入库扣重 
    ''' </summary>
    Private cInPreCompensationWt As Decimal
    '入库扣重金额
    ''' <summary>
    ''' 入库扣重金额 
    ''' </summary>
    Private cInPreCompensationAmount As Decimal

    ''' <summary>
    ''' A new object goes through ClearData, so it starts in the NULL status with -1 keys and its
    ''' first SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports an open connection. Otherwise it returns False and
    ''' keeps any service already held. The scratch instances created elsewhere in this class ignore
    ''' the result.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Setting this property bypasses ChangeObjStatus. For example, assigning NULL to a loaded
    ''' object makes the next SaveToDB insert a new row instead of updating the old one.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Val As SysConst.SysObjStatusConstants)
            If lObjStatus <> Val Then
                lObjStatus = Val
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the column setters, this one leaves the status alone, so a caller that wants an
    ''' update must load the row rather than just assign the key.
    ''' </summary>
    Public Property InPreItemID() As Integer
        Get
            InPreItemID = lInPreItemID
        End Get
        Set(ByVal Val As Integer)
            lInPreItemID = Val
        End Set
    End Property

    ''' <summary>
    ''' Every column setter below follows this shape: it writes the value and calls ChangeObjStatus
    ''' only when the value differs. Reassigning the same value therefore keeps a loaded object in
    ''' the Load status, and SaveToDB then writes nothing.
    ''' </summary>
    Public Property InPreMainID() As Integer
        Get
            InPreMainID = lInPreMainID
        End Get
        Set(ByVal Val As Integer)
            If lInPreMainID <> Val Then
                lInPreMainID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BomID() As Integer
        Get
            BomID = lBomID
        End Get
        Set(ByVal Val As Integer)
            If lBomID <> Val Then
                lBomID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemType() As Integer
        Get
            InPreItemType = lInPreItemType
        End Get
        Set(ByVal Val As Integer)
            If lInPreItemType <> Val Then
                lInPreItemType = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SubChkQty, MakeSeperate, MakeToInItem and MackInPack all multiply or divide by this
    ''' quantity, so it is the base for amount, total weight, total volume and package count.
    ''' </summary>
    Public Property InPreItemQty() As Decimal
        Get
            InPreItemQty = cInPreItemQty
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemQty <> Val Then
                cInPreItemQty = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemPri() As Decimal
        Get
            InPreItemPri = cInPreItemPri
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemPri <> Val Then
                cInPreItemPri = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemAmount() As Decimal
        Get
            InPreItemAmount = cInPreItemAmount
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemAmount <> Val Then
                cInPreItemAmount = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemCargoNo() As String
        Get
            InPreItemCargoNo = strInPreItemCargoNo
        End Get
        Set(ByVal Val As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them does not mark the object changed; ClearData starts every string at an
            ' empty string.
            If strInPreItemCargoNo <> Val Then
                strInPreItemCargoNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemCargoName() As String
        Get
            InPreItemCargoName = strInPreItemCargoName
        End Get
        Set(ByVal Val As String)
            If strInPreItemCargoName <> Val Then
                strInPreItemCargoName = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemCargoModel() As String
        Get
            InPreItemCargoModel = strInPreItemCargoModel
        End Get
        Set(ByVal Val As String)
            If strInPreItemCargoModel <> Val Then
                strInPreItemCargoModel = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemDesc() As String
        Get
            InPreItemDesc = strInPreItemDesc
        End Get
        Set(ByVal Val As String)
            If strInPreItemDesc <> Val Then
                strInPreItemDesc = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemNote() As String
        Get
            InPreItemNote = strInPreItemNote
        End Get
        Set(ByVal Val As String)
            If strInPreItemNote <> Val Then
                strInPreItemNote = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemStatus() As Integer
        Get
            InPreItemStatus = lInPreItemStatus
        End Get
        Set(ByVal Val As Integer)
            If lInPreItemStatus <> Val Then
                lInPreItemStatus = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Val As Integer)
            If lHBillID <> Val Then
                lHBillID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Val As Integer)
            If lOrderBillID <> Val Then
                lOrderBillID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RailwayID() As Integer
        Get
            RailwayID = lRailwayID
        End Get
        Set(ByVal Val As Integer)
            If lRailwayID <> Val Then
                lRailwayID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemLength() As Decimal
        Get
            InPreItemLength = cInPreItemLength
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemLength <> Val Then
                cInPreItemLength = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemWidth() As Decimal
        Get
            InPreItemWidth = cInPreItemWidth
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemWidth <> Val Then
                cInPreItemWidth = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemHeight() As Decimal
        Get
            InPreItemHeight = cInPreItemHeight
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemHeight <> Val Then
                cInPreItemHeight = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting a volume by hand on a line with positive length, width and height has no lasting
    ''' effect, because SubChkQty recomputes it from the dimensions before each save.
    ''' </summary>
    Public Property InPreItemVolumn() As Decimal
        Get
            InPreItemVolumn = cInPreItemVolumn
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemVolumn <> Val Then
                cInPreItemVolumn = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemNetWt() As Decimal
        Get
            InPreItemNetWt = cInPreItemNetWt
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemNetWt <> Val Then
                cInPreItemNetWt = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemWeight() As Decimal
        Get
            InPreItemWeight = cInPreItemWeight
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemWeight <> Val Then
                cInPreItemWeight = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' At save time, unit weight times quantity replaces the total weight set here whenever both
    ''' are positive; with a zero unit weight the supplied total is kept.
    ''' </summary>
    Public Property InPreItemTolWt() As Decimal
        Get
            InPreItemTolWt = cInPreItemTolWt
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemTolWt <> Val Then
                cInPreItemTolWt = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemTolVol() As Decimal
        Get
            InPreItemTolVol = cInPreItemTolVol
        End Get
        Set(ByVal Val As Decimal)
            If cInPreItemTolVol <> Val Then
                cInPreItemTolVol = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPrePackageID() As Integer
        Get
            InPrePackageID = lInPrePackageID
        End Get
        Set(ByVal Val As Integer)
            If lInPrePackageID <> Val Then
                lInPrePackageID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeSeperate and MackInPack overwrite this with the rounded-up package count; SubChkQty does
    ''' not touch it.
    ''' </summary>
    Public Property InPrePackageQty() As Decimal
        Get
            InPrePackageQty = cInPrePackageQty
        End Get
        Set(ByVal Val As Decimal)
            If cInPrePackageQty <> Val Then
                cInPrePackageQty = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set(ByVal Val As Integer)
            If lInItemID <> Val Then
                lInItemID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreQtyPerPackage() As Decimal
        Get
            InPreQtyPerPackage = cInPreQtyPerPackage
        End Get
        Set(ByVal Val As Decimal)
            If cInPreQtyPerPackage <> Val Then
                cInPreQtyPerPackage = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemColor() As String
        Get
            InPreItemColor = strInPreItemColor
        End Get
        Set(ByVal Val As String)
            If strInPreItemColor <> Val Then
                strInPreItemColor = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCode() As String
        Get
            InPreItemCode = strInPreItemCode
        End Get
        Set(ByVal Val As String)
            If strInPreItemCode <> Val Then
                strInPreItemCode = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemHSCode() As String
        Get
            InPreItemHSCode = strInPreItemHSCode
        End Get
        Set(ByVal Val As String)
            If strInPreItemHSCode <> Val Then
                strInPreItemHSCode = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationNote() As String
        Get
            LocationNote = strLocationNote
        End Get
        Set(ByVal Val As String)
            If strLocationNote <> Val Then
                strLocationNote = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemStyleNo() As String
        Get
            InPreItemStyleNo = strInPreItemStyleNo
        End Get
        Set(ByVal Val As String)
            If strInPreItemStyleNo <> Val Then
                strInPreItemStyleNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreItemLock() As Integer
        Get
            PreItemLock = lPreItemLock
        End Get
        Set(ByVal Val As Integer)
            If lPreItemLock <> Val Then
                lPreItemLock = Val
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InPreItemCodeNo() As String
        Get
            InPreItemCodeNo = strInPreItemCodeNo
        End Get
        Set(ByVal Val As String)
            If strInPreItemCodeNo <> Val Then
                strInPreItemCodeNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The date setters compare full date and time values with &lt;&gt;, so a different time on the
    ''' same day still marks the object changed.
    ''' </summary>
    Public Property ProductionDate() As DateTime
        Get
            ProductionDate = dtProductionDate
        End Get
        Set(ByVal Val As DateTime)
            If dtProductionDate <> Val Then
                dtProductionDate = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Val As String)
            If strPackageNo <> Val Then
                strPackageNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackageName() As String
        Get
            PackageName = strPackageName
        End Get
        Set(ByVal Val As String)
            If strPackageName <> Val Then
                strPackageName = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPrePCSPerPallet() As Decimal
        Get
            InPrePCSPerPallet = cInPrePCSPerPallet
        End Get
        Set(ByVal Val As Decimal)
            If cInPrePCSPerPallet <> Val Then
                cInPrePCSPerPallet = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingProvinceNo() As String
        Get
            WMSLoadingProvinceNo = strWMSLoadingProvinceNo
        End Get
        Set(ByVal Val As String)
            If strWMSLoadingProvinceNo <> Val Then
                strWMSLoadingProvinceNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingCityNo() As String
        Get
            WMSLoadingCityNo = strWMSLoadingCityNo
        End Get
        Set(ByVal Val As String)
            If strWMSLoadingCityNo <> Val Then
                strWMSLoadingCityNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingAreaNo() As String
        Get
            WMSLoadingAreaNo = strWMSLoadingAreaNo
        End Get
        Set(ByVal Val As String)
            If strWMSLoadingAreaNo <> Val Then
                strWMSLoadingAreaNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingDestination() As String
        Get
            WMSLoadingDestination = strWMSLoadingDestination
        End Get
        Set(ByVal Val As String)
            If strWMSLoadingDestination <> Val Then
                strWMSLoadingDestination = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryProvinceNo() As String
        Get
            WMSDeliveryProvinceNo = strWMSDeliveryProvinceNo
        End Get
        Set(ByVal Val As String)
            If strWMSDeliveryProvinceNo <> Val Then
                strWMSDeliveryProvinceNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryCityNo() As String
        Get
            WMSDeliveryCityNo = strWMSDeliveryCityNo
        End Get
        Set(ByVal Val As String)
            If strWMSDeliveryCityNo <> Val Then
                strWMSDeliveryCityNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryAreaNo() As String
        Get
            WMSDeliveryAreaNo = strWMSDeliveryAreaNo
        End Get
        Set(ByVal Val As String)
            If strWMSDeliveryAreaNo <> Val Then
                strWMSDeliveryAreaNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryDestination() As String
        Get
            WMSDeliveryDestination = strWMSDeliveryDestination
        End Get
        Set(ByVal Val As String)
            If strWMSDeliveryDestination <> Val Then
                strWMSDeliveryDestination = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemPickPersonNo() As String
        Get
            InPreItemPickPersonNo = strInPreItemPickPersonNo
        End Get
        Set(ByVal Val As String)
            If strInPreItemPickPersonNo <> Val Then
                strInPreItemPickPersonNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPickTel() As String
        Get
            InPreItemPickTel = strInPreItemPickTel
        End Get
        Set(ByVal Val As String)
            If strInPreItemPickTel <> Val Then
                strInPreItemPickTel = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverPersonNo() As String
        Get
            InPreItemDeliverPersonNo = strInPreItemDeliverPersonNo
        End Get
        Set(ByVal Val As String)
            If strInPreItemDeliverPersonNo <> Val Then
                strInPreItemDeliverPersonNo = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverTel() As String
        Get
            InPreItemDeliverTel = strInPreItemDeliverTel
        End Get
        Set(ByVal Val As String)
            If strInPreItemDeliverTel <> Val Then
                strInPreItemDeliverTel = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreInstancyType() As Integer
        Get
            InPreInstancyType = lInPreInstancyType
        End Get
        Set(ByVal Val As Integer)
            If lInPreInstancyType <> Val Then
                lInPreInstancyType = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPicDate() As DateTime
        Get
            InPreItemPicDate = dtInPreItemPicDate
        End Get
        Set(ByVal Val As DateTime)
            If dtInPreItemPicDate <> Val Then
                dtInPreItemPicDate = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverDate() As DateTime
        Get
            InPreItemDeliverDate = dtInPreItemDeliverDate
        End Get
        Set(ByVal Val As DateTime)
            If dtInPreItemDeliverDate <> Val Then
                dtInPreItemDeliverDate = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property GoType() As Integer
        Get
            GoType = lGoType
        End Get
        Set(ByVal Val As Integer)
            If lGoType <> Val Then
                lGoType = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadyItemQty() As Integer
        Get
            ReadyItemQty = lReadyItemQty
        End Get
        Set(ByVal Val As Integer)
            If lReadyItemQty <> Val Then
                lReadyItemQty = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backed by the Decimal field lInPreItemPlanQty, so fractional plan quantities are kept even
    ''' though the ready quantities beside it are Integer.
    ''' </summary>
    Public Property InPreItemPlanQty() As Decimal
        Get
            InPreItemPlanQty = lInPreItemPlanQty
        End Get
        Set(ByVal Val As Decimal)
            If lInPreItemPlanQty <> Val Then
                lInPreItemPlanQty = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReadyItemPkgQty() As Integer
        Get
            ReadyItemPkgQty = lReadyItemPkgQty
        End Get
        Set(ByVal Val As Integer)
            If lReadyItemPkgQty <> Val Then
                lReadyItemPkgQty = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemOut1ID() As Integer
        Get
            InPreItemOut1ID = lInPreItemOut1ID
        End Get
        Set(ByVal Val As Integer)
            If lInPreItemOut1ID <> Val Then
                lInPreItemOut1ID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemOut2ID() As Integer
        Get
            InPreItemOut2ID = lInPreItemOut2ID
        End Get
        Set(ByVal Val As Integer)
            If lInPreItemOut2ID <> Val Then
                lInPreItemOut2ID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemOut3ID() As Integer
        Get
            InPreItemOut3ID = lInPreItemOut3ID
        End Get
        Set(ByVal Val As Integer)
            If lInPreItemOut3ID <> Val Then
                lInPreItemOut3ID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpiryDate() As DateTime
        Get
            ExpiryDate = dtExpiryDate
        End Get
        Set(ByVal Val As DateTime)
            If dtExpiryDate <> Val Then
                dtExpiryDate = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressID() As Integer
        Get
            ExpressID = lExpressID
        End Get
        Set(ByVal Val As Integer)
            If lExpressID <> Val Then
                lExpressID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTProcessID() As Integer
        Get
            MTProcessID = lMTProcessID
        End Get
        Set(ByVal Val As Integer)
            If lMTProcessID <> Val Then
                lMTProcessID = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemMatch1No() As String
        Get
            InPreItemMatch1No = strInPreItemMatch1No
        End Get
        Set(ByVal Val As String)
            If strInPreItemMatch1No <> Val Then
                strInPreItemMatch1No = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch2No() As String
        Get
            InPreItemMatch2No = strInPreItemMatch2No
        End Get
        Set(ByVal Val As String)
            If strInPreItemMatch2No <> Val Then
                strInPreItemMatch2No = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch3No() As String
        Get
            InPreItemMatch3No = strInPreItemMatch3No
        End Get
        Set(ByVal Val As String)
            If strInPreItemMatch3No <> Val Then
                strInPreItemMatch3No = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch4No() As String
        Get
            InPreItemMatch4No = strInPreItemMatch4No
        End Get
        Set(ByVal Val As String)
            If strInPreItemMatch4No <> Val Then
                strInPreItemMatch4No = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch5No() As String
        Get
            InPreItemMatch5No = strInPreItemMatch5No
        End Get
        Set(ByVal Val As String)
            If strInPreItemMatch5No <> Val Then
                strInPreItemMatch5No = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch6No() As String
        Get
            InPreItemMatch6No = strInPreItemMatch6No
        End Get
        Set(ByVal Val As String)
            If strInPreItemMatch6No <> Val Then
                strInPreItemMatch6No = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch7No() As String
        Get
            InPreItemMatch7No = strInPreItemMatch7No
        End Get
        Set(ByVal Val As String)
            If strInPreItemMatch7No <> Val Then
                strInPreItemMatch7No = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemMatch1Type() As Integer
        Get
            InPreItemMatch1Type = lInPreItemMatch1Type
        End Get
        Set(ByVal Val As Integer)
            If lInPreItemMatch1Type <> Val Then
                lInPreItemMatch1Type = Val
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch2Type() As Integer
        Get
            InPreItemMatch2Type = lInPreItemMatch2Type
        End Get
        Set(ByVal Val As Integer)
            If lInPreItemMatch2Type <> Val Then
                lInPreItemMatch2Type = Val
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    '''  入库破损数量 
    ''' </summary>
    Public Property InPreItemLossQty() As Decimal
        Get
            ' MakeToInItem adds this loss quantity to the inbound line. It then subtracts it,
            ' together with InPreItemActualLossQty, from the inbound quantity.
            InPreItemLossQty = cInPreItemLossQty
        End Get

        Set(value As Decimal)
            If cInPreItemLossQty <> value Then
                cInPreItemLossQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入库破损重量
    ''' </summary>
    Public Property InPreItemLossWt() As Decimal
        Get
            ' MakeToInItem carries loss and compensation weights and amounts over to the inbound
            ' line, summing them when merging, without subtracting them from anything.
            InPreItemLossWt = cInPreItemLossWt
        End Get

        Set(value As Decimal)
            If cInPreItemLossWt <> value Then
                cInPreItemLossWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入库钢瓦破损量 
    ''' </summary>
    Public Property InPreItemBrokenQty() As Decimal
        Get
            InPreItemBrokenQty = cInPreItemBrokenQty
        End Get

        Set(value As Decimal)
            If cInPreItemBrokenQty <> value Then
                cInPreItemBrokenQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入库实际破损数量
    ''' </summary>
    Public Property InPreItemActualLossQty() As Decimal
        Get
            InPreItemActualLossQty = cInPreItemActualLossQty
        End Get

        Set(value As Decimal)
            If cInPreItemActualLossQty <> value Then
                cInPreItemActualLossQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入库实际破损重量
    ''' </summary>
    Public Property InPreItemActualLossWt() As Decimal
        Get
            InPreItemActualLossWt = cInPreItemActualLossWt
        End Get

        Set(value As Decimal)
            If cInPreItemActualLossWt <> value Then
                cInPreItemActualLossWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入库扣重
    ''' </summary>
    Public Property InPreCompensationWt() As Decimal
        Get
            InPreCompensationWt = cInPreCompensationWt
        End Get

        Set(value As Decimal)
            If cInPreCompensationWt <> value Then
                cInPreCompensationWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 入库扣重金额 
    ''' </summary>
    Public Property InPreCompensationAmount() As Decimal
        Get
            InPreCompensationAmount = cInPreCompensationAmount
        End Get

        Set(value As Decimal)
            If cInPreCompensationAmount <> value Then
                cInPreCompensationAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads a row into this object. With no argument the current InPreItemID is used. If that is
    ''' also negative, as after ClearData, it returns False at once without touching the fields. A
    ''' key of 0 passes the check and is looked up.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A runtime error, a missing connection or a missing row jumps to L1, which clears the
        ' object, so a load that reaches L1 leaves a blank object instead of the old values.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lInPreItemID
        End If
        If lKey < 0 Then Return False

        Dim bResult As Boolean = False

        ' The connection is checked before reading; without one the message is set and the object
        ' is cleared through L1.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills every column field but not the key, so the key is stored here
            ' only after the read succeeds.
            If LoadDataFromDB(lKey) Then
                lInPreItemID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status is set directly because LoadDataFromDB wrote the private fields without going
        ' through the setters; the object now counts as matching the stored row.
        lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_Load
        '或者直接设置lObjStatus = 1
        '但是要满足一定的要求：
        '  1: 所有的属性变量在对象的非Load状态下不能直接在外部赋值
        '  2：必须使用设置属性来赋值，这样对象的状态才会自动改变
        '这个要求来自业务逻辑，数据库层没有这个限制。

        Return bResult
' ClearData resets fields and status but not strErrorMsg, so the message set above survives and
' ErrorToString() is appended to it.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a row and then detaches it: the key becomes -1 and the status NULL, so a following
    ''' SaveToDB inserts a new row with the same column values. Example: CopyFromDB(15) on a fresh
    ''' object followed by SaveToDB creates a duplicate of row 15 under a new key. After a failed
    ''' load, LoadFromDB leaves the object cleared.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key falls back to the current key; if that is also negative, nothing is
        ' loaded.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lInPreItemID And lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_Load Then
            ' When the requested row is already loaded, nothing is reread: in-memory edits are
            ' kept. As on the reload path, the ID is dropped and the status drops to NULL.
            lInPreItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_NULL
            Return True
        Else
            If LoadFromDB(lKey) Then
                lInPreItemID = -1
                lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_NULL
                Return True
            Else
                Return False
            End If
        End If
    End Function


    ''' <summary>
    ''' Writes the object according to its status and returns True on success, including the Load
    ''' case where nothing is written. After an insert or update, it refreshes the parent header,
    ''' order bill and railway totals, in that order, from the values now held in this object.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bResult As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            ' The status chooses the statement; the normalising helpers run only on the two paths
            ' that write.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Sys_Obj_Status_NULL
                    ' Both helpers change fields that GetInsertSQL then reads, so they must run
                    ' before the SQL string is built.
                    SubChkQty()
                    SubPrcProductionDate()
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key. A value not above 0
                    ' counts as a failed insert: the status stays NULL, and a retry attempts the
                    ' insert again.
                    lInPreItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInPreItemID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_Load
                        bResult = True
                        ' Totals are refreshed only after the row exists, so the recalculation
                        ' includes it; only the header and order bill currently held in the fields
                        ' are refreshed.
                        SubCheckTotal(lInPreMainID, lOrderBillID)
                        If lRailwayID > 0 Then
                            ' A scratch WMSRailway is created on the same service for each save
                            ' that has a railway key.
                            Dim oRailway As New WMSRailway
                            oRailway.SetService(G_objService)
                            oRailway.CheckTotal(lRailwayID)
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Sys_Obj_Status_Changed
                    SubChkQty()
                    SubPrcProductionDate()
                    ' The update rewrites every column keyed on the current InPreItemID, so any
                    ' column the caller did not touch is written back with its loaded value.
                    strSQL = GetUpdateSQL()
                    ' Only when DB_ExecUpdateSQL reports success does the object return to Load
                    ' and the totals get refreshed.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_Load
                        bResult = True

                        SubCheckTotal(lInPreMainID, lOrderBillID)
                        If lRailwayID > 0 Then
                            Dim oRailway As New WMSRailway
                            oRailway.SetService(G_objService)
                            oRailway.CheckTotal(lRailwayID)
                        End If
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A loaded, unchanged object is reported as saved without any database call or
                ' total refresh.
                Case SysConst.SysObjStatusConstants.Sys_Obj_Status_Load
                    bResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bResult
' Unlike LoadFromDB, this handler keeps the fields and the status, so the caller's edits are still
' there for another attempt.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the column fields from the row with the given key and returns whether it was found. It
    ''' sets neither InPreItemID nor the status, leaving that to callers. MakeToInItem calls it
    ''' directly on a scratch instance, which therefore stays in the NULL status.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim bResult As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        ' The key is an Integer concatenated into the SQL, so it needs no quoting.
        strSQL = "Select * From WMSInPreItem Where InPreItemID = " & lKey
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' A missing row returns False after closing the recordset. No message is written, so
        ' callers supply their own.
        If rsTemp.EOF Then
            bResult = False
            LoadDataFromDB = bResult
            rsTemp.Close()
            Exit Function
        Else
            bResult = True
        End If

        ' Fields are assigned directly, bypassing the setters, so reading a row does not change
        ' the status. Numbers go through SB_MyVal, text through SB_MyTrim and dates through
        ' DB_MyDate. A new column needs matching lines here, in both SQL builders, in ClearData
        ' and in a property.
        lInPreMainID = G_objService.SB_MyVal(rsTemp.Fields("InPreMainID").Value)
        lBomID = G_objService.SB_MyVal(rsTemp.Fields("BomID").Value)
        lInPreItemType = G_objService.SB_MyVal(rsTemp.Fields("InPreItemType").Value)
        cInPreItemQty = G_objService.SB_MyVal(rsTemp.Fields("InPreItemQty").Value)
        cInPreItemPri = G_objService.SB_MyVal(rsTemp.Fields("InPreItemPri").Value)
        cInPreItemAmount = G_objService.SB_MyVal(rsTemp.Fields("InPreItemAmount").Value)
        strInPreItemCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCargoNo").Value)
        strInPreItemCargoName = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCargoName").Value)
        strInPreItemCargoModel = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCargoModel").Value)
        strInPreItemDesc = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemDesc").Value)
        strInPreItemNote = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemNote").Value)
        lInPreItemStatus = G_objService.SB_MyVal(rsTemp.Fields("InPreItemStatus").Value)
        lHBillID = G_objService.SB_MyVal(rsTemp.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
        lRailwayID = G_objService.SB_MyVal(rsTemp.Fields("RailwayID").Value)
        cInPreItemLength = G_objService.SB_MyVal(rsTemp.Fields("InPreItemLength").Value)
        cInPreItemWidth = G_objService.SB_MyVal(rsTemp.Fields("InPreItemWidth").Value)
        cInPreItemHeight = G_objService.SB_MyVal(rsTemp.Fields("InPreItemHeight").Value)
        cInPreItemVolumn = G_objService.SB_MyVal(rsTemp.Fields("InPreItemVolumn").Value)
        cInPreItemNetWt = G_objService.SB_MyVal(rsTemp.Fields("InPreItemNetWt").Value)
        cInPreItemWeight = G_objService.SB_MyVal(rsTemp.Fields("InPreItemWeight").Value)
        cInPreItemTolWt = G_objService.SB_MyVal(rsTemp.Fields("InPreItemTolWt").Value)
        cInPreItemTolVol = G_objService.SB_MyVal(rsTemp.Fields("InPreItemTolVol").Value)
        lInPrePackageID = G_objService.SB_MyVal(rsTemp.Fields("InPrePackageID").Value)
        cInPrePackageQty = G_objService.SB_MyVal(rsTemp.Fields("InPrePackageQty").Value)
        lInItemID = G_objService.SB_MyVal(rsTemp.Fields("InItemID").Value)
        cInPreQtyPerPackage = G_objService.SB_MyVal(rsTemp.Fields("InPreQtyPerPackage").Value)
        strInPreItemColor = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemColor").Value)
        strInPreItemCode = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCode").Value)
        strInPreItemHSCode = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemHSCode").Value)
        strLocationNote = G_objService.SB_MyTrim(rsTemp.Fields("LocationNote").Value)
        strInPreItemStyleNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemStyleNo").Value)
        strInPreItemCodeNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCodeNo").Value)
        strInPreItemMatch1No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch1No").Value)
        strInPreItemMatch2No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch2No").Value)
        strInPreItemMatch3No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch3No").Value)
        strInPreItemMatch4No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch4No").Value)
        strInPreItemMatch5No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch5No").Value)
        strInPreItemMatch6No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch6No").Value)
        strInPreItemMatch7No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch7No").Value)
        lInPreItemMatch1Type = G_objService.SB_MyVal(rsTemp.Fields("InPreItemMatch1Type").Value)
        lInPreItemMatch2Type = G_objService.SB_MyVal(rsTemp.Fields("InPreItemMatch2Type").Value)

        ''' 已添加
        cInPreItemLossQty = G_objService.SB_MyVal(rsTemp.Fields("InPreItemLossQty").Value)
        cInPreItemLossWt = G_objService.SB_MyVal(rsTemp.Fields("InPreItemLossWt").Value)
        cInPreItemBrokenQty = G_objService.SB_MyVal(rsTemp.Fields("InPreItemBrokenQty").Value)
        cInPreItemActualLossQty = G_objService.SB_MyVal(rsTemp.Fields("InPreItemActualLossQty").Value)
        cInPreItemActualLossWt = G_objService.SB_MyVal(rsTemp.Fields("InPreItemActualLossWt").Value)
        cInPreCompensationWt = G_objService.SB_MyVal(rsTemp.Fields("InPreCompensationWt").Value)
        cInPreCompensationAmount = G_objService.SB_MyVal(rsTemp.Fields("InPreCompensationAmount").Value)


        lPreItemLock = G_objService.SB_MyVal(rsTemp.Fields("PreItemLock").Value)
        dtProductionDate = G_objService.DB_MyDate(rsTemp.Fields("ProductionDate").Value)
        strPackageNo = G_objService.SB_MyTrim(rsTemp.Fields("PackageNo").Value)
        strPackageName = G_objService.SB_MyTrim(rsTemp.Fields("PackageName").Value)
        cInPrePCSPerPallet = G_objService.SB_MyVal(rsTemp.Fields("InPrePCSPerPallet").Value)
        strWMSLoadingProvinceNo = G_objService.SB_MyTrim(rsTemp.Fields("WMSLoadingProvinceNo").Value)
        strWMSLoadingCityNo = G_objService.SB_MyTrim(rsTemp.Fields("WMSLoadingCityNo").Value)
        strWMSLoadingAreaNo = G_objService.SB_MyTrim(rsTemp.Fields("WMSLoadingAreaNo").Value)
        strWMSLoadingDestination = G_objService.SB_MyTrim(rsTemp.Fields("WMSLoadingDestination").Value)
        strWMSDeliveryProvinceNo = G_objService.SB_MyTrim(rsTemp.Fields("WMSDeliveryProvinceNo").Value)
        strWMSDeliveryCityNo = G_objService.SB_MyTrim(rsTemp.Fields("WMSDeliveryCityNo").Value)
        strWMSDeliveryAreaNo = G_objService.SB_MyTrim(rsTemp.Fields("WMSDeliveryAreaNo").Value)
        strWMSDeliveryDestination = G_objService.SB_MyTrim(rsTemp.Fields("WMSDeliveryDestination").Value)
        strInPreItemPickPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemPickPersonNo").Value)
        strInPreItemPickTel = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemPickTel").Value)
        strInPreItemDeliverPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemDeliverPersonNo").Value)
        strInPreItemDeliverTel = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemDeliverTel").Value)
        lInPreInstancyType = G_objService.SB_MyVal(rsTemp.Fields("InPreInstancyType").Value)
        dtInPreItemPicDate = G_objService.DB_MyDate(rsTemp.Fields("InPreItemPicDate").Value)
        dtInPreItemDeliverDate = G_objService.DB_MyDate(rsTemp.Fields("InPreItemDeliverDate").Value)
        lGoType = G_objService.SB_MyVal(rsTemp.Fields("GoType").Value)
        lReadyItemQty = G_objService.SB_MyVal(rsTemp.Fields("ReadyItemQty").Value)
        lInPreItemPlanQty = G_objService.SB_MyVal(rsTemp.Fields("InPreItemPlanQty").Value)
        lReadyItemPkgQty = G_objService.SB_MyVal(rsTemp.Fields("ReadyItemPkgQty").Value)
        lInPreItemOut1ID = G_objService.SB_MyVal(rsTemp.Fields("InPreItemOut1ID").Value)
        lInPreItemOut2ID = G_objService.SB_MyVal(rsTemp.Fields("InPreItemOut2ID").Value)
        lInPreItemOut3ID = G_objService.SB_MyVal(rsTemp.Fields("InPreItemOut3ID").Value)
        dtExpiryDate = G_objService.DB_MyDate(rsTemp.Fields("ExpiryDate").Value)
        lExpressID = G_objService.SB_MyVal(rsTemp.Fields("ExpressID").Value)
        lMTProcessID = G_objService.SB_MyVal(rsTemp.Fields("MTProcessID").Value)
        ' On the success path the recordset is closed before returning; the handler below closes
        ' it only when it is still open.
        rsTemp.Close()
        LoadDataFromDB = bResult
        Exit Function
L0:
        ' rsTemp may be Nothing if the select itself raised the error, hence the check before
        ' Close.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Builds an UPDATE that writes every column except the key, in the same order as
    ''' LoadDataFromDB reads them. Text passes through SB_FormatSQLString inside single quotes,
    ''' numbers through CStr, and dates through Format with date and time. Being Friend, it is
    ''' visible only inside the same assembly.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSInPreItem Set "
        strSQL = strSQL & "InPreMainID=" & CStr(lInPreMainID) & ","
        strSQL = strSQL & "BomID=" & CStr(lBomID) & ","
        strSQL = strSQL & "InPreItemType=" & CStr(lInPreItemType) & ","
        strSQL = strSQL & "InPreItemQty=" & CStr(cInPreItemQty) & ","
        strSQL = strSQL & "InPreItemPri=" & CStr(cInPreItemPri) & ","
        strSQL = strSQL & "InPreItemAmount=" & CStr(cInPreItemAmount) & ","
        strSQL = strSQL & "InPreItemCargoNo='" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "InPreItemCargoName='" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "',"
        strSQL = strSQL & "InPreItemCargoModel='" & G_objService.SB_FormatSQLString(strInPreItemCargoModel) & "',"
        strSQL = strSQL & "InPreItemDesc='" & G_objService.SB_FormatSQLString(strInPreItemDesc) & "',"
        strSQL = strSQL & "InPreItemNote='" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & "InPreItemStatus=" & CStr(lInPreItemStatus) & ","
        strSQL = strSQL & "HBillID=" & CStr(lHBillID) & ","
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "RailwayID=" & CStr(lRailwayID) & ","
        strSQL = strSQL & "InPreItemLength=" & CStr(cInPreItemLength) & ","
        strSQL = strSQL & "InPreItemWidth=" & CStr(cInPreItemWidth) & ","
        strSQL = strSQL & "InPreItemHeight=" & CStr(cInPreItemHeight) & ","
        strSQL = strSQL & "InPreItemVolumn=" & CStr(cInPreItemVolumn) & ","
        strSQL = strSQL & "InPreItemNetWt=" & CStr(cInPreItemNetWt) & ","
        strSQL = strSQL & "InPreItemWeight=" & CStr(cInPreItemWeight) & ","
        strSQL = strSQL & "InPreItemTolWt=" & CStr(cInPreItemTolWt) & ","
        strSQL = strSQL & "InPreItemTolVol=" & CStr(cInPreItemTolVol) & ","
        strSQL = strSQL & "InPrePackageID=" & CStr(lInPrePackageID) & ","
        strSQL = strSQL & "InPrePackageQty=" & CStr(cInPrePackageQty) & ","
        strSQL = strSQL & "InItemID=" & CStr(lInItemID) & ","
        strSQL = strSQL & "InPreQtyPerPackage=" & CStr(cInPreQtyPerPackage) & ","
        strSQL = strSQL & "InPreItemColor='" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSQL = strSQL & "InPreItemCode='" & G_objService.SB_FormatSQLString(strInPreItemCode) & "',"
        strSQL = strSQL & "InPreItemHSCode='" & G_objService.SB_FormatSQLString(strInPreItemHSCode) & "',"
        strSQL = strSQL & "LocationNote='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSQL = strSQL & "InPreItemStyleNo='" & G_objService.SB_FormatSQLString(strInPreItemStyleNo) & "',"

        strSQL = strSQL & "InPreItemCodeNo='" & G_objService.SB_FormatSQLString(strInPreItemCodeNo) & "',"
        strSQL = strSQL & "InPreItemMatch1No='" & G_objService.SB_FormatSQLString(strInPreItemMatch1No) & "',"
        strSQL = strSQL & "InPreItemMatch2No='" & G_objService.SB_FormatSQLString(strInPreItemMatch2No) & "',"
        strSQL = strSQL & "InPreItemMatch3No='" & G_objService.SB_FormatSQLString(strInPreItemMatch3No) & "',"
        strSQL = strSQL & "InPreItemMatch4No='" & G_objService.SB_FormatSQLString(strInPreItemMatch4No) & "',"
        strSQL = strSQL & "InPreItemMatch5No='" & G_objService.SB_FormatSQLString(strInPreItemMatch5No) & "',"
        strSQL = strSQL & "InPreItemMatch6No='" & G_objService.SB_FormatSQLString(strInPreItemMatch6No) & "',"
        strSQL = strSQL & "InPreItemMatch7No='" & G_objService.SB_FormatSQLString(strInPreItemMatch7No) & "',"

        strSQL = strSQL & "InPreItemMatch1Type=" & CStr(lInPreItemMatch1Type) & ","
        strSQL = strSQL & "InPreItemMatch2Type=" & CStr(lInPreItemMatch2Type) & ","

        ' 已添加
        strSQL = strSQL & "InPreItemLossQty=" & CStr(cInPreItemLossQty) & ","
        strSQL = strSQL & "InPreItemLossWt=" & CStr(cInPreItemLossWt) & ","
        strSQL = strSQL & "InPreItemBrokenQty=" & CStr(cInPreItemBrokenQty) & ","
        strSQL = strSQL & "InPreItemActualLossQty=" & CStr(cInPreItemActualLossQty) & ","
        strSQL = strSQL & "InPreItemActualLossWt=" & CStr(cInPreItemActualLossWt) & ","
        strSQL = strSQL & "InPreCompensationWt=" & CStr(cInPreCompensationWt) & ","
        strSQL = strSQL & "InPreCompensationAmount=" & CStr(cInPreCompensationAmount) & ","


        strSQL = strSQL & "PreItemLock=" & CStr(lPreItemLock) & ","
        ' Dates keep their time part; the sentinel dates from ClearData are written out as they
        ' are.
        strSQL = strSQL & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "InPrePCSPerPallet=" & CStr(cInPrePCSPerPallet) & ","
        strSQL = strSQL & "WMSLoadingProvinceNo='" & G_objService.SB_FormatSQLString(strWMSLoadingProvinceNo) & "',"
        strSQL = strSQL & "WMSLoadingCityNo='" & G_objService.SB_FormatSQLString(strWMSLoadingCityNo) & "',"
        strSQL = strSQL & "WMSLoadingAreaNo='" & G_objService.SB_FormatSQLString(strWMSLoadingAreaNo) & "',"
        strSQL = strSQL & "WMSLoadingDestination='" & G_objService.SB_FormatSQLString(strWMSLoadingDestination) & "',"
        strSQL = strSQL & "WMSDeliveryProvinceNo='" & G_objService.SB_FormatSQLString(strWMSDeliveryProvinceNo) & "',"
        strSQL = strSQL & "WMSDeliveryCityNo='" & G_objService.SB_FormatSQLString(strWMSDeliveryCityNo) & "',"
        strSQL = strSQL & "WMSDeliveryAreaNo='" & G_objService.SB_FormatSQLString(strWMSDeliveryAreaNo) & "',"
        strSQL = strSQL & "WMSDeliveryDestination='" & G_objService.SB_FormatSQLString(strWMSDeliveryDestination) & "',"
        strSQL = strSQL & "InPreItemPickPersonNo='" & G_objService.SB_FormatSQLString(strInPreItemPickPersonNo) & "',"
        strSQL = strSQL & "InPreItemPickTel='" & G_objService.SB_FormatSQLString(strInPreItemPickTel) & "',"
        strSQL = strSQL & "InPreItemDeliverPersonNo='" & G_objService.SB_FormatSQLString(strInPreItemDeliverPersonNo) & "',"
        strSQL = strSQL & "InPreItemDeliverTel='" & G_objService.SB_FormatSQLString(strInPreItemDeliverTel) & "',"
        strSQL = strSQL & "InPreInstancyType=" & CStr(lInPreInstancyType) & ","
        strSQL = strSQL & "InPreItemPicDate='" & Format(dtInPreItemPicDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InPreItemDeliverDate='" & Format(dtInPreItemDeliverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GoType=" & CStr(lGoType) & ","
        strSQL = strSQL & "ReadyItemQty=" & CStr(lReadyItemQty) & ","
        strSQL = strSQL & "InPreItemPlanQty=" & CStr(lInPreItemPlanQty) & ","
        strSQL = strSQL & "ReadyItemPkgQty=" & CStr(lReadyItemPkgQty) & ","
        strSQL = strSQL & "InPreItemOut1ID=" & CStr(lInPreItemOut1ID) & ","
        strSQL = strSQL & "InPreItemOut2ID=" & CStr(lInPreItemOut2ID) & ","
        strSQL = strSQL & "InPreItemOut3ID=" & CStr(lInPreItemOut3ID) & ","
        strSQL = strSQL & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpressID=" & CStr(lExpressID) & ","
        ' The last column has no trailing comma, so a new column must go before this line or the
        ' comma must move.
        strSQL = strSQL & "MTProcessID=" & CStr(lMTProcessID) & ""
        ' The WHERE clause uses the current key. That is why SaveToDB reaches this builder only
        ' for a Changed object, a status ChangeObjStatus gives only to a loaded one.
        strSQL = strSQL & " Where InPreItemID=" & CStr(lInPreItemID)
        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' Builds the INSERT for a new row without the key column, whose value comes back through
    ''' DB_GetInsertID. The column list and the value list are positional: InItemID sits second in
    ''' both here, unlike its place in the UPDATE. Any new column must go into both lists at the
    ''' same position.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into WMSInPreItem ("
        strSQL = strSQL & "InPreMainID,"
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "BomID,"
        strSQL = strSQL & "InPreItemType,"
        strSQL = strSQL & "InPreItemQty,"
        strSQL = strSQL & "InPreItemPri,"
        strSQL = strSQL & "InPreItemAmount,"
        strSQL = strSQL & "InPreItemCargoNo,"
        strSQL = strSQL & "InPreItemCargoName,"
        strSQL = strSQL & "InPreItemCargoModel,"
        strSQL = strSQL & "InPreItemDesc,"
        strSQL = strSQL & "InPreItemNote,"
        strSQL = strSQL & "InPreItemStatus,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "RailwayID,"
        strSQL = strSQL & "InPreItemLength,"
        strSQL = strSQL & "InPreItemWidth,"
        strSQL = strSQL & "InPreItemHeight,"
        strSQL = strSQL & "InPreItemVolumn,"
        strSQL = strSQL & "InPreItemNetWt,"
        strSQL = strSQL & "InPreItemWeight,"
        strSQL = strSQL & "InPreItemTolWt,"
        strSQL = strSQL & "InPreItemTolVol,"
        strSQL = strSQL & "InPrePackageID,"
        strSQL = strSQL & "InPrePackageQty,"
        strSQL = strSQL & "InPreQtyPerPackage,"
        strSQL = strSQL & "InPreItemColor,"
        strSQL = strSQL & "InPreItemCode,"
        strSQL = strSQL & "InPreItemHSCode,"
        strSQL = strSQL & "LocationNote,"
        strSQL = strSQL & "InPreItemStyleNo,"

        strSQL = strSQL & "InPreItemCodeNo,"
        strSQL = strSQL & "InPreItemMatch1No,"
        strSQL = strSQL & "InPreItemMatch2No,"
        strSQL = strSQL & "InPreItemMatch3No,"
        strSQL = strSQL & "InPreItemMatch4No,"
        strSQL = strSQL & "InPreItemMatch5No,"
        strSQL = strSQL & "InPreItemMatch6No,"
        strSQL = strSQL & "InPreItemMatch7No,"

        strSQL = strSQL & "InPreItemMatch1Type,"
        strSQL = strSQL & "InPreItemMatch2Type,"
        strSQL = strSQL & "InPreItemLossQty,"
        strSQL = strSQL & "InPreItemLossWt,"
        strSQL = strSQL & "InPreItemBrokenQty,"
        strSQL = strSQL & "InPreItemActualLossQty,"
        strSQL = strSQL & "InPreItemActualLossWt,"
        strSQL = strSQL & "InPreCompensationWt,"
        strSQL = strSQL & "InPreCompensationAmount,"


        strSQL = strSQL & "PreItemLock,"
        strSQL = strSQL & "ProductionDate,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "PackageName,"
        strSQL = strSQL & "InPrePCSPerPallet,"
        strSQL = strSQL & "WMSLoadingProvinceNo,"
        strSQL = strSQL & "WMSLoadingCityNo,"
        strSQL = strSQL & "WMSLoadingAreaNo,"
        strSQL = strSQL & "WMSLoadingDestination,"
        strSQL = strSQL & "WMSDeliveryProvinceNo,"
        strSQL = strSQL & "WMSDeliveryCityNo,"
        strSQL = strSQL & "WMSDeliveryAreaNo,"
        strSQL = strSQL & "WMSDeliveryDestination,"
        strSQL = strSQL & "InPreItemPickPersonNo,"
        strSQL = strSQL & "InPreItemPickTel,"
        strSQL = strSQL & "InPreItemDeliverPersonNo,"
        strSQL = strSQL & "InPreItemDeliverTel,"
        strSQL = strSQL & "InPreInstancyType,"
        strSQL = strSQL & "InPreItemPicDate,"
        strSQL = strSQL & "InPreItemDeliverDate,"
        strSQL = strSQL & "GoType,"
        strSQL = strSQL & "ReadyItemQty,"
        strSQL = strSQL & "InPreItemPlanQty,"
        strSQL = strSQL & "ReadyItemPkgQty,"
        strSQL = strSQL & "InPreItemOut1ID,"
        strSQL = strSQL & "InPreItemOut2ID,"
        strSQL = strSQL & "InPreItemOut3ID,"
        strSQL = strSQL & "ExpiryDate,"
        strSQL = strSQL & "ExpressID,"
        strSQL = strSQL & "MTProcessID"
        ' Values start here and follow the column list one for one; text and dates are quoted,
        ' numbers are not.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lInPreMainID) & ","
        strSQL = strSQL & CStr(lInItemID) & ","
        strSQL = strSQL & CStr(lBomID) & ","
        strSQL = strSQL & CStr(lInPreItemType) & ","
        strSQL = strSQL & CStr(cInPreItemQty) & ","
        strSQL = strSQL & CStr(cInPreItemPri) & ","
        strSQL = strSQL & CStr(cInPreItemAmount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoModel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemDesc) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & CStr(lInPreItemStatus) & ","
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & CStr(lRailwayID) & ","
        strSQL = strSQL & CStr(cInPreItemLength) & ","
        strSQL = strSQL & CStr(cInPreItemWidth) & ","
        strSQL = strSQL & CStr(cInPreItemHeight) & ","
        strSQL = strSQL & CStr(cInPreItemVolumn) & ","
        strSQL = strSQL & CStr(cInPreItemNetWt) & ","
        strSQL = strSQL & CStr(cInPreItemWeight) & ","
        strSQL = strSQL & CStr(cInPreItemTolWt) & ","
        strSQL = strSQL & CStr(cInPreItemTolVol) & ","
        strSQL = strSQL & CStr(lInPrePackageID) & ","
        strSQL = strSQL & CStr(cInPrePackageQty) & ","
        strSQL = strSQL & CStr(cInPreQtyPerPackage) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemHSCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCodeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch6No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch7No) & "',"
        strSQL = strSQL & CStr(lInPreItemMatch1Type) & ","
        strSQL = strSQL & CStr(lInPreItemMatch2Type) & ","

        ' 已添加
        strSQL = strSQL & CStr(cInPreItemLossQty) & ","
        strSQL = strSQL & CStr(cInPreItemLossWt) & ","
        strSQL = strSQL & CStr(cInPreItemBrokenQty) & ","
        strSQL = strSQL & CStr(cInPreItemActualLossQty) & ","
        strSQL = strSQL & CStr(cInPreItemActualLossWt) & ","
        strSQL = strSQL & CStr(cInPreCompensationWt) & ","
        strSQL = strSQL & CStr(cInPreCompensationAmount) & ","

        ' PreItemLock and the values after it line up with the column list from PreItemLock
        ' onward.
        strSQL = strSQL & CStr(lPreItemLock) & ","
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & CStr(cInPrePCSPerPallet) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSLoadingProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSLoadingCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSLoadingAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSLoadingDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemPickPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemPickTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemDeliverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemDeliverTel) & "',"
        strSQL = strSQL & CStr(lInPreInstancyType) & ","
        strSQL = strSQL & "'" & Format(dtInPreItemPicDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtInPreItemDeliverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lGoType) & ","
        strSQL = strSQL & CStr(lReadyItemQty) & ","
        strSQL = strSQL & CStr(lInPreItemPlanQty) & ","
        strSQL = strSQL & CStr(lReadyItemPkgQty) & ","
        strSQL = strSQL & CStr(lInPreItemOut1ID) & ","
        strSQL = strSQL & CStr(lInPreItemOut2ID) & ","
        strSQL = strSQL & CStr(lInPreItemOut3ID) & ","
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lExpressID) & ","
        ' Final value without a comma, matching MTProcessID as the last listed column.
        strSQL = strSQL & CStr(lMTProcessID) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every column field to its empty default and the status to NULL, which readies the
    ''' object for an insert. Keys become -1, so the key checks and total refreshes elsewhere skip
    ''' them; counts and amounts become 0; strings become empty. strErrorMsg is left unchanged.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_NULL
        lInPreItemID = -1
        lInPreMainID = -1
        lBomID = -1
        ' Assigning Nothing to an Integer or Decimal field stores 0.
        lInPreItemType = Nothing
        cInPreItemQty = Nothing
        cInPreItemPri = Nothing
        cInPreItemAmount = Nothing
        strInPreItemCargoNo = ""
        strInPreItemCargoName = ""
        strInPreItemCargoModel = ""
        strInPreItemDesc = ""
        strInPreItemNote = ""
        lInPreItemStatus = Nothing
        lHBillID = -1
        lOrderBillID = -1
        lRailwayID = -1
        cInPreItemLength = Nothing
        cInPreItemWidth = Nothing
        cInPreItemHeight = Nothing
        cInPreItemVolumn = Nothing
        cInPreItemNetWt = Nothing
        cInPreItemWeight = Nothing
        cInPreItemTolWt = Nothing
        cInPreItemTolVol = Nothing
        lInPrePackageID = -1
        cInPrePackageQty = Nothing
        lInItemID = -1
        cInPreQtyPerPackage = Nothing
        strInPreItemColor = ""
        strInPreItemCode = ""
        strInPreItemHSCode = ""
        strLocationNote = ""
        strInPreItemStyleNo = ""


        strInPreItemCodeNo = ""
        strInPreItemMatch1No = ""
        strInPreItemMatch2No = ""
        strInPreItemMatch3No = ""
        strInPreItemMatch4No = ""
        strInPreItemMatch5No = ""
        strInPreItemMatch6No = ""
        strInPreItemMatch7No = ""
        ' Match types and the loss and lock values are set to 0 explicitly, with the same effect
        ' as Nothing for these types.
        lInPreItemMatch1Type = 0
        lInPreItemMatch2Type = 0

        ' 已添加
        cInPreItemLossQty = 0
        cInPreItemLossWt = 0
        cInPreItemBrokenQty = 0
        cInPreItemActualLossQty = 0
        cInPreItemActualLossWt = 0
        cInPreCompensationWt = 0
        cInPreCompensationAmount = 0

        lPreItemLock = 0

        ' The production date starts at the current time, while the pick-up, delivery and expiry
        ' dates start at the sentinel.
        dtProductionDate = Now()
        strPackageNo = ""
        strPackageName = ""
        cInPrePCSPerPallet = Nothing
        strWMSLoadingProvinceNo = ""
        strWMSLoadingCityNo = ""
        strWMSLoadingAreaNo = ""
        strWMSLoadingDestination = ""
        strWMSDeliveryProvinceNo = ""
        strWMSDeliveryCityNo = ""
        strWMSDeliveryAreaNo = ""
        strWMSDeliveryDestination = ""
        strInPreItemDeliverTel = ""
        strInPreItemDeliverPersonNo = ""
        strInPreItemPickTel = ""
        strInPreItemPickPersonNo = ""
        lInPreInstancyType = 0
        ' The string is converted to a Date. This sentinel sits below the cutoff in
        ' SubPrcProductionDate. For example, take a new line with its cargo number set, the
        ' setting read with key 21047 equal to 2, and a material KeepDay of 30: it gets an expiry
        ' 30 days after its production date, which defaults to now.
        dtInPreItemPicDate = "1900-01-01"
        dtInPreItemDeliverDate = "1900-01-01"
        lGoType = Nothing
        lReadyItemQty = Nothing
        lInPreItemPlanQty = Nothing
        lReadyItemPkgQty = Nothing
        lInPreItemOut1ID = -1
        lInPreItemOut2ID = -1
        lInPreItemOut3ID = -1
        dtExpiryDate = "1900-01-01"
        lExpressID = -1
        lMTProcessID = -1
    End Sub


    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Moves only a loaded object to Changed. A NULL object stays NULL, so edits before the first
    ''' save still end in an insert, and a Changed or Delete object keeps its status.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Sys_Obj_Status_NULL
                '新建状态下不需要任何处理
            Case SysConst.SysObjStatusConstants.Sys_Obj_Status_Changed
                '己经修改的状态下不需要再处理
            Case SysConst.SysObjStatusConstants.Sys_Obj_Status_Load
                '装载状态下变化时应该改为更新状态
                lObjStatus = SysConst.SysObjStatusConstants.Sys_Obj_Status_Changed
            Case SysConst.SysObjStatusConstants.Sys_Obj_Status_Delete
                '删除状态下不能操作
        End Select
    End Sub

    ''' <summary>
    ''' Moves lSepQty out of line lMyInItemID into a new line that copies every other field. The new
    ''' line gets its own note, the batch in Match1No, and the given total volume and weight. The
    ''' original line is then reduced by the same amounts. Returns 0 when the source line cannot be
    ''' loaded, and -1 when copying or saving the new line fails, or when the reduced original
    ''' cannot be saved (the new line is then deleted again). The work is done on separate
    ''' instances, so this object's own fields are not changed.
    ''' </summary>
    Public Function MakeSeperate(ByVal lMyInItemID As Integer, ByVal lSepNote As String, ByVal lSepQty As Decimal, ByVal strSepBatch As String, ByVal lNewInItemTolVol As Decimal, lNewInItemTolWt As Decimal) As Integer
        ' Original and copy are separate scratch instances on this object's service, which is how
        ' the caller's own fields stay as they were.
        Dim oOriInPreItem As New WMSInPreItem
        oOriInPreItem.SetService(G_objService)
        Dim oNewInPreItem As New WMSInPreItem
        oNewInPreItem.SetService(G_objService)
        ' The original is read before anything is copied, so a missing source row ends the call
        ' before any insert.
        If Not oOriInPreItem.LoadFromDB(lMyInItemID) Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If
        Dim lNewInItemID As Decimal = 0
        ' CopyFromDB reads the same row again and detaches it, so the following save inserts a new
        ' row rather than updating the original.
        If oNewInPreItem.CopyFromDB(lMyInItemID) Then
            ' Only these values differ from the original; every other column, including parent
            ' keys and unit values, is copied.
            oNewInPreItem.InPreItemNote = lSepNote
            oNewInPreItem.InPreItemQty = lSepQty
            oNewInPreItem.InPreItemMatch1No = strSepBatch
            oNewInPreItem.InPreItemTolVol = lNewInItemTolVol
            oNewInPreItem.InPreItemTolWt = lNewInItemTolWt
            ' The package count rounds up: 25 units at 10 per package give 25 Mod 10 = 5, so 25 \
            ' 10 + 1 = 3 packages, while 30 units give exactly 3. Quantities are converted with
            ' CLng before the integer division.
            If lSepQty Mod oNewInPreItem.InPreQtyPerPackage > 0 Then
                oNewInPreItem.InPrePackageQty = CLng(lSepQty) \ CLng(oNewInPreItem.InPreQtyPerPackage) + 1
            Else
                oNewInPreItem.InPrePackageQty = CLng(lSepQty) \ CLng(oNewInPreItem.InPreQtyPerPackage)
            End If

            ' Saving the copy inserts it and refreshes the totals of its header, order bill and
            ' railway before the original is touched.
            If oNewInPreItem.SaveToDB Then
                ' The original keeps the remainder; for example, 100 units split by 25 leave 75.
                oOriInPreItem.InPreItemQty -= lSepQty
                ' Totals are reduced only when positive; a total of 0 or less is set to 0 instead.
                ' Example: a total volume of 2.0 minus a split volume of 0.5 leaves 1.5.
                If oOriInPreItem.InPreItemTolVol > 0 Then
                    oOriInPreItem.InPreItemTolVol -= lNewInItemTolVol
                Else
                    oOriInPreItem.InPreItemTolVol = 0
                End If
                If oOriInPreItem.InPreItemTolWt > 0 Then
                    oOriInPreItem.InPreItemTolWt -= lNewInItemTolWt
                Else
                    oOriInPreItem.InPreItemTolWt = 0
                End If
                ' The remainder uses the same rounding: 75 units at 10 per package give 8
                ' packages.
                If oOriInPreItem.InPreItemQty Mod oOriInPreItem.InPreQtyPerPackage > 0 Then
                    oOriInPreItem.InPrePackageQty = CLng(oOriInPreItem.InPreItemQty) \ CLng(oOriInPreItem.InPreQtyPerPackage) + 1
                Else
                    oOriInPreItem.InPrePackageQty = CLng(oOriInPreItem.InPreItemQty) \ CLng(oOriInPreItem.InPreQtyPerPackage)
                End If
                ' After the copy is deleted, its header, order bill and railway totals are
                ' refreshed again, because its insert had already refreshed them with the copy
                ' counted. The stored original was not updated.
                If Not oOriInPreItem.SaveToDB() Then
                    strErrorMsg = oOriInPreItem.ErrorMessage
                    ' The new key is passed to SubParaExec as a parameter instead of being
                    ' concatenated into the statement.
                    SubParaExec(G_objService, "Delete From WMSInPreItem Where InPreItemID=?", oNewInPreItem.InPreItemID)
                    SubCheckTotal(oNewInPreItem.InPreMainID, oNewInPreItem.OrderBillID)
                    If oNewInPreItem.RailwayID > 0 Then
                        Dim oRailway As New WMSRailway
                        oRailway.SetService(G_objService)
                        oRailway.CheckTotal(oNewInPreItem.RailwayID)
                    End If
                    Return -1
                End If
                Return oNewInPreItem.InPreItemID
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Loads the given line into a scratch instance and refreshes the totals of its header and
    ''' order bill. Nothing happens if the line cannot be loaded, this object's fields stay
    ''' unchanged, and the railway total is not refreshed here.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim oInPreItem As New WMSInPreItem
        oInPreItem.SetService(G_objService)
        If oInPreItem.LoadFromDB(lKeyID) Then
            SubCheckTotal(oInPreItem.InPreMainID, oInPreItem.OrderBillID)
        End If
    End Sub

    ''' <summary>
    ''' Returns True for every key without reading the database.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKeyID As Integer) As Boolean
        SubCheckDelete = True
    End Function
    '删除的日志记录
    Private Sub SubMakeLogDelete(ByVal oInPreItem As WMSInPreItem)
        ' Builds a log text from the line's keys, its cargo, style and code numbers, its quantity
        ' and its status, in groups separated by a bar. It records the text through G_MakeLogWMS
        ' under the maintenance log type with the order bill and header keys; the remaining key
        ' arguments are -1 and the text arguments empty.
        Dim strMyDesc As String

        strMyDesc = "删除入库货物明细(Delete WMSInPreItem)! " & _
            "-- ID=" & Trim(CStr(oInPreItem.InPreItemID)) & "," & _
            Trim(CStr(oInPreItem.InPreMainID)) & "," & _
            Trim(CStr(oInPreItem.OrderBillID)) & "|"
        strMyDesc = strMyDesc & _
            " 商品编号=" & Trim(oInPreItem.InPreItemCargoNo) & "," & _
            "货物型号=" & Trim(oInPreItem.InPreItemStyleNo) & "," & _
            "物料代码=" & Trim(oInPreItem.InPreItemCodeNo) & "|"
        strMyDesc = strMyDesc & _
            " 件数=" & CStr(oInPreItem.InPreItemQty) & "," & _
            "货物状态=" & Trim(CStr(oInPreItem.InPreItemStatus)) & "|"
        Call G_MakeLogWMS(G_objService, modSysLog.SysLogType.Log_MT_Maintain, "删除WMSInPreItem " & strMyDesc, oInPreItem.OrderBillID, oInPreItem.InPreMainID,
                          -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

    End Sub

    ''' <summary>
    ''' Refreshes the totals that depend on inbound forecast lines: the header through
    ''' WMSInPreMain.CheckTotal and the order bill through WMSFunMain.MakeOBLTotalQty. Keys of 0 or
    ''' below, such as the -1 defaults, skip the matching refresh.
    ''' </summary>
    Private Sub SubCheckTotal(ByVal lMyInPreMainID As Integer, ByVal lMyOrderBillID As Integer)
        If lMyInPreMainID > 0 Then
            Dim oInPreMain As New WMSInPreMain
            oInPreMain.SetService(G_objService)
            oInPreMain.CheckTotal(lMyInPreMainID)
        End If
        If lMyOrderBillID > 0 Then
            Dim oWMSFunMain As New WMSFunMain
            oWMSFunMain.SetService(G_objService)
            oWMSFunMain.MakeOBLTotalQty(True, lMyOrderBillID)
        End If
    End Sub

    ''' <summary>
    ''' Turns a forecast line into an actual inbound line under lMyInMainID. It either merges into
    ''' an existing inbound line with the same cargo and match values or creates a new one, then
    ''' stores the inbound key back on the forecast row. It returns False with a message when the
    ''' line cannot be read, is already converted, or a save fails.
    ''' </summary>
    Public Function MakeToInItem(ByVal lMyInPreItemID As Integer, ByVal lMyInMainID As Integer, _
                               ByVal lMyOrderBillID As Integer, ByVal lMyHBillID As Integer) As Boolean
        Dim oInPreItem As New WMSInPreItem
        oInPreItem.SetService(G_objService)
        ' LoadDataFromDB fills the fields only, which is enough because this instance is only
        ' read.
        If Not oInPreItem.LoadDataFromDB(lMyInPreItemID) Then
            strErrorMsg = "出库计划货物装载错误！"
            Return False
        End If
        ' The stored InItemID link keeps the same forecast line from being converted twice.
        If oInPreItem.InItemID > 0 Then
            strErrorMsg = "已经生成实际入库，不可重复生成！"
            Return False
        End If

        '判断数据库中是不是已经有相同数据的记录了
        Dim oInItem As New WMSInItem
        oInItem.SetService(G_objService)
        Dim strSQL As String
        ' Matching is exact on cargo number, Match1No, Match1Type, colour, model and Match3No to
        ' Match5No within the same inbound header; lines that differ in any of these stay
        ' separate.
        strSQL = "select InItemID from WMSInItem where " & _
            "InItemCargoNo='" & G_objService.SB_FormatSQLString(oInPreItem.InPreItemCargoNo) & "' and " & _
            "InItemMatch1No='" & G_objService.SB_FormatSQLString(oInPreItem.InPreItemMatch1No) & "' and " & _
            "InItemMatch1Type= " & CStr(oInPreItem.InPreItemMatch1Type) & ""
        strSQL = strSQL & " and " & _
            "InItemColor='" & G_objService.SB_FormatSQLString(oInPreItem.InPreItemColor) & "' and " & _
            "InItemCargoModel='" & G_objService.SB_FormatSQLString(oInPreItem.InPreItemCargoModel) & "' and " & _
            "InItemMatch3No='" & G_objService.SB_FormatSQLString(oInPreItem.InPreItemMatch3No) & "' and " & _
            "InItemMatch4No='" & G_objService.SB_FormatSQLString(oInPreItem.InPreItemMatch4No) & "' and " & _
            "InItemMatch5No='" & G_objService.SB_FormatSQLString(oInPreItem.InPreItemMatch5No) & "' and " & _
            "InMainID=" & lMyInMainID
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Dim lMyInItemID As Integer
        ' When several inbound lines match, only the first returned row is used.
        If Not rsTmp.EOF Then
            lMyInItemID = G_objService.SB_MyVal(rsTmp.Fields("InItemID").Value)
            oInItem.LoadFromDB(lMyInItemID)
            ' Merging adds this line's quantity and every loss and compensation value to the
            ' existing inbound line.
            oInItem.InItemQty = oInItem.InItemQty + oInPreItem.InPreItemQty
            oInItem.InFromItemQty = oInItem.InFromItemQty + oInPreItem.InPreItemQty
            oInItem.InItemLossQty = oInItem.InItemLossQty + oInPreItem.InPreItemLossQty
            oInItem.InItemLossWt = oInItem.InItemLossWt + oInPreItem.InPreItemLossWt
            oInItem.InItemBrokenQty = oInItem.InItemBrokenQty + oInPreItem.InPreItemBrokenQty
            oInItem.InItemActualLossQty = oInItem.InItemActualLossQty + oInPreItem.InPreItemActualLossQty
            oInItem.InItemActualLossWt = oInItem.InItemActualLossWt + oInPreItem.InPreItemActualLossWt
            oInItem.InCompensationWt = oInItem.InCompensationWt + oInPreItem.InPreCompensationWt
            oInItem.InCompensationAmount = oInItem.InCompensationAmount + oInPreItem.InPreCompensationAmount

            ' InItemQtyVirtual1 receives the same forecast quantity as InItemQty before any losses
            ' are deducted.
            oInItem.InItemQtyVirtual1 = oInItem.InItemQtyVirtual1 + oInPreItem.InPreItemQty
        Else
            ' A new inbound line starts from ClearData and takes its quantities and losses
            ' directly from the forecast line.
            oInItem.ClearData()
            oInItem.InMainID = lMyInMainID
            oInItem.InItemQty = oInPreItem.InPreItemQty
            oInItem.InFromItemQty = oInPreItem.InPreItemQty
            oInItem.InItemLossQty = oInPreItem.InPreItemLossQty
            oInItem.InItemLossWt = oInPreItem.InPreItemLossWt
            oInItem.InItemBrokenQty = oInPreItem.InPreItemBrokenQty
            oInItem.InItemActualLossQty = oInPreItem.InPreItemActualLossQty
            oInItem.InItemActualLossWt = oInPreItem.InPreItemActualLossWt
            oInItem.InCompensationWt = oInPreItem.InPreCompensationWt
            oInItem.InCompensationAmount = oInPreItem.InPreCompensationAmount

            oInItem.InItemQtyVirtual1 = oInPreItem.InPreItemQty
        End If

        ' On both paths the descriptive fields are overwritten from the forecast line. A merged
        ' inbound line therefore ends up with this line's description, note, status, dimensions
        ' and codes, plus the bill keys passed in.
        oInItem.InItemCargoNo = oInPreItem.InPreItemCargoNo
        oInItem.InItemCargoName = oInPreItem.InPreItemCargoName
        oInItem.InItemCargoModel = oInPreItem.InPreItemCargoModel
        oInItem.InItemDesc = oInPreItem.InPreItemDesc
        oInItem.InItemNote = oInPreItem.InPreItemNote
        oInItem.InItemStatus = oInPreItem.InPreItemStatus
        oInItem.HBillID = lMyHBillID
        oInItem.OrderBillID = lMyOrderBillID
        oInItem.InItemLength = oInPreItem.InPreItemLength
        oInItem.InItemWidth = oInPreItem.InPreItemWidth
        oInItem.InItemHeight = oInPreItem.InPreItemHeight
        oInItem.InItemVolumn = oInPreItem.InPreItemVolumn
        oInItem.InItemNetWt = oInPreItem.InPreItemNetWt
        oInItem.InItemWeight = oInPreItem.InPreItemWeight
        oInItem.InItemPri = oInPreItem.InPreItemPri
        ' Amount, total weight and total volume use the quantity before losses are taken off at
        ' the end. Example: 40 existing plus 60 forecast units at price 2 give an amount of 200,
        ' which stays 200 after 5 loss units reduce the quantity to 95.
        oInItem.InItemAmount = oInItem.InItemPri * oInItem.InItemQty
        oInItem.InItemTolWt = oInItem.InItemWeight * oInItem.InItemQty
        oInItem.InItemTolVol = oInItem.InItemVolumn * oInItem.InItemQty
        oInItem.InPackageID = oInPreItem.InPrePackageID
        oInItem.InPackageQty = oInPreItem.InPrePackageQty

        oInItem.InItemCodeNo = oInPreItem.InPreItemCodeNo
        oInItem.InItemStyleNo = oInPreItem.InPreItemStyleNo
        oInItem.InItemMatch1No = oInPreItem.InPreItemMatch1No
        oInItem.InItemMatch2No = oInPreItem.InPreItemMatch2No
        oInItem.InItemMatch3No = oInPreItem.InPreItemMatch3No
        oInItem.InItemMatch4No = oInPreItem.InPreItemMatch4No
        oInItem.InItemMatch5No = oInPreItem.InPreItemMatch5No
        oInItem.InItemMatch6No = oInPreItem.InPreItemMatch6No
        oInItem.InItemMatch7No = oInPreItem.InPreItemMatch7No
        oInItem.InItemMatch1Type = oInPreItem.InPreItemMatch1Type
        oInItem.InItemMatch2Type = oInPreItem.InPreItemMatch2Type
        oInItem.InItemColor = oInPreItem.InPreItemColor
        oInItem.InItemCode = oInPreItem.InPreItemCode
        oInItem.InItemHSCode = oInPreItem.InPreItemHSCode
        oInItem.LocationNote = oInPreItem.LocationNote
        oInItem.PackageName = oInPreItem.PackageName
        oInItem.PackageNo = oInPreItem.PackageNo
        oInItem.InQtyPerPackage = oInPreItem.InPreQtyPerPackage
        oInItem.InItemPCSPerPallet = oInPreItem.InPrePCSPerPallet
        oInItem.ProductionDate = oInPreItem.ProductionDate
        oInItem.ExpiryDate = oInPreItem.ExpiryDate

        ' Only this forecast line's loss quantity and actual loss quantity are deducted, from
        ' either the merged or the new quantity.
        oInItem.InItemQty = oInItem.InItemQty - oInPreItem.InPreItemLossQty - oInPreItem.InPreItemActualLossQty
        ' The package count rounds up; 95 units at 10 per package give 10 packages.
        oInItem.InPackageQty = Math.Ceiling(oInItem.InItemQty / oInItem.InQtyPerPackage)
        If Not oInItem.SaveToDB Then
            strErrorMsg = oInItem.ErrorMessage
            Return False
        End If

        lMyInItemID = oInItem.InItemID
        ' The link is written with a direct one-column UPDATE, so this forecast row's status,
        ' totals and other columns are not touched. If this update fails, the inbound line saved
        ' above remains without the link.
        strSQL = "Update WMSInPreItem Set InItemID= " & CStr(oInItem.InItemID) & " Where InPreItemID=" & CStr(lMyInPreItemID)
        If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            strErrorMsg = "更新数据错误!"
            Return False
        End If
        Return True
    End Function

    '货物资料自动增减补充
    Public Function MakeDefFromMaterial() As Boolean
        ' The cargo number is resolved in order. It is kept if already set; otherwise it comes
        ' from an active material found by the barcode in InPreItemCode; failing that, from one
        ' found by the name in InPreItemCargoName. The first returned row wins, and the field is
        ' written directly, without changing the status.
        If strInPreItemCargoNo.Length = 0 Then
            If strInPreItemCode.Length > 0 Then
                Dim rsTemp As ADODB.Recordset
                rsTemp = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & G_objService.SB_FormatSQLString(strInPreItemCode) & "'", False)
                If Not rsTemp.EOF Then
                    strInPreItemCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
                End If
            End If
        End If
        If strInPreItemCargoNo.Length = 0 Then
            If strInPreItemCargoName.Length > 0 Then
                Dim rsTemp As ADODB.Recordset
                rsTemp = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialNameC='" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "'", False)
                If Not rsTemp.EOF Then
                    strInPreItemCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
                End If
            End If
        End If

        ' With a cargo number whose material loads, the setters replace the descriptive, package
        ' and dimension values, which marks a loaded object Changed. The style number is replaced
        ' only by a non-empty value, and the HS code only when none is set. Units per package are
        ' replaced only when not positive, falling back to 1 when the package minimum is not
        ' positive.
        If strInPreItemCargoNo.Length > 0 Then
            Dim oMaterial As New MTMaterial
            oMaterial.SetService(G_objService)
            If oMaterial.LoadFromDB(strInPreItemCargoNo) Then
                InPreItemCargoName = oMaterial.MaterialNameC
                If oMaterial.CargoStyleNo <> "" Then InPreItemStyleNo = oMaterial.CargoStyleNo
                InPreItemCodeNo = oMaterial.CargoCodeNo
                If InPreItemHSCode = "" Then InPreItemHSCode = oMaterial.MatHSCode
                InPrePCSPerPallet = oMaterial.PCSPerPallet
                If InPreQtyPerPackage <= 0 Then
                    If oMaterial.Obj_Package.MinCount <= 0 Then
                        InPreQtyPerPackage = 1
                    Else
                        InPreQtyPerPackage = oMaterial.Obj_Package.MinCount
                    End If
                End If
                PackageName = oMaterial.Obj_Package.PackageStyle
                InPreItemLength = oMaterial.Obj_Package.LenCount
                InPreItemWidth = oMaterial.Obj_Package.WidCount
                InPreItemHeight = oMaterial.Obj_Package.HeiCount
                InPreItemVolumn = oMaterial.Obj_Package.VOLCount
                InPreItemWeight = oMaterial.Obj_Package.WTCount
                InPreItemNetWt = oMaterial.Obj_Package.NetWTCount
                ' Dimensions override the package volume: 120, 80 and 100 give 960000 / 1000000 =
                ' 0.96.
                If cInPreItemLength > 0 And cInPreItemWidth > 0 And cInPreItemHeight > 0 Then
                    InPreItemVolumn = cInPreItemLength * cInPreItemWidth * cInPreItemHeight / 1000000
                End If
                ' A missing package count is derived by rounding up; for example, 23 units at 6
                ' per package give 4.
                If cInPrePackageQty <= 0 Then
                    InPrePackageQty = Math.Ceiling(cInPreItemQty / cInPreQtyPerPackage)
                End If
                ' Price, amount and totals are written to the fields directly; for example, unit
                ' price 3 and quantity 10 give an amount of 30. The function returns True here;
                ' when no material is found it ends without a Return and yields False.
                cInPreItemPri = oMaterial.Obj_Package.UnitPrice
                cInPreItemAmount = cInPreItemPri * cInPreItemQty
                cInPreItemTolWt = cInPreItemWeight * cInPreItemQty
                cInPreItemTolVol = cInPreItemVolumn * cInPreItemQty
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' 添加在库
    ''' </summary>
    ''' <param name="strCustomerNo">客户代码</param>
    ''' <param name="strWareHouseNo">库房代码</param>
    ''' <param name="lMyInPreItemID">入库明细ID</param>
    Public Function MakeBom(ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal lMyInPreItemID As Integer) As Boolean
        ' Loads the line into a scratch instance. When its BomID is above 0, it asks
        ' WMSFunMain.QtyMaxRest for the quantity still available for the line's cargo, style and
        ' code numbers, limited to the given warehouse through an extra SQL condition and to the
        ' given customer.
        Dim oInPreItem As New WMSInPreItem
        oInPreItem.SetService(G_objService)
        Dim oFunMain As New WMSFunMain
        oFunMain.SetService(G_objService)
        If oInPreItem.LoadFromDB(lMyInPreItemID) Then
            If oInPreItem.BomID > 0 Then
                Dim qty As Decimal
                qty = oFunMain.QtyMaxRest(oInPreItem.InPreItemCargoNo, oInPreItem.InPreItemStyleNo, oInPreItem.InPreItemCodeNo, _
                                          "And WMSInMain.WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'", strCustomerNo)
            End If
        End If
    End Function


    ''' <summary>
    ''' Normalises the fields just before SaveToDB builds its SQL. Keys below 1 become -1 and
    ''' divisors become at least 1. Derived values are recomputed only when their inputs are
    ''' positive, so a zero price or quantity leaves the stored amount alone. Example: 120 × 80 ×
    ''' 100 gives a volume of 0.96, and 5 units then give a total volume of 4.8.
    ''' </summary>
    Private Sub SubChkQty()
        If lInPreMainID < 1 Then lInPreMainID = -1
        If cInPreQtyPerPackage <= 0 Then cInPreQtyPerPackage = 1
        If cInPrePCSPerPallet <= 0 Then cInPrePCSPerPallet = 1
        If cInPreItemLength > 0 And cInPreItemWidth > 0 And cInPreItemHeight > 0 Then
            ' This goes through the property setter, which could mark a loaded object Changed; at
            ' save time the status is already NULL or Changed.
            InPreItemVolumn = cInPreItemLength * cInPreItemWidth * cInPreItemHeight / 1000000
        End If
        If cInPreItemPri > 0 And cInPreItemQty > 0 Then
            cInPreItemAmount = cInPreItemPri * cInPreItemQty
        End If
        If cInPreItemWeight > 0 And cInPreItemQty > 0 Then
            cInPreItemTolWt = cInPreItemWeight * cInPreItemQty
        End If
        If cInPreItemVolumn > 0 And cInPreItemQty > 0 Then
            cInPreItemTolVol = cInPreItemVolumn * cInPreItemQty
        End If
    End Sub

    ''' <summary>
    ''' Fills a missing production or expiry date, where missing means earlier than the cutoff in
    ''' the comparisons. Each date has its own system setting read through DB_GetSystemValue. With 2
    ''' the date is derived from the other date and the material's KeepDay; with 1 it becomes the
    ''' current time; with any other value it stays as it is.
    ''' </summary>
    Private Sub SubPrcProductionDate()
        If dtProductionDate < "1910-01-01" Then
            ' Derivation needs a valid expiry and a material that loads; otherwise the production
            ' date stays missing. Example: KeepDay 180 puts the production date 180 days before
            ' the expiry.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21045)) = 2 Then
                If dtExpiryDate > "1910-01-01" Then
                    If strInPreItemCargoNo.Length > 0 Then
                        Dim oMaterialCatalog As New MTMaterial
                        oMaterialCatalog.SetService(G_objService)
                        If oMaterialCatalog.LoadFromDB(strInPreItemCargoNo) Then
                            dtProductionDate = DateAdd(DateInterval.Day, 0 - oMaterialCatalog.KeepDay, dtExpiryDate)
                        End If
                    End If
                End If
            End If
            ' The setting is read again here; with 1 the production date becomes the current time
            ' regardless of the expiry.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21045)) = 1 Then
                dtProductionDate = Now()
            End If
        End If
        ' The expiry branch runs after the production branch, so it can use a production date set
        ' just above. Example: with both dates missing, production setting 1 and expiry setting 2
        ' with KeepDay 30 give a production date of now and an expiry 30 days later.
        If dtExpiryDate < "1910-01-01" Then
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21047)) = 2 Then
                If dtProductionDate > "1910-01-01" Then
                    If strInPreItemCargoNo.Length > 0 Then
                        Dim oMaterialCatalog As New MTMaterial
                        oMaterialCatalog.SetService(G_objService)
                        If oMaterialCatalog.LoadFromDB(strInPreItemCargoNo) Then
                            dtExpiryDate = DateAdd(DateInterval.Day, oMaterialCatalog.KeepDay, dtProductionDate)
                        End If
                    End If
                End If
            End If
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21047)) = 1 Then
                dtExpiryDate = Now()
            End If
        End If
    End Sub


    ''' <summary>
    ''' 入库预报新建明细
    ''' </summary>
    ''' <param name="strMBBarCode">托单号</param>
    ''' <param name="strMaterialBarCode">物料编号</param>
    ''' <param name="strInPreItemCodeNo">箱唛/HS编码</param>
    ''' <param name="strInPreItemHSCode">HS编码</param>
    ''' <param name="lQty">件数</param>
    ''' <param name="dtProductDate">生产日期</param>
    ''' <param name="lCheckNo">检验状态</param>
    ''' <returns>成功true,失败false</returns>
    Public Function MackInPack(ByVal strMBBarCode As String, ByVal strMaterialBarCode As String, ByVal strInPreItemCodeNo As String, ByVal strInPreItemHSCode As String,
                               ByVal lQty As Decimal, ByVal dtProductDate As String, ByVal lCheckNo As Integer) As Integer
        ' Adds a scanned quantity to the forecast line of an order bill and returns the line key.
        ' It returns -1 with a message when the bill, the material or the quantity is rejected or
        ' the save fails. The locals lOrderBillID and lInPreItemID and the parameters
        ' strInPreItemCodeNo and strInPreItemHSCode share names with class fields and hide them,
        ' so this object's own fields are not changed; all writes go to the scratch instance
        ' oInPreItem.
        Dim lOrderBillID As Integer = -1
        Dim sMaterialNo As String
        Dim lOldQty As Decimal = 0
        Dim lOldInPreItemID As Integer = -1
        Dim dtTempDate As Date
        Dim lInPreItemID As Integer = -1
        Dim sHSCode As String = ""
        Dim sSQL As String
        Dim rsTemp As ADODB.Recordset
        sMaterialNo = ""
        Dim oObjCargo As New MTMaterial
        Dim oInPreItem As New WMSInPreItem
        oObjCargo.SetService(G_objService)
        oInPreItem.SetService(G_objService)
        sSQL = "select  OrderBillID from SvcOrderBill where  SvcOrderBill.MBarCode='" & G_objService.SB_FormatSQLString(strMBBarCode) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)
        ' Only the first bill with that barcode is used; without one, lOrderBillID stays -1 and
        ' the call ends.
        If Not rsTemp.EOF Then lOrderBillID = G_objService.SB_MyVal((rsTemp.Fields("OrderBillID").Value))
        If lOrderBillID < 0 Then
            strErrorMsg = "未找到对应托单!"
            Return -1
        End If

        sSQL = " Select * from  MTMaterial  "
        sSQL = sSQL & "  Where MTMaterial.MaterialBarCode='" & G_objService.SB_FormatSQLString(strMaterialBarCode) & "' "
        sSQL = sSQL & " And MTMaterial.CargoCodeNo='" & G_objService.SB_FormatSQLString(strInPreItemCodeNo) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)
        ' The material must match both the barcode and the code number; the first match supplies
        ' MaterialNo.
        If Not rsTemp.EOF Then sMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
        If sMaterialNo.Length = 0 Then
            strErrorMsg = "此商品不存在，请检查!"
            Return -1
        End If

        ' A quantity of 0 is rejected as well as negative ones.
        If lQty <= 0 Then
            strErrorMsg = "商品数量不能小于零，请检查!"
            Return -1
        End If
        Dim dtCurrDate As Date = Today()

        dtTempDate = dtCurrDate.Date

        ' Looks for an existing line of the same bill with the same material barcode, code number
        ' and HS code. The HS code is upper-cased here and again when a new line is stored below,
        ' so repeated scans with different letter case find the same line.
        sSQL = "select  WMSInPreItem.*,MTMaterial.* from WMSInPreItem,MTMaterial where WMSInPreItem.InPreItemCargoNo=MTMaterial.MaterialNo"
        sSQL = sSQL & " And MTMaterial.MaterialBarCode='" & G_objService.SB_FormatSQLString(strMaterialBarCode) & "' And WMSInPreItem.InPreItemCodeNo='" & G_objService.SB_FormatSQLString(strInPreItemCodeNo) & "'  And WMSInPreItem.InPreItemHSCode='" & G_objService.SB_FormatSQLString(UCase(strInPreItemHSCode)) & "' And WMSInPreItem.OrderBillID='" & CStr(lOrderBillID) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)
        If Not rsTemp.EOF Then
            lInPreItemID = G_objService.SB_MyVal((rsTemp.Fields("InPreItemID").Value))
            lOldQty = G_objService.SB_MyVal((rsTemp.Fields("InPreItemQty").Value))
            sHSCode = G_objService.SB_MyTrim((rsTemp.Fields("InPreItemHSCode").Value))
        End If
        ' For an existing line, the scanned quantity is added to the stored one and the derived
        ' values are recomputed. Example: 12 stored plus 8 scanned give 20, and at 6 per package
        ' Math.Ceiling(3.33) gives 4 packages.
        If lInPreItemID > 0 Then
            oInPreItem.LoadFromDB(lInPreItemID)
            oInPreItem.InPreItemQty = lOldQty + lQty
            oInPreItem.InPreInstancyType = lCheckNo
            oInPreItem.InPrePackageQty = Math.Ceiling(oInPreItem.InPreItemQty / oInPreItem.InPreQtyPerPackage)
            ' The amount field is set directly on the scratch instance, which the class allows.
            ' The quantity change above has already marked it Changed, and SaveToDB's SubChkQty
            ' recomputes the amount again when price and quantity are positive.
            oInPreItem.cInPreItemAmount = oInPreItem.InPreItemPri * oInPreItem.InPreItemQty
            oInPreItem.InPreItemTolWt = oInPreItem.InPreItemWeight * oInPreItem.InPreItemQty
            oInPreItem.InPreItemTolVol = oInPreItem.InPreItemVolumn * oInPreItem.InPreItemQty
            If oInPreItem.SaveToDB Then
                Return oInPreItem.InPreItemID
            Else
                Return -1
            End If

        ElseIf rsTemp.EOF Then
            ' For a new line, the setters act on a NULL object, so SaveToDB inserts it;
            ' MakeDefFromMaterial fills package, dimension and price defaults from the material.
            oInPreItem.OrderBillID = lOrderBillID
            oInPreItem.InPreItemCargoNo = sMaterialNo
            oInPreItem.InPreItemQty = lQty
            oInPreItem.InPreInstancyType = lCheckNo
            oInPreItem.MakeDefFromMaterial()
            ' Name, style and code numbers are then taken from the material again, replacing the
            ' style even when the material's style is empty. The scanned HS code then replaces any
            ' HS code that came from the material.
            oObjCargo.LoadFromDB(oInPreItem.InPreItemCargoNo)
            oInPreItem.InPreItemCargoName = oObjCargo.MaterialNameC
            oInPreItem.InPreItemStyleNo = oObjCargo.CargoStyleNo
            oInPreItem.InPreItemCodeNo = oObjCargo.CargoCodeNo
            oInPreItem.InPreItemHSCode = UCase(strInPreItemHSCode)
            If oInPreItem.SaveToDB Then
                Return oInPreItem.InPreItemID
            Else
                Return -1
            End If
        End If
        ' Reached only when a matching row was found but its key was not above 0.
        Return 0
    End Function
End Class
